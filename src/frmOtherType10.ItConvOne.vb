Imports System.Data.SqlClient
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord

Partial Public Class frmOtherType10
    Inherits DevComponents.DotNetBar.OfficeForm


    ''' <summary>
    ''' Converts one admission (chart number pair plus admission date) from the mdh_ipwon rows into
    ''' it, ich and bsh records. Returns False without writing anything when no mdh_ipwon row
    ''' matches, and True otherwise. notMessage suppresses the progress text on the parent form.
    ''' </summary>
    Private Function itConvOne(ByVal msCon As SqlConnection, ByVal kChart1 As Integer, ByVal kChart2 As Integer, ByVal inDay As String, Optional ByVal notMessage As Boolean = False) As Boolean
        '--------------------------------------------------------------------------------
        '   입퇴원 테이블 읽기
        '   조건 :  차트번호, 입원일자
        '--------------------------------------------------------------------------------
        Dim R As DataRow
        Dim dTable As DataTable
        Dim mySql As String = ""

        Dim itRec As New itRecord
        Dim bshRec As New bshRecord

        ' Holds ip_chnoseq of the current row. It links the row to its mdh_ipchung rows, both for
        ' the KoreaSick lookup and for itSubConv.
        Dim ipchungChNo As Integer     '  병동이동 차트 no
        Dim ipDataChas As String       '  병동이동 차수
        Dim ipADRGIndex As String      '  ADRG 2010 사용

        ' Is True only while the loop is on the last mdh_ipwon row. Only that row may carry a
        ' discharge into the it record.
        Dim tCnt As Boolean = False    '  재원기간도중 퇴원처리 ,second
        Dim ETCRPT As String

        Dim ipGwa As String = ""
        Dim KoreaSick As String = ""

        Dim iCountRow As Integer    '  총 자료수
        Dim ipCount As Integer = 0  '  입퇴원(chung) count

        ETCRPT = ""

        ' Sorting by ip_chnoseq makes the last row read the last ward segment of the stay, which
        ' is what tCnt relies on.
        mySql = " SELECT * FROM mdh_ipwon "
        mySql = mySql & " WHERE ip_chno1 = " & kChart1 & " "
        mySql = mySql & " AND ip_chno2 = " & kChart2 & " "
        mySql = mySql & " AND ip_inday = '" & inDay & "' "
        mySql = mySql & " ORDER BY ip_chnoseq ASC "

        dTable = MSSQL_SELECT(msCon, mySql, "")
        ' With no matching admission rows the function stops before any insert or update.
        If dTable.Rows.Count < 1 Then
            dTable.Dispose()
            dTable = Nothing
            Return False
        Else
            iCountRow = dTable.Rows.Count
        End If

        For Each R In dTable.Rows
            Call itRec.Initialize()
            ipCount = ipCount + 1
            ipchungChNo = R("ip_chnoseq")           '  병동이동차트 no

            ipDataChas = Trim(R("ip_gubun") & "")
            ipADRGIndex = Trim(R("ip_adrggub") & "")
            ' Remaps ip_adrggub: "1" stays "1", "2" becomes "3", and anything else, including
            ' blank, becomes "0".
            If ipADRGIndex = "1" Then
                ipADRGIndex = "1"
            ElseIf ipADRGIndex = "2" Then
                ipADRGIndex = "3"
            Else
                ipADRGIndex = "0"
            End If

            ipGwa = Trim(R("ip_maingwa") & "")
            ' When the row has no main department, it is looked up from mdh_treatment by chart and
            ' admission date.
            If Trim(ipGwa) = "" Then
                ipGwa = kcomGwaSeek(msCon, "mdh_treatment", kChart1, kChart2, inDay)
            End If

            ' The last row (ipCount equal to iCountRow) gives 1, which converts to True. Every
            ' earlier row gives False.
            tCnt = If(ipCount = iCountRow, 1, 0)  '  퇴원처리

            '  환자정보를 읽어온다
            KoreaSick = kcomIpChungSeek(msCon, "mdh_ipchung", kChart1, kChart2, ipchungChNo)

            itRec.Chart = kcomChartMake(kChart1, kChart2)
            itRec.Ibymd = inDay

            ' Strips colons and keeps the first four characters. For example, "09:30:00" becomes
            ' "093000" and then "0930".
            itRec.IbTime = Microsoft.VisualBasic.Left(Replace(Trim(R("ip_intimes") & ""), ":", ""), 4)
            itRec.Fymd = Trim(itRec.Ibymd)

            itRec.Jinchal = kcomJinchalSeek(ipGwa, itRec.Ibymd, ETCRPT, itRec.Saup, "", "")
            ' When no examination code is found, fixed defaults are used: Jinchal "03", ETCRPT
            ' "23" and Saup "01".
            If Trim(itRec.Jinchal) = "" Then
                itRec.Jinchal = "03"
                ETCRPT = "23"
                itRec.Saup = "01"
            End If

            ' Gongsang is reset to "0" before it is passed to the first-visit lookup. It is then
            ' forced to "1" only when ip_gubun is "9".
            itRec.Gongsang = "0"
            itRec.Chojae = kcomItChojaeSeek(msCon, "mdh_treatment", kChart1, kChart2, itRec.Ibymd, itRec.Gongsang)
            If Trim(ipDataChas) = "9" Then itRec.Gongsang = "1"

            ' Removes "-" and "_" from the discharge date, so a YYYY-MM-DD value becomes YYYYMMDD.
            itRec.Teymd = Replace(Replace(Trim(R("ip_outday") & ""), "-", ""), "_", "")
            itRec.TeTime = Microsoft.VisualBasic.Left(Replace(Trim(R("ip_outtimes") & ""), ":", ""), 4)

            If Trim(itRec.Teymd) = "" Then
                itRec.TeTime = ""
            End If
            itRec.Gubun = "0"

            ' A discharge is kept only on the last segment, with Gubun "2" and 12:00 as the
            ' default time. On every other segment the discharge date and time are blanked, so
            ' ward-transfer rows stay open.
            If tCnt = True And Trim(itRec.Teymd) <> "" Then
                itRec.Gubun = "2"
                If Trim(itRec.TeTime) = "" Then
                    itRec.TeTime = "1200"
                End If
            Else
                itRec.Teymd = ""
                itRec.TeTime = ""
            End If

            itRec.bsCode = kcomBsCodeSeek(Trim(R("ip_hosil") & ""))
            itRec.doLoad = Trim(R("ip_pathdo") & "")
            itRec.ibLoad = Trim(R("ip_pathip") & "")
            itRec.Chamgo = GetStr(Trim(R("ip_bigo") & ""), 0)

            itRec.teDaegi = "0"
            itRec.Username = ""
            itRec.Etc1 = ""
            itRec.Etc2 = CStr(0)
            ' ipADRGIndex can only be "0", "1" or "3" here. A string comparison against "1"
            ' therefore sets Etc2 to "1" for "1" and "3".
            If ipADRGIndex >= "1" Then itRec.Etc2 = "1"
            itRec.Etc3 = ""
            itRec.Etc4 = "0"
            itRec.Etc5 = ""
            itRec.encType = UCase(WSREC.Setup237)

            Call injukRead(itRec.Chart, itRec.Suname, itRec.Jumin, itRec.birthDay, itRec.Sex)

            ' Only the first segment inserts the it row. Later segments take Auto from itAutoSeek
            ' by chart and admission date when it is still 0, so they attach to that same row.
            If ipCount = 1 Then
                Call itTableInsert(itRec)
            Else
                If itRec.Auto = 0 Then
                    itRec.Auto = itAutoSeek(itRec.Chart, itRec.Ibymd)
                End If
            End If

            ' Writes the discharge onto the existing it row through myCon. Source tables are read
            ' through msCon, while it, ich and bsh belong to the myCon side.
            If tCnt = True And Trim(itRec.Teymd) <> "" Then
                If itRec.Auto = 0 Then
                    itRec.Auto = itAutoSeek(itRec.Chart, itRec.Ibymd)
                End If
                mySql = " UPDATE it SET "
                mySql = mySql & " it_gubun = '" & itRec.Gubun & "', "
                mySql = mySql & " it_teymd = '" & itRec.Teymd & "', "
                mySql = mySql & " it_tetime = '" & itRec.TeTime & "' "
                mySql = mySql & " WHERE it_auto = " & itRec.Auto & " "

                Call My_EXECUTE(myCon, mySql, WSREC.DBDir)
            End If

            If notMessage = False Then
                ' Format with the mask splits the eight-digit admission date into year, month and
                ' day for the status label.
                motherForm.lblInfoSub.Text = "입퇴원변환 => 차트번호:" & itRec.Chart & "  수진자명:" & itRec.Suname & "  입원일자:" & Format(Val(itRec.Ibymd), "0000년 00월 00일")
            End If

            '--------------------------------------------------------------------------------
            '  입퇴계산(ich) 생성
            '--------------------------------------------------------------------------------
            Call itSubConv(msCon, kChart1, kChart2, ipchungChNo, itRec, ipDataChas, ETCRPT, ipADRGIndex, tCnt)
            '--------------------------------------------------------------------------------
            '  외출/외박 테이블 생성
            '--------------------------------------------------------------------------------
            bshRec.Initialize()
            ' One bsh record is inserted per segment. Its Ymd comes from the mdh_ipchung lookup
            ' made for that segment, and its time is fixed at 12:00.
            bshRec.itAuto = itRec.Auto
            bshRec.Chart = itRec.Chart
            bshRec.Ibymd = itRec.Ibymd
            bshRec.Ymd = KoreaSick
            bshRec.Time = "1200"
            bshRec.bsCode = itRec.bsCode
            bshRec.Jinchal = itRec.Jinchal
            bshRec.Sayu = ""

            Call bshTableInsert(bshRec)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Builds the ich rows for one ward segment from its mdh_ipchung lines, in ipc_lincnt order. If
    ''' there are no lines, one row covers the admission date to the discharge date. lastIt is the
    ''' caller's tCnt.
    ''' </summary>
    Private Function itSubConv(ByVal msCon As SqlConnection, ByVal kChart1 As Integer, ByVal kChart2 As Integer, _
                               ByVal chNOSeq As Integer, ByVal itR As itRecord, ByVal Gubun As String, ByVal Kwamok As String, ByVal ADRGIndex As String, ByVal lastIt As Boolean) As Boolean
        '--------------------------------------------------------------------------------
        '   입퇴원 계산
        '--------------------------------------------------------------------------------
        Dim aR As DataRow
        Dim dTable As DataTable
        Dim mySql As String
        Dim ichR As New ichRecord

        mySql = " SELECT * FROM mdh_ipchung "
        mySql = mySql & " WHERE ipc_chno1 = " & kChart1 & " "
        mySql = mySql & " AND ipc_chno2 = " & kChart2 & " "
        mySql = mySql & " AND ipc_chnoseq = " & chNOSeq
        mySql = mySql & " ORDER BY ipc_lincnt ASC "

        dTable = MSSQL_SELECT(msCon, mySql, "")
        ' Without mdh_ipchung lines, the single row is open (Gubun "0") when the it record has no
        ' discharge. Otherwise it is closed with Gubun "2" and a 12:00 default time.
        If dTable.Rows.Count < 1 Then
            Call ichR.Initialize()
            ichR.itAuto = itR.Auto
            ichR.Chart = Trim(itR.Chart)
            ichR.Ibymd = Trim(itR.Ibymd)
            ichR.Saup = Trim(itR.Saup)
            ichR.Etc2 = ""
            ichR.Yuhyung = kcomYuhyungSeek(Gubun, "", ichR.Etc2, "")
            ichR.Jabo = "0"
            ichR.Kwamok = Kwamok
            ichR.ToyakIlsu = 0
            ichR.simChk = "0"
            ichR.Etc1 = CStr(0)
            ichR.Sang = CStr(0)
            ichR.bonKumak = 0
            ichR.Etc3 = ""
            ichR.Etc4 = ADRGIndex
            ichR.Etc5 = "0"
            ichR.Startymd = Trim(itR.Ibymd)
            ichR.Endymd = Trim(itR.Teymd)
            ichR.TeTime = ""
            ichR.Gubun = CStr(0)
            If Trim(ichR.Endymd) <> "" Then
                ichR.Gubun = CStr(2)
                ichR.TeTime = itR.TeTime
                If Trim(ichR.TeTime) = "" Then
                    ichR.TeTime = "1200"
                End If
            End If

            Call ichTableInsert(ichR)
        Else
            '   퇴원후  데이터 셋팅
            Dim RePlus As String = ""

            For Each aR In dTable.Rows
                Dim lincnt As Integer = Val(aR("ipc_lincnt"))
                Dim chymd = Trim(aR("ipc_chym") & "")
                Dim indate As String = Trim(aR("ipc_instart") & "")
                Dim outdate As String = Trim(aR("ipc_inend") & "")
                Dim intn As String = Trim(aR("ipc_tnstart") & "")
                Dim outtn As String = Trim(aR("ipc_tnend") & "")
                Dim Chweeks = Trim(aR("ipc_chweek") & "")
                Dim Bons = Val(aR("ipc_bon") & "")

                '   퇴원후 자료 만들기
                If IsDate(Format(Val(outdate), "0000-00-00")) Then
                    ' Val plus the "0000-00-00" mask turns an eight-digit yyyyMMdd value into a
                    ' dashed date so IsDate and DateAdd can use it. A month-end value gives the
                    ' first day of the next month, and blank or invalid values leave RePlus
                    ' unchanged.
                    RePlus = Format(DateAdd("d", 1, Format(Val(outdate), "0000-00-00")), "yyyyMMdd")
                End If

                Call ichR.Initialize()
                ichR.itAuto = itR.Auto
                ichR.Chart = Trim(itR.Chart)
                ichR.Ibymd = Trim(itR.Ibymd)
                ichR.Saup = Trim(itR.Saup)
                ichR.Etc2 = ""
                ichR.Yuhyung = kcomYuhyungSeek(Gubun, "", ichR.Etc2, "")
                ichR.Jabo = "0"
                ichR.Kwamok = Kwamok
                ichR.ToyakIlsu = 0
                ichR.simChk = "0"
                ichR.Etc1 = CStr(0)
                ichR.Sang = CStr(0)
                ichR.bonKumak = Bons
                ichR.Etc3 = ""
                ichR.Etc4 = ADRGIndex
                ichR.Etc5 = "0"

                ' For "2" the ipc_tnstart/ipc_tnend pair is preferred. For any other value the
                ' ipc_instart/ipc_inend pair is preferred. Either way, the other pair fills a
                ' blank.
                Select Case Trim(ADRGIndex)
                    Case "2"
                        ichR.Startymd = intn
                        ichR.Endymd = outtn

                        If Trim(ichR.Startymd) = "" Then ichR.Startymd = indate
                        If Trim(ichR.Endymd) = "" Then ichR.Endymd = outdate
                    Case Else
                        ichR.Startymd = indate
                        ichR.Endymd = outdate

                        If Trim(ichR.Startymd) = "" Then ichR.Startymd = intn
                        If Trim(ichR.Endymd) = "" Then ichR.Endymd = outtn
                End Select

                ' Compares fixed-width yyyyMMdd strings, so text order matches date order. A line
                ' containing the discharge date is closed with Gubun "2". An empty Teymd sorts
                ' below any non-empty indate, so those lines get "1".
                If Trim(itR.Teymd) >= Trim(indate) And Trim(itR.Teymd) <= Trim(outdate) Then
                    ichR.Gubun = "2"
                    ichR.TeTime = itR.TeTime
                Else
                    ichR.Gubun = "1"
                    ichR.TeTime = ""
                End If

                Call ichTableInsert(ichR)
            Next

            ' When this is the last segment, no discharge is recorded and a valid RePlus exists,
            ' an open-ended period starting the day after the last line is added. An empty RePlus
            ' gives Val 0, "0000-00-00" fails IsDate, and nothing is added.
            If lastIt = True And Trim(itR.Teymd) = "" And IsDate(Format(Val(RePlus), "0000-00-00")) Then
                Call ichR.Initialize()
                ichR.itAuto = itR.Auto
                ichR.Chart = Trim(itR.Chart)
                ichR.Ibymd = Trim(itR.Ibymd)
                ichR.Saup = Trim(itR.Saup)
                ichR.Etc2 = ""
                ichR.Yuhyung = kcomYuhyungSeek(Gubun, "", ichR.Etc2, "")
                ichR.Jabo = "0"
                ichR.Kwamok = Kwamok
                ichR.ToyakIlsu = 0
                ichR.simChk = "0"
                ichR.Etc1 = CStr(0)
                ichR.Sang = CStr(0)
                ichR.bonKumak = 0
                ichR.Etc3 = ""
                ichR.Etc4 = ADRGIndex
                ichR.Etc5 = "0"
                ichR.Startymd = RePlus
                ichR.Endymd = ""
                ichR.Gubun = CStr(0)
                ichR.TeTime = ""

                Call ichTableInsert(ichR)
            End If
        End If
        ' The table is released on both branches. The empty-result branch of itConvOne disposes it
        ' separately.
        dTable.Dispose()
        dTable = Nothing

        Return True
    End Function


    ''' <summary>
    ''' Splits one ich period into calendar-month rows and inserts each one. For example, a span
    ''' from the 15th of one month to the 10th of the month after next gives three rows: the 15th to
    ''' month end, a full month, and the 1st to the discharge.
    ''' </summary>
    Private Sub chSeparation(ByVal itR As itRecord, ByVal oichR As ichRecord)
        Dim nichR As New ichRecord
        Dim sDate As String = oichR.Startymd
        Dim eDate As String = oichR.Endymd

        '   수정(2018.09.07)
        If Trim(eDate) = "" Then
            ' An open period is split up to the current month.
            eDate = Format(Now, "yyyyMMdd")
        End If

        ' idaSeq walks yyyyMM values. sDate must start with a yyyyMM value, or the integer
        ' conversions below fail.
        Dim idaSeq As String = Microsoft.VisualBasic.Left(sDate, 6)
        Dim divYear As Integer
        Dim divMon As Integer
        Dim divMDay As String
        Dim divTeYmd As String
        Dim divGubun As String

        ' A string comparison of six-digit yyyyMM values gives chronological order, including
        ' across year boundaries.
        Do While Trim(idaSeq) <= Microsoft.VisualBasic.Left(eDate, 6)
            '--------------------------------------------------------------------------------
            '   날짜분리관련 데이타 설정
            '--------------------------------------------------------------------------------
            divYear = Microsoft.VisualBasic.Left(idaSeq, 4)
            divMon = Mid(idaSeq, 5, 2)

            ' The first month starts on the real start date. When it is also the last month, the
            ' row takes the it record's discharge, or stays open (Gubun "0") when there is none.
            If Trim(idaSeq) = Microsoft.VisualBasic.Left(sDate, 6) Then
                divMDay = sDate

                If Trim(idaSeq) = Microsoft.VisualBasic.Left(eDate, 6) Then
                    If Trim(itR.Teymd) = "" Then
                        divGubun = "0"
                        divTeYmd = ""
                    Else
                        divGubun = itR.Gubun
                        divTeYmd = itR.Teymd
                    End If
                Else
                    ' The month end is built by appending NalsuGaesan2's value for that year and
                    ' month to yyyyMM. Months other than the last are closed with Gubun "1".
                    divTeYmd = idaSeq & NalsuGaesan2(divYear, divMon)
                    divGubun = "1"
                End If
            ElseIf Trim(idaSeq) = Microsoft.VisualBasic.Left(eDate, 6) Then
                divMDay = idaSeq & "01"
                If Trim(itR.Teymd) = "" Then
                    divGubun = "0"
                    divTeYmd = ""
                Else
                    divGubun = itR.Gubun
                    divTeYmd = itR.Teymd
                End If
            Else
                divMDay = idaSeq & "01"
                divTeYmd = idaSeq & NalsuGaesan2(divYear, divMon)
                divGubun = "1"
            End If

            '--------------------------------------------------------------------------------
            '   월납사항 삽입
            '--------------------------------------------------------------------------------
            Call nichR.Initialize()
            nichR.itAuto = oichR.itAuto
            nichR.Chart = oichR.Chart
            nichR.Ibymd = oichR.Ibymd
            nichR.Saup = oichR.Saup
            nichR.Yuhyung = oichR.Yuhyung
            nichR.Etc2 = oichR.Etc2
            nichR.Startymd = divMDay
            nichR.Endymd = divTeYmd
            nichR.Kwamok = oichR.Kwamok
            nichR.Gubun = divGubun
            nichR.TeTime = ""
            ' Only a row closed with Gubun "2" keeps the source row's discharge time.
            If Trim(nichR.Gubun) = "2" Then
                nichR.TeTime = oichR.TeTime
            End If
            nichR.Jabo = oichR.Jabo
            nichR.Etc4 = oichR.Etc4
            nichR.Etc5 = oichR.Etc5
            nichR.inUser = oichR.inUser

            Call ichTableInsert(nichR)

            divMon = divMon + 1

            ' Rolls month 12 over to month 1 of the next year before idaSeq is rebuilt.
            If divMon > 12 Then
                divYear = divYear + 1
                divMon = 1
            End If

            idaSeq = Format(divYear, "0000") & Format(divMon, "00")
        Loop
    End Sub

    ''' <summary>
    ''' Returns ch_auto of the latest ich row for the same chart, admission date, type and Jabo that
    ''' starts before Startymd, or on Startymd when onEqual is set. Rows with ch_etc4 "3" are
    ''' ignored, and 0 is returned when nothing matches.
    ''' </summary>
    Private Function ichTermCheck(ByVal Chart As String, ByVal Ibymd As String, ByVal Yuhyung As String, _
                                   ByVal Startymd As String, ByVal Jabo As String, Optional ByVal onEqual As Boolean = False) As Double
        '--------------------------------------------------------------------------------
        '   시작일자로 이전에 시작일자가 존재유무체크
        '--------------------------------------------------------------------------------
        Dim dTable As DataTable
        Dim mySql As String

        mySql = " SELECT * FROM ich "
        mySql = mySql & " WHERE ch_chart = '" & Chart & "' "
        mySql = mySql & " AND ch_ibymd = '" & Ibymd & "' "
        mySql = mySql & " AND ch_yuhyung = '" & Yuhyung & "' "
        mySql = mySql & " AND ch_jabo = '" & Jabo & "' "

        If onEqual Then
            mySql = mySql & " AND ch_startymd = '" & Startymd & "' "
        Else
            mySql = mySql & " AND ch_startymd < '" & Startymd & "' "
        End If

        mySql = mySql & " AND ch_etc4 <> '3' "
        ' Sorting by start date descending puts the nearest earlier start in row 0.
        mySql = mySql & " ORDER BY ch_startymd DESC "

        ' Reads through myCon, where the converted ich rows are written, not through the source
        ' connection.
        dTable = My_SELECT(myCon, mySql, WSREC.DBDir)
        If dTable.Rows.Count < 1 Then
            Return 0
        End If

        Return dTable.Rows(0)("ch_auto")
    End Function

End Class
