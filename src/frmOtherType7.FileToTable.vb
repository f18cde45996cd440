' Imports rows from a spreadsheet file into the byungcomInjuk table and reports progress on the
' owning form. FileToTable resets the progress display, calls TmpTableCreate, opens the file with
' a FarPoint spread control, and turns each data row into one REPLACE INTO statement.
' InjukConv_Copy runs the import and shows a completion message only when every row succeeded.
Option Strict Off
Option Explicit On

Imports DevComponents
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.Data.OleDb
Imports System.IO

Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType7
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    '''     변환화일을 읽어서 table에 insert 하는 procedure
    ''' </summary>
    Private Function FileToTable(ByVal tDir As String) As Boolean

        Dim RowCnt As Integer
        Dim rCount As Integer
        Dim tCol As Integer
        Dim tRow As Integer
        Dim sPath As String
        Dim tArr() As String = Nothing

        Dim infoBarVal As String = ""
        Dim bFail As Boolean = False

        ' The path comes from txtExcel rather than the parameter, so the caller must fill that
        ' text box first.
        sPath = txtExcel.Text

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' TmpTableCreate runs before the existence check, so it runs even when the file is
        ' missing.
        Call TmpTableCreate()

        If File.Exists(sPath) = False Then '파일이 없으면
            MsgBox(sPath & "이(가) 없습니다.!!", MsgBoxStyle.Information, "한 빛 정 보 (주)")
            FileToTable = False
            Exit Function
        End If

        Dim insUrlComPath As String = sPath
        Dim insUrlComFile As String = insUrlComPath
        Dim nRowCnt As Integer
        Dim nColCnt As Integer

        Dim sheetView1 As FpSpread

        sheetView1 = New FpSpread

        sheetView1.OpenExcel(insUrlComFile)
        ' GetLastNonEmptyRow returns the index of the last row holding data. When it returns zero,
        ' at most row 0 holds data, and row 0 is never imported.
        nRowCnt = sheetView1.Sheets(0).GetLastNonEmptyRow(NonEmptyItemFlag.Data)

        If nRowCnt = 0 Then
            sheetView1.Dispose()
            FileToTable = False
            Exit Function
        End If

        rCount = 0
        RowCnt = sheetView1.Sheets(0).GetLastNonEmptyRow(NonEmptyItemFlag.Data)
        nColCnt = sheetView1.Sheets(0).Columns.Count
        With sheetView1.Sheets(0)
            ' Row 0 is skipped as a header row. The upper bound is inclusive, so a last data index
            ' of 5 imports rows 1 through 5.
            For tRow = 1 To RowCnt
                ' DoEvents lets the labels and progress bar repaint during a long import.
                Application.DoEvents()

                For tCol = 0 To nColCnt - 1
                    ReDim Preserve tArr(tCol)
                    ' Appending an empty string turns an empty cell into text before Trim, so each
                    ' slot holds a string.
                    tArr(tCol) = Trim(.Cells(tRow, tCol).Value & "")
                Next

                motherForm.lblInfoMain.Text = " 인적사항 파일 업로드 (" & rCount & " / " & RowCnt & " ) "
                motherForm.lblInfoSub.Text = infoBarVal

                Dim sqlNewIns As String = ""
                Try
                    ' REPLACE INTO writes one row of 60 positional values, so spreadsheet columns
                    ' 0 to 59 must match the table's column order. A sheet with fewer than 60
                    ' columns makes tArr too short, and the resulting index error is caught below.
                    sqlNewIns = " REPLACE INTO byungcomInjuk VALUES ( "
                    sqlNewIns = sqlNewIns & " '" & SqlStr(tArr(0), 0) & "', '" & SqlStr(tArr(1), 0) & "', '" & SqlStr(tArr(2), 0) & "', '" & SqlStr(tArr(3), 0) & "', "
                    sqlNewIns = sqlNewIns & " '" & SqlStr(tArr(4), 0) & "', '" & SqlStr(tArr(5), 0) & "', '" & SqlStr(tArr(6), 0) & "', '" & SqlStr(tArr(7), 0) & "', "
                    sqlNewIns = sqlNewIns & " '" & SqlStr(tArr(8), 0) & "', '" & SqlStr(tArr(9), 0) & "', '" & SqlStr(tArr(10), 0) & "', '" & SqlStr(tArr(11), 0) & "', "
                    sqlNewIns = sqlNewIns & " '" & SqlStr(tArr(12), 0) & "', '" & SqlStr(tArr(13), 0) & "', '" & SqlStr(tArr(14), 0) & "', '" & SqlStr(tArr(15), 0) & "', "
                    sqlNewIns = sqlNewIns & " '" & SqlStr(tArr(16), 0) & "', '" & SqlStr(tArr(17), 0) & "', '" & SqlStr(tArr(18), 0) & "', '" & SqlStr(tArr(19), 0) & "', "
                    sqlNewIns = sqlNewIns & " '" & SqlStr(tArr(20), 0) & "', '" & SqlStr(tArr(21), 0) & "', '" & SqlStr(tArr(22), 0) & "', '" & SqlStr(tArr(23), 0) & "', "
                    sqlNewIns = sqlNewIns & " '" & SqlStr(tArr(24), 0) & "', '" & SqlStr(tArr(25), 0) & "', '" & SqlStr(tArr(26), 0) & "', '" & SqlStr(tArr(27), 0) & "' , "

                    sqlNewIns = sqlNewIns & " '" & SqlStr(tArr(28), 0) & "', '" & SqlStr(tArr(29), 0) & "', '" & SqlStr(tArr(30), 0) & "', '" & SqlStr(tArr(31), 0) & "', "
                    sqlNewIns = sqlNewIns & " '" & SqlStr(tArr(32), 0) & "', '" & SqlStr(tArr(33), 0) & "', '" & SqlStr(tArr(34), 0) & "', '" & SqlStr(tArr(35), 0) & "',  "
                    sqlNewIns = sqlNewIns & " '" & SqlStr(tArr(36), 0) & "', '" & SqlStr(tArr(37), 0) & "', '" & SqlStr(tArr(38), 0) & "', '" & SqlStr(tArr(39), 0) & "', "
                    sqlNewIns = sqlNewIns & " '" & SqlStr(tArr(40), 0) & "', '" & SqlStr(tArr(41), 0) & "', '" & SqlStr(tArr(42), 0) & "', '" & SqlStr(tArr(43), 0) & "', "
                    sqlNewIns = sqlNewIns & " '" & SqlStr(tArr(44), 0) & "', '" & SqlStr(tArr(45), 0) & "', '" & SqlStr(tArr(46), 0) & "', '" & SqlStr(tArr(47), 0) & "', "
                    sqlNewIns = sqlNewIns & " '" & SqlStr(tArr(48), 0) & "', '" & SqlStr(tArr(49), 0) & "', '" & SqlStr(tArr(50), 0) & "', '" & SqlStr(tArr(51), 0) & "',  "
                    sqlNewIns = sqlNewIns & " '" & SqlStr(tArr(52), 0) & "', '" & SqlStr(tArr(53), 0) & "', '" & SqlStr(tArr(54), 0) & "', '" & SqlStr(tArr(55), 0) & "', "
                    sqlNewIns = sqlNewIns & " '" & SqlStr(tArr(56), 0) & "', '" & SqlStr(tArr(57), 0) & "', '" & SqlStr(tArr(58), 0) & "', '" & SqlStr(tArr(59), 0) & "') "

                    ' My_EXECUTE signals failure by returning -1. That marks the import as failed
                    ' but does not stop the loop.
                    If My_EXECUTE(myCon, sqlNewIns, "test") = -1 Then bFail = True
                Catch ex As Exception
                    ' A failed row is logged with its SQL and skipped. The loop continues, and the
                    ' function returns False at the end.
                    Call ErrLog2(ex.Message & vbLf & sqlNewIns, True)
                    bFail = True
                End Try

                With motherForm.barSub
                    ' rCount counts rows finished before this one, so with 4 rows the bar shows 0,
                    ' 25, 50 and 75 percent.
                    .Value = CLng(rCount / RowCnt * 100)
                    .Text = .Value & " %"
                End With

                rCount = rCount + 1
            Next tRow
        End With

        sheetView1.Dispose()
        ' True only if no row raised an error or got -1 from My_EXECUTE.
        FileToTable = Not bFail

    End Function

    ''' <summary>
    ''' 화일옮기기
    ''' </summary>
    Private Sub InjukConv_Copy()
        Dim bRes As Boolean

        ' Any failure, including a missing file, returns False, and this routine then stays
        ' silent.
        bRes = FileToTable(txtExcel.Text)

        If bRes Then
            MsgBox("인적사항 복사가 완료되었습니다.!!!" & vbCrLf & "인적사항 변환을 시도하세요!", MsgBoxStyle.Information, "한 빛 정 보 (주)")
        End If

    End Sub

End Class
