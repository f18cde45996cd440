' Copies two kinds of data from a SQL Server source into local tables. Basic-exam rows from labetc
' marked '기' become kc records. Nurse memo headers and their detail lines become cc records, and
' each detail code also gets a group entry. Each routine checks its target tables through
' TableExist, reads the source in a fixed order, and refills one reused record per row before
' inserting it. While it runs, it updates the parent form's sub progress bar and label.
' kichoGumsaConv stops with a message when it finds no rows; nurseMemoConv runs both of its passes
' even when either one is empty.
Option Strict Off
Option Explicit On

Imports cspModCommon.modCommon
Imports cspModCommon.modFile
Imports cspModComRecord.modComRecords
Imports cspCalculateStructure.modCalculator
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports cspModCommon
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure

Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm

    '---------------------------------------------------------------------------------------------------------------------------------------------
    '기초검사
    '---------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub kichoGumsaConv(ByVal msCon As SqlConnection)
        Dim SQL As String
        Dim rsSql As DataTable
        Dim Record As kichoRecord

        Dim Chart As String
        Dim RecCount As Integer
        Dim MaxCount As Integer

        ' This one instance serves every row, and Initialize at the top of each pass clears the
        ' previous row's values.
        Record = New kichoRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' Runs before the source query, with the kc table name and the local database directory.
        Call TableExist(myCon, "", WSREC.DBDir, "kc", True)

        SQL = " SELECT code, ymd, nm1, nm2, nm3, nm4, nm5, nm6, nm7, nm8, nm9, nm10 FROM labetc "
        SQL = SQL & " WHERE sw = '기' "
        ' Sorting by code and then ymd inserts each source code's exams in date order.
        SQL = SQL & " ORDER BY code ASC, ymd ASC "

        rsSql = MSSQL_SELECT(msCon, SQL, "")

        ' With no rows, the routine shows a message and returns after only resetting the progress
        ' controls.
        If rsSql.Rows.Count < 1 Then
            MsgBox("기초검사 자료가 없습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
            rsSql = Nothing
            Exit Sub
        End If

        MaxCount = rsSql.Rows.Count
        RecCount = 0

        '=======================================================================================================================================================
        '자료를 읽는다.
        '=======================================================================================================================================================
        For Each rsRecord As DataRow In rsSql.Rows
            ' DoEvents lets the label and bar repaint during a long loop, but it also lets other
            ' UI events run in the middle of the conversion.
            System.Windows.Forms.Application.DoEvents()
            RecCount = RecCount + 1
            Chart = Trim(rsRecord.Item("code") & "")

            Record.Initialize()
            ' A blank result from otherChartSeek makes the check further down skip this row.
            Record.Chart = otherChartSeek(Chart, 0, True)
            ' Dashes are removed, so a value like YYYY-MM-DD is stored as YYYYMMDD.
            Record.Ymd = Replace(Trim(rsRecord.Item("Ymd") & ""), "-", "")
            ' The source has no time column, so every record gets the fixed time "0000".
            Record.kcTime = "0000"

            Record.Kc_1 = Trim(rsRecord.Item("nm1") & "")
            Record.Kc_2 = Trim(rsRecord.Item("nm2") & "")
            Record.Kc_3 = Trim(rsRecord.Item("nm3") & "")
            Record.Kc_4 = Trim(rsRecord.Item("nm4") & "")
            Record.Kc_5 = Trim(rsRecord.Item("nm5") & "")
            Record.Kc_6 = Trim(rsRecord.Item("nm6") & "")
            Record.Kc_7 = Trim(rsRecord.Item("nm7") & "")
            Record.Kc_8 = Trim(rsRecord.Item("nm8") & "")
            Record.Kc_9 = Trim(rsRecord.Item("nm9") & "")
            Record.Kc_10 = Trim(rsRecord.Item("nm10") & "")

            ' Skipped rows still count in RecCount, but the bar moves only for rows that are
            ' inserted.
            If Trim(Record.Chart) <> "" Then
                motherForm.lblInfoSub.Text = "기초검사 변환 (" & RecCount & "/" & MaxCount & ")" & " => 차트번호:" & Record.Chart

                kcTableInsert(Record)

                With motherForm.barSub
                    ' For example, 3 of 8 rows gives 37.5, and CLng turns that into 38.
                    .Value = CLng(RecCount / MaxCount * 100)
                    .Text = .Value & " %"
                End With
            End If
        Next
        '=======================================================================================================================================================
        rsSql = Nothing

        ' This message appears even when some rows were skipped for a blank chart.
        MsgBox("기초검사 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
    End Sub

    Private Sub nurseMemoConv(ByVal msCon As SqlConnection)
        Dim SQL As String
        Dim rsSql As DataTable
        Dim Record As ccRecord

        Dim RecCount As Integer
        Dim MaxCount As Integer

        Dim nSeq As Integer

        Record = New ccRecord

        ' The counter numbers the header codes NR0001, NR0002 and so on, in source order.
        nSeq = 0

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' cc receives both the header and the detail records; groupbase receives the group entries
        ' added in the detail pass.
        Call TableExist(myCon, "", WSREC.DBDir, "cc", True)             '차트관련 묶음 파일
        Call TableExist(myCon, "", WSREC.DBDir, "groupbase", True)             '차트관련 묶음 파일

        SQL = " SELECT * FROM rec_nursesmemo "
        SQL = SQL & " ORDER BY code ASC "

        rsSql = MSSQL_SELECT(msCon, SQL, "")

        ' An empty header result skips straight to the detail pass without any message.
        If rsSql.Rows.Count > 0 Then
            MaxCount = rsSql.Rows.Count
            RecCount = 0

            For Each rsRecord As DataRow In rsSql.Rows
                System.Windows.Forms.Application.DoEvents()
                RecCount = RecCount + 1
                nSeq = nSeq + 1

                Record.Initialize()
                Record.Gubun = "07"
                ' The "0000" format pads the number, so the twelfth row becomes NR0012.
                Record.Code = "NR" & Format(nSeq, "0000")
                Record.Bunryu = ""
                Record.Myung = GetStr(Trim(rsRecord.Item("nmemo") & ""), 0)
                Record.Jinchal = "00"
                Record.Username = ""
                ' The source header code is kept in Etc1.
                Record.Etc1 = GetStr(Trim(rsRecord.Item("code") & ""), 0)
                Record.Etc2 = ""
                Record.Etc3 = ""
                Record.Etc4 = ""
                Record.Etc5 = ""

                motherForm.lblInfoSub.Text = "간호묶음 변환 (" & RecCount & "/" & MaxCount & ") "
                ccTableInsert(Record)

                With motherForm.barSub
                    .Value = CLng(RecCount / MaxCount * 100)
                    .Text = .Value & " %"
                End With
            Next
        End If

        rsSql = Nothing

        '----------------------------------------------------------------------------------------------------
        '세부내용..
        '----------------------------------------------------------------------------------------------------
        Dim TempCode As String
        ' TempGubun holds the last detail code that got a group entry. Because details are sorted
        ' by detail_code, each distinct code triggers groupBaseAdd once.
        Dim TempGubun As String
        TempGubun = ""

        SQL = " SELECT * FROM rec_nursesmemo_detail "
        SQL = SQL & " ORDER BY detail_code ASC, detail_seq ASC "

        rsSql = MSSQL_SELECT(msCon, SQL, "")

        If rsSql.Rows.Count > 0 Then
            MaxCount = rsSql.Rows.Count
            RecCount = 0

            For Each rsRecord As DataRow In rsSql.Rows
                System.Windows.Forms.Application.DoEvents()
                RecCount = RecCount + 1

                TempCode = GetStr(Trim(rsRecord.Item("detail_code") & ""), 0)

                ' For codes A, A, B, the group for A is added at the first row and the group for B
                ' at the third. A blank first code matches the initial empty value and adds no
                ' group.
                If Trim(TempGubun) <> Trim(TempCode) Then
                    groupBaseAdd("07", "00", "0", TempCode, TempCode, "", "", "", "")
                    TempGubun = TempCode
                End If

                ' The sequence now comes from detail_seq, converted implicitly under Option Strict
                ' Off, rather than from the header counter.
                nSeq = rsRecord.Item("detail_seq")

                Record.Initialize()
                Record.Gubun = "07"
                ' The code depends only on detail_seq. Details under different detail codes with
                ' the same seq therefore share an NT code and differ only in Bunryu.
                Record.Code = "NT" & Format(nSeq, "0000")
                Record.Bunryu = TempCode
                Record.Myung = GetStr(Trim(rsRecord.Item("detail_memo") & ""), 0)
                Record.Jinchal = "00"
                Record.Username = ""
                Record.Etc1 = ""
                Record.Etc2 = ""
                Record.Etc3 = ""
                Record.Etc4 = ""
                Record.Etc5 = ""

                motherForm.lblInfoSub.Text = "간호묶음 변환 (" & RecCount & "/" & MaxCount & ") "

                ' A row is dropped only when both its detail code and its memo are blank, and the
                ' bar still advances for it.
                If Trim(TempCode) <> "" OrElse Trim(Record.Myung) <> "" Then ccTableInsert(Record)

                With motherForm.barSub
                    .Value = CLng(RecCount / MaxCount * 100)
                    .Text = .Value & " %"
                End With
            Next
        End If
        rsSql = Nothing

        ' This completion message is shown whether or not either pass found any rows.
        MsgBox("간호묶음 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
    End Sub
End Class
