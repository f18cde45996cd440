' Converts the 'L' and 'T' rows of the wsuor table into dp records, and supplies helper lookups
' that rewrite item codes and find prices by date. sutakConv reads wsuor through msCon, clears the
' earlier converted dp rows through myCon, then inserts one dpRecord per source row while it moves
' motherForm's progress bar. brainYscodeSeek, brainHmcodeSeek and brainHmcodeSeekH are pure string
' mappings. ilbanDangaSeek and jaboDangaSeek each take the newest price row dated on or before a
' given date from wdani or wdanj.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports cspCalculateStructure.WorkSheet
Imports cspModComRecord.modCommon2
Imports cspModCommon.modCommon
Imports milaVia.modOtherStructure
Imports milaVia.modOtherConversion

Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Sub sutakConv(msCon As SqlConnection)
        Dim tRs As DataTable
        Dim RsSQL As String
        Dim cnt, i As Integer
        Dim dpR As dpRecord
        ' One dpRecord is reused for every source row, so it is reset with Initialize at the top
        ' of each loop pass.
        dpR = New dpRecord

        Dim struSuorKey As Integer, struSuorGroup As String
        struSuorKey = 0 : struSuorGroup = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' TableCreate runs on myCon before any dp statement in this method.
        TableCreate(myCon, "", WSREC.DBDir, "dp")

        RsSQL = " SELECT * FROM wsuor "
        RsSQL += " WHERE suor_group IN ( 'L', 'T' ) "
        RsSQL += " ORDER BY suor_group ASC, suor_key ASC "
        tRs = MSSQL_SELECT(msCon, RsSQL, "")
        ' When no 'L' or 'T' rows exist, the method shows a message and returns before the DELETE,
        ' so existing dp rows stay as they were.
        If tRs.Rows.Count < 1 Then
            MsgBox("위탁검사 요양기관이 없습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
            tRs = Nothing
            Exit Sub
        End If

        ' Rows of both gubun values are removed before reinserting, so running the conversion
        ' again replaces rather than duplicates them; rows whose code is '00' are kept.
        RsSQL = " DELETE FROM dp "
        RsSQL += " WHERE dp_gubun IN ( '01', '04' ) "
        RsSQL += " AND dp_code <> '00' "
        My_EXECUTE(myCon, RsSQL, WSREC.DBDir)

        cnt = tRs.Rows.Count : i = 0

        For Each tR As DataRow In tRs.Rows
            Application.DoEvents()
            i += 1
            struSuorKey = tR.Item("suor_key") : struSuorGroup = Trim(tR.Item("suor_group") & "")

            ' Clearing here stops values from the previous row leaking into fields this pass does
            ' not set.
            dpR.Initialize()

            ' The query admits only 'L' and 'T', so Gubun is always set: 'L' becomes "01" and 'T'
            ' becomes "04".
            Select Case UCase(struSuorGroup)
                Case "L"
                    dpR.Gubun = "01"
                Case "T"
                    dpR.Gubun = "04"
            End Select

            ' Keys below 100 are zero-padded to two digits (7 becomes "07"); larger keys are
            ' stored as their plain number (123 becomes "123").
            If struSuorKey < 100 Then
                dpR.Code = Format(struSuorKey, "00")
            Else
                dpR.Code = struSuorKey
            End If
            dpR.Yoyangkiho = Trim(tR.Item("suor_id") & "")
            dpR.Myung = Trim(tR.Item("suor_name") & "")

            Select Case UCase(struSuorGroup)
                Case "L"
                    dpR.Chamgo = "00"
                Case "T"
                    ' For 'T' rows Chamgo comes from baseJumsuSeek applied to the third character
                    ' of Yoyangkiho; for an id shorter than three characters, Mid passes an empty
                    ' string.
                    dpR.Chamgo = baseJumsuSeek(Mid(dpR.Yoyangkiho, 3, 1))
            End Select

            dpTableInsert(dpR)

            With motherForm.barSub
                ' Progress is the share of rows done so far, e.g. i = 3 of cnt = 12 gives 25.
                .Value = CLng((i / cnt) * 100)
                .Text = .Value & " %"
            End With
        Next
        tRs = Nothing
        MsgBox("위탁검사요양기관 변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
    End Sub

    ''' <summary>
    ''' Dots become selR.replaceChar, and a leading "0" is swapped for replaceChar. A result that is
    ''' numeric and at most 8 characters long is zero-padded to 8 digits, e.g. "12345" gives
    ''' "00012345". Anything else is returned as built.
    ''' </summary>
    Private Function brainYscodeSeek(mommCode As String) As String
        Dim brainCode As String
        brainCode = Replace(mommCode, ".", selR.replaceChar)
        If HMid(brainCode, 1, 1, False) = "0" Then
            brainCode = selR.replaceChar & HMid(brainCode, 2, HLen(brainCode) - 1, False)
        End If
        If IsNumeric(brainCode) AndAlso Len(brainCode) <= 8 Then
            brainCode = Format(Val(brainCode), "00000000")
        Else
            brainCode = brainCode
        End If
        brainYscodeSeek = brainCode
    End Function

    ''' <summary>
    ''' Hang picks a two-character prefix and Mok, Yakgu or Susul picks a two-character suffix; the
    ''' result is their concatenation. A Hang that matches no case gives "". A matched Hang with an
    ''' unmatched Mok gives the prefix alone, e.g. Hang "3", Mok "4" gives "03".
    ''' </summary>
    Private Function brainHmcodeSeek(Hang As String, Mok As String, Yakgu As String, Susul As String, Connect As String) As String
        Dim brainCode, brainConnect As String
        brainCode = "" : brainConnect = ""
        Select Case Trim(Hang)
            Case "1"
                brainCode = "01"
                Select Case Trim(Mok)
                    Case "1"
                        brainConnect = "10"
                    Case "2"
                        brainConnect = "20"
                    Case "3"
                        brainConnect = "30"
                    Case "4"
                        brainConnect = "40"
                    Case "5"
                        ' Mok "5" under Hang "1" also overrides the prefix, giving "1540" instead
                        ' of "01..".
                        brainCode = "15"
                        brainConnect = "40"
                    Case "6"
                        brainConnect = "50"
                    Case "7"
                        brainConnect = "60"
                End Select
            Case "2"
                brainCode = "02"
                Select Case Trim(Mok)
                    Case "1"
                        brainConnect = "10"
                    Case "2"
                        brainConnect = "20"
                    Case "3"
                        brainConnect = "30"
                    Case "4"
                        brainConnect = "40"
                    Case "5"
                        brainConnect = "80"
                    Case "6"
                        brainConnect = "10"
                    Case "7"
                        brainConnect = "90"
                    Case "8"
                        brainConnect = "99"
                    Case "9"
                        brainConnect = "10"
                    Case "10"
                        brainConnect = "91"
                    Case "11"
                        brainConnect = "91"
                End Select
            Case "3"
                brainCode = "03"
                Select Case Trim(Mok)
                    Case "1"
                        brainConnect = "10"
                    Case "2"
                        brainConnect = "20"
                    Case "3"
                        brainConnect = "30"
                End Select
            Case "4"
                brainCode = "04"
                Select Case Trim(Mok)
                    Case "1"
                        brainConnect = "10"
                    Case "2"
                        brainConnect = "20"
                    Case "3"
                        brainConnect = "30"
                    Case "4"
                        brainConnect = "50"
                    Case "5"
                        brainConnect = "60"
                    Case "6"
                        ' The "08" is always overwritten by the Yakgu test just below, so Hang
                        ' "4", Mok "6" yields "0431" or "0430".
                        brainConnect = "08"
                        ' This is a string comparison, so "1", "2", "" and also "10" or "25" count
                        ' as less than "3".
                        If Trim(Yakgu) < "3" Then
                            brainConnect = "31"
                        Else
                            brainConnect = "30"
                        End If
                End Select
            Case "5"
                brainCode = "05"
                If Trim(Yakgu) < "3" Then
                    brainConnect = "11"
                Else
                    brainConnect = "10"
                End If
            Case "6"
                brainCode = "06"
                If Trim(Yakgu) < "3" Then
                    brainConnect = "11"
                Else
                    brainConnect = "10"
                End If
            Case "7"
                brainCode = "07"
                If Trim(Yakgu) < "3" Then
                    brainConnect = "11"
                Else
                    brainConnect = "10"
                End If
            Case "8"
                brainCode = "08"
                Select Case Trim(Mok)
                    Case "1"
                        ' Hang "8", Mok "1" gives "0820" only when Susul is "9", otherwise "0810".
                        If Trim(Susul) = "9" Then
                            brainConnect = "20"
                        Else
                            brainConnect = "10"
                        End If
                    Case "2"
                        brainConnect = "40"
                End Select
            Case "9"
                brainCode = "09"
                ' Hang "9" ignores Mok and always yields "0923".
                brainConnect = "23"
            Case "10"
                brainCode = "10"
                Select Case Trim(Mok)
                    Case "1"
                        brainConnect = "10"
                    Case "2"
                        brainConnect = "20"
                End Select
            ' Hangs from "21" to "24" map to fixed codes: "1110", "1210", "1410" and "1220".
            Case "21"
                brainCode = "11"
                brainConnect = "10"
            Case "22"
                brainCode = "12"
                brainConnect = "10"
            Case "23"
                brainCode = "14"
                brainConnect = "10"
            Case "24"
                brainCode = "12"
                brainConnect = "20"
        End Select
        brainHmcodeSeek = brainCode & brainConnect
    End Function

    ''' <summary>
    ''' Works like brainHmcodeSeek with a different table and no Yakgu or Susul checks. Any Hang
    ''' outside "1" to "5", including an empty one, gives "1570".
    ''' </summary>
    Private Function brainHmcodeSeekH(Hang As String, Mok As String, Yakgu As String, Susul As String) As String
        Dim brainCode, brainConnect As String
        brainCode = "" : brainConnect = ""
        Select Case Trim(Hang)
            Case "1"
                brainCode = "01"
                Select Case Trim(Mok)
                    Case "1"
                        brainConnect = "10"
                    Case "2"
                        brainConnect = "20"
                    Case "4"
                        brainConnect = "60"
                    Case "6"
                        brainConnect = "50"
                    Case "7"
                        brainConnect = "90"
                End Select
            Case "2"
                brainCode = "02"
                Select Case Trim(Mok)
                    Case "1"
                        brainConnect = "10"
                    Case "2"
                        brainConnect = "20"
                    Case "3"
                        brainConnect = "30"
                    Case "7"
                        brainConnect = "90"
                    Case "8"
                        brainConnect = "90"
                    Case "10"
                        brainConnect = "90"
                    Case "11"
                        ' Hang "2", Mok "11" returns an empty string, unlike the other Mok values
                        ' under Hang "2".
                        brainCode = ""
                        brainConnect = ""
                End Select
            Case "3"
                brainCode = "03"
                Select Case Trim(Mok)
                    Case "1"
                        brainConnect = "10"
                    Case "3"
                        brainConnect = "15"
                End Select
            Case "4"
                brainCode = "04"
                Select Case Trim(Mok)
                    Case "1"
                        brainConnect = "11"
                    Case "2"
                        brainConnect = "21"
                    Case "3"
                        brainConnect = "31"
                    Case "4"
                        brainConnect = "41"
                    Case "5"
                        brainConnect = "51"
                End Select
            Case "5"
                brainCode = "05"
                Select Case Trim(Mok)
                    Case "1"
                        brainConnect = "11"
                    Case "2"
                        brainConnect = "21"
                    Case "3"
                        brainConnect = "31"
                    Case "4"
                        brainConnect = "40"
                End Select
            Case Else
                brainCode = "15"
                brainConnect = "70"
        End Select
        brainHmcodeSeekH = brainCode & brainConnect
    End Function

    ''' <summary>
    ''' Returns boDanga when wdani has no row for Ycode dated on or before Ymd. Otherwise it reads
    ''' only the newest such row, because of the descending date order. Single quotes in the inputs
    ''' are doubled before they are placed in the SQL text.
    ''' </summary>
    Private Function ilbanDangaSeek(ByVal msCon As SqlConnection,
                                    ByVal Ycode As String,
                                    ByVal Ymd As String,
                                    ByVal Yakgu As String,
                                    ByVal boDanga As Double,
                                    Optional ByRef notJumsu As String = "") As Double
        Dim tRs As DataTable
        Dim RecSql As String
        Dim d1, d2, d3, scoreSet As Double
        RecSql = " SELECT * FROM wdani "
        RecSql = RecSql & " WHERE dani_momn = '" & Replace(Ycode & "", "'", "''") & "' "
        RecSql = RecSql & " AND dani_date <= '" & Replace(Ymd & "", "'", "''") & "' "
        RecSql = RecSql & " ORDER BY dani_date DESC "
        tRs = MSSQL_SELECT(msCon, RecSql, "")
        If tRs.Rows.Count < 1 Then
            scoreSet = boDanga
        Else
            d1 = tRs.Rows(0).Item("dani_danga") : d2 = tRs.Rows(0).Item("dani_point")
            d3 = tRs.Rows(0).Item("dani_h_danga")
            ' A zero dani_danga falls back to dani_h_danga when that is positive.
            If d1 = 0 And d3 > 0 Then
                d1 = d3
            End If
            ' For Yakgu "1" or "2" the point value is preferred. If it is zero and a price exists,
            ' the price is used and notJumsu is set to "1". Example: danga 0, h_danga 5000, point
            ' 0 gives 5000 with notJumsu "1". notJumsu is never cleared here, so the caller's
            ' earlier value survives otherwise.
            If Trim(Yakgu) = "1" Or Trim(Yakgu) = "2" Then
                scoreSet = d2
                If scoreSet = 0 And d1 > 0 Then
                    notJumsu = "1"
                    scoreSet = d1
                End If
            Else
                scoreSet = d1
            End If
        End If

        tRs = Nothing
        ilbanDangaSeek = scoreSet
    End Function

    ''' <summary>
    ''' Same lookup as ilbanDangaSeek but against wdanj, with no fallback price column. Example:
    ''' point 120, danga 3000 gives 120 for Yakgu "2" and 3000 for Yakgu "3".
    ''' </summary>
    Private Function jaboDangaSeek(ByVal msCon As SqlConnection,
                                   ByVal Ycode As String,
                                   ByVal Ymd As String,
                                   ByVal Yakgu As String,
                                   ByVal boDanga As Double,
                                   Optional ByRef notJumsu As String = "") As Double
        Dim tRs As DataTable
        Dim RecSql As String
        Dim d1, d2, scoreSet As Double
        RecSql = " SELECT * FROM wdanj "
        RecSql = RecSql & " WHERE danj_momn = '" & Replace(Ycode & "", "'", "''") & "' "
        RecSql = RecSql & " AND danj_date <= '" & Replace(Ymd & "", "'", "''") & "' "
        RecSql = RecSql & " ORDER BY danj_date DESC "
        tRs = MSSQL_SELECT(msCon, RecSql, "")
        If tRs.Rows.Count < 1 Then
            scoreSet = boDanga
        Else
            d1 = tRs.Rows(0).Item("danj_danga") : d2 = tRs.Rows(0).Item("danj_point")
            If Trim(Yakgu) = "1" Or Trim(Yakgu) = "2" Then
                scoreSet = d2
                ' A zero point with a positive price switches to the price and flags notJumsu as
                ' "1"; a zero point with a zero price returns 0.
                If scoreSet = 0 And d1 > 0 Then
                    notJumsu = "1"
                    scoreSet = d1
                End If
            Else
                scoreSet = d1
            End If
        End If

        tRs = Nothing
        jaboDangaSeek = scoreSet
    End Function

End Class
