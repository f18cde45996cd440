' Converts treatment records for a chosen business over a date range, one calendar month at a
' time, starting from the newest month. The click handler checks the selection in selR, opens a
' SQL Server connection, makes sure the shared tables exist, then for each month has
' monthSelectRecordSetting fill a monthSelectRecord with that month's date bounds, table names and
' target database. Depending on hanGubun and Weibgu, it can clear the month's old rows through
' jinryoDelete, then runs jinryoConvStart for inpatient and/or outpatient data and logs the run
' with HistoryAdd. SqlText escapes values placed into the concatenated statements, and
' epJinchalSeek looks up a doctor by doctor_etc10.
Imports MySql.Data.MySqlClient
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports System.Data.SqlClient
Imports milaVia.modOtherStructure

Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Fills msR for one yyyymm month so later steps work only on that month's slice of the
    ''' selected range and on its month-suffixed tables.
    ''' </summary>
    Private Function monthSelectRecordSetting(ByRef msR As monthSelectRecord, ByVal Ym As String, ByVal hanGubun As String) As Boolean

        ' Clears the values left over from the previous month, because the caller reuses the same
        ' variable.
        msR.Initialize()

        msR.Ym = Ym

        ' The first and last months are cut to the selected dates; other months cover the whole
        ' month. With Symd 20230115 and Eymd 20230310, month 202301 starts at 20230115, 202303
        ' ends at 20230310, and 202302 runs from 20230201 to the month end.
        If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Symd, 6)) Then
            msR.Fymd = selR.Symd
            If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
                msR.Lymd = selR.Eymd
            Else
                ' The month end is Ym followed by the day string that NalsuGaesan2 returns for
                ' that year and month.
                msR.Lymd = (Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Mid(Ym, 5, 2))))
            End If

        ElseIf Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
            msR.Fymd = (Ym & "01")
            msR.Lymd = selR.Eymd
        Else
            msR.Fymd = (Ym & "01")
            msR.Lymd = (Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Mid(Ym, 5, 2))))
        End If


        ' Each month has its own set of seven tables, named by prefix plus Ym, for example
        ' jr202302.
        msR.jrTable = ("jr" & Ym) : msR.jcTable = ("jc" & Ym) : msR.jnTable = ("jn" & Ym) : msR.jsTable = ("js" & Ym) : msR.jyTable = ("jy" & Ym) : msR.kbTable = ("kb" & Ym) : msR.syTable = ("sy" & Ym)
        ' hanGubun "1" sends the work to the MisDir database under the hjinryo group; any other
        ' value uses JinryoDir and jinryo.
        If Trim(hanGubun) = "1" Then
            msR.jinryoDbName = (WSREC.MisDir & selR.Saup) : msR.jinryoGu = "hjinryo"
        Else
            msR.jinryoDbName = (WSREC.JinryoDir & selR.Saup) : msR.jinryoGu = "jinryo"
        End If

        ' TableExist is called with True for all seven tables before jinryoDelete or
        ' jinryoConvStart touches them.
        Call TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jrTable, True)
        Call TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jcTable, True)
        Call TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jnTable, True)
        Call TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jsTable, True)
        Call TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jyTable, True)
        Call TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.kbTable, True)
        Call TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.syTable, True)

        ' This never returns False, so the caller's check on the result always passes.
        Return True

    End Function


    ''' <summary>
    ''' Walks the selected months from the last back to the first and converts inpatient and/or
    ''' outpatient data for each one, keeping the main progress bar up to date.
    ''' </summary>
    Private Sub cmdJinryoConv_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdJinryoConv.Click
        '//진료자료변환하기

        Dim Ym As String
        Dim thisYear As Integer, thisMonth As Integer
        Dim monthTotal As Integer, monthCurr As Integer
        Dim msR As monthSelectRecord = Nothing
        Dim ssCMD As SqlClient.SqlConnection = Nothing

        Dim k As String

        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ("")

        ' Reads the form's inputs into selR; every check and step below uses it.
        Call selectRecordSetting()

        If Trim(selR.Saup) = "" Then
            MsgBox("사업자를 선택하세요.!!", MsgBoxStyle.Information, "누 리 정 보 (주)") : Exit Sub
        ElseIf Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!", MsgBoxStyle.Information, "누 리 정 보 (주)") : Exit Sub
        End If

        ' If the source connection cannot be opened, nothing runs and no buttons are disabled.
        If SQLConnection(ssCMD, selR.Server, "dbbasic", selR.ID, selR.Password) = False Then Exit Sub

        ' The shared, non-monthly tables in DBDir are checked here once, before the month loop.
        Call TableExist(myCon, "", WSREC.DBDir, "it", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ich", True)
        Call TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bshlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ltcdrglist", True)
        Call TableExist(myCon, "", WSREC.DBDir, "pnelist", True)
        Call TableExist(myCon, "", WSREC.DBDir, "seplist", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ns", True)
        Call TableExist(myCon, "", WSREC.DBDir, "nslogs", True)
        Call TableExist(myCon, "", WSREC.DBDir, "vs", True)
        Call TableExist(myCon, "", WSREC.DBDir, "vslog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "progressnote", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ys", True)
        Call TableExist(myCon, "", WSREC.DBDir, "jk", True)
        Call TableExist(myCon, "", WSREC.DBDir, "yj", True)


        ' Buttons stay disabled while the loop runs. The Finally block turns them back on even if
        ' an exception occurs.
        Call buttonEnabled(False)
        Try

        ' The count is inclusive: 20230115 to 20230310 gives DateDiff 2, plus 1, so 3 months for
        ' the progress bar.
        monthTotal = DateDiff("m", Format(Val(selR.Symd), "0000-00-00"), Format(Val(selR.Eymd), "0000-00-00")) + 1
        monthCurr = 0

        ' The loop starts at the end month and counts down to the start month. yyyymm strings
        ' compare correctly as text.
        Ym = Microsoft.VisualBasic.Left(selR.Eymd, 6)


        Do While Trim(Ym) >= Trim(Microsoft.VisualBasic.Left(selR.Symd, 6))
            ' Lets the form repaint and update its progress labels during a long loop.
            Application.DoEvents()
            thisYear = Val(Microsoft.VisualBasic.Left(Ym, 4)) : thisMonth = Val(Mid(Ym, 5, 2))

            If monthSelectRecordSetting(msR, Ym, selR.hanGubun) = True Then

                monthCurr += 1


                k = Trim(selR.hanGubun)
                Select Case k
                    Case "1"
                        ' Weibgu "1" converts inpatient data only, "2" outpatient only, and "0"
                        ' does both, in that order.
                        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then

                            motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 한방입원 데이터변환..."

                            If selR.jinryoDelete = True Then Call jinryoDelete(msR, "1")

                            If jinryoConvStart(ssCMD, msR, "1", True) = True Then
                                ' For a single type, the history entry is written only if that
                                ' conversion succeeded.
                                If Trim(selR.Weibgu) <> "0" Then

                                    Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym,
                                                    msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable,
                                                    motherForm.barSub, motherForm.lblInfoSub, True)
                                End If
                            End If
                        End If

                        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then

                            motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 한방외래 데이터변환..."

                            If selR.jinryoDelete = True Then Call jinryoDelete(msR, "2")

                            If jinryoConvStart(ssCMD, msR, "2", True) = True Then
                                If Trim(selR.Weibgu) <> "0" Then

                                    Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym,
                                                    msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable,
                                                    motherForm.barSub, motherForm.lblInfoSub, True)

                                End If
                            End If
                        End If

                        ' When both types were converted, one history entry is written under
                        ' Weibgu "0", whether or not each conversion succeeded.
                        If Trim(selR.Weibgu) = "0" Then

                            Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym,
                                                    msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable,
                                                    motherForm.barSub, motherForm.lblInfoSub, True)
                        End If


                    ' Any hanGubun other than "1" takes this path and passes False to
                    ' jinryoConvStart and HistoryAdd, where the "1" path passes True.
                    Case Else
                        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then

                            motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 양방입원 데이터변환..."

                            If selR.jinryoDelete = True Then Call jinryoDelete(msR, "1")

                            If jinryoConvStart(ssCMD, msR, "1", False) = True Then

                                If Trim(selR.Weibgu) <> "0" Then

                                    Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym,
                                                    msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable,
                                                 motherForm.barSub, motherForm.lblInfoSub, False)

                                End If
                            End If

                        End If


                        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then

                            motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 양방외래 데이터변환..."

                            If selR.jinryoDelete = True Then Call jinryoDelete(msR, "2")

                            If jinryoConvStart(ssCMD, msR, "2", False) = True Then

                                If Trim(selR.Weibgu) <> "0" Then

                                    Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym,
                                                msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable,
                                                motherForm.barSub, motherForm.lblInfoSub, False)
                                End If
                            End If
                        End If

                        If Trim(selR.Weibgu) = "0" Then

                            Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym,
                                                msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable,
                                                motherForm.barSub, motherForm.lblInfoSub, False)

                        End If
                End Select


                ' Resets the record before the next month; monthSelectRecordSetting also calls
                ' Initialize on it.
                msR = Nothing

            End If

            With motherForm
                ' Progress is the share of months done. After the first of 3 months, 1/3*100
                ' rounds to 33 %.
                .barMain.Value = CLng(monthCurr / monthTotal * 100) : .barMain.Text = (.barMain.Value & " %")
            End With

            ' Steps back one month and wraps the year. From 202301, the month becomes 0, so the
            ' year drops to 2022 and the month is set to 12, giving 202212.
            thisMonth += -1 : If thisMonth < 1 Then thisYear += -1 : thisMonth = 12

            Ym = (Format(thisYear, "0000") & Format(thisMonth, "00"))
        Loop

        Finally
        Call buttonEnabled(True)
        ' Closes the source connection opened above on both the normal and the exception path.
        ssCMD.Close() : ssCMD = Nothing
        End Try
        ' There is no Catch, so if an exception occurs it propagates after Finally and this
        ' completion message is not shown.
        MsgBox("진료자료변환 작업이 완료되었습니다.!!", MsgBoxStyle.Information, "누 리 정 보 (주)")
    End Sub

    ''' <summary>
    ''' Escapes a value for use inside a quoted string literal in the concatenated SQL. Nothing
    ''' becomes an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return MySqlHelper.EscapeString(If(value, ""))
    End Function

    ''' <summary>
    ''' Removes one month's existing rows for the business and the given Weibgu, so the conversion
    ''' that follows does not add duplicates. The table names come from msR and are not passed
    ''' through SqlText.
    ''' </summary>
    Private Sub jinryoDelete(ByVal msR As monthSelectRecord, ByVal Weibgu As String)

        Dim Sql As String
        Dim Saup As String = SqlText(selR.Saup)
        Dim WeibguText As String = SqlText(Weibgu)
        Dim Fymd As String = SqlText(msR.Fymd)
        Dim Lymd As String = SqlText(msR.Lymd)

        Sql = (" DELETE FROM " & msR.jrTable & " ")
        Sql = (Sql & " WHERE jr_saup = '" & Saup & "' ")
        Sql = (Sql & " AND jr_weibgu = '" & WeibguText & "' ")
        ' Limits the delete to msR's date bounds. yyyymmdd strings make the text range checks
        ' work, and a partial first or last month removes only the selected days.
        Sql = (Sql & " AND jr_ymd >= '" & Fymd & "' ")
        Sql = (Sql & " AND jr_ymd <= '" & Lymd & "' ")

        Call My_EXECUTE(myCon, Sql, msR.jinryoDbName)

        Sql = (" DELETE FROM " & msR.jcTable & " ")
        Sql = (Sql & " WHERE jc_saup = '" & Saup & "' ")
        Sql = (Sql & " AND jc_weibgu = '" & WeibguText & "' ")
        Sql = (Sql & " AND jc_ymd >= '" & Fymd & "' ")
        Sql = (Sql & " AND jc_ymd <= '" & Lymd & "' ")

        Call My_EXECUTE(myCon, Sql, msR.jinryoDbName)

        ' The jn table is filtered only by business and Weibgu, not by date, so all of that
        ' business's rows for this Weibgu in the month's table are removed.
        Sql = (" DELETE FROM " & msR.jnTable & " ")
        Sql = (Sql & " WHERE jn_saup = '" & Saup & "' ")
        Sql = (Sql & " AND jn_weibgu = '" & WeibguText & "' ")

        Call My_EXECUTE(myCon, Sql, msR.jinryoDbName)

        Sql = (" DELETE FROM " & msR.jsTable & " ")
        Sql = (Sql & " WHERE js_saup = '" & Saup & "' ")
        Sql = (Sql & " AND js_weibgu = '" & WeibguText & "' ")
        Sql = (Sql & " AND js_ymd >= '" & Fymd & "' ")
        Sql = (Sql & " AND js_ymd <= '" & Lymd & "' ")

        Call My_EXECUTE(myCon, Sql, msR.jinryoDbName)

        Sql = (" DELETE FROM " & msR.jyTable & " ")
        Sql = (Sql & " WHERE jy_saup = '" & Saup & "' ")
        Sql = (Sql & " AND jy_weibgu = '" & WeibguText & "' ")
        Sql = (Sql & " AND jy_ymd >= '" & Fymd & "' ")
        Sql = (Sql & " AND jy_ymd <= '" & Lymd & "' ")

        Call My_EXECUTE(myCon, Sql, msR.jinryoDbName)

        Sql = (" DELETE FROM " & msR.kbTable & " ")
        Sql = (Sql & " WHERE kb_saup = '" & Saup & "' ")
        Sql = (Sql & " AND kb_weibgu = '" & WeibguText & "' ")
        Sql = (Sql & " AND kb_ymd >= '" & Fymd & "' ")
        Sql = (Sql & " AND kb_ymd <= '" & Lymd & "' ")

        Call My_EXECUTE(myCon, Sql, msR.jinryoDbName)

        Sql = (" DELETE FROM " & msR.syTable & " ")
        Sql = (Sql & " WHERE sy_saup = '" & Saup & "' ")
        Sql = (Sql & " AND sy_weibgu = '" & WeibguText & "' ")
        Sql = (Sql & " AND sy_ymd >= '" & Fymd & "' ")
        Sql = (Sql & " AND sy_ymd <= '" & Lymd & "' ")

        Call My_EXECUTE(myCon, Sql, msR.jinryoDbName)


        ' ns and vs rows in the shared database are removed only for Weibgu "1". They are filtered
        ' by business and date, not by Weibgu.
        If Trim(Weibgu) = "1" Then

            Sql = (" DELETE FROM ns ")
            Sql = (Sql & " WHERE ns_saup = '" & Saup & "' ")
            Sql = (Sql & " AND ns_ymd >= '" & Fymd & "' ")
            Sql = (Sql & " AND ns_ymd <= '" & Lymd & "' ")

            Call My_EXECUTE(myCon, Sql, WSREC.DBDir)

            Sql = (" DELETE FROM vs ")
            Sql = (Sql & " WHERE vs_saup = '" & Saup & "' ")
            Sql = (Sql & " AND vs_ymd >= '" & Fymd & "' ")
            Sql = (Sql & " AND vs_ymd <= '" & Lymd & "' ")

            Call My_EXECUTE(myCon, Sql, WSREC.DBDir)

        End If

        ' Progress notes in the shared database are removed for both Weibgu values, filtered by
        ' business, Weibgu and date range.
        Sql = (" DELETE FROM progressnote ")
        Sql = (Sql & " WHERE prog_saup = '" & Saup & "' ")
        Sql = (Sql & " AND prog_weibgu = '" & WeibguText & "' ")
        Sql = (Sql & " AND prog_ymd >= '" & Fymd & "' ")
        Sql = (Sql & " AND prog_ymd <= '" & Lymd & "' ")
        Call My_EXECUTE(myCon, Sql, WSREC.DBDir)


    End Sub

    ''' <summary>
    ''' Finds the doctor whose doctor_etc10 equals Meonheo. It returns the doctor code and passes
    ''' the subject and business codes back through the ByRef arguments.
    ''' </summary>
    Private Function epJinchalSeek(ByVal Meonheo As String,
                            Optional ByRef Kwamok As String = "",
                            Optional ByRef Saup As String = "") As String

        Dim Sql As String
        Dim dt As DataTable

        Sql = (" SELECT * FROM doctor ")
        Sql = (Sql & "  WHERE doctor_etc10 = '" & SqlText(Meonheo) & "' ")

        dt = My_SELECT(myCon, Sql, WSREC.DBDir)

        ' If no doctor matches, fixed defaults are returned instead of an error: code "01", Kwamok
        ' "23", Saup "01".
        If dt.Rows.Count < 1 Then
            epJinchalSeek = ("01")
            Kwamok = "23"
            Saup = "01"
        Else
            ' If several rows match, only the first is used. Appending "" turns a DBNull field
            ' into an empty string before Trim.
            epJinchalSeek = Trim(dt.Rows(0)!doctor_code & "")
            Kwamok = Trim(dt.Rows(0)!doctor_kwamok & "")
            Saup = Trim(dt.Rows(0)!doctor_saup & "")
        End If

        dt = Nothing

        Return epJinchalSeek

    End Function

End Class
