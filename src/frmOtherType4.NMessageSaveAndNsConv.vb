Imports GrapeCity.Spreadsheet
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports System.Math
Imports FarPoint.Win.Spread
Imports DevComponents.DotNetBar
Imports pelnodexModCommon
Imports pelnodexModCommon.modCommon
Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

    '선택사항을 지장하기 위한 구조체 선언

    Private Function wereJsConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord,
                                ByVal bjR As brainJinryoRecord, ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord) As Boolean
        Dim jsR As New pelnodexCalculateStructure.clsCalculateStructure.jsRecord
        Dim sql As String = ""
        Dim dt As DataTable = Nothing
        Dim dup As Integer = 0

        ' Rows of wodis are matched on the visit key taken from bjR (cham, date, doctor ID). They
        ' are ordered by odis_cnt so that the Dup numbers given out below follow that order.
        sql = " SELECT * FROM wodis "
        sql += vbLf + " WHERE odis_cham = '" & bjR.Cham & "' "
        sql += vbLf + " AND odis_date = '" & bjR.Yymmdd & "' "
        sql += vbLf + " AND odis_dctr = '" & bjR.ID & "' "
        sql += vbLf + " ORDER BY odis_cnt ASC "
        dt = modCommon.MSSQL_SELECT(msCon, sql, "")
        ' With no matching rows, nothing is inserted and False is returned so the caller can tell
        ' that no js rows were written.
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Return False
        End If

        For Each uRow As DataRow In dt.Rows
            ' The 1-based counter becomes jsR.Dup. For example, the third wodis row in odis_cnt
            ' order is inserted with Dup = 3.
            dup += 1
            ' The same jsRecord is reused on every pass, so it is reinitialized before each row's
            ' fields are filled.
            jsR.Initialize()
            jsR.jrAuto = jrR.Auto
            jsR.Saup = Trim(jrR.Saup)
            jsR.Weibgu = Trim(jrR.Weibgu)
            jsR.Chart = Trim(jrR.Chart)
            jsR.Yuhyung = Trim(jrR.Yuhyung)
            jsR.Jinchal = Trim(jrR.Jinchal)
            jsR.Dd = Trim(jrR.Dd)
            jsR.Ymd = Trim(jrR.Ymd)
            jsR.Dup = dup
            ' Appending "" turns a DBNull column into an empty string before Trim.
            Dim tmpDism As String = Trim(uRow("odis_dism") & "")
            Dim tmpPos As Integer
            ' skCode is the text before the first "^". If there is no "^", it is the text before
            ' the first "_". Otherwise it is the whole value. For example, "A_B^C" finds "^" at
            ' position 4 and gives "A_B", and "AB_C" gives "AB".
            tmpPos = InStr(tmpDism, "^")
            If tmpPos = 0 Then tmpPos = InStr(tmpDism, "_")
            If tmpPos > 0 Then
                jsR.skCode = Microsoft.VisualBasic.Left(tmpDism, tmpPos - 1)
            Else
                jsR.skCode = tmpDism
            End If
            jsR.Symd = jsR.Ymd
            jsR.Kwamok = jrR.Kwamok
            jsR.Sanghae = ""
            jsR.SpecialCode = ""
            jsR.Result = "1"
            jsR.Username = ""
            jsR.Part = ""
            jsR.Js1 = ""
            jsR.Js2 = ""
            jsR.Js3 = ""
            jsR.docKind = jrR.Etc10
            jsR.docMeonheo = jrR.Etc11
            ' Each wodis row becomes one record in msR.jsTable of the database msR.jinryoDbName.
            modOtherConversion.jsTableInsert(msR.jinryoDbName, msR.jsTable, jsR)
        Next
        dt = Nothing
        ' True is reached only after at least one row was found and inserted.
        Return True
    End Function

    Private Function ysSutakUpdate(ByVal ysCode As String, ByVal suorKey As Integer, ByRef sutakGu As String) As String
        ' sutakGu is ByRef, so the caller receives the formatted value. Keys below 100 are padded
        ' to two digits, so 7 becomes "07", while 150 stays "150".
        If suorKey < 100 Then sutakGu = Format(suorKey, "00") Else sutakGu = suorKey
        ' The yoyangNo is looked up with "01" and the formatted sutakGu before any update. It is
        ' both written to ys and returned.
        Dim yoyangNo As String = modOtherConversion.dpYoyangkihoSeek("01", sutakGu)
        Dim sql As String = ""

        ' Three statements follow, each executed separately and in order on myCon against
        ' WSREC.DBDir. All of them are keyed by the same ysCode.
        sql = " UPDATE ys SET "
        sql += " ys_ilto = '" & 1.1 & "', "
        sql += " ys_sutakgu = '" & sutakGu & "', "
        sql += " ys_yoyangno = '" & yoyangNo & "' "
        sql += " WHERE ys_code = '" & ysCode & "' "
        modCommon.My_EXECUTE(myCon, sql, WSREC.DBDir)

        ' The jk row whose jk_code equals ysCode gets all three flags set to '1'.
        sql = " UPDATE jk SET "
        sql += " jk_bogasan = '1', "
        sql += " jk_jbgasan = '1', "
        sql += " jk_sjgasan = '1' "
        sql += " WHERE jk_code = '" & ysCode & "' "
        modCommon.My_EXECUTE(myCon, sql, WSREC.DBDir)

        ' The yj table is matched on its ys_code column, and its jk_bogasan column is set.
        sql = " UPDATE yj SET "
        sql += " jk_bogasan = '1' "
        sql += " WHERE ys_code = '" & ysCode & "' "
        modCommon.My_EXECUTE(myCon, sql, WSREC.DBDir)

        Return yoyangNo
    End Function

    Private Function kbConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord,
                            ByVal bjR As brainJinryoRecord, ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord, ByVal Maxil As Integer) As Boolean
        Dim sql As String = ""
        Dim dt As DataTable
        Dim kbR As New pelnodexCalculateStructure.clsCalculateStructure.kbRecord

        ' wcbang rows for the same visit key are read. A Weibgu of "2" selects cbang_inout_gubun =
        ' 1, and every other Weibgu selects 0.
        sql = " SELECT * FROM wcbang "
        sql += vbLf + " WHERE cbang_cham = '" & bjR.Cham & "' "
        sql += vbLf + " AND cbang_date = '" & bjR.Yymmdd & "' "
        sql += vbLf + " AND cbang_dctr = '" & bjR.ID & "' "
        If jrR.Weibgu = "2" Then
            sql += vbLf + " AND cbang_inout_gubun = 1 "
        Else
            sql += vbLf + " AND cbang_inout_gubun = 0 "
        End If
        dt = modCommon.MSSQL_SELECT(msCon, sql, "")
        ' When no row is found, no kb record is inserted and the jy table is left unchanged.
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Return False
        End If

        kbR.Initialize()
        kbR.jrAuto = jrR.Auto
        kbR.Saup = jrR.Saup
        kbR.Weibgu = jrR.Weibgu
        kbR.Chart = jrR.Chart
        kbR.Yuhyung = jrR.Yuhyung
        kbR.Jinchal = jrR.Jinchal
        kbR.Dd = Trim(jrR.Dd)
        kbR.Ymd = Trim(jrR.Ymd)
        ' Only the first returned row is used. Val turns an empty or non-numeric validay into 0,
        ' and Chongto comes straight from the caller's Maxil.
        kbR.Gyobu = dt.Rows(0)("cbang_no")
        kbR.Gigan = Val(Trim(dt.Rows(0)("cbang_validay") & ""))
        kbR.Chongto = Maxil
        ' The table can be released here because kbR already holds every value the insert and the
        ' update need.
        dt = Nothing
        modOtherConversion.kbTableInsert(msR.jinryoDbName, msR.kbTable, kbR)
        ' After the kb insert, the same gyobu number is written, unquoted, into the jy rows of
        ' this visit. Only rows whose hcode is '03' or '04' and whose wecode is empty are changed.
        sql = " UPDATE " & msR.jyTable & " SET "
        sql += vbLf + " jy_gyobu = " & kbR.Gyobu & " "
        sql += vbLf + " WHERE jy_saup = '" & jrR.Saup & "' "
        sql += vbLf + " AND jy_weibgu = '" & jrR.Weibgu & "' "
        sql += vbLf + " AND jy_chart = '" & jrR.Chart & "' "
        sql += vbLf + " AND jy_yuhyung = '" & jrR.Yuhyung & "' "
        sql += vbLf + " AND jy_jinchal = '" & jrR.Jinchal & "' "
        sql += vbLf + " AND jy_ymd = '" & jrR.Ymd & "' "
        sql += vbLf + " AND (( jy_hcode = '03' OR jy_hcode = '04') AND jy_wecode = '' ) "
        ' The update runs on myCon against msR.jinryoDbName rather than WSREC.DBDir.
        modCommon.My_EXECUTE(myCon, sql, msR.jinryoDbName)

        Return True
    End Function

    Private Sub nMessageSave(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord,
                             ByVal bjR As brainJinryoRecord, ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord)
        Dim m2R As New modOtherStructure.message2Record
        Dim cR As New pelnodexCalculateStructure.clsCalculateStructure.careSupplyRecord
        Dim sql As String = ""
        Dim dt As DataTable = Nothing
        Dim stype As String = ""

        ' wojsu rows are read for the visit key plus the part number. Only the M1 and M3 message
        ' types are kept, and sorting ascending on the type places M1 rows before M3 rows.
        sql = " SELECT * FROM wojsu "
        sql += " WHERE ojsu_cham = '" & bjR.Cham & "' "
        sql += " AND ojsu_date = '" & bjR.Yymmdd & "' "
        sql += " AND ojsu_tprt = " & bjR.Part & " "
        sql += " AND ojsu_dctr = '" & bjR.ID & "' "
        sql += " AND ojsu_mtype IN ( 'M1', 'M3' ) "
        sql += " ORDER BY ojsu_mtype ASC "
        dt = modCommon.MSSQL_SELECT(msCon, sql, "")
        ' When no M1 or M3 row exists, the method returns without inserting anything.
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Exit Sub
        End If

        For Each uRow As DataRow In dt.Rows
            stype = Trim(uRow("ojsu_mtype"))
            ' The M3 branch copies its patient and claim fields from m2R. It therefore depends on
            ' an M1 row having filled m2R earlier in this same loop, which is why the ascending
            ' type order is needed.
            Select Case stype
                Case "M1"
                    m2R.Initialize()
                    ' yoyangKiho comes from the WKSREC entry indexed by the visit's Saup.
                    m2R.yoyangKiho = modCommon.WKSREC(jrR.Saup).Yoyangno
                    m2R.Ymd = jrR.Ymd
                    m2R.Jumin = jrR.Jumin
                    m2R.Suname = jrR.Suname
                    m2R.Saup = jrR.Saup
                    m2R.Jinchal = jrR.Jinchal
                    m2R.Yuhyung = jrR.Yuhyung
                    m2R.Jongbl = jrR.Jongbl
                    m2R.Type = ""
                    m2R.Chymd = ""
                    m2R.piboName = jrR.Piboname
                    m2R.saupKiho = jrR.SaupKiho
                    m2R.sisulKiho = ""
                    m2R.Resymd = ""
                    m2R.specialCode = Trim(uRow("ojsu_mcode"))
                    ' ojsu_cframt is kept in m2R.dmdRest. A later M3 row reuses it as cR.m2dmdRest
                    ' and also reads the column directly into cR.dmdRest.
                    m2R.dmdRest = uRow("ojsu_cframt")
                    m2R.yKiho1 = ""
                    m2R.yKiho2 = ""
                    m2R.yKiho3 = ""
                    m2R.yKiho4 = ""
                    m2R.yMyung1 = ""
                    m2R.yMyung2 = ""
                    m2R.yMyung3 = ""
                    m2R.yMyung4 = ""
                    m2R.dprtYn = ""
                    m2R.Obstymd = ""
                    m2R.requestYn = "N"
                    m2R.clientInfo = Trim(uRow("ojsu_client_info"))
                    m2R.clientJumin = Trim(uRow("ojsu_user_jumin"))
                    m2R.nDate = Trim(uRow("ojsu_send_date"))
                    m2R.Etc1 = ""
                    m2R.Etc2 = ""
                    m2R.Etc3 = ""
                    m2R.Etc4 = ""
                    m2R.Etc5 = ""
                    m2R.Baby = ""
                    m2R.motherJumin = ""
                    m2R.Etc6 = ""
                    m2R.Etc7 = ""
                    m2R.Etc8 = ""
                    m2R.Etc9 = ""
                    m2R.Etc10 = ""
                    m2R.pregYn = ""
                    m2R.pregRest = 0
                    m2R.Etc11 = ""
                    m2R.Etc12 = ""
                    m2R.Etc13 = ""
                    m2R.Etc14 = ""
                    m2R.Etc15 = ""
                    m2R.resDate = ""
                    m2R.Etc16 = ""
                    m2R.Etc17 = ""
                    m2R.Etc18 = ""
                    m2R.Etc19 = ""
                    m2R.Etc20 = ""
                    m2R.Etc21 = ""
                    m2R.Etc22 = ""
                    m2R.Etc23 = ""
                    m2R.Etc24 = ""
                    m2R.Etc25 = ""
                    m2R.Etc26 = ""
                    m2R.Etc27 = ""
                    m2R.Etc28 = ""
                    m2R.Etc29 = ""
                    m2R.Etc30 = ""
                    m2R.encType = modCommon.WSREC.Setup237
                    m2R.Etc31 = ""
                    m2R.Etc32 = ""
                    m2R.Etc33 = ""
                    m2R.Etc34 = ""
                    m2R.Etc35 = ""
                    m2R.Etc36 = ""
                    m2R.Etc37 = ""
                    m2R.Etc38 = ""
                    m2R.Etc39 = ""
                    m2R.Etc40 = ""
                    ' Each M1 row produces one nmessage2 record.
                    modOtherConversion.nmessage2TableInsert(m2R)
                Case "M3"
                    cR.Initialize()
                    cR.Auto = 0
                    cR.Saup = jrR.Saup
                    cR.Weibgu = jrR.Weibgu
                    cR.Chart = jrR.Chart
                    cR.Yuhyung = jrR.Yuhyung
                    cR.Jinchal = jrR.Jinchal
                    cR.Ymd = jrR.Ymd
                    cR.Kwamok = jrR.Kwamok
                    cR.Gubun = "1"
                    ' These m2-prefixed fields take the values left in m2R by the preceding M1
                    ' row, not values from the current M3 row.
                    cR.Jumin = m2R.Jumin
                    cR.Suname = m2R.Suname
                    cR.Jongbl = m2R.Jongbl
                    cR.m2Resymd = m2R.Resymd
                    cR.m2Specialcode = m2R.specialCode
                    cR.m2dmdRest = m2R.dmdRest
                    cR.m2yKiho1 = m2R.yKiho1
                    cR.m2yKiho2 = m2R.yKiho2
                    cR.m2yKiho3 = m2R.yKiho3
                    cR.m2yKiho4 = m2R.yKiho4
                    cR.m2yMyung1 = m2R.yMyung1
                    cR.m2yMyung2 = m2R.yMyung2
                    cR.m2yMyung3 = m2R.yMyung3
                    cR.m2yMyung4 = m2R.yMyung4
                    cR.m2requestYn = m2R.requestYn
                    cR.m2pregYn = "N"
                    cR.m2pregRest = 0
                    ' bonGubun is looked up from the special code that the M1 row supplied.
                    cR.bonGubun = modOtherConversion.bonGubunSeek(cR.m2Specialcode)
                    cR.Ilsu = uRow("ojsu_nae_days")
                    cR.ToyakIlsu = uRow("ojsu_tuyak_days")
                    cR.bonKumak = uRow("ojsu_iramt")
                    cR.dmdKumak = uRow("ojsu_cfdamt")
                    cR.chungKumak = uRow("ojsu_mramt")
                    cR.dmdRest = uRow("ojsu_cframt")
                    ' Dots are removed, and when more than three characters remain a dot is put
                    ' back after the third. For example, "AB.C12" becomes "ABC12" and then
                    ' "ABC.12", while "AB1" stays unchanged.
                    cR.skCode = Replace(Trim(uRow("ojsu_dism") & ""), ".", "")
                    If Len(cR.skCode) > 3 Then cR.skCode = Microsoft.VisualBasic.Left(cR.skCode, 3) & "." & Mid(cR.skCode, 4)
                    cR.outKiho = ""
                    cR.inGubun = "9"
                    cR.GyobuYN = ""
                    ' Gyobu is set to empty just before the check, so on this path GyobuYN stays
                    ' empty.
                    cR.Gyobu = ""
                    If Trim(cR.Gyobu) <> "" Then cR.GyobuYN = "Y"
                    cR.disNumber = ""
                    cR.Specialcode = cR.m2Specialcode
                    cR.requestYn = cR.m2requestYn
                    cR.clientInfo = Trim(uRow("ojsu_client_info"))
                    cR.clientJumin = Trim(uRow("ojsu_user_jumin"))
                    cR.sendDate = Trim(uRow("ojsu_send_date"))
                    cR.admNumber = Trim(uRow("ojsu_cfno") & "")
                    ' admType is set to "03" only when ojsu_cfno has a value. Otherwise it keeps
                    ' whatever Initialize left.
                    If Trim(cR.admNumber) <> "" Then cR.admType = "03"
                    ' Each adm-prefixed field mirrors the value just assigned to its plain
                    ' counterpart.
                    cR.admbonGubun = cR.bonGubun
                    cR.admIlsu = cR.Ilsu
                    cR.admToyakIlsu = cR.ToyakIlsu
                    cR.admbonKumak = cR.bonKumak
                    cR.admdmdKumak = cR.dmdKumak
                    cR.admchungKumak = cR.chungKumak
                    cR.admdmdRest = cR.dmdRest
                    cR.admskCode = cR.skCode
                    cR.adminGubun = cR.inGubun
                    cR.admGyobuYN = cR.GyobuYN
                    cR.admGyobu = cR.Gyobu
                    cR.admdisNumber = cR.disNumber
                    cR.admSpecialcode = cR.Specialcode
                    cR.admrequestYn = cR.requestYn
                    cR.admDate = Trim(uRow("ojsu_send_date") & "")
                    cR.admProgram = "24028145901"
                    cR.canType = ""
                    cR.candmdRest = 0
                    cR.canDate = ""
                    cR.canclientInfo = ""
                    cR.canclientJumin = ""
                    cR.Etc1 = "00"
                    cR.Etc2 = ""
                    ' Etc3 and Etc4 copy Etc1 ("00") and Etc2 (empty).
                    cR.Etc3 = cR.Etc1
                    cR.Etc4 = cR.Etc2
                    cR.Etc5 = "N"
                    cR.Baby = 0
                    cR.motherJumin = ""
                    cR.Etc6 = ""
                    cR.Etc7 = ""
                    cR.Etc8 = ""
                    cR.etc9 = ""
                    cR.etc10 = ""
                    cR.pregYn = "N"
                    cR.pregKumak = 0
                    cR.pregBigup = 0
                    cR.pregRest = 0
                    cR.admpregYn = "N"
                    cR.admpregKumak = 0
                    cR.admpregBigup = 0
                    cR.admpregRest = 0
                    cR.canpregRest = 0
                    cR.Etc11 = ""
                    cR.Etc12 = ""
                    cR.Etc13 = ""
                    cR.Etc14 = ""
                    cR.Etc15 = ""
                    ' Auto was set to 0 above. It is replaced here by a lookup on the full visit
                    ' key once all other fields are filled.
                    cR.Auto = modOtherConversion.msg4AutoSeek(cR.Saup, cR.Weibgu, cR.Chart,
                                                             cR.Yuhyung, cR.Jinchal, cR.Ymd)

                    ' Each M3 row produces one nmessage4 record.
                    modOtherConversion.nmessage4TableInsert(cR)
            End Select
        Next
        dt = Nothing
    End Sub

    Private Sub cmdIlyun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIlyun.Click

    End Sub

    Private Sub cmdNs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNs.Click
        Dim ocsCon As SqlConnection = Nothing
        ' The main progress bar and info label are cleared before the selection is read.
        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""

        ' selectRecordSetting fills selR, and every check and query below reads from selR.
        Call selectRecordSetting()
        If Trim(selR.Saup) = "" Then
            MsgBox("사업자를 선택하세요.!!", MsgBoxStyle.Information, "새 솔 정 보 (주)")
            Exit Sub
        End If
        ' The dates are compared as strings, so they order correctly only when both use the same
        ' fixed-width digit format.
        If Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!", MsgBoxStyle.Information, "새 솔 정 보 (주)")
            Exit Sub
        End If
        ' A connection to the brocs database is opened with the selected server and credentials.
        ' If it cannot be opened, the handler exits before touching any table.
        If SQLConnection(ocsCon, selR.Server, "brocs", selR.ID, selR.Password) = False Then Exit Sub

        ' The ns and nslogs tables are checked for on myCon in WSREC.DBDir before any delete or
        ' insert.
        modCommon.TableExist(myCon, "", WSREC.DBDir, "ns", True)
        modCommon.TableExist(myCon, "", WSREC.DBDir, "nslogs", True)

        ' Finally re-enables the buttons and closes the connection even when the delete or
        ' conversion throws. In that case the exception still propagates, so the completion
        ' message is skipped.
        Try
            Call buttonEnabled(False)

            ' Existing ns rows in the range are removed first only when the delete option is
            ' chosen. Otherwise the converted rows are added to whatever is already there.
            If selR.jinryoDelete = True Then
                Call nsDelete()
            End If
            ' The conversion is passed "01" as Saup along with the selected start and end dates.
            Call nsConv(ocsCon, "01", selR.Symd, selR.Eymd)
        Finally
            Call buttonEnabled(True)
            ocsCon.Close()
            ocsCon = Nothing
        End Try
        ' When rows were converted, nsConv has already shown its own completion message, so the
        ' user sees two messages.
        MsgBox("간호기록변환 작업이 완료되었습니다.!!", MsgBoxStyle.Information, "새 솔 정 보 (주)")
    End Sub

    Private Sub nsDelete()
        Dim sql As String = ""
        ' Both range ends are inclusive, which matches the range nsConv selects.
        sql = " DELETE FROM ns "
        sql += " WHERE ns_ymd >= '" & selR.Symd & "' "
        sql += " AND ns_ymd <= '" & selR.Eymd & "' "
        modCommon.My_EXECUTE(myCon, sql, WSREC.DBDir)
    End Sub

    '간호기록 데이터 변환 
    Private Sub nsConv(ByVal ocsCon As SqlConnection, ByVal Saup As String, ByVal Symd As String, ByVal Eymd As String)
        Dim sql As String = ""
        Dim dt As DataTable
        Dim tCount As Integer = 0
        Dim currCnt As Integer = 0

        ' Only oirecord rows with gubun '1' inside the inclusive date range are read. They are
        ' ordered by cham, date and count so records are inserted in that sequence.
        sql = " SELECT * FROM oirecord  "
        sql += " WHERE irecord_gubun = '1' "
        sql += " AND irecord_date >='" & Symd & "' "
        sql += " AND irecord_date <='" & Eymd & "' "
        sql += " ORDER BY irecord_cham ASC, irecord_date ASC, irecord_cnt ASC "
        dt = modCommon.MSSQL_SELECT(ocsCon, sql, "")
        ' An empty range exits without the completion message.
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Exit Sub
        End If

        currCnt = 0
        tCount = dt.Rows.Count
        For Each uRow As DataRow In dt.Rows
            ' DoEvents keeps the form responsive and lets the progress label repaint on every row.
            Application.DoEvents()
            currCnt += 1
            nsConvFromDr(uRow, Saup)
            motherForm.lblinfosub.Text = "간호기록변환 => (" & currCnt & "/" & tCount & ") 자료 변환중..."
            ' The bar shows the share of rows done. For example, 3 of 8 rows gives 37.5, which
            ' CLng rounds to 38. tCount is at least 1 here, so the division is always defined.
            motherForm.barSub.Value = CLng((currCnt / tCount) * 100)
            motherForm.barSub.Text = motherForm.barSub.Value & " %"
        Next

        dt = Nothing
        MsgBox("간호기록변환이 완료되었습니다.!!", MsgBoxStyle.Information, "새 솔 정 보 (주)")
    End Sub

    Private Sub nsConvFromDr(ByVal dR As DataRow, ByVal Saup As String, Optional ByVal Suname As String = "",
                             Optional ByVal Yuhyung As String = "", Optional ByVal Jinchal As String = "")
        Dim nsR As New modOtherStructure.nsRecord
        Dim tmpCham As String = ""
        Dim tmpContents As String = ""
        tmpCham = Trim(dR("irecord_cham") & "")
        ' The first six characters of the trimmed contents are dropped. Contents of six or fewer
        ' characters therefore become empty and the row is skipped without an insert.
        tmpContents = Mid(Trim(dR("irecord_contents") & ""), 7)
        If Trim(tmpContents) = "" Then Exit Sub

        nsR.Initialize()
        nsR.Shift = "D"
        nsR.Auto = 0
        nsR.Saup = Saup
        ' The chart number is looked up from the source cham through brainChartSeek.
        nsR.Chart = brainChartSeek(tmpCham)
        nsR.Ibymd = Trim(dR("irecord_in_date") & "")
        nsR.Ymd = Trim(dR("irecord_date") & "")
        ' The source irecord_cnt becomes Dup, preserving each record's sequence within its date.
        nsR.Dup = dR("irecord_cnt")
        nsR.Time = Trim(dR("irecord_time") & "")
        nsR.Teymd = ""
        nsR.Yuhyung = ""
        nsR.bsCode = ""
        nsR.Jinchal = ""
        nsR.Suname = ""
        nsR.Jumin = ""
        nsR.Nurse = Trim(dR("irecord_user") & "")
        nsR.Weymd = ""
        ' Only Neyong1 receives the contents, after passing through SqlStr. Neyong2 and the RTF
        ' fields stay empty.
        nsR.Neyong1 = modCommon.SqlStr(tmpContents, 0)
        nsR.Neyong2 = ""
        nsR.Username = ""
        nsR.ntpsAuto = 0
        nsR.Etc1 = ""
        nsR.Etc2 = ""
        nsR.Etc3 = ""
        nsR.Etc4 = ""
        nsR.Etc5 = ""
        nsR.NeyongRTF1 = ""
        nsR.NeyongRTF2 = ""
        nsR.inDate = ""
        nsR.upDate = ""
        nsR.dcDate = ""
        nsR.upUser = ""
        nsR.dcUser = ""
        nsR.inSign = ""
        nsR.upSign = ""
        nsR.dcSign = ""
        nsR.inCert = ""
        nsR.upCert = ""
        nsR.dcCert = ""
        nsR.Etc6 = ""
        nsR.Etc7 = ""
        nsR.Etc8 = ""
        nsR.Etc9 = ""
        nsR.Etc10 = ""

        ' nsConv passes no name, so itDataSeek is called with the chart, admission date and record
        ' date along with the three fields. When a caller does supply Suname, its name, Yuhyung
        ' and Jinchal are used directly.
        If Trim(Suname) = "" Then
            itDataSeek(nsR.Chart, nsR.Ibymd, nsR.Ymd, nsR.Suname, nsR.Yuhyung, nsR.Jinchal)
        Else
            nsR.Suname = Suname
            nsR.Yuhyung = Yuhyung
            nsR.Jinchal = Jinchal
        End If

        ' Each source row that survives the empty-contents check becomes one ns record.
        modOtherConversion.nsTableInsert(nsR)
    End Sub

End Class
