Imports System.Data.SqlClient
Imports cspModCommon.modCommon
Imports GrapeCity.Spreadsheet
Imports cspModCommon
Imports cspCalculateStructure
Imports cspCalculateStructure.clsCalculateStructure
Imports milaVia.modOtherConversion
Imports cspModComRecord.modComRecord
Imports milaVia.modOtherStructure

Partial Public Class frmOtherType14
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Closes the coverage period that precedes oichR and fills the gap after it. First, when oichR
    ''' starts after the 1st of its month, the earlier ich row that ichTermCheck finds is ended the
    ''' day before oichR starts. Then, when oichR ends before LastDay, a new row is inserted from
    ''' the day after oichR ends to LastDay of the start month, unless such a row already exists or
    ''' the gap would begin after discharge.
    ''' </summary>
    Private Sub ichExistUpdate(itR As clsCalculateStructure.itRecord, oichR As clsCalculateStructure.ichRecord)
        Dim Rec As clsCalculateStructure.ichRecord = Nothing
        Rec = New clsCalculateStructure.ichRecord

        Dim SaveSTR As String = ""
        Dim SaveETR As String = ""
        Dim SaveTHR As Double = 0.0
        Dim query As String

        ' LastDay is used as the two-character day of the month that ends the gap period, and it
        ' is built from oichR.Startymd's year and month.
        Dim LastDay As String = NalsuGaesan2(Val(Microsoft.VisualBasic.Left(oichR.Startymd, 4)), Val(Mid(oichR.Startymd, 5, 2)))

        ' This is a string comparison of the two-digit day, so any day "02" to "31" passes and a
        ' start on the 1st leaves earlier rows alone.
        If Mid(oichR.Startymd, 7, 2) > "01" Then
            SaveTHR = ichTermCheck(oichR.Chart, oichR.Ibymd, oichR.Yuhyung, oichR.Startymd, oichR.Jabo, False)
            ' A positive result is used as the ch_auto key of the row to close. Zero means nothing
            ' is updated.
            If SaveTHR > 0 Then
                ' Val turns "20240315" into 20240315, the "0000-00-00" mask makes "2024-03-15",
                ' and subtracting one day gives "20240314".
                SaveETR = Format(DateAdd("d", -1, Format(Val(oichR.Startymd), "0000-00-00")), "yyyyMMdd")
                query = " UPDATE ich SET "
                query = query & " ch_gubun = '1', "
                query = query & " ch_endymd = '" & SaveETR & "' "
                query = query & " WHERE ch_auto = " & SaveTHR & " "
                My_EXECUTE(myCon, query, WSREC.DBDir)
            End If
        End If

        If Trim(oichR.Endymd) <> "" Then
            ' Both sides are two-digit day strings, so an end on day "10" against "31" leaves a
            ' gap to fill, while an end on LastDay itself does not.
            If Mid(oichR.Endymd, 7, 2) < LastDay Then
                SaveSTR = Format(DateAdd("d", 1, Format(Val(oichR.Endymd), "0000-00-00")), "yyyyMMdd")
                ' The gap always ends in oichR's start month, not the month of Endymd.
                SaveETR = Microsoft.VisualBasic.Left(oichR.Startymd, 6) & LastDay
                ' This skips the insert when discharge falls in the same month and the gap would
                ' start after it. For example, with Endymd 20240310 and Teymd 20240305, SaveSTR is
                ' 20240311, which is later than 20240305, so nothing is written.
                If Not ((Trim(itR.Teymd) <> "" AndAlso Microsoft.VisualBasic.Left(SaveETR, 6) = Microsoft.VisualBasic.Left(itR.Teymd, 6)) And Trim(SaveSTR) > Trim(itR.Teymd)) Then
                    SaveTHR = ichTermCheck(oichR.Chart, oichR.Ibymd, oichR.Yuhyung, SaveSTR, oichR.Jabo, True)
                    ' The row is inserted only when ichTermCheck finds nothing already covering
                    ' SaveSTR, so running this twice does not duplicate the gap row.
                    If SaveTHR = 0 Then
                        Rec.Initialize()
                        Rec.itAuto = oichR.itAuto
                        Rec.Chart = oichR.Chart
                        Rec.Ibymd = oichR.Ibymd
                        Rec.Saup = oichR.Saup
                        Rec.Yuhyung = oichR.Yuhyung
                        Rec.Etc2 = oichR.Etc2
                        Rec.Startymd = SaveSTR
                        Rec.Endymd = SaveETR
                        Rec.Kwamok = oichR.Kwamok
                        Rec.Gubun = "1"
                        ' A gap ending exactly on the discharge date is marked "2" and is the only
                        ' case that carries the discharge time.
                        If Trim(Rec.Endymd) = Trim(itR.Teymd) Then Rec.Gubun = "2"
                        Rec.TeTime = ""
                        If Trim(Rec.Gubun) = "2" Then
                            Rec.TeTime = itR.TeTime
                        End If
                        Rec.Jabo = oichR.Jabo
                        Rec.Etc4 = "1"
                        Rec.Etc5 = "0"
                        Rec.inUser = oichR.inUser

                        ichTableInsert(Rec)
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns the day before the earliest later period for the same chart, admission date, type
    ''' and jabo value. It returns an empty string when no later period exists. For example, a next
    ''' start of "20240401" gives "20240331".
    ''' </summary>
    Private Function nextTermCheck(Chart As String, Ibymd As String, Yuhyung As String, Startymd As String, Jabo As String) As String
        Dim Dt As DataTable
        Dim query As String

        Dim SaveTHR As String = ""

        query = " SELECT * FROM ich "
        query = query & " WHERE ch_chart = '" & Chart & "' "
        query = query & " AND ch_ibymd = '" & Ibymd & "' "
        query = query & " AND ch_yuhyung = '" & Yuhyung & "' "
        query = query & " AND ch_jabo = '" & Jabo & "' "
        ' Eight-digit dates compare correctly as strings, so ">" here means strictly later.
        query = query & " AND ch_startymd > '" & Startymd & "' "
        query = query & " ORDER BY ch_startymd ASC "
        Dt = My_SELECT(myCon, query, WSREC.DBDir)

        If Dt.Rows.Count < 1 Then
            nextTermCheck = ""
        Else
            SaveTHR = Trim(Dt.Rows(0)("ch_startymd") & "")
            nextTermCheck = Format(DateAdd("d", -1, Format(Val(SaveTHR), "0000-00-00")), "yyyyMMdd")
        End If
    End Function
    ''' <summary>
    ''' Rebuilds dp from SQL Server bs_req_hosp, ordered by cnt, with one dpTableInsert per source
    ''' row and a progress update after each one. It shows a message and writes nothing when the
    ''' source table is empty.
    ''' </summary>
    Private Sub sutakConv(msCon As SqlClient.SqlConnection)
        Dim Dt As DataTable
        Dim query As String

        Dim DtCount As Integer
        Dim DtI As Integer
        Dim Rec As dpRecord = Nothing
        Rec = New dpRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' The dp table is created before reading, so the empty-source exit happens after the table
        ' has already been created.
        TableCreate(myCon, "", WSREC.DBDir, "dp")

        query = " SELECT * FROM bs_req_hosp "
        query = query & " ORDER BY cnt ASC "
        Dt = MSSQL_SELECT(msCon, query, "")

        If Dt.Rows.Count < 1 Then
            MsgBox("위탁검사 요양기관이 없습니다.!!", vbInformation, "예 제 회 사 (주)")
            Dt = Nothing
            Exit Sub
        End If

        DtCount = Dt.Rows.Count
        DtI = 0

        For Each D1Row As DataRow In Dt.Rows
            Application.DoEvents()
            DtI = DtI + 1

            ' cnt is assumed to be a non-null number because it is converted directly to Integer.
            Dim Hid As Integer = D1Row("cnt")
            Dim gubun As String = Trim(D1Row("reqgb") & "")
            Dim kind As String = Trim(D1Row("hkind") & "")

            ' The record is cleared for every row so values from the previous institution do not
            ' carry over. A reqgb other than "0" or "1" still reaches dpTableInsert with no fields
            ' set by this loop.
            Rec.Initialize()

            Select Case Trim(gubun)
                Case "0"
                    Rec.Gubun = "04"
                    ' Format pads to at least two digits: 5 becomes "05", while 123 stays "123".
                    Rec.Code = Format(Hid, "00")
                    Rec.Yoyangkiho = Trim(D1Row("hgiho") & "")
                    Rec.Myung = Trim(D1Row("hname") & "")
                    ' A hkind outside "1" to "4" leaves Chamgo as Initialize left it.
                    Select Case Trim(kind)
                        Case "1"
                            Rec.Chamgo = "3022304545"
                        Case "2"
                            Rec.Chamgo = "2518253737"
                        Case "3"
                            Rec.Chamgo = "2015202121"
                        Case "4"
                            Rec.Chamgo = "1511151515"
                    End Select
                Case "1"
                    Rec.Gubun = "01"
                    Rec.Code = Format(Hid, "00")
                    Rec.Yoyangkiho = Trim(D1Row("hgiho") & "")
                    Rec.Myung = Trim(D1Row("hname") & "")
                    Rec.Chamgo = "00"
            End Select

            dpTableInsert(Rec)
            With motherForm.barSub
                ' DtCount is at least 1 because the empty result exited above. CLng rounds, so row
                ' 1 of 3 shows 33.
                .Value = CLng((DtI / DtCount) * 100)
                .Text = .Value & " %"
            End With
        Next

        Dt = Nothing

        MsgBox("위탁검사요양기관 변환이 완료되었습니다.!!!", vbInformation, "예 제 회 사 (주)")

    End Sub

    ''' <summary>
    ''' A numeric code of up to eight characters is zero-padded to eight digits, so "123" becomes
    ''' "00000123". Longer or non-numeric codes are only trimmed.
    ''' </summary>
    Private Function muCodeMake(muCode As String) As String
        If IsNumeric(Trim(muCode)) AndAlso Len(Trim(muCode)) <= 8 Then
            muCodeMake = Format(Val(Trim(muCode)), "00000000")
        Else
            muCodeMake = Trim(muCode)
        End If
    End Function


    ''' <summary>
    ''' Maps a source category code to a four-digit code. Many categories split on Yakgu, and every
    ''' branch assigns a value.
    ''' </summary>
    Private Function muHmcodeSeek(구분코드 As String, 특정코드 As String, Yakgu As String) As String
        muHmcodeSeek = ""
        ' The code is uppercased but not trimmed, so "a1" matches "A1" while " 11" falls through
        ' to Case Else.
        Select Case UCase(구분코드)
            Case "11"
                muHmcodeSeek = "0110"
            Case "12"
                muHmcodeSeek = "0120"
            Case "13"
                muHmcodeSeek = "0131"
            Case "14"
                muHmcodeSeek = "0130"
            Case "15", "16"
                muHmcodeSeek = "0160"

                '2
            Case "21"
                muHmcodeSeek = "0210"
            Case "22"
                muHmcodeSeek = "0220"
            Case "23"
                muHmcodeSeek = "0230"
            Case "24"
                muHmcodeSeek = "0240"
            Case "25"
                muHmcodeSeek = "0260"
            Case "26"
                muHmcodeSeek = "0280"

                '3
            Case "31"
                muHmcodeSeek = "0310"
            Case "32"
                muHmcodeSeek = "0320"
            Case "33"
                muHmcodeSeek = "0330"

                '4
            Case "41"
                muHmcodeSeek = "0410"
            Case "42"
                muHmcodeSeek = "0420"
            Case "43"
                ' Category 43 is the only one that also depends on 특정코드. An unlisted 특정코드 gives
                ' "0450", the same value as 44 and 45.
                Select Case Trim(특정코드)
                    Case "01"
                        muHmcodeSeek = "0430"
                    Case "05"
                        muHmcodeSeek = "0431"
                    Case "10"
                        muHmcodeSeek = "0432"
                    Case Else
                        muHmcodeSeek = "0450"
                End Select
            Case "44", "45"
                muHmcodeSeek = "0450"

                '5
            Case "51"
                ' Yakgu is compared as a string: "3" counts as above "2", but "10" and an empty
                ' value do not, so both of those take the second code.
                If Trim(Yakgu) > "2" Then
                    muHmcodeSeek = "0510"
                Else
                    muHmcodeSeek = "0511"
                End If
                '6
            Case "61"
                If Trim(Yakgu) > "2" Then
                    muHmcodeSeek = "0610"
                Else
                    muHmcodeSeek = "0611"
                End If
                '7
            Case "71"
                If Trim(Yakgu) > "2" Then
                    muHmcodeSeek = "0710"
                Else
                    muHmcodeSeek = "0711"
                End If
                '8
            Case "81"
                If Trim(Yakgu) > "2" Then
                    muHmcodeSeek = "0810"
                Else
                    muHmcodeSeek = "0811"
                End If
            Case "82"
                If Trim(Yakgu) > "2" Then
                    muHmcodeSeek = "0820"
                Else
                    muHmcodeSeek = "0821"
                End If
            Case "83"
                If Trim(Yakgu) > "2" Then
                    muHmcodeSeek = "0840"
                Else
                    muHmcodeSeek = "0841"
                End If
                '9
            Case "91"
                If Trim(Yakgu) > "2" Then
                    muHmcodeSeek = "0910"
                Else
                    muHmcodeSeek = "0911"
                End If
            Case "92"
                ' With Yakgu above "2", category 92 gives "0910", the same value as category 91.
                If Trim(Yakgu) > "2" Then
                    muHmcodeSeek = "0910"
                Else
                    muHmcodeSeek = "0923"
                End If

            Case "99"
                If Trim(Yakgu) > "2" Then
                    muHmcodeSeek = "1570"
                Else
                    muHmcodeSeek = "1580"
                End If

            Case "A1"
                If Trim(Yakgu) > "2" Then
                    muHmcodeSeek = "1010"
                Else
                    muHmcodeSeek = "1011"
                End If
            Case "A2"
                If Trim(Yakgu) > "2" Then
                    muHmcodeSeek = "1020"
                Else
                    muHmcodeSeek = "1021"
                End If
            Case "C1"
                If Trim(Yakgu) > "2" Then
                    muHmcodeSeek = "1110"
                Else
                    muHmcodeSeek = "1111"
                End If
            Case "L0"
                muHmcodeSeek = "1410"
            Case "L1"
                muHmcodeSeek = "0122"
            Case "L2"
                muHmcodeSeek = "0123"
            Case "M1"
                If Trim(Yakgu) > "2" Then
                    muHmcodeSeek = "1210"
                Else
                    muHmcodeSeek = "1211"
                End If
            Case "P1"
                If Trim(Yakgu) > "2" Then
                    muHmcodeSeek = "1220"
                Else
                    muHmcodeSeek = "1221"
                End If
            Case "T1"
                muHmcodeSeek = "1570"

            Case "X0"
                muHmcodeSeek = "0295"
            Case "X1"
                muHmcodeSeek = "0290"
            Case "X2"
                If Trim(Yakgu) > "2" Then
                    muHmcodeSeek = "1570"
                Else
                    muHmcodeSeek = "1580"
                End If
            Case "X3"
                muHmcodeSeek = "1530"
            Case "X4"
                muHmcodeSeek = "1540"
            Case "X5"
                muHmcodeSeek = "1570"
            Case "X6"
                muHmcodeSeek = "0930"
            Case "X7"
                muHmcodeSeek = "1011"
            Case "X8"
                muHmcodeSeek = "0511"

            Case "Z1"
                muHmcodeSeek = "0829"

            ' Unknown categories share the result of "99" and "X2": "1570" for Yakgu above "2" and
            ' "1580" otherwise.
            Case Else
                If Trim(Yakgu) > "2" Then
                    muHmcodeSeek = "1570"
                Else
                    muHmcodeSeek = "1580"
                End If
        End Select

    End Function

End Class
