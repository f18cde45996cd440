' Common records: fee codes (Ys), price list (Jk), ...
Namespace pelnodexModComRecord

    ''' <summary>
    ''' Holds only nested record structures, with no state or methods of its own, so other code
    ''' names them through the class, as in modComRecord.YsRecord. Each structure is a value type,
    ''' so assigning one record to another, or passing it ByVal, copies every field, and later
    ''' changes to the copy leave the source as it was.
    ''' </summary>
    Public Class modComRecord
        ''' <summary>
        ''' A flat record whose fields are all String. A variable declared with Dim starts with
        ''' every field Nothing rather than "", so code that calls a String method such as .Trim or
        ''' .Length on a field before assigning it needs Initialize called first.
        ''' </summary>
        Public Structure YsRecord
            Public hmCode As String
            Public Yakgu As String
            Public Code As String
            Public Sutakgu As String
            Public buCode As String
            Public Ilto As String
            Public Yewe As String
            Public Etc4 As String
            Public Yoyangno As String
            Public Haesu As String
            Public Day As String
            Public Bunryu As String
            Public gmCode As String
            Public Sungbun As String
            Public DCode As String
            Public Jungji As String
            Public Etc1 As String
            Public Etc3 As String
            Public Jinchal As String
            Public WeChk As String
            Public AddIlto As String
            Public Addwg As String
            Public Amp As String
            Public Chamgo As String
            Public Danwi As String
            Public DayCheck As String
            Public Etc2 As String
            Public Etc5 As String
            Public Etc6 As String
            Public HaesuCheck As String
            Public Jobang As String
            ''' <summary>
            ''' MaxIlto is text here but a Double in hysRecord, so a value moved between the two has
            ''' to be converted. A blank value converts differently by method: Val("") gives 0,
            ''' while CDbl("") throws InvalidCastException.
            ''' </summary>
            Public MaxIlto As String
            Public Maxwg As String
            Public MinIlto As String
            Public Minwg As String
            Public skCode As String
            Public UserName As String
            Public Yongbup As String
            Public Etc15 As String
            Public Chongto As String
            Public AcctDept As String
            Public AcctMyung As String
            Public Etc10 As String
            Public Etc11 As String
            Public Etc12 As String
            Public Etc13 As String
            Public Etc14 As String
            Public Etc7 As String
            Public Etc8 As String
            Public Etc9 As String
            Public ProductCode As String
            Public Special As String
            Public notBatch As String

            ''' <summary>
            ''' Sets every field declared above to "", in declaration order, one line per field. A
            ''' field added to the structure has to be added here too, or it stays Nothing on a new
            ''' record and keeps its old value on a record cleared for reuse.
            ''' </summary>
            Public Sub Initialize()
                hmCode = ""
                Yakgu = ""
                Code = ""
                Sutakgu = ""
                buCode = ""
                Ilto = ""
                Yewe = ""
                Etc4 = ""
                Yoyangno = ""
                Haesu = ""
                Day = ""
                Bunryu = ""
                gmCode = ""
                Sungbun = ""
                DCode = ""
                Jungji = ""
                Etc1 = ""
                Etc3 = ""
                Jinchal = ""
                WeChk = ""
                AddIlto = ""
                Addwg = ""
                Amp = ""
                Chamgo = ""
                Danwi = ""
                DayCheck = ""
                Etc2 = ""
                Etc5 = ""
                Etc6 = ""
                HaesuCheck = ""
                Jobang = ""
                MaxIlto = ""
                Maxwg = ""
                MinIlto = ""
                Minwg = ""
                skCode = ""
                UserName = ""
                Yongbup = ""
                Etc15 = ""
                Chongto = ""
                AcctDept = ""
                AcctMyung = ""
                Etc10 = ""
                Etc11 = ""
                Etc12 = ""
                Etc13 = ""
                Etc14 = ""
                Etc7 = ""
                Etc8 = ""
                Etc9 = ""
                ProductCode = ""
                Special = ""
                notBatch = ""
            End Sub
        End Structure

        ''' <summary>
        ''' Apart from the Integer Wonrow, every field is String, including the Danga and Gasan
        ''' fields, so arithmetic on them goes through a conversion such as Val. On such text,
        ''' "1000" &gt; "900" is False as a string comparison.
        ''' </summary>
        Public Structure JkRecord
            Public yCode As String
            Public BoDanga As String
            Public Ymd As String
            Public Tejang As String
            Public KorMyung As String
            Public BoGasan As String
            Public BoKDanga As String
            Public ilDanga As String
            Public boGu As String
            Public jbDanga As String
            Public Age As String
            Public AgeDanwi As String
            Public Dur As String
            Public jbGu As String
            Public sjGu As String
            Public JbGasan As String
            Public SjGasan As String
            Public EngMyung As String
            Public Code As String
            Public AddPct As String
            Public Bosdanga As String
            Public Daeche As String
            Public Etc1 As String
            Public Etc2 As String
            Public Etc3 As String
            Public Extend As String
            Public GhCheck As String
            Public Jbkdanga As String
            Public Jbsdanga As String
            Public MaCheck As String
            Public MinusPct As String
            Public NaiCheck As String
            Public NoinCheck As String
            Public Smcheck As String
            Public UserName As String
            Public Xraycheck As String
            Public yCodeCheck As String
            Public Etc10 As String
            Public Etc4 As String
            Public Etc5 As String
            Public Etc6 As String
            Public Etc7 As String
            Public Etc8 As String
            Public Etc9 As String
            Public Multiple As String
            Public Emer As String
            Public Gamsan As String
            Public Gasan As String
            Public Nai As String
            Public NaiGu As String
            Public Sung As String
            ''' <summary>
            ''' Wonrow is the only non-String field of the record. An Integer already starts at 0,
            ''' so setting it to 0 in Initialize matters only when a used record is cleared for
            ''' reuse.
            ''' </summary>
            Public Wonrow As Integer

            ''' <summary>
            ''' Serves both to prepare a new record and to clear a used one: each String field
            ''' becomes "" and Wonrow becomes 0, matching the declarations above one for one.
            ''' </summary>
            Public Sub Initialize()
                yCode = ""
                BoDanga = ""
                Ymd = ""
                Tejang = ""
                KorMyung = ""
                BoGasan = ""
                BoKDanga = ""
                ilDanga = ""
                boGu = ""
                jbDanga = ""
                Age = ""
                AgeDanwi = ""
                Dur = ""
                jbGu = ""
                sjGu = ""
                JbGasan = ""
                SjGasan = ""
                EngMyung = ""
                Code = ""
                AddPct = ""
                Bosdanga = ""
                Daeche = ""
                Etc1 = ""
                Etc2 = ""
                Etc3 = ""
                Extend = ""
                GhCheck = ""
                Jbkdanga = ""
                Jbsdanga = ""
                MaCheck = ""
                MinusPct = ""
                NaiCheck = ""
                NoinCheck = ""
                Smcheck = ""
                UserName = ""
                Xraycheck = ""
                yCodeCheck = ""
                Etc10 = ""
                Etc4 = ""
                Etc5 = ""
                Etc6 = ""
                Etc7 = ""
                Etc8 = ""
                Etc9 = ""
                Multiple = ""
                Emer = ""
                Gamsan = ""
                Gasan = ""
                Nai = ""
                NaiGu = ""
                Sung = ""
                Wonrow = 0
            End Sub
        End Structure

        ''' <summary>
        ''' Every field is String except Dup, which is an Integer. mccRecord also has a field named
        ''' Dup, but there it is a String, so a value passed between the two records is converted.
        ''' </summary>
        Public Structure mceRecord
            Public ilto As String
            Public Haesu As String
            Public ysCode As String
            Public chongto As String
            Public Gupyeo As String
            Public Index As String
            Public Code As String
            ''' <summary>
            ''' As an Integer, Dup compares numerically, so 2 &lt; 10 holds here, whereas the String
            ''' Dup of mccRecord would order "10" before "2".
            ''' </summary>
            Public Dup As Integer
            Public Yongbup As String
            Public Yewe As String
            Public Chamgo As String
            Public Hyul1 As String
            Public Hyul2 As String
            Public Hyul3 As String
            Public Etc1 As String
            Public Etc2 As String
            Public Etc3 As String
            Public Etc4 As String
            Public Etc5 As String
            Public Etc6 As String
            Public UserName As String
            Public Basis As String
            Public Chim As String
            Public Secode As String

            ''' <summary>
            ''' Sets the String fields to "" and Dup to 0. Like every Initialize here, it is an
            ''' ordinary method rather than a constructor: New mceRecord() leaves the strings
            ''' Nothing until this method is called.
            ''' </summary>
            Public Sub Initialize()
                ilto = ""
                Haesu = ""
                ysCode = ""
                chongto = ""
                Gupyeo = ""
                Index = ""
                Code = ""
                Dup = 0
                Yongbup = ""
                Yewe = ""
                Chamgo = ""
                Hyul1 = ""
                Hyul2 = ""
                Hyul3 = ""
                Etc1 = ""
                Etc2 = ""
                Etc3 = ""
                Etc4 = ""
                Etc5 = ""
                Etc6 = ""
                UserName = ""
                Basis = ""
                Chim = ""
                Secode = ""
            End Sub
        End Structure

        ''' <summary>
        ''' Shares most field names with YsRecord, but MaxIlto and childIlto1 to childIlto4 are
        ''' Double here, while Ilto, MinIlto and AddIlto stay String. Code that combines these
        ''' fields therefore mixes text with numbers and depends on how Visual Basic converts
        ''' between them.
        ''' </summary>
        Public Structure hysRecord
            Public Code As String
            Public hmCode As String
            Public Yakgu As String
            Public notJumsu As String
            Public sutakGu As String
            Public Day As String
            Public Haesu As String
            Public Ilto As String
            Public buCode As String
            Public Yoyangno As String
            Public Yewe As String
            Public Bunryu As String
            Public Jinchal As String
            Public Jungji As String
            Public WeChk As String
            Public AddIlto As String
            Public Addwg As String
            Public Amp As String
            Public Chamgo As String
            Public Danwi As String
            Public DayCheck As String
            Public DCode As String
            Public Etc1 As String
            Public Etc2 As String
            Public Etc3 As String
            Public Etc4 As String
            Public Etc5 As String
            Public gmCode As String
            Public HaesuCheck As String
            Public Jobang As String
            ''' <summary>
            ''' The one Double among the Ilto-named fields of this record. After Initialize it holds
            ''' 0, and a stored 0 cannot be told apart from a value that was never set.
            ''' </summary>
            Public MaxIlto As Double
            Public Maxwg As String
            Public MinIlto As String
            Public Minwg As String
            Public skCode As String
            Public Sungbun As String
            Public Username As String
            Public Yongbup As String
            Public Basis As String
            Public Bigup As String
            Public boHoon As String
            Public hChk As String
            Public notLDRG As String
            ''' <summary>
            ''' The four childIlto fields are Doubles that start at 0, so a sum over them is 0 until
            ''' at least one is assigned.
            ''' </summary>
            Public childIlto1 As Double
            Public childIlto2 As Double
            Public childIlto3 As Double
            Public childIlto4 As Double
            Public spCode As String
            Public subChk As String

            ''' <summary>
            ''' Sets each String field to "" and the five Double fields to 0. Calling it on an array
            ''' element, as arr(i).Initialize(), clears the element in place; calling it on a record
            ''' read out of a List(Of hysRecord) clears only a copy, which then has to be stored
            ''' back.
            ''' </summary>
            Public Sub Initialize()
                Code = ""
                hmCode = ""
                Yakgu = ""
                notJumsu = ""
                sutakGu = ""
                Day = ""
                Haesu = ""
                Ilto = ""
                buCode = ""
                Yoyangno = ""
                Yewe = ""
                Bunryu = ""
                Jinchal = ""
                Jungji = ""
                WeChk = ""
                AddIlto = ""
                Addwg = ""
                Amp = ""
                Chamgo = ""
                Danwi = ""
                DayCheck = ""
                DCode = ""
                Etc1 = ""
                Etc2 = ""
                Etc3 = ""
                Etc4 = ""
                Etc5 = ""
                gmCode = ""
                HaesuCheck = ""
                Jobang = ""
                MaxIlto = 0
                Maxwg = ""
                MinIlto = ""
                Minwg = ""
                skCode = ""
                Sungbun = ""
                Username = ""
                Yongbup = ""
                Basis = ""
                Bigup = ""
                boHoon = ""
                hChk = ""
                notLDRG = ""
                childIlto1 = 0
                childIlto2 = 0
                childIlto3 = 0
                childIlto4 = 0
                spCode = ""
                subChk = ""
            End Sub
        End Structure

        ''' <summary>
        ''' Uses the same field names as JkRecord, but BoDanga, Tejang, IlDanga, jbDanga, BoKDanga,
        ''' BoSDanga, JbKDanga and JbSDanga are Decimal here, where JkRecord keeps them as text.
        ''' AddPct and MinusPct stay String in both records.
        ''' </summary>
        Public Structure hjkRecord
            Public boGu As String
            Public korMyung As String
            Public jbGu As String
            Public sjGu As String
            Public boGasan As String
            Public yCode As String
            Public jbGasan As String
            Public sjGasan As String
            Public AddPct As String
            ''' <summary>
            ''' Decimal holds base-ten amounts exactly: 0.1D + 0.2D equals 0.3D, whereas the same
            ''' sum in Double gives 0.30000000000000004.
            ''' </summary>
            Public BoDanga As Decimal
            Public engMyung As String
            Public MinusPct As String
            Public Tejang As Decimal
            Public Code As String
            Public IlDanga As Decimal
            Public jbDanga As Decimal
            Public Ymd As String
            Public Age As String
            Public ageDanwi As String
            Public BoKDanga As Decimal
            Public BoSDanga As Decimal
            Public Daeche As String
            Public Dur As String
            Public Etc1 As String
            Public Etc2 As String
            Public Etc3 As String
            Public Extend As String
            Public GhCheck As String
            Public JbKDanga As Decimal
            Public JbSDanga As Decimal
            Public MaCheck As String
            Public NaiCheck As String
            Public NoinCheck As String
            Public SmCheck As String
            Public Username As String
            Public XrayCheck As String
            Public yCodeCheck As String

            ''' <summary>
            ''' Sets the String fields to "" and the eight Decimal fields to 0; the Integer literal
            ''' widens to Decimal zero without loss.
            ''' </summary>
            Public Sub Initialize()
                boGu = ""
                korMyung = ""
                jbGu = ""
                sjGu = ""
                boGasan = ""
                yCode = ""
                jbGasan = ""
                sjGasan = ""
                AddPct = ""
                BoDanga = 0
                engMyung = ""
                MinusPct = ""
                Tejang = 0
                Code = ""
                IlDanga = 0
                jbDanga = 0
                Ymd = ""
                Age = ""
                ageDanwi = ""
                BoKDanga = 0
                BoSDanga = 0
                Daeche = ""
                Dur = ""
                Etc1 = ""
                Etc2 = ""
                Etc3 = ""
                Extend = ""
                GhCheck = ""
                JbKDanga = 0
                JbSDanga = 0
                MaCheck = ""
                NaiCheck = ""
                NoinCheck = ""
                SmCheck = ""
                Username = ""
                XrayCheck = ""
                yCodeCheck = ""
            End Sub
        End Structure

        ''' <summary>
        ''' Every field is String, as in YsRecord, so a record used before Initialize still has each
        ''' field Nothing.
        ''' </summary>
        Public Structure mcRecord
            Public Code As String
            Public Myung As String
            Public HmCode As String
            Public grpCheck As String
            Public Jinchal As String
            Public Lgroup As String
            Public LgroupName As String
            Public Mgroup As String
            Public MgroupName As String
            Public Jungji As String
            Public Sgroup As String
            Public SgroupName As String
            Public Bu As String
            Public Chk As String
            Public Etc1 As String
            Public Etc2 As String
            Public Etc3 As String
            Public Etc4 As String
            Public Etc5 As String
            Public Etc6 As String
            Public UserName As String
            Public Bigo As String
            Public Chejil As String
            Public Etc10 As String
            Public Etc7 As String
            Public Etc8 As String
            Public Etc9 As String

            ''' <summary>
            ''' Resets each of the String fields above to "". Neither New mcRecord() nor a plain Dim
            ''' runs this method, so it has to be called explicitly.
            ''' </summary>
            Public Sub Initialize()
                Code = ""
                Myung = ""
                HmCode = ""
                grpCheck = ""
                Jinchal = ""
                Lgroup = ""
                LgroupName = ""
                Mgroup = ""
                MgroupName = ""
                Jungji = ""
                Sgroup = ""
                SgroupName = ""
                Bu = ""
                Chk = ""
                Etc1 = ""
                Etc2 = ""
                Etc3 = ""
                Etc4 = ""
                Etc5 = ""
                Etc6 = ""
                UserName = ""
                Bigo = ""
                Chejil = ""
                Etc10 = ""
                Etc7 = ""
                Etc8 = ""
                Etc9 = ""
            End Sub
        End Structure

        ''' <summary>
        ''' Danga and Tejang are declared As Object, so they can hold a String, a number or DBNull,
        ''' and any arithmetic on them is resolved at run time from whatever they hold at that
        ''' moment.
        ''' </summary>
        Public Structure YakgaRecord
            Public Danga As Object
            Public Bunryu As String
            Public Danwi As String
            Public Myung As String
            Public Sungbun As String
            Public Tejang As Object
            Public Ymd As String
            ''' <summary>
            ''' Not is a Visual Basic keyword, so a bare Not could not serve as the field name; the
            ''' field is always written with its underscore, _Not.
            ''' </summary>
            Public _Not As String
            Public Age As String
            Public ageDanwi As String
            Public Bigub As String
            Public Code As String
            Public Cymd As String
            Public Daeche As String
            Public delGu As String
            Public Dongdeung As String
            Public Dur As String
            Public Etc1 As String
            Public Etc2 As String
            Public Etc3 As String
            Public Etc4 As String
            Public Etc5 As String
            Public Etc6 As String
            Public Fixed As String
            Public Jojegu As String
            Public Junmun As String
            Public Rarity As String
            Public Site As String
            Public TejangGu As String
            Public Toyeo As String
            Public Yewe1 As String
            Public Yewe2 As String
            Public Yewe3 As String

            ''' <summary>
            ''' Danga and Tejang are set to the String "" here, not to 0, so after Initialize they
            ''' hold text. Arithmetic on them then converts "" at run time: Val("") gives 0, while a
            ''' direct conversion such as CDbl("") throws InvalidCastException.
            ''' </summary>
            Public Sub Initialize()
                Danga = ""
                Bunryu = ""
                Danwi = ""
                Myung = ""
                Sungbun = ""
                Tejang = ""
                Ymd = ""
                _Not = ""
                Age = ""
                ageDanwi = ""
                Bigub = ""
                Code = ""
                Cymd = ""
                Daeche = ""
                delGu = ""
                Dongdeung = ""
                Dur = ""
                Etc1 = ""
                Etc2 = ""
                Etc3 = ""
                Etc4 = ""
                Etc5 = ""
                Etc6 = ""
                Fixed = ""
                Jojegu = ""
                Junmun = ""
                Rarity = ""
                Site = ""
                TejangGu = ""
                Toyeo = ""
                Yewe1 = ""
                Yewe2 = ""
                Yewe3 = ""
            End Sub
        End Structure

        ''' <summary>
        ''' A four-field record whose Dup is text, unlike the Integer Dup of mceRecord, so "1" and
        ''' "01" are different values here, where both would be 1 in mceRecord.
        ''' </summary>
        Public Structure mccRecord
            Public mcCode As String
            Public Dup As String
            Public Gubun As String
            Public Myung As String

            ''' <summary>
            ''' Sets all four String fields to "", so comparisons and concatenation on a cleared
            ''' record see empty text rather than Nothing.
            ''' </summary>
            Public Sub Initialize()
                mcCode = ""
                Dup = ""
                Gubun = ""
                Myung = ""
            End Sub
        End Structure

    End Class

End Namespace
