' Builds MySQL statements as text and runs them through My_SELECT or My_EXECUTE on the shared
' connection myCon, mostly against the database named by WSREC.DBDir. The write helpers use
' REPLACE INTO, so a row that clashes with an existing primary or unique key replaces that row
' instead of failing. nsTableInsert then reads its row key back through nsAutoSeek, so the two
' share the same chart, date and time match and the ns_dc rule. The seek helpers read only the
' first returned row, or fall back to a fixed default (0, "" or "0") when nothing matches. Text
' values go through SqlText and are then quoted, while numeric fields, table names and Encryptsql
' results are concatenated as they are.
Option Strict Off
Option Explicit On

Imports pelnodexModCommon
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports MySql.Data.MySqlClient

Partial Module modOtherConversion

    ''' <summary>
    ''' Every quoted text value in this module goes through here; concatenating with "" first turns
    ''' Nothing or DBNull into an empty string and numbers into text, and EscapeString then escapes
    ''' quote and backslash characters, leaving the caller to add the surrounding quotes.
    ''' </summary>
    Private Function SqlText(value As Object) As String
        Return MySqlHelper.EscapeString(CStr(value & ""))
    End Function

    Function nsAutoSeek(Chart As String, Ymd As String, nsTime As String) As Double
        Dim Rs As DataTable
        Dim SQL As String

        ' The value is the ns_auto key of the note that the WHERE clause matches.
        SQL = " SELECT ns_auto AS nsauto FROM ns "
        SQL = SQL & " WHERE ns_chart = '" & SqlText(Chart) & "' "
        SQL = SQL & " AND ns_ymd = '" & SqlText(Ymd) & "' "
        SQL = SQL & " AND ns_time = '" & SqlText(nsTime) & "' "
        ' Rows flagged '1' in ns_dc are skipped; nsTableInsert always writes '0' there, so a row
        ' it has just written can be found here.
        SQL = SQL & " AND ns_dc <> '1' "
        Rs = My_SELECT(myCon, SQL, WSREC.DBDir)
        ' There is no ORDER BY, so if several live rows share chart, date and time, which of them
        ' is returned is not fixed.
        If Rs.Rows.Count < 1 Then
            nsAutoSeek = 0
        Else
            ' The alias nsauto is read as "nsAuto"; DataTable column lookup falls back to a
            ' case-insensitive match, and Option Strict Off converts the value to Double.
            nsAutoSeek = Rs.Rows(0).Item("nsAuto")
        End If

        Rs = Nothing
    End Function

    Sub nsTableInsert(nsR As nsRecord)
        Dim SQL As String

        ' REPLACE deletes any existing row with the same primary or unique key before inserting,
        ' so passing an existing nsR.Auto rewrites that row.
        SQL = " REPLACE INTO ns "
        SQL = SQL & " ( ns_auto, ns_saup, ns_chart, ns_ibymd, ns_ymd, ns_dup, ns_time, ns_teymd, ns_yuhyung, ns_bscode, ns_jinchal, ns_suname, ns_jumin, ns_nurse, ns_weymd, "
        SQL = SQL & " ns_neyong1, ns_neyong2, ns_username, ns_ntpsauto, ns_etc1, ns_etc2, ns_etc3, ns_etc4, ns_etc5, ns_dc, ns_neyong1rtf, ns_neyong2rtf, ns_indate, ns_update, "
        SQL = SQL & " ns_dcdate, ns_upuser, ns_dcuser, ns_insign, ns_upsign, ns_dcsign, ns_incert, ns_upcert, ns_dccert, ns_etc6, ns_etc7, ns_etc8, ns_etc9, ns_etc10, ns_shift ) "
        SQL = SQL & " VALUES ( "
        ' nsR.Auto and, further on, nsR.ntpsAuto are placed unquoted, so both must render as
        ' numeric literals or the statement fails.
        SQL = SQL & " " & nsR.Auto & ", '" & SqlText(nsR.Saup) & "', '" & SqlText(nsR.Chart) & "', '" & SqlText(nsR.Ibymd) & "', '" & SqlText(nsR.Ymd) & "', '" & SqlText(nsR.Dup) & "', '" & SqlText(nsR.Time) & "', '" & SqlText(nsR.Teymd) & "', "
        SQL = SQL & " '" & SqlText(nsR.Yuhyung) & "', '" & SqlText(nsR.bsCode) & "', '" & SqlText(nsR.Jinchal) & "', '" & SqlText(nsR.Suname) & "', '" & SqlText(nsR.Jumin) & "', '" & SqlText(nsR.Nurse) & "', '', "
        ' ns_dc is written as '0', the value nsAutoSeek accepts; the etc slots apart from ns_etc4
        ' are written empty.
        SQL = SQL & " '" & SqlText(nsR.Neyong1) & "', '" & SqlText(nsR.Neyong2) & "', '" & SqlText(nsR.Username) & "', " & nsR.ntpsAuto & ", '', '', '', '" & SqlText(nsR.Etc4) & "', '', '0', '', '', "
        ' ns_indate gets the server's current time as 14-digit text (year, month, day, hour,
        ' minute, second); the three cert columns are stored as NULL, and the remaining etc
        ' columns and the update and cancel fields are left empty.
        SQL = SQL & " DATE_FORMAT(Now(), '%Y%m%d%H%i%s'), '', '', '', '', NULL, Null, Null, '', '', '', '', '', '', '', '', '" & SqlText(nsR.Shift) & "' ) "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)

        ' The key is read back by chart, date and time rather than taken from the insert itself,
        ' so this relies on those three values picking out the row just written.
        nsR.Auto = nsAutoSeek(nsR.Chart, nsR.Ymd, nsR.Time)
    End Sub

    ''' <summary>
    ''' Returns it_fymd of the it row whose span covers Ymd, or "" when none does.
    ''' </summary>
    Function ibwonYmdSeek(Chart As String, Ymd As String) As String
        Dim Rs As DataTable
        Dim SQL As String

        SQL = " SELECT it_fymd FROM it "
        SQL = SQL & " WHERE it_chart = '" & SqlText(Chart) & "' "
        ' Dates are compared as strings, so Ymd and the stored columns must share one fixed-width,
        ' zero-padded layout for "<=" and ">=" to match calendar order.
        SQL = SQL & " AND it_ibymd <= '" & SqlText(Ymd) & "' "
        ' An empty it_teymd counts as an open span with no end; otherwise Ymd must fall on or
        ' before it_teymd.
        SQL = SQL & " AND (it_teymd = '' OR ( it_teymd <> '' AND it_teymd >= '" & SqlText(Ymd) & "' )) "
        Rs = My_SELECT(myCon, SQL, WSREC.DBDir)
        If Rs.Rows.Count < 1 Then
            ibwonYmdSeek = ""
        Else
            ' Appending "" turns a DBNull column into an empty string before Trim.
            ibwonYmdSeek = Trim(Rs.Rows(0).Item("it_fymd") & "")
        End If
        Rs = Nothing
    End Function

    ''' <summary>
    ''' Uses the same span filter as ibwonYmdSeek, but returns it_ibymd and hands back it_auto,
    ''' it_fymd and it_teymd through the ByRef arguments.
    ''' </summary>
    Function ibymdSeekFromDate(Chart As String, Ymd As String, ByRef FIbymd As String, Optional ByRef itAuto As Double = 0, Optional ByRef Teymd As String = "") As String
        Dim Rs As DataTable, SQL As String

        SQL = " SELECT it_auto, it_fymd, it_ibymd, it_teymd FROM it "
        SQL = SQL & " WHERE it_chart = '" & SqlText(Chart) & "' "
        SQL = SQL & " AND it_ibymd <= '" & SqlText(Ymd) & "' "
        SQL = SQL & " AND (it_teymd = '' OR ( it_teymd <> '' AND it_teymd >= '" & SqlText(Ymd) & "' )) "
        Rs = My_SELECT(myCon, SQL, WSREC.DBDir)
        If Rs.Rows.Count < 1 Then
            ' Every ByRef output is reset on no match, so a caller reusing its variables never
            ' keeps values from an earlier call.
            itAuto = 0
            FIbymd = ""
            Teymd = ""
            ibymdSeekFromDate = ""
        Else
            itAuto = Rs.Rows(0).Item("it_auto")
            FIbymd = Trim(Rs.Rows(0).Item("it_fymd") & "")
            Teymd = Trim(Rs.Rows(0).Item("it_teymd") & "")
            ibymdSeekFromDate = Trim(Rs.Rows(0).Item("it_ibymd") & "")
        End If
        Rs.Dispose()
        Rs = Nothing
    End Function

    ''' <summary>
    ''' Writes one groupbase row with every column quoted as text; REPLACE overwrites a row with the
    ''' same key.
    ''' </summary>
    Sub groupBaseTableInsert(gbR As modOtherStructure.groupBaseRecord)
        Dim SQL As String

        SQL = " REPLACE INTO groupbase "
        SQL = SQL & " ( gb_section, gb_gubun, gb_index, gb_group, gb_lgroup, gb_mgroup, gb_groupname, gb_lgroupname, gb_mgroupname, gb_username, gb_etc1, gb_etc2, gb_etc3 ) "
        SQL = SQL & " VALUES ( "
        SQL = SQL & " '" & SqlText(gbR.Section) & "', '" & SqlText(gbR.Gubun) & "', '" & SqlText(gbR.Index) & "', '" & SqlText(gbR.Group) & "', '" & SqlText(gbR.lGroup) & "', '" & SqlText(gbR.mGroup) & "', '" & SqlText(gbR.groupName) & "', '" & SqlText(gbR.lgroupName) & "', "
        SQL = SQL & " '" & SqlText(gbR.mgroupName) & "', '" & SqlText(gbR.Username) & "',  '" & SqlText(gbR.Etc1) & "', '" & SqlText(gbR.Etc2) & "', '" & SqlText(gbR.Etc3) & "' ) "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)
    End Sub

    Sub nmessage2TableInsert(msg2R As modOtherStructure.message2Record)
        Dim SQL As String

        SQL = " REPLACE INTO nmessage2 "
        SQL = SQL & " ( msg2_yoyangkiho, msg2_ymd, msg2_jumin, msg2_suname, msg2_saup, msg2_jinchal, msg2_yuhyung, msg2_jongbl, msg2_type, msg2_chymd, msg2_piboname, msg2_saupkiho, msg2_sisulkiho, "
        SQL = SQL & " msg2_resymd, msg2_specialcode, msg2_dmdrest, msg2_ykiho1, msg2_ykiho2, msg2_ykiho3, msg2_ykiho4, msg2_ymyung1, msg2_ymyung2, msg2_ymyung3, msg2_ymyung4, msg2_dprtyn, msg2_obstymd, "
        SQL = SQL & " msg2_requestyn, msg2_clientinfo, msg2_clientjumin, msg2_date, msg2_etc1, msg2_etc2, msg2_etc3, msg2_etc4, msg2_etc5, msg2_baby, msg2_motherjumin, msg2_etc6, msg2_etc7, msg2_etc8, "
        SQL = SQL & " msg2_etc9, msg2_etc10, msg2_pregyn, msg2_pregrest, msg2_etc11, msg2_etc12, msg2_etc13, msg2_etc14, msg2_etc15, msg2_resdate, msg2_etc16, msg2_etc17, msg2_etc18, msg2_etc19, "
        SQL = SQL & " msg2_etc20, msg2_etc21, msg2_etc22, msg2_etc23, msg2_etc24, msg2_etc25, msg2_etc26, msg2_etc27, msg2_etc28, msg2_etc29, msg2_etc30, msg2_enctype, msg2_etc31, msg2_etc32, msg2_etc33, "
        SQL = SQL & " msg2_etc34, msg2_etc35, msg2_etc36 )"
        SQL = SQL & " VALUES ( "
        ' Encryptsql's result goes in unquoted, so it must already be a complete SQL value
        ' expression for msg2_jumin.
        SQL = SQL & " '" & SqlText(msg2R.yoyangKiho) & "', '" & SqlText(msg2R.Ymd) & "', " & Encryptsql(msg2R.Jumin) & ", '" & SqlText(msg2R.Suname) & "', '" & SqlText(msg2R.Saup) & "', '" & SqlText(msg2R.Jinchal) & "', '" & SqlText(msg2R.Yuhyung) & "', '" & SqlText(msg2R.Jongbl) & "', "
        ' dmdRest, and pregRest further on, are placed unquoted and must render as numeric
        ' literals.
        SQL = SQL & " '" & SqlText(msg2R.Type) & "', '" & SqlText(msg2R.Chymd) & "', '" & SqlText(msg2R.piboName) & "', '" & SqlText(msg2R.saupKiho) & "', '" & SqlText(msg2R.sisulKiho) & "', '" & SqlText(msg2R.Resymd) & "', '" & SqlText(msg2R.specialCode) & "', " & msg2R.dmdRest & ", "
        SQL = SQL & " '" & SqlText(msg2R.yKiho1) & "', '" & SqlText(msg2R.yKiho2) & "', '" & SqlText(msg2R.yKiho3) & "', '" & SqlText(msg2R.yKiho4) & "', '" & SqlText(msg2R.yMyung1) & "', '" & SqlText(msg2R.yMyung2) & "', '" & SqlText(msg2R.yMyung3) & "', '" & SqlText(msg2R.yMyung4) & "', '" & SqlText(msg2R.dprtYn) & "', "
        SQL = SQL & " '" & SqlText(msg2R.Obstymd) & "', '" & SqlText(msg2R.requestYn) & "', '" & SqlText(msg2R.clientInfo) & "', '" & SqlText(msg2R.clientJumin) & "', '" & SqlText(msg2R.nDate) & "', '" & SqlText(msg2R.Etc1) & "', '" & SqlText(msg2R.Etc2) & "', '" & SqlText(msg2R.Etc3) & "', '" & SqlText(msg2R.Etc4) & "', "
        SQL = SQL & " '" & SqlText(msg2R.Etc5) & "', '" & SqlText(msg2R.Baby) & "', '" & SqlText(msg2R.motherJumin) & "', '" & SqlText(msg2R.Etc6) & "', '" & SqlText(msg2R.Etc7) & "', '" & SqlText(msg2R.Etc8) & "', '" & SqlText(msg2R.Etc9) & "', '" & SqlText(msg2R.Etc10) & "', '" & SqlText(msg2R.pregYn) & "', " & msg2R.pregRest & ", "
        SQL = SQL & " '" & SqlText(msg2R.Etc11) & "', '" & SqlText(msg2R.Etc12) & "', '" & SqlText(msg2R.Etc13) & "', '" & SqlText(msg2R.Etc14) & "', '" & SqlText(msg2R.Etc15) & "', '" & SqlText(msg2R.resDate) & "', '" & SqlText(msg2R.Etc16) & "', '" & SqlText(msg2R.Etc17) & "', '" & SqlText(msg2R.Etc18) & "', '" & SqlText(msg2R.Etc19) & "', "
        SQL = SQL & " '" & SqlText(msg2R.Etc20) & "', '" & SqlText(msg2R.Etc21) & "', '" & SqlText(msg2R.Etc22) & "', '" & SqlText(msg2R.Etc23) & "', '" & SqlText(msg2R.Etc24) & "', '" & SqlText(msg2R.Etc25) & "', '" & SqlText(msg2R.Etc26) & "', '" & SqlText(msg2R.Etc27) & "', '" & SqlText(msg2R.Etc28) & "', '" & SqlText(msg2R.Etc29) & "', "
        SQL = SQL & " '" & SqlText(msg2R.Etc30) & "', '" & SqlText(msg2R.encType) & "', '" & SqlText(msg2R.Etc31) & "', '" & SqlText(msg2R.Etc32) & "', '" & SqlText(msg2R.Etc33) & "',  '" & SqlText(msg2R.Etc34) & "', '" & SqlText(msg2R.Etc35) & "', '" & SqlText(msg2R.Etc36) & "' ) "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Normalises the br_mcode found for code '08' followed by sCode to the text "1" or "0".
    ''' </summary>
    Function bonGubunSeek(sCode) As String
        Dim Rs As DataTable, SQL As String

        SQL = " SELECT br_mcode FROM br "
        ' sCode is untyped, so SqlText turns whatever is passed into text before the '08' prefix
        ' is added.
        SQL = SQL & " WHERE br_code = '08" & SqlText(sCode) & "' "
        Rs = My_SELECT(myCon, SQL, WSREC.DBDir)
        If Rs.Rows.Count < 1 Then
            bonGubunSeek = "0"
        Else
            bonGubunSeek = Trim(Rs.Rows(0).Item("br_mcode") & "")
        End If

        Rs = Nothing
        ' Anything but "1", a missing row included, collapses to "0"; for example a stored " 1 "
        ' trims to "1", while "2" becomes "0".
        If Trim(bonGubunSeek) <> "1" Then
            bonGubunSeek = "0"
        End If
    End Function


    ''' <summary>
    ''' Matches on all six key fields and on gubun '1' or '2', and returns msg4_auto of the first
    ''' row found, or 0.
    ''' </summary>
    Function msg4AutoSeek(Saup As String, Weibgu As String, Chart As String, Yuhyung As String, Jinchal As String, Ymd As String) As Double
        Dim Rs As DataTable, SQL As String

        ' All columns are selected, but only msg4_auto is read.
        SQL = " SELECT * FROM nmessage4 "
        SQL = SQL & " WHERE msg4_saup = '" & SqlText(Saup) & "' "
        SQL = SQL & " AND msg4_weibgu = '" & SqlText(Weibgu) & "' "
        SQL = SQL & " AND msg4_chart = '" & SqlText(Chart) & "' "
        SQL = SQL & " AND msg4_yuhyung = '" & SqlText(Yuhyung) & "' "
        SQL = SQL & " AND msg4_jinchal = '" & SqlText(Jinchal) & "' "
        SQL = SQL & " AND msg4_ymd = '" & SqlText(Ymd) & "' "
        SQL = SQL & " AND ( msg4_gubun = '1' OR msg4_gubun = '2' ) "
        Rs = My_SELECT(myCon, SQL, WSREC.DBDir)
        If Rs.Rows.Count < 1 Then
            msg4AutoSeek = 0
        Else
            msg4AutoSeek = Rs.Rows(0).Item("msg4_auto")
        End If
        Rs = Nothing
    End Function

    Sub nmessage4TableInsert(careR As careSupplyRecord)
        Dim SQL As String

        SQL = " REPLACE INTO nmessage4 "
        SQL = SQL & " ( msg4_auto, msg4_saup, msg4_weibgu, msg4_chart, msg4_yuhyung, msg4_jinchal, msg4_ymd, msg4_kwamok, msg4_gubun, msg4_jumin, msg4_suname, msg4_jongbl, msg4_m2resymd, msg4_m2specialcode, "
        SQL = SQL & " msg4_m2dmdrest, msg4_m2ykiho1, msg4_m2ykiho2 , msg4_m2ykiho3, msg4_m2ykiho4, msg4_m2ymyung1, msg4_m2ymyung2, msg4_m2ymyung3, msg4_m2ymyung4, msg4_m2requestyn, msg4_bongubun, msg4_ilsu, "
        SQL = SQL & " msg4_toyakilsu, msg4_bonkumak, msg4_dmdkumak, msg4_chungkumak, msg4_dmdrest, msg4_skcode, msg4_outykiho, msg4_ingubun, msg4_gyobuyn, msg4_gyobu, msg4_disnumber, msg4_specialcode, msg4_requestyn, "
        SQL = SQL & " msg4_clientinfo, msg4_clientjumin, msg4_senddate, msg4_admtype, msg4_admnumber, msg4_admbongubun, msg4_admilsu, msg4_admtoyakilsu, msg4_admbonkumak, msg4_admdmdkumak, msg4_admchungkumak, "
        SQL = SQL & " msg4_admdmdrest, msg4_admskcode, msg4_admingubun, msg4_admgyobuyn, msg4_admgyobu, msg4_admdisnumber, msg4_admspecialcode, msg4_admrequestyn, msg4_admdate, msg4_admprogram, msg4_cantype, "
        SQL = SQL & " msg4_candmdrest, msg4_candate, msg4_canclientinfo, msg4_canclientjumin, msg4_etc1, msg4_etc2, msg4_etc3, msg4_etc4, msg4_etc5, msg4_baby, msg4_motherjumin, msg4_etc6, msg4_etc7, msg4_etc8, "
        SQL = SQL & " msg4_etc9, msg4_etc10, msg4_m2pregyn, msg4_m2pregrest, msg4_pregyn, msg4_pregkumak, msg4_pregbigup, msg4_pregrest, msg4_admpregyn, msg4_admpregkumak, msg4_admpregbigup, msg4_admpregrest, "
        SQL = SQL & " msg4_canpregrest, msg4_etc11, msg4_etc12, msg4_etc13, msg4_etc14, msg4_etc15, msg4_enctype )"
        SQL = SQL & " VALUES ( "
        ' msg4_auto is sent as NULL, so no key comes from careR, and REPLACE can only replace a
        ' row that clashes on some other unique key; Jumin goes in through Encryptsql unquoted.
        SQL = SQL & " NULL, '" & SqlText(careR.Saup) & "', '" & SqlText(careR.Weibgu) & "', '" & SqlText(careR.Chart) & "', '" & SqlText(careR.Yuhyung) & "', '" & SqlText(careR.Jinchal) & "', '" & SqlText(careR.Ymd) & "', '" & SqlText(careR.Kwamok) & "', '" & SqlText(careR.Gubun) & "', " & Encryptsql(careR.Jumin) & ", "
        SQL = SQL & " '" & SqlText(careR.Suname) & "', '" & SqlText(careR.Jongbl) & "', '" & SqlText(careR.m2Resymd) & "', '" & SqlText(careR.m2Specialcode) & "', " & careR.m2dmdRest & ", '" & SqlText(careR.m2yKiho1) & "', '" & SqlText(careR.m2yKiho2) & "', '" & SqlText(careR.m2yKiho3) & "', '" & SqlText(careR.m2yKiho4) & "', "
        SQL = SQL & " '" & SqlText(careR.m2yMyung1) & "', '" & SqlText(careR.m2yMyung2) & "', '" & SqlText(careR.m2yMyung3) & "', '" & SqlText(careR.m2yMyung4) & "', '" & SqlText(careR.m2requestYn) & "', '" & SqlText(careR.bonGubun) & "', " & careR.Ilsu & ", " & careR.ToyakIlsu & ", " & careR.bonKumak & ", "
        SQL = SQL & " " & careR.dmdKumak & ", " & careR.chungKumak & ", " & careR.dmdRest & ", '" & SqlText(careR.skCode) & "', '" & SqlText(careR.outKiho) & "', '" & SqlText(careR.inGubun) & "', '" & SqlText(careR.GyobuYN) & "', '" & SqlText(careR.Gyobu) & "', '" & SqlText(careR.disNumber) & "', "
        SQL = SQL & " '" & SqlText(careR.Specialcode) & "', '" & SqlText(careR.requestYn) & "', '" & SqlText(careR.clientInfo) & "', '" & SqlText(careR.clientJumin) & "', '" & SqlText(careR.sendDate) & "', '" & SqlText(careR.admType) & "', '" & SqlText(careR.admNumber) & "', '" & SqlText(careR.admbonGubun) & "', "
        ' admIlsu and admToyakIlsu are sent as quoted text, while the adm amount and rest fields
        ' around them are unquoted numbers.
        SQL = SQL & " '" & SqlText(careR.admIlsu) & "', '" & SqlText(careR.admToyakIlsu) & "', " & careR.admbonKumak & ", " & careR.admdmdKumak & ", " & careR.admchungKumak & ", " & careR.admdmdRest & ", '" & SqlText(careR.admskCode) & "', '" & SqlText(careR.adminGubun) & "', "
        SQL = SQL & " '" & SqlText(careR.admGyobuYN) & "', '" & SqlText(careR.admGyobu) & "', '" & SqlText(careR.admdisNumber) & "', '" & SqlText(careR.admSpecialcode) & "', '" & SqlText(careR.admrequestYn) & "', '" & SqlText(careR.admDate) & "', '" & SqlText(careR.admProgram) & "', '" & SqlText(careR.canType) & "', "
        SQL = SQL & " " & careR.candmdRest & ", '" & SqlText(careR.canDate) & "', '" & SqlText(careR.canclientInfo) & "', '" & SqlText(careR.canclientJumin) & "', '" & SqlText(careR.Etc1) & "', '" & SqlText(careR.Etc2) & "', '" & SqlText(careR.Etc3) & "', '" & SqlText(careR.Etc4) & "', '" & SqlText(careR.Etc5) & "', "
        SQL = SQL & " '" & SqlText(careR.Baby) & "', '" & SqlText(careR.motherJumin) & "', '" & SqlText(careR.Etc6) & "', '" & SqlText(careR.Etc7) & "', '" & SqlText(careR.Etc8) & "', '" & SqlText(careR.etc9) & "', '" & SqlText(careR.etc10) & "', '" & SqlText(careR.m2pregYn) & "', " & careR.m2pregRest & ", '" & SqlText(careR.pregYn) & "', "
        SQL = SQL & " " & careR.pregKumak & ", " & careR.pregBigup & ", " & careR.pregRest & ", '" & SqlText(careR.admpregYn) & "', " & careR.admpregKumak & ", " & careR.admpregBigup & ", " & careR.admpregRest & ", " & careR.canpregRest & ", '" & SqlText(careR.Etc11) & "', "
        ' msg4_enctype is taken from WSREC.Setup237, not from careR.
        SQL = SQL & " '" & SqlText(careR.Etc12) & "', '" & SqlText(careR.Etc13) & "', '" & SqlText(careR.Etc14) & "', '" & SqlText(careR.Etc15) & "', '" & SqlText(WSREC.Setup237) & "' ) "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Reads mc_myung for mcCode from hmc when oHanbang is True and from mc otherwise, so both
    ''' tables must have mc_code and mc_myung columns.
    ''' </summary>
    Function mcNameSeek(mcCode As String, Optional oHanbang As Boolean = False) As String
        Dim Rs As DataTable, SQL As String

        SQL = " SELECT * FROM " & IIf(oHanbang, "hmc", "mc") & "  "
        SQL = SQL & " WHERE mc_code = '" & SqlText(mcCode) & "' "
        Rs = My_SELECT(myCon, SQL, WSREC.DBDir)
        If Rs.Rows.Count < 1 Then
            mcNameSeek = ""
        Else
            mcNameSeek = Rs.Rows(0).Item("mc_myung")
        End If

        Rs = Nothing
    End Function

    ''' <summary>
    ''' Returns the highest jy_dup among rows in jyTbl that are linked to jrAuto and not flagged '1'
    ''' in jy_dc, or 0 when there are none.
    ''' </summary>
    Function jyMaxDupSeek(dbName As String, jyTbl As String, Saup As String, jrAuto As Double) As Integer
        Dim Rs As New DataTable, SQL As String

        ' jyTbl is spliced into the statement as it is, so it must be a valid table name; IFNULL
        ' turns the empty-set NULL into 0.
        SQL = " SELECT IFNULL(MAX(jy_dup), 0) AS maxdup FROM " & jyTbl & " "
        SQL = SQL & " WHERE jy_jrauto = " & jrAuto & " "
        SQL = SQL & " AND jy_dc <> '1' "
        ' The target database is dbName with Saup appended; for example dbName "x" and Saup "01"
        ' give "x01".
        Rs = My_SELECT(myCon, SQL, dbName & Saup)
        ' An aggregate query always returns one row, so these two branches only come into play if
        ' My_SELECT returns an empty table or NULL.
        If Rs.Rows.Count = 0 Then
            jyMaxDupSeek = 0
        ElseIf IsDBNull(Rs.Rows(0).Item("maxdup")) Then
            jyMaxDupSeek = 0
        Else
            jyMaxDupSeek = Rs.Rows(0).Item("maxdup")
        End If

        Rs = Nothing
    End Function

    ''' <summary>
    ''' Returns the highest jy_milto for jrAuto in jyTbl, or 0; unlike jyMaxDupSeek it does not
    ''' filter on jy_dc and queries dbName alone.
    ''' </summary>
    Function jyMaxSeqSeek(dbName As String, jyTbl As String, Saup As String, jrAuto As Double) As Integer
        Dim Rs As New DataTable, SQL As String

        SQL = " SELECT IFNULL(MAX(jy_milto), 0) AS maxseq "
        ' The vbLf separators are plain whitespace to MySQL and do not change the query.
        SQL = SQL & vbLf & " FROM " & jyTbl & " "
        SQL = SQL & vbLf & " WHERE jy_jrauto = " & jrAuto & " "
        Rs = My_SELECT(myCon, SQL, dbName)
        If Rs.Rows.Count = 0 Then
            jyMaxSeqSeek = 0
        ElseIf IsDBNull(Rs.Rows(0).Item("maxseq")) Then
            jyMaxSeqSeek = 0
        Else
            jyMaxSeqSeek = Rs.Rows(0).Item("maxseq")
        End If

        Rs = Nothing
    End Function

    ''' <summary>
    ''' Same result as jyMaxDupSeek, but rows are picked by the six chart key fields instead of
    ''' jrAuto, and dbName is used without Saup appended.
    ''' </summary>
    Function jyMaxDupSeekFromChart(dbName As String, jyTbl As String, Saup As String, Weibgu As String, Chart As String, Yuhyung As String, Jinchal As String, Ymd As String) As Integer
        Dim Rs As New DataTable, SQL As String

        SQL = " SELECT IFNULL(MAX(jy_dup), 0) AS maxdup FROM " & jyTbl & " "
        SQL = SQL & " WHERE jy_saup = '" & SqlText(Saup) & "' "
        SQL = SQL & " AND jy_weibgu = '" & SqlText(Weibgu) & "' "
        SQL = SQL & " AND jy_chart = '" & SqlText(Chart) & "' "
        SQL = SQL & " AND jy_yuhyung = '" & SqlText(Yuhyung) & "' "
        SQL = SQL & " AND jy_jinchal = '" & SqlText(Jinchal) & "' "
        SQL = SQL & " AND jy_ymd = '" & SqlText(Ymd) & "' "
        SQL = SQL & " AND jy_dc <> '1' "
        Rs = My_SELECT(myCon, SQL, dbName)
        If Rs.Rows.Count = 0 Then
            jyMaxDupSeekFromChart = 0
        ElseIf IsDBNull(Rs.Rows(0).Item("maxdup")) Then
            jyMaxDupSeekFromChart = 0
        Else
            jyMaxDupSeekFromChart = Rs.Rows(0).Item("maxdup")
        End If

        Rs = Nothing
    End Function

    ''' <summary>
    ''' Highest jy_milto over the six chart key fields; rows flagged in jy_dc still count here,
    ''' unlike in jyMaxDupSeekFromChart.
    ''' </summary>
    Function jyMaxSeqSeekFromChart(dbName As String, jyTbl As String, Saup As String, Weibgu As String, Chart As String, Yuhyung As String, Jinchal As String, Ymd As String) As Integer
        Dim Rs As New DataTable, SQL As String

        SQL = " SELECT IFNULL(MAX(jy_milto), 0) AS maxseq "
        SQL = SQL & vbLf & " FROM " & jyTbl & " "
        SQL = SQL & vbLf & " WHERE jy_saup = '" & SqlText(Saup) & "'"
        SQL = SQL & vbLf & " " & " AND jy_weibgu = '" & SqlText(Weibgu) & "' "
        SQL = SQL & vbLf & " " & " AND jy_chart = '" & SqlText(Chart) & "' "
        SQL = SQL & vbLf & " " & " AND jy_yuhyung = '" & SqlText(Yuhyung) & "' "
        SQL = SQL & vbLf & " " & " AND jy_jinchal = '" & SqlText(Jinchal) & "' "
        SQL = SQL & vbLf & " " & " AND jy_ymd = '" & SqlText(Ymd) & "' "
        Rs = My_SELECT(myCon, SQL, dbName)
        If Rs.Rows.Count = 0 Then
            jyMaxSeqSeekFromChart = 0
        ElseIf IsDBNull(Rs.Rows(0).Item("maxseq")) Then
            jyMaxSeqSeekFromChart = 0
        Else
            jyMaxSeqSeekFromChart = Rs.Rows(0).Item("maxseq")
        End If

        Rs = Nothing
    End Function

    ''' <summary>
    ''' Packs the five bj_gasanyul4 to bj_gasanyul8 values of the newest basejumsu row for bjIndex
    ''' into one string.
    ''' </summary>
    Function baseJumsuSeek(bjIndex As String) As String
        Dim Rs As New DataTable, SQL As String

        SQL = " SELECT *  FROM basejumsu "
        SQL = SQL & vbLf & " WHERE bj_index = '" & SqlText(bjIndex) & "' "
        ' bj_ymd is sorted as text in descending order, so the first row is the latest only if
        ' those dates share one zero-padded layout.
        SQL = SQL & vbLf & " ORDER BY bj_ymd DESC  "
        Rs = My_SELECT(myCon, SQL, WSREC.DBDir)
        If Rs.Rows.Count = 0 Then
            ' The no-match default has the same ten-character shape as a real result: five
            ' two-digit zero fields.
            baseJumsuSeek = "0000000000"
        Else
            ' Each value is padded to at least two digits; for example 5, 10, 0, 15 and 20 give
            ' "0510001520", and a value of 100 or more adds a third digit and lengthens the
            ' string.
            baseJumsuSeek = Format(Rs.Rows(0).Item("bj_gasanyul4"), "00") & Format(Rs.Rows(0).Item("bj_gasanyul5"), "00") & Format(Rs.Rows(0).Item("bj_gasanyul6"), "00") & Format(Rs.Rows(0).Item("bj_gasanyul7"), "00") & Format(Rs.Rows(0).Item("bj_gasanyul8"), "00")
        End If

        Rs = Nothing
    End Function

    ''' <summary>
    ''' Returns the drl_auto for chart and start date as text, or "0" when no row matches, since the
    ''' numeric 0 is converted to String on assignment.
    ''' </summary>
    Function drlAutoSeek(Chart As String, Symd As String) As String
        Dim Rs As New DataTable, SQL As String

        SQL = " SELECT drl_auto FROM dementiaresultlist "
        SQL = SQL & vbLf & " WHERE drl_chart = '" & SqlText(Chart) & "' "
        SQL = SQL & vbLf & " AND drl_symd = '" & SqlText(Symd) & "' "
        Rs = My_SELECT(myCon, SQL, WSREC.DBDir)
        If Rs.Rows.Count = 0 Then
            drlAutoSeek = 0
        Else
            drlAutoSeek = Rs.Rows(0).Item("drl_auto")
        End If

        Rs = Nothing
    End Function

End Module
