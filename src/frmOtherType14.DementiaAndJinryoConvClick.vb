' Converts records from a SQL Server source into the program's own tables and reports progress on
' the parent form's bars and labels. The dementia routine reads every row of tb_환자점검. It writes
' one dementiaResultList record for each row that has a usable test date. The cmdJinryoConv button
' walks the selected period month by month, from the end month back to the start month. For each
' month it fills a monthSelectRecord with that month's date range and table names, then hands it
' to the delete, conversion and history routines. Writes go through the shared myCon and WSREC
' paths, and selR must be filled by selectRecordSetting before monthSelectRecordSetting reads it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModComRecord.modComRecord
Imports pelnodexModCommon.modCommon
Imports pelnodexVarSetup.varSetup
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure

Partial Public Class frmOtherType14
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Reads the source through msCon and writes through the shared myCon; one drlR object is
    ''' reused for every row and reset with Initialize before it is filled.
    ''' </summary>
    Private Sub dementiaResultListConv(ByVal msCon As SqlClient.SqlConnection)
        Dim snT As DataTable
        Dim sSql As String
        Dim sH As Integer
        Dim sN As Integer
        Dim drlR As dementiaResultList
        Dim sChart As String = ""
        Dim tuDate As String
        Dim tuDate1 As String
        Dim tuDate2 As String
        Dim tuDate3 As String
        Dim sSex As String = ""

        drlR = New dementiaResultList
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' Runs once, before any row is read, so the dementiaresultlist target is checked ahead of
        ' the first drlTableInsert.
        TableExist(myCon, "", WSREC.DBDir, "dementiaresultlist", True)

        sSql = " SELECT * FROM tb_환자점검 "
        ' Sorting by chart and then date delivers each patient's rows oldest first, which is the
        ' order drlAutoSeek sees them in.
        sSql = sSql & " ORDER BY 챠트번호 ASC, 진단일 ASC "
        snT = MSSQL_SELECT(msCon, sSql, "")
        ' An empty source ends the routine with a message, and nothing is inserted.
        If snT.Rows.Count < 1 Then
            MsgBox("치매검사결과 자료가 없습니다.!!", vbInformation, "예시정보시스템")
            snT = Nothing
            Exit Sub
        End If
        ' sH holds the total row count and sN a 1-based counter; together they drive the sub
        ' progress bar.
        sH = snT.Rows.Count : sN = 0
        For Each dr As DataRow In snT.Rows
            ' DoEvents lets the form repaint its labels and bar during a long loop.
            System.Windows.Forms.Application.DoEvents()
            sN = sN + 1
            sChart = Trim(dr("챠트번호") & "")

            tuDate1 = Trim(dr("MMSE_Date") & "")
            ' An all-zero date is a placeholder and is treated as no date.
            If Trim(tuDate1) = "00000000" Then tuDate1 = ""

            tuDate2 = Trim(dr("CDR_Date") & "")
            If Trim(tuDate2) = "00000000" Then tuDate2 = ""

            tuDate3 = Trim(dr("GDs_Date") & "")
            If Trim(tuDate3) = "00000000" Then tuDate3 = ""

            ' The MMSE date wins, then the CDR date, then the GDS date. If all three are blank,
            ' the row is skipped, but the progress bar still advances.
            tuDate = tuDate1
            If Trim(tuDate) = "" Then
                tuDate = If(Trim(tuDate2) = "", tuDate3, tuDate2)
            End If

            If Trim(tuDate) <> "" Then
                drlR.Initialize()
                drlR.Auto = 0
                drlR.jrAuto = 0
                drlR.Check = ""
                drlR.Saup = "01"
                drlR.Weibgu = "1"
                drlR.Chart = muChartMake(sChart)

                drlR.Symd = tuDate
                ' Val strips the string to a number and the "0000-00-00" format inserts dashes so
                ' DateAdd can parse it. The result is six months later, written back as yyyyMMdd.
                ' A day past the target month's end is clamped, so a 31st ends on the 30th of a
                ' 30-day month.
                drlR.Eymd = Format(DateAdd("m", 6, Format(Val(drlR.Symd), "0000-00-00")), "yyyyMMdd")
                ' The same sSex variable passed here is the one handed to AgeCalculate on the next
                ' line.
                drlR.Suname = wjSunameSeek(drlR.Chart, drlR.Sex, sSex)
                ' Only the first three characters of AgeCalculate's result are read. Val stops at
                ' the first non-digit, so a leading "82" followed by text gives 82.
                drlR.Age = Val(Microsoft.VisualBasic.Left(AgeCalculate(drlR.Symd, sSex), 3))
                drlR.bsCode = ""
                drlR.MMSE = Trim(dr("MMSE") & "")
                drlR.CDR = Trim(dr("CDR") & "")
                drlR.GDS = Trim(dr("GDS") & "")
                drlR.Nurse = "" : drlR.Dc = "0"
                drlR.inDate = "" : drlR.inUser = ""
                ' bsCode is looked up only when an admission date is found for this chart and
                ' start date; otherwise it stays empty.
                drlR.Ibymd = ibymdSeekFromDate(drlR.Chart, drlR.Symd, _
                                               "", drlR.itAuto, "")
                If Trim(drlR.Ibymd) <> "" Then
                    drlR.bsCode = bsCodeSeek(myCon, drlR.Chart, drlR.Ibymd, _
                                             drlR.Symd, "")
                End If
                motherForm.lblInfoSub.Text = "치매검사결과 자료변환 (" & sN & "/" & _
                                             sH & ") => 차트번호:" & drlR.Chart & _
                                             " 수진자명:" & drlR.Suname & _
                                             " 입력일자" & drlR.Symd
                ' Auto is assigned last, from the chart and start date, just before the insert.
                drlR.Auto = drlAutoSeek(drlR.Chart, drlR.Symd)
                drlTableInsert(drlR)
            End If
            ' Percentage of rows processed: with sN 2 and sH 3, 66.67 becomes 67.
            motherForm.barSub.Value = CLng((sN / sH) * 100)
            motherForm.barSub.Text = motherForm.barSub.Value & " %"
        Next
        snT = Nothing

        MsgBox("변환이 완료되었습니다.!!", vbInformation, "예시정보시스템")

    End Sub
    ''' <summary>
    ''' The statements run in sequence against myCon. Because of On Error Resume Next, a failing
    ''' statement is skipped, the next one still runs, and the caller is told nothing.
    ''' </summary>
    Private Sub injukUpdate(ByVal jrR As jrRecord)
        Dim sSql As String
        On Error Resume Next
        sSql = " UPDATE wj SET "
        ' The first-date column only moves earlier. It is replaced when it holds the placeholder
        ' or a later value, and the fixed-width yyyyMMdd strings compare in date order.
        sSql = sSql & " wj_fymd = '" & injukSqlText(jrR.Ymd) & "' "
        sSql = sSql & " WHERE wj_chart = '" & injukSqlText(jrR.Chart) & "' "
        sSql = sSql & " AND ( wj_fymd = '19990101' OR wj_fymd > '" & injukSqlText(jrR.Ymd) & "' ) "
        My_EXECUTE(myCon, sSql, WSREC.DBDir)

        sSql = " UPDATE wj SET "
        ' The last-date column only moves later; an empty value counts as earlier. jinchal and
        ' kwamok are taken from the same visit that sets it.
        sSql = sSql & " wj_jinchal = '" & injukSqlText(jrR.Jinchal) & "', "
        sSql = sSql & " wj_kwamok = '" & injukSqlText(jrR.Kwamok) & "', "
        sSql = sSql & " wj_lymd = '" & injukSqlText(jrR.Ymd) & "' "
        sSql = sSql & " WHERE wj_chart = '" & injukSqlText(jrR.Chart) & "' "
        sSql = sSql & " AND ( wj_lymd = '' OR wj_lymd < '" & injukSqlText(jrR.Ymd) & "' ) "
        My_EXECUTE(myCon, sSql, WSREC.DBDir)

        sSql = " UPDATE wj SET "
        sSql = sSql & " wj_lymd = '" & injukSqlText(jrR.Ymd) & "' "
        sSql = sSql & " WHERE wj_chart = '" & injukSqlText(jrR.Chart) & "' "
        sSql = sSql & " AND ( wj_lymd < '" & injukSqlText(jrR.Ymd) & "' OR wj_lymd = '') "
        My_EXECUTE(myCon, sSql, WSREC.DBDir)

        sSql = " UPDATE sw SET "
        ' The sw row takes the visit's yuhyung, jongbl and piboname under the same later-only rule
        ' on wj_lymd.
        sSql = sSql & " bh_yuhyung = '" & injukSqlText(jrR.Yuhyung) & "', "
        sSql = sSql & " bh_jongbl = '" & injukSqlText(jrR.Jongbl) & "', "
        sSql = sSql & " bh_piboname = '" & injukSqlText(jrR.Piboname) & "', "
        sSql = sSql & " wj_lymd = '" & injukSqlText(jrR.Ymd) & "' "
        sSql = sSql & " WHERE wj_chart = '" & injukSqlText(jrR.Chart) & "' "
        sSql = sSql & " AND ( wj_lymd < '" & injukSqlText(jrR.Ymd) & "' OR wj_lymd = '' ) "
        My_EXECUTE(myCon, sSql, WSREC.DBDir)

        sSql = " UPDATE bh SET "
        ' Only the bh row whose bh_yuhyung matches the visit has its bh_chymd moved earlier, or
        ' replaced when it holds the placeholder.
        sSql = sSql & " bh_chymd = '" & injukSqlText(jrR.Ymd) & "' "
        sSql = sSql & " WHERE bh_chart = '" & injukSqlText(jrR.Chart) & "' "
        sSql = sSql & " AND bh_yuhyung = '" & injukSqlText(jrR.Yuhyung) & "' "
        sSql = sSql & " AND ( bh_chymd > '" & injukSqlText(jrR.Ymd) & "' OR bh_chymd = '19990101') "
        My_EXECUTE(myCon, sSql, WSREC.DBDir)

        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' A Nothing value becomes empty through &amp; "". Backslashes are doubled for MySQL string
    ''' syntax, and single quotes are doubled so the value stays inside its quoted literal.
    ''' </summary>
    Private Function injukSqlText(ByVal sValue As String) As String
        Return Replace(Replace(sValue & "", "\", "\\"), "'", "''")
    End Function

    ''' <summary>
    ''' Sets the month's range, clipped to the selected period. The start month begins at selR.Symd,
    ''' the end month stops at selR.Eymd, and a month between them runs from day 01 to the day
    ''' NalsuGaesan2 returns. When both ends fall in the same month, the range is Symd to Eymd.
    ''' </summary>
    Private Function monthSelectRecordSetting(ByRef msR As monthSelectRecord, ByVal Ym As String, _
                                              ByVal hanGubun As String) As Boolean

        msR.Initialize()
        msR.Ym = Ym
        If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Symd, 6)) Then
            msR.Fymd = selR.Symd
            If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
                msR.Lymd = selR.Eymd
            Else
                msR.Lymd = Ym & _
                           NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Mid(Ym, 5, 2)))
            End If
        Else
            If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
                msR.Fymd = Ym & "01"
                msR.Lymd = selR.Eymd
            Else
                msR.Fymd = Ym & "01"
                msR.Lymd = Ym & _
                           NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Mid(Ym, 5, 2)))
            End If
        End If

        ' Each month has its own set of tables, named by a prefix followed by the six-digit Ym.
        msR.jrTable = "jr" & Ym
        msR.jcTable = "jc" & Ym
        msR.jnTable = "jn" & Ym
        msR.jsTable = "js" & Ym
        msR.jyTable = "jy" & Ym
        msR.kbTable = "kb" & Ym
        msR.syTable = "sy" & Ym
        ' A hanGubun of "1" selects MisDir and hjinryo; any other value selects JinryoDir and
        ' jinryo. In both cases the business code selR.Saup is appended to the folder.
        If Trim(hanGubun) = "1" Then
            msR.jinryoDbName = WSREC.MisDir & selR.Saup
            msR.jinryoGu = "hjinryo"
        Else
            msR.jinryoDbName = WSREC.JinryoDir & selR.Saup
            msR.jinryoGu = "jinryo"
        End If

        ' All seven per-month tables are checked before the month is converted.
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jrTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jcTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jnTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jsTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jyTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.kbTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.syTable, True)

        msR.진료기본테이블 = "tb_진료기본" & Ym
        msR.진료상병테이블 = "tb_진료상병" & Ym
        msR.진료치료테이블 = "tb_진료치료" & Ym

        ' Always returns True, so the caller's check never skips a month.
        Return True
    End Function

    Private Sub cmdJinryoConv_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdJinryoConv.Click
        Dim Ym As String
        Dim sYear As Integer
        Dim sMonth As Integer
        Dim sCount As Integer
        Dim sH As Integer
        Dim msR As monthSelectRecord
        Dim msCon As SqlClient.SqlConnection = Nothing

        msR = Nothing

        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""

        ' selectRecordSetting must run first, because every check below reads selR.
        selectRecordSetting()
        If Trim(selR.Saup) = "" Then
            MsgBox("사업자를 선택하세요.!!", vbInformation, "예시정보시스템")
            Exit Sub
        End If


        ' A string comparison of yyyyMMdd values, which orders the same way as the dates.
        If Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!", vbInformation, "예시정보시스템")
            Exit Sub
        End If
        ' The source database name is fixed as "hospital". On failure the handler returns before
        ' the buttons are disabled.
        If Not SQLConnection(msCon, selR.Server, "hospital", _
                             selR.ID, selR.Password) Then
            Msg("Sql Server에 연결할 수 없습니다.", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        ' The shared tables are checked once per run, not once per month.
        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)
        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)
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

        ' Disabled here; the Finally block re-enables the buttons even if a conversion throws.
        buttonEnabled(False)

        Try
        ' An inclusive month count for the main bar: a start in month 11 and an end in month 2 of
        ' the next year give a DateDiff of 3, plus 1, so 4.
        sH = DateDiff("m", Format(Val(selR.Symd), "0000-00-00"), _
                      Format(Val(selR.Eymd), "0000-00-00"), vbSunday, vbFirstJan1) + 1
        sCount = 0
        ' Works backwards from the end month. The fixed-width yyyyMM string comparison stops the
        ' loop once it passes the start month.
        Ym = Microsoft.VisualBasic.Left(selR.Eymd, 6)
        Do While Trim(Ym) >= Trim(Microsoft.VisualBasic.Left(selR.Symd, 6))
            System.Windows.Forms.Application.DoEvents()
            sYear = Val(Microsoft.VisualBasic.Left(Ym, 4))
            sMonth = Val(Mid(Ym, 5, 2))
            If monthSelectRecordSetting(msR, Ym, selR.hanGubun) Then
                sCount = sCount + 1
                motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & _
                                              " 데이터변환..."
                ' When chosen, the month's existing data is deleted before it is converted again.
                If selR.jinryoDelete Then
                    jinryoDelete(msR, selR.Weibgu)
                End If
                ' History is added only when the conversion reports success.
                If jinryoConvStart(msCon, msR, selR.Weibgu, False) Then
                    HistoryAdd(msR.jinryoDbName, selR.Saup, _
                               selR.Weibgu, msR.Ym, _
                               msR.jrTable, msR.jcTable, msR.jsTable, _
                               msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, _
                               False)
                End If
                ' Cleared after each month; monthSelectRecordSetting calls Initialize again for
                ' the next one.
                msR = Nothing
            End If
            motherForm.barMain.Value = CLng((sCount / sH) * 100)
            motherForm.barMain.Text = motherForm.barMain.Value & " %"
            ' Steps back one month, rolling month 1 over to month 12 of the previous year.
            sMonth = sMonth - 1
            If sMonth < 1 Then
                sYear = sYear - 1
                sMonth = 12
            End If
            Ym = Format(sYear, "0000") & Format(sMonth, "00")
        Loop
        Finally
        buttonEnabled(True)
        ' The SQL Server connection is closed on every path once the loop has been entered.
        msCon.Close()
        msCon = Nothing
        End Try

        MsgBox("진료자료 변환 작업이 완료되었습니다.!!", vbInformation, "예시정보시스템")


    End Sub


End Class
