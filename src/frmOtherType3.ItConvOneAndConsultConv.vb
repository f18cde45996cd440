' Converts admission records from a SQL Server source into the local it, ich and bsh tables, and
' splits consult records by calendar month. itConvOne turns one admission row into an it record,
' inserts it, then adds one ich row per treatment row and one bsh row per bed-history row. It then
' patches the it row through its Auto key. The brain…Seek helpers look up bed codes, doctor data
' and injury codes for it. itConsultConv reads every it row joined to its first ich row and hands
' each pair to chSeparation, which writes one ich record per month of the stay. Option Strict Off
' is relied on for the late-bound calls on clsCD and for the string-to-integer conversions in
' chSeparation.
Option Strict Off
Option Explicit On

Imports pelnodexCalculateStructure
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon
Imports System.Data.SqlClient

Partial Public Class frmOtherType3
    Inherits DevComponents.DotNetBar.OfficeForm

#Region " 리드 후 처방테이블 (임시테이블 경과가 아닌 경우 사용가능) "
    '==============================================================================================
    '   병상번호 조회
    '   입   력 : bChart => 차트번호, Ibymd => 입원일
    '   출   력 : 병상번호
    '==============================================================================================
    Private Function brainBscodeSeek(ByVal msCon As SqlConnection, ByVal bChart As String, ByVal Ibymd As String) As String
        Dim rtn As String
        Dim Rs As DataTable
        Dim sql As String = " SELECT * FROM " & tblR.bedmTbl

        sql &= "  WHERE bedm_cham = '" & Replace(bChart, "'", "''") & "' "
        sql &= " AND bedm_in_date = '" & Replace(Ibymd, "'", "''") & "' "
        Rs = MSSQL_SELECT(msCon, sql, "")
        ' When no bed row matches the chart and admission date, the bed code is an empty string.
        If Rs.Rows.Count < 1 Then
            rtn = ""
        Else
            ' Only the first matching row is used, even if the query returns several.
            Dim sRoom As String = Trim(Rs.Rows(0).Item("bedm_room") & "")
            Dim sFloor As String = Strings.Left(sRoom, 1)
            Dim sBed As String = Trim(Rs.Rows(0).Item("bedm_key") & "")
            ' The code is the room's first character, the room padded to four digits, then the bed
            ' padded to two. For example, room "305" and bed "2" give "3" & "0305" & "02" =
            ' "3030502".
            rtn = sFloor & Format(Val(sRoom), "0000") & Format(Val(sBed), "00")
        End If
        Rs = Nothing
        Return rtn
    End Function

    '==============================================================================================
    '   의사코드 조회
    '   입   력 : dctrCod => 의사코드
    '   출   력 : 의사코드, Kwamok => 진료과목, Saup => 사업자구분
    '==============================================================================================
    Private Function brainJinchalSeek(ByVal dctrCod As String, Optional ByRef Kwamok As String = "", Optional ByRef Saup As String = "") As String
        Dim rtn As String
        Dim Rs As DataTable
        Dim sql As String = " SELECT * FROM doctor "

        ' The source doctor code is matched against doctor_etc10. The value returned is
        ' doctor_code.
        sql &= "  WHERE doctor_etc10 = '" & Replace(dctrCod, "'", "''") & "' "
        ' Queries through the shared local connection myCon rather than the SQL Server connection
        ' used by the other lookups.
        Rs = My_SELECT(myCon, sql, WSREC.DBDir)
        ' With no match, the returned code is empty and the ByRef outputs fall back to subject
        ' "23" and business type "01". Callers therefore always receive non-empty defaults for
        ' these two.
        If Rs.Rows.Count < 1 Then
            rtn = ""
            Kwamok = "23"
            Saup = "01"
        Else
            rtn = Trim(Rs.Rows(0).Item("doctor_code") & "")
            Kwamok = Trim(Rs.Rows(0).Item("doctor_kwamok") & "")
            Saup = Trim(Rs.Rows(0).Item("doctor_saup") & "")
        End If
        Rs = Nothing
        Return rtn
    End Function

    '==============================================================================================
    '   공상구분 조회
    '   입   력 : bGongsang => 공상구분
    '   출   력 : 공상코드
    '==============================================================================================
    Private Function braingGongsangSeek(ByVal bGongsang As String) As String
        Dim rtn As String

        ' Only "2" to "5" have codes. Any other value, including a blank one, yields "".
        Select Case Trim(bGongsang)
            Case "2"
                rtn = "C"
            Case "3"
                rtn = "H"
            Case "4"
                rtn = "E"
            Case "5"
                rtn = "F"
            Case Else
                rtn = ""
        End Select
        Return rtn
    End Function

    '==============================================================================================
    '   리드 후 처방테이블
    '   입   력 : dR => it리드 레코드
    '   출   력 : Boolean치
    '==============================================================================================
    Private Function itConvOne(ByVal msCon As SqlConnection, ByVal dR As DataRow, Optional ByVal notMessage As Boolean = False, Optional ByVal ofChart As String = "") As Boolean
        Dim itR As New clsCalculateStructure.itRecord
        Dim ichR As New ichRecord
        Dim bshR As New bshRecord

        Dim sql As String = ""

        Dim Chart As String
        Dim iinfsSql As String
        Dim iinfsRs As DataTable
        Dim iinfsPart As String
        Dim iinfsDr As DataRow

        itR.Initialize()

        ' A blank chart number returns False before anything is inserted.
        Chart = Trim(dR.Item("iinf_cham") & "")
        If Trim(Chart) = "" Then Return False

        '리드 차트번호
        itR.Chart = brainChartSeek(Chart)
        '리드 입원일
        itR.Ibymd = Replace(Trim(dR.Item("iinf_in_date") & ""), "-", "")
        '리드 입원시각
        itR.IbTime = Replace(Trim(dR.Item("iinf_in_time") & ""), ":", "")
        '리드 전과이력일
        itR.Fymd = itR.Ibymd
        '리드 진료과 ###
        itR.Jinchal = "01"
        '리드 사업자구분 ### selR.hosSaup
        itR.Saup = "01"
        '리드 초재여부
        itR.Chojae = brainChojaeSeek(Trim(dR.Item("iinf_chojae") & ""), itR.Ibymd, itR.IbTime)
        '리드 퇴원일
        itR.Teymd = Replace(Trim(dR.Item("iinf_out_date") & ""), "-", "")
        '리드 퇴원시각
        itR.TeTime = Replace(Trim(dR.Item("iinf_out_time") & ""), ":", "")
        ' An admission with no discharge date keeps no discharge time either.
        If Trim(itR.Teymd) = "" Then itR.TeTime = ""
        '리드 구분
        itR.Gubun = "0" '### 병원구분에 따른 구분
        ' Gubun is "2" once a discharge date exists, otherwise "0".
        If Trim(itR.Teymd) <> "" Then itR.Gubun = "2"
        '리드 병상번호
        itR.bsCode = ""
        ' bsCode was just cleared, so the bed lookup always runs here.
        If Trim(itR.bsCode) = "" Then
            itR.bsCode = brainBscodeSeek(msCon, Chart, itR.Ibymd)
        End If

        '리드 출발장소
        itR.doLoad = Trim(dR.Item("iinf_ar_route") & "")
        '리드 입원장소
        itR.ibLoad = Trim(dR.Item("iinf_in_route") & "")
        '리드 첨고사항
        itR.Chamgo = ""
        '리드 기타2
        itR.Etc2 = 0
        ' Only when hosGubun is "2" is the record marked with Etc2 "1". The ich rows below copy
        ' this mark into Etc4.
        If Trim(selR.hosGubun) = "2" Then itR.Etc2 = "1" '### 장기입원자 표시

        '리드 사용자계정
        itR.Username = ""
        '리드 암호화유무
        itR.encType = WSREC.Setup237

        '--------------------------------------------------------------------
        '   입퇴원변환 => 입력
        '--------------------------------------------------------------------
        injukRead(itR.Chart, itR.Suname, itR.Jumin, itR.birthDay, itR.Sex)
        ' The later ich and bsh rows and both UPDATE statements key on itR.Auto, so this insert
        ' must come before them.
        itTableInsert(itR)
        If notMessage = False Then
            ' Formats the eight-digit Ibymd as a number split into 4-2-2 digits with year, month
            ' and day labels.
            motherForm.lblInfoSub.Text() = "입퇴원변환 => 차트번호:" & itR.Chart & "  수진자명:" & itR.Suname & "  입원일자:" & Format(Val(itR.Ibymd), "0000년 00월 00일")
        End If

        '========================================================================
        '   리드 후 처방테이블 입력 ICH
        '========================================================================
        '--------------------------------------------------------------------------
        '   한방 진료내역 쿼리
        '--------------------------------------------------------------------------
        Dim jinchal As String = ""
        Dim saup As String = ""
        Dim kwamok As String = ""
        Dim gongsang As String = ""
        Dim iinfsPartName As String

        iinfsSql = " SELECT * FROM " & tblR.iinfsTbl & " "
        iinfsSql &= " WHERE iinfs_cham = '" & Replace(Chart, "'", "''") & "' "
        iinfsSql &= " AND iinfs_in_date = '" & Replace(itR.Ibymd, "'", "''") & "' "
        ' Rows are taken in begin-date order. This matters because jinchal, kwamok, saup and
        ' gongsang are overwritten on each pass and keep the last row's values after the loop.
        iinfsSql &= " ORDER BY iinfs_begin_date ASC "
        iinfsRs = MSSQL_SELECT(msCon, iinfsSql, "")
        If iinfsRs.Rows.Count > 0 Then
            For Each iinfsDr In iinfsRs.Rows
                iinfsPart = Trim(iinfsDr.Item("iinfs_part") & "")

                iinfsPartName = brainPartSeek(msCon, Trim(iinfsDr.Item("iinfs_orgm") & ""))

                ' kwamok and saup are filled ByRef. They hold "23" and "01" when the doctor is not
                ' found.
                jinchal = brainJinchalSeek(Trim(iinfsDr.Item("iinfs_dctr") & ""), kwamok, saup)
                gongsang = braingGongsangSeek(Trim(iinfsDr.Item("iinfs_g_gong") & ""))

                ichR.Initialize()
                ichR.itAuto = itR.Auto
                ichR.Chart = itR.Chart
                ichR.Ibymd = itR.Ibymd
                ichR.Saup = saup
                ' A blank business type from the doctor lookup falls back to the it record's
                ' value.
                If Trim(ichR.Saup) = "" Then ichR.Saup = itR.Saup
                ichR.Etc2 = Trim(iinfsDr.Item("iinfs_dae") & "")
                ichR.Startymd = itR.Ibymd
                ichR.Endymd = itR.Teymd
                ichR.Kwamok = kwamok
                ichR.Gubun = itR.Gubun
                ichR.TeTime = itR.TeTime
                ichR.Jabo = "0"
                ichR.Etc4 = 0
                ichR.Etc5 = 0
                ' The treatment type is derived from the department name, the part code and the
                ' Etc2 value just copied from iinfs_dae.
                ichR.Yuhyung = brainYuhyungSeek(iinfsPartName, True, iinfsPart, ichR.Etc2, "", "")
                If Trim(selR.hosGubun) = "2" Then
                    If Trim(itR.Etc2) = "1" Then
                        ichR.Etc4 = 1 '### 장기입원자 표시
                    End If
                End If
                ichTableInsert(ichR)

            Next
        End If
        iinfsRs = Nothing


        ' The it row is updated only when the last treatment row's doctor was found. With no
        ' treatment rows, jinchal stays empty and the it row keeps "01"/"01" and a blank injury
        ' code.
        If Trim(jinchal) <> "" Then
            '--------------------------------------------------------------------
            '   리드 후 처방테이블 입력 BSH, IT
            '--------------------------------------------------------------------
            itR.Saup = saup
            itR.Jinchal = jinchal
            itR.Gongsang = gongsang
            sql = " UPDATE it SET "
            sql &= " it_saup = '" & Replace(itR.Saup, "'", "''") & "', "
            sql &= " it_jinchal = '" & Replace(itR.Jinchal, "'", "''") & "', "
            sql &= " it_gongsang = '" & Replace(itR.Gongsang, "'", "''") & "' "
            ' it_auto is concatenated unquoted, so Auto is expected to be numeric.
            sql &= " WHERE it_auto = " & itR.Auto & " "
            My_EXECUTE(myCon, sql, WSREC.DBDir)
        End If

        '--------------------------------------------------------------------------
        '   양방 진료내역 쿼리
        '--------------------------------------------------------------------------
        '수술관련 입력
        Dim bhisSql As String
        Dim bhisRs As DataTable
        Dim bhisDr As DataRow
        Dim sRoom As String
        Dim sBed As String

        bhisSql = " SELECT * FROM " & tblR.bhisTbl & " "
        bhisSql &= " WHERE bhis_cham ='" & Replace(Chart, "'", "''") & "'  "
        ' Bed history is limited to moves dated on or after admission. The upper bound applies
        ' only when a discharge date exists, so an open stay takes all later moves.
        bhisSql &= " AND bhis_s_date >= '" & Replace(itR.Ibymd, "'", "''") & "' "
        If Trim(itR.Teymd) <> "" Then
            bhisSql &= " AND bhis_s_date <= '" & Replace(itR.Teymd, "'", "''") & "' "
        End If
        bhisRs = MSSQL_SELECT(msCon, bhisSql, "")
        ' With no bed history, a single bsh row is written for the admission day and time, using
        ' the bed code from the bedm lookup.
        If bhisRs.Rows.Count < 1 Then
            bshR.Initialize()
            bshR.itAuto = itR.Auto
            bshR.Chart = itR.Chart
            bshR.Ibymd = itR.Ibymd
            bshR.Ymd = itR.Ibymd
            bshR.bsCode = itR.bsCode
            bshR.Jinchal = itR.Jinchal
            bshR.Time = itR.IbTime
            bshTableInsert(bshR)
        Else
            For Each bhisDr In bhisRs.Rows
                sRoom = Trim(bhisDr.Item("bhis_room") & "")
                sBed = Trim(bhisDr.Item("bhis_bedm") & "")
                bshR.Initialize()
                bshR.itAuto = itR.Auto
                bshR.Chart = itR.Chart
                bshR.Ibymd = itR.Ibymd
                bshR.Ymd = Trim(bhisDr.Item("bhis_s_date") & "")
                ' This code adds "00" after the floor character, unlike brainBscodeSeek. For
                ' example, room "305" and bed "2" give "3" & "00" & "0305" & "02" = "300030502".
                bshR.bsCode = Strings.Left(sRoom, 1) & "00" & Format(Val(sRoom), "0000") & Format(Val(sBed), "00")
                bshR.Jinchal = itR.Jinchal
                bshTableInsert(bshR)
            Next

            ' The it row takes the bed code of the last row processed. The bed-history query has
            ' no ORDER BY, so which row that is depends on the order the server returns.
            itR.bsCode = bshR.bsCode
            '-------------------------------------------------------
            '   it자료 저장
            '-------------------------------------------------------

            sql = " UPDATE it SET "
            sql &= " it_bscode = '" & Replace(itR.bsCode, "'", "''") & "' "
            sql &= " WHERE it_auto = " & itR.Auto & " "
            My_EXECUTE(myCon, sql, WSREC.DBDir)
        End If
        bhisRs = Nothing

        Return True

    End Function
