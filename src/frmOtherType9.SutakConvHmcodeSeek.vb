' Builds lookup codes for a conversion form. The local dp table is refilled with one "01" group
' row per institution read from a SQL Server table, and a progress bar tracks the work. Date-range
' lookups on the ich table are also run here. Raw item, category and code strings become
' normalized four-character or eight-digit codes through string mapping functions. The conversion
' expects myCon, msCon, WSREC.DBDir and motherForm to be ready before it runs.
Imports pelnodexModCommon

Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Returns "" when no later row exists. Otherwise it takes the earliest ch_startymd that is
    ''' strictly after Startymd, among rows that match all four other keys, and returns the day
    ''' before that start in yyyyMMdd form.
    ''' </summary>
    Private Function nextTermCheck(Chart As String, Ibymd As String, Yuhyung As String, Startymd As String, Jabo As String) As String
        nextTermCheck = ""

        Dim readRecords As DataTable
        Dim SQL As String
        Dim nxtChk As String = ""

        ' Every input has its single quotes doubled so it stays inside its quoted literal. The >
        ' test on ch_startymd compares strings, which gives date order only for equal-width
        ' yyyyMMdd values.
        SQL = " SELECT * FROM ich "
        SQL = SQL & " WHERE ch_chart = '" & Replace(Chart, "'", "''") & "' "
        SQL = SQL & " AND ch_ibymd = '" & Replace(Ibymd, "'", "''") & "' "
        SQL = SQL & " AND ch_yuhyung = '" & Replace(Yuhyung, "'", "''") & "' "
        SQL = SQL & " AND ch_jabo = '" & Replace(Jabo, "'", "''") & "' "
        SQL = SQL & " AND ch_startymd > '" & Replace(Startymd, "'", "''") & "' "
        SQL = SQL & " ORDER BY ch_startymd ASC "
        readRecords = My_SELECT(myCon, SQL, WSREC.DBDir)
        If readRecords.Rows.Count < 1 Then
            Exit Function
        Else
            ' Because the query sorts ascending, row 0 holds the nearest later start date.
            nxtChk = Trim(readRecords.Rows(0).Item("ch_startymd") & "")
            ' Val turns the eight-digit string into a number. The "0000-00-00" format inserts
            ' dashes so DateAdd can read it as a date, then one day is subtracted and the result
            ' is formatted back to eight digits.
            nextTermCheck = Format(DateAdd("d", -1, Format(Val(nxtChk), "0000-00-00")), "yyyyMMdd")
        End If

    End Function

    ''' <summary>
    ''' Rebuilds the gubun "01" rows of dp from the institution table on msCon. Rows are numbered in
    ''' ascending 기관기호 order, and the row code "00" is left in place.
    ''' </summary>
    Private Sub sutakConv(msCon As SqlClient.SqlConnection)

        Dim dRec As DataTable
        Dim SQL As String
        Dim cCNT As Integer
        Dim tCNT As Integer
        Dim iCNT As Integer
        Dim wRecord As dpRecord

        wRecord = Nothing

        Dim nCode As Integer = 0

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' The dp table is prepared before the DELETE and INSERT statements below use it.
        TableCreate(myCon, "", WSREC.DBDir, "dp")

        SQL = " SELECT * FROM dbbasic..수탁의뢰기관정보 "
        SQL = SQL & " ORDER BY 기관기호 ASC "
        dRec = MSSQL_SELECT(msCon, SQL, "")

        ' With an empty source the method shows a message and returns before the DELETE, so the
        ' existing dp rows stay as they were.
        If dRec.Rows.Count < 1 Then
            MsgBox("위탁검사 요양기관이 없습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
            dRec = Nothing
            Exit Sub
        End If

        ' Clears earlier gubun "01" rows so a rerun does not duplicate them. The code "00" row is
        ' kept, and new codes start at "01", so they never collide with it.
        SQL = " DELETE FROM dp "
        SQL = SQL & " WHERE dp_gubun IN ( '01' ) "
        SQL = SQL & " AND dp_code <> '00' "
        My_EXECUTE(myCon, SQL, WSREC.DBDir)

        'INSERT
        nCode = 0

        tCNT = dRec.Rows.Count
        iCNT = 0

        For Each ro As DataRow In dRec.Rows
            ' DoEvents lets the form repaint the progress bar and labels while the loop runs.
            Application.DoEvents()

            iCNT = iCNT + 1

            nCode = nCode + 1
            ' The record is initialized before each row's fields are set, and Chamgo is fixed at
            ' "00" for every inserted row.
            wRecord.Initialize()
            wRecord.Gubun = "01"
            ' nCode counts from 1 and is formatted to two digits: 1 becomes "01" and 12 stays
            ' "12". From 100 on, Format gives three digits, for example "100".
            wRecord.Code = Format(nCode, "00")
            wRecord.Yoyangkiho = Trim(ro.Item("기관기호") & "")
            wRecord.Myung = Trim(ro.Item("명칭") & "")
            wRecord.Chamgo = "00"

            dpTableInsert(wRecord)

            With motherForm.barSub
                ' The early exit guarantees tCNT is at least 1, so the division is defined. With 8
                ' rows, after the second row the value is 2 / 8 * 100 = 25, and the text shows "25
                ' %".
                .Value = CLng((iCNT / tCNT) * 100)
                .Text = .Value & " %"
            End With
        Next
        dRec = Nothing
        MsgBox("위탁검사요양기관 변환이 완료되었습니다.!!!", vbInformation, "샘 플 시 스 템 (주)")

    End Sub

    ''' <summary>
    ''' Replaces every "." with selR.replaceChar. If the result is numeric and at most 8 characters
    ''' long, it is zero-padded to 8 digits, so "1234" becomes "00001234". Non-numeric or longer
    ''' strings come back unpadded.
    ''' </summary>
    Private Function epYscodeSeek(mommCode As String) As String

        Dim retCode As String = Replace(mommCode, ".", selR.replaceChar)

        If IsNumeric(retCode) = True AndAlso Len(retCode) <= 8 Then
            retCode = Format(Val(retCode), "00000000")
        Else
            retCode = retCode
        End If

        epYscodeSeek = retCode

    End Function

    ''' <summary>
    ''' The result joins a two-character group part and a two-character detail part. 항 is
    ''' upper-cased but not trimmed, so " 1" falls through to Case Else, while 목 is trimmed. For
    ''' example, 항 "2" with 목 "9" gives "0213".
    ''' </summary>
    Private Function epHmcodeeSeek(항 As String, 목 As String, Yakgu As String, yCode As String, 관련코드 As String, Optional Gu As String = "") As String

        Dim retCode1 As String = ""
        Dim retCode2 As String = ""

        Select Case UCase(항)
            Case "1"
                retCode1 = "01"
                Select Case Trim(목)
                    Case "1"
                        retCode2 = "10"
                    Case "2"
                        retCode2 = "20"
                    Case "3", "4"
                        retCode2 = "30"
                    Case "5"
                        retCode2 = "50"
                    Case "6"
                        retCode2 = "60"
                    Case Else
                        retCode2 = "99"
                End Select
            Case "2"
                retCode1 = "02"
                Select Case Trim(목)
                    Case "1"
                        retCode2 = "10"
                    Case "2"
                        retCode2 = "20"
                    Case "3"
                        retCode2 = "30"
                    Case "4"
                        retCode2 = "40"
                    Case "5"
                        retCode2 = "60"
                    Case "7"
                        retCode2 = "90"
                    Case "8"
                        retCode2 = "95"
                    Case "9"
                        retCode2 = "13"
                    Case Else
                        retCode2 = "99"
                End Select
            Case "3"
                retCode1 = "03"
                Select Case Trim(목)
                    Case "1"
                        retCode2 = "10"
                    Case "2"
                        retCode2 = "20"
                    Case "3"
                        retCode2 = "30"
                    Case Else
                        retCode2 = "99"
                End Select
            Case "4"
                retCode1 = "04"
                Select Case Trim(목)
                    Case "1"
                        retCode2 = "10"
                    Case "2"
                        retCode2 = "20"
                    Case "3"
                        ' For 항 "4" with 목 "3", the related codes KK051 to KK053 pick "30", "31"
                        ' or "32". Any other related code falls back to the Yakgu test.
                        Select Case UCase(관련코드)
                            Case "KK051"
                                retCode2 = "30"
                            Case "KK052"
                                retCode2 = "31"
                            Case "KK053"
                                retCode2 = "32"
                            Case Else
                                ' Yakgu is compared as a string, so "1", "2", "" and even "10"
                                ' count as below "3", while "3" and "9" do not.
                                If Trim(Yakgu) < "3" Then
                                    retCode2 = "41"
                                Else
                                    retCode2 = "50"
                                End If
                        End Select
                    ' Within 항 "4", a 목 value outside 1, 2, 3, 4 and 6 leaves retCode2 empty, so
                    ' the result is just "04".
                    Case "4"
                        If Trim(Yakgu) < "3" Then
                            retCode2 = "41"
                        Else
                            retCode2 = "50"
                        End If
                    Case "6"
                        ' 목 "6" moves the group part to "08", so 항 "4", 목 "6", Yakgu "1" returns
                        ' "0831".
                        retCode1 = "08"
                        If Trim(Yakgu) < "3" Then
                            retCode2 = "31"
                        Else
                            retCode2 = "30"
                        End If
                End Select
            Case "5"
                retCode1 = "05"
                If Trim(Yakgu) < "3" Then
                    retCode2 = "11"
                Else
                    retCode2 = "10"
                End If
            Case "6"
                retCode1 = "06"
                If Trim(Yakgu) < "3" Then
                    retCode2 = "11"
                Else
                    retCode2 = "10"
                End If
            Case "7"
                retCode1 = "07"
                If Trim(Yakgu) < "3" Then
                    retCode2 = "11"
                Else
                    retCode2 = "10"
                End If
            Case "8"
                retCode1 = "08"
                Select Case Trim(목)
                    Case "1"
                        If Trim(Yakgu) < "3" Then
                            retCode2 = "21"
                        Else
                            retCode2 = "20"
                        End If
                    Case "2"
                        If Trim(Yakgu) < "3" Then
                            retCode2 = "31"
                        Else
                            retCode2 = "30"
                        End If
                    Case "3"
                        If Trim(Yakgu) < "3" Then
                            retCode2 = "41"
                        Else
                            retCode2 = "40"
                        End If
                    Case Else
                        retCode2 = "99"
                End Select

            Case "9", "H"
                retCode1 = "09"
                retCode2 = "23"
            ' For 항 "A", a 목 other than "1" or "2" returns only "10".
            Case "A"
                retCode1 = "10"
                Select Case Trim(목)
                    Case "1"
                        If Trim(Yakgu) < "3" Then
                            retCode2 = "11"
                        Else
                            retCode2 = "10"
                        End If
                    Case "2"
                        If Trim(Yakgu) < "3" Then
                            retCode2 = "21"
                        Else
                            retCode2 = "20"
                        End If
                End Select
            ' The two-letter item groups are sorted by the upper-cased first character of yCode.
            ' For example, 항 "aa" with yCode "m12" and Yakgu "5" gives "0820". An empty yCode or
            ' an unlisted letter gives "1580".
            Case "AA", "BB", "DD", "EE"
                Select Case UCase(Microsoft.VisualBasic.Left(yCode, 1))
                    Case "B", "C", "D", "E", "F"
                        retCode1 = "09"
                        retCode2 = "23"
                    Case "L"
                        retCode1 = "05"
                        If Trim(Yakgu) < "3" Then
                            retCode2 = "11"
                        Else
                            retCode2 = "10"
                        End If
                    Case "M", "N", "O", "P", "Q", "R", "S", "T", "U"
                        retCode1 = "08"
                        If Trim(Yakgu) < "3" Then
                            retCode2 = "21"
                        Else
                            retCode2 = "20"
                        End If
                    Case Else
                        retCode1 = "15"
                        retCode2 = "80"
                End Select
                Gu = Microsoft.VisualBasic.Left(항, 1)
            Case "C"
                retCode1 = "11"
                If Trim(Yakgu) < "3" Then
                    retCode2 = "11"
                Else
                    retCode2 = "10"
                End If
            Case "L"
                retCode1 = "14"
                retCode2 = "10"
            Case "M"
                retCode1 = "12"
                If Trim(Yakgu) < "3" Then
                    retCode2 = "11"
                Else
                    retCode2 = "10"
                End If
            Case "T"
                retCode1 = "08"
                retCode2 = "10"
            ' Any other 항, including an empty string, maps to "1570".
            Case Else
                retCode1 = "15"
                retCode2 = "70"

        End Select

        epHmcodeeSeek = retCode1 & retCode2


    End Function

    ''' <summary>
    ''' Maps an existing four-character code to a new one. The upper-cased first two characters
    ''' choose the group, and characters 3 to 4 choose the detail, so "0211" becomes "0295" and any
    ''' "ZZ" prefix becomes "1570".
    ''' </summary>
    Private Function epHmcodeeSeekH(neoHmCode As String, Yakgu As String) As String

        Dim retCode1 As String = ""
        Dim retCode2 As String = ""

        Select Case UCase(Microsoft.VisualBasic.Left(neoHmCode, 2))
            Case "01"
                retCode1 = "01"
                ' An unlisted detail, or a code shorter than four characters where Mid returns
                ' less, leaves retCode2 empty and returns only the two group characters.
                Select Case Mid(neoHmCode, 3, 2)
                    Case "01"
                        retCode2 = "10"
                    Case "02"
                        retCode2 = "20"
                    Case "03", "04"
                        retCode2 = "30"
                    Case "05"
                        retCode2 = "50"
                End Select
            Case "02"
                retCode1 = "02"
                Select Case Mid(neoHmCode, 3, 2)
                    Case "01"
                        retCode2 = "10"
                    Case "02"
                        retCode2 = "20"
                    Case "03"
                        retCode2 = "30"
                    Case "04"
                        retCode2 = "90"
                    Case "05"
                        retCode2 = "50"
                    Case "11"
                        retCode2 = "95"
                    Case "99"
                        retCode2 = "99"
                End Select
            Case "03"
                retCode1 = "03"
                Select Case Mid(neoHmCode, 3, 2)
                    Case "01", "02"
                        retCode2 = "10"
                End Select
            Case "04"
                retCode1 = "04"
                Select Case Mid(neoHmCode, 3, 2)
                    Case "01"
                        retCode2 = "12"
                    Case "02"
                        retCode2 = "21"
                    Case "03"
                        retCode2 = "31"
                    Case "04"
                        retCode2 = "41"
                    Case "99"
                        retCode2 = "51"
                End Select
            Case "ZZ"
                retCode1 = "15"
                retCode2 = "70"
            ' Unknown prefixes leave both parts empty, so the function returns "".
            Case Else
        End Select
        epHmcodeeSeekH = retCode1 & retCode2

    End Function

End Class
