Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports pelnodexModCommon
Imports pelnodexCalculateStructure

Partial Public Class frmOtherType8
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Checks the selection, opens a SQL Server connection and makes sure the local tables exist.
    ''' It then works backwards month by month from the end month to the start month. For each month
    ''' it clears old rows if asked, converts each requested visit type and records history. The
    ''' progress bar shows months done out of the months in the range.
    ''' </summary>
    Private Sub cmdJinryoConv_Click(sender As Object, e As EventArgs) Handles cmdJinryoConv.Click
        Dim iMonth As String
        Dim tempY As Integer
        Dim tempM As Integer
        Dim jCnt As Integer
        Dim jCount As Integer
        Dim msR As monthSelectRecord

        msR = New monthSelectRecord
        ' Passed to SQLConnection below and used after the loop only when that call returned True.
        Dim msCon As SqlConnection = Nothing

        ' Reset before validation, so an early return still leaves the progress display cleared.
        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""

        ' Called before any selR field is read, so the checks below see the values it sets.
        selectRecordSetting()

        If Trim(selR.Saup) = "" Then
            MsgBox("사업자를 선택하세요.!!", vbOKOnly + vbInformation, "가 온 시 스 템 (주)")
            Return
        End If
        ' Plain string comparison, which matches date order only when both values are equal-length
        ' digit strings such as yyyymmdd; "20240301" > "20240131" stops the run.
        If Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!", vbOKOnly + vbInformation, "가 온 시 스 템 (주)")
            Return
        End If
        ' If the connection can't be opened, the handler ends here, before any table check or
        ' button change.
        If SQLConnection(msCon, selR.Server, selR.Database, selR.ID, selR.Password) = False Then Return

        ' Each table that the conversion and jinryoDelete rely on in WSREC.DBDir is checked by
        ' name on modCommon.myCon before any month is processed; ns, vs and progressnote are
        ' cleared directly by jinryoDelete.
        TableExist(modCommon.myCon, "", WSREC.DBDir, "it", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "ich", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "ichlog", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "bshlog", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "ltcdrglist", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "pnelist", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "seplist", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "ns", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "vs", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "vslog", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "progressnote", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "ys", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "jk", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "yj", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "hys", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "hjk", True)
        TableExist(modCommon.myCon, "", WSREC.DBDir, "hyj", True)

        ' Application.DoEvents in the loop lets clicks through, so the buttons stay disabled for
        ' the whole run to keep the handler from starting again.
        buttonEnabled(False)
        ' Months in the range, inclusive: Symd 20240115 and Eymd 20240310 format to 2024-01-15 and
        ' 2024-03-10, DateDiff gives 2, plus 1 makes 3.
        jCnt = DateDiff("m", Format(Val(selR.Symd), "0000-00-00"), Format(Val(selR.Eymd), "0000-00-00")) + 1
        jCount = 0
        ' iMonth is a yyyymm string; the loop compares it as a string against the start month,
        ' which works because both are six digits.
        iMonth = Strings.Left(selR.Eymd, 6)
        Do While Trim(iMonth) >= Trim(Strings.Left(selR.Symd, 6))
            Application.DoEvents()
            tempY = Val(Strings.Left(iMonth, 4))
            tempM = Val(Mid(iMonth, 5, 2))

            ' Only months accepted here count toward jCount, so a skipped month keeps the bar
            ' below 100; with 3 months and one skipped, it ends at 67.
            If monthSelectRecordSetting(msR, iMonth, selR.hanGubun) = True Then
                jCount += 1
                ' Both branches follow the same steps; they differ only in the label and the
                ' True/False passed as the fourth argument of jinryoConvStart and the last
                ' argument of HistoryAdd.
                Select Case Trim(selR.hanGubun)
                    Case "1"
                        ' Weibgu "0" runs pass "1" and then pass "2"; "1" or "2" runs only that
                        ' pass. For a single pass, history is written only if that conversion
                        ' returned True.
                        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then
                            motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 한방입원 데이터변환..."
                            ' Old rows for this month and visit type are deleted before
                            ' converting, and they stay deleted even if the conversion then fails.
                            If selR.jinryoDelete Then jinryoDelete(msR, "1")
                            If jinryoConvStart(msCon, msR, "1", True, False, False) = True Then
                                If Trim(selR.Weibgu) <> "0" Then
                                    HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, True)
                                End If
                            End If
                        End If
                        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then
                            motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 한방외래 데이터변환..."
                            If selR.jinryoDelete Then jinryoDelete(msR, "2")
                            If jinryoConvStart(msCon, msR, "2", True, False, False) = True Then
                                If Trim(selR.Weibgu) <> "0" Then
                                    HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, True)
                                End If
                            End If
                        End If
                        ' With Weibgu "0", history is written once after both passes, with Weibgu
                        ' "0", whatever the two conversions returned.
                        If Trim(selR.Weibgu) = "0" Then
                            HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, True)
                        End If
                    Case Else
                        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then
                            motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 양방입원 데이터변환..."
                            If selR.jinryoDelete Then jinryoDelete(msR, "1")
                            If jinryoConvStart(msCon, msR, "1", False, False, False) = True Then
                                If Trim(selR.Weibgu) <> "0" Then
                                    HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                                End If
                            End If
                        End If
                        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then
                            motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 양방외래 데이터변환..."
                            If selR.jinryoDelete Then jinryoDelete(msR, "2")
                            If jinryoConvStart(msCon, msR, "2", False, False, False) = True Then
                                If Trim(selR.Weibgu) <> "0" Then
                                    HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                                End If
                            End If
                        End If
                        If Trim(selR.Weibgu) = "0" Then
                            HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                        End If
                End Select
                ' A fresh record for the next month, so no field from this month carries over;
                ' after a rejected month the same record is handed back to
                ' monthSelectRecordSetting.
                msR = New monthSelectRecord
            End If
            With motherForm.barMain
                ' CLng rounds the percentage: 2 of 4 months gives 50, 1 of 3 gives 33.
                .Value = CLng((jCount / jCnt) * 100)
                .Text = .Value & " %"
            End With

            ' Steps back one month and wraps the year, so 202401 becomes 202312.
            tempM -= 1
            If tempM < 1 Then
                tempY -= 1
                tempM = 12
            End If
            iMonth = Format(tempY, "0000") & Format(tempM, "00")
        Loop
        buttonEnabled(True)

        ' Reached only after the loop, since every early return happens before the connection is
        ' opened.
        msCon.Close()
        msCon = Nothing
        MsgBox("진료자료변환 작업이 완료되었습니다.!!", vbOKOnly + vbInformation, "가 온 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Deletes rows for selR.Saup and the given visit type from the month's conversion tables in
    ''' msR.jinryoDbName, then from local tables in WSREC.DBDir. Every table except jn is limited to
    ''' the range msR.Fymd to msR.Lymd. Table names are joined into the SQL as they are; only values
    ''' go through SqlStr.
    ''' </summary>
    Private Sub jinryoDelete(msR As monthSelectRecord, Weibgu As String)
        Dim strSQL As String

        strSQL = " DELETE FROM " & msR.jrTable & " "
        strSQL += " WHERE jr_saup = '" & SqlStr(selR.Saup) & "' "
        strSQL += " AND jr_weibgu = '" & SqlStr(Weibgu) & "' "
        strSQL += " AND jr_ymd >= '" & SqlStr(msR.Fymd) & "' "
        strSQL += " AND jr_ymd <= '" & SqlStr(msR.Lymd) & "' "
        My_EXECUTE(modCommon.myCon, strSQL, msR.jinryoDbName)
        strSQL = " DELETE FROM " & msR.jcTable & " "
        strSQL += " WHERE jc_saup = '" & SqlStr(selR.Saup) & "' "
        strSQL += " AND jc_weibgu = '" & SqlStr(Weibgu) & "' "
        strSQL += " AND jc_ymd >= '" & SqlStr(msR.Fymd) & "' "
        strSQL += " AND jc_ymd <= '" & SqlStr(msR.Lymd) & "' "
        My_EXECUTE(modCommon.myCon, strSQL, msR.jinryoDbName)
        ' The jn table has no date filter, so every row for this business and visit type is
        ' removed, whatever month it belongs to.
        strSQL = " DELETE FROM " & msR.jnTable & " "
        strSQL += " WHERE jn_saup = '" & SqlStr(selR.Saup) & "' "
        strSQL += " AND jn_weibgu = '" & SqlStr(Weibgu) & "' "
        My_EXECUTE(modCommon.myCon, strSQL, msR.jinryoDbName)
        strSQL = " DELETE FROM " & msR.jsTable & " "
        strSQL += " WHERE js_saup = '" & SqlStr(selR.Saup) & "' "
        strSQL += " AND js_weibgu = '" & SqlStr(Weibgu) & "' "
        strSQL += " AND js_ymd >= '" & SqlStr(msR.Fymd) & "' "
        strSQL += " AND js_ymd <= '" & SqlStr(msR.Lymd) & "' "
        My_EXECUTE(modCommon.myCon, strSQL, msR.jinryoDbName)
        strSQL = " DELETE FROM " & msR.jyTable & " "
        strSQL += " WHERE jy_saup = '" & SqlStr(selR.Saup) & "' "
        strSQL += " AND jy_weibgu = '" & SqlStr(Weibgu) & "' "
        strSQL += " AND jy_ymd >= '" & SqlStr(msR.Fymd) & "' "
        strSQL += " AND jy_ymd <= '" & SqlStr(msR.Lymd) & "' "
        My_EXECUTE(modCommon.myCon, strSQL, msR.jinryoDbName)
        strSQL = " DELETE FROM " & msR.kbTable & " "
        strSQL += " WHERE kb_saup = '" & SqlStr(selR.Saup) & "' "
        strSQL += " AND kb_weibgu = '" & SqlStr(Weibgu) & "' "
        strSQL += " AND kb_ymd >= '" & SqlStr(msR.Fymd) & "' "
        strSQL += " AND kb_ymd <= '" & SqlStr(msR.Lymd) & "' "
        My_EXECUTE(modCommon.myCon, strSQL, msR.jinryoDbName)
        strSQL = " DELETE FROM " & msR.syTable & " "
        strSQL += " WHERE sy_saup = '" & SqlStr(selR.Saup) & "' "
        strSQL += " AND sy_weibgu = '" & SqlStr(Weibgu) & "' "
        strSQL += " AND sy_ymd >= '" & SqlStr(msR.Fymd) & "' "
        strSQL += " AND sy_ymd <= '" & SqlStr(msR.Lymd) & "' "
        My_EXECUTE(modCommon.myCon, strSQL, msR.jinryoDbName)

        ' ns and vs are cleared only for visit type "1", and their filter has no visit-type
        ' column, only business and date range.
        If Trim(Weibgu) = "1" Then
            strSQL = " DELETE FROM ns "
            strSQL += " WHERE ns_saup = '" & SqlStr(selR.Saup) & "' "
            strSQL += " AND ns_ymd >= '" & SqlStr(msR.Fymd) & "' "
            strSQL += " AND ns_ymd <= '" & SqlStr(msR.Lymd) & "' "
            My_EXECUTE(modCommon.myCon, strSQL, WSREC.DBDir)
            strSQL = " DELETE FROM vs "
            strSQL += " WHERE vs_saup = '" & SqlStr(selR.Saup) & "' "
            strSQL += " AND vs_ymd >= '" & SqlStr(msR.Fymd) & "' "
            strSQL += " AND vs_ymd <= '" & SqlStr(msR.Lymd) & "' "
            My_EXECUTE(modCommon.myCon, strSQL, WSREC.DBDir)
        End If
        strSQL = " DELETE FROM progressnote "
        strSQL += " WHERE prog_saup = '" & SqlStr(selR.Saup) & "' "
        strSQL += " AND prog_weibgu = '" & SqlStr(Weibgu) & "' "
        strSQL += " AND prog_ymd >= '" & SqlStr(msR.Fymd) & "' "
        strSQL += " AND prog_ymd <= '" & SqlStr(msR.Lymd) & "' "
        My_EXECUTE(modCommon.myCon, strSQL, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Finds the doctor whose doctor_etc10 equals dctrCod and returns its doctor_code, setting
    ''' Kwamok and Saup through ByRef. With no match it returns "" with Kwamok "23" and Saup "01".
    ''' With several matches, the first returned row wins, because the query has no ORDER BY.
    ''' </summary>
    Private Function neoJinchalSeek(dctrCod As String, Optional ByRef Kwamok As String = "", Optional ByRef Saup As String = "") As String
        Dim strSQL As String
        Dim DR As DataTable

        strSQL = " SELECT * FROM doctor "
        strSQL &= "  WHERE doctor_etc10 = '" & SqlStr(dctrCod) & "' "
        DR = My_SELECT(modCommon.myCon, strSQL, WSREC.DBDir)
        If DR.Rows.Count < 1 Then
            neoJinchalSeek = ""
            Kwamok = "23"
            Saup = "01"
        Else
            ' Appending "" turns a DBNull column into an empty string before Trim.
            neoJinchalSeek = Trim(DR.Rows(0).Item("doctor_code") & "")
            Kwamok = Trim(DR.Rows(0).Item("doctor_kwamok") & "")
            Saup = Trim(DR.Rows(0).Item("doctor_saup") & "")
        End If
        DR = Nothing
    End Function

    ''' <summary>
    ''' Copies the identifying and patient fields of a jr record into a fresh jn record; every field
    ''' not listed keeps the value Initialize gave it.
    ''' </summary>
    Private Function jnRecordSetting(jrR As clsCalculateStructure.jrRecord) As clsCalculateStructure.jnRecord
        Dim jnR As New clsCalculateStructure.jnRecord

        jnR.Initialize()
        jnR.Saup = jrR.Saup
        jnR.Weibgu = jrR.Weibgu
        jnR.Chart = jrR.Chart
        jnR.Yuhyung = jrR.Yuhyung
        jnR.Jinchal = jrR.Jinchal
        jnR.SaupKiho = jrR.SaupKiho
        jnR.Suname = jrR.Suname
        jnR.Jumin = jrR.Jumin
        jnR.Jungno = jrR.Jungno
        jnR.Piboname = jrR.Piboname
        jnR.Jongbl = jrR.Jongbl
        jnR.Gongje = jrR.Gongje
        jnR.Gongsang = jrR.Gongsang
        jnR.Username = jrR.Username

        Return jnR
    End Function

    ''' <summary>
    ''' Returns the lowest doctor_code, by string order, among doctors of Saup active on Ymd. A
    ''' doctor is active if doctor_ymd is on or before Ymd and doctor_jungji is empty or on or after
    ''' Ymd. For Ymd 20240310, a doctor with jungji 20240228 is excluded, while one starting
    ''' 20240301 with empty jungji qualifies. If none qualifies, it returns "80".
    ''' </summary>
    Private Function jinchalCodeSeekH(ByVal Saup As String, ByVal Ymd As String) As String
        Dim strSQL As String
        Dim DR As DataTable

        strSQL = " SELECT doctor_code FROM doctor "
        strSQL &= " WHERE doctor_saup = '" & SqlStr(Saup) & "' "
        strSQL &= " AND (( doctor_jungji = '' AND doctor_ymd <= '" & SqlStr(Ymd) & "' ) "
        strSQL &= " OR ( doctor_jungji <> '' AND doctor_ymd <= '" & SqlStr(Ymd) & "' AND doctor_jungji >= '" & SqlStr(Ymd) & "' )) "
        strSQL &= " ORDER BY doctor_code ASC "
        DR = My_SELECT(modCommon.myCon, strSQL, WSREC.DBDir)

        If DR.Rows.Count < 1 Then
            jinchalCodeSeekH = "80"
        Else
            jinchalCodeSeekH = Trim(DR.Rows(0).Item("doctor_code") & "")
        End If
    End Function

    ''' <summary>
    ''' Appending "" turns Nothing into an empty string; MySqlHelper.EscapeString then escapes
    ''' quotes and backslashes so the value can sit inside the single-quoted literals built above.
    ''' </summary>
    Private Shared Function SqlStr(ByVal value As String) As String
        Return MySqlHelper.EscapeString(value & "")
    End Function

End Class
