' Moves data between an SQL Server source and the MySQL database reached through myCon and
' WSREC.DBDir. itRead finds the it row covering a date and then the latest matching ich row, and
' turns both into records through a late-bound clsCalculate object. YoyangkihoSeek and sutakConv
' read the SQL Server connection passed in; sutakConv rebuilds dp rows from the table named by
' tblR.suorTbl and drives motherForm's progress bar. hmCodeSeek maps a five-character flag to a
' code without touching any data, and ysAlter changes the ys table with errors ignored.
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports pelnodexModCommon

Partial Public Class frmOtherType3
    Inherits DevComponents.DotNetBar.OfficeForm

    '//IT 및 ICH읽기
    Private Function itRead(ByVal Chart As String, ByVal Ibymd As String, ByVal Symd As String,
                            ByRef itR As pelnodexCalculateStructure.clsCalculateStructure.itRecord,
                            ByRef ichR As pelnodexCalculateStructure.clsCalculateStructure.ichRecord) As Boolean
        Dim rs As DataTable = Nothing
        Dim sql As String = ""

        ' clsCalculate is loaded through DllReflection and used late-bound; it receives the first
        ' DataRow of each query below to fill itR and ichR.
        Dim clsCalculate = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        ' Both ByRef records are reset first, so a caller sees initialized records when no it row
        ' is found; if only the ich lookup fails, itR still holds the it row while the result is
        ' False.
        itR.Initialize()
        ichR.Initialize()

        ' Selects every it column plus the expression Decryptsql returns for it_jumin.
        sql = " SELECT *, " & Decryptsql("it_jumin", "itjumin") & " FROM it "
        ' Appending "" turns a Nothing argument into an empty string before escaping, so a missing
        ' chart queries it_chart = ''.
        sql = sql & " WHERE it_chart = '" & MySqlHelper.EscapeString(Chart & "") & "' "
        ' With Ibymd given, the row is matched by it_fymd equal to it; otherwise the row must
        ' start on or before Symd and have an empty it_teymd or one on or after Symd. Dates are
        ' compared as strings, so the order holds only when all values share one fixed-width
        ' format.
        If Trim(Ibymd) <> "" Then
            sql = sql & " AND it_fymd = '" & MySqlHelper.EscapeString(Ibymd & "") & "' "
        Else
            sql = sql & " AND it_ibymd <= '" & MySqlHelper.EscapeString(Symd & "") & "' "
            sql = sql & " AND ( it_teymd = '' OR ( it_teymd <> '' AND it_teymd >= '" & MySqlHelper.EscapeString(Symd & "") & "' )) "
        End If
        ' Newest it_ibymd first, so Rows(0) is the latest matching row when several overlap.
        sql = sql & " ORDER BY it_ibymd DESC "
        rs = My_SELECT(myCon, sql, WSREC.DBDir)
        ' No it row means the function returns False before any ich query runs.
        If rs.Rows.Count < 1 Then
            rs = Nothing
            itRead = False
            clsCalculate = Nothing
            Exit Function
        End If

        itR = clsCalculate.itReadFromRs(rs.Rows(0))
        rs = Nothing

        sql = " SELECT * FROM ich "
        ' Uses Chart and Ibymd from the parsed record rather than the arguments, so the ich lookup
        ' follows whichever it row was chosen above.
        sql = sql & " WHERE ch_chart = '" & MySqlHelper.EscapeString(itR.Chart & "") & "' "
        sql = sql & " AND ch_ibymd = '" & MySqlHelper.EscapeString(itR.Ibymd & "") & "' "
        ' ch_kwamok and ch_startymd are compared as text; ordering by ch_startymd descending makes
        ' Rows(0) the latest ich entry starting on or before Symd.
        sql = sql & " AND ch_kwamok < '80' "
        sql = sql & " AND ch_startymd <= '" & MySqlHelper.EscapeString(Symd & "") & "' "
        sql = sql & " ORDER BY ch_startymd DESC "
        rs = My_SELECT(myCon, sql, WSREC.DBDir)
        If rs.Rows.Count < 1 Then
            rs = Nothing
            itRead = False
            clsCalculate = Nothing
            Exit Function
        End If
        ichR = clsCalculate.ichReadFromRs(rs.Rows(0))
        rs = Nothing
        clsCalculate = Nothing
        itRead = True
    End Function
    ''' <summary>
    ''' Returns the trimmed treatcode of the first bas000t row, or 99999999 when the table is empty;
    ''' with no ORDER BY, the row chosen among several is whichever the server returns first.
    ''' </summary>
    Private Function YoyangkihoSeek(ByVal msCon As SqlConnection) As String
        Dim rs As DataTable, sql As String
        sql = " SELECT * FROM bas000t "
        rs = MSSQL_SELECT(msCon, sql, "")
        If rs.Rows.Count < 1 Then
            YoyangkihoSeek = "99999999"
        Else
            ' Appending "" turns a DBNull treatcode into an empty string before trimming.
            YoyangkihoSeek = Trim(rs.Rows(0).Item("treatcode") & "")
        End If
        rs = Nothing
    End Function
    Private Sub sutakConv(ByVal msCon As SqlConnection)
        Dim dpR As dpRecord
        Dim rs As DataTable
        Dim sql As String
        Dim cnt, tot As Integer
        Dim sutakNo As String = ""
        dpR = New dpRecord

        ' Resets motherForm's sub progress bar and both labels before the conversion starts.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' Calls TableExist for dp on myCon before that table is cleared and refilled.
        Call TableExist(myCon, "", WSREC.DBDir, "dp", True)

        sql = " SELECT * FROM " & tblR.suorTbl & " "
        sql = sql & " ORDER BY suor_key ASC "
        rs = MSSQL_SELECT(msCon, sql, "")
        ' Returns before deleting anything when the source is empty, so existing dp rows stay
        ' untouched; this also keeps tot above zero for the progress division.
        If rs.Rows.Count < 1 Then
            MsgBox("위탁검사 요양기관이 없습니다.!!",
                        MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "샘 플 회 사 (주)")
            rs = Nothing
            Exit Sub
        End If
        ' The sutakNo variable holds this DELETE text; it removes only gubun 01 rows whose code is
        ' not 00, so rows with code 00 survive every conversion.
        sutakNo = " DELETE FROM dp "
        sutakNo = sutakNo & " WHERE dp_gubun = '01' "
        sutakNo = sutakNo & " AND dp_code <> '00' "
        My_EXECUTE(myCon, sutakNo, WSREC.DBDir)

        tot = rs.Rows.Count
        cnt = 0
        ' Each source row becomes one dp row via dpTableInsert; DoEvents lets the form repaint the
        ' progress bar during the loop.
        For Each rRow As DataRow In rs.Rows
            Application.DoEvents()
            cnt = cnt + 1

            ' dpR is reused for every row, so Initialize clears the previous row's fields before
            ' new values are set.
            dpR.Initialize()
            dpR.Gubun = "01"
            ' Val reads the leading number of suor_key and Format pads it to two digits: 7 gives
            ' 07, 12 gives 12, and text with no leading number gives 00. Keys of 100 or more keep
            ' all their digits.
            dpR.Code = Format(Val(Trim(rRow.Item("suor_key") & "")), "00")
            dpR.Yoyangkiho = Trim(rRow.Item("suor_id") & "")
            dpR.Myung = Trim(rRow.Item("suor_name") & "")
            dpR.Chamgo = "00"
            dpTableInsert(dpR)

            With motherForm.barSub
                ' Percent done, rounded by CLng: 3 of 8 rows gives 37.5, which rounds to 38.
                .Value = CLng((cnt / tot) * 100)
                .Text = .Value & " %"
            End With
        Next

        rs = Nothing
        MsgBox("위탁검사요양기관 변환이 완료되었습니다.!!!",
                    MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "샘 플 회 사 (주)")
    End Sub

    ''' <summary>
    ''' Splits bilClsFlag into a two-character group (flag1), a two-character subgroup (flag2) and a
    ''' one-character switch (flag3), then returns a group code followed by a detail code. Shorter
    ''' input leaves the later parts empty, so they fall to the branches for a flag3 other than 1 or
    ''' match no subgroup.
    ''' </summary>
    Private Function hmCodeSeek(ByVal bilClsFlag As String,
                                Optional ByVal actCode As String = "") As String
        Dim flag1, flag2, flag3 As String

        flag1 = Strings.Left(bilClsFlag, 2)
        flag2 = Mid(bilClsFlag, 3, 2)
        flag3 = Mid(bilClsFlag, 5, 1)

        Dim sikbyulgubun As String = ""
        Dim gubun As String = ""

        ' An unmatched group or subgroup leaves gubun empty. Example: flag 04011 with actCode k2
        ' takes group 04, subgroup 01 and flag3 1; UCase gives K2, so gubun is 31 and the result
        ' is 0431.
        Select Case Trim(flag1)
            Case "01"
                sikbyulgubun = "01"
                ' Group 01 ignores flag3, and subgroups 03 and 04 share detail code 30.
                Select Case Trim(flag2)
                    Case "01"
                        gubun = "10"
                    Case "02"
                        gubun = "20"
                    Case "03"
                        gubun = "30"
                    Case "04"
                        gubun = "30"
                    Case "05"
                        gubun = "50"
                    Case "06"
                        gubun = "60"
                    Case "07"
                        gubun = "99"
                End Select
            Case "02"
                sikbyulgubun = "02"
                Select Case Trim(flag2)
                    Case "01"
                        gubun = "10"
                    Case "02"
                        gubun = "10"
                    Case "03"
                        gubun = "20"
                    Case "04"
                        gubun = "30"
                    Case "05"
                        gubun = "40"
                    Case "06"
                        gubun = "60"
                    Case "07"
                        gubun = "90"
                    Case "08"
                        gubun = "10"
                    Case "09"
                        gubun = "90"
                End Select
            Case "03"
                sikbyulgubun = "03"
                Select Case Trim(flag2)
                    Case "01"
                        ' Here and in the similar branches, flag3 equal to 1 selects the first
                        ' code, and any other value, including an empty one, selects the paired
                        ' code.
                        If Trim(flag3) = "1" Then
                            gubun = "10"
                        Else
                            gubun = "15"
                        End If
                    Case "02"
                        If Trim(flag3) = "1" Then
                            gubun = "20"
                        Else
                            gubun = "25"
                        End If
                    Case "03"
                        If Trim(flag3) = "1" Then
                            gubun = "30"
                        Else
                            gubun = "35"
                        End If
                End Select
            Case "04"
                sikbyulgubun = "04"
                Select Case Trim(flag2)
                    Case "01"
                        If Trim(flag3) = "1" Then
                            ' actCode matters only for group 04, subgroups 01 to 03, with flag3
                            ' equal to 1. UCase makes the match case-insensitive, and an unknown
                            ' or empty code gives 50.
                            Select Case UCase(actCode)
                                Case "IM"
                                    gubun = "10"
                                Case "IV"
                                    gubun = "20"
                                Case "K1"
                                    gubun = "30"
                                Case "K2"
                                    gubun = "31"
                                Case "K3"
                                    gubun = "32"
                                Case "K4"
                                    gubun = "41"
                                Case Else
                                    gubun = "50"
                            End Select
                        Else
                            gubun = "15"
                        End If
                    Case "02"
                        If Trim(flag3) = "1" Then
                            Select Case UCase(actCode)
                                Case "IM"
                                    gubun = "10"
                                Case "IV"
                                    gubun = "20"
                                Case "K1"
                                    gubun = "30"
                                Case "K2"
                                    gubun = "31"
                                Case "K3"
                                    gubun = "32"
                                Case "K4"
                                    gubun = "41"
                                Case Else
                                    gubun = "50"
                            End Select
                        Else
                            gubun = "25"
                        End If
                    Case "03"
                        If Trim(flag3) = "1" Then
                            Select Case UCase(actCode)
                                Case "IM"
                                    gubun = "10"
                                Case "IV"
                                    gubun = "20"
                                Case "K1"
                                    gubun = "30"
                                Case "K2"
                                    gubun = "31"
                                Case "K3"
                                    gubun = "32"
                                Case "K4"
                                    gubun = "41"
                                Case Else
                                    gubun = "50"
                            End Select
                        Else
                            gubun = "41"
                        End If
                    Case "04"
                        If Trim(flag3) = "1" Then
                            gubun = "50"
                        Else
                            gubun = "41"
                        End If
                    Case "05"
                        If Trim(flag3) = "1" Then
                            gubun = "60"
                        Else
                            gubun = "41"
                        End If
                    Case "06"
                        ' Subgroup 06 replaces the group code, so 0406 with any flag3 returns
                        ' 0830.
                        sikbyulgubun = "08"
                        gubun = "30"
                End Select
            Case "05"
                sikbyulgubun = "05"
                ' Groups 05, 06, 07, 09, 10, 11, 12, 16 and 18 ignore flag2 and decide only on
                ' flag3.
                If Trim(flag3) = "1" Then
                    gubun = "10"
                Else
                    gubun = "11"
                End If
            Case "06"
                sikbyulgubun = "06"
                If Trim(flag3) = "1" Then
                    gubun = "10"
                Else
                    gubun = "11"
                End If
            Case "07"
                sikbyulgubun = "07"
                If Trim(flag3) = "1" Then
                    gubun = "10"
                Else
                    gubun = "11"
                End If
            Case "08"
                sikbyulgubun = "08"
                Select Case Trim(flag2)
                    Case "01"
                        If Trim(flag3) = "1" Then
                            gubun = "20"
                        Else
                            gubun = "21"
                        End If
                    Case "02"
                        If Trim(flag3) = "1" Then
                            gubun = "30"
                        Else
                            gubun = "31"
                        End If
                    Case "03"
                        If Trim(flag3) = "1" Then
                            gubun = "40"
                        Else
                            gubun = "41"
                        End If
                End Select
            Case "09"
                sikbyulgubun = "09"
                If Trim(flag3) = "1" Then
                    gubun = "10"
                Else
                    gubun = "23"
                End If
            Case "10"
                sikbyulgubun = "10"
                If Trim(flag3) = "1" Then
                    gubun = "10"
                Else
                    If Trim(gubun) = "03" Then
                        gubun = "13"
                    Else
                        gubun = "11"
                    End If
                End If
            Case "11"
                sikbyulgubun = "11"
                If Trim(flag3) = "1" Then
                    gubun = "10"
                Else
                    gubun = "11"
                End If
            Case "12"
                sikbyulgubun = "12"
                If Trim(flag3) = "1" Then
                    gubun = "10"
                Else
                    gubun = "11"
                End If
            ' These are string case labels, so the trimmed text must match exactly.
            Case "13"
                ' Group 13 returns group code 03, in the same way that 14 gives 04, 15 gives 05,
                ' 16 gives 06, 17 gives 02 and 18 gives 12, so several input groups share one
                ' output group.
                sikbyulgubun = "03"
                If Trim(flag3) = "1" Then
                    gubun = "10"
                Else
                    gubun = "15"
                End If
            Case "14"
                sikbyulgubun = "04"
                Select Case Trim(flag2)
                    Case "01"
                        gubun = "12"
                    Case "02"
                        gubun = "21"
                    Case "03"
                        gubun = "31"
                    Case "04"
                        gubun = "41"
                    Case "05"
                        If Trim(flag3) = "1" Then
                            gubun = "50"
                        Else
                            gubun = "51"
                        End If
                End Select
            Case "15"
                sikbyulgubun = "05"
                Select Case Trim(flag2)
                    Case "01"
                        gubun = "11"
                    Case "02"
                        gubun = "21"
                    Case "03"
                        gubun = "31"
                    Case "04"
                        If Trim(flag3) = "1" Then
                            gubun = "40"
                        Else
                            gubun = "41"
                        End If
                End Select
            Case "16"
                sikbyulgubun = "06"
                If Trim(flag3) = "1" Then
                    gubun = "10"
                Else
                    gubun = "11"
                End If
            Case "17"
                ' Group 17 always gives 0290, whatever flag2 and flag3 are.
                sikbyulgubun = "02"
                gubun = "90"
            Case "18"
                sikbyulgubun = "12"
                If Trim(flag3) = "1" Then
                    gubun = "20"
                Else
                    gubun = "21"
                End If
            ' Groups from 50 upward all map to group code 15 with a fixed detail code: 40 for 50,
            ' 70 for 60 and for 81 to 86, and 80 for 71 to 74.
            Case "50"
                sikbyulgubun = "15"
                gubun = "40"
            Case "60"
                sikbyulgubun = "15"
                gubun = "70"
            Case "71"
                sikbyulgubun = "15"
                gubun = "80"
            Case "72"
                sikbyulgubun = "15"
                gubun = "80"
            Case "73"
                sikbyulgubun = "15"
                gubun = "80"
            Case "74"
                sikbyulgubun = "15"
                gubun = "80"
            Case "81"
                sikbyulgubun = "15"
                gubun = "70"
            Case "82"
                sikbyulgubun = "15"
                gubun = "70"
            Case "83"
                sikbyulgubun = "15"
                gubun = "70"
            Case "84"
                sikbyulgubun = "15"
                gubun = "70"
            Case "85"
                sikbyulgubun = "15"
                gubun = "70"
            Case "86"
                sikbyulgubun = "15"
                gubun = "70"
        End Select
        ' Clears the group code when no detail code was set, so a known group with an unknown
        ' subgroup, such as 0199x, also returns an empty string.
        If Trim(gubun) = "" Then sikbyulgubun = ""
        hmCodeSeek = sikbyulgubun & gubun
    End Function

    Private Sub ysAlter()
        ' Any failure of the ALTER passes silently with no message, and On Error GoTo 0 then
        ' restores normal error handling for the rest of the method.
        On Error Resume Next
        Dim sql As String

        sql = " ALTER TABLE ys "
        ' Both changes run in one ALTER TABLE statement: ys_etc15 becomes a non-null VARCHAR(20),
        ' and a composite index on ys_code and ys_etc15 is added.
        sql = sql & " MODIFY ys_etc15 VARCHAR(20) NOT NULL, "
        sql = sql & " ADD INDEX ysotherindex ( ys_code, ys_etc15 ) "
        My_EXECUTE(myCon, sql, WSREC.DBDir)
        On Error GoTo 0

    End Sub

End Class
