' Reads one jk row into an hjkRecord, cleaning its text, numeric and code fields, and writes ys,
' jk, yj and hys records back with MySQL REPLACE statements built as plain text. Each writer lists
' its columns and then its values in the same order, passes text values through SqlText, and runs
' the statement on the shared connection myCon with WSREC.DBDir through My_EXECUTE. Under REPLACE,
' a row that clashes on a primary or unique key is deleted and the new row inserted, so rewriting
' a record overwrites it instead of failing. The reader and the writers keep no state between
' calls.
Imports MySql.Data.MySqlClient

Partial Module modOtherConversion

    ''' <summary>
    ''' Builds an hjkRecord column by column. Each read appends "" before Trim, so a DBNull cell
    ''' becomes an empty string instead of raising. A column name missing from the row's table makes
    ''' the DataRow indexer throw.
    ''' </summary>
    Public Function hjkReadFromDr(dR As DataRow) As pelnodexModComRecord.modComRecord.hjkRecord
        Dim ReturnRec As pelnodexModComRecord.modComRecord.hjkRecord

        ' Initialize runs first, so any field not assigned below keeps whatever value Initialize
        ' gives it.
        ReturnRec.Initialize()

        ReturnRec.Code = Trim(dR("jk_code") & "")
        ReturnRec.Ymd = Trim(dR("jk_ymd") & "")

        ReturnRec.yCode = Trim(dR("jk_ycode") & "")
        ' A code beginning with "000" keeps only the five characters after that prefix. "00012345"
        ' becomes "12345". "000123456" also becomes "12345", because the trailing "6" falls
        ' outside Mid's length of 5.
        If Left(ReturnRec.yCode, 3) = "000" Then ReturnRec.yCode = Mid(ReturnRec.yCode, 4, 5)

        ReturnRec.korMyung = Trim(dR("jk_kormyung") & "")
        ' The trimmed Korean and English names are then passed through GetStr with flag 0. The
        ' gasan fields below use flag 1 instead.
        ReturnRec.korMyung = pelnodexModCommon.modCommon.GetStr(ReturnRec.korMyung, 0)

        ReturnRec.engMyung = Trim(dR("jk_engmyung") & "")
        ReturnRec.engMyung = pelnodexModCommon.modCommon.GetStr(ReturnRec.engMyung, 0)

        ReturnRec.Tejang = 0
        ' The IsNumeric guard means a blank, null or non-numeric cell leaves Tejang at 0 instead
        ' of making CDec throw. For example "12.5" gives 12.5 and "abc" gives 0.
        If IsNumeric(Trim(dR("jk_tejang") & "")) Then ReturnRec.Tejang = CDec(Trim(dR("jk_tejang") & ""))

        ReturnRec.boGu = Trim(dR("jk_bogu") & "")
        ReturnRec.boGasan = pelnodexModCommon.modCommon.GetStr(Trim(dR("jk_bogasan") & ""), 1)

        ReturnRec.jbGu = Trim(dR("jk_jbgu") & "")
        ReturnRec.jbGasan = pelnodexModCommon.modCommon.GetStr(Trim(dR("jk_jbgasan") & ""), 1)

        ReturnRec.sjGu = Trim(dR("jk_sjgu") & "")
        ReturnRec.sjGasan = pelnodexModCommon.modCommon.GetStr(Trim(dR("jk_sjgasan") & ""), 1)

        ReturnRec.GhCheck = Trim(dR("jk_ghcheck") & "")
        ReturnRec.SmCheck = Trim(dR("jk_smcheck") & "")
        ReturnRec.NaiCheck = Trim(dR("jk_naicheck") & "")
        ReturnRec.XrayCheck = Trim(dR("jk_xraycheck") & "")
        ReturnRec.MaCheck = Trim(dR("jk_macheck") & "")
        ReturnRec.yCodeCheck = Trim(dR("jk_ycodecheck") & "")

        ' The seven danga price fields follow the same pattern: each starts at 0 and is replaced
        ' only when the trimmed cell is numeric.
        ReturnRec.BoDanga = 0
        If IsNumeric(Trim(dR("jk_bodanga") & "")) Then ReturnRec.BoDanga = CDec(Trim(dR("jk_bodanga") & ""))
        ReturnRec.BoKDanga = 0
        If IsNumeric(Trim(dR("jk_bokdanga") & "")) Then ReturnRec.BoKDanga = CDec(Trim(dR("jk_bokdanga") & ""))

        ReturnRec.BoSDanga = 0
        If IsNumeric(Trim(dR("jk_bosdanga") & "")) Then ReturnRec.BoSDanga = CDec(Trim(dR("jk_bosdanga") & ""))

        ReturnRec.jbDanga = 0
        If IsNumeric(Trim(dR("jk_jbdanga") & "")) Then ReturnRec.jbDanga = CDec(Trim(dR("jk_jbdanga") & ""))

        ReturnRec.JbKDanga = 0
        If IsNumeric(Trim(dR("jk_jbkdanga") & "")) Then ReturnRec.JbKDanga = CDec(Trim(dR("jk_jbkdanga") & ""))

        ReturnRec.JbSDanga = 0
        If IsNumeric(Trim(dR("jk_jbsdanga") & "")) Then ReturnRec.JbSDanga = CDec(Trim(dR("jk_jbsdanga") & ""))

        ReturnRec.IlDanga = 0
        If IsNumeric(Trim(dR("jk_ildanga") & "")) Then ReturnRec.IlDanga = CDec(Trim(dR("jk_ildanga") & ""))
        ReturnRec.NoinCheck = Trim(dR("jk_noincheck") & "")
        ReturnRec.Extend = Trim(dR("jk_extend") & "")
        ReturnRec.Daeche = Trim(dR("jk_daeche") & "")

        ReturnRec.Username = Trim(dR("jk_username") & "")

        ' AddPct and MinusPct keep their numeric text as read. When the text is blank or not
        ' numeric, they fall back to 0.
        ReturnRec.AddPct = Trim(dR("jk_addpct") & "")
        If IsNumeric(ReturnRec.AddPct) = False Then ReturnRec.AddPct = 0
        ReturnRec.MinusPct = Trim(dR("jk_minuspct") & "")
        If IsNumeric(ReturnRec.MinusPct) = False Then ReturnRec.MinusPct = 0

        ReturnRec.Dur = Trim(dR("jk_dur") & "")
        ReturnRec.Age = Trim(dR("jk_age") & "")
        ReturnRec.ageDanwi = Trim(dR("jk_agedanwi") & "")
        ReturnRec.Etc1 = Trim(dR("jk_etc1") & "")
        ReturnRec.Etc2 = Trim(dR("jk_etc2") & "")
        ReturnRec.Etc3 = Trim(dR("jk_etc3") & "")

        ' Only the codes "1", "3", "4", "5", "6", "A" and "B" survive, and the empty Case branch
        ' leaves them unchanged. Any other value, including blank or "2", is forced to "0". The
        ' same rule is applied to jbGu and sjGu below.
        Select Case Trim(ReturnRec.boGu)
            Case "1", "3", "4", "5", "6", "A", "B"
            Case Else : ReturnRec.boGu = "0"
        End Select
        Select Case Trim(ReturnRec.jbGu)
            Case "1", "3", "4", "5", "6", "A", "B"
            Case Else : ReturnRec.jbGu = "0"
        End Select
        Select Case Trim(ReturnRec.sjGu)
            Case "1", "3", "4", "5", "6", "A", "B"
            Case Else : ReturnRec.sjGu = "0"
        End Select

        ' Returns the filled record. No field is checked for required content, so a row of nulls
        ' yields empty strings, zeros and "0" codes.
        hjkReadFromDr = ReturnRec
    End Function

    ''' <summary>
    ''' Writes one ys record as a REPLACE into ys. The column list and the value list are matched by
    ''' position only. Adding or moving a column therefore needs the same change in both lists, or
    ''' values land in the wrong columns.
    ''' </summary>
    Public Sub ysTableInsert(ysR As pelnodexModComRecord.modComRecord.YsRecord)
        Dim strQuery As String

        strQuery = " REPLACE INTO ys "
        strQuery = strQuery & " ( ys_code, ys_hmcode, ys_yakgu, ys_sutakgu, ys_yoyangno, ys_bunryu, ys_danwi, ys_dcode, ys_haesu, ys_ilto, ys_day, ys_bucode, ys_skcode, ys_jungji, ys_yewe, ys_gmcode, ys_amp, "
        strQuery = strQuery & " ys_daycheck, ys_haesucheck, ys_yongbup, ys_jobang, ys_chamgo, ys_sungbun, ys_username, ys_minwg, ys_maxwg, ys_addwg, ys_minilto, ys_addilto, ys_wechk, ys_etc1, ys_etc2, ys_etc3, "
        strQuery = strQuery & " ys_jinchal, ys_maxilto, ys_etc4, ys_etc5, ys_etc6, ys_acctdept, ys_acctmyung, ys_etc7, ys_etc8, ys_etc9, ys_etc10, ys_productcode, ys_special, ys_notbatch, ys_etc11, ys_etc12, "
        strQuery = strQuery & " ys_etc13, ys_etc14, ys_etc15 ) "
        strQuery = strQuery & " VALUES ( "
        strQuery = strQuery & " '" & SqlText(ysR.Code) & "', '" & SqlText(ysR.hmCode) & "', '" & SqlText(ysR.Yakgu) & "', '" & SqlText(ysR.Sutakgu) & "', '" & SqlText(ysR.Yoyangno) & "', '" & SqlText(ysR.Bunryu) & "', '" & SqlText(ysR.Danwi) & "', '" & SqlText(ysR.DCode) & "', '" & SqlText(ysR.Haesu) & "', "
        strQuery = strQuery & " '" & SqlText(ysR.Ilto) & "', '" & SqlText(ysR.Day) & "', '" & SqlText(ysR.buCode) & "', '" & SqlText(ysR.skCode) & "', '" & SqlText(ysR.Jungji) & "', '" & SqlText(ysR.Yewe) & "', '" & SqlText(ysR.gmCode) & "', '" & SqlText(ysR.Amp) & "', '" & SqlText(ysR.DayCheck) & "', "
        strQuery = strQuery & " '" & SqlText(ysR.HaesuCheck) & "', '" & SqlText(ysR.Yongbup) & "', '" & SqlText(ysR.Jobang) & "', '" & SqlText(ysR.Chamgo) & "', '" & SqlText(ysR.Sungbun) & "', '" & SqlText(ysR.UserName) & "', '" & SqlText(ysR.Minwg) & "', '" & SqlText(ysR.Maxwg) & "', '" & SqlText(ysR.Addwg) & "', "
        ' MaxIlto is the only value here written without quotes. It goes through Val, which reads
        ' leading digits and stops at the first non-numeric character. "12abc" is written as 12,
        ' and an empty string is written as 0, so the statement always gets a bare number.
        strQuery = strQuery & " '" & SqlText(ysR.MinIlto) & "', '" & SqlText(ysR.AddIlto) & "', '" & SqlText(ysR.WeChk) & "', '" & SqlText(ysR.Etc1) & "', '" & SqlText(ysR.Etc2) & "', '" & SqlText(ysR.Etc3) & "', '" & SqlText(ysR.Jinchal) & "', " & Val(ysR.MaxIlto) & ", '" & SqlText(ysR.Etc4) & "', '" & SqlText(ysR.Etc5) & "', "
        strQuery = strQuery & " '" & SqlText(ysR.Etc6) & "', '" & SqlText(ysR.AcctDept) & "', '" & SqlText(ysR.AcctMyung) & "', '" & SqlText(ysR.Etc7) & "', '" & SqlText(ysR.Etc8) & "', '" & SqlText(ysR.Etc9) & "', '" & SqlText(ysR.Etc10) & "', '" & SqlText(ysR.ProductCode) & "', '" & SqlText(ysR.Special) & "', "
        strQuery = strQuery & " '" & SqlText(ysR.notBatch) & "', '" & SqlText(ysR.Etc11) & "', '" & SqlText(ysR.Etc12) & "', '" & SqlText(ysR.Etc13) & "', '" & SqlText(ysR.Etc14) & "', '" & SqlText(ysR.Etc15) & "' ) "
        ' My_EXECUTE runs the statement on the shared myCon. No result or affected-row count is
        ' examined here.
        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, strQuery, pelnodexModCommon.modCommon.WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Writes one JkRecord into jk. Every value, including numeric fields such as Tejang and the
    ''' danga prices, is sent as quoted text through SqlText. This writer also fills jk_multiple and
    ''' jk_etc4 to jk_etc10, which hjkReadFromDr never reads back.
    ''' </summary>
    Public Sub jkTableInsert(jkR As pelnodexModComRecord.modComRecord.JkRecord)
        Dim strQuery As String

        strQuery = " REPLACE INTO jk "
        strQuery = strQuery & " ( jk_code, jk_ymd, jk_ycode, jk_kormyung, jk_engmyung, jk_tejang, jk_bogu, jk_bogasan, jk_jbgu, jk_jbgasan, jk_sjgu, jk_sjgasan, jk_gHcheck, jk_smcheck, jk_naicheck, jk_xraycheck, "
        strQuery = strQuery & " jk_macheck, jk_ycodecheck, jk_bodanga, jk_bokdanga, jk_bosdanga, jk_jbdanga, jk_jbkdanga, jk_jbsdanga, jk_ildanga, jk_noincheck, jk_extend, jk_daeche, jk_username, jk_addPct, "
        strQuery = strQuery & " jk_minusPct, jk_dur, jk_age, jk_agedanwi, jk_etc1, jk_etc2, jk_etc3, jk_multiple, jk_etc4, jk_etc5, jk_etc6, jk_etc7, jk_etc8, jk_etc9, jk_etc10 )"
        strQuery = strQuery & " VALUES ( "
        ' The values follow the column list in order. For example, the sixth value, Tejang, lands
        ' in jk_tejang, the sixth column.
        strQuery = strQuery & " '" & SqlText(jkR.Code) & "', '" & SqlText(jkR.Ymd) & "', '" & SqlText(jkR.yCode) & "', '" & SqlText(jkR.KorMyung) & "', '" & SqlText(jkR.EngMyung) & "', '" & SqlText(jkR.Tejang) & "', '" & SqlText(jkR.boGu) & "', '" & SqlText(jkR.BoGasan) & "', '" & SqlText(jkR.jbGu) & "', "
        strQuery = strQuery & " '" & SqlText(jkR.JbGasan) & "', '" & SqlText(jkR.sjGu) & "', '" & SqlText(jkR.SjGasan) & "', '" & SqlText(jkR.GhCheck) & "', '" & SqlText(jkR.Smcheck) & "', '" & SqlText(jkR.NaiCheck) & "', '" & SqlText(jkR.Xraycheck) & "', '" & SqlText(jkR.MaCheck) & "', "
        strQuery = strQuery & " '" & SqlText(jkR.yCodeCheck) & "', '" & SqlText(jkR.BoDanga) & "', '" & SqlText(jkR.BoKDanga) & "', '" & SqlText(jkR.Bosdanga) & "', '" & SqlText(jkR.jbDanga) & "', '" & SqlText(jkR.Jbkdanga) & "', '" & SqlText(jkR.Jbsdanga) & "', '" & SqlText(jkR.ilDanga) & "', "
        strQuery = strQuery & " '" & SqlText(jkR.NoinCheck) & "', '" & SqlText(jkR.Extend) & "', '" & SqlText(jkR.Daeche) & "', '" & SqlText(jkR.UserName) & "', '" & SqlText(jkR.AddPct) & "', '" & SqlText(jkR.MinusPct) & "', '" & SqlText(jkR.Dur) & "', '" & SqlText(jkR.Age) & "', '" & SqlText(jkR.AgeDanwi) & "', "
        strQuery = strQuery & " '" & SqlText(jkR.Etc1) & "', '" & SqlText(jkR.Etc2) & "', '" & SqlText(jkR.Etc3) & "', '" & SqlText(jkR.Multiple) & "', '" & SqlText(jkR.Etc4) & "', '" & SqlText(jkR.Etc5) & "', '" & SqlText(jkR.Etc6) & "', '" & SqlText(jkR.Etc7) & "', '" & SqlText(jkR.Etc8) & "', '" & SqlText(jkR.Etc9) & "', "
        strQuery = strQuery & " '" & SqlText(jkR.Etc10) & "' ) "
        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, strQuery, pelnodexModCommon.modCommon.WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Combines one ys record and one jk record into a single yj row. The ys code, hmCode pieces
    ''' and flags come from ysR, and the jk code, name, price, Tejang, bo fields and date come from
    ''' jkR.
    ''' </summary>
    Public Sub yjTableInsert(ysR As pelnodexModComRecord.modComRecord.YsRecord, jkR As pelnodexModComRecord.modComRecord.JkRecord)
        Dim strQuery As String

        strQuery = " REPLACE INTO yj "
        strQuery = strQuery & " ( ys_code, jk_ycode, jk_kormyung, ys_hcode, ys_mcode, jk_bodanga, jk_tejang, ys_yewe, jk_bogu, jk_bogasan, jk_ymd, ys_jungji, ys_bunryu, ys_yakgu, ys_wechk, ys_etc1, ys_etc2, "
        strQuery = strQuery & " ys_jinchal, ys_etc3, ys_etc4 ) "
        strQuery = strQuery & " VALUES ( "
        ' hmCode is split into its first two characters for ys_hcode and characters three and four
        ' for ys_mcode. "AB12XY" gives "AB" and "12". A one-character code "A" gives "A" and an
        ' empty string, since Left and Mid return what is available rather than throwing.
        strQuery = strQuery & " '" & SqlText(ysR.Code) & "', '" & SqlText(jkR.yCode) & "', '" & SqlText(jkR.KorMyung) & "', '" & SqlText(Left(ysR.hmCode, 2)) & "', '" & SqlText(Mid(ysR.hmCode, 3, 2)) & "', '" & SqlText(jkR.BoDanga) & "', '" & SqlText(jkR.Tejang) & "', "
        strQuery = strQuery & " '" & SqlText(ysR.Yewe) & "', '" & SqlText(jkR.boGu) & "', '" & SqlText(jkR.BoGasan) & "', '" & SqlText(jkR.Ymd) & "', '" & SqlText(ysR.Jungji) & "', '" & SqlText(ysR.Bunryu) & "', '" & SqlText(ysR.Yakgu) & "', '" & SqlText(ysR.WeChk) & "', "
        ' ys_etc1, ys_etc2, ys_etc3 and ys_etc4 are always written as empty strings. ys_jinchal,
        ' from ysR, sits between them in the same order as the column list.
        strQuery = strQuery & " '', '', '" & SqlText(ysR.Jinchal) & "', '', '' ) "
        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, strQuery, pelnodexModCommon.modCommon.WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Writes one hysRecord into hys. This is the same pattern as ysTableInsert, with extra columns
    ''' from spCode through basis and only five etc columns.
    ''' </summary>
    Public Sub hysTableInsert(hysR As pelnodexModComRecord.modComRecord.hysRecord)
        Dim strQuery As String

        strQuery = " REPLACE INTO hys "
        strQuery = strQuery & " ( ys_code, ys_hmcode, ys_yakgu, ys_sutakgu, ys_yoyangno, ys_bunryu, ys_danwi, ys_dcode, ys_haesu, ys_ilto, ys_day, ys_bucode, ys_skcode, ys_jungji, ys_yewe, "
        strQuery = strQuery & " ys_gmcode, ys_amp, ys_daycheck, ys_haesucheck, ys_yongbup, ys_jobang, ys_chamgo, ys_sungbun, ys_username, ys_minwg, ys_maxwg, ys_addwg, ys_minilto, ys_addilto, "
        strQuery = strQuery & " ys_wechk, ys_spcode, ys_hchk, ys_notldrg, ys_bigup, ys_bohoon, ys_jinchal, ys_maxilto, ys_notjumsu, ys_childilto1, ys_childilto2, ys_childilto3, ys_childilto4, "
        strQuery = strQuery & " ys_subchk, ys_basis, ys_etc1, ys_etc2, ys_etc3, ys_etc4, ys_etc5 ) "
        strQuery = strQuery & " VALUES ( "
        strQuery = strQuery & " '" & SqlText(hysR.Code) & "', '" & SqlText(hysR.hmCode) & "', '" & SqlText(hysR.Yakgu) & "', '" & SqlText(hysR.sutakGu) & "', '" & SqlText(hysR.Yoyangno) & "', '" & SqlText(hysR.Bunryu) & "', '" & SqlText(hysR.Danwi) & "', '" & SqlText(hysR.DCode) & "', "
        strQuery = strQuery & " '" & SqlText(hysR.Haesu) & "', '" & SqlText(hysR.Ilto) & "', '" & SqlText(hysR.Day) & "', '" & SqlText(hysR.buCode) & "', '" & SqlText(hysR.skCode) & "', '" & SqlText(hysR.Jungji) & "', '" & SqlText(hysR.Yewe) & "', '" & SqlText(hysR.gmCode) & "', "
        strQuery = strQuery & " '" & SqlText(hysR.Amp) & "', '" & SqlText(hysR.DayCheck) & "', '" & SqlText(hysR.HaesuCheck) & "', '" & SqlText(hysR.Yongbup) & "', '" & SqlText(hysR.Jobang) & "', '" & SqlText(hysR.Chamgo) & "', '" & SqlText(hysR.Sungbun) & "', '" & SqlText(hysR.Username) & "', "
        strQuery = strQuery & " '" & SqlText(hysR.Minwg) & "', '" & SqlText(hysR.Maxwg) & "', '" & SqlText(hysR.Addwg) & "', '" & SqlText(hysR.MinIlto) & "', '" & SqlText(hysR.AddIlto) & "', '" & SqlText(hysR.WeChk) & "', '" & SqlText(hysR.spCode) & "', '" & SqlText(hysR.hChk) & "', "
        ' MaxIlto and childIlto1 to childIlto4 are concatenated as they are, with no quotes,
        ' SqlText or Val. Their values must therefore render as valid SQL numbers for the
        ' statement to parse.
        strQuery = strQuery & " '" & SqlText(hysR.notLDRG) & "', '" & SqlText(hysR.Bigup) & "', '" & SqlText(hysR.boHoon) & "', '" & SqlText(hysR.Jinchal) & "', " & hysR.MaxIlto & ", '" & SqlText(hysR.notJumsu) & "', " & hysR.childIlto1 & ", " & hysR.childIlto2 & ", "
        strQuery = strQuery & " " & hysR.childIlto3 & ", " & hysR.childIlto4 & ", '" & SqlText(hysR.subChk) & "', '" & SqlText(hysR.Basis) & "', '" & SqlText(hysR.Etc1) & "', '" & SqlText(hysR.Etc2) & "', '" & SqlText(hysR.Etc3) & "', '" & SqlText(hysR.Etc4) & "', "
        strQuery = strQuery & " '" & SqlText(hysR.Etc5) & "' ) "
        ' This statement goes through the same shared connection and DBDir setting as the other
        ' writers.
        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, strQuery, pelnodexModCommon.modCommon.WSREC.DBDir)
    End Sub

End Module
