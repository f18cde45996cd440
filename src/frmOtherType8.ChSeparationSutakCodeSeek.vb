' Converts insurance-claim periods and related reference data into the target database.
' chSeparation splits one ichRecord into one row per calendar month. ichExistUpdate fits a record
' between its neighbours: it closes the earlier period the day before the record starts, and it
' adds a filler period after the record ends. ichTermCheck is the lookup both rely on, and both
' write through ichTableInsert or My_EXECUTE on myCon. sutakConv reloads code group '01' of the dp
' table from an SQL Server source. neoYscodeSeek and neoHmcodeSeek are pure code-mapping helpers.
Option Strict Off
Option Explicit On

Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports System.Data.SqlClient
Imports milaVia.modOtherConversion



Partial Public Class frmOtherType8
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "변환작업 프로시져"


    '//보험청구 정보 완전일반화(입퇴원일 관계)
    Private Sub chSeparation(ByVal itR As itRecord, ByVal oichR As ichRecord)
        Dim chR As ichRecord = Nothing
        ' The start date is yyyyMMdd text, so Left(…, 6) gives the yyyyMM month key that drives
        ' the loop below.
        Dim tmpDate As String = oichR.Startymd
        Dim ichEndymd As String = oichR.Endymd

        ' An open-ended record (blank end date) is treated as running through today, so the split
        ' continues up to the current month.
        If Trim(ichEndymd) = "" Then
            ichEndymd = Format(Now, "yyyyMMdd")
        End If

        '//운영기간의 마지막 월이 현재 Loop로 도달할때 까지 buntan 1건을 월단위로 분할
        Dim tmpMonth As String = Microsoft.VisualBasic.Left(tmpDate, 6)
        ' Fixed-width yyyyMM strings compare correctly as text, so this string comparison walks
        ' the months in order. Example: start 20240115 and end 20240310 give three iterations:
        ' 202401, 202402 and 202403.
        Do While Trim(tmpMonth) <= Microsoft.VisualBasic.Left(ichEndymd, 6)
            Dim tmpYear As Integer = CInt(Microsoft.VisualBasic.Left(tmpMonth, 4))
            Dim tmpMonthValue As Integer = CInt(Mid(tmpMonth, 5, 2))

            Dim chStartymd As String
            Dim chEndymd As String
            Dim chGubun As String

            ' There are three cases. The first month keeps the real start day. The last month
            ' starts on the 1st and ends at the discharge data taken from itR. Every month in
            ' between runs from the 1st to the day suffix NalsuGaesan2 returns.
            If Trim(tmpMonth) = Microsoft.VisualBasic.Left(tmpDate, 6) Then
                chStartymd = tmpDate
                ' When the first month is also the last month, only one row is written. It carries
                ' itR's discharge date and Gubun, or Gubun "0" with a blank end date when
                ' itR.Teymd is blank.
                If Trim(tmpMonth) = Microsoft.VisualBasic.Left(ichEndymd, 6) Then
                    If Trim(itR.Teymd) = "" Then
                        chGubun = "0"
                        chEndymd = ""
                    Else
                        chGubun = itR.Gubun
                        chEndymd = itR.Teymd
                    End If
                Else
                    ' A month that is not the last one is closed with Gubun "1". Its end date is
                    ' the month key plus the two-character day from NalsuGaesan2.
                    chEndymd = tmpMonth & NalsuGaesan2(tmpYear, tmpMonthValue)
                    chGubun = "1"
                End If
            ElseIf Trim(tmpMonth) = Microsoft.VisualBasic.Left(ichEndymd, 6) Then
                ' For the final month of the earlier example, this produces start 20240301, and
                ' the end date and Gubun come from itR.
                chStartymd = tmpMonth & "01"
                If Trim(itR.Teymd) = "" Then
                    chGubun = "0"
                    chEndymd = ""
                Else
                    chGubun = itR.Gubun
                    chEndymd = itR.Teymd
                End If
            Else
                chStartymd = tmpMonth & "01"
                chEndymd = tmpMonth & NalsuGaesan2(tmpYear, tmpMonthValue)
                chGubun = "1"
            End If
            ' Each monthly row starts from a freshly initialised record. Only the listed fields
            ' are copied from oichR, and the dates and Gubun come from the case analysis above.
            chR.Initialize()

            chR.itAuto = oichR.itAuto
            chR.Chart = oichR.Chart
            chR.Ibymd = oichR.Ibymd
            chR.Saup = oichR.Saup
            chR.Yuhyung = oichR.Yuhyung
            chR.Etc2 = oichR.Etc2
            chR.Startymd = chStartymd
            chR.Endymd = chEndymd
            chR.Kwamok = oichR.Kwamok
            chR.Gubun = chGubun
            chR.TeTime = ""
            ' TeTime is kept only for rows whose Gubun is "2"; it stays blank for every other row.
            If Trim(chR.Gubun) = "2" Then
                chR.TeTime = oichR.TeTime
            End If
            chR.Jabo = oichR.Jabo
            chR.Etc4 = oichR.Etc4
            chR.Etc5 = oichR.Etc5
            chR.inUser = oichR.inUser
            ichTableInsert(chR)

            ' Advances the month key with a year rollover. For example, 202412 becomes 202501.
            tmpMonthValue += 1
            If tmpMonthValue > 12 Then
                tmpYear += 1
                tmpMonthValue = 1
            End If

            tmpMonth = Format(tmpYear, "0000") & Format(tmpMonthValue, "00")
        Loop

    End Sub

    ''' <summary>
    ''' Returns the ch_auto of the most recent ich row for the same chart, admission date, Yuhyung
    ''' and Jabo. By default it matches rows that start strictly before Startymd; with onEqual it
    ''' matches rows that start exactly on Startymd. Rows whose ch_etc4 is '3' are ignored. It
    ''' returns 0 when nothing matches.
    ''' </summary>
    Private Function ichTermCheck(ByVal Chart As String, ByVal Ibymd As String, ByVal Yuhyung As String, ByVal Startymd As String, ByVal Jabo As String, Optional ByVal onEqual As Boolean = False) As Double
        Dim tmpDt As DataTable = Nothing
        Dim tmpQuery As String = " SELECT * FROM ich "
        ' Single quotes are doubled in every value before it is embedded in the SQL text.
        tmpQuery &= " WHERE ch_chart = '" & Replace(Chart, "'", "''") & "' "
        tmpQuery &= " AND ch_ibymd = '" & Replace(Ibymd, "'", "''") & "' "
        tmpQuery &= " AND ch_yuhyung = '" & Replace(Yuhyung, "'", "''") & "' "
        tmpQuery &= " AND ch_jabo = '" & Replace(Jabo, "'", "''") & "' "
        If onEqual = True Then
            tmpQuery &= " AND ch_startymd = '" & Replace(Startymd, "'", "''") & "' "
        Else
            tmpQuery &= " AND ch_startymd < '" & Replace(Startymd, "'", "''") & "' "
        End If
        tmpQuery &= " AND ch_etc4 <> '3' "
        ' The newest start date sorts first, so Rows(0) is the closest earlier period.
        tmpQuery &= " ORDER BY ch_startymd DESC "
        tmpDt = My_SELECT(myCon, tmpQuery, WSREC.DBDir)
        If tmpDt.Rows.Count < 1 Then
            Return 0
        Else
            Return CDbl(tmpDt.Rows(0).Item("ch_auto"))
        End If
    End Function

    Private Sub ichExistUpdate(ByVal itR As itRecord, ByVal oichR As ichRecord)
        Dim chR As ichRecord = Nothing
        Dim chEndymd As String = ""
        Dim chStartymd As String = ""
        Dim chAutoValue As Double = 0
        Dim tmpQuery As String

        ' uplymd is the day suffix NalsuGaesan2 gives for the start date's year and month. The
        ' code below uses it as the closing day of that month.
        Dim uplymd As String = NalsuGaesan2(CInt(Val(Microsoft.VisualBasic.Left(oichR.Startymd, 4))), CInt(Val(Mid(oichR.Startymd, 5, 2))))

        ' Only a record that starts after the 1st can leave an earlier period open. That period is
        ' found and closed here.
        If Mid(oichR.Startymd, 7, 2) > "01" Then
            chAutoValue = ichTermCheck(oichR.Chart, oichR.Ibymd, oichR.Yuhyung, oichR.Startymd, oichR.Jabo)
            If chAutoValue > 0 Then
                ' Format(Val(…), "0000-00-00") turns yyyyMMdd into a date string so that DateAdd
                ' can step back one day. For example, 20240315 gives the end date 20240314, and
                ' the earlier row is marked Gubun '1'.
                chEndymd = Format(DateAdd("d", -1, Format(Val(oichR.Startymd), "0000-00-00")), "yyyyMMdd")
                tmpQuery = " UPDATE ich SET "
                tmpQuery &= " ch_gubun = '1', "
                tmpQuery &= " ch_endymd = '" & chEndymd & "' "
                tmpQuery &= " WHERE ch_auto = " & CStr(chAutoValue) & " "
                My_EXECUTE(myCon, tmpQuery, WSREC.DBDir)
            End If
        End If

        If Trim(oichR.Endymd) <> "" Then
            ' The day part of the end date is compared as text with uplymd. A filler period is
            ' needed only when the record stops before that closing day.
            If Mid(oichR.Endymd, 7, 2) < uplymd Then
                ' The filler starts the day after the record ends and runs to the closing day of
                ' the start's month. For example, an end date of 20240320 gives a start of
                ' 20240321.
                chStartymd = Format(DateAdd("d", 1, Format(Val(oichR.Endymd), "0000-00-00")), "yyyyMMdd")
                chEndymd = Microsoft.VisualBasic.Left(oichR.Startymd, 6) & uplymd
                ' Nothing is inserted when the discharge date falls in the filler's month and the
                ' filler would start after discharge.
                If (Trim(itR.Teymd) <> "") And (Microsoft.VisualBasic.Left(chEndymd, 6) = Microsoft.VisualBasic.Left(itR.Teymd, 6)) And (Trim(chStartymd) > Trim(itR.Teymd)) Then
                Else
                    ' The onEqual lookup stops a second filler from being inserted when a row with
                    ' the same start date already exists.
                    chAutoValue = ichTermCheck(oichR.Chart, oichR.Ibymd, oichR.Yuhyung, chStartymd, oichR.Jabo, True)
                    If chAutoValue = 0 Then
                        chR.Initialize()

                        '//20091215 수정(자동번호 복사되지 않도록 수정)
                        chR.itAuto = oichR.itAuto
                        chR.Chart = oichR.Chart
                        chR.Ibymd = oichR.Ibymd
                        chR.Saup = oichR.Saup
                        chR.Yuhyung = oichR.Yuhyung
                        chR.Etc2 = oichR.Etc2
                        chR.Startymd = chStartymd
                        chR.Endymd = chEndymd
                        chR.Kwamok = oichR.Kwamok
                        chR.Gubun = "1"
                        ' When the filler ends exactly on the discharge date, it takes Gubun "2"
                        ' and copies itR's discharge time.
                        If Trim(chR.Endymd) = Trim(itR.Teymd) Then
                            chR.Gubun = "2"
                        End If
                        chR.TeTime = ""
                        If Trim(chR.Gubun) = "2" Then
                            chR.TeTime = itR.TeTime
                        End If
                        chR.Jabo = oichR.Jabo
                        ' Fillers are always written with Etc4 "1" and Etc5 "0", whatever values
                        ' oichR holds.
                        chR.Etc4 = "1"
                        chR.Etc5 = "0"
                        chR.inUser = oichR.inUser

                        ichTableInsert(chR)
                    End If
                End If
            End If
        End If
    End Sub
