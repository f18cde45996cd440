' Passes admission records from the SQL Server dbinfor database, one at a time, to itConvOne, and
' supplies lookups that turn source values into target codes. itConv first calls TableExist for
' six MySQL tables on the shared myCon. It then reads every 입원정보 row whose 삭제 is empty, in
' patient, admission date and serial order, and advances motherForm's progress bar after each row.
' The lookup functions map a visit type and day/night flag to a code, directly or through a 내원정보
' query, and map a room name to a bs ward-plus-room key. Two more map coverage labels to
' single-character codes.
Imports System.Data
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports pelnodexModCommon.modCommon

Imports pelnodexModCommon.modConverter
Imports pelnodexModComRecord.ModComRecord

Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Both inputs are trimmed. For "001" or "002", "N" gives "3" and anything else gives "1"; for
    ''' "004", "N" gives "4" and anything else "2". An unlisted or empty visit type falls to "7".
    ''' </summary>
    Private Function epChojaeSeek(ByVal 내원구분 As String, ByVal 주야 As String) As String
        epChojaeSeek = ""

        Select Case Trim(내원구분)
            Case "001", "002"
                Select Case Trim(주야)
                    Case "N" : epChojaeSeek = "3"
                    Case Else : epChojaeSeek = "1"
                End Select
            Case "004"
                Select Case Trim(주야)
                    Case "N" : epChojaeSeek = "4"
                    Case Else : epChojaeSeek = "2"
                End Select
            Case "005" : epChojaeSeek = "8"
            Case "A" : epChojaeSeek = "A"
            Case "D" : epChojaeSeek = "9"
            Case "E" : epChojaeSeek = "7"
            Case "F" : epChojaeSeek = "E"
            Case "P" : epChojaeSeek = "8"
            Case "Q" : epChojaeSeek = "7"
            Case "W" : epChojaeSeek = "7"
            Case Else : epChojaeSeek = "7"
        End Select
    End Function

    Private Sub itConv(ByVal msCon As SqlConnection)
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' These calls run before the source is queried, so the six tables are handled even when
        ' there is nothing to convert.
        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)
        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)

        Dim mssql As String
        Dim dtMssql As DataTable

        mssql = " SELECT * FROM dbinfor..입원정보 "
        mssql += " WHERE 삭제 = '' "
        mssql += " ORDER BY 등록번호 ASC, 입원일 ASC, 연번 ASC "
        dtMssql = MSSQL_SELECT(msCon, mssql, "")
        ' An empty result exits before the loop, leaving the progress bar at 0.
        If dtMssql.Rows.Count < 1 Then
            MsgBox("변환할 입퇴원이 없습니다.!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "샘 플 시 스 템 (주)")
            dtMssql = Nothing
            Exit Sub
        End If

        Dim i As Integer
        Dim j As Integer

        i = dtMssql.Rows.Count
        j = 0
        For Each mRow As DataRow In dtMssql.Rows
            Application.DoEvents()
            j += 1
            itConvOne(msCon, mRow, False)
            With motherForm.barSub
                ' The percentage is from rows processed so far, e.g. j = 3 of i = 12 gives 25.
                .Value = CLng((j / i) * 100)
                .Text = .Value & " %"
            End With
        Next

        dtMssql = Nothing

        MsgBox("입퇴원변환이 완료되었습니다.!!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "샘 플 시 스 템 (주)")

    End Sub

    ''' <summary>
    ''' Returns "7" when no visit row matches the admission serial, patient number and date;
    ''' otherwise it derives the code from the first match through epChojaeSeek.
    ''' </summary>
    Private Function epChojaeCheck(ByVal msCon As SqlConnection, ByVal 입원연번 As Integer, ByVal 등록번호 As String, ByVal 입원일 As String) As String
        epChojaeCheck = ""

        Dim mssql As String
        Dim dtMssql As DataTable
        mssql = " SELECT * FROM dbinfor..내원정보 "
        ' 입원연번 is an Integer, so it is concatenated without quotes, while the string values get
        ' doubled single quotes.
        mssql += "  WHERE 입원연번 = " & 입원연번 & " "
        mssql += "  AND 등록번호 = '" & Replace(등록번호, "'", "''") & "' "
        mssql += "  AND 내원일 = '" & Replace(입원일, "'", "''") & "' "
        dtMssql = MSSQL_SELECT(msCon, mssql, "")
        If dtMssql.Rows.Count < 1 Then
            epChojaeCheck = "7"
            Exit Function
        End If

        Dim c1 As String
        Dim c2 As String
        ' Appending "" turns a DBNull column into an empty string before trimming.
        c1 = Trim(dtMssql.Rows(0)("내원구분") & "")
        c2 = Trim(dtMssql.Rows(0)("주야") & "")

        epChojaeCheck = epChojaeSeek(c1, c2)

        dtMssql = Nothing
    End Function


    Private Function epBsCodeSeek(ByVal 병실 As String) As String
        epBsCodeSeek = ""

        Dim myrs As DataTable
        Dim mySql = " SELECT * FROM bs "
        ' MySQL string literals treat backslash as an escape, so backslashes are doubled along
        ' with the single quotes.
        mySql += "  WHERE bs_etc3 = '" & Replace(Replace(병실, "\", "\\"), "'", "''") & "' "
        myrs = My_SELECT(myCon, mySql, WSREC.DBDir)
        If myrs.Rows.Count < 1 Then Exit Function

        ' Returns the first matching row's bs_dong followed by bs_sil, or "" when no room matches.
        epBsCodeSeek = Trim(myrs.Rows(0)("bs_dong") & "") & Trim(myrs.Rows(0)("bs_sil") & "")

        myrs = Nothing
    End Function

    Private Function epJongblSeek(ByVal 대상구분 As String) As String

        epJongblSeek = ""
        ' The label is compared exactly, without trimming, so surrounding spaces fall to "".
        Select Case 대상구분
            Case "의료급여1종" : epJongblSeek = "1"
            Case "의료급여2종" : epJongblSeek = "2"
            Case "의료급여2종 장애인" : epJongblSeek = "7"
            Case Else
                epJongblSeek = ""
        End Select

    End Function

    Private Function epGongsangSeek(ByVal 차상위구분 As String) As String
        epGongsangSeek = ""

        ' The label is trimmed before matching; any other value, including empty, yields "".
        Select Case Trim(차상위구분)
            Case "차상위1종" : epGongsangSeek = "C"
            Case "차상위2종" : epGongsangSeek = "E"
            Case "차상위2종 장애인" : epGongsangSeek = "F"
            Case Else
                epGongsangSeek = ""
        End Select
    End Function

End Class
