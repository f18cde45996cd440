' Converts one month of clinic visits into the target tables, handling inpatient visits when
' Weibgu is "1" and outpatient visits otherwise. jinryoConvStart reads distinct prescription rows
' and keeps those that welvavikJinryoMasterSeek accepts. For each, jrStructureSetting builds and
' inserts a header record and resolves its Auto key. jcConv, jcConvPlus and jcConvJungsang then
' add note rows that carry that key, sharing one ByRef counter so their Dup numbers keep rising
' within a source row. Progress is shown on the parent form through late-bound controls.
Imports System.Data.SqlClient
Imports milaVia.modOtherStructure
Imports DevComponents.DotNetBar
Imports pelnodexModCommon.modCommon
Imports pelnodexCalculateStructure.clsCalculateStructure

Partial Public Class frmOtherType5
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Function jinryoConvStart(msCon As SqlConnection, msR As monthSelectRecord, Weibgu As String) As Boolean
        Dim rsTable As DataTable = Nothing
        Dim sSQL As String = ""

        Dim jrR As jrRecord = Nothing
        Dim jnR As jnRecord = Nothing

        Dim xCnt As Integer = 0
        Dim ajR As welvavikJinryoRecord = Nothing
        Dim stringChart As String = ""
        Dim stringChartY As String = ""
        ' Only used in the progress label text.
        Dim gubun As String = IIf(Trim(Weibgu) = "1", "입원", "외래")
        Dim jyDup As Integer = 0
        Dim rVal As String = ""
        Dim myForm As Object
        ' Held as Object, so barSub and lblInfoSub are resolved at run time and motherForm must
        ' expose controls with those names.
        myForm = motherForm
        myForm.barSub.Value = 0
        myForm.lblInfoSub.Text = ""

        sSQL = " SELECT DISTINCT 환자번호, 내원번호, 처방일시,외래입원 FROM 처방내역 "
        ' Val plus the "0000-00-00" mask turns an eight-digit yyyyMMdd value into yyyy-MM-dd,
        ' which compares correctly as text against CONVERT style 23 output.
        sSQL = sSQL & " WHERE CONVERT(VARCHAR(10), 처방일시, 23)  >= '" & Format(Val(msR.Fymd), "0000-00-00") & "' "
        sSQL = sSQL & " AND CONVERT(VARCHAR(10), 처방일시, 23)  <= '" & Format(Val(msR.Lymd), "0000-00-00") & "' "
        ' The source visit code is the opposite of Weibgu: Weibgu "1" selects 외래입원 '2' rows, and
        ' any other value selects '1' rows.
        If Weibgu = "1" Then
            sSQL = sSQL & " AND 외래입원 ='2' "
        Else
            sSQL = sSQL & " AND 외래입원 ='1' "
        End If
        ' Sorting by patient and visit keeps rows of one visit adjacent, which the stringChartY
        ' change test below depends on.
        sSQL = sSQL & " ORDER BY 환자번호 ASC, 내원번호 ASC, 처방일시 ASC "
        rsTable = MSSQL_SELECT(msCon, sSQL, "")

        ' An empty month returns False before any conversion or progress update.
        If rsTable.Rows.Count < 1 Then
            rsTable = Nothing
            Return False
        End If

        Dim mClac As Object = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        Dim rowCount As Integer = rsTable.Rows.Count
        Dim rowIndex As Integer = 0

        For Each dr As DataRow In rsTable.Rows
            ' Lets the form repaint the progress bar and label during a long loop.
            Application.DoEvents()

            rowIndex = rowIndex + 1
            ' ajR is reused for every row, so it is reset here to keep fields from carrying over.
            ajR.Initialize()

            ajR.aChart = Trim(dr("환자번호") & "")
            ajR.inNumber = Trim(dr("내원번호") & "")
            ajR.Weibgu = Trim(dr("외래입원") & "")

            ajR.Ymd = ""
            ' An unparseable timestamp leaves Ymd empty rather than failing.
            If IsDate(Trim(dr("처방일시") & "")) = True Then
                ajR.Ymd = Format(CDate(Trim(dr("처방일시") & "")), "yyyyMMdd")
            End If

            ' Rows rejected by the master lookup are skipped entirely, including the progress
            ' update, so the bar can finish below 100.
            If welvavikJinryoMasterSeek(msCon, ajR) = True Then
                ' Fills jrR ByRef; its Auto key is then used by every child row written for this
                ' source row.
                jrStructureSetting(jrR, msR, ajR, dr, Weibgu)

                stringChart = ajR.aChart & ajR.inNumber

                ' The note counter restarts for each source row.
                xCnt = 0

                ' The jn record is written once per patient and visit number. rVal is computed
                ' only for inpatient headers and is reused by nsConv for the later rows of the
                ' same visit.
                If Trim(stringChartY) <> Trim(stringChart) Then
                    rVal = ""
                    If Trim(jrR.Weibgu) = "1" Then
                        rVal = ibwonYmdSeek(jrR.Chart, jrR.Ymd)
                    End If

                    jnR = jnRecordSetting(jrR)
                    jnTableInsert(msR.jinryoDbName, msR.jnTable, jnR)
                    stringChartY = stringChart
                End If

                ' xCnt passes ByRef through the three note converters, so Dup values continue
                ' across them: if jcConv writes two notes (1, 2), jcConvPlus starts at 3.
                jcConv(msCon, msR, ajR, jrR, xCnt)
                jcConvPlus(msCon, msR, ajR, jrR, xCnt)
                jcConvJungsang(msCon, msR, ajR, jrR, xCnt)
                jsConv(msCon, msR, ajR, jrR)

                myForm.lblinfosub.Text = gubun & "진료내역변환 =>  변환년월" & Format(Val(msR.Ym), "0000년 00월") & " 차트번호:" & jrR.Chart & " 수진자명:" & jrR.Suname & " 진료일자:" & Format(Val(jrR.Ymd), "0000년 00월 00일") & " 자료 변환중..."
                ' jyDup is reset per row, filled by jyConv and then handed to kbConv.
                jyDup = 0
                jyConv(msCon, msR, ajR, jrR, jyDup, xCnt)
                kbConv(msCon, msR, ajR, jrR, jyDup)
                progressConv(msCon, msR, ajR, jrR)
                If Trim(jrR.Weibgu) = "1" Then
                    nsConv(msCon, msR, ajR, jrR, rVal)
                End If

                With myForm.barSub
                    ' Percent of rows processed: row 3 of 12 gives 25.
                    .Value = CLng((rowIndex / rowCount) * 100)
                    .Text = .Value & " %"
                End With
            End If
        Next

        rsTable = Nothing

        Return True
    End Function
    ''' <summary>
    ''' Fills the header from the source record and lookups, inserts it into the jr table and leaves
    ''' its Auto key in jrR. It returns True on every path.
    ''' </summary>
    Private Function jrStructureSetting(ByRef jrR As jrRecord, msR As monthSelectRecord, ajR As welvavikJinryoRecord, drR As DataRow, Weibgu As String) As Boolean
        jrR.Initialize()
        jrR.Auto = 0
        jrR.Saup = Trim(selR.Saup)
        jrR.Weibgu = Trim(Weibgu)
        jrR.Chart = welvavikChartSeek(ajR.aChart)
        jrR.Gongsang = "0"
        jrR.Jongbl = "0"
        jrR.Yuhyung = welvavikYuhyungSeek(ajR.Yuhyung, jrR.Jongbl, jrR.SaupKiho)
        jrR.Jinchal = Format(Val(ajR.Jinchal), "00")
        jrR.Ymd = ajR.Ymd
        ' Characters 7–8 of a yyyyMMdd value are the day.
        jrR.Dd = Mid(jrR.Ymd, 7, 2)
        ' The first-visit code is looked up only when Weibgu is "2"; every other case uses "1".
        If Weibgu = "2" Then
            jrR.Chojae = welvavikChojaeSeek(ajR.Chojae, ajR.Night)
        Else
            jrR.Chojae = "1"
        End If

        jrR.Kwamok = ajR.Kwamok
        jrR.Time = ajR.Time
        jrR.Gyobu = 0
        jrR.Jy = ""
        jrR.Gongje = "0"
        jrR.Toyak = 0
        jrR.Chong = 0
        jrR.Chung = 0
        jrR.Bon = 0
        jrR.Bigub = 0
        jrR.Chongto = 0
        jrR.Gigan = 0
        jrR.ChkTime = 0
        jrR.Username = ""
        ' Etc9 copies the two-digit doctor code formatted above.
        jrR.Etc9 = jrR.Jinchal
        jrR.teChongto = 0
        jrR.SaupKiho = ""
        jrR.Jungno = ""
        jrR.Piboname = ""

        ' Inpatient headers always get "*". For outpatients, a value that Val reads as zero, such
        ' as "00", is blanked.
        If Trim(jrR.Weibgu) = "1" Then
            jrR.Yewe = "*"
        Else
            jrR.Yewe = ajR.Yewe
            If Val(jrR.Yewe) = 0 Then jrR.Yewe = ""
        End If

        jrR.SisulKiho = ""

        jrR.sjHuhyu = "0"
        jrR.sjGubun = "0"
        jrR.Stat = "0"
        jrR.Simsa = "0"
        jrR.Gongdong = "0"

        jrR.Caltext = ""
        jrR.Username = ajR.User

        InjukSeek(jrR.Chart, jrR.Yuhyung, jrR.Ymd, jrR.SaupKiho, jrR.Suname, jrR.Jumin, jrR.Jungno, jrR.Piboname, jrR.Jongbl, jrR.Sex, jrR.birthDay)
        docMeonheoSeek(jrR.Jinchal, jrR.Ymd, jrR.Etc10, jrR.Etc11)

        ' Val keeps only leading digits, so a result whose first three characters are "45세" gives
        ' 45.
        jrR.Age = Val(Strings.Left(AgeCalculate(jrR.Ymd, jrR.birthDay), 3))

        jrR.encType = WSREC.Setup237

        ' Auto is sought before the insert. If that returns 0, it is sought again after the insert
        ' so the new row's key is used.
        jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)
        jrTableInsert(msR.jinryoDbName, msR.jrTable, jrR)
        If jrR.Auto = 0 Then jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)

        injukUpdate(jrR)

        Return True
    End Function
    ''' <summary>
    ''' Grows the array by one slot and fills the new last element. Callers start with one empty
    ''' slot at index 0, so real entries occupy 1..UBound; after two adds, UBound is 2.
    ''' </summary>
    Private Sub chamgoStructureAdd(ByRef cgR() As chamgoRecord, spGubun As String, spCode As String, spChamgo As String)
        Dim cgsCount As Integer = 0

        cgsCount = UBound(cgR) + 1
        ReDim Preserve cgR(cgsCount)

        With cgR(cgsCount)
            .spGubun = spGubun
            .spCode = spCode
            .Chamgo = GetStr(spChamgo, 0)
        End With
    End Sub
    ''' <summary>
    ''' Turns each nonblank value from ten fixed code columns of 참고사항 into a note row with chGubun
    ''' "1", matching on patient, visit number and prescription day. Returns False when no source
    ''' row exists.
    ''' </summary>
    Private Function jcConv(msCon As SqlConnection, msR As monthSelectRecord, ajR As welvavikJinryoRecord, jrR As jrRecord, ByRef jcDup As Integer) As Boolean
        Dim rsTable As DataTable = Nothing
        Dim sSQL As String = ""

        Dim jcR As jcRecord = Nothing
        Dim cgR() As chamgoRecord = Nothing

        sSQL = " SELECT * FROM 참고사항 "
        ' Single quotes are doubled so the value stays inside the SQL string literal.
        sSQL = sSQL & " WHERE 환자번호 = '" & Replace(ajR.aChart, "'", "''") & "' "
        sSQL = sSQL & " AND 내원번호 = '" & Replace(ajR.inNumber, "'", "''") & "' "
        sSQL = sSQL & " AND CONVERT(VARCHAR(10), 처방일시, 23) = '" & Format(Val(jrR.Ymd), "0000-00-00") & "' "
        rsTable = MSSQL_SELECT(msCon, sSQL, "")

        If rsTable.Rows.Count < 1 Then
            rsTable = Nothing
            Return False
        End If

        For Each dr As DataRow In rsTable.Rows
            ' Each source row starts again from the single placeholder slot.
            cgR = Nothing
            ReDim Preserve cgR(0)

            'MX999----------------------------------------------------------------------------------
            If Trim(dr("MX999") & "") <> "" Then
                chamgoStructureAdd(cgR, "1", "MX999", Trim(dr("MX999") & ""))
            End If
            'MS004----------------------------------------------------------------------------------
            If Trim(dr("MS004") & "") <> "" Then
                chamgoStructureAdd(cgR, "1", "MS004", Trim(dr("MS004") & ""))
            End If
            'MS006----------------------------------------------------------------------------------
            If Trim(dr("MS006") & "") <> "" Then
                chamgoStructureAdd(cgR, "1", "MS006", Trim(dr("MS006") & ""))
            End If
            'MS007----------------------------------------------------------------------------------
            If Trim(dr("MS007") & "") <> "" Then
                chamgoStructureAdd(cgR, "1", "MS007", Trim(dr("MS007") & ""))
            End If
            'MS008----------------------------------------------------------------------------------
            If Trim(dr("MS008") & "") <> "" Then
                chamgoStructureAdd(cgR, "1", "MS008", Trim(dr("MS008") & ""))
            End If
            'MS009----------------------------------------------------------------------------------
            If Trim(dr("MS009") & "") <> "" Then
                chamgoStructureAdd(cgR, "1", "MS009", Trim(dr("MS009") & ""))
            End If
            'MT014----------------------------------------------------------------------------------
            If Trim(dr("MT014") & "") <> "" Then
                chamgoStructureAdd(cgR, "1", "MT014", Trim(dr("MT014") & ""))
            End If
            'MT015----------------------------------------------------------------------------------
            If Trim(dr("MT015") & "") <> "" Then
                chamgoStructureAdd(cgR, "1", "MT015", Trim(dr("MT015") & ""))
            End If
            'MT016----------------------------------------------------------------------------------
            If Trim(dr("MT016") & "") <> "" Then
                chamgoStructureAdd(cgR, "1", "MT016", Trim(dr("MT016") & ""))
            End If
            'MT052----------------------------------------------------------------------------------
            If Trim(dr("MT052") & "") <> "" Then
                chamgoStructureAdd(cgR, "1", "MT052", Trim(dr("MT052") & ""))
            End If

            ' UBound 0 means only the placeholder exists, so nothing is written.
            If UBound(cgR) < 1 Then
            Else
                For nb As Integer = 1 To UBound(cgR)
                    ' Incremented before use, so this row's Dup is one more than the last note
                    ' written for the header.
                    jcDup = jcDup + 1

                    jcR.Initialize()

                    jcR.jrAuto = jrR.Auto
                    jcR.Saup = jrR.Saup
                    jcR.Weibgu = jrR.Weibgu
                    jcR.Chart = jrR.Chart
                    jcR.Yuhyung = jrR.Yuhyung
                    jcR.Jinchal = jrR.Jinchal
                    jcR.Dd = Trim(jrR.Dd)
                    jcR.Ymd = Trim(jrR.Ymd)
                    jcR.Dup = jcDup
                    jcR.chGubun = "1"
                    jcR.spGubun = cgR(nb).spGubun
                    jcR.spCode = cgR(nb).spCode
                    jcR.ysCode = ""
                    jcR.jyDup = 0
                    jcR.Chamgo = cgR(nb).Chamgo
                    jcR.Username = ""

                    jcTableInsert(msR.jinryoDbName, msR.jcTable, jcR)
                Next
            End If
        Next

        rsTable = Nothing

        Return True
    End Function
    ''' <summary>
    ''' Reads detail notes whose code begins with M in 최종번호 order. Only MT018 and MT019, matched
    ''' without regard to case, become note rows; every other code is skipped without touching the
    ''' counter. Returns False when the query finds no rows.
    ''' </summary>
    Private Function jcConvPlus(msCon As SqlConnection, msR As monthSelectRecord, ajR As welvavikJinryoRecord, jrR As jrRecord, ByRef jcDup As Integer) As Boolean
        Dim rsTable As DataTable = Nothing
        Dim sSQL As String = ""

        Dim jcR As jcRecord = Nothing
        Dim rVal1 As String = ""
        Dim rVal2 As String = ""
        Dim rVal3 As String = ""

        sSQL = " SELECT * FROM 참고사항세부내역 "
        sSQL = sSQL & " WHERE 환자번호 = '" & Replace(ajR.aChart, "'", "''") & "' "
        sSQL = sSQL & " AND 내원번호 = '" & Replace(ajR.inNumber, "'", "''") & "' "
        sSQL = sSQL & " AND CONVERT(VARCHAR(10), 처방일시, 23) = '" & Format(Val(jrR.Ymd), "0000-00-00") & "' "
        sSQL = sSQL & " AND 특정코드 LIKE 'M%' "
        sSQL = sSQL & " ORDER BY 최종번호 "
        rsTable = MSSQL_SELECT(msCon, sSQL, "")

        If rsTable.Rows.Count < 1 Then
            rsTable = Nothing
            Return False
        End If

        For Each dr As DataRow In rsTable.Rows
            rVal2 = Trim(dr("특정코드") & "")
            Select Case UCase(rVal2)
                Case "MT018", "MT019"
                    rVal1 = "1"
                    rVal3 = Trim(dr("특정내역") & "")

                    jcDup = jcDup + 1

                    jcR.Initialize()

                    jcR.jrAuto = jrR.Auto
                    jcR.Saup = jrR.Saup
                    jcR.Weibgu = jrR.Weibgu
                    jcR.Chart = jrR.Chart
                    jcR.Yuhyung = jrR.Yuhyung
                    jcR.Jinchal = jrR.Jinchal
                    jcR.Dd = Trim(jrR.Dd)
                    jcR.Ymd = Trim(jrR.Ymd)
                    jcR.Dup = jcDup
                    jcR.chGubun = "1"
                    jcR.spGubun = rVal1
                    jcR.spCode = rVal2
                    jcR.ysCode = ""
                    jcR.jyDup = 0
                    ' The detail text is passed through GetStr with 0 before storage, as
                    ' chamgoStructureAdd does for the other notes.
                    jcR.Chamgo = GetStr(rVal3, 0)
                    jcR.Username = ""

                    jcTableInsert(msR.jinryoDbName, msR.jcTable, jcR)
            End Select
        Next

        rsTable = Nothing

        Return True
    End Function
    ''' <summary>
    ''' Writes each nonblank 병록명칭 from 환자병록 for the visit day as a note row with chGubun "3" and no
    ''' code fields. Returns False when no row exists.
    ''' </summary>
    Private Function jcConvJungsang(msCon As SqlConnection, msR As monthSelectRecord, ajR As welvavikJinryoRecord, jrR As jrRecord, ByRef jcDup As Integer) As Boolean
        Dim rsTable As DataTable = Nothing
        Dim sSQL As String = ""
        Dim ss1 As String = ""

        Dim jcR As jcRecord = Nothing

        sSQL = " SELECT * FROM 환자병록 "
        sSQL = sSQL & " WHERE 환자번호 = '" & Replace(ajR.aChart, "'", "''") & "' "
        sSQL = sSQL & " AND 내원번호 = '" & Replace(ajR.inNumber, "'", "''") & "' "
        ' 진료일시 is compared directly with the yyyy-MM-dd text, without the CONVERT used by the
        ' other two queries.
        sSQL = sSQL & " AND 진료일시 = '" & Format(Val(jrR.Ymd), "0000-00-00") & "' "
        sSQL = sSQL & " ORDER BY 환자번호, 최종번호"
        rsTable = MSSQL_SELECT(msCon, sSQL, "")

        If rsTable.Rows.Count < 1 Then
            rsTable = Nothing
            Return False
        End If

        For Each dr As DataRow In rsTable.Rows
            ss1 = Trim(dr("병록명칭") & "")

            ' Blank names are skipped without advancing the counter.
            If Trim(ss1) = "" Then
            Else
                jcDup = jcDup + 1

                jcR.Initialize()

                jcR.jrAuto = jrR.Auto
                jcR.Saup = jrR.Saup
                jcR.Weibgu = jrR.Weibgu
                jcR.Chart = jrR.Chart
                jcR.Yuhyung = jrR.Yuhyung
                jcR.Jinchal = jrR.Jinchal
                jcR.Dd = Trim(jrR.Dd)
                jcR.Ymd = Trim(jrR.Ymd)
                jcR.Dup = jcDup
                jcR.chGubun = "3"
                jcR.spGubun = ""
                jcR.spCode = ""
                jcR.ysCode = ""
                jcR.jyDup = 0
                jcR.Chamgo = GetStr(ss1, 0)
                jcR.Username = ""

                jcTableInsert(msR.jinryoDbName, msR.jcTable, jcR)
            End If
        Next

        rsTable = Nothing

        Return True
    End Function
End Class