#End Region

#Region " 리드 후 처방테이블 (임시테이블 경과가 아닌 경우 사용가능) "
    Private Sub itConsultConv()
        '----------------------------------------------------------
        '   리드 후 처방테이블
        '----------------------------------------------------------
        Dim Rs As DataTable
        Dim sql As String
        Dim tCnt, kCnt As Integer

        Dim clsCD As Object
        ' The calculation class is loaded by reflection and held as Object. The itReadFromRs and
        ' ichReadFromRs calls below are therefore late-bound.
        clsCD = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        Dim itR As itRecord
        Dim ichR As ichRecord

        Dim ymd As String

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ymd = Format(Now, "yyyyMMdd")
        ymd = Strings.Left(ymd, 6) & NalsuGaesan2(Val(Strings.Left(ymd, 4)), Val(Mid(ymd, 5, 2)))

        '------------------------------------------------------------
        '   한방진료 들어온 리드자료 불러오기
        '------------------------------------------------------------
        sql = " SELECT * , " & Decryptsql("it_jumin", "itjumin") & " FROM it, ich "
        sql &= " WHERE it_auto = ch_itauto "
        ' Matching ch_startymd to the admission date selects the ich row that begins the stay.
        ' Month segments starting on the 1st are not picked up unless admission itself was on that
        ' day.
        sql &= " AND it_ibymd = ch_startymd "
        sql &= " ORDER BY it_chart ASC, it_ibymd ASC "

        Rs = My_SELECT(myCon, sql, WSREC.DBDir)
        ' With nothing to split, the routine exits silently without the completion message.
        If Rs.Rows.Count < 1 Then
            Rs = Nothing
            clsCD = Nothing
            Exit Sub
        End If

        tCnt = Rs.Rows.Count : kCnt = 0
        For Each itRs As DataRow In Rs.Rows
            ' DoEvents lets the form repaint the labels and progress bar during the long loop.
            Application.DoEvents()
            kCnt = kCnt + 1
            itR = clsCD.itReadFromRs(itRs)
            ichR = clsCD.ichReadFromRs(itRs)

            motherForm.lblInfoSub.Text() = "입퇴원 한방협진 분리 : 차트번호-" & itR.Chart & " 수진자명-" & itR.Suname & " 입원일자-" & Format(Val(itR.Ibymd), "0000년 00월 00일")
            chSeparation(itR, ichR)

            With motherForm.barSub
                ' The progress bar shows the percentage of rows processed. For example, 3 of 12
                ' rows gives CLng(0.25 * 100) = 25.
                .Value = CLng((kCnt / tCnt) * 100)
                .Text = .Value & " %"
            End With
        Next
        Rs = Nothing : clsCD = Nothing

        MsgBox("입퇴원 협진분리 작업이 완료되었습니다.!!", MsgBoxStyle.Information, "한 빛 정 보 (주)")
    End Sub

    ''' <summary>
    ''' Writes one ich record per calendar month from admission to discharge, or to today when the
    ''' stay is open. Each record copies the consult fields from oichR but takes its own date range
    ''' and Gubun.
    ''' </summary>
    Private Sub chSeparation(ByVal itR As clsCalculateStructure.itRecord, ByVal oichR As clsCalculateStructure.ichRecord)
        Dim ichR As New ichRecord

        Dim bYmd As String = itR.Ibymd
        Dim eYmd As String = itR.Teymd
        Dim sYm As String, sY, sM As Integer
        Dim sYmd As String = ""
        Dim eYmd2 As String = ""
        Dim nGubun As String

        ' An open admission is split up to the current date, so its last segment is the current
        ' month.
        If Trim(eYmd) = "" Then eYmd = Format(Now, "yyyyMMdd")


        sYm = Strings.Left(bYmd, 6)

        ' The loop compares yyyyMM strings. This works because both are fixed-width digits, so
        ' text order matches date order.
        Do While Trim(sYm) <= Strings.Left(eYmd, 6)
            sY = Strings.Left(sYm, 4)
            ' sY and sM are Integers assigned from substrings, which relies on implicit
            ' conversion.
            sM = Mid(sYm, 5, 2)

            ' The first month starts on the admission day and later months on the 1st. Every month
            ' but the last ends on its last day with Gubun "1". The last month ends at discharge
            ' with the it record's Gubun, or stays open with "0". For example, a stay from the
            ' 15th of one month to the 10th of the month after next gives three rows: 15th to
            ' month end "1", full month "1", and 1st to 10th with itR.Gubun.
            If Trim(sYm) = Strings.Left(bYmd, 6) Then
                sYmd = bYmd
                If Trim(sYm) = Strings.Left(eYmd, 6) Then
                    If Trim(itR.Teymd) = "" Then
                        nGubun = "0"
                        eYmd2 = ""
                    Else
                        nGubun = itR.Gubun
                        eYmd2 = itR.Teymd
                    End If
                Else
                    ' NalsuGaesan2 supplies the day number appended to yyyyMM to close a full
                    ' month.
                    eYmd2 = sYm & NalsuGaesan2(sY, sM)
                    nGubun = "1"
                End If
            Else
                If Trim(sYm) = Strings.Left(eYmd, 6) Then
                    sYmd = sYm & "01"
                    If Trim(itR.Teymd) = "" Then
                        nGubun = "0"
                        eYmd2 = ""
                    Else
                        nGubun = itR.Gubun
                        eYmd2 = itR.Teymd
                    End If
                Else
                    sYmd = sYm & "01"
                    eYmd2 = sYm & NalsuGaesan2(sY, sM)
                    nGubun = "1"
                End If
            End If

            ichR.Initialize()
            ichR.itAuto = oichR.itAuto
            ichR.Chart = oichR.Chart
            ichR.Ibymd = oichR.Ibymd
            ichR.Saup = oichR.Saup
            ichR.Yuhyung = oichR.Yuhyung
            ichR.Etc2 = oichR.Etc2
            ichR.Startymd = sYmd
            ichR.Endymd = eYmd2
            ichR.Kwamok = oichR.Kwamok
            ichR.Gubun = nGubun '수정(2016-04-28)
            ichR.TeTime = ""
            ' Only a discharged segment (Gubun "2") keeps the discharge time.
            If Trim(ichR.Gubun) = "2" Then ichR.TeTime = oichR.TeTime
            ichR.Jabo = oichR.Jabo
            ichR.Etc4 = oichR.Etc4
            ichR.Etc5 = oichR.Etc5
            ichR.inUser = oichR.inUser
            ichTableInsert(ichR)

            sM = sM + 1
            ' Rolls from December to January of the next year. For example, sY 2000 and sM 13
            ' become 2001 and 1, which gives "200101".
            If sM > 12 Then sY = sY + 1 : sM = 1
            sYm = Format(sY, "0000") & Format(sM, "00")

        Loop

    End Sub


#End Region

End Class
