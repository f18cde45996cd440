' Converts admission and discharge records from a SQL Server database into tables reached through
' the MySQL connection myCon. itConv first ensures the target tables exist. It then reads every
' wiinf row ordered by iinf_cham and passes each row to itConvOne, advancing motherForm's progress
' bar as it goes. The Seek helpers translate source values into target codes for beds, doctors and
' a one-letter category.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports MySql.Data.MySqlClient
Imports System.Data
Imports System.Data.SqlClient

Imports pelnodexModCommon.modCommon


Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "입퇴원 변환"
    Private Sub itConv(ByVal msCon As SqlConnection)

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        '테이블이 없으면 만든다
        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)

        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)

        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)


        Dim strSQL As String

        strSQL = " SELECT * FROM wiinf "
        strSQL = strSQL & " ORDER BY iinf_cham ASC   "
        Dim ds1 As DataTable = MSSQL_SELECT(msCon, strSQL, "")

        ' With no source rows, the user is told and nothing is converted.
        If ds1.Rows.Count < 1 Then
            VB.MsgBox("변환할 입퇴원이 없습니다.!!", MsgBoxStyle.Information, "가 나 시 스 템 (주)")
            ds1 = Nothing
            Exit Sub
        End If

        Dim ldCount As Integer = ds1.Rows.Count
        Dim lnSeq As Integer = 0

        For Each row As DataRow In ds1.Rows
            Application.DoEvents()

            lnSeq = lnSeq + 1
            Call itConvOne(msCon, row, False, "")

            With motherForm.barSub
                ' The percentage is rows done over the total; 2 of 3 rows gives 66.67, which CLng
                ' rounds to 67, and the last row gives 100.
                .Value = CLng((lnSeq / ldCount) * 100)
                .Text = .Value & " %"
            End With

        Next
        ds1 = Nothing
        VB.MsgBox("입퇴원변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "가 나 시 스 템 (주)")

    End Sub

    Private Function brainBscodeSeek(ByVal msCon As SqlConnection, ByVal bChart As String, ByVal Ibymd As String) As String

        Dim strSQL As String
        Dim oldRoom As String, fRoom As String, sRoom As String

        strSQL = " SELECT * FROM wbedm "
        strSQL = strSQL & "  WHERE bedm_cham = '" & Replace(bChart, "'", "''") & "' "
        strSQL = strSQL & " AND bedm_in_date = '" & Replace(Ibymd, "'", "''") & "' "
        Dim ds1 As DataTable = MSSQL_SELECT(msCon, strSQL, "")

        If ds1.Rows.Count < 1 Then
            ' No bed row for this chart and in-date gives an empty code.
            brainBscodeSeek = ""

        Else
            oldRoom = Trim("" & ds1.Rows(0).Item("bedm_room") & "")
            fRoom = VB.Left(oldRoom, 1)
            sRoom = Trim("" & ds1.Rows(0).Item("bedm_key") & "")

            ' The code is the room's first character, then the room's numeric value padded to four
            ' digits, then bedm_key padded to two; room "305" with key "1" gives "3030501".
            brainBscodeSeek = fRoom & VB.Format(Val(oldRoom), "0000") & VB.Format(Val(sRoom), "00")

        End If
        ds1 = Nothing

    End Function

    Private Function brainJinchalSeek(ByVal dctrCod As String, Optional ByRef Kwamok As String = "", Optional ByRef Saup As String = "") As String

        Dim strSQL As String

        strSQL = " SELECT * FROM doctor "
        ' Backslashes are doubled before quotes are doubled, because the value goes into a MySQL
        ' string literal where a backslash escapes.
        strSQL = strSQL & "  WHERE doctor_etc10 = '" & Replace(Replace(dctrCod, "\", "\\"), "'", "''") & "' "
        Dim ds1 As DataTable = My_SELECT(myCon, strSQL, WSREC.DBDir)

        If ds1.Rows.Count < 1 Then
            brainJinchalSeek = ""
            ' When no doctor matches, the returned doctor code is empty, and Kwamok and Saup fall
            ' back to "23" and "01" through the ByRef arguments.
            Kwamok = "23"
            Saup = "01"

        Else
            brainJinchalSeek = Trim("" & ds1.Rows(0).Item("doctor_code") & "")
            Kwamok = Trim("" & ds1.Rows(0).Item("doctor_kwamok") & "")
            Saup = Trim("" & ds1.Rows(0).Item("doctor_saup") & "")

        End If
        ds1 = Nothing

    End Function

    Private Function braingGongsangSeek(ByVal bGongsang As String) As String

        ' Source values 2 to 5 map to C, H, E and F; any other value, including blank, yields an
        ' empty string.
        Select Case Trim(bGongsang)
            Case "2"
                braingGongsangSeek = "C"
            Case "3"
                braingGongsangSeek = "H"
            Case "4"
                braingGongsangSeek = "E"
            Case "5"
                braingGongsangSeek = "F"
            Case Else
                braingGongsangSeek = ""
        End Select

    End Function

#End Region

End Class
