Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports pelnodexModCommon
Imports pelnodexCalculateStructure

Partial Public Class frmOtherType5
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Sub itConv(ByVal msCon As SqlClient.SqlConnection)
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
        sQuery += " Where a.환자번호 = b.환자번호 "
        sQuery += " AND a.내원번호 = b.내원번호 "
        ' Rows are taken in admission-time order, so the records are inserted chronologically.
        sQuery += " ORDER BY b.입원일시, a.환자번호, a.내원번호 ASC "
        Dim msDt As DataTable = modCommon.MSSQL_SELECT(msCon, sQuery, "")
        If msDt.Rows.Count < 1 Then
            MsgBox("변환할 입퇴원이 없습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
            msDt = Nothing
            Return
        End If

        Dim nowCount As Integer = msDt.Rows.Count
        Dim nowCNT As Integer = 0
        For Each msR As DataRow In msDt.Rows
            ' This lets the form repaint the progress bar during a long loop.
            Application.DoEvents()
            nowCNT += 1
            itConvOne(msCon, msR, False, "")

            With motherForm.barSub
                ' For example, 37 of 200 gives 18.5, which CLng rounds to 18 (round half to even).
                .Value = CLng(nowCNT / nowCount * 100)
                .Text = .Value & " %"
            End With
        Next

        msDt = Nothing

        MsgBox("입퇴원변환이 완료되었습니다.!!!", vbInformation, "샘 플 시 스 템 (주)")
    End Sub

    Private Function itConvOne(ByVal msCon As SqlClient.SqlConnection, ByVal dR As DataRow, Optional ByVal notMessage As Boolean = False, Optional ByVal ofChart As String = "") As Boolean
        Dim itR As New clsCalculateStructure.itRecord, ichR As New clsCalculateStructure.ichRecord, bshR As New clsCalculateStructure.bshRecord
        Dim myChart As String
        Dim msDt As DataTable
        Dim sQuery As String, Yuhyung As String
        Dim gukgoSangyong As String = "", nowEp As String
        Dim cancerYN As String = "", gamyulGamyak As String = "", gongsang As String = ""

        itR.Initialize()

        myChart = Trim$(dR("환자번호") & "")
        gongsang = Trim$(dR("내원번호") & "")

        If Trim$(myChart) = "" Then
            Return False
        End If

        cancerYN = Trim$(dR("협의진찰") & "")

        gukgoSangyong = Trim$(dR("진료과목") & "")
        nowEp = ""
        gamyulGamyak = Trim$(dR("보험구분") & "")
        Yuhyung = welvavikYuhyungSeek(gamyulGamyak, nowEp, "")

        ' A row with 협의진찰 "Y" is converted only when Yuhyung is "05". Such a row gets no it record
        ' but still gets ich and bsh records, with Jabo "2".
        If UCase$(cancerYN) = "Y" And Trim$(Yuhyung) <> "05" Then
            Return False
        End If

        itR.Chart = welvavikChartSeek(myChart)
        itR.Ibymd = ""
        itR.IbTime = ""
        If IsDate(Trim$(dR("입원일시") & "")) = True Then
            itR.Ibymd = Format$(CDate(Trim$(dR("입원일시") & "")), "yyyyMMdd")
            itR.IbTime = Format$(CDate(Trim$(dR("입원일시") & "")), "HHmm")
        End If
        ' Without a parseable admission date, no record of any kind is written.
        If Trim(itR.Ibymd) = "" Then
            Return False
        End If

        ' itRead matches it_fymd against this value when it is given an admission date.
        itR.Fymd = itR.Ibymd
        ' For example, "3" becomes "03", and non-numeric text becomes "00".
        itR.Jinchal = Format$(Val(Trim$(dR("진료실") & "")), "00")
        itR.Saup = "01"
        itR.Chojae = "7"
        itR.Teymd = ""
        itR.TeTime = ""
        If IsDate(Trim$(dR("퇴원일시") & "")) = True Then
            itR.Teymd = Format$(CDate(Trim$(dR("퇴원일시") & "")), "yyyyMMdd")
            itR.TeTime = Format$(CDate(Trim$(dR("퇴원일시") & "")), "HHmm")
        End If
        itR.Gubun = "0"
        ' Gubun is "0" while the patient is still admitted and "2" once a discharge date exists.
        If Trim$(itR.Teymd) <> "" Then itR.Gubun = "2"

        ' For example, ward "A1" and room "12" give "A00001200". A non-numeric room gives "0000".
        itR.bsCode = Strings.Left(Trim$(dR("병동코드") & ""), 1) & "00" & Format$(Val(Trim$(dR("병실코드") & "")), "0000") & "00"
        itR.doLoad = Strings.Left(Trim$(dR("입원경로") & ""), 1)
        itR.ibLoad = Mid$(Trim$(dR("입원경로") & ""), 2, 1)
        itR.Chamgo = ""
        itR.Etc2 = 0
        If Trim$(selR.hosGubun) = "2" Then
            itR.Etc2 = "1"
        End If

        itR.Username = ""
        itR.encType = WSREC.Setup237

        itR.Gongsang = welvavikGongsangSeek(msCon, myChart, gongsang)
        injukRead(itR.Chart, itR.Suname, itR.Jumin, itR.birthDay, itR.Sex)

        If UCase$(cancerYN) <> "Y" Then
            '입력
            itTableInsert(itR)
        End If

        If notMessage = False Then
            motherForm.lblInfoSub.Text = "입퇴원변환 => 차트번호:" & itR.Chart & "  수진자명:" & itR.Suname & "  입원일자:" & Format$(Val(itR.Ibymd), "0000년 00월 00일")
        End If

        sQuery = " SELECT * FROM 병실환자청구기간 "
        ' Single quotes are doubled so the values stay inside the SQL string literals.
        sQuery += " WHERE 환자번호 = '" & myChart.Replace("'", "''") & "' "
        sQuery += " AND 내원번호 = '" & gongsang.Replace("'", "''") & "' "
        sQuery += " ORDER BY 청구월 ASC, 청구시작일 ASC "
        msDt = modCommon.MSSQL_SELECT(msCon, sQuery, "")
        ' With no claim-period rows, one period covers the whole stay.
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
            For Each tempR As DataRow In msDt.Rows
                Dim gubunSub As String = ""
                If Trim$(selR.hosGubun) = "2" Then
                    gubunSub = Trim$(tempR!장기입원구분 & "")
                End If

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

                ' Rows without a valid start date write no period.
                If Trim$(ichR.Startymd) = "" Then GoTo nextLine

                ichR.Kwamok = gukgoSangyong
                ' A period that does not end on the discharge date is marked "1" (continuing).
                ' Only the matching one takes the stay's gubun and discharge time.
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
                    ' itR.Etc2 is "1" whenever hosGubun is "2", so Case Else always sets Etc4 to
                    ' "1".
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

        ' After the loop, ichR holds the last period processed. Every monthly record copies Jabo,
        ' Etc4, Etc5, Yuhyung and Kwamok from it.
        chSeparation(itR, ichR)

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

    Private Sub chSeparation(ByVal itR As clsCalculateStructure.itRecord, ByVal oichR As clsCalculateStructure.ichRecord)
        Dim ichR As New clsCalculateStructure.ichRecord
        Dim tempIB As String, tempTE As String
        tempIB = itR.Ibymd
        tempTE = itR.Teymd
        ' A stay with no discharge date is split through the current month. Its last period keeps
        ' a blank end date and gubun "0".
        If Trim$(tempTE) = "" Then tempTE = Format(Now, "yyyyMMdd")

        Dim tempW As String = Strings.Left(tempIB, 6)
        ' Both sides are zero-padded yyyyMM strings, so comparing them as text keeps calendar
        ' order. Each pass writes one monthly period, from the admission month through the
        ' discharge month.
        While Trim(tempW) <= Strings.Left(tempTE, 6)
            Dim yyyy As Integer = CInt(Strings.Left(tempW, 4))
            Dim MM As Integer = CInt(Mid$(tempW, 5, 2))
            Dim startYMD As String, endYMD As String, gubunCode As String
            ' In the admission month, the period starts on the admission date. If that month is
            ' also the last one, the stay makes a single period.
            If Trim$(tempW) = Strings.Left(tempIB, 6) Then
                startYMD = tempIB
                If Trim$(tempW) = Strings.Left(tempTE, 6) Then
                    '같다면 정식
                    If Trim$(itR.Teymd) = "" Then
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
                ' Every later month starts on day 01.
                startYMD = tempW & "01"
                If Trim$(itR.Teymd) = "" Then
                    gubunCode = "0"
                    endYMD = ""
                Else
                    gubunCode = itR.Gubun
                    endYMD = itR.Teymd
                End If
            Else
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
            ' Only a period marked "2" carries the discharge time.
            If Trim$(ichR.Gubun) = "2" Then ichR.TeTime = oichR.TeTime
            ichR.Jabo = oichR.Jabo
            ichR.Etc4 = oichR.Etc4
            ichR.Etc5 = oichR.Etc5

            ichR.inUser = oichR.inUser

            ichTableInsert(ichR)

            MM += 1
            If MM > 12 Then
                yyyy += 1
                MM = 1
            End If
            ' Month rollover, for example 202312 becomes 202401.
            tempW = Format$(yyyy, "0000") & Format$(MM, "00")
        End While
    End Sub

    Private Function itRead(ByVal Chart As String, ByVal Ibymd As String, ByVal Symd As String, ByRef itR As clsCalculateStructure.itRecord, ByRef ichR As clsCalculateStructure.ichRecord) As Boolean
        Dim [calL] As Object = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        itR.Initialize()
        ichR.Initialize()
        Dim sQuery As String = " SELECT *, " & modCommon.Decryptsql("it_jumin", "itjumin") & " FROM it "
        sQuery += " WHERE it_chart = '" & MySqlHelper.EscapeString(Chart & "") & "' "
        ' With a date, the lookup is by first-admission date. Without one, it finds stays open on
        ' Symd: admitted by then and either not discharged or discharged on or after it.
        If Trim$(Ibymd) <> "" Then
            sQuery += " AND it_fymd = '" & MySqlHelper.EscapeString(Ibymd & "") & "' "
        Else
            sQuery += " AND it_ibymd <= '" & MySqlHelper.EscapeString(Symd & "") & "' "
            sQuery += " AND ( it_teymd = '' OR ( it_teymd <> '' AND it_teymd >= '" & MySqlHelper.EscapeString(Symd & "") & "' )) "
        End If
        ' Only the latest matching admission is used.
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
        ' This is a string comparison, so it relies on kwamok codes having a fixed width.
        sQuery += " AND ch_kwamok < '80' "
        sQuery += " AND ch_startymd <= '" & MySqlHelper.EscapeString(Symd & "") & "' "
        sQuery += " ORDER BY ch_startymd DESC "
        msDt = modCommon.My_SELECT(modCommon.myCon, sQuery, modCommon.WSREC.DBDir)
        ' itR may already be filled when this returns False.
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

    Private Sub pneSepConv(ByVal msCon As SqlClient.SqlConnection)

    End Sub

    Private Sub ltcDrgConv(ByVal msCon As SqlClient.SqlConnection)

    End Sub
End Class
