' Records of the calculation structures: treatment (jr), orders (jy), patients (wj), ward (ich/it), insurance (bh), ...
Namespace pelnodexCalculateStructure

    ''' <summary>
    ''' Has no fields or methods of its own and only scopes the nested structures. They are reached
    ''' as clsCalculateStructure.jrRecord and so on, without creating an instance of the class.
    ''' </summary>
    Public Class clsCalculateStructure
        ''' <summary>
        ''' Because this is a Structure, a jrRecord is copied whole on assignment and when passed
        ''' ByVal. Changes a callee makes to its parameter reach the caller's variable only through
        ''' a ByRef parameter.
        ''' </summary>
        Public Structure jrRecord
            ''' <summary>
            ''' Ymd is String here, as in the other structures that declare it. Comparisons on it
            ''' order by characters rather than numbers, so text of different lengths does not sort
            ''' numerically.
            ''' </summary>
            Public Ymd As String
            Public Chart As String
            Public Yuhyung As String
            Public Jinchal As String
            Public Weibgu As String
            Public Saup As String
            ''' <summary>
            ''' Auto is Double here, as in every other structure that declares it. Whole numbers
            ''' stay exact up to 2^53, and a value copied into another structure's Double field
            ''' needs no conversion.
            ''' </summary>
            Public Auto As Double
            Public Suname As String
            Public Dd As String
            Public Jongbl As String
            Public Piboname As String
            Public SaupKiho As String
            Public Jumin As String
            Public Jungno As String
            Public Etc10 As String
            Public Etc11 As String
            Public Chojae As String
            Public Kwamok As String
            Public Gongsang As String
            Public Sex As String
            Public Yewe As String
            Public teChongto As Integer
            Public birthDay As String
            Public Age As String
            Public Username As String
            Public Gongje As String
            Public Etc9 As String
            Public sjHuhyu As String
            ''' <summary>
            ''' Bigub, Bon, ChkTime, Chong, Chongto, Chung, Gigan, Gyobu, Toyak and teChongto are
            ''' Integer here, while jyRecord and kbRecord declare Chongto and Gyobu as Double. Under
            ''' Option Strict Off a Double stored here rounds half to even: 2.5 becomes 2 and 3.5
            ''' becomes 4. Values above 2,147,483,647 throw OverflowException, and Option Strict On
            ''' requires an explicit CInt.
            ''' </summary>
            Public Bigub As Integer
            Public Bon As Integer
            Public ChkTime As Integer
            Public Chong As Integer
            Public Chongto As Integer
            Public Chung As Integer
            Public encType As String
            Public Gigan As Integer
            Public Gyobu As Integer
            Public Jy As String
            Public Time As String
            Public Toyak As Integer
            Public Caltext As String
            Public Gongdong As String
            Public Simsa As String
            Public SisulKiho As String
            Public sjGubun As String
            Public Stat As String
            Public docKind As String
            Public docMeonheo As String
            Public Etc1 As String
            Public Etc2 As String
            Public bohunGubun As String
            Public Etc7 As String
            Public dcCert As String
            Public disNumber As String
            Public docCert As String
            Public Etc12 As String
            Public Etc13 As String
            Public Etc14 As String
            Public Etc15 As String
            Public Etc3 As String
            Public Etc4 As String
            Public Etc5 As String
            Public Etc6 As String
            Public Etc8 As String
            Public inCert As String
            Public Np As String
            Public skCode As String
            Public skKwamok As String
            Public upCert As String
            Public Vcode As String

            ''' <summary>
            ''' Resets each field: strings to "" and numbers to 0. A record declared with Dim starts
            ''' with Nothing strings, where = "" comparisons still succeed but calls such as Trim or
            ''' Length throw NullReferenceException. After this call those calls work on every
            ''' string field. The assignments are independent, so their order does not matter, but a
            ''' newly added field needs its own line here or it keeps its old value when the record
            ''' is reused.
            ''' </summary>
            Public Sub Initialize()
                Ymd = ""
                Chart = ""
                Yuhyung = ""
                Jinchal = ""
                Weibgu = ""
                Saup = ""
                Auto = 0
                Suname = ""
                Dd = ""
                Jongbl = ""
                Piboname = ""
                SaupKiho = ""
                Jumin = ""
                Jungno = ""
                Etc10 = ""
                Etc11 = ""
                Chojae = ""
                Kwamok = ""
                Gongsang = ""
                Sex = ""
                Yewe = ""
                teChongto = 0
                birthDay = ""
                Age = ""
                Username = ""
                Gongje = ""
                Etc9 = ""
                sjHuhyu = ""
                Bigub = 0
                Bon = 0
                ChkTime = 0
                Chong = 0
                Chongto = 0
                Chung = 0
                encType = ""
                Gigan = 0
                Gyobu = 0
                Jy = ""
                Time = ""
                Toyak = 0
                Caltext = ""
                Gongdong = ""
                Simsa = ""
                SisulKiho = ""
                sjGubun = ""
                Stat = ""
                docKind = ""
                docMeonheo = ""
                Etc1 = ""
                Etc2 = ""
                bohunGubun = ""
                Etc7 = ""
                dcCert = ""
                disNumber = ""
                docCert = ""
                Etc12 = ""
                Etc13 = ""
                Etc14 = ""
                Etc15 = ""
                Etc3 = ""
                Etc4 = ""
                Etc5 = ""
                Etc6 = ""
                Etc8 = ""
                inCert = ""
                Np = ""
                skCode = ""
                skKwamok = ""
                upCert = ""
                Vcode = ""
            End Sub
        End Structure

        ''' <summary>
        ''' Declares its own Chart, Suname, Jumin, Sex and birthDay fields, which jrRecord and
        ''' itRecord also declare. Each record holds these independently, so changing one record's
        ''' copy leaves the others unchanged.
        ''' </summary>
        Public Structure wjRecord
            Public Auto As Double
            Public Chart As String
            Public Suname As String
            Public Fymd As String
            Public Jumin As String
            Public Bunji As String
            Public birthDay As String
            Public Chamgo As String
            Public Lymd As String
            Public Juso As String
            Public Sex As String
            Public Post As String
            Public Xray As String
            Public Memo As String
            Public Jinchal As String
            Public Tel As String
            Public hpTel As String
            Public Black As String
            Public Email As String
            Public encType As String
            Public Etc1 As String
            Public Etc10 As String
            Public Etc11 As String
            Public Etc12 As String
            Public Etc13 As String
            Public Etc14 As String
            Public Etc15 As String
            Public Etc2 As String
            Public Etc3 As String
            Public Etc4 As String
            Public Etc5 As String
            Public Etc6 As String
            Public Etc7 As String
            Public Etc8 As String
            Public Etc9 As String
            Public Gongje As String
            Public Hanbang As String
            Public ibDC As String
            Public Kwamok As String
            Public Mansung As String
            ''' <summary>
            ''' ptSeq is Integer and Auto is Double; every other field here, Fymd and Lymd included,
            ''' is String. Arithmetic on those needs a conversion first, and text comparison puts
            ''' "9" after "10".
            ''' </summary>
            Public ptSeq As Integer
            Public Um As String
            Public USERNAME As String
            Public weDC As String
            Public Wekuk As String
            Public bigupChk As String
            Public cSuname As String
            Public Marry As String
            Public motherJumin As String
            Public motherName As String
            Public Pregnant As String
            Public Rtf As String
            Public HpNo As String

            ''' <summary>
            ''' Works in place on a local variable or an array element. When the record is read
            ''' through a List(Of wjRecord) indexer or a property, VB calls the method on a
            ''' temporary copy, so the stored record keeps its values.
            ''' </summary>
            Public Sub Initialize()
                Auto = 0
                Chart = ""
                Suname = ""
                Fymd = ""
                Jumin = ""
                Bunji = ""
                birthDay = ""
                Chamgo = ""
                Lymd = ""
                Juso = ""
                Sex = ""
                Post = ""
                Xray = ""
                Memo = ""
                Jinchal = ""
                Tel = ""
                hpTel = ""
                Black = ""
                Email = ""
                encType = ""
                Etc1 = ""
                Etc10 = ""
                Etc11 = ""
                Etc12 = ""
                Etc13 = ""
                Etc14 = ""
                Etc15 = ""
                Etc2 = ""
                Etc3 = ""
                Etc4 = ""
                Etc5 = ""
                Etc6 = ""
                Etc7 = ""
                Etc8 = ""
                Etc9 = ""
                Gongje = ""
                Hanbang = ""
                ibDC = ""
                Kwamok = ""
                Mansung = ""
                ptSeq = 0
                Um = ""
                USERNAME = ""
                weDC = ""
                Wekuk = ""
                bigupChk = ""
                cSuname = ""
                Marry = ""
                motherJumin = ""
                motherName = ""
                Pregnant = ""
                Rtf = ""
                HpNo = ""
            End Sub
        End Structure

        ''' <summary>
        ''' The largest record, with 119 fields. Thirteen are Double (Chongto, Ilto, Haesu, Danga,
        ''' Auto, jrAuto, Htoyak, OrderChongto, Gyobu, Jumsu, Kumak, AddPct, MinusPct) and eight are
        ''' Integer (Dup, mIlto, rIlto, bIlto, dIlto, lIlto, mcAuto, pIlto). The rest are Strings.
        ''' </summary>
        Public Structure jyRecord
            Public ysCode As String
            Public Chongto As Double
            Public Wecode As String
            Public hCode As String
            Public Dup As Integer
            Public Ymd As String
            ''' <summary>
            ''' Ilto and Haesu are Double, while the mIlto-style fields below are Integer. An
            ''' expression mixing them widens to Double, so 1.5 times 3 gives 4.5. Storing that
            ''' result back into an Integer field rounds half to even, to 4.
            ''' </summary>
            Public Ilto As Double
            Public Haesu As Double
            Public Jinchal As String
            Public yCode As String
            Public mCode As String
            Public Danga As Double
            Public Gu As String
            Public Myung As String
            Public Yuhyung As String
            Public Auto As Double
            Public Weibgu As String
            Public Dd As String
            ''' <summary>
            ''' jrAuto has the same Double type as jrRecord.Auto, so a value copied from one to the
            ''' other keeps its exact number without conversion.
            ''' </summary>
            Public jrAuto As Double
            Public Chart As String
            Public Etc10 As String
            Public Etc8 As String
            Public Etc9 As String
            Public Saup As String
            Public Htoyak As Double
            Public mIlto As Integer
            Public rIlto As Integer
            Public TewonYak As String
            Public OrderChongto As Double
            Public OrderDay As String
            Public dpCode As String
            Public dpGubun As String
            Public Gyobu As Double
            Public Yongbup As String
            Public bCode As String
            Public Simya As String
            Public SutakKiho As String
            Public Chamgo As String
            Public Gumsaymd As String
            Public Username As String
            Public bIlto As Integer
            Public Bs As String
            Public Changeymd As String
            Public dIlto As Integer
            Public Extendcode As String
            Public Giwang As String
            Public gsChk As String
            Public jCode As String
            Public Jumsu As Double
            Public lIlto As Integer
            Public Send As String
            Public Sutakgu As String
            Public Yakgu As String
            Public ybChasu As String
            ''' <summary>
            ''' Kumak, Danga and the other Double fields use binary floating point, so 0.1 + 0.2
            ''' gives 0.30000000000000004. An equality test on these fields needs rounding or a
            ''' tolerance to match decimal expectations.
            ''' </summary>
            Public Kumak As Double
            Public Hyul1 As String
            Public Hyul2 As String
            Public Hyul3 As String
            Public mcAuto As Integer
            Public Yoyangno As String
            Public Basis As String
            Public Chim As String
            Public mcCode As String
            Public seCode As String
            Public Yewe As String
            Public Amp As String
            Public Gasan As String
            Public actCert As String
            Public actDate As String
            Public actUser As String
            Public AddPct As Double
            Public dcCert As String
            Public dcDate As String
            Public dcUser As String
            Public docCert As String
            Public docDate As String
            Public docUser As String
            Public durNumber As String
            Public Etc11 As String
            Public Etc12 As String
            Public Etc13 As String
            Public Etc14 As String
            Public Etc15 As String
            Public Etc16 As String
            Public Etc17 As String
            Public Etc18 As String
            Public Etc19 As String
            Public Etc2 As String
            Public Etc20 As String
            Public Etc3 As String
            Public Etc4 As String
            Public Etc5 As String
            Public Etc6 As String
            Public Etc7 As String
            Public inCert As String
            Public Jkymd As String
            Public MinusPct As Double
            Public orderNumber As String
            Public pIlto As Integer
            Public puCert As String
            Public puDate As String
            Public puUser As String
            Public smChk As String
            Public Sungbun As String
            Public Tejang As String
            Public upCert As String
            Public upUser As String
            Public dCode As String
            Public ghChk As String
            Public Jy1 As String
            Public Jy2 As String
            Public Jy3 As String
            Public Jy4 As String
            Public maChk As String
            Public naiChk As String
            Public noinChk As String
            Public weChk As String
            Public xrayChk As String
            Public ycodeChk As String

            ''' <summary>
            ''' Sets the 21 numeric fields to 0 and the remaining 98 String fields to "". A field
            ''' whose type changes between numeric and String must also have its reset value changed
            ''' here, or the assignment becomes a conversion.
            ''' </summary>
            Public Sub Initialize()
                ysCode = ""
                Chongto = 0
                Wecode = ""
                hCode = ""
                Dup = 0
                Ymd = ""
                Ilto = 0
                Haesu = 0
                Jinchal = ""
                yCode = ""
                mCode = ""
                Danga = 0
                Gu = ""
                Myung = ""
                Yuhyung = ""
                Auto = 0
                Weibgu = ""
                Dd = ""
                jrAuto = 0
                Chart = ""
                Etc10 = ""
                Etc8 = ""
                Etc9 = ""
                Saup = ""
                Htoyak = 0
                mIlto = 0
                rIlto = 0
                TewonYak = ""
                OrderChongto = 0
                OrderDay = ""
                dpCode = ""
                dpGubun = ""
                Gyobu = 0
                Yongbup = ""
                bCode = ""
                Simya = ""
                SutakKiho = ""
                Chamgo = ""
                Gumsaymd = ""
                Username = ""
                bIlto = 0
                Bs = ""
                Changeymd = ""
                dIlto = 0
                Extendcode = ""
                Giwang = ""
                gsChk = ""
                jCode = ""
                Jumsu = 0
                lIlto = 0
                Send = ""
                Sutakgu = ""
                Yakgu = ""
                ybChasu = ""
                Kumak = 0
                Hyul1 = ""
                Hyul2 = ""
                Hyul3 = ""
                mcAuto = 0
                Yoyangno = ""
                Basis = ""
                Chim = ""
                mcCode = ""
                seCode = ""
                Yewe = ""
                Amp = ""
                Gasan = ""
                actCert = ""
                actDate = ""
                actUser = ""
                AddPct = 0
                dcCert = ""
                dcDate = ""
                dcUser = ""
                docCert = ""
                docDate = ""
                docUser = ""
                durNumber = ""
                Etc11 = ""
                Etc12 = ""
                Etc13 = ""
                Etc14 = ""
                Etc15 = ""
                Etc16 = ""
                Etc17 = ""
                Etc18 = ""
                Etc19 = ""
                Etc2 = ""
                Etc20 = ""
                Etc3 = ""
                Etc4 = ""
                Etc5 = ""
                Etc6 = ""
                Etc7 = ""
                inCert = ""
                Jkymd = ""
                MinusPct = 0
                orderNumber = ""
                pIlto = 0
                puCert = ""
                puDate = ""
                puUser = ""
                smChk = ""
                Sungbun = ""
                Tejang = ""
                upCert = ""
                upUser = ""
                dCode = ""
                ghChk = ""
                Jy1 = ""
                Jy2 = ""
                Jy3 = ""
                Jy4 = ""
                maChk = ""
                naiChk = ""
                noinChk = ""
                weChk = ""
                xrayChk = ""
                ycodeChk = ""
            End Sub
        End Structure

        ''' <summary>
        ''' itAuto, bonKumak and Auto are Double, ToyakIlsu is Integer, and the other 28 fields are
        ''' Strings. itAuto shares its Double type with itRecord.Auto.
        ''' </summary>
        Public Structure ichRecord
            Public Startymd As String
            Public Endymd As String
            Public Yuhyung As String
            Public TeTime As String
            Public Gubun As String
            Public Ibymd As String
            Public Chart As String
            Public Etc2 As String
            Public Etc4 As String
            Public Jabo As String
            Public Saup As String
            Public Kwamok As String
            Public itAuto As Double
            Public Etc5 As String
            Public inUser As String
            Public bonKumak As Double
            Public Etc1 As String
            Public Etc3 As String
            Public Sang As String
            Public simChk As String
            ''' <summary>
            ''' ToyakIlsu is Integer here but Double in careSupplyRecord, where admToyakIlsu is a
            ''' String. Copying the Double rounds half to even, so 4.5 becomes 4. Copying the String
            ''' parses text and throws InvalidCastException for text that is not a number.
            ''' </summary>
            Public ToyakIlsu As Integer
            Public Etc9 As String
            Public Auto As Double
            Public Etc10 As String
            Public Etc11 As String
            Public Etc12 As String
            Public Etc13 As String
            Public Etc14 As String
            Public Etc6 As String
            Public Etc7 As String
            Public Etc8 As String
            Public Etc15 As String

            ''' <summary>
            ''' Resets the four numeric fields to 0 and the 28 strings to "". A record reused in a
            ''' loop without this call keeps values from the previous pass in any field that pass
            ''' does not assign.
            ''' </summary>
            Public Sub Initialize()
                Startymd = ""
                Endymd = ""
                Yuhyung = ""
                TeTime = ""
                Gubun = ""
                Ibymd = ""
                Chart = ""
                Etc2 = ""
                Etc4 = ""
                Jabo = ""
                Saup = ""
                Kwamok = ""
                itAuto = 0
                Etc5 = ""
                inUser = ""
                bonKumak = 0
                Etc1 = ""
                Etc3 = ""
                Sang = ""
                simChk = ""
                ToyakIlsu = 0
                Etc9 = ""
                Auto = 0
                Etc10 = ""
                Etc11 = ""
                Etc12 = ""
                Etc13 = ""
                Etc14 = ""
                Etc6 = ""
                Etc7 = ""
                Etc8 = ""
                Etc15 = ""
            End Sub
        End Structure

        ''' <summary>
        ''' Besides the String fields, Auto and sangKumak are Double and Etc19 is Integer, giving 52
        ''' fields in all.
        ''' </summary>
        Public Structure itRecord
            Public Ibymd As String
            Public Teymd As String
            Public Chart As String
            Public Gubun As String
            Public TeTime As String
            Public Auto As Double
            Public Jinchal As String
            Public bsCode As String
            Public Suname As String
            Public Saup As String
            Public Etc2 As String
            Public IbTime As String
            Public Gongsang As String
            Public Fymd As String
            Public Jumin As String
            Public birthDay As String
            Public Sex As String
            Public Chojae As String
            Public doLoad As String
            Public ibLoad As String
            Public Chamgo As String
            Public encType As String
            Public Username As String
            Public Etc1 As String
            Public Etc3 As String
            Public Etc5 As String
            Public sangGubun As String
            Public Etc4 As String
            Public teDaegi As String
            Public Gongje As String
            Public GuardianName As String
            Public GuardianTel As String
            Public Chamoney As String
            Public drgCode As String
            Public Etc10 As String
            Public Etc11 As String
            Public Etc12 As String
            Public Etc13 As String
            Public Etc14 As String
            Public Etc6 As String
            Public Etc7 As String
            Public Etc8 As String
            Public Etc9 As String
            Public Group As String
            Public GuardianName2 As String
            Public GuardianTel2 As String
            Public Ing As String
            Public Np As String
            Public sangKumak As Double
            Public Sikdae As String
            Public Etc15 As String
            ''' <summary>
            ''' Unlike the String Etc fields beside it, Etc19 is Integer. Code that handles the Etc
            ''' fields alike as text must convert it, and CStr(0) gives "0".
            ''' </summary>
            Public Etc19 As Integer

            ''' <summary>
            ''' After this call Auto, sangKumak and Etc19 are 0 and the other 49 fields are "". A
            ''' reset record therefore cannot be told apart from one whose strings were set empty on
            ''' purpose.
            ''' </summary>
            Public Sub Initialize()
                Ibymd = ""
                Teymd = ""
                Chart = ""
                Gubun = ""
                TeTime = ""
                Auto = 0
                Jinchal = ""
                bsCode = ""
                Suname = ""
                Saup = ""
                Etc2 = ""
                IbTime = ""
                Gongsang = ""
                Fymd = ""
                Jumin = ""
                birthDay = ""
                Sex = ""
                Chojae = ""
                doLoad = ""
                ibLoad = ""
                Chamgo = ""
                encType = ""
                Username = ""
                Etc1 = ""
                Etc3 = ""
                Etc5 = ""
                sangGubun = ""
                Etc4 = ""
                teDaegi = ""
                Gongje = ""
                GuardianName = ""
                GuardianTel = ""
                Chamoney = ""
                drgCode = ""
                Etc10 = ""
                Etc11 = ""
                Etc12 = ""
                Etc13 = ""
                Etc14 = ""
                Etc6 = ""
                Etc7 = ""
                Etc8 = ""
                Etc9 = ""
                Group = ""
                GuardianName2 = ""
                GuardianTel2 = ""
                Ing = ""
                Np = ""
                sangKumak = 0
                Sikdae = ""
                Etc15 = ""
                Etc19 = 0
            End Sub
        End Structure

        ''' <summary>
        ''' Auto and wjAuto are the only numeric fields, both Double. wjAuto matches the type of
        ''' wjRecord.Auto, and the other 22 fields, Chymd, Okymd and Sagoymd among them, are text.
        ''' </summary>
        Public Structure bhRecord
            Public Yuhyung As String
            Public Chymd As String
            Public Piboname As String
            Public Jungno As String
            ''' <summary>
            ''' Spelled saupKiho here and SaupKiho in jrRecord and jnRecord. VB identifiers are
            ''' case-insensitive, so either spelling compiles against this field.
            ''' </summary>
            Public saupKiho As String
            Public Chart As String
            Public Jongbl As String
            Public Auto As Double
            Public Kwange As String
            Public Sungkiho As String
            Public Upchemyung As String
            Public wjAuto As Double
            Public encType As String
            Public acceptNO As String
            Public vouchNO As String
            Public Okymd As String
            Public Sagoymd As String
            Public Pibojumin As String
            Public USERNAME As String
            Public Etc1 As String
            Public Etc2 As String
            Public Etc3 As String
            Public Etc4 As String
            Public Etc5 As String

            ''' <summary>
            ''' Sets the two Double fields to 0 and the 22 strings to "", so later Trim or Length
            ''' calls on these strings do not fail on Nothing.
            ''' </summary>
            Public Sub Initialize()
                Yuhyung = ""
                Chymd = ""
                Piboname = ""
                Jungno = ""
                saupKiho = ""
                Chart = ""
                Jongbl = ""
                Auto = 0
                Kwange = ""
                Sungkiho = ""
                Upchemyung = ""
                wjAuto = 0
                encType = ""
                acceptNO = ""
                vouchNO = ""
                Okymd = ""
                Sagoymd = ""
                Pibojumin = ""
                USERNAME = ""
                Etc1 = ""
                Etc2 = ""
                Etc3 = ""
                Etc4 = ""
                Etc5 = ""
            End Sub
        End Structure

        ''' <summary>
        ''' Has a Double jrAuto but no Auto field of its own. Dup is its only Integer field; Js1 to
        ''' Js3, Symd, inDate and the Etc fields are all Strings.
        ''' </summary>
        Public Structure jsRecord
            Public Ymd As String
            Public skCode As String
            Public Kwamok As String
            Public SpecialCode As String
            Public Part As String
            Public Result As String
            Public Sanghae As String
            Public Username As String
            Public Chart As String
            Public Dd As String
            Public docKind As String
            Public docMeonheo As String
            Public Dup As Integer
            Public Jinchal As String
            Public jrAuto As Double
            Public Saup As String
            Public Weibgu As String
            Public Yuhyung As String
            Public Js1 As String
            Public Js2 As String
            Public Js3 As String
            Public Symd As String
            Public Etc4 As String
            Public Etc1 As String
            Public Etc10 As String
            Public Etc2 As String
            Public Etc3 As String
            Public Etc5 As String
            Public Etc6 As String
            Public Etc7 As String
            Public Etc8 As String
            Public Etc9 As String
            Public inDate As String
            Public skMyung As String

            ''' <summary>
            ''' Resets jrAuto and Dup to 0 and the 32 String fields to "". Because the record is a
            ''' value type, calling this on a ByVal parameter leaves the caller's record unchanged.
            ''' </summary>
            Public Sub Initialize()
                Ymd = ""
                skCode = ""
                Kwamok = ""
                SpecialCode = ""
                Part = ""
                Result = ""
                Sanghae = ""
                Username = ""
                Chart = ""
                Dd = ""
                docKind = ""
                docMeonheo = ""
                Dup = 0
                Jinchal = ""
                jrAuto = 0
                Saup = ""
                Weibgu = ""
                Yuhyung = ""
                Js1 = ""
                Js2 = ""
                Js3 = ""
                Symd = ""
                Etc4 = ""
                Etc1 = ""
                Etc10 = ""
                Etc2 = ""
                Etc3 = ""
                Etc5 = ""
                Etc6 = ""
                Etc7 = ""
                Etc8 = ""
                Etc9 = ""
                inDate = ""
                skMyung = ""
            End Sub
        End Structure

        ''' <summary>
        ''' Carries two Integer fields, Dup and jyDup. jyDup has the same Integer type as
        ''' jyRecord.Dup, so that value can be copied across without conversion.
        ''' </summary>
        Public Structure jcRecord
            Public Chamgo As String
            Public chGubun As String
            Public spCode As String
            Public Username As String
            Public Chart As String
            Public Dd As String
            Public Dup As Integer
            Public Jinchal As String
            Public jrAuto As Double
            Public jyDup As Integer
            Public Saup As String
            Public spGubun As String
            Public Weibgu As String
            Public Ymd As String
            Public ysCode As String
            Public Yuhyung As String
            Public Etc1 As String
            Public Etc2 As String
            Public Etc3 As String
            Public Etc4 As String
            Public Etc5 As String
            Public inDate As String

            ''' <summary>
            ''' Sets Dup, jyDup and jrAuto to 0 and the 19 String fields to "".
            ''' </summary>
            Public Sub Initialize()
                Chamgo = ""
                chGubun = ""
                spCode = ""
                Username = ""
                Chart = ""
                Dd = ""
                Dup = 0
                Jinchal = ""
                jrAuto = 0
                jyDup = 0
                Saup = ""
                spGubun = ""
                Weibgu = ""
                Ymd = ""
                ysCode = ""
                Yuhyung = ""
                Etc1 = ""
                Etc2 = ""
                Etc3 = ""
                Etc4 = ""
                Etc5 = ""
                inDate = ""
            End Sub
        End Structure

        ''' <summary>
        ''' Fields sharing a stem can have different types here. Ilsu and ToyakIlsu are Double,
        ''' while admIlsu and admToyakIlsu are String. dmdRest, m2dmdRest and admdmdRest are Double,
        ''' while candmdRest is Integer. Gyobu is String here but numeric in jrRecord, jyRecord and
        ''' kbRecord.
        ''' </summary>
        Public Structure careSupplyRecord
            Public skCode As String
            Public Gyobu As String
            Public GyobuYN As String
            Public m2Specialcode As String
            Public admNumber As String
            Public bonGubun As String
            Public bonKumak As Double
            Public Chart As String
            Public chungKumak As Double
            Public disNumber As String
            ''' <summary>
            ''' Declared As Object, unlike the Double amounts around it, so it can hold a boxed
            ''' number or text. Initialize stores the String "" in it, so code reading it right
            ''' after a reset receives a String.
            ''' </summary>
            Public dmdKumak As Object
            Public dmdRest As Double
            Public Etc1 As String
            Public Etc2 As String
            Public Ilsu As Double
            Public inGubun As String
            Public Jinchal As String
            Public m2requestYn As String
            Public requestYn As String
            Public Saup As String
            Public Specialcode As String
            Public ToyakIlsu As Double
            Public Weibgu As String
            Public Ymd As String
            Public Yuhyung As String
            Public admbonGubun As String
            Public admbonKumak As Double
            Public admchungKumak As Double
            Public admDate As String
            Public admdisNumber As String
            Public admdmdKumak As Double
            Public admdmdRest As Double
            Public admGyobu As String
            Public admGyobuYN As String
            Public admIlsu As String
            Public adminGubun As String
            ''' <summary>
            ''' The preg fields and their prefixed variants are Integer, while bonKumak, chungKumak
            ''' and admdmdKumak are Double. A mixed expression widens to Double, and storing the
            ''' result back into an Integer field rounds half to even, so 10.5 becomes 10.
            ''' </summary>
            Public admpregBigup As Integer
            Public admpregKumak As Integer
            Public admpregRest As Integer
            Public admpregYn As String
            Public admProgram As String
            Public admrequestYn As String
            Public admskCode As String
            Public admSpecialcode As String
            Public admToyakIlsu As String
            Public admType As String
            Public Auto As Double
            Public Baby As String
            Public canclientInfo As String
            Public canclientJumin As String
            Public canDate As String
            Public candmdRest As Integer
            Public canpregRest As Integer
            Public canType As String
            Public clientInfo As String
            Public clientJumin As String
            Public etc10 As String
            Public Etc11 As String
            Public Etc12 As String
            Public Etc13 As String
            Public Etc14 As String
            Public Etc15 As String
            Public Etc3 As String
            Public Etc4 As String
            Public Etc5 As String
            Public Etc6 As String
            Public Etc7 As String
            Public Etc8 As String
            Public etc9 As String
            Public Gubun As String
            Public Jongbl As String
            Public Jumin As String
            Public Kwamok As String
            Public m2dmdRest As Double
            Public m2pregRest As Integer
            Public m2pregYn As String
            Public m2Resymd As String
            Public m2yKiho1 As String
            Public m2yKiho2 As String
            Public m2yKiho3 As String
            Public m2yKiho4 As String
            Public m2yMyung1 As String
            Public m2yMyung2 As String
            Public m2yMyung3 As String
            Public m2yMyung4 As String
            Public motherJumin As String
            Public outKiho As String
            Public pregBigup As Integer
            Public pregKumak As Integer
            Public pregRest As Integer
            Public pregYn As String
            Public sendDate As String
            Public Suname As String

            ''' <summary>
            ''' The reset value follows each field's type. Double and Integer fields get 0, the
            ''' String-typed admIlsu and admToyakIlsu get "", and the Object dmdKumak gets the
            ''' String "" rather than a numeric 0.
            ''' </summary>
            Public Sub Initialize()
                skCode = ""
                Gyobu = ""
                GyobuYN = ""
                m2Specialcode = ""
                admNumber = ""
                bonGubun = ""
                bonKumak = 0
                Chart = ""
                chungKumak = 0
                disNumber = ""
                dmdKumak = ""
                dmdRest = 0
                Etc1 = ""
                Etc2 = ""
                Ilsu = 0
                inGubun = ""
                Jinchal = ""
                m2requestYn = ""
                requestYn = ""
                Saup = ""
                Specialcode = ""
                ToyakIlsu = 0
                Weibgu = ""
                Ymd = ""
                Yuhyung = ""
                admbonGubun = ""
                admbonKumak = 0
                admchungKumak = 0
                admDate = ""
                admdisNumber = ""
                admdmdKumak = 0
                admdmdRest = 0
                admGyobu = ""
                admGyobuYN = ""
                admIlsu = ""
                adminGubun = ""
                admpregBigup = 0
                admpregKumak = 0
                admpregRest = 0
                admpregYn = ""
                admProgram = ""
                admrequestYn = ""
                admskCode = ""
                admSpecialcode = ""
                admToyakIlsu = ""
                admType = ""
                Auto = 0
                Baby = ""
                canclientInfo = ""
                canclientJumin = ""
                canDate = ""
                candmdRest = 0
                canpregRest = 0
                canType = ""
                clientInfo = ""
                clientJumin = ""
                etc10 = ""
                Etc11 = ""
                Etc12 = ""
                Etc13 = ""
                Etc14 = ""
                Etc15 = ""
                Etc3 = ""
                Etc4 = ""
                Etc5 = ""
                Etc6 = ""
                Etc7 = ""
                Etc8 = ""
                etc9 = ""
                Gubun = ""
                Jongbl = ""
                Jumin = ""
                Kwamok = ""
                m2dmdRest = 0
                m2pregRest = 0
                m2pregYn = ""
                m2Resymd = ""
                m2yKiho1 = ""
                m2yKiho2 = ""
                m2yKiho3 = ""
                m2yKiho4 = ""
                m2yMyung1 = ""
                m2yMyung2 = ""
                m2yMyung3 = ""
                m2yMyung4 = ""
                motherJumin = ""
                outKiho = ""
                pregBigup = 0
                pregKumak = 0
                pregRest = 0
                pregYn = ""
                sendDate = ""
                Suname = ""
            End Sub
        End Structure

        ''' <summary>
        ''' All 14 fields are Strings, so Initialize has no numeric field to reset. Jungno, Piboname
        ''' and SaupKiho are String here and in jrRecord, so values copy across directly.
        ''' </summary>
        Public Structure jnRecord
            Public Chart As String
            Public Jinchal As String
            Public Jongbl As String
            Public Jumin As String
            Public Jungno As String
            Public Piboname As String
            Public Saup As String
            Public SaupKiho As String
            Public Suname As String
            Public Username As String
            Public Weibgu As String
            Public Yuhyung As String
            Public Gongje As String
            Public Gongsang As String

            ''' <summary>
            ''' Sets each of the 14 strings to "". Without this call a freshly declared jnRecord
            ''' holds Nothing in every field.
            ''' </summary>
            Public Sub Initialize()
                Chart = ""
                Jinchal = ""
                Jongbl = ""
                Jumin = ""
                Jungno = ""
                Piboname = ""
                Saup = ""
                SaupKiho = ""
                Suname = ""
                Username = ""
                Weibgu = ""
                Yuhyung = ""
                Gongje = ""
                Gongsang = ""
            End Sub
        End Structure

        ''' <summary>
        ''' itAuto and Auto are the only numeric fields, both Double. Ibymd, Ymd and Time are
        ''' Strings, so comparing them orders by characters.
        ''' </summary>
        Public Structure bshRecord
            Public bsCode As String
            Public Ibymd As String
            Public Ymd As String
            Public Chart As String
            Public itAuto As Double
            Public Jinchal As String
            Public Time As String
            Public Auto As Double
            Public Sayu As String
            Public inUser As String
            Public Etc1 As String
            Public Etc2 As String
            Public Etc3 As String

            ''' <summary>
            ''' Resets itAuto and Auto to 0 and the 11 String fields to "".
            ''' </summary>
            Public Sub Initialize()
                bsCode = ""
                Ibymd = ""
                Ymd = ""
                Chart = ""
                itAuto = 0
                Jinchal = ""
                Time = ""
                Auto = 0
                Sayu = ""
                inUser = ""
                Etc1 = ""
                Etc2 = ""
                Etc3 = ""
            End Sub
        End Structure

        ''' <summary>
        ''' Gyobu, Chongto and Gigan are Double here but Integer in jrRecord. Copying them into a
        ''' jrRecord under Option Strict Off rounds half to even, so 7.5 becomes 8 and 6.5 becomes
        ''' 6, and values above 2,147,483,647 overflow.
        ''' </summary>
        Public Structure kbRecord
            Public Gyobu As Double
            Public Chart As String
            Public Chongto As Double
            Public Dd As String
            Public Gigan As Double
            Public Jinchal As String
            Public jrAuto As Double
            Public Saup As String
            Public Weibgu As String
            Public Ymd As String
            Public Yuhyung As String
            Public Etc1 As String
            Public Etc2 As String
            Public Etc3 As String
            Public Etc4 As String
            Public Etc5 As String
            Public inDate As String

            ''' <summary>
            ''' Sets the four Double fields to 0 and the 13 String fields to "". Calling it on a
            ''' List element read through the indexer resets only a temporary copy.
            ''' </summary>
            Public Sub Initialize()
                Gyobu = 0
                Chart = ""
                Chongto = 0
                Dd = ""
                Gigan = 0
                Jinchal = ""
                jrAuto = 0
                Saup = ""
                Weibgu = ""
                Ymd = ""
                Yuhyung = ""
                Etc1 = ""
                Etc2 = ""
                Etc3 = ""
                Etc4 = ""
                Etc5 = ""
                inDate = ""
            End Sub
        End Structure

        ''' <summary>
        ''' The smallest record: seven String fields and no numeric member. hCode, mCode, Gu,
        ''' Sutakgu, Yakgu and Yewe share their names and String type with jyRecord fields, so one
        ''' can be filled from the other without conversion.
        ''' </summary>
        Public Structure wysRecord
            Public hCode As String
            Public Sutakgu As String
            Public Yewe As String
            Public Yakgu As String
            Public korMyung As String
            Public mCode As String
            Public Gu As String

            ''' <summary>
            ''' Sets the seven strings to "". With no numeric fields, a reset wysRecord looks the
            ''' same as one whose strings were all cleared by hand.
            ''' </summary>
            Public Sub Initialize()
                hCode = ""
                Sutakgu = ""
                Yewe = ""
                Yakgu = ""
                korMyung = ""
                mCode = ""
                Gu = ""
            End Sub
        End Structure

    End Class

End Namespace
