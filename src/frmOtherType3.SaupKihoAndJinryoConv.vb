' Copies business-site code records and monthly treatment records from a SQL Server source into
' tables reached through myCon, showing progress on the parent form's bars and labels.
' saupKihoConv reads the orgm source table in key order, maps each row into a jhRecord and inserts
' the rows that pass a type check. cmdJinryoConv_Click checks the selected business and date
' range, opens the SQL Server connection and ensures the shared tables exist. It then walks the
' months from the end month back to the start month. For each month, monthSelectRecordSetting
' prepares that month's date window and table names, and then inpatient and outpatient conversion
' and HistoryAdd run as hanGubun and Weibgu select.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports pelnodexModCommon.modCommon
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure
Imports System.Data.SqlClient

Partial Public Class frmOtherType3
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' The caller owns msCon, and this routine does not close it; it only reads through it, while
    ''' inserts go through jhTableInsert.
    ''' </summary>
    Private Sub saupKihoConv(ByVal msCon As SqlClient.SqlConnection)
        Dim Wrec As DataTable
        Dim QRY As String
        Dim ii, rCnt As Integer
        Dim jhR As jhRecord

        jhR = New jhRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "jh", True)

        QRY = " SELECT * FROM " & tblR.orgmTbl & " "
        QRY = QRY & " ORDER BY orgm_key ASC "
        Wrec = MSSQL_SELECT(msCon, QRY, "")

        ' An empty source shows a message and returns early, so no insert is attempted and the bar
        ' stays at 0.
        If Wrec.Rows.Count < 1 Then
            Call MsgBox("사업장기호 자료가 없습니다.!!", vbInformation, "클 릭 소 프 트 (주)")
            Wrec = Nothing
            Exit Sub
        End If

        rCnt = Wrec.Rows.Count
        ii = 0
        For Each row As DataRow In Wrec.Rows
            Application.DoEvents()

            ii += 1

            jhR.Initialize()
            jhR.saupKiho = Trim(row.Item("orgm_key") & "")
            jhR.saupMyung = SqlStr(Trim(row.Item("orgm_name") & ""), 0)
            ' The type code comes from orgm_part through brainYuhyungSeek; a blank result causes
            ' the row to be skipped below.
            jhR.Yuhyung = brainYuhyungSeek(Trim(row.Item("orgm_part") & ""), False, "", "", "", "")

            ' These fields are blanked explicitly after Initialize, so every inserted row carries
            ' empty strings for them.
            jhR.Hal = ""
            jhR.Username = ""
            jhR.Fax = ""
            jhR.Etc1 = ""
            jhR.Etc2 = ""
            jhR.Etc3 = ""

            motherForm.lblInfoSub.Text = "사업장기호 자료변환 (" & CStr(ii) & "/" & CStr(rCnt) & ") => 사업기호:" & jhR.saupKiho & " 사업명칭:" & jhR.saupMyung

            If Trim(jhR.Yuhyung) <> "" Then
                ' Rows with type "05" are inserted only when the key is exactly 7 characters long.
                ' For example, "05" with a 6-character key is skipped, "05" with a 7-character key
                ' is inserted, and "01" is inserted at any key length.
                If Not (Trim(jhR.Yuhyung) = "05" And jhR.saupKiho.Length <> 7) Then
                    Call jhTableInsert(jhR)
                End If
            End If

            With motherForm.barSub
                ' CLng rounds half to even, so ii=3 of rCnt=8 gives 37.5 and shows 38.
                .Value = CLng(ii / rCnt * 100)
                .Text = .Value & " %"
            End With
        Next

        Wrec = Nothing

        Call MsgBox("변환이 완료되었습니다.!!", vbInformation, "클 릭 소 프 트 (주)")

    End Sub

    ''' <summary>
    ''' Clips one yyyymm month to the selected Symd..Eymd range and fills in the per-month table
    ''' names. With Symd 20230315 and Eymd 20230510, Ym 202303 runs from 20230315 to 202303 plus the
    ''' day from NalsuGaesan2(2023,3). Ym 202304 runs from 20230401 to its NalsuGaesan2 day, and Ym
    ''' 202305 runs from 20230501 to 20230510.
    ''' </summary>
    Private Function monthSelectRecordSetting(ByRef msR As monthSelectRecord, ByVal Ym As String, ByVal hanGubun As String) As Boolean

        msR.Initialize()
        msR.Ym = Ym
        If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Symd, 6)) Then
            msR.Fymd = selR.Symd
            If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
                msR.Lymd = selR.Eymd
            Else
                msR.Lymd = Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Microsoft.VisualBasic.Mid(Ym, 5, 2)))
            End If
        Else
            If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
                msR.Fymd = Ym & "01"
                msR.Lymd = selR.Eymd
            Else
                msR.Fymd = Ym & "01"
                msR.Lymd = Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Microsoft.VisualBasic.Mid(Ym, 5, 2)))
            End If
        End If
        ' Every month has its own set of tables, named by prefix plus Ym, for example jr202303 and
        ' kb202303.
        msR.jrTable = "jr" & Ym
        msR.jcTable = "jc" & Ym
        msR.jnTable = "jn" & Ym
        msR.jsTable = "js" & Ym
        msR.jyTable = "jy" & Ym
        msR.kbTable = "kb" & Ym
        msR.syTable = "sy" & Ym

        ' hanGubun "1" uses the MisDir database and the "hjinryo" argument; any other value uses
        ' JinryoDir and "jinryo". In both cases the database name is the directory value joined
        ' with selR.Saup.
        If Trim(hanGubun) = "1" Then
            msR.jinryoDbName = WSREC.MisDir & selR.Saup
            Call TableExist(myCon, "hjinryo", msR.jinryoDbName, msR.jrTable, True)
            Call TableExist(myCon, "hjinryo", msR.jinryoDbName, msR.jcTable, True)
            Call TableExist(myCon, "hjinryo", msR.jinryoDbName, msR.jnTable, True)
            Call TableExist(myCon, "hjinryo", msR.jinryoDbName, msR.jsTable, True)
            Call TableExist(myCon, "hjinryo", msR.jinryoDbName, msR.jyTable, True)
            Call TableExist(myCon, "hjinryo", msR.jinryoDbName, msR.kbTable, True)
            Call TableExist(myCon, "hjinryo", msR.jinryoDbName, msR.syTable, True)
        Else
            msR.jinryoDbName = WSREC.JinryoDir & selR.Saup
            Call TableExist(myCon, "jinryo", msR.jinryoDbName, msR.jrTable, True)
            Call TableExist(myCon, "jinryo", msR.jinryoDbName, msR.jcTable, True)
            Call TableExist(myCon, "jinryo", msR.jinryoDbName, msR.jnTable, True)
            Call TableExist(myCon, "jinryo", msR.jinryoDbName, msR.jsTable, True)
            Call TableExist(myCon, "jinryo", msR.jinryoDbName, msR.jyTable, True)
            Call TableExist(myCon, "jinryo", msR.jinryoDbName, msR.kbTable, True)
            Call TableExist(myCon, "jinryo", msR.jinryoDbName, msR.syTable, True)
        End If


        ' Returns True on every path, so the caller's check always proceeds unless an exception is
        ' thrown.
        monthSelectRecordSetting = True

    End Function

    Private Sub cmdJinryoConv_Click(sender As Object, e As EventArgs) Handles cmdJinryoConv.Click

        Dim monthStart As String
        Dim iYear, iMonth As Integer
        Dim Yidx, jjJindal As Integer
        Dim msR As monthSelectRecord
        Dim msCon As SqlClient.SqlConnection = Nothing


        msR = New monthSelectRecord

        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""

        ' Refreshes selR, which the checks below and monthSelectRecordSetting read.
        selectRecordSetting()

        If Trim(selR.Saup) = "" Then
            Call MsgBox("사업자를 선택하세요.!!", vbInformation, "클 릭 소 프 트 (주)")
            Exit Sub
        End If

        ' Comparing the dates as strings works only because both are same-length yyyymmdd values.
        If Trim(selR.Symd) > Trim(selR.Eymd) Then
            Call MsgBox("시작일자가 종료일자 보다 큽니다.!!", vbInformation, "클 릭 소 프 트 (주)")
            Exit Sub
        End If

        ' A failed connection returns before the buttons are disabled, so there is nothing to
        ' restore.
        If Not SQLConnection(msCon, selR.Server, "ASP", selR.ID, selR.Password) Then
            Exit Sub
        End If

        ' The shared, non-monthly tables are ensured once before the month loop.
        Call TableExist(myCon, "", WSREC.DBDir, "it", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ich", True)
        Call TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bshlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ys", True)
        Call TableExist(myCon, "", WSREC.DBDir, "jk", True)
        Call TableExist(myCon, "", WSREC.DBDir, "yj", True)
        Call TableExist(myCon, "", WSREC.DBDir, "hys", True)
        Call TableExist(myCon, "", WSREC.DBDir, "hjk", True)
        Call TableExist(myCon, "", WSREC.DBDir, "hyj", True)


        ' The buttons are re-enabled and the connection closed below, also when a step throws.
        Call buttonEnabled(False)

        Try

        ' Gives the number of months touched and serves as the progress denominator. For 20230315
        ' to 20230510, DateDiff gives 2, plus 1 is 3.
        jjJindal = DateDiff("m", Format(Val(selR.Symd), "0000-00-00"), Format(Val(selR.Eymd), "0000-00-00")) + 1
        Yidx = 0

        ' Months are processed newest first; the loop ends once the yyyymm string falls below the
        ' start month.
        monthStart = Microsoft.VisualBasic.Left(selR.Eymd, 6)
        Do While Trim(monthStart) >= Trim(Microsoft.VisualBasic.Left(selR.Symd, 6))
            Application.DoEvents()

            iYear = Val(Microsoft.VisualBasic.Left(monthStart, 4))
            iMonth = Val(Microsoft.VisualBasic.Mid(monthStart, 5, 2))

            If monthSelectRecordSetting(msR, monthStart, selR.hanGubun) Then

                Yidx += 1
                ' The scratch table tempjs in the "test" database is emptied at the start of each
                ' month, if it exists.
                If TableExist(myCon, "", "test", "tempjs", False) Then
                    Call My_EXECUTE(myCon, "DELETE FROM tempjs ", "test")
                End If

                ' hanGubun "1" selects the H variants of the inpatient and outpatient routines and
                ' passes True to HistoryAdd; other values use the plain variants and pass False.
                Select Case Trim(selR.hanGubun)
                    Case "1"
                        '양방원무
                        '입원
                        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then
                            motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 양방입원 데이터변환..."
                            ' When deletion is selected, existing data for that visit kind ("1"
                            ' inpatient, "2" outpatient) is removed before conversion.
                            If selR.jinryoDelete = True Then
                                Call jinryoDelete(msR, "1")
                            End If
                            If ibwonStartH(msCon, msR) Then
                                ' For a single-kind run, HistoryAdd follows a successful
                                ' conversion right away; for "0" it is deferred so it runs once
                                ' after both kinds.
                                If Trim(selR.Weibgu) <> "0" Then
                                    Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, True)
                                End If
                            End If
                        End If
                        '외래
                        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then
                            motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 양방외래 데이터변환..."
                            If selR.jinryoDelete = True Then
                                Call jinryoDelete(msR, "2")
                            End If
                            If wereStartH(msCon, msR) Then
                                If Trim(selR.Weibgu) <> "0" Then
                                    Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, True)
                                End If
                            End If
                        End If
                        '원무
                        If Trim(selR.Weibgu) = "0" Then
                            Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, True)
                        End If
                    Case Else
                        '양방원무
                        '입원
                        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then
                            motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 양방입원 데이터변환..."
                            If selR.jinryoDelete = True Then
                                Call jinryoDelete(msR, "1")
                            End If
                            If ibwonStart(msCon, msR) Then
                                If Trim(selR.Weibgu) <> "0" Then
                                    Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                                End If
                            End If
                        End If
                        '외래
                        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then
                            motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 양방외래 데이터변환..."
                            If selR.jinryoDelete = True Then
                                Call jinryoDelete(msR, "2")
                            End If
                            If wereStart(msCon, msR) Then
                                If Trim(selR.Weibgu) <> "0" Then
                                    Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                                End If
                            End If
                        End If
                        '원무
                        If Trim(selR.Weibgu) = "0" Then
                            Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                        End If
                End Select
                msR = Nothing
            End If

            With motherForm.barMain
                ' Yidx counts the months processed so far, so the first of 3 months shows 33 %.
                .Value = CLng(Yidx / jjJindal * 100)
                .Text = .Value & " %"
            End With

            iMonth = iMonth - 1
            ' Wraps January back to December of the previous year, so 202301 steps to 202212.
            If iMonth < 1 Then
                iYear = iYear - 1
                iMonth = 12
            End If
            monthStart = Format(iYear, "0000") & Format(iMonth, "00")
        Loop

        Finally
        ' Runs even when a conversion throws, so the buttons come back and msCon is closed; msCon
        ' is already open here because an unopened connection returned earlier.
        Call buttonEnabled(True)
        msCon.Close()
        msCon = Nothing
        End Try

        ' Reached only when the loop finishes without an exception, since an exception passes up
        ' after the Finally block.
        Call MsgBox("진료자료변환 작업이 완료되었습니다.!!", vbInformation, "클 릭 소 프 트 (주)")
    End Sub

End Class
