' Converts one month of visits from the SQL Server source into the conversion tables.
' jinryoConvStart reads the visit rows for one month and one of inpatient or outpatient, in
' patient, date, insurance type and doctor order. For each row it fills a visit record, builds the
' jr record and writes orders through jyConv. Two remembered keys make the jn header and jc note
' rows once per run of adjacent rows with the same patient, date and doctor, and the diagnosis,
' receipt and progress rows once per patient and date. The small helpers at the end split a dosing
' string into three codes and find, add or map dp lab codes from a wsuor row.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports cspCalculateStructure.clsCalculateStructure
Imports cspModCommon

Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

    '변환대상 년월자료

    Private Function jinryoConvStart(msCon As SqlClient.SqlConnection,
                                    msR As monthSelectRecord, Weibgu As String, Optional oHanbang As Boolean = False) As Boolean

        Dim iMax As Integer, i As Integer
        Dim MSSQL As String
        Dim msDataTable As DataTable
        Dim msRow As DataRow

        Dim epjR As emrProJinryoRecord

        Dim jrR As jrRecord
        Dim jnR As jnRecord

        ' Dup is reset for every row and then raised by jcConv through ByRef. The MT018 and MT019
        ' rows that follow are given that raised value.
        Dim Dup As Integer
        Dim acu As Integer = 0

        Dim cKey1, cKey2 As String
        cKey1 = ""
        cKey2 = ""

        ' Becomes True only when a new patient and date group starts on the admission's Startymd
        ' in a hosGubun "2" hospital, and only then does adrgConv run for that row.
        Dim JNDblCheck As Boolean
        JNDblCheck = False

        ' These hold the keys of the last group written. Rows of one group are adjacent because of
        ' the ORDER BY, so a change from the previous key marks a new group; the empty start value
        ' makes the first row always start both groups.
        Dim oldKey1 As String = ""
        Dim oldKey2 As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        '자료존재여부 체크
        MSSQL = " SELECT * FROM dbinfor..내원정보 "
        ' Fymd and Lymd are eight-digit yyyymmdd values; Val plus the "0000-00-00" mask turns them
        ' into the dashed form stored in 내원일, and both ends of the range are included.
        MSSQL = MSSQL + vbLf + " WHERE 내원일 >= '" & Format(Val(msR.Fymd), "0000-00-00") & "' "
        MSSQL = MSSQL + vbLf + " AND 내원일 <= '" & Format(Val(msR.Lymd), "0000-00-00") & "' "
        ' Weibgu "1" selects inpatient rows ('I'); any other value, blank included, selects
        ' outpatient rows ('O').
        If Trim(Weibgu) = "1" Then
            MSSQL = MSSQL + vbLf + " AND 외래입원 = 'I' "
        Else
            MSSQL = MSSQL + vbLf + " AND 외래입원 = 'O' "
        End If
        MSSQL = MSSQL + vbLf + " AND 삭제 = '' "
        MSSQL = MSSQL + vbLf + " ORDER BY 등록번호 ASC, 내원일 ASC, 보험유형 ASC, 진료의 ASC "
        msDataTable = modCommon.MSSQL_SELECT(msCon, MSSQL, "")

        ' With no visit rows nothing is written and False is returned.
        If msDataTable.Rows.Count < 1 Then
            msDataTable = Nothing
            Return False
        Else
            '2018-10-08
            modCommon.DllReflection("pelnodexCalculate.dll", "clsCalculate")

            ' The result is set to True before the loop, so the function reports True whenever at
            ' least one visit row exists, whatever the per-row steps return.
            jinryoConvStart = True

            iMax = msDataTable.Rows.Count
            i = 0

            For Each msRow In msDataTable.Rows

                ' DoEvents keeps the form repainting during a long run, and i counts rows for the
                ' progress bar.
                Application.DoEvents()
                i = i + 1

                epjR.Initialize()

                epjR.연번 = msRow("연번")
                epjR.입원연번 = msRow("입원연번")
                ' Appending "" turns a DBNull column into an empty string before CStr and Trim, so
                ' missing text fields become "".
                epjR.등록번호 = Trim(CStr(msRow("등록번호") & ""))
                epjR.외래입원 = Trim(CStr(msRow("외래입원") & ""))
                epjR.내원일 = Trim(CStr(msRow("내원일") & ""))
                epjR.주야 = Trim(CStr(msRow("주야") & ""))
                epjR.보험유형 = Trim(CStr(msRow("보험유형") & ""))
                epjR.조합기호 = Trim(CStr(msRow("조합기호") & ""))
                epjR.증번호 = Trim(CStr(msRow("증번호") & ""))
                epjR.차상위구분 = Trim(CStr(msRow("차상위구분") & ""))
                epjR.대상구분 = Trim(CStr(msRow("대상구분") & ""))
                epjR.산정특례 = Trim(CStr(msRow("산정특례") & ""))
                epjR.산정특례미적용 = Trim(CStr(msRow("산정특례미적용") & ""))
                epjR.진료과 = Trim(CStr(msRow("진료과") & ""))
                epjR.진료의 = Trim(CStr(msRow("진료의") & ""))
                epjR.내원구분 = Trim(CStr(msRow("내원구분") & ""))
                epjR.내원시각 = Trim(CStr(msRow("내원시각") & ""))
                epjR.수납시각 = Trim(CStr(msRow("수납시각") & ""))
                epjR.전달내용 = Trim(CStr(msRow("전달내용") & ""))
                epjR.원무전달내용 = Trim(CStr(msRow("원무전달내용") & ""))
                epjR.FU참고사항 = Trim(CStr(msRow("FU참고사항") & ""))
                epjR.진행현황 = Trim(CStr(msRow("진행현황") & ""))
                epjR.의약분업예외 = Trim(CStr(msRow("의약분업예외") & ""))
                epjR.본인부담여부 = Trim(CStr(msRow("본인부담여부") & ""))
                epjR.진료확인번호 = Trim(CStr(msRow("진료확인번호") & ""))
                epjR.장기요양정액 = Trim(CStr(msRow("장기요양정액") & ""))
                epjR.성명 = Trim(CStr(msRow("성명") & ""))
                epjR.임부여부 = Trim(CStr(msRow("임부여부") & ""))
                epjR.병실 = Trim(CStr(msRow("병실") & ""))
                epjR.퇴원약조제일수 = CInt(msRow("퇴원약조제일수"))

                ' Ymd is 내원일 without dashes (yyyymmdd). It is the date part of both grouping keys
                ' and the date passed to the later lookups.
                epjR.Ymd = Replace(epjR.내원일, "-", "")
                epjR.Chart = epChartSeek(epjR.등록번호)

                '외래구분변환 - 입원 => 1  /  외래 => 0(변환에 영향을 미침)
                If Trim(Weibgu) = "1" Then
                    ' The admission date is looked up only for inpatient runs; for outpatients
                    ' Ibymd keeps its initialized value.
                    epjR.Ibymd = ibymdSeekFromDate(epjR.Chart, epjR.Ymd, epjR.FIbymd, 0, epjR.Teymd)
                End If
                '=========================================================================================================
                '2. 진료내역 생성
                '=========================================================================================================
                jrStructureSetting(jrR, msR, epjR, msRow, Weibgu, oHanbang)

                ' Startymd and bsCode are set only for inpatients, so for an outpatient run the
                ' Startymd test at the start of the patient and date group compares against the
                ' initialized value.
                If Trim(Weibgu) = "1" Then
                    epjR.Startymd = ichStartYmdSeek(jrR.Chart, epjR.Ibymd, jrR.Yuhyung, jrR.Ymd, epjR.Endymd, epjR.Jabo, oHanbang)        '수납정보에 최초 Startymd를 구한다.
                    epjR.bsCode = modCommon.bsCodeSeek(modCommon.myCon, jrR.Chart, epjR.Ibymd, jrR.Ymd, "")
                End If
                '-------------------------------------------------------------------------------------------
                ' 키 설정
                '-------------------------------------------------------------------------------------------
                cKey1 = epjR.등록번호 & epjR.Ymd & epjR.진료의
                ' cKey1 adds the doctor to cKey2. For example, three adjacent rows for one patient
                ' on one day, two with doctor A and one with doctor B, give two jn headers but
                ' only one set of diagnoses, receipts and progress rows.
                cKey2 = epjR.등록번호 & epjR.Ymd
                '-------------------------------------------------------------------------------------------
                Dup = 0
                JNDblCheck = False

                ' A new patient, date and doctor group writes the jn header and the FU note. For
                ' outpatient Yuhyung "05" it also writes MT018 with 본인부담여부 and MT019 with 진료확인번호
                ' when those are not blank.
                If Trim(oldKey1) <> Trim(cKey1) Then
                    jnR = jnRecordSetting(jrR)
                    jnTableInsert(msR.jinryoDbName, msR.jnTable, jnR)
                    Call jcConv(msCon, msR, epjR, jrR, Dup, oHanbang)

                    If Trim(jrR.Weibgu) = "2" And Trim(jrR.Yuhyung) = "05" Then
                        If Trim(epjR.본인부담여부) <> "" Then
                            Call jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, Dup, "1", "1", "MT018", epjR.본인부담여부, "", 0, False)
                        End If

                        If Trim(epjR.진료확인번호) <> "" Then
                            ' Mid from position 11 keeps only the part of 진료확인번호 after its first
                            ' ten characters.
                            Call jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, Dup, "1", "1", "MT019", Mid(epjR.진료확인번호, 11), "", 0, False)
                        End If
                    End If

                    oldKey1 = cKey1

                End If

                ' A new patient and date group gets its diagnoses, inpatient receipt and vs rows,
                ' and progress chart data. These use the first row of the group, so later rows of
                ' the same day add nothing here.
                If Trim(oldKey2) <> Trim(cKey2) Then
                    If Trim(jrR.Ymd) = Trim(epjR.Startymd) AndAlso Trim(selR.hosGubun) = "2" Then '2018-10-05
                        JNDblCheck = True
                    End If
                    Call jsConv(msCon, msR, epjR, jrR, oHanbang)

                    ' Jabo is compared as text, so "" and "0" pass while "1" or "2" do not.
                    If Trim(jrR.Weibgu) = "1" And Trim(epjR.Jabo) < "1" Then
                        '수납정보의 생성
                        Call nsConvOne(msCon, epjR, jrR)
                    End If
                    If Trim(jrR.Weibgu) = "1" And Trim(epjR.Jabo) < "1" Then
                        Call vsConvOne(msCon, epjR, jrR)
                    End If
                    '진료내역과 진단정보내역을 읽어서 진행차트 데이타를 생성한다.
                    Call progConvOne(msCon, epjR, jrR, False)

                    oldKey2 = Trim(cKey2)
                End If

                motherForm.lblinfosub.Text = (IIf(oHanbang, "한방 : ", "양방 : ") &
                                    IIf(Trim(jrR.Weibgu) = "1", "입원", "외래") &
                                    "진료내역변환 => " &
                                    " 변환년월 : " & Format(Val(msR.Ym), "0000년 00월") &
                                    " 차트번호:" & jrR.Chart &
                                    " 수진자명:" & jrR.Suname &
                                    " 진료일자:" & Format(Val(jrR.Ymd), "0000년 00월 00일") &
                                    " 자료 변환중...")
                ' acu restarts at 0 for every visit row, so the order Dup numbers begin at 1 per
                ' row. Any discharge medicine row that jyConv adds takes the first number.
                acu = 0
                ' Orders are converted for every row, not once per group, because they are matched
                ' to the row's own 연번.
                Call jyConv(msCon, msR, epjR, jrR, acu, oHanbang)


                ' kbConv runs after jyConv because it reads epjR.kbChongto, which jyConv sets;
                ' oriental medicine runs skip it.
                If oHanbang = False Then
                    '2017 약 정보 변환
                    kbConv(msCon, msR, epjR, jrR)
                End If

                ' adrgConv runs only for non-oriental rows flagged at the start of a patient and
                ' date group.
                If oHanbang = False And JNDblCheck = True Then
                    adrgConv(msCon, epjR, jrR) '2019-01
                End If

                With motherForm.barSub
                    ' The division is done in Double before CLng. For example, row 1 of 3 gives
                    ' 33.33, shown as 33, and the last row always gives 100.
                    .Value = CLng(i / iMax * 100)
                    .Text = (.Value & " %")
                End With

            Next
            msDataTable = Nothing
        End If

    End Function
    ''' <summary>
    ''' Writes the visit's FU참고사항 as one jc note row with spCode MX999 at chGubun and spGubun "1".
    ''' Dup is ByRef, so the caller sees the raised count. jrR is ByVal, so the caller's copy is not
    ''' touched.
    ''' </summary>
    Private Function jcConv(msCon As SqlClient.SqlConnection,
                            msR As monthSelectRecord, epjR As emrProJinryoRecord, ByVal jrR As jrRecord, ByRef Dup As Integer, Optional oHanbang As Boolean = False) As Boolean

        Dim chamgo As String

        Dim jcR As jcRecord

        ' An empty note writes nothing, leaves Dup unchanged and returns False.
        If Trim(epjR.FU참고사항) = "" Then
            jcConv = False
            Exit Function
        End If

        chamgo = GetStr(epjR.FU참고사항, 0)

        Dup = Dup + 1

        jcR.Initialize()
        jcR.jrAuto = jrR.Auto 'auto
        jcR.Saup = jrR.Saup

        jcR.Weibgu = jrR.Weibgu
        jcR.Chart = jrR.Chart
        jcR.Yuhyung = jrR.Yuhyung
        jcR.Jinchal = jrR.Jinchal
        jcR.Dd = Trim(jrR.Dd)
        jcR.Ymd = Trim(jrR.Ymd)
        jcR.Dup = Dup

        jcR.chGubun = "1"
        jcR.spGubun = "1"
        jcR.spCode = "MX999"
        jcR.ysCode = ""
        jcR.jyDup = 0

        jcR.Chamgo = chamgo
        jcR.Username = ""

        jcTableInsert(msR.jinryoDbName, msR.jcTable, jcR)

        jcConv = True

    End Function

    ''' <summary>
    ''' Copies the diagnoses of one visit, matched by its 연번 as 처방번호 plus 입원연번 and 등록번호, in 순번
    ''' order. Each becomes a js row numbered 1, 2, 3 … within the visit. Returns False when the
    ''' visit has no diagnoses.
    ''' </summary>
    Private Function jsConv(msCon As SqlClient.SqlConnection,
                            msR As monthSelectRecord, epjR As emrProJinryoRecord, jrR As jrRecord, Optional oHanbang As Boolean = False) As Boolean

        Dim MSSQL As String
        Dim msDataTable As DataTable
        Dim msRow As DataRow
        Dim tempSkCode As String
        Dim js1R As jsRecord
        Dim Dup As Integer
        Dup = 0

        MSSQL = " SELECT * FROM dbslip..진단정보 "
        MSSQL = MSSQL + vbLf + " WHERE 처방번호 = " & epjR.연번 & " "
        MSSQL = MSSQL + vbLf + " AND 입원연번 = " & epjR.입원연번 & " "
        ' Quotes in 등록번호 are doubled for the SQL literal; 연번 and 입원연번 are put in as numbers
        ' without quotes.
        MSSQL = MSSQL + vbLf + " AND 등록번호 = '" & Replace(epjR.등록번호, "'", "''") & "' "
        MSSQL = MSSQL + vbLf + " ORDER BY 순번 ASC "

        msDataTable = modCommon.MSSQL_SELECT(msCon, MSSQL, "")
        If msDataTable.Rows.Count < 1 Then
            msDataTable = Nothing
            Return False
        Else

            For Each msRow In msDataTable.Rows

                Dup = Dup + 1

                js1R.Initialize()

                js1R.jrAuto = jrR.Auto
                js1R.Saup = Trim(jrR.Saup)
                js1R.Weibgu = Trim(jrR.Weibgu)
                js1R.Chart = Trim(jrR.Chart)
                js1R.Yuhyung = Trim(jrR.Yuhyung)
                js1R.Jinchal = Trim(jrR.Jinchal)
                js1R.Dd = Trim(jrR.Dd)
                js1R.Ymd = Trim(jrR.Ymd)
                js1R.Dup = Dup

                tempSkCode = Trim(msRow("상병코드") & "")
                js1R.skCode = tempSkCode

                js1R.Symd = js1R.Ymd
                js1R.Kwamok = Trim(msRow("진료과목") & "")
                ' A diagnosis without its own department takes the visit's Kwamok.
                If Trim(js1R.Kwamok) = "" Then
                    '2018-10-08
                    js1R.Kwamok = jrR.Kwamok
                End If
                '2018-10-08
                js1R.Sanghae = ""

                js1R.SpecialCode = Trim(msRow("특정기호") & "")
                js1R.Result = "1"
                js1R.Username = Trim(msRow("등록") & "")

                ' Part starts as the RL value, and any non-blank 의증 replaces it with "D".
                js1R.Part = Trim(msRow("RL"))

                '2018-10-04
                If Trim(msRow("의증")) <> "" Then
                    js1R.Part = "D"
                End If

                js1R.Js1 = ""
                js1R.Js2 = ""
                js1R.Js3 = ""

                ' Doctor kind and licence come from jrR.Etc10 and Etc11, the same pair jyConv
                ' stores in jyR.Etc9 and Etc10.
                js1R.docKind = jrR.Etc10
                js1R.docMeonheo = jrR.Etc11
                js1R.Etc4 = Trim(msRow("상병명칭") & "")
                Call jsTableInsert(msR.jinryoDbName, msR.jsTable, js1R)

            Next

            msDataTable = Nothing
            Return True

        End If

    End Function

    ''' <summary>
    ''' Copies the orders of one visit, matched like its diagnoses by prescription number (연번),
    ''' 입원연번 and 등록번호, in 순번 order. acu is the Dup counter and is ByRef, so the discharge
    ''' medicine row and the orders number on from the caller's value. epjR is ByRef because kbConv
    ''' reads the days of the outside prescription from kbChongto. Returns False when the visit has
    ''' no orders.
    ''' </summary>
    Private Function jyConv(msCon As SqlClient.SqlConnection,
                            msR As monthSelectRecord, ByRef epjR As emrProJinryoRecord, jrR As jrRecord, ByRef acu As Integer, Optional oHanbang As Boolean = False) As Boolean

        Dim MSSQL As String
        Dim msDataTable As DataTable
        Dim msRow As DataRow
        Dim jyR As jyRecord
        Dim wysR As wysRecord
        Dim calObj As Object
        Dim 처방코드 As String

        ' Reset so that kbChongto ends as the longest medicine days of this visit only, not of an
        ' earlier row.
        epjR.kbChongto = 0

        '퇴원약조제료
        If jrR.teChongto > 1 Then
            Call tewonTalmeroInsert(msR, jrR, acu)
        End If

        MSSQL = " SELECT * FROM dbslip..처방정보 "
        MSSQL = MSSQL + vbLf + " WHERE 처방번호 = " & epjR.연번 & " "
        MSSQL = MSSQL + vbLf + " AND 입원연번 = " & epjR.입원연번 & " "
        MSSQL = MSSQL + vbLf + " AND 등록번호 = '" & Replace(epjR.등록번호, "'", "''") & "' "
        MSSQL = MSSQL + vbLf + " AND 삭제 = '' "
        MSSQL = MSSQL + vbLf + " ORDER BY 순번 ASC "

        msDataTable = modCommon.MSSQL_SELECT(msCon, MSSQL, "")
        If msDataTable.Rows.Count < 1 Then
            msDataTable = Nothing
            Return False
        End If

        calObj = modCommon.DllReflection("pelnodexCalculate.dll", "clsCalculate")

        For Each msRow In msDataTable.Rows

            처방코드 = Trim(msRow("처방코드") & "")
            ' A row without a code is a note and gives no order line.
            If 처방코드 = "" Then Continue For

            jyR.Initialize()

            jyR.Auto = 0
            jyR.jrAuto = jrR.Auto
            jyR.Saup = Trim(jrR.Saup)
            jyR.Weibgu = Trim(jrR.Weibgu)
            jyR.Chart = Trim(jrR.Chart)
            jyR.Yuhyung = Trim(jrR.Yuhyung)
            jyR.Jinchal = Trim(jrR.Jinchal)
            jyR.Dd = Trim(jrR.Dd)
            jyR.Ymd = Trim(jrR.Ymd)

            jyR.ysCode = epYscodeSeek(처방코드)
            jyR.Gu = epGuSeek(Trim(msRow("보험적용") & ""), True)

            ' Oriental medicine codes use ysReadFromCodeH and get no second lookup when the code
            ' is missing.
            If oHanbang = True Then
                wysR = calObj.ysReadFromCodeH(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, jyR.Gu)
            Else
                wysR = calObj.ysReadFromCode(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, jyR.Gu)
                ' A code that is not in ys yet is converted from the source first, as the bundles do.
                If Trim(wysR.hCode) = "" Then
                    Call yakSugaConvOne(msCon, 처방코드)
                    wysR = calObj.ysReadFromCode(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, jyR.Gu)
                End If
            End If

            jyR.Myung = GetStr(Trim(msRow("처방명칭") & ""), 0)
            If Trim(jyR.Myung) = "" Then jyR.Myung = wysR.korMyung
            jyR.hCode = Trim(wysR.hCode)
            jyR.mCode = Trim(wysR.mCode)
            jyR.Yakgu = Trim(wysR.Yakgu)
            jyR.Sutakgu = Trim(wysR.Sutakgu)

            ' Dose, times and days default to 1 when the source value is not numeric.
            jyR.Ilto = 1
            If IsNumeric(Trim(msRow("투여량") & "")) Then jyR.Ilto = CDbl(Trim(msRow("투여량") & ""))
            jyR.Haesu = 1
            If IsNumeric(Trim(msRow("횟수") & "")) Then jyR.Haesu = CDbl(Trim(msRow("횟수") & ""))
            jyR.Chongto = 1
            If IsNumeric(Trim(msRow("일수") & "")) Then jyR.Chongto = CDbl(Trim(msRow("일수") & ""))
            ' Htoyak is the dose per time. For example, 투여량 3 with 횟수 3 gives 1. A 횟수 of 0 or
            ' below leaves Htoyak at its initialized value and avoids dividing by zero.
            If jyR.Haesu > 0 Then jyR.Htoyak = jyR.Ilto / jyR.Haesu
            jyR.Yongbup = Trim(msRow("용법") & "")

            ' A non-numeric exception reason is dropped. Inpatient orders without one take the
            ' code's numeric exception reason, or "*".
            jyR.Wecode = Trim(msRow("예외사유") & "")
            If IsNumeric(jyR.Wecode) = False Then jyR.Wecode = ""
            If Trim(jrR.Weibgu) = "1" And Trim(jyR.Wecode) = "" Then
                If IsNumeric(Trim(wysR.Yewe)) = True Then
                    jyR.Wecode = Trim(wysR.Yewe)
                Else
                    jyR.Wecode = "*"
                End If
            End If

            ' Commissioned tests (Sutakgu compared as text) go to the lab of that dp code.
            If Trim(jyR.hCode) = "09" And Trim(jyR.Sutakgu) > "00" Then
                jyR.dpGubun = "01"
                jyR.dpCode = Trim(jyR.Sutakgu)
                jyR.Gumsaymd = Trim(jrR.Ymd)
                jyR.Ilto = 1.1
            End If

            jyR.Simya = "0"
            jyR.gsChk = "0"
            jyR.Giwang = "0"
            jyR.OrderDay = jrR.Ymd
            jyR.OrderChongto = jyR.Chongto

            ' acu is raised for each written order and is shared with the caller through ByRef.
            ' mIlto is given the same number as Dup.
            acu = acu + 1
            jyR.Dup = acu
            jyR.mIlto = jyR.Dup
            jyR.Etc8 = jrR.Jinchal
            jyR.Etc9 = jrR.Etc10
            jyR.Etc10 = jrR.Etc11

            If oHanbang = True Then
                Call hjyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
            Else
                Call jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
            End If

            ' The medicine orders that kbConv gives the issue number to; the longest is the
            ' prescription's days.
            If (Trim(jyR.hCode) = "03" Or Trim(jyR.hCode) = "04") And Trim(jyR.Wecode) = "" Then
                If jyR.Chongto > epjR.kbChongto Then epjR.kbChongto = jyR.Chongto
            End If

        Next

        msDataTable = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Splits a "/"-separated dosing string into at most three codes. Parts past the third are
    ''' ignored, and a blank or missing part leaves its code empty. For example, "A/ /C" gives "A",
    ''' "", "C". Parts are kept untrimmed when set.
    ''' </summary>
    Private Sub hyCodeSetting(복약법 As String, ByRef hyCode1 As String, ByRef hyCode2 As String, ByRef hyCode3 As String)
        Dim tmpStringArray() As String

        hyCode1 = ""
        hyCode2 = ""
        hyCode3 = ""

        If Trim(복약법) = "" Then
            Exit Sub
        End If

        tmpStringArray = Split(복약법, "/")
        If UBound(tmpStringArray) >= 0 Then
            If Trim(tmpStringArray(0)) <> "" Then
                hyCode1 = tmpStringArray(0)
            End If
        End If
        If UBound(tmpStringArray) >= 1 Then
            If Trim(tmpStringArray(1)) <> "" Then
                hyCode2 = tmpStringArray(1)
            End If
        End If
        If UBound(tmpStringArray) >= 2 Then
            If Trim(tmpStringArray(2)) <> "" Then
                hyCode3 = tmpStringArray(2)
            End If
        End If

    End Sub

    Private Function maxDpCodeSeek(dpGubun As String) As String
        Dim dRow As DataTable
        Dim SQL As String

        ' IFNULL makes an empty group give 0, so the first code is "01". The group text has
        ' backslashes doubled and quotes doubled for the MySQL literal.
        SQL = " SELECT IFNULL(MAX(dp_code), 0) AS dpcode FROM dp "
        SQL = SQL + " WHERE dp_gubun = '" & Replace(Replace(dpGubun, "\", "\\"), "'", "''") & "' "
        dRow = modCommon.My_SELECT(modCommon.myCon, SQL, modCommon.WSREC.DBDir)

        If dRow.Rows.Count < 1 Then

            maxDpCodeSeek = "01"
        Else
            ' The next code is the highest plus one, padded to two digits. For example, "09" gives
            ' "10", and 99 gives "100" because the mask only pads and never cuts.
            maxDpCodeSeek = Format(Val(Trim(dRow.Rows(0)("dpcode") & "")) + 1, "00")
        End If
    End Function

    '2. dp테이블에 item을 추가한다.
    Private Function dpCodeInsert(dpGubun As String, dpYoyangkiho As String, dpMyung As String, hosGubun As String, Ymd As String) As String
        ' The code is read as the group's highest plus one just before the insert, so two calls
        ' for the same group get consecutive codes when run one after the other.
        Dim dpR As modOtherStructure.dpRecord

        dpR.Initialize()

        dpR.Gubun = dpGubun
        dpR.Code = maxDpCodeSeek(dpGubun)
        dpR.Yoyangkiho = dpYoyangkiho
        dpR.Myung = dpMyung
        ' Chamgo holds baseJumsuSeek's value for the hospital kind.
        dpR.Chamgo = baseJumsuSeek(hosGubun)

        Call dpTableInsert(dpR)

        dpCodeInsert = dpR.Code

    End Function

    ''' <summary>
    ''' Maps a wsuor row to a dp group, code, institution number, doctor type and licence through
    ''' the ByRef outputs. It returns False when the row is missing, the group is neither L nor T,
    ''' or odamrCheck gives nothing. An output set before such a return keeps its new value.
    ''' </summary>
    Private Function dpGubunCheck(msCon As SqlClient.SqlConnection, suorKey As Integer, refCon As Integer,
                                  ByRef dpGubun As String, ByRef dpCode As String, ByRef dpYoyangkiho As String,
                                  ByRef docType As String, ByRef docMeonheo As String) As Boolean
        Dim suorGroup As String
        Dim dRow As DataTable = Nothing
        Dim SQL As String = ""
        Dim suorId As String = ""
        Dim suaddr As String = ""

        SQL = " SELECT * FROM wsuor "
        SQL = SQL + " WHERE suor_key = " & suorKey & " "
        dRow = modCommon.MSSQL_SELECT(msCon, SQL, "")

        If dRow.Rows.Count < 1 Then
            dRow = Nothing
            Return False
        Else
            suorGroup = Trim(dRow.Rows(0)("suor_group") & "")
            suorId = Trim(dRow.Rows(0)("suor_id") & "")
            dRow = Nothing
        End If

        ' Group L maps to dp group "01" and group T to "04", without regard to case.
        Select Case UCase(suorGroup)
            Case "L"
                dpGubun = "01"
            Case "T"
                dpGubun = "04"
            Case Else
                Return False
        End Select

        ' Keys under 100 are padded to two digits; for example, 7 becomes "07". Larger keys are
        ' used as their plain digits, so 123 gives "123".
        If suorKey < 100 Then
            dpCode = Format(suorKey, "00")
        Else
            dpCode = suorKey
        End If
        dpYoyangkiho = suorId
        suaddr = odamrCheck(msCon, refCon)
        If Trim(suaddr) = "" Then
            Return False
        End If
        docMeonheo = suaddr

        ' The third character of suor_id picks the doctor type: "5" gives "2", "9" gives "3", and
        ' anything else, a short id included, gives "1".
        Select Case Mid(dpYoyangkiho, 3, 1)
            Case "5"
                docType = "2"
            Case "9"
                docType = "3"
            Case Else
                docType = "1"
        End Select

        Return True

    End Function


End Class
