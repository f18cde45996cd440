' Converts records from an SQL Server source database into this program's MySQL tables: admissions
' with their claim periods and room entries, pneumonia and sepsis assessments, and long-term care
' assessments. itConv reads the source admissions and passes each one to itConvOne. itConvOne
' writes one it row, ich rows taken from the source claim periods (or one row spanning the stay),
' one more ich row per calendar month from chSeparation, and one bsh row. pneSepConv and
' ltcDrgConv depend on those rows: for each assessment, itRead looks up the admission and the
' claim period open on the assessment day, and the assessment is skipped when nothing is found.
' Admissions must therefore be converted before the two assessment passes run. Each pass calls
' Application.DoEvents for every row and updates motherForm's progress bar and status label.
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports pelnodexModCommon
Imports pelnodexCalculateStructure

Partial Public Class frmOtherType5
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Runs the admission pass. It makes sure the target tables exist, reads every source admission
    ''' joined to its ward record, and converts the rows one at a time in admission-time order.
    ''' </summary>
    Private Sub itConv(ByVal msCon As SqlClient.SqlConnection)
        ' Progress and labels are reset first so values from a previous pass are not left showing.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        '---------------------------------------------------------------------------------------------------
        '필요한 테이블 미리 생성
        modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "it", True)
        modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "ich", True)
        modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "itlog", True)
        modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "ichlog", True)
        modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "bsh", True)
        modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "bshlog", True)
        '---------------------------------------------------------------------------------------------------

        Dim sQuery As String = " SELECT * FROM 진료마스터 a, 병실환자 b "
        ' Master and ward rows are paired on both patient number and visit number, so a patient
        ' with several visits gives one row per visit; the earliest admissions load first.
        sQuery += " Where a.환자번호 = b.환자번호 "
        sQuery += " AND a.내원번호 = b.내원번호 "
        sQuery += " ORDER BY b.입원일시, a.환자번호, a.내원번호 ASC "
        Dim msDt As DataTable = modCommon.MSSQL_SELECT(msCon, sQuery, "")
        ' With no source rows the pass stops after a message, and the tables just created stay
        ' empty.
        If msDt.Rows.Count < 1 Then
            MsgBox("변환할 입퇴원이 없습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
            msDt = Nothing
            Return
        End If

        Dim nowCount As Integer = msDt.Rows.Count
        Dim nowCNT As Integer = 0
        For Each msR As DataRow In msDt.Rows
            ' DoEvents lets the form repaint the bar between rows during a long loop.
            Application.DoEvents()
            nowCNT += 1
            ' With notMessage False, each row's chart, name and admission date appear in
            ' lblInfoSub. The Boolean result, which is False for skipped rows, is not checked
            ' here.
            itConvOne(msCon, msR, False, "")

            With motherForm.barSub
                ' The percentage of rows done is rounded by CLng: of 3 rows, row 1 gives 33, row 2
                ' gives 67 and row 3 gives 100.
                .Value = CLng(nowCNT / nowCount * 100)
                .Text = .Value & " %"
            End With
        Next

        msDt = Nothing

        MsgBox("입퇴원변환이 완료되었습니다.!!!", vbInformation, "샘 플 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Converts one admission row. It returns False without writing anything when the patient
    ''' number is empty, when 입원일시 is not a date, or when 협의진찰 is "Y" and the type from
    ''' welvavikYuhyungSeek is not "05". Otherwise it writes the it, ich and bsh rows and returns
    ''' True.
    ''' </summary>
    Private Function itConvOne(ByVal msCon As SqlClient.SqlConnection, ByVal dR As DataRow, Optional ByVal notMessage As Boolean = False, Optional ByVal ofChart As String = "") As Boolean
        Dim itR As New clsCalculateStructure.itRecord, ichR As New clsCalculateStructure.ichRecord, bshR As New clsCalculateStructure.bshRecord
        Dim myChart As String
        Dim msDt As DataTable
        Dim sQuery As String, Yuhyung As String
        Dim gukgoSangyong As String = "", nowEp As String
        Dim cancerYN As String = "", gamyulGamyak As String = "", gongsang As String = ""

        itR.Initialize()

        ' gongsang holds the source visit number; it is used only as input to welvavikGongsangSeek
        ' and as a key in the claim-period query.
        myChart = Trim$(dR("환자번호") & "")
        gongsang = Trim$(dR("내원번호") & "")

        If Trim$(myChart) = "" Then
            Return False
        End If

        cancerYN = Trim$(dR("협의진찰") & "")

        gukgoSangyong = Trim$(dR("진료과목") & "")
        nowEp = ""
        gamyulGamyak = Trim$(dR("보험구분") & "")
        ' nowEp starts empty and is passed to welvavikYuhyungSeek; whatever it holds afterwards is
        ' stored in each ich record's Etc2.
        Yuhyung = welvavikYuhyungSeek(gamyulGamyak, nowEp, "")

        ' Rows flagged "Y" are kept only when the type is "05". Those rows later get Jabo "2" and
        ' skip the it insert.
        If UCase$(cancerYN) = "Y" And Trim$(Yuhyung) <> "05" Then
            Return False
        End If

        itR.Chart = welvavikChartSeek(myChart)
        itR.Ibymd = ""
        itR.IbTime = ""
        ' Admission date and time both come from 입원일시; a value that is not a date leaves Ibymd
        ' empty, and the row is then rejected.
        If IsDate(Trim$(dR("입원일시") & "")) = True Then
            itR.Ibymd = Format$(CDate(Trim$(dR("입원일시") & "")), "yyyyMMdd")
            itR.IbTime = Format$(CDate(Trim$(dR("입원일시") & "")), "HHmm")
        End If
        If Trim(itR.Ibymd) = "" Then
            Return False
        End If

        ' Fymd starts equal to the admission date; itRead matches it_fymd against this value when
        ' it is given an admission date.
        itR.Fymd = itR.Ibymd
        ' Val turns the room value into a number before two-digit padding: "3" becomes "03", and
        ' text Val cannot read becomes "00".
        itR.Jinchal = Format$(Val(Trim$(dR("진료실") & "")), "00")
        itR.Saup = "01"
        itR.Chojae = "7"
        itR.Teymd = ""
        itR.TeTime = ""
        If IsDate(Trim$(dR("퇴원일시") & "")) = True Then
            itR.Teymd = Format$(CDate(Trim$(dR("퇴원일시") & "")), "yyyyMMdd")
            itR.TeTime = Format$(CDate(Trim$(dR("퇴원일시") & "")), "HHmm")
        End If
        ' Gubun is "0" while the patient is still admitted and "2" once a discharge date exists;
        ' the claim-period and monthly rows reuse it for their final period.
        itR.Gubun = "0"
        If Trim$(itR.Teymd) <> "" Then itR.Gubun = "2"

        ' The room code is the first character of the ward code, then "00", the room number padded
        ' to four digits, then "00": ward "A1" with room "12" gives "A00001200".
        itR.bsCode = Strings.Left(Trim$(dR("병동코드") & ""), 1) & "00" & Format$(Val(Trim$(dR("병실코드") & "")), "0000") & "00"
        ' The two characters of 입원경로 are split, the first into doLoad and the second into ibLoad;
        ' a one-character value leaves ibLoad empty.
        itR.doLoad = Strings.Left(Trim$(dR("입원경로") & ""), 1)
        itR.ibLoad = Mid$(Trim$(dR("입원경로") & ""), 2, 1)
        itR.Chamgo = ""
        itR.Etc2 = 0
        ' When selR.hosGubun is "2", Etc2 "1" marks the admission; the ich rows below turn this
        ' into Etc4 1 unless a long-stay code overrides it.
        If Trim$(selR.hosGubun) = "2" Then
            itR.Etc2 = "1"
        End If

        itR.Username = ""
        itR.encType = WSREC.Setup237

        itR.Gongsang = welvavikGongsangSeek(msCon, myChart, gongsang)
        injukRead(itR.Chart, itR.Suname, itR.Jumin, itR.birthDay, itR.Sex)

        ' For flagged rows the it row is not inserted, but the ich and bsh rows below are still
        ' written using itR.Auto.
        If UCase$(cancerYN) <> "Y" Then
            '입력
            itTableInsert(itR)
        End If

        If notMessage = False Then
            ' Val of the yyyyMMdd text formatted with "0000년 00월 00일" splits the eight digits into
            ' year, month and day.
            motherForm.lblInfoSub.Text = "입퇴원변환 => 차트번호:" & itR.Chart & "  수진자명:" & itR.Suname & "  입원일자:" & Format$(Val(itR.Ibymd), "0000년 00월 00일")
        End If

        sQuery = " SELECT * FROM 병실환자청구기간 "
        ' Single quotes are doubled so the values stay inside their SQL string literals.
        sQuery += " WHERE 환자번호 = '" & myChart.Replace("'", "''") & "' "
        sQuery += " AND 내원번호 = '" & gongsang.Replace("'", "''") & "' "
        sQuery += " ORDER BY 청구월 ASC, 청구시작일 ASC "
        msDt = modCommon.MSSQL_SELECT(msCon, sQuery, "")
        ' With no claim periods in the source, one ich row covers the whole stay, from admission
        ' to discharge (left open while still admitted), with the admission's Gubun.
        If msDt.Rows.Count < 1 Then
            ichR.Initialize()
            ichR.itAuto = itR.Auto
            ichR.Chart = itR.Chart
            ichR.Ibymd = itR.Ibymd
            ichR.Saup = itR.Saup
            ichR.Etc2 = nowEp
            ichR.Startymd = itR.Ibymd
            ichR.Endymd = itR.Teymd
            ichR.Kwamok = gukgoSangyong
            ichR.Gubun = itR.Gubun
            ichR.TeTime = itR.TeTime
            ichR.Jabo = "0"
            ' Jabo is "2" only for flagged rows of type "05"; every other row gets "0".
            If Trim$(cancerYN) = "Y" And Trim$(Yuhyung) = "05" Then ichR.Jabo = "2"
            ichR.Etc4 = 0
            ichR.Etc5 = 0
            ichR.Yuhyung = Yuhyung

            If Trim$(selR.hosGubun) = "2" Then
                If Trim$(itR.Etc2) = "1" Then
                    ichR.Etc4 = 1
                End If
            End If
            ichTableInsert(ichR)
        Else
            ichR.Initialize()
            ' Each source period becomes one ich row, in billing-month then start-date order. A
            ' period whose start date is not a date is skipped.
            For Each tempR As DataRow In msDt.Rows
                Dim gubunSub As String = ""
                If Trim$(selR.hosGubun) = "2" Then
                    gubunSub = Trim$(tempR!장기입원구분 & "")
                End If

                If IsDate(Trim$(tempR!청구시작일 & "")) = False Then GoTo nextLine

                ichR.Initialize()
                ichR.itAuto = itR.Auto
                ichR.Chart = itR.Chart
                ichR.Ibymd = itR.Ibymd
                ichR.Saup = itR.Saup
                ichR.Etc2 = nowEp
                ichR.Startymd = ""
                If IsDate(Trim$(tempR!청구시작일 & "")) = True Then
                    ichR.Startymd = Format$(CDate(Trim$(tempR!청구시작일 & "")), "yyyyMMdd")
                End If
                ichR.Endymd = ""
                If IsDate(Trim$(tempR!청구종료일 & "")) = True Then
                    ichR.Endymd = Format$(CDate(Trim$(tempR!청구종료일 & "")), "yyyyMMdd")
                End If

                If Trim$(ichR.Startymd) = "" Then GoTo nextLine

                ichR.Kwamok = gukgoSangyong
                ' Only the period that ends on the discharge date takes the admission's Gubun and
                ' discharge time; every other period gets "1". While the patient is still
                ' admitted, a period with no end date matches the empty discharge date and gets
                ' "0".
                If Trim$(ichR.Endymd) <> Trim$(itR.Teymd) Then
                    ichR.Gubun = "1"
                Else
                    ichR.Gubun = itR.Gubun
                    ichR.TeTime = itR.TeTime
                End If
                ichR.Jabo = "0"
                If Trim$(cancerYN) = "Y" And Trim$(Yuhyung) = "05" Then ichR.Jabo = "2"
                ichR.Etc4 = 0
                ichR.Etc5 = 0
                ichR.Yuhyung = Yuhyung

                If Trim$(selR.hosGubun) = "2" Then
                    ' The long-stay code is used only when hosGubun is "2". "1" gives Etc4 1; "2"
                    ' and "3" give Etc4 3 with Etc9 1 or 2; anything else falls back to Etc4 1 for
                    ' admissions marked Etc2 "1".
                    Select Case Trim$(gubunSub & "")
                        Case "1"
                            ichR.Etc4 = "1"
                        Case "2"
                            ichR.Etc4 = "3"
                            ichR.Etc9 = "1"
                        Case "3"
                            ichR.Etc4 = "3"
                            ichR.Etc9 = "2"
                        Case Else
                            If Trim$(itR.Etc2) = "1" Then
                                ichR.Etc4 = "1"
                            End If
                    End Select
                End If
                ichTableInsert(ichR)
nextLine:
            Next
        End If

        msDt = Nothing

        ' ichR now holds one of three things: the single stay record, the last period built, or an
        ' initialized record if every period was skipped. chSeparation uses it as the template for
        ' monthly rows, which are inserted in addition to the rows above.
        chSeparation(itR, ichR)

        ' One bsh row records the room code and room from the admission date and time.
        bshR.Initialize()
        bshR.itAuto = itR.Auto
        bshR.Chart = itR.Chart
        bshR.Ibymd = itR.Ibymd
        bshR.Ymd = itR.Ibymd
        bshR.bsCode = itR.bsCode
        bshR.Jinchal = itR.Jinchal
        bshR.Time = itR.IbTime
        bshTableInsert(bshR)

        Return True

    End Function

    ''' <summary>
    ''' Splits the stay into calendar months and inserts one ich row per month, copying type,
    ''' department, Jabo, Etc4 and Etc5 from oichR. For example, a stay that starts in some month
    ''' and ends two months later yields three rows. The first runs from the admission day to the
    ''' month end with "1". The middle month is a full month with "1". The last runs from the 1st to
    ''' the discharge day with the admission's Gubun.
    ''' </summary>
    Private Sub chSeparation(ByVal itR As clsCalculateStructure.itRecord, ByVal oichR As clsCalculateStructure.ichRecord)
        Dim ichR As New clsCalculateStructure.ichRecord
        Dim tempIB As String, tempTE As String
        tempIB = itR.Ibymd
        tempTE = itR.Teymd
        ' With no discharge date the loop runs up to the current month, so an admission in a later
        ' month produces no rows.
        If Trim$(tempTE) = "" Then tempTE = Format(Now, "yyyyMMdd")

        ' tempW is a six-digit yyyyMM string; because both sides have fixed width, string
        ' comparison follows month order, and the loop ends after the final month.
        Dim tempW As String = Strings.Left(tempIB, 6)
        While Trim(tempW) <= Strings.Left(tempTE, 6)
            Dim yyyy As Integer = CInt(Strings.Left(tempW, 4))
            Dim MM As Integer = CInt(Mid$(tempW, 5, 2))
            Dim startYMD As String, endYMD As String, gubunCode As String
            ' The first month starts on the admission day. If it is also the last month, the row
            ' ends the way the admission does. Otherwise it ends on the day NalsuGaesan2 returns
            ' for that month and is marked "1".
            If Trim$(tempW) = Strings.Left(tempIB, 6) Then
                startYMD = tempIB
                If Trim$(tempW) = Strings.Left(tempTE, 6) Then
                    '같다면 정식
                    If Trim$(itR.Teymd) = "" Then
                        ' A single-month stay with no discharge stays open with code "0".
                        gubunCode = "0"
                        endYMD = ""
                    Else
                        gubunCode = itR.Gubun
                        endYMD = itR.Teymd
                    End If
                Else
                    '다르다면 종료일로 받음
                    endYMD = tempW & NalsuGaesan2(yyyy, MM)
                    '지속
                    gubunCode = "1"
                End If
            ElseIf Trim$(tempW) = Strings.Left(tempTE, 6) Then
                ' The last month of a multi-month stay starts on the 1st and ends on the discharge
                ' date, or stays open with "0".
                startYMD = tempW & "01"
                If Trim$(itR.Teymd) = "" Then
                    gubunCode = "0"
                    endYMD = ""
                Else
                    gubunCode = itR.Gubun
                    endYMD = itR.Teymd
                End If
            Else
                ' Middle months run from the 1st to the NalsuGaesan2 day and are marked "1".
                startYMD = tempW & "01"
                endYMD = tempW & NalsuGaesan2(yyyy, MM)
                gubunCode = "1"
            End If

            ichR.Initialize()
            ichR.itAuto = oichR.itAuto
            ichR.Chart = oichR.Chart
            ichR.Ibymd = oichR.Ibymd
            ichR.Saup = oichR.Saup
            ichR.Yuhyung = oichR.Yuhyung
            ichR.Etc2 = oichR.Etc2

            ichR.Startymd = startYMD
            ichR.Endymd = endYMD
            ichR.Kwamok = oichR.Kwamok
            ichR.Gubun = gubunCode
            ichR.TeTime = ""
            ' The discharge time is copied only onto a row whose code is "2".
            If Trim$(ichR.Gubun) = "2" Then ichR.TeTime = oichR.TeTime
            ichR.Jabo = oichR.Jabo
            ichR.Etc4 = oichR.Etc4
            ichR.Etc5 = oichR.Etc5

            ichR.inUser = oichR.inUser

            ichTableInsert(ichR)

            ' The month advances with rollover, so month 12 is followed by month 01 of the next
            ' year. tempW is then rebuilt with padding so the string comparison stays valid.
            MM += 1
            If MM > 12 Then
                yyyy += 1
                MM = 1
            End If
            tempW = Format$(yyyy, "0000") & Format$(MM, "00")
        End While
    End Sub

    ''' <summary>
    ''' Finds the admission and the claim period in effect on Symd for one chart. With Ibymd given,
    ''' it matches the admission on it_fymd; otherwise it accepts any admission begun by Symd and
    ''' not discharged before it. The latest admission wins, and among its ich rows with ch_kwamok
    ''' below "80", the one started latest on or before Symd is chosen. Returns False when either
    ''' lookup finds nothing; itR may already be filled by then.
    ''' </summary>
    Private Function itRead(ByVal Chart As String, ByVal Ibymd As String, ByVal Symd As String, ByRef itR As clsCalculateStructure.itRecord, ByRef ichR As clsCalculateStructure.ichRecord) As Boolean
        ' clsCalculate, loaded from pelnodexCalculate.dll through DllReflection, turns rows into
        ' records; the object is released on every exit.
        Dim [calL] As Object = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        itR.Initialize()
        ichR.Initialize()
        ' The query adds a decrypted copy of it_jumin, built by modCommon.Decryptsql, next to the
        ' stored columns.
        Dim sQuery As String = " SELECT *, " & modCommon.Decryptsql("it_jumin", "itjumin") & " FROM it "
        sQuery += " WHERE it_chart = '" & MySqlHelper.EscapeString(Chart & "") & "' "
        If Trim$(Ibymd) <> "" Then
            sQuery += " AND it_fymd = '" & MySqlHelper.EscapeString(Ibymd & "") & "' "
        Else
            sQuery += " AND it_ibymd <= '" & MySqlHelper.EscapeString(Symd & "") & "' "
            ' An empty it_teymd means the patient is still admitted, so the row qualifies;
            ' otherwise discharge must fall on or after Symd. Dates are yyyyMMdd strings, so text
            ' comparison orders them correctly.
            sQuery += " AND ( it_teymd = '' OR ( it_teymd <> '' AND it_teymd >= '" & MySqlHelper.EscapeString(Symd & "") & "' )) "
        End If
        sQuery += " ORDER BY it_ibymd DESC "

        Dim msDt As DataTable = modCommon.My_SELECT(modCommon.myCon, sQuery, modCommon.WSREC.DBDir)
        If msDt.Rows.Count < 1 Then
            msDt = Nothing
            itRead = False
            [calL] = Nothing
            Return itRead
        End If
        ' This is a late-bound call on the object created from pelnodexCalculate.dll.
        itR = [calL].itReadFromRs(msDt.Rows(0))
        msDt = Nothing

        sQuery = " SELECT * FROM ich "
        sQuery += " WHERE ch_chart = '" & MySqlHelper.EscapeString(itR.Chart & "") & "' "
        sQuery += " AND ch_ibymd = '" & MySqlHelper.EscapeString(itR.Ibymd & "") & "' "
        ' ch_kwamok is compared as text, so values "80" and above are excluded by string order.
        sQuery += " AND ch_kwamok < '80' "
        sQuery += " AND ch_startymd <= '" & MySqlHelper.EscapeString(Symd & "") & "' "
        ' Both the source periods and chSeparation's monthly rows are candidates; whichever began
        ' last by Symd is taken.
        sQuery += " ORDER BY ch_startymd DESC "
        msDt = modCommon.My_SELECT(modCommon.myCon, sQuery, modCommon.WSREC.DBDir)
        If msDt.Rows.Count < 1 Then
            msDt = Nothing
            itRead = False
            [calL] = Nothing
            Return itRead
        End If
        ichR = [calL].ichReadFromRs(msDt.Rows(0))
        msDt = Nothing

        [calL] = Nothing

        itRead = True
    End Function

    ''' <summary>
    ''' Copies each pneumonia (구분 1) and sepsis (구분 2) assessment of 폐렴패혈증 into pnelist or
    ''' seplist, for the claim period that is open on the assessment day. Rows whose admission is not
    ''' in it and ich are skipped. Items marked "Y" become 1.
    ''' </summary>
    Private Sub pneSepConv(ByVal msCon As SqlClient.SqlConnection)
        Dim msDt As DataTable
        Dim itR As New clsCalculateStructure.itRecord, ichR As New clsCalculateStructure.ichRecord
        Dim pneR As New pneRecord, sepR As New sepRecord
        ' Q is indexed 1 to 6 to match 항목1 to 항목6; index 0 is unused.
        Dim Q(6) As Integer, Ymd As String, Ibymd As String

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "pnelist", True)
        modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "seplist", True)

        msDt = modCommon.MSSQL_SELECT(msCon, " SELECT * FROM 폐렴패혈증 ORDER BY 구분 ASC, 환자번호 ASC, 평가일 ASC ", "")
        If msDt.Rows.Count < 1 Then
            MsgBox("변환할 폐렴.패혈증이 없습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
            msDt = Nothing
            Return
        End If

        Dim nowCount As Integer = msDt.Rows.Count
        Dim nowCNT As Integer = 0
        For Each msR As DataRow In msDt.Rows
            Application.DoEvents()
            nowCNT += 1

            Ymd = ""
            ' An unreadable assessment date skips the row. An unreadable admission date leaves
            ' Ibymd empty, so itRead falls back to the open-on-the-day search.
            If IsDate(Trim$(msR("평가일") & "")) Then Ymd = Format$(CDate(Trim$(msR("평가일") & "")), "yyyyMMdd")
            Ibymd = ""
            If IsDate(Trim$(msR("입원일시") & "")) Then Ibymd = Format$(CDate(Trim$(msR("입원일시") & "")), "yyyyMMdd")
            ' AndAlso keeps itRead from running when the assessment date is missing.
            If Trim$(Ymd) <> "" AndAlso itRead(welvavikChartSeek(Trim$(msR("환자번호") & "")), Ibymd, Ymd, itR, ichR) = True Then
                For i As Integer = 1 To 6
                    ' Any value other than "Y" in any letter case, including an empty value,
                    ' becomes 0.
                    Q(i) = If(UCase$(Trim$(msR("항목" & i) & "")) = "Y", 1, 0)
                Next
                ' Rows whose 구분 is neither "1" nor "2" insert nothing, but the label below still
                ' updates.
                If Trim$(msR("구분") & "") = "1" Then
                    pneR.Initialize()
                    pneR.Auto = 0
                    pneR.Ymd = Ymd
                    pneR.Chart = ichR.Chart
                    pneR.Yuhyung = ichR.Yuhyung
                    pneR.Ibymd = ichR.Ibymd
                    pneR.Startymd = ichR.Startymd
                    pneR.Suname = itR.Suname
                    pneR.Sex = itR.Sex
                    ' For age, Val reads the leading digits of the first three characters of
                    ' AgeCalculate's text and stops at the first non-digit.
                    pneR.Nai = Val(Strings.Left(AgeCalculate(Ymd, itR.birthDay), 3))
                    pneR.Jumin = itR.Jumin
                    pneR.Byungsil = itR.bsCode
                    pneR.Q1 = Q(1) : pneR.Q2 = Q(2) : pneR.Q3 = Q(3) : pneR.Q4 = Q(4) : pneR.Q5 = Q(5) : pneR.Q6 = Q(6)
                    pneR.Doctor = "0"
                    pneR.Tester = Trim$(msR("평가자") & "")
                    pneR.encType = WSREC.Setup237
                    pneTableInsert(pneR)
                ElseIf Trim$(msR("구분") & "") = "2" Then
                    sepR.Initialize()
                    sepR.Auto = 0
                    sepR.Ymd = Ymd
                    sepR.Chart = ichR.Chart
                    sepR.Yuhyung = ichR.Yuhyung
                    sepR.Ibymd = ichR.Ibymd
                    sepR.Startymd = ichR.Startymd
                    sepR.Suname = itR.Suname
                    sepR.Sex = itR.Sex
                    sepR.Nai = Val(Strings.Left(AgeCalculate(Ymd, itR.birthDay), 3))
                    sepR.Jumin = itR.Jumin
                    sepR.Byungsil = itR.bsCode
                    ' Sepsis uses only items 1 to 5, mapped to Q1 and Q21 to Q24; item 6 is
                    ' ignored.
                    sepR.Q1 = Q(1) : sepR.Q21 = Q(2) : sepR.Q22 = Q(3) : sepR.Q23 = Q(4) : sepR.Q24 = Q(5)
                    sepR.Doctor = "0"
                    sepR.Tester = Trim$(msR("평가자") & "")
                    sepR.encType = WSREC.Setup237
                    sepTableInsert(sepR)
                End If
                motherForm.lblInfoSub.Text = "폐렴,패혈증변환 => 차트번호:" & itR.Chart & "  수진자명:" & itR.Suname & "  평가일자:" & Format$(Val(Ymd), "0000년 00월 00일")
            End If

            With motherForm.barSub
                ' Progress also advances for skipped rows, so it reaches 100 at the last row.
                .Value = CLng(nowCNT / nowCount * 100)
                .Text = .Value & " %"
            End With
        Next

        msDt = Nothing

        MsgBox("폐렴,패혈증 변환이 완료되었습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Copies each long-term care assessment of 환자평가표 (columns named by the form's items, b_1,
    ''' c_5a, d_1, ...) into ltcdrglist, for the claim period that is open on the assessment day.
    ''' Rows whose admission is not in it and ich are skipped.
    ''' </summary>
    Private Sub ltcDrgConv(ByVal msCon As SqlClient.SqlConnection)
        Dim msDt As DataTable
        Dim itR As New clsCalculateStructure.itRecord, ichR As New clsCalculateStructure.ichRecord
        Dim ldlR As New ltcDrgListRecord
        Dim Ymd As String, Ibymd As String, i As Integer

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "ltcdrglist", True)

        ' Rows are processed in patient then assessment-date order, and every row with a found
        ' claim period is written, whatever its 평가구분.
        msDt = modCommon.MSSQL_SELECT(msCon, " SELECT * FROM 환자평가표 ORDER BY 환자번호 ASC, 평가일 ASC ", "")
        If msDt.Rows.Count < 1 Then
            MsgBox("변환할 환자평가표가 없습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
            msDt = Nothing
            Return
        End If

        Dim nowCount As Integer = msDt.Rows.Count
        Dim nowCNT As Integer = 0
        For Each dr As DataRow In msDt.Rows
            Application.DoEvents()
            nowCNT += 1

            Ymd = ""
            If IsDate(Trim$(dr("평가일") & "")) Then Ymd = Format$(CDate(Trim$(dr("평가일") & "")), "yyyyMMdd")
            Ibymd = ""
            If IsDate(Trim$(dr("입원일시") & "")) Then Ibymd = Format$(CDate(Trim$(dr("입원일시") & "")), "yyyyMMdd")
            If Trim$(Ymd) <> "" AndAlso itRead(welvavikChartSeek(Trim$(dr("환자번호") & "")), Ibymd, Ymd, itR, ichR) = True Then
                With ldlR
                    .Initialize()
                    .Auto = 0
                    .Ymd = Ymd
                    .Saup = ichR.Saup
                    ' The institution number comes from the WKSREC entry for the claim period's
                    ' Saup.
                    .YoyangKiho = WKSREC(ichR.Saup).Yoyangno
                    .Chart = ichR.Chart
                    .Yuhyung = ichR.Yuhyung
                    .Fibymd = itR.Fymd
                    .Ibymd = ichR.Ibymd
                    .Startymd = ichR.Startymd
                    .Jinchal = itR.Jinchal
                    .Suname = itR.Suname
                    .Sex = itR.Sex
                    .Jumin = itR.Jumin
                    .Nai = Val(Strings.Left(AgeCalculate(Ymd, itR.birthDay), 3))
                    .Byungsil = itR.bsCode
                    .Gubun = Trim$(dr("평가구분") & "")              '1:평가표 2:통합 3:중도퇴실
                    .Stay = Trim$(dr("입원전상태") & "")
                    .Career = Trim$(dr("교육수준") & "")
                    .BPHigh = Val(dr("혈압1") & "")
                    .BPLow = Val(dr("혈압2") & "")
                    ' Items read with Val become numbers, with unreadable text becoming 0; items
                    ' read with Trim$ keep their text.
                    .B1 = Val(dr("b_1") & "")
                    .B2 = Trim$(dr("b_2") & "")
                    .C1 = Trim$(dr("c_1") & "")
                    .C2 = Trim$(dr("c_2") & "")
                    .C3 = Trim$(dr("c_3") & "")
                    .C4 = Trim$(dr("c_4") & "")
                    ' Lettered sub-items: c_5a .. c_5n fill C5(1) .. C5(14), and so on.
                    For i = 1 To 14 : .C5(i) = Trim$(dr("c_5" & Chr(96 + i)) & "") : Next
                    .C6_a = Trim$(dr("c_6a") & "")
                    .C6_b1 = Val(dr("c_6b1") & "")
                    .C6_b2 = Trim$(dr("c_6b2") & "")
                    For i = 1 To 10 : .D(i) = Val(dr("d_" & i) & "") : Next
                    .D11 = Val(dr("d_11") & "")
                    .D12_a = Val(dr("d_12a") & "")
                    .D12_b = Val(dr("d_12b") & "")
                    .D12_c = Val(dr("d_12c") & "")
                    .E1 = Val(dr("e_1") & "")
                    .E2 = Val(dr("e_2") & "")
                    ' The letter scheme works as for C5: E3 and F2 take a to h, F1 a to w, G1 and
                    ' I4 a to e, I5 a to g, and K1 a to l.
                    For i = 1 To 8 : .E3(i) = Val(dr("e_3" & Chr(96 + i)) & "") : Next
                    For i = 1 To 23 : .F1(i) = Val(dr("f_1" & Chr(96 + i)) & "") : Next
                    For i = 1 To 8 : .F2(i) = Val(dr("f_2" & Chr(96 + i)) & "") : Next
                    For i = 1 To 5 : .G1(i) = Val(dr("g_1" & Chr(96 + i)) & "") : Next
                    .G3_a = Val(dr("g_3a") & "")
                    .G3_b = Val(dr("g_3b") & "")
                    .G4 = Val(dr("g_4") & "")
                    .H1 = Val(dr("h_1") & "")
                    .H3_a = Val(dr("h_3a") & "")
                    .H3_b = Val(dr("h_3b") & "")
                    .H4_a = Trim$(dr("h_4a") & "")
                    .H4_b = Trim$(dr("h_4b") & "")
                    ' Each I1 item has two columns: i_1a1 fills I1_a(1) and i_1a2 fills I1_b(1),
                    ' continuing through i_1d1 and i_1d2.
                    For i = 1 To 4
                        .I1_a(i) = Val(dr("i_1" & Chr(96 + i) & "1") & "")
                        .I1_b(i) = Val(dr("i_1" & Chr(96 + i) & "2") & "")
                    Next
                    .I2_a = Val(dr("i_2a") & "")
                    .I2_b = Trim$(dr("i_2b") & "")
                    .I3 = Val(dr("i_3") & "")
                    For i = 1 To 5 : .I4(i) = Val(dr("i_4" & Chr(96 + i)) & "") : Next
                    For i = 1 To 7 : .I5(i) = Val(dr("i_5" & Chr(96 + i)) & "") : Next
                    .J1 = Val(dr("j_1") & "")
                    For i = 1 To 12 : .K1(i) = Val(dr("k_1" & Chr(96 + i)) & "") : Next
                    .K2 = Val(dr("k_2") & "")
                    .Doctor = "0"
                    .Tester = Trim$(dr("평가자") & "")
                    .Etc1 = "0"
                    ' Etc2 repeats the admission's Fymd, which is also stored in Fibymd.
                    .Etc2 = itR.Fymd
                    .encType = WSREC.Setup237
                End With
                ldlTableInsert(ldlR)
                ' The label shows the claim period's start date, not the assessment date.
                motherForm.lblInfoSub.Text = "환자평가표 => 차트번호:" & ldlR.Chart & "  수진자명:" & ldlR.Suname & "  시작일자:" & Format$(Val(ldlR.Startymd), "0000년 00월 00일")
            End If

            With motherForm.barSub
                ' Progress counts every source row, including skipped ones.
                .Value = CLng(nowCNT / nowCount * 100)
                .Text = .Value & " %"
            End With
        Next

        msDt = Nothing

        MsgBox("환자평가표 변환이 완료되었습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
    End Sub
End Class
