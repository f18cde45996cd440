' Converts two sets of rows read over a SQL Server connection into local records. Each routine
' first clears the progress bar and labels on motherForm and calls TableExist for its target
' tables on myCon. It then walks the query result row by row, calling Application.DoEvents so the
' form stays responsive, and inserts one record per usable row. After each insert it updates the
' percentage, and it shows a completion message when done.
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRec
Imports pelnodexCalculateStructure.modCalStructure

Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm
#Region "기초검사 변환"
    ''' <summary>
    ''' Reads labetc rows whose sw equals the literal shown, ordered by code then ymd, and maps
    ''' nm1..nm10 one-to-one onto Kc_1..Kc_10 of a single reused kcRecord before calling
    ''' kcTableInsert.
    ''' </summary>
    Private Sub kichoGumsaConv(msCon As SqlClient.SqlConnection)
        Dim Rs As DataTable
        Dim strSQL As String
        Dim intRow As Integer, intRec As Integer
        Dim strChart As String
        '기초검사
        Dim kcRecord As kichoRecord = New kichoRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "kc", True)

        strSQL = " SELECT code, ymd, nm1, nm2, nm3, nm4, nm5, nm6, nm7, nm8, nm9, nm10 FROM labetc "
        strSQL = strSQL & " WHERE sw = '기' "
        strSQL = strSQL & " ORDER BY code ASC, ymd ASC "
        Rs = MSSQL_SELECT(msCon, strSQL, "")
        ' With no rows the routine stops here, so the completion message at the end is not shown.
        If Rs.Rows.Count < 1 Then
            MsgBox("기초검사 자료가 없습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
            Rs = Nothing
            Exit Sub
        End If
        intRow = Rs.Rows.Count
        intRec = 0
        For Each dataRow As DataRow In Rs.Rows
            Application.DoEvents()
            intRec = intRec + 1

            strChart = Trim(dataRow.Item("code") & "")
            ' The same record object serves every row, so Initialize must run first or values from
            ' the previous row could carry over.
            kcRecord.Initialize()
            kcRecord.Chart = otherChartSeek(strChart, 0, True)
            ' Dashes are stripped so a dash-separated value keeps only its other characters, e.g.
            ' "12-34" becomes "1234".
            kcRecord.Ymd = Replace(Trim(dataRow.Item("Ymd") & ""), "-", "")
            ' The source query has no time column, so every record gets the fixed time "0000".
            kcRecord.kcTime = "0000"

            kcRecord.Kc_1 = Trim(dataRow.Item("nm1") & "")
            kcRecord.Kc_2 = Trim(dataRow.Item("nm2") & "")
            kcRecord.Kc_3 = Trim(dataRow.Item("nm3") & "")
            kcRecord.Kc_4 = Trim(dataRow.Item("nm4") & "")
            kcRecord.Kc_5 = Trim(dataRow.Item("nm5") & "")
            kcRecord.Kc_6 = Trim(dataRow.Item("nm6") & "")
            kcRecord.Kc_7 = Trim(dataRow.Item("nm7") & "")
            kcRecord.Kc_8 = Trim(dataRow.Item("nm8") & "")
            kcRecord.Kc_9 = Trim(dataRow.Item("nm9") & "")
            kcRecord.Kc_10 = Trim(dataRow.Item("nm10") & "")

            ' Rows whose chart lookup comes back blank are neither inserted nor counted on the
            ' bar, so the bar may finish below 100.
            If Not (Trim(kcRecord.Chart) = "") Then
                motherForm.lblInfoSub.Text = "기초검사 변환 (" & intRec & "/" & intRow & ") => 차트번호:" & kcRecord.Chart
                kcTableInsert(kcRecord)

                With motherForm.barSub
                    ' Example: row 3 of 8 gives 37.5, and CLng rounds half to even, giving 38.
                    .Value = CLng(intRec / intRow * 100)
                    .Text = .Value & " %"
                End With

            End If
        Next
        Rs = Nothing
        MsgBox("기초검사 변환이 완료되었습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
    End Sub
#End Region

#Region "간호묶음 변환"
    ''' <summary>
    ''' Runs in two passes. rec_nursesmemo rows become "07" cc records coded NR0001, NR0002, … with
    ''' the source code kept in Etc1. Detail rows then become "07" cc records coded NT plus
    ''' detail_seq, with Bunryu set to detail_code.
    ''' </summary>
    Private Sub nurseMemoConv(msCon As SqlClient.SqlConnection)
        Dim Rs As DataTable
        Dim strSQL As String
        Dim intRow As Integer, intRec As Integer

        Dim strPreCode As String, strMyCode As String
        Dim ccRecord As ccRecord = New ccRecord
        Dim intSeq As Integer = 0

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "cc", True)
        Call TableExist(myCon, "", WSREC.DBDir, "groupbase", True)

        strSQL = " SELECT * FROM rec_nursesmemo "
        strSQL = strSQL & " ORDER BY code ASC "
        Rs = MSSQL_SELECT(msCon, strSQL, "")
        ' An empty header table only skips this pass; the detail pass below still runs.
        If Rs.Rows.Count > 0 Then
            intRow = Rs.Rows.Count
            intRec = 0
            For Each dataRow As DataRow In Rs.Rows
                Application.DoEvents()
                intRec = intRec + 1
                intSeq = intSeq + 1

                ccRecord.Initialize()
                ccRecord.Gubun = "07"
                ' intSeq starts at 1, so the first row gets NR0001. A count above 9999 yields five
                ' digits.
                ccRecord.Code = "NR" & Format(intSeq, "0000")
                ccRecord.Bunryu = ""
                ccRecord.Myung = GetStr(Trim(dataRow.Item("nmemo") & ""), 0)
                ccRecord.Jinchal = "00"
                ccRecord.Username = ""
                ccRecord.Etc1 = GetStr(Trim(dataRow.Item("code") & ""), 0)
                ccRecord.Etc2 = ""
                ccRecord.Etc3 = ""
                ccRecord.Etc4 = ""
                ccRecord.Etc5 = ""

                motherForm.lblInfoSub.Text = "간호묶음 변환 (" & intRec & "/" & intRow & ") "
                ccTableInsert(ccRecord)

                With motherForm.barSub
                    .Value = CLng(intRec / intRow * 100)
                    .Text = .Value & " %"
                End With
            Next
        End If
        Rs = Nothing

        ' Starting from "" makes the first non-blank detail_code differ, so it gets its
        ' groupBaseAdd call.
        strPreCode = ""
        strSQL = " SELECT * FROM rec_nursesmemo_detail "
        strSQL = strSQL & " ORDER BY detail_code ASC, detail_seq ASC "
        Rs = MSSQL_SELECT(msCon, strSQL, "")
        If Rs.Rows.Count > 0 Then
            intRow = Rs.Rows.Count
            intRec = 0
            For Each dataRow As DataRow In Rs.Rows
                Application.DoEvents()
                intRec = intRec + 1

                strMyCode = GetStr(Trim(dataRow.Item("detail_code") & ""), 0)
                ' groupBaseAdd runs once per distinct code only because the query sorts by
                ' detail_code; unsorted rows would register a code again each time it reappears.
                If Not (Trim(strPreCode) = Trim(strMyCode)) Then
                    Call groupBaseAdd("07", "00", "0", strMyCode, strMyCode, "", "", "", "")
                    strPreCode = strMyCode
                End If

                ' CInt throws if detail_seq is DBNull or not numeric. This also overwrites the
                ' counter used by the first pass.
                intSeq = CInt(dataRow.Item("detail_seq"))

                ccRecord.Initialize()
                ccRecord.Gubun = "07"
                ' The same NT code can appear under several Bunryu values when different groups
                ' share a seq number.
                ccRecord.Code = "NT" & Format(intSeq, "0000")
                ccRecord.Bunryu = strMyCode
                ccRecord.Myung = GetStr(Trim(dataRow.Item("detail_memo") & ""), 0)
                ccRecord.Jinchal = "00"
                ccRecord.Username = ""
                ccRecord.Etc1 = ""
                ccRecord.Etc2 = ""
                ccRecord.Etc3 = ""
                ccRecord.Etc4 = ""
                ccRecord.Etc5 = ""

                motherForm.lblInfoSub.Text = "간호묶음 변환 (" & intRec & "/" & intRow & ") "
                ' A row is skipped only when both its code and memo are blank; the progress bar
                ' still advances for it.
                If Not (Trim(strMyCode) = "") OrElse Not (Trim(ccRecord.Myung) = "") Then
                    ccTableInsert(ccRecord)
                End If

                With motherForm.barSub
                    .Value = CLng(intRec / intRow * 100)
                    .Text = .Value & " %"
                End With

            Next
        End If
        Rs = Nothing

        ' Shown even when both source tables were empty.
        MsgBox("간호묶음 변환이 완료되었습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
    End Sub
#End Region

End Class
