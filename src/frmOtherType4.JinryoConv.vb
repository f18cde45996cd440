' Converts the stored jinryo data of one selected business over a chosen date range, one calendar
' month at a time, from the last month back to the first. The click handler validates the
' selection held in selR, opens two SQL Server connections and makes sure the shared tables exist.
' For each month it then builds a monthSelectRecord that carries that month's date span, table
' names and target database. It can delete the month's existing rows, then runs the inpatient
' and/or outpatient conversion and HistoryAdd. jnRecordSetting builds a jn record by copying
' fields from a jr record.
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModComRecord.modComRecord
Imports pelnodexModCommon.modCommon
Imports milaVia.modOtherConversion
Imports MySql.Data.MySqlClient
Imports System.Data.OracleClient

Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

#Region " 공용변수 & 사용자 정의 Type "
#End Region

#Region " monthSelectRecord "
    ''' <summary>
    ''' Fills msR for month Ym (yyyymm) and returns True on every path that completes. Fymd/Lymd are
    ''' clipped to selR.Symd/Eymd in the range's first and last months. Otherwise they span the
    ''' whole month, with NalsuGaesan2's result appended as the day part. Example with Symd=20230215
    ''' and Eymd=20230410: 202302 gives 20230215 to 202302+NalsuGaesan2(2023,2), 202303 gives
    ''' 20230301 to 202303+NalsuGaesan2(2023,3), and 202304 gives 20230401 to 20230410.
    ''' </summary>
    Private Function monthSelectRecordSetting _
        (ByRef msR As monthSelectRecord, ByVal Ym As String, ByVal hanGubun As String) As Boolean
        msR.Initialize()
        msR.Ym = Ym

        ' When the range lies in a single month, both bounds come straight from selR.
        If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Symd, 6)) Then
            msR.Fymd = selR.Symd
            If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
                msR.Lymd = selR.Eymd
            Else
                msR.Lymd = Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Microsoft.VisualBasic.Mid(Ym, 5, 2)))
            End If
        ElseIf Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
            msR.Fymd = Ym & "01"
            msR.Lymd = selR.Eymd
        Else
            msR.Fymd = Ym & "01"
            msR.Lymd = Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Microsoft.VisualBasic.Mid(Ym, 5, 2)))
        End If
        ' Each month has its own set of tables, named by prefix plus Ym, e.g. jr202303. The delete
        ' and conversion steps address the month only through these names.
        msR.jrTable = "jr" & Ym
        msR.jcTable = "jc" & Ym
        msR.jnTable = "jn" & Ym
        msR.jsTable = "js" & Ym
        msR.jyTable = "jy" & Ym
        msR.kbTable = "kb" & Ym
        msR.syTable = "sy" & Ym
        ' hanGubun "1" targets the MisDir database and the "hjinryo" group, and every other value
        ' targets JinryoDir and "jinryo". In both cases the business code is appended to the
        ' directory.
        If Trim(hanGubun) = "1" Then
            msR.jinryoDbName = WSREC.MisDir & selR.Saup
            msR.jinryoGu = "hjinryo"
        Else
            msR.jinryoDbName = WSREC.JinryoDir & selR.Saup
            msR.jinryoGu = "jinryo"
        End If
        ' All seven monthly tables are checked with TableExist before jinryoDelete or any
        ' conversion touches them. The return values are not used.
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jrTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jcTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jnTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jsTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jyTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.kbTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.syTable, True)

        monthSelectRecordSetting = True
    End Function
#End Region

#Region " 진료자료 변환 실행 "
    ''' <summary>
    ''' Runs the whole conversion; selectRecordSetting must fill selR first, because every later
    ''' check and call reads from it.
    ''' </summary>
    Private Sub cmdJinryoConv_Click(sender As System.Object, e As System.EventArgs) Handles cmdJinryoConv.Click
        Dim ibwonCnt As Integer
        Dim ibwonStartCnt As Integer
        Dim Ym As String
        Dim msR As New monthSelectRecord
        Dim MSSQLConn As System.Data.SqlClient.SqlConnection = Nothing
        Dim MSSQLConn2 As System.Data.SqlClient.SqlConnection = Nothing

        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""
        selectRecordSetting()
        If Trim(selR.Saup) = "" Then
            MsgBox("사업자를 선택하세요.!!", MsgBoxStyle.Information, "새 벽 정 보 (주)")
            Exit Sub
        End If
        ' This is a string comparison, so it matches date order only when both values are
        ' same-length yyyymmdd strings.
        If Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!", MsgBoxStyle.Information, "새 벽 정 보 (주)")
            Exit Sub
        End If
        ' brWonmu and brocs are opened on the same server with the same credentials. Both
        ' connections are passed to every conversion call, and both are closed after the month
        ' loop.
        If SQLConnection(MSSQLConn, selR.Server, "brWonmu", selR.ID, selR.Password) = False Then Exit Sub
        If SQLConnection(MSSQLConn2, selR.Server, "brocs", selR.ID, selR.Password) = False Then
            Exit Sub
        End If
        ' Shared tables in WSREC.DBDir are checked once per run. ns, vs and progressnote among
        ' them are the ones jinryoDelete clears.
        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)
        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)
        TableExist(myCon, "", WSREC.DBDir, "nmessage2", True)
        TableExist(myCon, "", WSREC.DBDir, "nmessage4", True)
        TableExist(myCon, "", WSREC.DBDir, "ltcdrglist", True)
        TableExist(myCon, "", WSREC.DBDir, "pnelist", True)
        TableExist(myCon, "", WSREC.DBDir, "seplist", True)
        TableExist(myCon, "", WSREC.DBDir, "ns", True)
        TableExist(myCon, "", WSREC.DBDir, "nslogs", True)
        TableExist(myCon, "", WSREC.DBDir, "vs", True)
        TableExist(myCon, "", WSREC.DBDir, "vslog", True)
        TableExist(myCon, "", WSREC.DBDir, "progressnote", True)
        TableExist(myCon, "", WSREC.DBDir, "ys", True)
        TableExist(myCon, "", WSREC.DBDir, "jk", True)
        TableExist(myCon, "", WSREC.DBDir, "yj", True)
        TableExist(myCon, "", WSREC.DBDir, "hys", True)
        TableExist(myCon, "", WSREC.DBDir, "hjk", True)
        TableExist(myCon, "", WSREC.DBDir, "hyj", True)
        ' Buttons stay disabled for the whole month loop and are re-enabled after it.
        buttonEnabled(False)
        ' Counts calendar months inclusively for the progress bar. Example: 20230215 to 20230410
        ' formats as 2023-02-15 and 2023-04-10, DateDiff gives 2 months, and ibwonCnt becomes 3.
        ibwonCnt = DateDiff("m", Format(Val(selR.Symd), "0000-00-00"), Format(Val(selR.Eymd), "0000-00-00")) + 1
        ibwonStartCnt = 0
        ' Starts from the last month and walks backward. The loop stops once the yyyymm string
        ' sorts before the start month.
        Ym = Microsoft.VisualBasic.Left(selR.Eymd, 6)
        Do Until Trim(Ym) < Trim(Microsoft.VisualBasic.Left(selR.Symd, 6))
            ' Lets the form repaint the progress labels between months.
            Application.DoEvents()
            Dim iYy As Integer = Val(Microsoft.VisualBasic.Left(Ym, 4))
            Dim iMm As Integer = Val(Microsoft.VisualBasic.Mid(Ym, 5, 2))
            If monthSelectRecordSetting(msR, Ym, selR.hanGubun) = True Then
                ibwonStartCnt = ibwonStartCnt + 1
                ' The status texts label hanGubun "1" as 한방 and anything else as 양방. The two
                ' branches differ in the database chosen by monthSelectRecordSetting and in the
                ' Boolean passed to the conversion calls and HistoryAdd.
                Select Case Trim(selR.hanGubun)
                    Case "1"
                        '입원
                        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then
                            motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 한방입원 데이터변환..."
                            ' Deletion comes before conversion and is scoped by the section code,
                            ' so an inpatient pass does not clear outpatient rows.
                            If selR.jinryoDelete = True Then
                                jinryoDelete(msR, "1")
                            End If
                            ' brainEMR selects ibwonStartEMR instead of ibwonStart for the
                            ' inpatient section only. The outpatient section always uses
                            ' wereStart.
                            If selR.brainEMR = True Then
                                If ibwonStartEMR(MSSQLConn, MSSQLConn2, msR, True, False) = True Then
                                    If Trim(selR.Weibgu) <> "0" Then
                                        HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, True)
                                    End If
                                End If
                            Else
                                If ibwonStart(MSSQLConn, MSSQLConn2, msR, True) = True Then
                                    If Trim(selR.Weibgu) <> "0" Then
                                        HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, True)
                                    End If
                                End If
                            End If
                        End If
                        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then
                            motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 한방외래 데이터변환..."
                            If selR.jinryoDelete = True Then
                                jinryoDelete(msR, "2")
                            End If
                            If wereStart(MSSQLConn, MSSQLConn2, msR, True) = True Then
                                If Trim(selR.Weibgu) <> "0" Then
                                    HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, True)
                                End If
                            End If
                        End If
                        ' For "0", this HistoryAdd runs whatever the conversion calls returned.
                        If Trim(selR.Weibgu) = "0" Then
                            HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, True)
                        End If
                    Case Else
                        '입원
                        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then
                            motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 양방입원 데이터변환..."
                            If selR.jinryoDelete = True Then
                                jinryoDelete(msR, "1")
                            End If
                            If selR.brainEMR = True Then
                                If ibwonStartEMR(MSSQLConn, MSSQLConn2, msR, False, False) = True Then
                                    If Trim(selR.Weibgu) <> "0" Then
                                        HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                                    End If
                                End If
                            Else
                                If ibwonStart(MSSQLConn, MSSQLConn2, msR, False) = True Then
                                    If Trim(selR.Weibgu) <> "0" Then
                                        HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                                    End If
                                End If
                            End If
                        End If
                        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then
                            motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 양방외래 데이터변환..."
                            If selR.jinryoDelete = True Then
                                jinryoDelete(msR, "2")
                            End If
                            If wereStart(MSSQLConn, MSSQLConn2, msR, False) = True Then
                                If Trim(selR.Weibgu) <> "0" Then
                                    HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                                End If
                            End If
                        End If
                        If Trim(selR.Weibgu) = "0" Then
                            HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                        End If
                End Select
                ' Gives the next month a fresh record; monthSelectRecordSetting also calls
                ' Initialize on it.
                msR = New monthSelectRecord
            End If
            With motherForm.barMain
                ' Example with 3 months: CLng(1/3*100) gives 33, then 67, then 100.
                .Value = CLng(ibwonStartCnt / ibwonCnt * 100)
                .Text = .Value & " %"
            End With
            ' Steps back one month and wraps the year, so 202301 becomes 202212.
            iMm = iMm - 1
            If iMm < 1 Then
                iYy = iYy - 1
                iMm = 12
            End If
            ' The month is rebuilt zero-padded so that it keeps comparing correctly as a string at
            ' the loop test.
            Ym = Format(iYy, "0000") & Format(iMm, "00")
        Loop
        buttonEnabled(True)

        MSSQLConn2.Close() : MSSQLConn2 = Nothing
        MSSQLConn.Close() : MSSQLConn = Nothing
        MsgBox("진료자료변환 작업이 완료되었습니다.!!", MsgBoxStyle.Information, "새 벽 정 보 (주)")
    End Sub

    ''' <summary>
    ''' Called only when selR.jinryoDelete is set. It removes one section's rows for the month
    ''' before reconversion. Values are escaped with MySqlHelper.EscapeString, and If(x, "") turns
    ''' Nothing into an empty string before escaping.
    ''' </summary>
    Private Sub jinryoDelete(ByVal msR As monthSelectRecord, ByVal Weibgu As String)
        '20090310 수동으로 삭제 하도록 수정
        Dim sSql As String
        Dim sSaup As String = MySqlHelper.EscapeString(If(selR.Saup, ""))
        Dim sWeibgu As String = MySqlHelper.EscapeString(If(Weibgu, ""))
        Dim sFymd As String = MySqlHelper.EscapeString(If(msR.Fymd, ""))
        Dim sLymd As String = MySqlHelper.EscapeString(If(msR.Lymd, ""))

        ' Dated monthly tables are cleared by business, section and the msR.Fymd–msR.Lymd span, so
        ' days outside a clipped first or last month are kept.
        sSql = " DELETE FROM " & msR.jrTable & " "
        sSql = sSql & " WHERE jr_saup = '" & sSaup & "' "
        sSql = sSql & " AND jr_weibgu = '" & sWeibgu & "' "
        sSql = sSql & " AND jr_ymd >= '" & sFymd & "' "
        sSql = sSql & " AND jr_ymd <= '" & sLymd & "' "
        My_EXECUTE(myCon, sSql, msR.jinryoDbName)
        sSql = " DELETE FROM " & msR.jcTable & " "
        sSql = sSql & " WHERE jc_saup = '" & sSaup & "' "
        sSql = sSql & " AND jc_weibgu = '" & sWeibgu & "' "
        sSql = sSql & " AND jc_ymd >= '" & sFymd & "' "
        sSql = sSql & " AND jc_ymd <= '" & sLymd & "' "
        My_EXECUTE(myCon, sSql, msR.jinryoDbName)
        ' The jn table has no date filter here, so every row of this business and section in that
        ' month's table is removed.
        sSql = " DELETE FROM " & msR.jnTable & " "
        sSql = sSql & " WHERE jn_saup = '" & sSaup & "' "
        sSql = sSql & " AND jn_weibgu = '" & sWeibgu & "' "
        My_EXECUTE(myCon, sSql, msR.jinryoDbName)
        sSql = " DELETE FROM " & msR.jsTable & " "
        sSql = sSql & " WHERE js_saup = '" & sSaup & "' "
        sSql = sSql & " AND js_weibgu = '" & sWeibgu & "' "
        sSql = sSql & " AND js_ymd >= '" & sFymd & "' "
        sSql = sSql & " AND js_ymd <= '" & sLymd & "' "
        My_EXECUTE(myCon, sSql, msR.jinryoDbName)
        sSql = " DELETE FROM " & msR.jyTable & " "
        sSql = sSql & " WHERE jy_saup = '" & sSaup & "' "
        sSql = sSql & " AND jy_weibgu = '" & sWeibgu & "' "
        sSql = sSql & " AND jy_ymd >= '" & sFymd & "' "
        sSql = sSql & " AND jy_ymd <= '" & sLymd & "' "
        My_EXECUTE(myCon, sSql, msR.jinryoDbName)
        sSql = " DELETE FROM " & msR.kbTable & " "
        sSql = sSql & " WHERE kb_saup = '" & sSaup & "' "
        sSql = sSql & " AND kb_weibgu = '" & sWeibgu & "' "
        sSql = sSql & " AND kb_ymd >= '" & sFymd & "' "
        sSql = sSql & " AND kb_ymd <= '" & sLymd & "' "
        My_EXECUTE(myCon, sSql, msR.jinryoDbName)
        sSql = " DELETE FROM " & msR.syTable & " "
        sSql = sSql & " WHERE sy_saup = '" & sSaup & "' "
        sSql = sSql & " AND sy_weibgu = '" & sWeibgu & "' "
        sSql = sSql & " AND sy_ymd >= '" & sFymd & "' "
        sSql = sSql & " AND sy_ymd <= '" & sLymd & "' "
        My_EXECUTE(myCon, sSql, msR.jinryoDbName)

        ' ns and vs are cleared only for the inpatient section. They are filtered by date span
        ' alone, with no business or section condition, and they live in WSREC.DBDir rather than
        ' the month's database.
        If Trim(Weibgu) = "1" Then
            sSql = " DELETE FROM ns "
            sSql = sSql & " WHERE ns_ymd >= '" & sFymd & "' "
            sSql = sSql & " AND ns_ymd <= '" & sLymd & "' "
            My_EXECUTE(myCon, sSql, WSREC.DBDir)
            sSql = " DELETE FROM vs "
            sSql = sSql & " WHERE vs_ymd >= '" & sFymd & "' "
            sSql = sSql & " AND vs_ymd <= '" & sLymd & "' "
            My_EXECUTE(myCon, sSql, WSREC.DBDir)
        End If
        ' progressnote sits in the shared WSREC.DBDir but is filtered like the monthly tables, by
        ' business, section and date span.
        sSql = " DELETE FROM progressnote "
        sSql = sSql & " WHERE prog_saup = '" & sSaup & "' "
        sSql = sSql & " AND prog_weibgu = '" & sWeibgu & "' "
        sSql = sSql & " AND prog_ymd >= '" & sFymd & "' "
        sSql = sSql & " AND prog_ymd <= '" & sLymd & "' "
        My_EXECUTE(myCon, sSql, WSREC.DBDir)
    End Sub
#End Region

    ''' <summary>
    ''' Returns a newly initialized jnRecord with fourteen fields copied from jrR, from Saup through
    ''' Username. Every other jn field keeps whatever Initialize set.
    ''' </summary>
    Private Function jnRecordSetting(ByVal jrR As jrRecord) As jnRecord
        Dim jnR As New jnRecord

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
End Class
