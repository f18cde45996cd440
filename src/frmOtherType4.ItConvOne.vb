Imports System.Data.SqlClient
Imports pelnodexCalculateStructure
Imports pelnodexModCommon

Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Converts one source admission row into an inpatient record, then builds its ward periods,
    ''' bed history and grade splits from other source tables. The it row is written first, and its
    ''' Chart and Auto fields are copied into every ich and bsh row that follows. Ward rows from
    ''' wiinfs add ich periods and set the department code that the later wijub passes split on at
    ''' 80. Bed rows from wbhis become bsh rows, and two passes over wijub split or close ich
    ''' periods by grade or month. Returns False only for an empty chart key and True otherwise;
    ''' notMessage only suppresses the progress label.
    ''' </summary>
    Private Function itConvOne(ByVal msCon As SqlConnection, ByVal dR As DataRow, Optional notMessage As Boolean = False, Optional ofChart As String = "") As Boolean
        Dim T1 As clsCalculateStructure.itRecord
        Dim T3 As clsCalculateStructure.ichRecord
        Dim T4 As clsCalculateStructure.bshRecord

        Dim oChart As String
        Dim dT As DataTable

        Dim oIbymd As String
        Dim iBtime As String

        Dim oTeymd As String
        Dim oTeTime As String

        Dim oSaup As String
        Dim oJinchal As String
        Dim oGongsang As String

        Dim oBscode As String
        Dim oDaeyul As String
        Dim oRank As String
        Dim oWard As String

        Dim oDCTR As String
        Dim oDang As String

        Dim Sql As String = ""
        Dim bSql As String = ""


        T1 = New clsCalculateStructure.itRecord
        T3 = New clsCalculateStructure.ichRecord
        T4 = New clsCalculateStructure.bshRecord

        T1.Initialize()

        oChart = Trim(dR("iinf_cham") & "")
        ' An empty source key stops the conversion before anything is written, so no it row exists
        ' for that source row.
        If Trim(oChart) = "" Then Return False

        T1.Chart = brainChartSeek(oChart)    '----- Chart Number

        ' Dates drop "-" and times drop ":", so "2024-01-05" and "09:30" become "20240105" and
        ' "0930". The string comparisons and SQL filters below rely on these fixed-width forms.
        oIbymd = Replace(Trim(dR("iinf_in_date") & ""), "-", "")    '----- 입원일자
        iBtime = Replace(Trim(dR("iinf_in_time") & ""), ":", "")    '----- 입원시간

        T1.Ibymd = oIbymd
        T1.IbTime = iBtime
        T1.Fymd = oIbymd
        oSaup = "01"
        oJinchal = "01"

        '----- 사업자 설정
        T1.Jinchal = oJinchal
        T1.Saup = oSaup


        ' The visit class comes from the admission date and time. For example, code "1" at 1900 on
        ' a weekday after 20060201 falls outside 0900 to 1800 and becomes "3".
        T1.Chojae = brainChojaeSeek(Trim(dR("iinf_chojae") & ""), oIbymd, iBtime)

        oTeymd = Replace(Trim(dR("iinf_out_date") & ""), "-", "")    '----- 퇴원일자
        oTeTime = Replace(Trim(dR("iinf_out_time") & ""), ":", "")    '----- 퇴원시간

        T1.Teymd = oTeymd
        T1.TeTime = oTeTime

        '----- 구분
        If Trim(T1.Teymd) = "" Then
            ' With no discharge date the patient counts as still admitted, so Gubun is "0" and any
            ' discharge time is cleared; a discharge date gives Gubun "2".
            T1.Gubun = "0"
            T1.TeTime = ""
        Else
            T1.Gubun = "2"
        End If

        '----- 병동코드
        T1.bsCode = ""
        ' The ward code is looked up only for patients still admitted; for a discharged patient it
        ' stays empty unless the bed history below supplies one.
        If Trim(T1.Teymd) = "" Then
            '----- 병동코드
            T1.bsCode = brainBscodeSeek(msCon, oChart, oIbymd)    '----- 병동코드
        End If

        T1.doLoad = Trim(dR("iinf_ar_route") & "")    '----- 도착구분
        T1.ibLoad = Trim(dR("iinf_in_route") & "")    '----- 입원경로구분

        T1.Chamgo = ""    '----- 참고정보
        T1.Etc2 = 0     '----- 연령
        ' For hosGubun "2", Etc2 becomes "1", and that later sets Etc4 to 1 on each ward period.
        If Trim(selR.hosGubun) = "2" Then T1.Etc2 = "1"


        T1.Username = ""    '----- Update User
        T1.encType = WSREC.Setup237

        Call injukRead(T1.Chart, T1.Suname, T1.Jumin, T1.birthDay, T1.Sex)

        ' The it row is inserted before any ich or bsh row, and those rows copy T1.Auto and
        ' T1.Chart into their link fields.
        Call itTableInsert(T1)

        If notMessage = False Then
            motherForm.lblInfoSub.Text = "입퇴원변환 => 차트번호:" & T1.Chart & "  수진자명:" & T1.Suname & "  입원일자:" & Format(Val(T1.Ibymd), "0000년 00월 00일")
        End If

        '##############################################################
        '----- 병동 이동 및 경로별 상병 정보
        '##############################################################
        oDCTR = ""      '------ 주진단
        ' oDaeyul and oRank start empty and are passed to brainJinchalSeek for each ward row.
        ' oDaeyul is later compared with 80 to choose which wijub rows each pass reads.
        oDaeyul = ""    '------ 전과사유
        oRank = ""      '------ 주진단
        oGongsang = ""

        Sql = " SELECT * FROM wiinfs "
        ' Ward rows are matched on the source key and admission date and read oldest first, so the
        ' last row sets the department used further down.
        Sql = Sql & " WHERE iinfs_cham = '" & oChart & "' "
        Sql = Sql & " AND iinfs_in_date = '" & T1.Ibymd & "' "
        Sql = Sql & " ORDER BY iinfs_begin_date ASC "
        dT = MSSQL_SELECT(msCon, Sql, "")

        If dT.Rows.Count > 0 Then
            For Each dR2 As DataRow In dT.Rows
                oWard = Trim(dR2("iinfs_tprt") & "")

                oBscode = brainPartSeek(msCon, Trim(dR2("iinfs_orgm") & ""))    '----- BSCODE
                ' oDCTR keeps only the last ward row's value; if it is empty, the it update after
                ' the loop is skipped.
                oDCTR = brainJinchalSeek(Trim(dR2("iinfs_dctr") & ""), oDaeyul, oRank) '----- Jinchal 
                oGongsang = braingGongsangSeek(Trim(dR2("iinfs_g_gong") & ""))    '----- 보훈번호

                '----- 병동 및 상병 Insert
                T3.Initialize()

                T3.itAuto = T1.Auto
                T3.Chart = T1.Chart
                T3.Ibymd = T1.Ibymd

                T3.Saup = oRank
                ' When oRank is empty, the ich row falls back to the admission's Saup "01".
                If Trim(T3.Saup) = "" Then T3.Saup = T1.Saup    '--------- Saup
                T3.Etc2 = Trim(dR2("iinfs_dae") & "")    '----- 연령 - 병실
                T3.Startymd = T1.Ibymd    '--------- 진료시작일
                T3.Endymd = T1.Teymd    '--------- 진료종료일
                T3.Kwamok = oDaeyul    '--------- 진료과목
                T3.Gubun = T1.Gubun    '--------- 구분
                T3.TeTime = T1.TeTime   '--------- 퇴원시간
                T3.Jabo = "0"           '--------- 자보
                T3.Etc4 = 0
                T3.Etc5 = 0

                T3.Yuhyung = brainYuhyungSeek(oBscode, True, oWard, T3.Etc2, "", "") '--- 구분

                If Trim(selR.hosGubun) = "2" Then
                    If Trim(T1.Etc2) = "1" Then T3.Etc4 = 1
                End If

                Call ichTableInsert(T3)

            Next
        End If
        dT = Nothing
        If Trim(oDCTR) <> "" Then
            ' The it row, found by T1.Auto, is rewritten with the Saup, department and number
            ' taken from the last ward row.
            T1.Saup = oRank    '--------- Saup
            T1.Jinchal = oDCTR
            T1.Gongsang = oGongsang

            Sql = " UPDATE it SET "
            Sql = Sql & " it_saup = '" & T1.Saup & "', "   '------- 사업자 수정
            Sql = Sql & " it_jinchal = '" & T1.Jinchal & "', "
            Sql = Sql & " it_gongsang = '" & T1.Gongsang & "' "
            Sql = Sql & " WHERE it_auto = " & T1.Auto & " "
            Call My_EXECUTE(myCon, Sql, WSREC.DBDir)

        End If
        '##############################################################
        '----- 병동
        '##############################################################
        Sql = " SELECT * FROM wbhis "
        Sql = Sql & " WHERE bhis_cham ='" & oChart & "'  "
        ' The bed window runs from admission to discharge; with no discharge date it has no upper
        ' bound.
        Sql = Sql & " AND bhis_date >= '" & T1.Ibymd & "' "
        If Trim(T1.Teymd) <> "" Then
            Sql = Sql & " AND bhis_date <= '" & T1.Teymd & "' "
        End If
        dT = MSSQL_SELECT(msCon, Sql, "")
        ' With no bed history, a single bsh row is written on the admission date, using the ward
        ' code found earlier and the admission time.
        If dT.Rows.Count < 1 Then
            T4.Initialize()

            T4.itAuto = T1.Auto
            T4.Chart = T1.Chart
            T4.Ibymd = T1.Ibymd
            T4.Ymd = T1.Ibymd

            T4.bsCode = T1.bsCode

            ' mainJinchalSeek picks the department in effect on that date and falls back to
            ' T1.Jinchal.
            T4.Jinchal = mainJinchalSeek(msCon, oChart, T4.Ibymd, T4.Ymd, T1.Jinchal)

            T4.Time = T1.IbTime

            Call bshTableInsert(T4)
        Else
            For Each dR4 As DataRow In dT.Rows
                bSql = Trim(dR4("bhis_dong") & "")
                oDang = Trim(dR4("bhis_room") & "")
                oBscode = Trim(dR4("bhis_bedm") & "")

                T4.Initialize()

                T4.itAuto = T1.Auto
                T4.Chart = T1.Chart
                T4.Ibymd = T1.Ibymd
                T4.Ymd = Trim(dR4("bhis_date") & "")
                ' The ward code is the numeric building, then "00", a four-digit room and a
                ' two-digit bed. For example, building "3", room "12" and bed "1" give
                ' "300001201".
                T4.bsCode = Val(bSql) & "00" & Format(Val(oDang), "0000") & Format(Val(oBscode), "00")
                T4.Jinchal = mainJinchalSeek(msCon, oChart, T4.Ibymd, T4.Ymd, T1.Jinchal)
                ' Bed history rows carry no time here, so each one gets 1200.
                T4.Time = "1200"
                Call bshTableInsert(T4)
            Next

            ' it_bscode takes the code of the last bed row returned, because T4 still holds that
            ' row when the loop ends.
            T1.bsCode = T4.bsCode
            Sql = " UPDATE it SET "
            Sql = Sql & " it_bscode = '" & T1.bsCode & "' "
            Sql = Sql & " WHERE it_auto = " & T1.Auto & " "
            Call My_EXECUTE(myCon, Sql, WSREC.DBDir)
        End If
        dT = Nothing

        '##############################################################
        '----- 간호등급 : ijub_ltcdrg , ijub_ltcdrg_gubun
        '##############################################################
        Dim lt As String = "0"
        Dim gb As String = "0"
        Dim ck As String = "0"
        Dim oBefDate As String = ""
        Dim cBefDate As String = ""
        Dim oT3 As New clsCalculateStructure.ichRecord

        oBefDate = ""
        cBefDate = ""
        ' oT3 is assigned T3 as it stands after the ward loop, and its Saup and Yuhyung then pick
        ' out the ich rows that the updates below change.
        oT3 = T3

        Dim oYyyymm As String = ""
        Dim cYyyymm As String = ""
        Dim oBabgi As String = ""

        Dim oHyubata As String = ""

        oBefDate = ""
        cBefDate = ""
        ' This pass reads the admission's wijub rows whose department code sits on the same side
        ' of 80 as oDaeyul, oldest first.
        Sql = " SELECT a.ijub_ltcdrg,  a.ijub_ltcdrg_gubun, a.ijub_date, a.ijub_dctr, a.ijub_auto_hyub, a.ijub_time FROM wijub a, wdctr b "
        Sql = Sql & " WHERE a.ijub_dctr = b.dctr_key "
        Sql = Sql & " AND a.ijub_cham ='" & oChart & "'  "
        Sql = Sql & " AND a.ijub_in_date = '" & T1.Ibymd & "' "
        Sql = Sql & " AND a.ijub_auto_ib <> '0' "
        ' Val turns an empty or non-numeric department into 0, which selects the under-80 side.
        If Val(Trim(oDaeyul)) >= 80 Then
            Sql = Sql & " AND b.dctr_gwam >= 80 "
        Else
            Sql = Sql & " AND b.dctr_gwam < 80 "
        End If
        Sql = Sql & " ORDER BY ijub_date ASC "
        dT = MSSQL_SELECT(msCon, Sql, "")
        If dT.Rows.Count > 0 Then
            For Each dR3 As DataRow In dT.Rows
                cBefDate = Trim(dR3("ijub_date") & "")
                lt = Trim(dR3("ijub_ltcdrg") & "")
                gb = Trim(dR3("ijub_ltcdrg_gubun") & "")
                ck = "0"
                ' Grades apply only when ijub_ltcdrg is "1" and hosGubun is "2". Gubun "1" stays
                ' "1", "2" becomes "3" with check "1", and "3" becomes "3" with check "2". Other
                ' gubun values pass unchanged, and every other case gives grade "0".
                If Trim(lt) = "1" And selR.hosGubun = "2" Then
                    oHyubata = Trim(gb)
                    Select Case oHyubata
                        Case "1"
                            gb = "1"
                        Case "2"
                            gb = "3"
                            ck = "1"
                        Case "3"
                            gb = "3"
                            ck = "2"
                    End Select
                Else
                    gb = "0"
                End If

                ' A row dated on the admission day updates the first ich period, which starts that
                ' day, instead of opening a new one.
                If Trim(cBefDate) = Trim(T1.Ibymd) Then
                    Sql = " UPDATE ich SET "
                    Sql = Sql & " ch_etc4 ='" & gb & "', "
                    Sql = Sql & " ch_etc9 ='" & ck & "' "
                    Sql = Sql & " WHERE ch_chart ='" & T1.Chart & "' "
                    Sql = Sql & " AND ch_saup = '" & oT3.Saup & "' "
                    Sql = Sql & " AND ch_ibymd = '" & T1.Ibymd & "' "
                    Sql = Sql & " AND ch_yuhyung = '" & oT3.Yuhyung & "' "
                    Sql = Sql & " AND ch_startymd = '" & T1.Ibymd & "' "
                    Call My_EXECUTE(myCon, Sql, WSREC.DBDir)

                    oBefDate = T1.Ibymd
                    oBabgi = gb

                ElseIf Trim(oBabgi) <> Trim(gb) Or Strings.Left(oBefDate, 6) <> Strings.Left(cBefDate, 6) Then
                    ' A change of grade, or of year and month against the current period's start,
                    ' closes that period at the previous row's date and opens one at this row.
                    ' oYyyymm holds that full previous date. For example, rows 20240105, 20240120
                    ' and 20240203 with one grade: the second row changes nothing, and the third
                    ' closes the 20240105 period at 20240120 and starts one on 20240203.
                    cYyyymm = oYyyymm
                    Sql = " UPDATE ich SET "
                    Sql = Sql & " ch_gubun = '1', "
                    Sql = Sql & " ch_endymd = '" & cYyyymm & "', "
                    Sql = Sql & " ch_tetime = '' "
                    Sql = Sql & " WHERE ch_chart ='" & T1.Chart & "' "
                    Sql = Sql & " AND ch_saup = '" & oT3.Saup & "' "
                    Sql = Sql & " AND ch_ibymd = '" & T1.Ibymd & "' "
                    Sql = Sql & " AND ch_yuhyung = '" & oT3.Yuhyung & "' "
                    Sql = Sql & " AND ch_startymd = '" & oBefDate & "' "
                    Call My_EXECUTE(myCon, Sql, WSREC.DBDir)

                    T3.Initialize()

                    T3.itAuto = T1.Auto
                    T3.Chart = T1.Chart
                    T3.Ibymd = T1.Ibymd

                    T3.Saup = oT3.Saup
                    T3.Etc2 = oT3.Etc2    '----- 연령
                    T3.Startymd = cBefDate    '--------- 진료시작일
                    T3.Endymd = ""    '--------- 진료종료일

                    ' The new period ends at the discharge date when there is one and then takes
                    ' Gubun "2"; otherwise it stays open with Gubun "0".
                    If Trim(T1.Teymd) <> "" Then T3.Endymd = T1.Teymd    '--------- 진료종료일

                    T3.Kwamok = oT3.Kwamok    '--------- 진료과목
                    T3.Gubun = "0"       '--------- 구분
                    If Trim(T1.Gubun) = "2" Then T3.Gubun = T1.Gubun

                    T3.TeTime = ""     '--------- 퇴원시간
                    If Trim(T1.TeTime) <> "" Then T3.TeTime = T1.TeTime

                    T3.Jabo = "0"           '--------- 자보

                    T3.Etc4 = gb
                    T3.Etc5 = 0
                    T3.Etc9 = ck

                    T3.Yuhyung = oT3.Yuhyung
                    Call ichTableInsert(T3)

                    oBefDate = cBefDate
                    oBabgi = gb
                End If

                ' oYyyymm always trails one row behind, so a split ends the old period on the
                ' previous row's date.
                oYyyymm = Trim(cBefDate)

            Next
        End If
        dT = Nothing

        Dim oWiinfsCnt As Integer
        Dim oJinchal1 As String = ""
        ' oSaup is cleared here and passed with oJinchal1 to brainJinchalSeek on each row; these
        ' two fill Saup and Kwamok of the consultation periods.
        oSaup = ""
        Dim oBbyyyymm As String = ""
        oBefDate = ""
        cBefDate = ""
        ' This pass reads consultation rows (ijub_auto_hyub "1") from the other side of 80 and
        ' records them as separate ich periods with Jabo "4".
        Sql = " SELECT a.* FROM wijub a, wdctr b "
        Sql = Sql & " WHERE a.ijub_dctr = b.dctr_key "
        Sql = Sql & " AND a.ijub_cham ='" & oChart & "'  "
        Sql = Sql & " AND a.ijub_in_date = '" & T1.Ibymd & "' "
        Sql = Sql & " AND a.ijub_auto_hyub = '1' "
        If Val(Trim(oDaeyul)) >= 80 Then
            Sql = Sql & " AND b.dctr_gwam < 80 "
        Else
            Sql = Sql & " AND b.dctr_gwam >= 80 "
        End If
        Sql = Sql & " ORDER BY ijub_date ASC "
        dT = MSSQL_SELECT(msCon, Sql, "")
        If dT.Rows.Count > 0 Then
            oWiinfsCnt = 0
            For Each dR3 As DataRow In dT.Rows
                oWiinfsCnt = oWiinfsCnt + 1
                cBefDate = Trim(dR3("ijub_date") & "")
                oHyubata = Trim(dR3("ijub_auto_hyub") & "")
                oJinchal = brainJinchalSeek(Trim(dR3("ijub_dctr") & ""), oJinchal1, oSaup)

                ' The first row always opens a period. When it is the only row, the period closes
                ' at once: at discharge if discharge falls on that date, otherwise at the row's
                ' date with Gubun "1".
                If Trim(oBefDate) = "" Then
                    T3.Initialize()

                    T3.itAuto = T1.Auto
                    T3.Chart = T1.Chart
                    T3.Ibymd = T1.Ibymd

                    T3.Saup = oSaup    '--------- Saup
                    T3.Etc2 = oT3.Etc2    '----- 연령
                    T3.Startymd = cBefDate    '--------- 진료시작일
                    T3.Endymd = ""    '--------- 진료종료일

                    T3.Kwamok = oJinchal1    '--------- 진료과목
                    T3.Gubun = "0"           '--------- 구분
                    T3.TeTime = ""           '--------- 퇴원시간
                    T3.Jabo = "4"            '--------- 자보
                    T3.Etc4 = "0"
                    T3.Etc5 = "0"
                    T3.Etc9 = "0"

                    T3.Yuhyung = oT3.Yuhyung
                    If dT.Rows.Count = 1 Then
                        If Trim(T1.Teymd) = Trim(cBefDate) Then
                            T3.Endymd = T1.Teymd     '--------- 진료종료일
                            T3.Gubun = T1.Gubun      '--------- 구분
                            T3.TeTime = T1.TeTime    '--------- 퇴원시간
                        Else
                            T3.Endymd = cBefDate     '--------- 진료종료일
                            T3.Gubun = "1"           '--------- 구분
                            T3.TeTime = ""           '--------- 퇴원시간
                        End If
                    End If
                    Call ichTableInsert(T3)

                    oBefDate = cBefDate
                    oBabgi = gb
                ElseIf oWiinfsCnt = dT.Rows.Count Then
                    If Trim(T1.Teymd) = "" Then Exit For

                    T3.Initialize()

                    T3.itAuto = T1.Auto
                    T3.Chart = T1.Chart
                    T3.Ibymd = T1.Ibymd

                    T3.Saup = oSaup    '--------- Saup
                    T3.Etc2 = oT3.Etc2    '----- 연령
                    T3.Startymd = oBefDate    '--------- 진료시작일
                    If Trim(T1.Teymd) = Trim(cBefDate) Then
                        T3.Endymd = T1.Teymd     '--------- 진료종료일
                        T3.Gubun = T1.Gubun      '--------- 구분
                        T3.TeTime = T1.TeTime    '--------- 퇴원시간
                    Else
                        T3.Endymd = cBefDate     '--------- 진료종료일
                        T3.Gubun = "1"           '--------- 구분
                        T3.TeTime = ""           '--------- 퇴원시간
                    End If

                    T3.Kwamok = oJinchal1    '--------- 진료과목
                    T3.Jabo = "4"            '--------- 자보
                    T3.Etc4 = "0"
                    T3.Etc5 = "0"
                    T3.Etc9 = "0"

                    T3.Yuhyung = oT3.Yuhyung

                    ' Only T3's end fields are used here, to close the period that started at
                    ' oBefDate; this record is not inserted.
                    Sql = " UPDATE ich SET "
                    Sql = Sql & " ch_gubun = '" & T3.Gubun & "', "
                    Sql = Sql & " ch_endymd = '" & T3.Endymd & "', "
                    Sql = Sql & " ch_tetime = '" & T3.TeTime & "' "
                    Sql = Sql & " WHERE ch_chart ='" & T1.Chart & "' "
                    Sql = Sql & " AND ch_saup = '" & oSaup & "' "
                    Sql = Sql & " AND ch_ibymd = '" & T1.Ibymd & "' "
                    Sql = Sql & " AND ch_yuhyung = '" & oT3.Yuhyung & "' "
                    Sql = Sql & " AND ch_startymd = '" & oBefDate & "' "
                    Call My_EXECUTE(myCon, Sql, WSREC.DBDir)
                ElseIf Strings.Left(oBefDate, 6) <> Strings.Left(cBefDate, 6) Then
                    cYyyymm = oBbyyyymm
                    Sql = " UPDATE ich SET "
                    Sql = Sql & " ch_gubun = '1', "
                    Sql = Sql & " ch_endymd = '" & cYyyymm & "', "
                    Sql = Sql & " ch_tetime = '' "
                    Sql = Sql & " WHERE ch_chart ='" & T1.Chart & "' "
                    Sql = Sql & " AND ch_saup = '" & oSaup & "' "
                    Sql = Sql & " AND ch_ibymd = '" & T1.Ibymd & "' "
                    Sql = Sql & " AND ch_yuhyung = '" & oT3.Yuhyung & "' "
                    Sql = Sql & " AND ch_startymd = '" & oBefDate & "' "
                    Call My_EXECUTE(myCon, Sql, WSREC.DBDir)

                    T3.Initialize()

                    T3.itAuto = T1.Auto
                    T3.Chart = T1.Chart
                    T3.Ibymd = T1.Ibymd

                    T3.Saup = oSaup    '--------- Saup
                    T3.Etc2 = oT3.Etc2    '----- 연령
                    T3.Startymd = cBefDate    '--------- 진료시작일
                    T3.Endymd = ""    '--------- 진료종료일

                    If Trim(T1.Teymd) <> "" Then T3.Endymd = T1.Teymd    '--------- 진료종료일

                    T3.Kwamok = oJinchal1    '--------- 진료과목
                    T3.Gubun = "0"       '--------- 구분
                    If Trim(T1.Gubun) = "2" Then T3.Gubun = T1.Gubun

                    T3.TeTime = ""     '--------- 퇴원시간
                    If Trim(T1.TeTime) <> "" Then T3.TeTime = T1.TeTime

                    T3.Jabo = "4"            '--------- 자보
                    T3.Etc4 = "0"
                    T3.Etc5 = "0"
                    T3.Etc9 = "0"

                    T3.Yuhyung = oT3.Yuhyung
                    Call ichTableInsert(T3)

                    oBefDate = cBefDate
                    oBabgi = gb
                End If
                oBbyyyymm = Trim(cBefDate)
            Next
        End If

        dT = Nothing

        Return True
    End Function


    ''' <summary>
    ''' Finds the latest non-consultation wijub row on or before Ymd for this admission and turns
    ''' its doctor key into a department with brainJinchalSeek. With no such row, the given oJinchal
    ''' is returned unchanged. Dates compare as text, so Ymd and Ibymd must be fixed-width yyyymmdd.
    ''' </summary>
    Private Function mainJinchalSeek(ByVal msCon As SqlConnection, ByVal bChart As String, ByVal Ibymd As String, ByVal Ymd As String, ByVal oJinchal As String) As String
        Dim Sql As String = ""
        Dim oDT As DataTable = Nothing
        Dim oDctr As String = ""
        Dim oDaeyul As String
        Dim oGwamok As String


        Sql = " SELECT ijub_dctr FROM wijub "
        Sql = Sql & " WHERE ijub_cham ='" & bChart & "'  "
        Sql = Sql & " AND ijub_in_date = '" & Ibymd & "' "
        Sql = Sql & " AND ijub_date <= '" & Ymd & "' "
        Sql = Sql & " AND ijub_auto_hyub = '0' "
        Sql = Sql & " ORDER BY ijub_date DESC "
        oDT = MSSQL_SELECT(msCon, Sql, "")
        If oDT.Rows.Count < 1 Then Return oJinchal

        oDctr = Trim(oDT.Rows(0).Item("ijub_dctr") & "")
        oDaeyul = ""
        oGwamok = ""

        ' Only the return value is used; oDaeyul and oGwamok are locals, and their values are
        ' dropped when the function returns.
        Return brainJinchalSeek(oDctr, oDaeyul, oGwamok)
    End Function


End Class