#End Region

    '//01.수탁 요양기관 변환
    Private Sub sutakConv(ByVal msCon As SqlConnection)
        Dim msDT As DataTable
        Dim msQuery As String
        Dim msRowCount As Integer, msCount As Integer
        Dim dpR As modOtherStructure.dpRecord = Nothing
        Dim tmpCode As Integer = 0
        ' Resets the parent form's progress bar and status labels before the conversion starts.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        '//임시테이블 맹그러...
        TableCreate(myCon, "", WSREC.DBDir, "dp")

        msQuery = " SELECT * FROM ss_수탁기관 "
        msQuery &= " ORDER BY 수탁ID ASC "
        msDT = MSSQL_SELECT(msCon, msQuery, "")
        ' An empty source ends the method before the DELETE below runs, so the existing dp rows
        ' stay untouched.
        If msDT.Rows.Count < 1 Then
            MsgBox("위탁검사 요양기관이 없습니다.!!", MsgBoxStyle.Information, "한 빛 시 스 템 (주)")
            msDT = Nothing
            Exit Sub
        End If

        ' Clears group '01' of the dp table but keeps its '00' row, so each run rebuilds the group
        ' from the source without duplicates.
        msQuery = " DELETE FROM dp "
        msQuery &= " WHERE dp_gubun IN ( '01' ) "
        msQuery &= " AND dp_code <> '00' "
        My_EXECUTE(myCon, msQuery, WSREC.DBDir)

        msRowCount = msDT.Rows.Count
        msCount = 0
        For Each tmpDr As DataRow In msDT.Rows
            ' DoEvents keeps the form responsive and lets the progress bar repaint during the
            ' loop.
            Application.DoEvents()
            msCount += 1

            tmpCode = CInt(tmpDr.Item("수탁ID"))
            dpR.Initialize()
            dpR.Gubun = "01"
            ' IDs below 100 are padded to two digits and larger ones are kept as they are. For
            ' example, 5 becomes "05" and 150 stays "150".
            If tmpCode < 100 Then
                dpR.Code = Format(tmpCode, "00")
            Else
                dpR.Code = CStr(tmpCode)
            End If
            ' Appending "" turns a DBNull column into an empty string before Trim.
            dpR.Yoyangkiho = Trim(tmpDr.Item("수탁코드") & "")
            dpR.Myung = Trim(tmpDr.Item("수탁명칭") & "")
            dpR.Chamgo = "00"
            dpTableInsert(dpR)

            With motherForm.barSub
                ' The percentage is rounded by CLng. For example, row 3 of 8 gives 37.5, which
                ' becomes 38.
                .Value = CLng((msCount / msRowCount) * 100)
                .Text = .Value & " %"
            End With
        Next
        msDT = Nothing
        MsgBox("위탁검사요양기관 변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "한 빛 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Replaces "." with selR.replaceChar. If the result is numeric and at most 8 characters long,
    ''' it is zero-padded to 8 digits, so "1234" becomes "00001234". Any other value is returned
    ''' after the replacement only.
    ''' </summary>
    Private Function neoYscodeSeek(mommCode As String) As String
        Dim tmpCode As String
        tmpCode = Replace(mommCode, ".", selR.replaceChar)
        If IsNumeric(tmpCode) = True Then
            If Len(tmpCode) <= 8 Then
                tmpCode = Format(Val(tmpCode), "00000000")
            End If
        End If
        Return tmpCode
    End Function

    ''' <summary>
    ''' Maps a code to a four-character code: a group from its first two characters, plus a subcode
    ''' from characters 3–4, Yakgu or 특정코드. Unmatched groups return "", and unmatched subcodes
    ''' return only the group. For example, "0107" gives "01".
    ''' </summary>
    Private Function neoHmcodeSeek(ByVal neoHmCode As String, ByVal Yakgu As String, ByVal 특정코드 As String) As String
        Dim tmpCode1 As String = ""
        Dim tmpCode2 As String = ""
        ' The prefix is upper-cased, so "ll", "ss", "tt", "xx" and "zz" match the letter cases
        ' below.
        Select Case UCase(Microsoft.VisualBasic.Left(neoHmCode, 2))
            Case "01"
                tmpCode1 = "01"
                Select Case Mid(neoHmCode, 3, 2)
                    Case "01"
                        tmpCode2 = "10"
                    Case "02"
                        tmpCode2 = "20"
                    Case "03", "04"
                        tmpCode2 = "30"
                    Case "05"
                        tmpCode2 = "50"
                    Case "06"
                        tmpCode2 = "60"
                End Select
            Case "02"
                tmpCode1 = "02"
                Select Case Mid(neoHmCode, 3, 2)
                    Case "01"
                        tmpCode2 = "10"
                    Case "02"
                        tmpCode2 = "20"
                    Case "03"
                        tmpCode2 = "30"
                    Case "04"
                        tmpCode2 = "40"
                    Case "05"
                        tmpCode2 = "60"
                    Case "10"
                        tmpCode2 = "90"
                    Case "11"
                        tmpCode2 = "95"
                    Case "99"
                        tmpCode2 = "99"
                End Select
            Case "03"
                tmpCode1 = "03"
                Select Case Mid(neoHmCode, 3, 2)
                    Case "01"
                        tmpCode2 = "10"
                    Case "02"
                        tmpCode2 = "20"
                    Case "03"
                        tmpCode2 = "30"
                    Case "99"
                        tmpCode2 = "99"
                End Select
            Case "04"
                tmpCode1 = "04"
                Select Case Mid(neoHmCode, 3, 2)
                    Case "01"
                        tmpCode2 = "10"
                    Case "02"
                        ' A 특정코드 of "SD" in any letter case selects "40"; every other value
                        ' selects "20".
                        If UCase(특정코드) = "SD" Then
                            tmpCode2 = "40"
                        Else
                            tmpCode2 = "20"
                        End If
                    Case "03"
                        ' Example: "0403" with 특정코드 "05" returns "0431". When 특정코드 matches none of
                        ' the listed values, the result falls back to the Yakgu test.
                        Select Case Trim(특정코드)
                            Case "01"
                                tmpCode2 = "30"
                            Case "05"
                                tmpCode2 = "31"
                            Case "10"
                                tmpCode2 = "32"
                            Case Else
                                ' Yakgu is compared as text, so "1", "2", "" and also "10" count
                                ' as below "3".
                                If Trim(Yakgu) < "3" Then
                                    tmpCode2 = "41"
                                Else
                                    tmpCode2 = "50"
                                End If
                        End Select
                    Case "04"
                        If Trim(Yakgu) < "3" Then
                            tmpCode2 = "41"
                        Else
                            tmpCode2 = "50"
                        End If
                    Case "06"
                        tmpCode2 = "08"
                        ' The Yakgu test always decides the subcode for "0406": "31" below "3" and
                        ' "30" otherwise.
                        If Trim(Yakgu) < "3" Then
                            tmpCode2 = "31"
                        Else
                            tmpCode2 = "30"
                        End If
                End Select
            Case "05"
                tmpCode1 = "05"
                If Trim(Yakgu) < "3" Then
                    tmpCode2 = "11"
                Else
                    tmpCode2 = "10"
                End If
            Case "06"
                tmpCode1 = "06"
                If Trim(Yakgu) < "3" Then
                    tmpCode2 = "11"
                Else
                    tmpCode2 = "10"
                End If
            Case "07"
                tmpCode1 = "07"
                If Trim(Yakgu) < "3" Then
                    tmpCode2 = "11"
                Else
                    tmpCode2 = "10"
                End If
            Case "08"
                tmpCode1 = "08"
                Select Case Mid(neoHmCode, 3, 2)
                    Case "01"
                        If Trim(Yakgu) < "3" Then
                            tmpCode2 = "21"
                        Else
                            tmpCode2 = "20"
                        End If
                    Case "03"
                        If Trim(Yakgu) < "3" Then
                            tmpCode2 = "41"
                        Else
                            tmpCode2 = "40"
                        End If
                End Select
            Case "09"
                tmpCode1 = "09"
                tmpCode2 = "23"
            Case "10"
                tmpCode1 = "10"
                Select Case Mid(neoHmCode, 3, 2)
                    Case "01"
                        If Trim(Yakgu) < "3" Then
                            tmpCode2 = "11"
                        Else
                            tmpCode2 = "10"
                        End If
                    Case "02"
                        If Trim(Yakgu) < "3" Then
                            tmpCode2 = "21"
                        Else
                            tmpCode2 = "20"
                        End If
                End Select
            ' The letter prefixes map to different numeric groups. For example, "LL" gives "1410"
            ' whatever its remaining characters are.
            Case "LL"
                tmpCode1 = "14"
                tmpCode2 = "10"
            Case "SS"
                ' For "SS", the group itself depends on characters 3–4. Any value other than "01"
                ' or "02" leaves both parts empty, so "" is returned.
                Select Case Mid(neoHmCode, 3, 2)
                    Case "01"
                        tmpCode1 = "11"
                        If Trim(Yakgu) < "3" Then
                            tmpCode2 = "11"
                        Else
                            tmpCode2 = "10"
                        End If
                    Case "02"
                        tmpCode1 = "12"
                        If Trim(Yakgu) < "3" Then
                            tmpCode2 = "11"
                        Else
                            tmpCode2 = "10"
                        End If
                End Select
            Case "TT"
                tmpCode1 = "09"
                tmpCode2 = "30"
            Case "XX"
                tmpCode1 = "02"
                tmpCode2 = "11"
            Case "ZZ"
                tmpCode1 = "15"
                tmpCode2 = "70"
        End Select
        Return tmpCode1 & tmpCode2
    End Function

End Class
