' Converts one admission row into local records: an admission record (it), one or more care-period
' records (ich) and room/doctor history records (bsh). itConvOne builds and inserts the admission
' record first, then the first care period. It calls chSeparation to split stays that cross months
' or are still open. For hosGubun "2" it adds a care period per checklist row and runs
' ichExistUpdate after each, which uses ichTermCheck to find existing periods to close or fill.
' itR.Auto is read only after itTableInsert runs, so every child record takes whatever value it
' holds at that point.
Imports cspCalculateStructure
Imports cspModCommon.modCommon

Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

    '--> 입퇴원 변환
    Private Function itConvOne(ByVal msCon As Data.SqlClient.SqlConnection,
                 ByVal dR As DataRow,
                 Optional ByVal notMessage As Boolean = False) As Boolean

        Dim itR As New clsCalculateStructure.itRecord
        Dim ichR As New clsCalculateStructure.ichRecord
        Dim bshR As New clsCalculateStructure.bshRecord
        ' Keeps the first care-period record so the checklist loop and chSeparation can reuse its
        ' payer type, grade, department and flags while ichR is refilled.
        Dim oichR As New clsCalculateStructure.ichRecord

        Dim SQL As String = ""
        Dim dTable As DataTable
        Dim strXSQL As String


        itR.Initialize()
        Dim strChart As String = Trim(dR("등록번호") & "")
        ' A row without a registration number writes nothing and reports False to the caller.
        If Trim(strChart) = "" Then Return False

        Dim strYeonbun As String = Trim(dR("연번") & "")
        Dim strbsCode As String = Trim(dR("병실") & "")
        Dim iBybs As Integer = dR("병상")
        Dim strIbymd As String = Trim(dR("입원일") & "")
        itR.Chart = epChartSeek(strChart)

        ' Dates are stored as eight-digit yyyyMMdd strings by stripping the dashes, so
        ' "YYYY-MM-DD" becomes "YYYYMMDD"; later string comparisons and Left(...,6) month checks
        ' rely on this fixed width.
        itR.Ibymd = Replace(Trim(dR("입원일") & ""), "-", "")
        ' Times are cut to HHmm, e.g. "09:30:00" becomes "093000" and then "0930".
        itR.IbTime = Microsoft.VisualBasic.Left(Replace(Trim(dR("입원시각") & ""), ":", ""), 4)
        itR.Fymd = Replace(Trim(dR("최초입원일") & ""), "-", "")
        ' With no first-admission date, the current admission date stands in.
        If Trim(itR.Fymd) = "" Then itR.Fymd = itR.Ibymd
        Dim jcName As String = Trim(dR("주치의") & "")
        Dim jcCode As String = ""
        itR.Jinchal = epJinchalSeek(jcName, jcCode, itR.Saup)
        itR.Chojae = epChojaeCheck(msCon, strYeonbun, strChart, strIbymd)
        ' Underscores are removed as well as dashes, so a value made only of those ends up empty
        ' and the stay is treated as not discharged.
        itR.Teymd = Replace(Replace(Trim(dR("퇴원일") & ""), "-", ""), "_", "")
        itR.TeTime = Microsoft.VisualBasic.Left(Replace(Trim(dR("퇴원시각") & ""), ":", ""), 4)
        ' Status "0" means still admitted and "2" means discharged; an open stay also drops any
        ' discharge time.
        If Trim(itR.Teymd) = "" Then itR.TeTime = ""
        itR.Gubun = "0"
        If Trim(itR.Teymd) <> "" Then itR.Gubun = "2"
        itR.bsCode = epBsCodeSeek(strbsCode)
        If Trim(itR.bsCode) <> "" Then
            ' The bed number is appended as two digits only when the room lookup returned a code,
            ' e.g. room code "A" with bed 3 gives "A03".
            itR.bsCode = itR.bsCode & Format(iBybs, "00")
        End If
        itR.doLoad = Trim(dR("내원경로1") & "")
        itR.ibLoad = Trim(dR("내원경로2") & "")
        itR.Chamgo = ""
        itR.Etc2 = 0
        ' hosGubun "2" also enables the Etc4 rule below and the checklist periods further down.
        If Trim(selR.hosGubun) = "2" Then itR.Etc2 = "1"
        itR.Username = ""
        itR.encType = WSREC.Setup237
        ' Name, ID number, birth date and sex are filled from the chart number rather than from
        ' the source row.
        Call injukRead(itR.Chart, itR.Suname, itR.Jumin, itR.birthDay, itR.Sex)

        itR.Gongsang = ""

        Dim Joheb As String = GetStr(Trim(dR("조합기호") & ""), 0)
        Dim Yuhyung As String = ""
        Dim jongbl As String = ""

        ' The insurance-type lookup can also fill the grade (jongbl) and itR.Gongsang through its
        ' arguments.
        Yuhyung = epYuhyungSeek(Trim(dR("보험유형") & ""), Joheb, jongbl, itR.Gongsang)
        ' Only type "05" with no grade from the lookup falls back to the target-category column.
        If Trim(Yuhyung) = "05" And Trim(jongbl) = "" Then
            jongbl = epJongblSeek(Trim(dR("대상구분") & ""))
        End If

        ' The near-poverty column is used only when the insurance lookup left Gongsang empty.
        If Trim(itR.Gongsang) = "" Then itR.Gongsang = epGongsangSeek(Trim(dR("차상위구분") & ""))

        Call itTableInsert(itR)
        If notMessage = False Then
            '-->messageView
            motherForm.lblInfoSub.Text = "입퇴원변환 => " &
                            "차트번호:" & itR.Chart & "  " &
                            "수진자명:" & itR.Suname & "  " &
                            "입원일자:" & Format(Val(itR.Ibymd), "0000년 00월 00일")   '입원일자
            '<--
        End If

        ' The first care period covers the whole stay, from admission to discharge or open-ended.
        ichR.Initialize()
        ichR.itAuto = itR.Auto
        ichR.Chart = itR.Chart
        ichR.Ibymd = itR.Ibymd
        ichR.Saup = itR.Saup
        ichR.Etc2 = jongbl
        ichR.Startymd = itR.Ibymd
        ichR.Endymd = itR.Teymd
        ichR.Kwamok = Trim(dR("진료과") & "")
        ichR.Gubun = itR.Gubun
        ichR.TeTime = itR.TeTime
        ichR.Jabo = "0"
        ichR.Etc4 = 0
        ichR.Yuhyung = Yuhyung
        ' For hosGubun "2" and types other than "06" and "09", Etc4 is 1 unless the stay is closed
        ' within 7 days. Format(Val(ymd),"0000-00-00") turns yyyyMMdd into a dashed date for
        ' DateDiff; admission on the 1st and discharge on the 5th gives 4, so Etc4 drops back to
        ' 0.
        If Trim(selR.hosGubun) = "2" And (Trim(ichR.Yuhyung) <> "06" And Trim(ichR.Yuhyung) <> "09") Then
            ichR.Etc4 = 1
            If Trim(itR.Teymd) <> "" Then
                If DateDiff("d", Format(Val(itR.Ibymd), "0000-00-00"), Format(Val(itR.Teymd), "0000-00-00")) < 7 Then
                    ichR.Etc4 = 0
                End If
            End If
        End If
        ichR.Etc5 = 0
        Call ichTableInsert(ichR)

        oichR = ichR


        '-->
        '    요양기간 분리
        If Trim(oichR.Endymd) = "" Or Microsoft.VisualBasic.Left(oichR.Startymd, 6) <> Microsoft.VisualBasic.Left(oichR.Endymd, 6) Then
            ' Reached when there is no discharge date or the stay ends in a later month than it
            ' starts; same-month closed stays keep only the record above.
            Call chSeparation(itR, oichR)
        End If
        '<--

        If Trim(selR.hosGubun) = "2" Then
            ' Each checklist row for this admission becomes its own care period, taken in
            ' start-date order.
            strXSQL = " SELECT * FROM dbchart..장기요양점검표_목록 "
            strXSQL = strXSQL & " WHERE 입원연번 = '" & Replace(strYeonbun, "'", "''") & "' "
            strXSQL = strXSQL & " AND 등록번호 = '" & Replace(strChart, "'", "''") & "' "
            strXSQL = strXSQL & " AND 삭제 = '' "
            strXSQL = strXSQL & " ORDER BY 개시일 ASC, 구분 ASC "
            dTable = MSSQL_SELECT(msCon, strXSQL)
            If dTable.Rows.Count > 0 Then
                For Each dR1 As DataRow In dTable.Rows
                    ichR.Initialize()
                    ichR.itAuto = itR.Auto
                    ichR.Chart = itR.Chart
                    ichR.Ibymd = itR.Ibymd
                    ichR.Saup = itR.Saup
                    ichR.Etc2 = oichR.Etc2
                    ichR.Yuhyung = oichR.Yuhyung
                    ichR.Startymd = Replace(Trim(dR1("개시일") & ""), "-", "")
                    ichR.Jabo = "0"
                    ' The end date comes from nextTermCheck. If it is empty and the discharge
                    ' falls in the same month as the start, the discharge date closes the period.
                    ichR.Endymd = nextTermCheck(ichR.Chart, ichR.Ibymd, ichR.Yuhyung, ichR.Startymd, ichR.Jabo)
                    If Trim(ichR.Endymd) = "" Then
                        If Trim(itR.Teymd) <> "" Then
                            If Microsoft.VisualBasic.Left(ichR.Startymd, 6) = Microsoft.VisualBasic.Left(itR.Teymd, 6) Then
                                ichR.Endymd = itR.Teymd
                            End If
                        End If
                    End If
                    ichR.Kwamok = oichR.Kwamok
                    ichR.TeTime = ""
                    ' A period ending on the discharge date takes the admission's status and time.
                    ' Other periods get "1" when the patient is discharged or the period has an
                    ' end, and "0" only when both are open.
                    If Trim(itR.Teymd) = Trim(ichR.Endymd) Then
                        ichR.Gubun = itR.Gubun
                        ichR.TeTime = itR.TeTime
                    Else
                        If Trim(itR.Teymd) <> "" Then
                            ichR.Gubun = "1"
                        Else
                            ichR.Gubun = "0"
                            If Trim(ichR.Endymd) <> "" Then
                                ichR.Gubun = "1"
                            End If
                        End If
                    End If
                    Dim jcXName As String = Trim(dR1("구분") & "")
                    ' Evaluation-form rows get Etc4 "1" and every other type gets "3";
                    ' ichTermCheck skips "3" rows when looking for earlier periods.
                    If jcXName = "환자평가표" Then
                        ichR.Etc4 = "1"
                    Else
                        ichR.Etc4 = "3"
                    End If
                    ichR.Etc5 = "0"
                    Call ichTableInsert(ichR)
                    ' Runs after the insert so the previous period can be closed the day before
                    ' this start and the rest of the month filled.
                    ichExistUpdate(itR, ichR)
                Next
            End If
            dTable = Nothing
        End If

        Dim gubun As String = ""
        ' Transfer rows on or after the admission date, oldest first, drive the history records.
        strXSQL = " SELECT * FROM dbinfor..전실전과정보 "
        strXSQL = strXSQL & " WHERE 입원연번 ='" & Replace(strYeonbun, "'", "''") & "'  "
        strXSQL = strXSQL & " AND 적용일 >= '" & Format(Val(itR.Ibymd), "0000-00-00") & "' "
        strXSQL = strXSQL & " AND 삭제 = '' "
        strXSQL = strXSQL & " ORDER BY 적용일 ASC, 구분 ASC"
        dTable = MSSQL_SELECT(msCon, strXSQL)
        ' With no transfers, a single history row records the admission room, doctor and time.
        If dTable.Rows.Count < 1 Then
            bshR.Initialize()
            bshR.itAuto = itR.Auto
            bshR.Chart = itR.Chart
            bshR.Ibymd = itR.Ibymd
            bshR.Ymd = itR.Ibymd
            bshR.bsCode = itR.bsCode
            bshR.Jinchal = itR.Jinchal
            bshR.Time = itR.IbTime
            Call bshTableInsert(bshR)
        Else
            For Each dR1 As DataRow In dTable.Rows
                gubun = Trim(dR1("구분") & "")

                bshR.Initialize()
                bshR.itAuto = itR.Auto
                bshR.Chart = itR.Chart
                bshR.Ibymd = itR.Ibymd
                bshR.Ymd = Replace(Trim(dR1("적용일") & ""), "-", "")

                ' A "전실" row changes the room and keeps the admission doctor; any other kind
                ' changes the doctor and keeps the admission room.
                If Trim(gubun) = "전실" Then
                    bshR.bsCode = epBsCodeSeek(Trim(dR1("변경후") & ""))
                    If Trim(bshR.bsCode) <> "" Then
                        bshR.bsCode = bshR.bsCode & Format(Val(Trim(dR1("병상후") & "")), "00")
                    End If
                    bshR.Jinchal = itR.Jinchal
                Else
                    Dim jcXName As String = Trim(dR1("주치의후") & "")
                    Dim jcXCode As String = ""
                    Dim jcXSaup As String = ""
                    bshR.Jinchal = epJinchalSeek(jcXName, jcXCode, jcXSaup)
                    bshR.bsCode = itR.bsCode
                End If
                ' Transfer rows carry a date but no time, so every such history row is stamped
                ' "1200".
                bshR.Time = "1200"
                ' If a history row already exists for the same admission and date, only the
                ' changed column is updated; otherwise a new row is inserted. Updates go through
                ' myCon and WSREC.DBDir, while the source reads use msCon.
                bshR.Auto = bshAutoSeek(bshR.itAuto, bshR.Chart, bshR.Ibymd, bshR.Ymd)
                If bshR.Auto > 0 Then
                    If Trim(gubun) = "전실" Then
                        SQL = " UPDATE bsh SET "
                        SQL = SQL & " bsh_bscode = '" & Replace(bshR.bsCode, "'", "''") & "' "
                        SQL = SQL & " WHERE bsh_auto = " & bshR.Auto & " "
                        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)
                    Else
                        SQL = " UPDATE bsh SET "
                        SQL = SQL & " bsh_jinchal = '" & Replace(bshR.Jinchal, "'", "''") & "' "
                        SQL = SQL & " WHERE bsh_auto = " & bshR.Auto & " "
                        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)
                    End If
                Else
                    Call bshTableInsert(bshR)
                End If

            Next
        End If
        dTable = Nothing

        Return True
    End Function

    '--> 요양기간 분리
    Private Sub chSeparation(ByVal itR As clsCalculateStructure.itRecord,
                             ByVal oichR As clsCalculateStructure.ichRecord)
        ' Writes one care-period record per calendar month from the start month through the end
        ' month, or through the current month when the stay is open.
        Dim ichR As New clsCalculateStructure.ichRecord
        Dim frYMD As String
        Dim toYMD As String
        Dim ShapYMD As String
        Dim YearYY As Integer
        Dim MonthM As Integer
        Dim xstartYMD As String
        Dim xendYMD As String
        Dim xgubun As String

        frYMD = oichR.Startymd
        toYMD = oichR.Endymd
        If Trim(toYMD) = "" Then toYMD = Format(Now, "yyyyMMdd")

        ShapYMD = Microsoft.VisualBasic.Left(frYMD, 6)
        ' Comparing yyyyMM strings works because both have the same fixed width.
        Do While Trim(ShapYMD) <= Microsoft.VisualBasic.Left(toYMD, 6)
            YearYY = Microsoft.VisualBasic.Left(ShapYMD, 4)
            MonthM = Mid(ShapYMD, 5, 2)

            ' The first month keeps the real start date, later months start on the 1st, and middle
            ' months run to month end with status "1". The last month ends at discharge with the
            ' admission's status, or stays open with "0". For example, a start on the 15th of
            ' month M and discharge on the 10th of M+2 gives the 15th to month end, then the full
            ' month M+1, then the 1st to the 10th.
            If Trim(ShapYMD) = Microsoft.VisualBasic.Left(frYMD, 6) Then
                xstartYMD = frYMD
                If Trim(ShapYMD) = Microsoft.VisualBasic.Left(toYMD, 6) Then
                    If Trim(itR.Teymd) = "" Then
                        xgubun = "0"
                        xendYMD = ""
                    Else
                        xgubun = itR.Gubun
                        xendYMD = itR.Teymd
                    End If
                Else
                    ' NalsuGaesan2's result is appended as the day part, giving the month-end
                    ' date.
                    xendYMD = ShapYMD & NalsuGaesan2(YearYY, MonthM)
                    xgubun = "1"
                End If
            Else
                If Trim(ShapYMD) = Microsoft.VisualBasic.Left(toYMD, 6) Then
                    xstartYMD = ShapYMD & "01"
                    If Trim(itR.Teymd) = "" Then
                        xgubun = "0"
                        xendYMD = ""
                    Else
                        xgubun = itR.Gubun
                        xendYMD = itR.Teymd
                    End If
                Else
                    xstartYMD = ShapYMD & "01"
                    xendYMD = ShapYMD & NalsuGaesan2(YearYY, MonthM)
                    xgubun = "1"
                End If
            End If

            ichR.Initialize()
            ichR.itAuto = oichR.itAuto
            ichR.Chart = oichR.Chart
            ichR.Ibymd = oichR.Ibymd
            ichR.Saup = oichR.Saup
            ichR.Yuhyung = oichR.Yuhyung
            ichR.Etc2 = oichR.Etc2
            ichR.Startymd = xstartYMD
            ichR.Endymd = xendYMD
            ichR.Kwamok = oichR.Kwamok
            ichR.Gubun = xgubun
            ichR.TeTime = ""
            ' Only a row marked discharged carries the discharge time.
            If Trim(ichR.Gubun) = "2" Then ichR.TeTime = oichR.TeTime
            ichR.Jabo = oichR.Jabo
            ichR.Etc4 = oichR.Etc4
            ichR.Etc5 = oichR.Etc5
            ichR.inUser = oichR.inUser
            Call ichTableInsert(ichR)

            ' Month 12 rolls over to month 1 of the next year before the next yyyyMM is built.
            MonthM = MonthM + 1
            If MonthM > 12 Then
                YearYY = YearYY + 1
                MonthM = 1
            End If
            ShapYMD = Format(YearYY, "0000") & Format(MonthM, "00")
        Loop

    End Sub

    '--> 중복체크
    Private Function ichTermCheck(ByVal Chart As String,
                              ByVal Ibymd As String,
                              ByVal Yuhyung As String,
                              ByVal Startymd As String,
                              ByVal Jabo As String,
                              Optional ByVal onEqual As Boolean = False) As Double
        ' Returns ch_auto of a care period for the same chart, admission date, type and jabo, or 0
        ' if none. With onEqual it matches the exact start date; otherwise it takes the latest
        ' period starting earlier, since rows are sorted by start date descending. Rows with etc4
        ' "3" are never matched.
        Dim strXSQL As String
        Dim dTable As DataTable

        strXSQL = " SELECT * FROM ich "
        strXSQL = strXSQL & " WHERE ch_chart = '" & Replace(Chart, "'", "''") & "' "
        strXSQL = strXSQL & " AND ch_ibymd = '" & Replace(Ibymd, "'", "''") & "' "
        strXSQL = strXSQL & " AND ch_yuhyung = '" & Replace(Yuhyung, "'", "''") & "' "
        strXSQL = strXSQL & " AND ch_jabo = '" & Replace(Jabo, "'", "''") & "' "
        If onEqual = True Then
            strXSQL = strXSQL & " AND ch_startymd = '" & Replace(Startymd, "'", "''") & "' "
        Else
            strXSQL = strXSQL & " AND ch_startymd < '" & Replace(Startymd, "'", "''") & "' "
        End If
        strXSQL = strXSQL & " AND ch_etc4 <> '3' "
        strXSQL = strXSQL & " ORDER BY ch_startymd DESC "

        dTable = My_SELECT(myCon, strXSQL, WSREC.DBDir)
        If dTable.Rows.Count < 1 Then
            ichTermCheck = 0
        Else
            ichTermCheck = dTable.Rows(0)("ch_auto")
        End If

        dTable = Nothing
    End Function

    '-->
    '   요양기간 말일 체크 후 update
    '<--
    Private Sub ichExistUpdate(ByVal itR As clsCalculateStructure.itRecord,
                              ByVal oichR As clsCalculateStructure.ichRecord)
        Dim ichR As New clsCalculateStructure.ichRecord
        Dim strXSQL As String
        Dim endDD As String = ""
        Dim preYMD As Double = 0
        Dim gstartymd As String
        Dim gyear As Integer
        Dim gmonth As Integer

        Dim gLast As String

        gyear = Val(Microsoft.VisualBasic.Left(oichR.Startymd, 4))
        gmonth = Val(Mid(oichR.Startymd, 5, 2))

        ' gLast is the two-digit last day of the period's start month, used both as a string bound
        ' and as the filler end day.
        gLast = NalsuGaesan2(gyear, gmonth)

        preYMD = 0
        ' A period starting after the 1st closes the latest earlier period on the previous day
        ' with status "1"; a start on the 10th ends the earlier one on the 9th.
        If Mid(oichR.Startymd, 7, 2) > "01" Then
            preYMD = ichTermCheck(oichR.Chart,
                                  oichR.Ibymd,
                                  oichR.Yuhyung,
                                  oichR.Startymd,
                                  oichR.Jabo)
            If preYMD > 0 Then
                endDD = Format(DateAdd("d", -1, Format(Val(oichR.Startymd), "0000-00-00")), "yyyyMMdd")
                strXSQL = " UPDATE ich SET "
                strXSQL = strXSQL & " ch_gubun = '1', "
                strXSQL = strXSQL & " ch_endymd = '" & endDD & "' "
                strXSQL = strXSQL & " WHERE ch_auto = " & preYMD & " "
                Call My_EXECUTE(myCon, strXSQL, WSREC.DBDir)

            End If
        End If

        '-->
        '   기존 요양기간 시작일 체크
        '       현재 입원건의 요양시작일이 기존 요양에 포함시 요양기간 자르기
        If Trim(oichR.Endymd) <> "" Then
            ' An end before month end leaves a gap, filled from the next day to month end; an end
            ' on the 20th of a 30-day month gives the 21st to the 30th.
            If Mid(oichR.Endymd, 7, 2) < gLast Then
                gstartymd = Format(DateAdd("d", 1, Format(Val(oichR.Endymd), "0000-00-00")), "yyyyMMdd")
                endDD = Microsoft.VisualBasic.Left(oichR.Startymd, 6) & gLast
                ' No filler is added when the discharge is in the same month and the filler would
                ' start after the discharge date.
                If Not ((Trim(itR.Teymd) <> "" AndAlso Microsoft.VisualBasic.Left(endDD, 6) = Microsoft.VisualBasic.Left(itR.Teymd, 6)) And
                    Trim(gstartymd) > Trim(itR.Teymd)) Then

                    Dim gpreYMD As Double = ichTermCheck(oichR.Chart,
                                  oichR.Ibymd,
                                  oichR.Yuhyung,
                                  gstartymd,
                                  oichR.Jabo,
                                  True)
                    ' The filler is inserted only if no period already starts on that exact day.
                    If gpreYMD = 0 Then
                        ichR.Initialize()
                        ichR.itAuto = oichR.itAuto
                        ichR.Chart = oichR.Chart
                        ichR.Ibymd = oichR.Ibymd
                        ichR.Saup = oichR.Saup
                        ichR.Yuhyung = oichR.Yuhyung
                        ichR.Etc2 = oichR.Etc2
                        ichR.Startymd = gstartymd
                        ichR.Endymd = endDD
                        ichR.Kwamok = oichR.Kwamok
                        ichR.Gubun = "1"
                        ' A filler ending on the discharge date is marked discharged and takes the
                        ' discharge time.
                        If Trim(ichR.Endymd) = Trim(itR.Teymd) Then ichR.Gubun = "2"
                        ichR.TeTime = ""
                        If Trim(ichR.Gubun) = "2" Then ichR.TeTime = itR.TeTime
                        ichR.Jabo = oichR.Jabo
                        ichR.Etc4 = "1"
                        ichR.Etc5 = "0"
                        ichR.inUser = oichR.inUser

                        Call ichTableInsert(ichR)
                    End If
                End If
            End If
            '<--
        End If

    End Sub
    '<--
End Class
