' Converts data from another system into this program's MySQL tables. Main loads the database
' connection, runs ComNameSeek and opens frmOtherConversion. The insert helpers each build one
' REPLACE INTO statement from a record and send it through My_EXECUTE, using the shared myCon
' connection and WSREC.DBDir. For it, ich and bsh rows, a seek call fetches the row key before the
' write; a key of 0 means a new row, which is then also copied into the matching log table
' together with COMNAME. The seek functions link an external chart to a wj row or work out the
' next free eight-digit chart number.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports cspModCommon
Imports cspCalculateStructure.clsCalculateStructure
Imports System.Math

Partial Module modOtherConversion

    ''' <summary>
    ''' Win32 call used only by memoryDispose. Passing -1 for both the minimum and the maximum asks
    ''' Windows to trim as many pages as it can from the process working set.
    ''' </summary>
    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal hProcess As Integer, ByVal dwMinimumWorkingSetSize As Integer, ByVal dwMaximumWorkingSetSize As Integer) As Integer

    ''' <summary>
    ''' Startup order matters. The database connection must load before ComNameSeek and the form,
    ''' because the form and the insert helpers all use myCon.
    ''' </summary>
    <STAThread()>
    Public Sub Main()

        ' BasePath is set first, before the connection is loaded.
        BasePath = Application.StartupPath

        ' If DbConLoad returns False, End stops the whole process at once, so neither ComNameSeek
        ' nor the form ever runs.
        If DbConLoad(True) = False Then End

        ComNameSeek()

        ' Application.Run blocks until the form closes, so Main returns only when the program is
        ' finishing.
        Application.Run(New frmOtherConversion)

    End Sub

    ''' <summary>
    ''' 메모리 해제
    ''' </summary>
    Public Sub memoryDispose()

        ' The collection runs first and the wait comes after it. This order lets objects that
        ' needed finalizing release their resources before the working set is trimmed.
        GC.Collect()
        GC.WaitForPendingFinalizers()

        ' The trim is skipped on non-NT platforms, where SetProcessWorkingSetSize is not called at
        ' all.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then

            SetProcessWorkingSetSize(Diagnostics.Process.GetCurrentProcess.Handle, -1, -1)

        End If

    End Sub

    ' SQL 문자열 리터럴 안에 넣을 값의 특수문자 처리
    Private Function EscapeText(ByVal value As Object) As String

        ' Concatenating with "" turns Nothing into an empty string, so a missing value becomes ''
        ' in the SQL instead of throwing.
        Dim text As String = value & ""
        ' Backslashes are doubled because MySQL string literals treat \ as an escape, and single
        ' quotes are doubled so they cannot close the literal. For example, O'Neil\A becomes
        ' O''Neil\\A.
        Return text.Replace("\", "\\").Replace("'", "''")

    End Function

    ''' <summary>
    ''' Writes one setup row. REPLACE deletes any row that collides on a unique key and inserts a
    ''' new one, so su_image is always stored as NULL here.
    ''' </summary>
    Public Sub setupTableInsert(ByVal suKwamok As String, ByVal suNO As String, ByVal suValue As String)

        Dim strSQL As String = " REPLACE INTO setup "

        strSQL = strSQL & " ( su_kwamok, su_no, su_value, su_image ) "
        strSQL = strSQL & " VALUES ("
        strSQL = strSQL & " '" & EscapeText(suKwamok) & "', '" & EscapeText(suNO) & "', '" & EscapeText(suValue) & "', NULL ) "

        My_EXECUTE(myCon, strSQL, WSREC.DBDir)

    End Sub

    ''' <summary>
    ''' Writes one doctor row from a doctorRecord, putting every text field in quotes after
    ''' EscapeText. Because REPLACE swaps out a whole colliding row, doctor_sign (the NULL in the
    ''' value list) is cleared each time.
    ''' </summary>
    Public Sub doctorTableInsert(ByVal docR As doctorRecord)

        Dim strSQL As String = " REPLACE INTO doctor "
        strSQL = strSQL & " ( doctor_code, doctor_ymd, doctor_saup, doctor_jungji, doctor_myung, doctor_name, doctor_meonheo, doctor_kwamok, doctor_jong, doctor_jinryogye, doctor_tel, "
        strSQL = strSQL & " doctor_hptel, doctor_email, doctor_post, doctor_bunji, doctor_university, doctor_hakbun, doctor_etc1, doctor_etc2, doctor_etc3, doctor_user, doctor_sign, "
        strSQL = strSQL & " doctor_etc4, doctor_etc5, doctor_etc6, doctor_kind, doctor_skwamok, doctor_etc7, doctor_etc8, doctor_etc9, doctor_etc10 ) "
        strSQL = strSQL & " VALUES ( "
        strSQL = strSQL & " '" & EscapeText(docR.Code) & "', '" & EscapeText(docR.Ymd) & "', '" & EscapeText(docR.Saup) & "', '" & EscapeText(docR.Jungji) & "', '" & EscapeText(docR.Myung) & "', '" & EscapeText(docR.Name) & "', '" & EscapeText(docR.Meonheo) & "', '" & EscapeText(docR.Kwamok) & "', '" & EscapeText(docR.Jong) & "', "
        strSQL = strSQL & " '" & EscapeText(docR.Jinryogye) & "', '" & EscapeText(docR.Tel) & "', '" & EscapeText(docR.hpTel) & "', '" & EscapeText(docR.Email) & "', '" & EscapeText(docR.Post) & "', '" & EscapeText(docR.Bunji) & "', '" & EscapeText(docR.University) & "', '" & EscapeText(docR.Hakbun) & "', '" & EscapeText(docR.Etc1) & "', "
        strSQL = strSQL & " '" & EscapeText(docR.Etc2) & "', '" & EscapeText(docR.Etc3) & "', '" & EscapeText(docR.User) & "', NULL, '" & EscapeText(docR.Etc4) & "', '" & EscapeText(docR.Etc5) & "', '" & EscapeText(docR.Etc6) & "', '" & EscapeText(docR.Kind) & "', '" & EscapeText(docR.skKwamok) & "', '" & EscapeText(docR.Etc7) & "', "
        strSQL = strSQL & " '" & EscapeText(docR.Etc8) & "', '" & EscapeText(docR.Etc9) & "', '" & EscapeText(docR.Etc10) & "' ) "

        My_EXECUTE(myCon, strSQL, WSREC.DBDir)

    End Sub

    ''' <summary>
    ''' Writes one jh row. All nine values are quoted text, so any of them may be empty.
    ''' </summary>
    Public Sub jhTableInsert(ByVal jhR As jhRecord)

        Dim strSQL As String = " REPLACE INTO jh "
        strSQL = strSQL & " ( jh_saupkiho, jh_saupmyung, jh_yuhyung, jh_hal, jh_username, jh_fax, jh_etc1, jh_etc2, jh_etc3 )  "
        strSQL = strSQL & " VALUES ( "
        strSQL = strSQL & " '" & EscapeText(jhR.saupKiho) & "', '" & EscapeText(jhR.saupMyung) & "', '" & EscapeText(jhR.Yuhyung) & "', '" & EscapeText(jhR.Hal) & "', '" & EscapeText(jhR.Username) & "', '" & EscapeText(jhR.Fax) & "', '" & EscapeText(jhR.Etc1) & "', '" & EscapeText(jhR.Etc2) & "', '" & EscapeText(jhR.Etc3) & "' ) "

        My_EXECUTE(myCon, strSQL, WSREC.DBDir)

    End Sub

    ''' <summary>
    ''' Returns the trimmed jh_yuhyung for a business code, taking the first row if several match.
    ''' When there is no row, it returns "06" and also overwrites the caller's saupKiho with "1",
    ''' because the parameter is ByRef.
    ''' </summary>
    Public Function jhYuhyungSeek(ByRef saupKiho As String) As String

        Dim MyDt As DataTable = Nothing
        Dim strSQL As String = ""

        jhYuhyungSeek = ""
        strSQL = " SELECT jh_yuhyung FROM jh "
        strSQL = strSQL & " WHERE jh_saupkiho = '" & EscapeText(saupKiho) & "' "
        MyDt = My_SELECT(myCon, strSQL, WSREC.DBDir)

        ' On no match, both results change: the caller's variable now holds "1" and the return
        ' value is "06".
        If MyDt.Rows.Count < 1 Then
            saupKiho = "1"
            jhYuhyungSeek = "06"
        Else
            ' Concatenating with "" keeps a NULL column from failing before Trim runs.
            jhYuhyungSeek = Trim(MyDt.Rows(0).Item("jh_yuhyung") & "")

        End If

    End Function

    ''' <summary>
    ''' Writes one wj row. Auto and ptSeq go into the SQL without quotes, so their string forms must
    ''' be valid numeric literals.
    ''' </summary>
    Public Sub wjTableInsert(ByVal wjR As wjRecord)

        Dim strSQL As String = " REPLACE INTO wj "
        strSQL = strSQL & " ( wj_auto, wj_chart, wj_suname,  wj_csuname, wj_jumin, wj_tel, wj_post, wj_bunji, wj_gongje, wj_fymd, wj_lymd, wj_chamgo, wj_kwamok, wj_jinchal, wj_xray, wj_ibdc, wj_wedc, "
        strSQL = strSQL & " wj_mansung, wj_username, wj_hptel, wj_email, wj_hanbang, wj_etc1, wj_etc2, wj_etc3, wj_um, wj_black, wj_memo, wj_wekuk, wj_birthday, wj_etc4, wj_etc5, wj_etc6, "
        strSQL = strSQL & " wj_etc7, wj_etc8, wj_ptseq, wj_juso, wj_etc9, wj_etc10, wj_etc11, wj_etc12, wj_etc13, wj_etc14, wj_etc15, wj_enctype, wj_sex ) "
        strSQL = strSQL & " VALUES ( "
        ' wj_csuname receives the same Suname value as wj_suname. The Jumin value is placed
        ' without surrounding quotes, so whatever Encryptsql returns must already be a complete
        ' SQL expression.
        strSQL = strSQL & " " & wjR.Auto & ", '" & EscapeText(wjR.Chart) & "', '" & EscapeText(wjR.Suname) & "', '" & EscapeText(wjR.Suname) & "'," & Encryptsql(wjR.Jumin) & ", '" & EscapeText(wjR.Tel) & "', '" & EscapeText(wjR.Post) & "', '" & EscapeText(wjR.Bunji) & "', '" & EscapeText(wjR.Gongje) & "', '" & EscapeText(wjR.Fymd) & "', "
        ' wj_username is always written as an empty string, whatever the record holds.
        strSQL = strSQL & " '" & EscapeText(wjR.Lymd) & "', '" & EscapeText(wjR.Chamgo) & "', '" & EscapeText(wjR.Kwamok) & "', '" & EscapeText(wjR.Jinchal) & "', '" & EscapeText(wjR.Xray) & "', '" & EscapeText(wjR.ibDC) & "', '" & EscapeText(wjR.weDC) & "', '" & EscapeText(wjR.Mansung) & "', '', '" & EscapeText(wjR.hpTel) & "', "
        strSQL = strSQL & " '" & EscapeText(wjR.Email) & "', '" & EscapeText(wjR.Hanbang) & "', '" & EscapeText(wjR.Etc1) & "', '" & EscapeText(wjR.Etc2) & "', '" & EscapeText(wjR.Etc3) & "', '" & EscapeText(wjR.Um) & "', '" & EscapeText(wjR.Black) & "', '" & EscapeText(wjR.Memo) & "', '" & EscapeText(wjR.Wekuk) & "', "
        strSQL = strSQL & " '" & EscapeText(wjR.birthDay) & "', '" & EscapeText(wjR.Etc4) & "', '" & EscapeText(wjR.Etc5) & "', '" & EscapeText(wjR.Etc6) & "', '" & EscapeText(wjR.Etc7) & "', '" & EscapeText(wjR.Etc8) & "', " & wjR.ptSeq & ", '" & EscapeText(wjR.Juso) & "',  '" & EscapeText(wjR.Etc9) & "', "
        strSQL = strSQL & " '" & EscapeText(wjR.Etc10) & "', '" & EscapeText(wjR.Etc11) & "', '" & EscapeText(wjR.Etc12) & "', '" & EscapeText(wjR.Etc13) & "', '" & EscapeText(wjR.Etc14) & "', '" & EscapeText(wjR.Etc15) & "', '" & EscapeText(wjR.encType) & "', '" & EscapeText(wjR.Sex) & "' ) "

        My_EXECUTE(myCon, strSQL, WSREC.DBDir)
        strSQL = ""
        wjR = Nothing

    End Sub

    ''' <summary>
    ''' Writes one bh row. Auto and wjAuto are unquoted numbers, and Pibojumin goes through
    ''' Encryptsql with no quotes, in the same way as wj_jumin.
    ''' </summary>
    Public Sub bhTableInsert(ByVal bhR As bhRecord)

        Dim strSQL As String = " REPLACE INTO bh "
        strSQL = strSQL & " ( bh_auto, bh_wjauto, bh_chart, bh_chymd, bh_yuhyung, bh_saupkiho, bh_kwange, bh_piboname, bh_pibojumin, bh_jungno, bh_jongbl, bh_upchemyung, bh_sungkiho, "
        strSQL = strSQL & " bh_sagoymd, bh_okymd, bh_username, bh_acceptno, bh_vouchno, bh_etc1, bh_etc2, bh_etc3, bh_etc4, bh_etc5, bh_enctype ) "
        strSQL = strSQL & " VALUES ( "
        strSQL = strSQL & " " & bhR.Auto & ", " & bhR.wjAuto & ", '" & EscapeText(bhR.Chart) & "', '" & EscapeText(bhR.Chymd) & "', '" & EscapeText(bhR.Yuhyung) & "', '" & EscapeText(bhR.saupKiho) & "', '" & EscapeText(bhR.Kwange) & "', '" & EscapeText(bhR.Piboname) & "', "
        strSQL = strSQL & " " & Encryptsql(bhR.Pibojumin) & ", '" & EscapeText(bhR.Jungno) & "', '" & EscapeText(bhR.Jongbl) & "', '" & EscapeText(bhR.Upchemyung) & "', '" & EscapeText(bhR.Sungkiho) & "', '" & EscapeText(bhR.Sagoymd) & "', '" & EscapeText(bhR.Okymd) & "', "
        strSQL = strSQL & " '" & EscapeText(bhR.USERNAME) & "', '" & EscapeText(bhR.acceptNO) & "', '" & EscapeText(bhR.vouchNO) & "', '" & EscapeText(bhR.Etc1) & "', '" & EscapeText(bhR.Etc2) & "', '" & EscapeText(bhR.Etc3) & "', '" & EscapeText(bhR.Etc4) & "', '" & EscapeText(bhR.Etc5) & "', '" & EscapeText(bhR.encType) & "' ) "

        My_EXECUTE(myCon, strSQL, WSREC.DBDir)
        strSQL = ""
        bhR = Nothing

    End Sub

    ''' <summary>
    ''' Writes one it row and hands the key back through the ByRef itR. A new row also gets a copy
    ''' in itlog. Later ich and bsh rows carry an itAuto value of the same kind.
    ''' </summary>
    Public Sub itTableInsert(ByRef itR As itRecord)

        ' itAutoSeek is called with Chart and Ibymd. Its result becomes it_auto in the statement,
        ' and a result of 0 marks the record as new for the log step below.
        itR.Auto = itAutoSeek(itR.Chart, itR.Ibymd)

        Dim strSQL As String = " REPLACE INTO it "
        strSQL = strSQL & " ( it_auto, it_chart, it_ibymd, it_ibtime, it_saup, it_fymd, it_jinchal, it_chojae, it_gubun, it_suname, it_jumin, it_teymd, it_tetime, it_bscode, "
        strSQL = strSQL & " it_chamoney, it_sikdae, it_doload, it_ibload, it_chamgo, it_gongsang, it_gongje, it_drgcode, it_tedaegi, it_username, it_etc1, it_etc2, it_etc3, "
        strSQL = strSQL & " it_etc4, it_etc5, it_ing, it_np, it_group, it_sanggubun, it_sangkumak, it_etc6, it_etc7, it_etc8, it_etc9, it_etc10, it_dc, it_indate, it_update, "
        strSQL = strSQL & " it_dcdate, it_upuser, it_dcuser, it_insign, it_upsign, it_dcsign, it_incert, it_upcert, it_dccert, it_etc11, it_etc12, it_etc13, it_etc14, it_etc15, "
        strSQL = strSQL & " it_enctype, it_birthday, it_sex, it_guardianname, it_guardiantel, it_guardianname2, it_guardiantel2 ) "
        strSQL = strSQL & " VALUES ( "
        strSQL = strSQL & " " & itR.Auto & ", '" & EscapeText(itR.Chart) & "', '" & EscapeText(itR.Ibymd) & "', '" & EscapeText(itR.IbTime) & "', '" & EscapeText(itR.Saup) & "', '" & EscapeText(itR.Fymd) & "', '" & EscapeText(itR.Jinchal) & "', '" & EscapeText(itR.Chojae) & "', '" & EscapeText(itR.Gubun) & "', "
        strSQL = strSQL & " '" & EscapeText(itR.Suname) & "', " & Encryptsql(itR.Jumin) & ", '" & EscapeText(itR.Teymd) & "', '" & EscapeText(itR.TeTime) & "', '" & EscapeText(itR.bsCode) & "', '" & EscapeText(itR.Chamoney) & "', '" & EscapeText(itR.Sikdae) & "', "
        ' it_tedaegi is always written as '0', and the next line does the same for it_etc4,
        ' whatever the record holds.
        strSQL = strSQL & " '" & EscapeText(itR.doLoad) & "', '" & EscapeText(itR.ibLoad) & "', '" & EscapeText(itR.Chamgo) & "', '" & EscapeText(itR.Gongsang) & "', '" & EscapeText(itR.Gongje) & "', '" & EscapeText(itR.drgCode) & "', '0', '" & EscapeText(itR.Username) & "', "
        strSQL = strSQL & " '" & EscapeText(itR.Etc1) & "', '" & EscapeText(itR.Etc2) & "', '" & EscapeText(itR.Etc3) & "', '0', '" & EscapeText(itR.Etc5) & "', '" & EscapeText(itR.Ing) & "', '" & EscapeText(itR.Np) & "', '" & EscapeText(itR.Group) & "', '" & EscapeText(itR.sangGubun) & "', "
        ' sangKumak is unquoted, so it must be a valid number. it_dc starts as '0', and it_indate
        ' takes the server time as a 14-digit yyyyMMddHHmmss string.
        strSQL = strSQL & " " & itR.sangKumak & ", '" & EscapeText(itR.Etc6) & "', '" & EscapeText(itR.Etc7) & "', '" & EscapeText(itR.Etc8) & "', '" & EscapeText(itR.Etc9) & "', '" & EscapeText(itR.Etc10) & "', '0', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), "
        ' Every update, delete, sign and cert column starts empty or NULL, so each write resets
        ' them.
        strSQL = strSQL & " '', '', '', '', NULL, NULL, NULL, '', '', '', '" & EscapeText(itR.Etc11) & "', '" & EscapeText(itR.Etc12) & "', '" & EscapeText(itR.Etc13) & "', '" & EscapeText(itR.Etc14) & "', '" & EscapeText(itR.Etc15) & "', '" & EscapeText(itR.encType) & "', "
        strSQL = strSQL & " '" & EscapeText(itR.birthDay) & "', '" & EscapeText(itR.Sex) & "', '" & EscapeText(itR.GuardianName) & "', '" & EscapeText(itR.GuardianTel) & "', '" & EscapeText(itR.GuardianName2) & "', '" & EscapeText(itR.GuardianTel2) & "'  ) "

        My_EXECUTE(myCon, strSQL, WSREC.DBDir)

        ' A log row is added only for a record whose key was 0 before the write, so re-running an
        ' existing Chart/Ibymd pair adds no log row.
        If itR.Auto = 0 Then
            ' The key is looked up again after the write, so the log row carries the stored key
            ' instead of 0. The caller also receives this key through itR.
            itR.Auto = itAutoSeek(itR.Chart, itR.Ibymd)

            strSQL = " REPLACE INTO itlog "
            strSQL = strSQL & " ( it_logauto, it_date, it_auto, it_chart, it_ibymd, it_ibtime, it_saup, it_fymd, it_jinchal, it_chojae, it_gubun, it_suname, it_jumin, it_teymd, "
            strSQL = strSQL & " it_tetime, it_bscode, it_chamoney, it_sikdae, it_doload, it_ibload, it_chamgo, it_gongsang, it_gongje, it_drgcode, it_tedaegi, it_username, it_etc1, "
            strSQL = strSQL & " it_etc2, it_etc3, it_etc4, it_etc5, it_ing, it_np, it_group, it_sanggubun, it_sangkumak, it_etc6, it_etc7, it_etc8, it_etc9, it_etc10, it_dc, it_indate, "
            strSQL = strSQL & " it_update, it_dcdate, it_upuser, it_dcuser, it_insign, it_upsign, it_dcsign, it_incert, it_upcert, it_dccert, it_etc11, it_etc12, it_etc13, it_etc14, "
            strSQL = strSQL & " it_etc15, it_enctype, it_birthday, it_sex, it_guardianname, it_guardiantel, it_guardianname2, it_guardiantel2 ) "
            strSQL = strSQL & " VALUES ( "
            ' it_logauto is NULL, which leaves its value to the database, and it_date is the
            ' server time in the same 14-digit form.
            strSQL = strSQL & " NULL, DATE_FORMAT(now(),'%Y%m%d%H%i%s'), " & itR.Auto & ", '" & EscapeText(itR.Chart) & "', '" & EscapeText(itR.Ibymd) & "', '" & EscapeText(itR.IbTime) & "', '" & EscapeText(itR.Saup) & "', '" & EscapeText(itR.Fymd) & "', "
            strSQL = strSQL & " '" & EscapeText(itR.Jinchal) & "', '" & EscapeText(itR.Chojae) & "', '" & EscapeText(itR.Gubun) & "', '" & EscapeText(itR.Suname) & "', " & Encryptsql(itR.Jumin) & ", '" & EscapeText(itR.Teymd) & "', '" & EscapeText(itR.TeTime) & "', "
            strSQL = strSQL & " '" & EscapeText(itR.bsCode) & "', '" & EscapeText(itR.Chamoney) & "', '" & EscapeText(itR.Sikdae) & "', '" & EscapeText(itR.doLoad) & "', '" & EscapeText(itR.ibLoad) & "', '" & EscapeText(itR.Chamgo) & "', '" & EscapeText(itR.Gongsang) & "', '" & EscapeText(itR.Gongje) & "', "
            strSQL = strSQL & " '" & EscapeText(itR.drgCode) & "', '0', '" & EscapeText(itR.Username) & "', '" & EscapeText(itR.Etc1) & "', '" & EscapeText(itR.Etc2) & "', '" & EscapeText(itR.Etc3) & "', '0', '" & EscapeText(itR.Etc5) & "', '" & EscapeText(itR.Ing) & "', '" & EscapeText(itR.Np) & "', "
            strSQL = strSQL & " '" & EscapeText(itR.Group) & "', '" & EscapeText(itR.sangGubun) & "', " & itR.sangKumak & ", '" & EscapeText(itR.Etc6) & "', '" & EscapeText(itR.Etc7) & "', '" & EscapeText(itR.Etc8) & "', '" & EscapeText(itR.Etc9) & "', '" & EscapeText(itR.Etc10) & "', '0', "
            strSQL = strSQL & " DATE_FORMAT(now(),'%Y%m%d%H%i%s'), '', '', '', '', NULL, NULL, NULL, '', '', '', '" & EscapeText(itR.Etc11) & "', '" & EscapeText(itR.Etc12) & "', '" & EscapeText(itR.Etc13) & "', '" & EscapeText(itR.Etc14) & "', "
            ' In the log, the it_etc15 slot receives COMNAME instead of itR.Etc15. Every other
            ' value repeats the it statement above.
            strSQL = strSQL & " '" & EscapeText(COMNAME) & "', '" & EscapeText(itR.encType) & "', '" & EscapeText(itR.birthDay) & "', '" & EscapeText(itR.Sex) & "', '" & EscapeText(itR.GuardianName) & "', '" & EscapeText(itR.GuardianTel) & "', '" & EscapeText(itR.GuardianName2) & "', '" & EscapeText(itR.GuardianTel2) & "' ) "

            My_EXECUTE(myCon, strSQL, WSREC.DBDir)
        End If

    End Sub

    ''' <summary>
    ''' Works in the same way as itTableInsert for ich rows. ichAutoSeek matches on itAuto, Saup,
    ''' Chart, Ibymd, Yuhyung and Startymd, and the key comes back through the ByRef chR.
    ''' </summary>
    Public Sub ichTableInsert(ByRef chR As ichRecord)

        chR.Auto = ichAutoSeek(chR.itAuto, chR.Saup, chR.Chart, chR.Ibymd, chR.Yuhyung, chR.Startymd)

        Dim strSQL As String = " REPLACE INTO ich "
        strSQL = strSQL & " ( ch_auto, ch_itauto, ch_chart, ch_ibymd, ch_saup, ch_yuhyung, ch_startymd, ch_endymd, ch_jabo, ch_kwamok, ch_gubun, ch_toyakilsu, ch_tetime, "
        strSQL = strSQL & " ch_simchk, ch_etc1, ch_etc2, ch_sang, ch_bonkumak, ch_etc3, ch_etc4, ch_etc5, ch_etc6, ch_etc7, ch_etc8, ch_etc9, ch_etc10, ch_dc, ch_indate, "
        strSQL = strSQL & " ch_update, ch_dcdate, ch_inuser, ch_upuser, ch_dcuser, ch_insign, ch_upsign, ch_dcsign, ch_incert, ch_upcert, ch_dccert, ch_etc11, ch_etc12, "
        strSQL = strSQL & " ch_etc13, ch_etc14, ch_etc15 ) "
        strSQL = strSQL & " VALUES ( "
        strSQL = strSQL & " " & chR.Auto & ", " & chR.itAuto & ", '" & EscapeText(chR.Chart) & "', '" & EscapeText(chR.Ibymd) & "', '" & EscapeText(chR.Saup) & "', '" & EscapeText(chR.Yuhyung) & "', '" & EscapeText(chR.Startymd) & "', '" & EscapeText(chR.Endymd) & "', "
        ' ToyakIlsu is written unquoted, as is bonKumak on the next line, so both must be valid
        ' numbers.
        strSQL = strSQL & " '" & EscapeText(chR.Jabo) & "', '" & EscapeText(chR.Kwamok) & "', '" & EscapeText(chR.Gubun) & "', " & chR.ToyakIlsu & ", '" & EscapeText(chR.TeTime) & "', '" & EscapeText(chR.simChk) & "', '" & EscapeText(chR.Etc1) & "', '" & EscapeText(chR.Etc2) & "', "
        strSQL = strSQL & " '" & EscapeText(chR.Sang) & "', " & chR.bonKumak & ", '" & EscapeText(chR.Etc3) & "', '" & EscapeText(chR.Etc4) & "', '" & EscapeText(chR.Etc5) & "', '" & EscapeText(chR.Etc6) & "', '" & EscapeText(chR.Etc7) & "', '" & EscapeText(chR.Etc8) & "', "
        ' ch_inuser takes chR.inUser, while the update and delete users start empty.
        strSQL = strSQL & " '" & EscapeText(chR.Etc9) & "', '" & EscapeText(chR.Etc10) & "', '0', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), '', '', '" & EscapeText(chR.inUser) & "', '', '', NULL, NULL, NULL, '', '', '', "
        strSQL = strSQL & " '" & EscapeText(chR.Etc11) & "', '" & EscapeText(chR.Etc12) & "', '" & EscapeText(chR.Etc13) & "', '" & EscapeText(chR.Etc14) & "', '" & EscapeText(chR.Etc15) & "') "

        My_EXECUTE(myCon, strSQL, WSREC.DBDir)

        ' Only rows whose key was 0 before the write get an ichlog copy. The key is fetched again
        ' so that the log row references the stored ich row.
        If chR.Auto = 0 Then
            chR.Auto = ichAutoSeek(chR.itAuto, chR.Saup, chR.Chart, chR.Ibymd, chR.Yuhyung, chR.Startymd)

            strSQL = " REPLACE INTO ichlog "
            strSQL = strSQL & " ( ch_logauto, ch_date, ch_auto, ch_itauto, ch_chart, ch_ibymd, ch_saup, ch_yuhyung, ch_startymd, ch_endymd, ch_jabo, ch_kwamok, ch_gubun, "
            strSQL = strSQL & " ch_toyakilsu, ch_tetime, ch_simchk, ch_etc1, ch_etc2, ch_sang, ch_bonkumak, ch_etc3, ch_etc4, ch_etc5, ch_etc6, ch_etc7, ch_etc8, ch_etc9, ch_etc10, "
            strSQL = strSQL & " ch_dc, ch_indate, ch_update, ch_dcdate, ch_inuser, ch_upuser, ch_dcuser, ch_insign, ch_upsign, ch_dcsign, ch_incert, ch_upcert, ch_dccert, ch_etc11, "
            strSQL = strSQL & " ch_etc12, ch_etc13, ch_etc14, ch_etc15 ) "
            strSQL = strSQL & " VALUES ( "
            strSQL = strSQL & " NULL, DATE_FORMAT(now(),'%Y%m%d%H%i%s'), " & chR.Auto & ", " & chR.itAuto & ", '" & EscapeText(chR.Chart) & "', '" & EscapeText(chR.Ibymd) & "', '" & EscapeText(chR.Saup) & "', '" & EscapeText(chR.Yuhyung) & "', "
            strSQL = strSQL & " '" & EscapeText(chR.Startymd) & "', '" & EscapeText(chR.Endymd) & "', '" & EscapeText(chR.Jabo) & "', '" & EscapeText(chR.Kwamok) & "', '" & EscapeText(chR.Gubun) & "', " & chR.ToyakIlsu & ", '" & EscapeText(chR.TeTime) & "', '" & EscapeText(chR.simChk) & "', "
            strSQL = strSQL & " '" & EscapeText(chR.Etc1) & "', '" & EscapeText(chR.Etc2) & "', '" & EscapeText(chR.Sang) & "', " & chR.bonKumak & ", '" & EscapeText(chR.Etc3) & "', '" & EscapeText(chR.Etc4) & "', '" & EscapeText(chR.Etc5) & "', '" & EscapeText(chR.Etc6) & "', "
            strSQL = strSQL & " '" & EscapeText(chR.Etc7) & "', '" & EscapeText(chR.Etc8) & "', '" & EscapeText(chR.Etc9) & "', '" & EscapeText(chR.Etc10) & "', '0', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), '', '', '" & EscapeText(chR.inUser) & "', '', '', "
            ' As in itlog, the ch_etc15 slot of ichlog receives COMNAME.
            strSQL = strSQL & " NULL, NULL, NULL, '', '', '', '" & EscapeText(chR.Etc11) & "', '" & EscapeText(chR.Etc12) & "', '" & EscapeText(chR.Etc13) & "', '" & EscapeText(chR.Etc14) & "', '" & EscapeText(COMNAME) & "') "

            My_EXECUTE(myCon, strSQL, WSREC.DBDir)

        End If

    End Sub

    ''' <summary>
    ''' Works in the same way for bsh rows, keyed through bshAutoSeek on itAuto, Chart, Ibymd and
    ''' Ymd. Here the record is passed ByVal.
    ''' </summary>
    Public Sub bshTableInsert(ByVal bshR As bshRecord)

        bshR.Auto = bshAutoSeek(bshR.itAuto, bshR.Chart, bshR.Ibymd, bshR.Ymd)

        Dim strSQL As String = " REPLACE INTO bsh "
        strSQL = strSQL & " ( bsh_auto, bsh_itauto, bsh_chart, bsh_ibymd, bsh_ymd, bsh_bscode, bsh_etc1, bsh_etc2, bsh_etc3, bsh_jinchal, bsh_time, bsh_sayu, bsh_dc, bsh_indate, "
        strSQL = strSQL & " bsh_update, bsh_dcdate, bsh_inuser, bsh_upuser, bsh_dcuser, bsh_insign, bsh_upsign, bsh_dcsign, bsh_incert, bsh_upcert, bsh_dccert, bsh_etc4, bsh_etc5 )"
        strSQL = strSQL & " VALUES ( "
        strSQL = strSQL & " " & bshR.Auto & ", " & bshR.itAuto & ", '" & EscapeText(bshR.Chart) & "', '" & EscapeText(bshR.Ibymd) & "', '" & EscapeText(bshR.Ymd) & "', '" & EscapeText(bshR.bsCode) & "', '" & EscapeText(bshR.Etc1) & "', '" & EscapeText(bshR.Etc2) & "', "
        ' The *_indate columns use the database server clock in yyyyMMddHHmmss form.
        strSQL = strSQL & " '" & EscapeText(bshR.Etc3) & "', '" & EscapeText(bshR.Jinchal) & "', '" & EscapeText(bshR.Time) & "', '" & EscapeText(bshR.Sayu) & "', '0', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), '', '', '" & EscapeText(bshR.inUser) & "', "
        ' The last two values leave bsh_etc4 and bsh_etc5 empty in the bsh table.
        strSQL = strSQL & " '', '', NULL, NULL, NULL, '', '', '', '', '' ) "

        My_EXECUTE(myCon, strSQL, WSREC.DBDir)

        ' The bshlog copy is written only when the seek found no key before the write.
        If bshR.Auto = 0 Then

            bshR.Auto = bshAutoSeek(bshR.itAuto, bshR.Chart, bshR.Ibymd, bshR.Ymd)

            strSQL = " REPLACE INTO bshlog "
            strSQL = strSQL & " ( bsh_logauto, bsh_date, bsh_auto, bsh_itauto, bsh_chart, bsh_ibymd, bsh_ymd, bsh_bscode, bsh_etc1, bsh_etc2, bsh_etc3, bsh_jinchal, bsh_time, bsh_sayu, "
            strSQL = strSQL & " bsh_dc, bsh_indate, bsh_update, bsh_dcdate, bsh_inuser, bsh_upuser, bsh_dcuser, bsh_insign, bsh_upsign, bsh_dcsign, bsh_incert, bsh_upcert, bsh_dccert, "
            strSQL = strSQL & " bsh_etc4, bsh_etc5 )"
            strSQL = strSQL & " VALUES ( "
            strSQL = strSQL & " NULL, DATE_FORMAT(now(),'%Y%m%d%H%i%s'), " & bshR.Auto & ", " & bshR.itAuto & ", '" & EscapeText(bshR.Chart) & "', '" & EscapeText(bshR.Ibymd) & "', '" & EscapeText(bshR.Ymd) & "', '" & EscapeText(bshR.bsCode) & "', '" & EscapeText(bshR.Etc1) & "', "
            strSQL = strSQL & " '" & EscapeText(bshR.Etc2) & "', '" & EscapeText(bshR.Etc3) & "', '" & EscapeText(bshR.Jinchal) & "', '" & EscapeText(bshR.Time) & "', '" & EscapeText(bshR.Sayu) & "', '0', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), '', '', '" & EscapeText(bshR.inUser) & "', "
            ' In bshlog, the bsh_etc5 slot receives COMNAME.
            strSQL = strSQL & " '', '', NULL, NULL, NULL, '', '', '', '', '" & EscapeText(COMNAME) & "' ) "

            My_EXECUTE(myCon, strSQL, WSREC.DBDir)

        End If

    End Sub

    ' 문자열이 숫자로 이루어져있는지 유무 반환
    Public Function NumericString(ByVal nString As String) As Boolean

        ' Checks the string one character at a time with IsNumeric and stops at the first
        ' character that fails, so "0123" gives True and "12a" gives False. An empty string gives
        ' True because the loop never runs.
        Dim i As Integer
        Dim result As Boolean = True
        For i = 1 To nString.Length
            If Not IsNumeric(Mid(nString, i, 1)) Then
                result = False
                Exit For
            End If
        Next

        NumericString = result

    End Function

    ' 문자열에서 숫자값만 추출 반환
    Public Function NumericValue(ByVal nString As String) As String

        ' Keeps only the characters that pass IsNumeric, plus periods, in their original order.
        ' For example, "A12.5B" gives "12.5". Several periods are all kept, so "1.2.3" stays
        ' "1.2.3".
        Dim i As Integer
        Dim tempChar As String = ""
        Dim result As String = ""

        For i = 1 To nString.Length
            tempChar = Mid(nString, i, 1)
            ' Trim has no effect on a single period, so only a literal "." character is added by
            ' the second test.
            If IsNumeric(tempChar) Or Trim(tempChar) = "." Then
                result = result & tempChar
            End If
        Next

        NumericValue = result

    End Function

#Region "Seek Functions"

    ''' <summary>
    ''' Maps an external chart value, stored in wj_xray, to this system's wj_chart and returns the
    ''' row's wj_auto through the ByRef wjAuto. If several rows match, the first row returned is
    ''' used.
    ''' </summary>
    Public Function otherChartSeek(ByVal otherChart As String, Optional ByRef wjAuto As Long = 0, Optional nonSpace As Boolean = False) As String

        Dim MyDt As DataTable = Nothing
        Dim strSQL As String = ""

        strSQL = " SELECT wj_auto, wj_chart FROM wj "
        strSQL = strSQL & " WHERE wj_xray = '" & EscapeText(otherChart) & "' "
        MyDt = My_SELECT(myCon, strSQL, WSREC.DBDir)

        ' When there is no match, wjAuto is reset to 0, so callers can use 0 to detect an unlinked
        ' chart.
        If MyDt.Rows.Count < 1 Then
            wjAuto = 0
            ' With nonSpace set, a miss returns an empty string instead of a made-up chart number.
            If nonSpace = True Then
                otherChartSeek = ""
            Else
                ' A miss on an all-digit value is zero-padded to eight digits, so "123" becomes
                ' "00000123". Other values are returned unchanged. An empty otherChart counts as
                ' all digits, and Val("") is 0, so it becomes "00000000".
                If NumericString(otherChart) = True Then
                    otherChartSeek = Format(Val(otherChart), "00000000")
                Else
                    otherChartSeek = otherChart
                End If
            End If

        Else
            ' A match returns the stored chart as it is, trimmed, with no padding.
            wjAuto = MyDt.Rows(0).Item("wj_auto")
            otherChartSeek = Trim(MyDt.Rows(0).Item("wj_chart") & "")
        End If

        MyDt = Nothing

    End Function

    ''' <summary>
    ''' Proposes the next chart number: one more than the largest wj_chart, padded to eight digits.
    ''' A positive limitChart restricts the search to charts at or above it.
    ''' </summary>
    Public Function maxChartSeek(Optional limitChart As String = "") As String

        Dim MyDt As DataTable = Nothing
        Dim strSQL As String = ""
        strSQL = " SELECT MAX(wj_chart) AS maxchart FROM wj "
        ' A limitChart whose Val is 0 or negative, including text such as "abc" or an empty
        ' string, adds no filter.
        If Val(limitChart) > 0 Then
            strSQL = strSQL & " WHERE wj_chart >= '" & EscapeText(limitChart) & "' "
        End If

        MyDt = My_SELECT(myCon, strSQL, WSREC.DBDir)
        ' An empty result and a NULL MAX, which covers an empty table or no chart at or above the
        ' limit, lead to the same fallback. The fallback is limitChart itself padded to eight
        ' digits, not plus one, or "00000001" when there is no limit. For example, limitChart
        ' "5000" with no matching chart gives "00005000".
        If MyDt.Rows.Count < 1 Then
            If Val(limitChart) > 0 Then
                maxChartSeek = Format(Val(limitChart), "00000000")
            Else
                maxChartSeek = "00000001"
            End If
        Else
            If IsDBNull(MyDt.Rows(0).Item("maxchart")) = True Then
                If Val(limitChart) > 0 Then
                    maxChartSeek = Format(Val(limitChart), "00000000")
                Else
                    maxChartSeek = "00000001"
                End If
            Else
                ' The maximum found is converted with Val, increased by one and padded, so a
                ' maximum of "00000041" gives "00000042".
                maxChartSeek = Format(Val(Trim(MyDt.Rows(0).Item("maxchart"))) + 1, "00000000")
            End If
        End If

        MyDt = Nothing

    End Function

#End Region

End Module
