' The class the treatment conversions load at run time with
' DllReflection("pelnodexCalculate.dll", "clsCalculate") and call late-bound: each *ReadFrom*
' fills one record of pelnodexCalculateStructure from a row of the table that clsConnection's
' create routine makes (jr, jc, jy, hanbang jy, js, it, ich), and ysReadFromCode(H) reads a fee or
' drug code from ys / hys with its price row in jk / hjk on the target database.
Namespace pelnodexCalculate

    ''' <summary>
    ''' Holds no fields of its own, so each reader depends only on the row it is given. The
    ''' exception is ysRead, which uses modCommon's shared myCon and WSREC.DBDir, so DbConLoad must
    ''' already have opened the connection before any code lookup. Every reader looks its columns up
    ''' by name, and a DataRow throws ArgumentException for a column its table lacks. A row
    ''' therefore has to come from a query that selects every column its reader names.
    ''' </summary>
    Public Class clsCalculate

        ''' <summary>Text of a column, trimmed; NULL gives "".</summary>
        Private Function Txt(ByVal dR As DataRow, ByVal column As String) As String
            ' dR(column) & "" turns DBNull into text before Trim, so " 01 " gives "01" and NULL
            ' gives "". A column missing from the row's table throws rather than giving "".
            Return Trim(dR(column) & "")
        End Function

        ''' <summary>Number of a column; NULL or text that is no number gives 0.</summary>
        Private Function Num(ByVal dR As DataRow, ByVal column As String) As Double
            ' IsNumeric guards CDbl, so " 15 " gives 15 while DBNull and "12a" both fall through
            ' to 0. Downstream, a blank, NULL or malformed amount therefore looks the same as a
            ' real zero.
            If IsNumeric(dR(column)) Then Return CDbl(dR(column))
            Return 0
        End Function

        ''' <summary>
        ''' The resident number: the decrypted copy the screens select beside the stored column
        ''' (Decryptsql("jr_jumin", "jrjumin")) when the row has it, else the stored column.
        ''' </summary>
        Private Function JuminOf(ByVal dR As DataRow, ByVal column As String, ByVal decrypted As String) As String
            ' Columns.Contains tests the table's schema, not the value. When the query selected
            ' the alias, its value is used even if it is NULL (giving ""), with no fall back to
            ' the stored column.
            If dR.Table.Columns.Contains(decrypted) Then Return Txt(dR, decrypted)
            ' Without the alias the stored column is returned as it is. For a value written
            ' through Encryptsql, that is the hex text and not the plain number.
            Return Txt(dR, column)
        End Function

        ''' <summary>A visit row of a jr table (JrCreate).</summary>
        Public Function jrReadFromDr(ByVal dR As DataRow) As clsCalculateStructure.jrRecord
            ' Initialize runs before any field is set, so a field this reader does not fill keeps
            ' whatever Initialize leaves in it.
            Dim jrR As New clsCalculateStructure.jrRecord
            jrR.Initialize()
            With jrR
                ' Keys, counts and amounts go through Num and everything else through Txt. For
                ' example, a NULL jr_chong becomes 0 while a NULL jr_chart becomes "".
                .Auto = Num(dR, "jr_auto")
                .Saup = Txt(dR, "jr_saup")
                .Weibgu = Txt(dR, "jr_weibgu")
                .Chart = Txt(dR, "jr_chart")
                .Yuhyung = Txt(dR, "jr_yuhyung")
                .Jinchal = Txt(dR, "jr_jinchal")
                .Dd = Txt(dR, "jr_dd")
                .Ymd = Txt(dR, "jr_ymd")
                .Chojae = Txt(dR, "jr_chojae")
                .Yewe = Txt(dR, "jr_yewe")
                .Time = Txt(dR, "jr_time")
                .Jy = Txt(dR, "jr_jy")
                .Gongje = Txt(dR, "jr_gongje")
                .Gongsang = Txt(dR, "jr_gongsang")
                .Toyak = Num(dR, "jr_toyak")
                .Chong = Num(dR, "jr_chong")
                .Bon = Num(dR, "jr_bon")
                .Chung = Num(dR, "jr_chung")
                ' Field and column names do not always match one to one: Bigub is filled from
                ' jr_bigupyeo.
                .Bigub = Num(dR, "jr_bigupyeo")
                .Gyobu = Num(dR, "jr_gyobu")
                .Chongto = Num(dR, "jr_chongto")
                .Gigan = Num(dR, "jr_gigan")
                .ChkTime = Num(dR, "jr_chktime")
                .Username = Txt(dR, "jr_username")
                .Suname = Txt(dR, "jr_suname")
                .Jumin = JuminOf(dR, "jr_jumin", "jrjumin")
                .Sex = Txt(dR, "jr_sex")
                .Age = Txt(dR, "jr_age")
                .SaupKiho = Txt(dR, "jr_saupkiho")
                .Jungno = Txt(dR, "jr_jungno")
                .Piboname = Txt(dR, "jr_piboname")
                .Jongbl = Txt(dR, "jr_jongbl")
                .Kwamok = Txt(dR, "jr_kwamok")
                .SisulKiho = Txt(dR, "jr_sisulkiho")
                .sjHuhyu = Txt(dR, "jr_sjhuhyu")
                .sjGubun = Txt(dR, "jr_sjgubun")
                .Stat = Txt(dR, "jr_stat")
                .Simsa = Txt(dR, "jr_simsa")
                .Gongdong = Txt(dR, "jr_gongdong")
                .Caltext = Txt(dR, "jr_caltext")
                .Vcode = Txt(dR, "jr_vcode")
                .Np = Txt(dR, "jr_np")
                .disNumber = Txt(dR, "jr_disnumber")
                .teChongto = Num(dR, "jr_techongto")
                .inCert = Txt(dR, "jr_incert")
                .docCert = Txt(dR, "jr_doccert")
                .upCert = Txt(dR, "jr_upcert")
                .dcCert = Txt(dR, "jr_dccert")
                .Etc1 = Txt(dR, "jr_etc1")
                .Etc2 = Txt(dR, "jr_etc2")
                .Etc3 = Txt(dR, "jr_etc3")
                .Etc4 = Txt(dR, "jr_etc4")
                .Etc5 = Txt(dR, "jr_etc5")
                .Etc6 = Txt(dR, "jr_etc6")
                .Etc7 = Txt(dR, "jr_etc7")
                .Etc8 = Txt(dR, "jr_etc8")
                .Etc9 = Txt(dR, "jr_etc9")
                .Etc10 = Txt(dR, "jr_etc10")
                .Etc11 = Txt(dR, "jr_etc11")
                .Etc12 = Txt(dR, "jr_etc12")
                .Etc13 = Txt(dR, "jr_etc13")
                .Etc14 = Txt(dR, "jr_etc14")
                .Etc15 = Txt(dR, "jr_etc15")
                ' encType is copied exactly as stored and this reader does not act on it. Which
                ' resident number Jumin got above depends only on the columns the query selected.
                .encType = Txt(dR, "jr_enctype")
                .birthDay = Txt(dR, "jr_birthday")
                .skCode = Txt(dR, "jr_skcode")
                .skKwamok = Txt(dR, "jr_skkwamok")
                .bohunGubun = Txt(dR, "jr_bohungubun")
            End With
            Return jrR
        End Function

        ''' <summary>A contrast/anaesthetic row of a jc table (JcCreate).</summary>
        Public Function jcReadFromRs(ByVal dR As DataRow) As clsCalculateStructure.jcRecord
            ' Same pattern as jrReadFromDr: Initialize first, then one assignment per column.
            Dim jcR As New clsCalculateStructure.jcRecord
            jcR.Initialize()
            With jcR
                ' No jc_auto column is read here; the first key taken is jc_jrauto, through Num,
                ' so NULL gives 0.
                .jrAuto = Num(dR, "jc_jrauto")
                .Saup = Txt(dR, "jc_saup")
                .Weibgu = Txt(dR, "jc_weibgu")
                .Chart = Txt(dR, "jc_chart")
                .Yuhyung = Txt(dR, "jc_yuhyung")
                .Jinchal = Txt(dR, "jc_jinchal")
                .Dd = Txt(dR, "jc_dd")
                .Ymd = Txt(dR, "jc_ymd")
                .Dup = Num(dR, "jc_dup")
                .chGubun = Txt(dR, "jc_chgubun")
                .spGubun = Txt(dR, "jc_spgubun")
                .spCode = Txt(dR, "jc_spcode")
                .ysCode = Txt(dR, "jc_yscode")
                .jyDup = Num(dR, "jc_jydup")
                .Chamgo = Txt(dR, "jc_chamgo")
                .Username = Txt(dR, "jc_username")
                .inDate = Txt(dR, "jc_indate")
                .Etc1 = Txt(dR, "jc_etc1")
                .Etc2 = Txt(dR, "jc_etc2")
                .Etc3 = Txt(dR, "jc_etc3")
                .Etc4 = Txt(dR, "jc_etc4")
                .Etc5 = Txt(dR, "jc_etc5")
            End With
            Return jcR
        End Function

        ''' <summary>An order row of a jy table (JyCreate).</summary>
        Public Function jyReadFromRs(ByVal dR As DataRow) As clsCalculateStructure.jyRecord
            ' Initialize runs first, so fields not assigned below keep its values.
            Dim jyR As New clsCalculateStructure.jyRecord
            jyR.Initialize()
            With jyR
                ' Both the row's own jy_auto and its jy_jrauto are read, and both go through Num.
                .Auto = Num(dR, "jy_auto")
                .jrAuto = Num(dR, "jy_jrauto")
                .Saup = Txt(dR, "jy_saup")
                .Weibgu = Txt(dR, "jy_weibgu")
                .Chart = Txt(dR, "jy_chart")
                .Yuhyung = Txt(dR, "jy_yuhyung")
                .Jinchal = Txt(dR, "jy_jinchal")
                .Dd = Txt(dR, "jy_dd")
                .Ymd = Txt(dR, "jy_ymd")
                .Dup = Num(dR, "jy_dup")
                .mcAuto = Num(dR, "jy_mcauto")
                .ysCode = Txt(dR, "jy_yscode")
                .Myung = Txt(dR, "jy_myung")
                .Gu = Txt(dR, "jy_gu")
                .Wecode = Txt(dR, "jy_wecode")
                .hCode = Txt(dR, "jy_hcode")
                .mCode = Txt(dR, "jy_mcode")
                .Danga = Num(dR, "jy_danga")
                .Jumsu = Num(dR, "jy_jumsu")
                .Ilto = Num(dR, "jy_ilto")
                .Haesu = Num(dR, "jy_haesu")
                .Chongto = Num(dR, "jy_chongto")
                .Htoyak = Num(dR, "jy_htoyak")
                .Yongbup = Txt(dR, "jy_yongbup")
                .Simya = Txt(dR, "jy_simya")
                .Extendcode = Txt(dR, "jy_extendcode")
                .Gyobu = Num(dR, "jy_gyobu")
                .Kumak = Num(dR, "jy_kumak")
                ' Gumsaymd is filled from jy_gumymd; the column name differs from the field name.
                .Gumsaymd = Txt(dR, "jy_gumymd")
                .Changeymd = Txt(dR, "jy_changeymd")
                .gsChk = Txt(dR, "jy_gschk")
                .Username = Txt(dR, "jy_username")
                .Giwang = Txt(dR, "jy_giwang")
                .dpGubun = Txt(dR, "jy_dpgubun")
                .dpCode = Txt(dR, "jy_dpcode")
                .SutakKiho = Txt(dR, "jy_sutakkiho")
                .Send = Txt(dR, "jy_send")
                .bCode = Txt(dR, "jy_bcode")
                .jCode = Txt(dR, "jy_jcode")
                .Chamgo = Txt(dR, "jy_chamgo")
                .Bs = Txt(dR, "jy_bs")
                .rIlto = Num(dR, "jy_rilto")
                .mIlto = Num(dR, "jy_milto")
                .lIlto = Num(dR, "jy_lilto")
                .dIlto = Num(dR, "jy_dilto")
                .bIlto = Num(dR, "jy_bilto")
                .ybChasu = Txt(dR, "jy_ybchasu")
                .OrderDay = Txt(dR, "jy_orderday")
                .OrderChongto = Num(dR, "jy_orderchongto")
                .TewonYak = Txt(dR, "jy_tewonyak")
                .docDate = Txt(dR, "jy_docdate")
                .dcDate = Txt(dR, "jy_dcdate")
                .puDate = Txt(dR, "jy_pudate")
                .actDate = Txt(dR, "jy_actdate")
                .docUser = Txt(dR, "jy_docuser")
                .upUser = Txt(dR, "jy_upuser")
                .dcUser = Txt(dR, "jy_dcuser")
                .puUser = Txt(dR, "jy_puuser")
                .actUser = Txt(dR, "jy_actuser")
                .inCert = Txt(dR, "jy_incert")
                .docCert = Txt(dR, "jy_doccert")
                .upCert = Txt(dR, "jy_upcert")
                .dcCert = Txt(dR, "jy_dccert")
                .puCert = Txt(dR, "jy_pucert")
                .actCert = Txt(dR, "jy_actcert")
                .orderNumber = Txt(dR, "jy_ordernumber")
                .durNumber = Txt(dR, "jy_durnumber")
                .Etc2 = Txt(dR, "jy_etc2")
                .Etc3 = Txt(dR, "jy_etc3")
                .Etc4 = Txt(dR, "jy_etc4")
                .Etc5 = Txt(dR, "jy_etc5")
                .Etc6 = Txt(dR, "jy_etc6")
                .Etc7 = Txt(dR, "jy_etc7")
                .Etc8 = Txt(dR, "jy_etc8")
                .Etc9 = Txt(dR, "jy_etc9")
                .Etc10 = Txt(dR, "jy_etc10")
                .Etc11 = Txt(dR, "jy_etc11")
                .Etc12 = Txt(dR, "jy_etc12")
                .Etc13 = Txt(dR, "jy_etc13")
                .Etc14 = Txt(dR, "jy_etc14")
                .Etc15 = Txt(dR, "jy_etc15")
                .Etc16 = Txt(dR, "jy_etc16")
                .Etc17 = Txt(dR, "jy_etc17")
                .Etc18 = Txt(dR, "jy_etc18")
                .Etc19 = Txt(dR, "jy_etc19")
                .Etc20 = Txt(dR, "jy_etc20")
            End With
            Return jyR
        End Function

        ''' <summary>An order row of a hanbang jy table (hJyCreate): the jy columns and the hanbang ones.</summary>
        Public Function jyReadFromRsH(ByVal dR As DataRow) As clsCalculateStructure.jyRecord
            ' Starts from jyReadFromRs, so a hanbang row must also carry every ordinary jy column
            ' or the indexer throws. Only the six hanbang fields are added on top.
            Dim jyR As clsCalculateStructure.jyRecord = jyReadFromRs(dR)
            With jyR
                .Basis = Txt(dR, "jy_basis")
                .seCode = Txt(dR, "jy_secode")
                .Chim = Txt(dR, "jy_chim")
                .Hyul1 = Txt(dR, "jy_hyul1")
                .Hyul2 = Txt(dR, "jy_hyul2")
                .Hyul3 = Txt(dR, "jy_hyul3")
            End With
            Return jyR
        End Function

        ''' <summary>A claim-detail row of a js table (JsCreate).</summary>
        Public Function jsReadFromRs(ByVal dR As DataRow) As clsCalculateStructure.jsRecord
            ' Initialize runs first; each js column below maps to the field of the same stem.
            Dim jsR As New clsCalculateStructure.jsRecord
            jsR.Initialize()
            With jsR
                ' js rows are read by jc_jrauto-style linkage: js_jrauto goes through Num, so NULL
                ' or text gives 0.
                .jrAuto = Num(dR, "js_jrauto")
                .Saup = Txt(dR, "js_saup")
                .Weibgu = Txt(dR, "js_weibgu")
                .Chart = Txt(dR, "js_chart")
                .Yuhyung = Txt(dR, "js_yuhyung")
                .Jinchal = Txt(dR, "js_jinchal")
                .Dd = Txt(dR, "js_dd")
                .Ymd = Txt(dR, "js_ymd")
                .Dup = Num(dR, "js_dup")
                .skCode = Txt(dR, "js_skcode")
                .Kwamok = Txt(dR, "js_kwamok")
                .Symd = Txt(dR, "js_symd")
                .Sanghae = Txt(dR, "js_sanghae")
                .SpecialCode = Txt(dR, "js_specialcode")
                .Result = Txt(dR, "js_result")
                .Username = Txt(dR, "js_username")
                .Part = Txt(dR, "js_part")
                .docKind = Txt(dR, "js_dockind")
                .docMeonheo = Txt(dR, "js_docmeonheo")
                .inDate = Txt(dR, "js_indate")
                .Etc1 = Txt(dR, "js_etc1")
                .Etc2 = Txt(dR, "js_etc2")
                .Etc3 = Txt(dR, "js_etc3")
                .Etc4 = Txt(dR, "js_etc4")
                .Etc5 = Txt(dR, "js_etc5")
                .Etc6 = Txt(dR, "js_etc6")
                .Etc7 = Txt(dR, "js_etc7")
                .Etc8 = Txt(dR, "js_etc8")
                .Etc9 = Txt(dR, "js_etc9")
                .Etc10 = Txt(dR, "js_etc10")
            End With
            Return jsR
        End Function

        ''' <summary>An admission row of the it table (ItCreate).</summary>
        Public Function itReadFromRs(ByVal dR As DataRow) As clsCalculateStructure.itRecord
            ' Initialize runs first, then one assignment per it column.
            Dim itR As New clsCalculateStructure.itRecord
            itR.Initialize()
            With itR
                .Auto = Num(dR, "it_auto")
                .Chart = Txt(dR, "it_chart")
                .Ibymd = Txt(dR, "it_ibymd")
                .IbTime = Txt(dR, "it_ibtime")
                .Saup = Txt(dR, "it_saup")
                .Fymd = Txt(dR, "it_fymd")
                .Jinchal = Txt(dR, "it_jinchal")
                .Chojae = Txt(dR, "it_chojae")
                .Gubun = Txt(dR, "it_gubun")
                .Suname = Txt(dR, "it_suname")
                ' Uses the alias itjumin, the it counterpart of jrjumin, ahead of the stored
                ' it_jumin.
                .Jumin = JuminOf(dR, "it_jumin", "itjumin")
                .Teymd = Txt(dR, "it_teymd")
                .TeTime = Txt(dR, "it_tetime")
                .bsCode = Txt(dR, "it_bscode")
                ' Chamoney and Sikdae are read as text through Txt, not as numbers.
                .Chamoney = Txt(dR, "it_chamoney")
                .Sikdae = Txt(dR, "it_sikdae")
                .doLoad = Txt(dR, "it_doload")
                .ibLoad = Txt(dR, "it_ibload")
                .Chamgo = Txt(dR, "it_chamgo")
                .Gongsang = Txt(dR, "it_gongsang")
                .Gongje = Txt(dR, "it_gongje")
                .drgCode = Txt(dR, "it_drgcode")
                .teDaegi = Txt(dR, "it_tedaegi")
                .Username = Txt(dR, "it_username")
                .Ing = Txt(dR, "it_ing")
                .Np = Txt(dR, "it_np")
                .Group = Txt(dR, "it_group")
                .sangGubun = Txt(dR, "it_sanggubun")
                ' sangKumak is the only amount here read through Num.
                .sangKumak = Num(dR, "it_sangkumak")
                .encType = Txt(dR, "it_enctype")
                .birthDay = Txt(dR, "it_birthday")
                .Sex = Txt(dR, "it_sex")
                .GuardianName = Txt(dR, "it_guardianname")
                .GuardianTel = Txt(dR, "it_guardiantel")
                .GuardianName2 = Txt(dR, "it_guardianname2")
                .GuardianTel2 = Txt(dR, "it_guardiantel2")
                .Etc1 = Txt(dR, "it_etc1")
                .Etc2 = Txt(dR, "it_etc2")
                .Etc3 = Txt(dR, "it_etc3")
                .Etc4 = Txt(dR, "it_etc4")
                .Etc5 = Txt(dR, "it_etc5")
                .Etc6 = Txt(dR, "it_etc6")
                .Etc7 = Txt(dR, "it_etc7")
                .Etc8 = Txt(dR, "it_etc8")
                .Etc9 = Txt(dR, "it_etc9")
                .Etc10 = Txt(dR, "it_etc10")
                .Etc11 = Txt(dR, "it_etc11")
                .Etc12 = Txt(dR, "it_etc12")
                .Etc13 = Txt(dR, "it_etc13")
                .Etc14 = Txt(dR, "it_etc14")
                .Etc15 = Txt(dR, "it_etc15")
                ' Etc19 goes through Num, unlike Etc1 to Etc15, so text in that column gives 0.
                .Etc19 = Num(dR, "it_etc19")
            End With
            Return itR
        End Function

        ''' <summary>A coverage-period row of the ich table (IchCreate; its columns are ch_*).</summary>
        Public Function ichReadFromRs(ByVal dR As DataRow) As clsCalculateStructure.ichRecord
            ' Initialize runs first; every column read below carries the ch_ prefix.
            Dim ichR As New clsCalculateStructure.ichRecord
            ichR.Initialize()
            With ichR
                .Auto = Num(dR, "ch_auto")
                .itAuto = Num(dR, "ch_itauto")
                .Chart = Txt(dR, "ch_chart")
                .Ibymd = Txt(dR, "ch_ibymd")
                .Saup = Txt(dR, "ch_saup")
                .Yuhyung = Txt(dR, "ch_yuhyung")
                .Startymd = Txt(dR, "ch_startymd")
                .Endymd = Txt(dR, "ch_endymd")
                .Jabo = Txt(dR, "ch_jabo")
                .Kwamok = Txt(dR, "ch_kwamok")
                .Gubun = Txt(dR, "ch_gubun")
                ' ToyakIlsu and bonKumak are the numeric fields and go through Num; the rest are
                ' kept as trimmed text.
                .ToyakIlsu = Num(dR, "ch_toyakilsu")
                .TeTime = Txt(dR, "ch_tetime")
                .simChk = Txt(dR, "ch_simchk")
                .Sang = Txt(dR, "ch_sang")
                .bonKumak = Num(dR, "ch_bonkumak")
                .inUser = Txt(dR, "ch_inuser")
                .Etc1 = Txt(dR, "ch_etc1")
                .Etc2 = Txt(dR, "ch_etc2")
                .Etc3 = Txt(dR, "ch_etc3")
                .Etc4 = Txt(dR, "ch_etc4")
                .Etc5 = Txt(dR, "ch_etc5")
                .Etc6 = Txt(dR, "ch_etc6")
                .Etc7 = Txt(dR, "ch_etc7")
                .Etc8 = Txt(dR, "ch_etc8")
                .Etc9 = Txt(dR, "ch_etc9")
                .Etc10 = Txt(dR, "ch_etc10")
                .Etc11 = Txt(dR, "ch_etc11")
                .Etc12 = Txt(dR, "ch_etc12")
                .Etc13 = Txt(dR, "ch_etc13")
                .Etc14 = Txt(dR, "ch_etc14")
                .Etc15 = Txt(dR, "ch_etc15")
            End With
            Return ichR
        End Function

        ''' <summary>
        ''' A fee or drug code (ys) with its price row (jk) in force on Ymd, on the target database.
        ''' Gu is the pay class of the insurance type: 07 (자동차보험) jk_jbgu, 08 (산재) jk_sjgu,
        ''' else jk_bogu. A code with no such rows gives an empty record (hCode ""). The caller's gu
        ''' chooses a price in the screens' own lookups; the record holds no price, so it is not used.
        ''' </summary>
        Public Function ysReadFromCode(ByVal ysCode As String, ByVal Ymd As String, ByVal Yuhyung As String, ByVal Gu As String) As clsCalculateStructure.wysRecord
            ' Each public wrapper passes a fixed pair of table names, so the names concatenated
            ' into ysRead's SQL come only from these two calls. Gu is not passed on.
            Return ysRead("ys", "jk", ysCode, Ymd, Yuhyung)
        End Function

        ''' <summary>The same for a hanbang code: hys with its price row in hjk.</summary>
        Public Function ysReadFromCodeH(ByVal ysCode As String, ByVal Ymd As String, ByVal Yuhyung As String, ByVal Gu As String) As clsCalculateStructure.wysRecord
            ' Same lookup against the hanbang tables; the result has the same wysRecord shape.
            Return ysRead("hys", "hjk", ysCode, Ymd, Yuhyung)
        End Function

        ''' <summary>
        ''' Runs one parameterised query on the shared myCon and maps at most one row into the
        ''' record.
        ''' </summary>
        Private Function ysRead(ByVal ysTable As String, ByVal jkTable As String, ByVal ysCode As String, ByVal Ymd As String, ByVal Yuhyung As String) As clsCalculateStructure.wysRecord
            ' Starts from an initialized record, which is also what the caller gets back when
            ' nothing matches.
            Dim wysR As New clsCalculateStructure.wysRecord
            wysR.Initialize()

            ' The newest price row dated on or before Ymd.
            Dim sql As String = " SELECT ys_hmcode, ys_sutakgu, ys_yakgu, ys_yewe, jk_kormyung, jk_bogu, jk_jbgu, jk_sjgu "
            ' The comma join plus ys_code = jk_code acts as an inner join. A code present in ys
            ' but with no jk row dated on or before Ymd returns no row at all.
            sql = sql & " FROM " & ysTable & ", " & jkTable & " "
            sql = sql & " WHERE ys_code = jk_code "
            sql = sql & " AND ys_code = @code "
            ' Together with ORDER BY jk_ymd DESC and LIMIT 1, this keeps the latest price row not
            ' after Ymd. With rows dated 20200101 and 20230101, Ymd 20220615 picks 20200101, while
            ' Ymd 20191231 finds none.
            sql = sql & " AND jk_ymd <= @ymd "
            sql = sql & " ORDER BY jk_ymd DESC "
            sql = sql & " LIMIT 1 "
            Dim dt As New DataTable
            ' Switches myCon to WSREC.DBDir when an earlier call left it on another database. The
            ' switch stays in place after this lookup, and My_EXECUTE and byteToBlobField switch
            ' again for themselves.
            If UCase(myCon.Database) <> UCase(WSREC.DBDir) Then myCon.ChangeDatabase(WSREC.DBDir)
            Using cmd As New MySqlCommand(sql, myCon)
                ' & "" turns Nothing into "", so neither parameter is ever bound as null.
                cmd.Parameters.AddWithValue("@code", ysCode & "")
                cmd.Parameters.AddWithValue("@ymd", Ymd & "")
                ' There is no Try here. A database error propagates to the late-bound caller
                ' instead of being logged the way My_SELECT and MSSQL_SELECT log theirs.
                Call New MySqlDataAdapter(cmd).Fill(dt)
            End Using
            ' No matching row returns the record exactly as Initialize left it.
            If dt.Rows.Count < 1 Then Return wysR

            ' LIMIT 1 guarantees that this first row is the only one.
            Dim dR As DataRow = dt.Rows(0)
            With wysR
                ' ys_hmcode holds hCode in characters 1-2 and mCode in characters 3-4.
                .hCode = Left(Txt(dR, "ys_hmcode"), 2)
                ' Left and Mid tolerate short text. "AB12" gives hCode "AB" and mCode "12"; "A"
                ' gives "A" and ""; NULL gives "" for both.
                .mCode = Mid(Txt(dR, "ys_hmcode"), 3, 2)
                .Sutakgu = Txt(dR, "ys_sutakgu")
                .Yakgu = Txt(dR, "ys_yakgu")
                .Yewe = Txt(dR, "ys_yewe")
                .korMyung = Txt(dR, "jk_kormyung")
                ' Yuhyung is trimmed but not padded, so "07" takes jk_jbgu while "7" falls to Case
                ' Else and takes jk_bogu. All three pay-class columns are selected, so the choice
                ' is made only here.
                Select Case Trim(Yuhyung)
                    Case "07" : .Gu = Txt(dR, "jk_jbgu")
                    Case "08" : .Gu = Txt(dR, "jk_sjgu")
                    Case Else : .Gu = Txt(dR, "jk_bogu")
                End Select
            End With
            ' Returns the filled record; fields not set above keep their Initialize values.
            Return wysR
        End Function

    End Class

End Namespace
