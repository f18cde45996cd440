' Converts one month of visit, diagnosis, order and evaluation rows read through msCon into this
' program's tables, and rebuilds long-term-care classification rows for that month.
' jinryoConvStart walks the month's visit rows in date and chart order. For each visit it writes
' the jn row, then hands the same ktrR/jrR pair to the claim-note, diagnosis, nursing, vital-sign,
' progress-note and order converters, with the per-visit jcDup and jyDup counters shared by
' reference so numbering continues from one call to the next. LDRGListConv and LDRGListConv090
' pass each source row to ltcDRGSave or ltcDRGSave090, which skip a row when LDRGIbwonSeek finds
' no matching admission period in the local it/ich join. specifyLIstConv resolves the admission
' day and period start through kcomIbwonSeek and chStartymdSeek before choosing a saver by month
' and kind, while motherForm's bar and label show progress.
Partial Public Class frmOtherType11
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "  K COM 변환관련 함수들 "

    ''' <summary>
    ''' Returns one column of the visit's nhic_msg row for a message type, taking the first row the
    ''' query gives when several match. Only "col05" and "col10" are read back; any other column
    ''' name yields "" even when a row exists, and no row also yields "". Text values have single
    ''' quotes doubled before they go into the SQL, while the integer chart parts are embedded as
    ''' they are.
    ''' </summary>
    Private Function kcomNhicSeek(msCon As SqlClient.SqlConnection, kChart1 As Integer, kChart2 As Integer, treatDate As String, msgType As String, colunmName As String) As String
        Dim Rtn As String = ""

        ' The column name goes into the SELECT list as given; the Select Case below compares it
        ' after Trim, so " col10" still selects the col10 branch.
        Dim sql As String = " SELECT " & colunmName & " FROM nhic_msg "
        sql &= " WHERE treatdate = '" & Replace(treatDate, "'", "''") & "' "
        sql &= " AND chartno1 = " & kChart1 & " "
        sql &= " AND chartno2 = " & kChart2 & " "
        sql &= " AND msgtype = '" & Replace(msgType, "'", "''") & "' "
        Dim dTable As DataTable = MSSQL_SELECT(msCon, sql, "")

        If dTable.Rows.Count > 0 Then
            Select Case Trim(colunmName)
                Case "col05"
                    ' Appending "" turns a DBNull cell into an empty string before Trim, so a null
                    ' column returns "" rather than failing.
                    Rtn = Trim(dTable.Rows(0)("col05") & "")
                Case "col10"
                    Rtn = Trim(dTable.Rows(0)("col10") & "")
            End Select
        End If

        dTable.Dispose()
        dTable = Nothing

        Return Rtn
    End Function

    ''' <summary>
    ''' Converts the month's visits (msR.mdhTTable between msR.Fymd and msR.Lymd; Weibgu "0" takes
    ''' inpatient and outpatient alike). Each visit gives a jr and a jn row, its claim notes,
    ''' diagnoses, the nursing notes and vital signs of an inpatient day, its condition as a
    ''' progress note, its orders and its outside prescription. Returns False when the month has
    ''' no visit.
    ''' </summary>
    Private Function jinryoConvStart(msCon As SqlClient.SqlConnection, msR As monthSelectRecord, Weibgu As String, Optional oHanbang As Boolean = False) As Boolean
        ' ktrR and jrR are reused for every source row: ktrR is cleared by Initialize at the top
        ' of the loop, and jrR is refilled by jrStructureSetting before anything reads it.
        Dim ktrR As kcomTreatmentRecord = Nothing
        Dim jrR As jrRecord = Nothing
        Dim sql As String
        ' Dup counts processed rows for the progress bar against RowCnt; jcDup and jyDup are reset
        ' per visit further down.
        Dim RowCnt As Integer, Dup As Integer = 0
        Dim jcDup As Integer, jyDup As Integer

        ' The sub-progress bar and label are cleared first, so an empty month leaves them blank
        ' and at zero.
        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        ' The table name comes from msR.mdhTTable while the dates and hospital kind go in as
        ' parameters. The ORDER BY sends the rows to the target tables in treatment-date order
        ' and, within a day, by chart, insurance and hospital kind.
        sql = " SELECT * FROM " & msR.mdhTTable & " WHERE treatdate >= @p0 AND treatdate <= @p1 "
        If Trim(Weibgu) <> "0" Then sql &= " AND hosptialgb = @p2 "
        sql &= " ORDER BY treatdate ASC, chartno1 ASC, chartno2 ASC, insurangb ASC, hosptialgb ASC "
        Dim dTable As DataTable = kcomSelect(msCon, sql, msR.Fymd, msR.Lymd, Trim(Weibgu))
        ' An empty month returns before the loop, so no row is written and the bar stays at 0.
        If dTable.Rows.Count < 1 Then Return False

        RowCnt = dTable.Rows.Count
        For Each dR As DataRow In dTable.Rows
            ' DoEvents lets the form repaint the label and bar and handle input during a long
            ' conversion.
            Application.DoEvents()
            Dup += 1

            ktrR.Initialize()
            ktrR.hosptialGb = Trim(dR("hosptialgb") & "")
            ktrR.kChart1 = dR("chartno1")
            ktrR.kChart2 = dR("chartno2")
            ktrR.treatDate = Trim(dR("treatdate") & "")
            ktrR.insuranGb = Trim(dR("insurangb") & "")
            ' Only the first two characters of treatgb are kept.
            ktrR.treatGb = Strings.Left(Trim(dR("treatgb") & ""), 2)
            ktrR.treatResult = Trim(dR("treatresult") & "")
            ktrR.Condition = GetStr(Trim(dR("condition") & ""), 0)
            ktrR.claimMemo = Trim(dR("claimmemo") & "")
            ktrR.Gwa = Trim(dR("gwa") & "")
            ktrR.jinTime = Trim(dR("jintime") & "")
            ktrR.hcChk = Trim(dR("hcchk") & "")
            ' Weibgu takes the source row's hospital kind, so the "1" (inpatient) and "2"
            ' (outpatient) checks below test the row itself, not the Weibgu filter argument.
            ktrR.Weibgu = ktrR.hosptialGb
            ' The stored date loses its dashes: "2020-03-05" becomes "20200305", the form used for
            ' Ymd fields and the nhic_msg lookups below.
            ktrR.Ymd = Replace(ktrR.treatDate, "-", "")
            ktrR.Chart = kcomChartMake(ktrR.kChart1, ktrR.kChart2)

            ' An inpatient day belongs to the stay (it) that holds it.
            If Trim(ktrR.Weibgu) = "1" Then
                ktrR.Ibymd = ibymdSeekFromDate(ktrR.Chart, ktrR.Ymd, ktrR.FIbymd, 0, ktrR.Teymd)
            End If
            ' jrStructureSetting must run before the inpatient lookups at the next step, because
            ' ichStartYmdSeek and bsCodeSeek read jrR.Chart, jrR.Yuhyung and jrR.Ymd that it
            ' fills.
            jrStructureSetting(jrR, msR, ktrR, dR, Weibgu, oHanbang)
            If Trim(ktrR.Weibgu) = "1" Then
                ' Startymd and bsCode are found only for inpatient rows and only after Ibymd was
                ' set above; they reach the later converters through ktrR, not through the jn row.
                ktrR.Startymd = ichStartYmdSeek(jrR.Chart, ktrR.Ibymd, jrR.Yuhyung, jrR.Ymd, ktrR.Endymd, ktrR.Jabo, oHanbang)
                ktrR.bsCode = bsCodeSeek(myCon, jrR.Chart, ktrR.Ibymd, jrR.Ymd, "")
            End If

            ' The jn row is built from jrR alone, so it holds what jrStructureSetting put there,
            ' without the outpatient nhic_msg values read next.
            jnTableInsert(msR.jinryoDbName, msR.jnTable, jnRecordSetting(jrR))

            ' An outpatient visit of type 05 carries its 본인부담 kind (M2) and approval number (M4).
            If Trim(jrR.Weibgu) = "2" And Trim(jrR.Yuhyung) = "05" Then
                ' Both nhic_msg values are looked up only for outpatient visits of type 05 and are
                ' read again for each such visit; for other visits they stay as Initialize left
                ' them.
                ktrR.bonGubun = kcomNhicSeek(msCon, ktrR.kChart1, ktrR.kChart2, ktrR.Ymd, "M2", "col10")
                ktrR.admNumber = kcomNhicSeek(msCon, ktrR.kChart1, ktrR.kChart2, ktrR.Ymd, "M4", "col05")
            End If

            ' Format(Val(msR.Ym), "0000년 00월") turns "202003" into "2020년 03월", and the visit date
            ' "20200305" becomes "2020년 03월 05일".
            motherForm.lblInfoSub.Text = IIf(Trim(jrR.Weibgu) = "1", "입원", "외래") & "진료내역변환 => " & " 변환년월 : " & Format(Val(msR.Ym), "0000년 00월") &
                                         " 차트번호:" & jrR.Chart & " 수진자명:" & jrR.Suname & " 진료일자:" & Format(Val(jrR.Ymd), "0000년 00월 00일") & " 자료 변환중..."

            ' jcDup numbers the visit's claim notes, jyDup its orders.
            jcDup = 0
            ' jcConv raises jcDup through its ByRef parameter, so the claim memo takes number 1
            ' and the calls after it see the count that follows the memo.
            If Trim(ktrR.claimMemo) <> "" Then jcConv(msCon, msR, ktrR, jrR, jcDup, oHanbang)
            If Trim(jrR.Weibgu) = "2" And Trim(jrR.Yuhyung) = "05" Then
                ' Only the first four characters of bonGubun are stored; Mid(admNumber, 11) drops
                ' the first ten characters, so a 15-character number keeps its last five and a
                ' shorter one leaves "".
                If Trim(ktrR.bonGubun) <> "" Then jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, jcDup, "1", "1", "MT018", Strings.Left(ktrR.bonGubun, 4), "", 0, False)
                If Trim(ktrR.admNumber) <> "" Then jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, jcDup, "1", "1", "MT019", Mid(ktrR.admNumber, 11), "", 0, False)
            End If

            ' Diagnoses are converted for each visit, inpatient or outpatient.
            jsConv(msCon, msR, ktrR, jrR, oHanbang)
            ' ktrR.Jabo is compared as a string: "" and "0" pass, while "1" and anything sorting
            ' above it skip the nursing and vital-sign rows.
            If Trim(jrR.Weibgu) = "1" And Trim(ktrR.Jabo) < "1" Then
                nsConvOne(msCon, ktrR, jrR)
                vsConvOne(msCon, ktrR, jrR)
            End If
            ' The visit's condition becomes progress note number 1 at the visit time, with no RTF
            ' text, user or entry date.
            If Trim(ktrR.Condition) <> "" Then progConvOne(jrR, 1, ktrR.jinTime, ktrR.Condition, "", "", "")

            ' jyDup restarts at zero for each visit; jyConv numbers the orders through it, and
            ' kbConv then continues from both counters unless oHanbang is set.
            jyDup = 0
            jyConv(msCon, msR, ktrR, jrR, jyDup)
            If oHanbang = False Then kbConv(msCon, msR, ktrR, jrR, jyDup, jcDup)

            With motherForm
                ' Progress is the share of rows done: after row 3 of 8 it is 37.5, which CLng
                ' rounds to 38, and the last row gives 100.
                .barSub.Value = CLng(Dup / RowCnt * 100)
                .barSub.Text = .barSub.Value & " %"
            End With
        Next

        Return True
    End Function

    ''' <summary>
    ''' Writes one progress note (Gubun "A") of the visit; inUser fills both Username and inUser.
    ''' </summary>
    Private Sub progConvOne(jrR As jrRecord, progDup As Integer, progTime As String, Progress As String, progressRTF As String, inUser As String, inDate As String)
        ' The note copies the visit's key fields from jrR, and the text and RTF pass through
        ' SqlStr before progressNoteTableInsert stores them; Auto is set to 0.
        Dim pnR As modOtherStructure.progressNoteRecord = Nothing

        pnR.Initialize()
        pnR.Auto = 0
        pnR.Gubun = "A"
        pnR.Saup = jrR.Saup
        pnR.Weibgu = jrR.Weibgu
        pnR.Chart = jrR.Chart
        pnR.Yuhyung = jrR.Yuhyung
        pnR.Jinchal = jrR.Jinchal
        pnR.Ymd = jrR.Ymd
        pnR.Dup = progDup
        pnR.Time = progTime
        pnR.Progess = SqlStr(Progress, 0)
        pnR.Rtf = SqlStr(progressRTF, 0)
        pnR.Username = inUser
        pnR.inDate = inDate
        pnR.inUser = inUser

        progressNoteTableInsert(pnR)
    End Sub

    ''' <summary>
    ''' Writes the visit's claim memo as one row under code MX999, numbered with the caller's
    ''' counter. A blank memo returns False and leaves Dup untouched, and only the first value from
    ''' GetStr on the memo is stored as Chamgo.
    ''' </summary>
    Private Function jcConv(msCon As SqlClient.SqlConnection, msR As monthSelectRecord, ktrR As kcomTreatmentRecord, jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord, ByRef Dup As Integer,
                            Optional oHanbang As Boolean = False) As Boolean
        Dim Rtn As Boolean
        Dim Chamgo As String

        Dim jcR As New pelnodexCalculateStructure.clsCalculateStructure.jcRecord

        If Trim(ktrR.claimMemo) = "" Then Return False
        Chamgo = GetStr(ktrR.claimMemo, 0)

        ' Dup is raised before it is stored, so a visit's first memo gets 1 and the caller's
        ' counter now holds the last number used.
        Dup += 1
        jcR.Initialize()

        jcR.jrAuto = jrR.Auto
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

        jcR.Chamgo = Chamgo
        jcR.Username = ""

        ' The row goes to the database and table named in msR, the same targets the other jc
        ' inserts of the visit use.
        jcTableInsert(msR.jinryoDbName, msR.jcTable, jcR)

        Rtn = True

        Return Rtn
    End Function

    ''' <summary>
    ''' Reads the visit's diagnosis rows from msR.mdhDTable, matching date, both chart parts and
    ''' insurance kind, in sequnccnt order, and writes one js row each numbered 1, 2, 3 and so on.
    ''' Returns False when the visit has no diagnosis.
    ''' </summary>
    Private Function jsConv(msCon As SqlClient.SqlConnection, msR As monthSelectRecord, ktrR As kcomTreatmentRecord, jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord,
                            Optional oHanbang As Boolean = False) As Boolean
        Dim Rtn As Boolean
        Dim dTable As DataTable
        Dim sql As String
        Dim Dis As String
        Dim jsR As New pelnodexCalculateStructure.clsCalculateStructure.jsRecord
        Dim Dup As Integer = 0

        sql = " SELECT * FROM " & msR.mdhDTable & " "
        sql &= " WHERE treatdate = '" & Replace(ktrR.treatDate, "'", "''") & "' "
        sql &= " AND chartno1 = " & ktrR.kChart1 & " "
        sql &= " AND chartno2 = " & ktrR.kChart2 & " "
        sql &= " AND insurangb = '" & Replace(ktrR.insuranGb, "'", "''") & "' "
        sql &= " ORDER BY sequnccnt ASC "
        dTable = MSSQL_SELECT(msCon, sql, "")

        ' With no rows nothing is written and the caller goes on to the nursing and order steps.
        If dTable.Rows.Count < 1 Then
            dTable = Nothing
            Return False
        End If

        For Each dRow As DataRow In dTable.Rows
            Dis = Trim(dRow("disname") & "")

            Dup += 1
            jsR.Initialize()

            jsR.jrAuto = jrR.Auto
            jsR.Saup = Trim(jrR.Saup)
            jsR.Weibgu = Trim(jrR.Weibgu)
            jsR.Chart = Trim(jrR.Chart)
            jsR.Yuhyung = Trim(jrR.Yuhyung)
            jsR.Jinchal = Trim(jrR.Jinchal)
            jsR.Dd = Trim(jrR.Dd)
            jsR.Ymd = Trim(jrR.Ymd)
            jsR.Dup = Dup

            ' Dots are stripped from the code, so "J18.9" becomes "J189"; when discd is blank,
            ' discd2 is used the same way.
            jsR.skCode = Replace(Trim(dRow("discd") & ""), ".", "")
            If Trim(jsR.skCode) = "" Then jsR.skCode = Replace(Trim(dRow("discd2") & ""), ".", "")
            jsR.Symd = jsR.Ymd

            ' disname is split: its first two characters fill Kwamok and the rest, from the third
            ' character on, fills Etc4, so "01abc" gives "01" and "abc"; a blank head falls back
            ' to the visit's Kwamok.
            jsR.Kwamok = Strings.Left(Dis, 2)
            If Trim(jsR.Kwamok) = "" Then jsR.Kwamok = jrR.Kwamok

            jsR.Sanghae = ""
            jsR.SpecialCode = Trim(dRow("SpecialMark") & "")
            ' Result is fixed to "1" for every converted diagnosis, and Symd is the visit date.
            jsR.Result = "1"
            jsR.Username = ""

            jsR.Part = ""
            jsR.Js1 = ""
            jsR.Js2 = ""
            jsR.Js3 = ""
            ' The doctor fields are copied from jrR.Etc10 and Etc11, the same pair jcJyConv writes
            ' into an order's Etc9 and Etc10.
            jsR.docKind = jrR.Etc10
            jsR.docMeonheo = jrR.Etc11
            jsR.Etc4 = Mid(Dis, 3)

            jsTableInsert(msR.jinryoDbName, msR.jsTable, jsR)
        Next

        dTable = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Builds a six-part string "result/day/result/day/result/day" from the chart's row in
    ''' msR.mdhITable for the month and unioncd, each part cut by HLeft to 2, 8, 3, 8, 1 and 8.
    ''' Returns "" when there is no row.
    ''' </summary>
    Private Function kcomImBecSeek(msCon As SqlClient.SqlConnection, msR As monthSelectRecord, kChart1 As Long, kChart2 As Long, yCode As String) As String
        Dim Rtn As String

        Dim sql As String = " SELECT * FROM " & msR.mdhITable & " "
        sql &= " WHERE chgmonth = '" & Replace(msR.Ym, "'", "''") & "' "
        sql &= " AND chartno1 = " & kChart1 & " "
        sql &= " AND chartno2 = " & kChart2 & " "
        sql &= " AND unioncd = '" & Replace(yCode, "'", "''") & "' "
        Dim dTable As DataTable = MSSQL_SELECT(msCon, sql, "")

        If dTable.Rows.Count < 1 Then
            dTable.Dispose()
            dTable = Nothing
            Return ""
        End If

        Dim iDay As String = Trim(dTable.Rows(0)("day1") & "")
        Dim iRes As String = Trim(dTable.Rows(0)("rst1") & "")
        ' A numeric first result is padded to two digits, so "7" becomes "07"; a non-numeric one
        ' becomes "".
        iRes = If(IsNumeric(iRes), Format(Val(iRes), "00"), "")
        ' A result without its day is dropped, so the first pair is either both filled or an empty
        ' result.
        If Trim(iDay) = "" Then iRes = ""

        Dim dDay As String = Trim(dTable.Rows(0)("day2") & "")
        Dim dRes As String = Trim(dTable.Rows(0)("rst2") & "")
        ' The second result keeps one decimal, so "3" becomes "3.0"; a missing day gives the " . "
        ' placeholder instead of an empty part.
        dRes = If(IsNumeric(dRes), Format(Val(dRes), "0.0"), "")
        If Trim(dDay) = "" Then dRes = " . "

        Dim sDay As String = Trim(dTable.Rows(0)("day3") & "")
        Dim sRes As String = Trim(dTable.Rows(0)("rst3") & "")
        ' Val turns a numeric third result into a number, so "2.0" is written as "2"; HLeft then
        ' keeps one character.
        sRes = If(IsNumeric(sRes), Val(sRes), "")
        If Trim(sDay) = "" Then sRes = ""

        dTable.Dispose()
        dTable = Nothing

        Rtn = HLeft(iRes, 2, False) & "/" & HLeft(iDay, 8, False) & "/" & HLeft(dRes, 3, False) & "/" & HLeft(dDay, 8, False) & "/" & HLeft(sRes, 1, False) & "/" & HLeft(sDay, 8, False)

        Return Rtn
    End Function

    ''' <summary>
    ''' Writes each REC_DOCORDER row of the visit, in codecnt order, as an order row with only a
    ''' name and no code. It continues the caller's jyDup through ByRef and uses the same number for
    ''' mIlto. Returns False with jyDup unchanged when the visit has none.
    ''' </summary>
    Private Function jcJyConv(msCon As SqlClient.SqlConnection, msR As monthSelectRecord, ByRef ktrR As kcomTreatmentRecord, jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord,
                              ByRef jyDup As Integer, Optional oHanbang As Boolean = False) As Boolean
        Dim dTable As DataTable
        Dim sql As String
        Dim jyR As New pelnodexCalculateStructure.clsCalculateStructure.jyRecord

        sql = " SELECT * FROM REC_DOCORDER "
        sql &= " WHERE treatdate = '" & Replace(ktrR.treatDate, "'", "''") & "' "
        sql &= " AND chno1 = " & ktrR.kChart1 & " "
        sql &= " AND chno2 = " & ktrR.kChart2 & " "
        sql &= " ORDER BY codecnt ASC "
        dTable = MSSQL_SELECT(msCon, sql, "")

        If dTable.Rows.Count < 1 Then
            dTable.Dispose()
            dTable = Nothing
            Return False
        End If

        For Each dRow As DataRow In dTable.Rows
            jyR.Initialize()

            jyR.jrAuto = jrR.Auto
            jyR.Saup = jrR.Saup
            jyR.Weibgu = jrR.Weibgu
            jyR.Chart = jrR.Chart
            jyR.Yuhyung = jrR.Yuhyung
            jyR.Jinchal = jrR.Jinchal
            jyR.Ymd = jrR.Ymd
            jyR.Dd = jrR.Dd
            ' Simya "0" and empty code fields are fixed for these rows; only Myung carries the
            ' order text.
            jyR.Simya = "0"
            jyR.ysCode = ""
            jyR.yCode = ""

            jyR.Myung = GetStr(Trim(dRow("ordername") & ""), 0)

            ' The counter is raised before use, so after two earlier orders this row gets 3 and
            ' the caller sees 3 on return.
            jyDup += 1
            jyR.Etc8 = jrR.Jinchal
            jyR.Etc9 = jrR.Etc10
            jyR.Etc10 = jrR.Etc11
            jyR.Dup = jyDup
            jyR.mIlto = jyR.Dup
            jyR.Auto = 0

            jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
        Next

        dTable.Dispose()
        dTable = Nothing

        Return True
    End Function

#End Region

#Region "    LDRG 진료이력 재생성 (mdh_pyung 로 부터)  "

    ''' <summary>
    ''' Loads every mdh_pyung row for the month and saves each through ltcDRGSave. It returns True
    ''' once rows exist, even when every row is skipped for want of an admission period.
    ''' </summary>
    Private Function LDRGListConv(msCon As SqlClient.SqlConnection, Saup As String, Ym As String) As Boolean
        Dim dTable As DataTable = Nothing
        Dim sql As String

        sql = " SELECT * FROM mdh_pyung  "
        sql &= " WHERE chyymm = '" & Replace(Ym, "'", "''") & "' "
        dTable = MSSQL_SELECT(msCon, sql, "")

        If dTable.Rows.Count < 1 Then
            dTable.Dispose()
            dTable = Nothing
            Return False
        End If

        For Each dRow As DataRow In dTable.Rows
            ltcDRGSave(dRow, Saup, Ym)
        Next

        dTable.Dispose()
        dTable = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Looks up the admission period in the it/ich join by chart, admission day and start day,
    ''' limited to ch_jabo below '1', and fills the ByRef outputs from the first row. Yuhyung is
    ''' overwritten with ch_yuhyung, which the query does not filter on. Returns False, with the
    ''' outputs untouched, when nothing matches.
    ''' </summary>
    Private Function LDRGIbwonSeek(Chart As String, Ibymd As String, ByRef Yuhyung As String, Startymd As String, Optional ByRef FIbymd As String = "",
                            Optional ByRef Jumin As String = "", Optional ByRef Sex As String = "", Optional ByRef Nai As String = "",
                            Optional ByRef Byungsil As String = "", Optional ByRef Jinchal As String = "", Optional ByRef Suname As String = "") As Boolean
        Dim dTable As DataTable
        Dim sql As String

        ' The encrypted it_jumin column is also selected through Decryptsql under the alias
        ' itjumin, which is the value DecryptValue reads below together with it_enctype.
        sql = " SELECT *, " & Decryptsql("it_jumin", "itjumin") & " FROM it, ich "
        sql &= " WHERE it_chart = ch_chart "
        sql &= " AND it_ibymd = ch_ibymd "
        sql &= " AND it_chart = '" & Replace(Chart, "'", "''") & "' "
        sql &= " AND it_ibymd = '" & Replace(Ibymd, "'", "''") & "' "
        sql &= " AND ch_startymd = '" & Replace(Startymd, "'", "''") & "' "
        sql &= " AND ch_jabo < '1' "
        ' This lookup uses the local myCon connection, not the source msCon.
        dTable = My_SELECT(myCon, sql, WSREC.DBDir)

        If dTable.Rows.Count < 1 Then
            dTable.Dispose()
            dTable = Nothing
            Return False
        End If

        Yuhyung = Trim(dTable.Rows(0)("ch_yuhyung") & "")
        Suname = Trim(dTable.Rows(0)("it_suname") & "")

        Jumin = DecryptValue(Trim(dTable.Rows(0)("itjumin") & ""), Trim(dTable.Rows(0)("it_enctype") & ""))

        ' Sex and age both come from the decrypted Jumin; NaiGaesan's text is cut to three
        ' characters and Val keeps the leading number.
        Sex = sexSeek(Jumin)
        Nai = Val(Strings.Left(NaiGaesan(Startymd, Jumin), 3))

        FIbymd = Trim(dTable.Rows(0)("it_fymd") & "")
        ' Jinchal is passed to bsCodeSeek as the caller gave it; this method does not change it.
        Byungsil = bsCodeSeek(myCon, Chart, Ibymd, Startymd, Jinchal)

        dTable.Dispose()
        dTable = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Stores one patient classification (mdh_pyung row: a_1 name, a_3 admission day, a_4 period
    ''' start, then the answers a_5 .. k_1l) in ltcdrglist, for the admission period it names; a
    ''' row whose admission period is not in it/ich is left out.
    ''' </summary>
    Private Sub ltcDRGSave(dR As DataRow, Saup As String, Ym As String)
        Dim mDRG As modOtherStructure.ltcDrgListRecord = Nothing
        Dim i As Integer, Bet As String = ""
        ' The letter string maps an answer index to its column suffix, so index 3 reads the "c"
        ' column of a group.
        Dim abc As String = "abcdefghijklmnopqrstuvwxyz"

        mDRG.Initialize()
        ' An empty Version marks a row of the older sheet; ltcDRGSave090 writes "090".
        mDRG.Version = ""
        mDRG.Saup = Saup
        mDRG.Chart = kcomChartMake(dR("chartno1"), dR("chartno2"))
        ' The insurance kind is mapped here only for the lookup; LDRGIbwonSeek replaces it with
        ' the admission's ch_yuhyung.
        mDRG.Yuhyung = kcomYuhyungSeek(Trim(dR("insurangb") & ""))
        mDRG.Ibymd = Trim(dR("a_3") & "")
        mDRG.Startymd = Trim(dR("a_4") & "")
        mDRG.Suname = Trim(dR("a_1") & "")
        ' The it row's name goes into Bet, so mDRG.Suname keeps the a_1 name read above; with no
        ' matching admission period nothing is stored.
        If LDRGIbwonSeek(mDRG.Chart, mDRG.Ibymd, mDRG.Yuhyung, mDRG.Startymd, mDRG.Fibymd, mDRG.Jumin, mDRG.Sex, mDRG.Nai, mDRG.Byungsil, mDRG.Jinchal, Bet) = False Then Exit Sub

        mDRG.Gubun = Trim(dR("a_5") & "")
        mDRG.Ymd = Trim(dR("a_6") & "")
        mDRG.Stay = Trim(dR("a_7") & "")
        mDRG.Career = Trim(dR("a_8") & "")
        ' CInt(Val(...)) turns a blank or non-numeric pressure into 0 instead of failing.
        mDRG.BPHigh = CInt(Val(Trim(dR("a_9a") & "")))
        mDRG.BPLow = CInt(Val(Trim(dR("a_9b") & "")))
        mDRG.B1 = CInt(Val(Trim(dR("b_1") & "")))
        mDRG.B2 = Trim(dR("b_2") & "")
        mDRG.C1 = Trim(dR("c_1") & "")
        mDRG.C2 = Trim(dR("c_2") & "")
        mDRG.C3 = Trim(dR("c_3") & "")
        mDRG.C4 = Trim(dR("c_4") & "")
        ' Numbered answers run on letters: C5(1) is c_5a, C5(14) is c_5n.
        For i = 1 To 14 : mDRG.C5(i) = Trim(dR("c_5" & Mid(abc, i, 1)) & "") : Next
        mDRG.C6_a = Trim(dR("c_6a") & "")
        mDRG.C6_b1 = Val(dR("c_6b1") & "")
        mDRG.C6_b2 = Trim(dR("c_6b2") & "")
        ' The D group is numbered by digit, d_1 to d_10, unlike the letter-suffixed groups.
        For i = 1 To 10 : mDRG.D(i) = Val(dR("d_" & i) & "") : Next
        mDRG.D11 = Val(dR("d_11") & "")
        mDRG.D12_a = Val(dR("d_12a") & "")
        mDRG.D12_b = Val(dR("d_12b") & "")
        mDRG.D12_c = Val(dR("d_12c") & "")
        mDRG.E1 = Val(dR("e_1") & "")
        mDRG.E2 = Val(dR("e_2") & "")
        For i = 1 To 8 : mDRG.E3(i) = Val(dR("e_3" & Mid(abc, i, 1)) & "") : Next
        ' F1 runs f_1a .. f_1u, then f_1v1 and f_1v; item a has its own sub-answers.
        For i = 1 To 21 : mDRG.F1(i) = Val(dR("f_1" & Mid(abc, i, 1)) & "") : Next
        mDRG.F1(22) = Val(dR("f_1v1") & "")
        mDRG.F1(23) = Val(dR("f_1v") & "")
        mDRG.F1_a1_a = Trim(dR("f_1a1a") & "")
        mDRG.F1_a1_b1 = Val(dR("f_1a1b1") & "")
        mDRG.F1_a1_b2 = Val(dR("f_1a1b2") & "")
        mDRG.F1_a2_a = Trim(dR("f_1a2a") & "")
        mDRG.F1_a2_b1 = Val(dR("f_1a2b1") & "")
        mDRG.F1_a2_b2 = Trim(dR("f_1a2b2") & "")
        For i = 1 To 8 : mDRG.F2(i) = Val(dR("f_2" & Mid(abc, i, 1)) & "") : Next
        For i = 1 To 5 : mDRG.G1(i) = Val(dR("g_1" & Mid(abc, i, 1)) & "") : Next
        For i = 1 To 3 : mDRG.G2(i) = Val(dR("g_2" & Mid(abc, i, 1)) & "") : Next
        mDRG.G3_a = Val(dR("g_3a") & "")
        mDRG.G3_b = Val(dR("g_3b") & "")
        mDRG.G4 = Val(dR("g_4") & "")
        mDRG.H1 = Val(dR("h_1") & "")
        mDRG.H21_a = Val(dR("h_21a") & "")
        mDRG.H21_b1 = Val(dR("h_21b1") & "")
        mDRG.H21_b2 = Trim(dR("h_21b2") & "")
        mDRG.H22 = Val(dR("h_22") & "")
        mDRG.H3_a = Val(dR("h_3a") & "")
        mDRG.H3_b = Val(dR("h_3b") & "")
        mDRG.H4_a = Trim(dR("h_4a") & "")
        mDRG.H4_b = Trim(dR("h_4b") & "")
        ' I1 pairs: i_1a1 and i_1a2 are the two answers of item a.
        For i = 1 To 4
            mDRG.I1_a(i) = Val(dR("i_1" & Mid(abc, i, 1) & "1") & "")
            mDRG.I1_b(i) = Val(dR("i_1" & Mid(abc, i, 1) & "2") & "")
        Next
        mDRG.I2_a = Val(dR("i_2a") & "")
        mDRG.I2_b = Trim(dR("i_2b") & "")
        mDRG.I3 = Val(dR("i_3") & "")
        For i = 1 To 5 : mDRG.I4(i) = Val(dR("i_4" & Mid(abc, i, 1)) & "") : Next
        mDRG.I4_b1 = Val(dR("i_4b1") & "")
        mDRG.I4_b2 = Val(dR("i_4b2") & "")
        For i = 1 To 7 : mDRG.I5(i) = Val(dR("i_5" & Mid(abc, i, 1)) & "") : Next
        mDRG.I5_d1 = Val(dR("i_5d1") & "")
        mDRG.I5_d2 = Val(dR("i_5d2") & "")
        mDRG.I5_e1 = Val(dR("i_5e1") & "")
        mDRG.I5_e2 = Val(dR("i_5e2") & "")
        mDRG.J1 = Val(dR("j_1") & "")
        For i = 1 To 12 : mDRG.K1(i) = Val(dR("k_1" & Mid(abc, i, 1)) & "") : Next
        mDRG.Tester = Trim(dR("jk_name") & "")

        ' Etc2 keeps the first admission day LDRGIbwonSeek read from it_fymd.
        mDRG.Etc1 = "0"
        mDRG.Etc2 = mDRG.Fibymd
        ' A car-insurance (08) stay claims under the hospital's car-insurance number and keeps
        ' its accident day in Etc3.
        If Trim(mDRG.Yuhyung) = "08" Then
            mDRG.Etc3 = SagoymdSeek("", mDRG.Chart, mDRG.Yuhyung, mDRG.Startymd)
            ' For car insurance a "0" is appended to the workplace's SYoyangNo; other kinds take
            ' its Yoyangno unchanged.
            mDRG.YoyangKiho = WKSREC(Saup).SYoyangNo & "0"
        Else
            mDRG.YoyangKiho = WKSREC(Saup).Yoyangno
        End If
        mDRG.Etc11 = 0
        ' encType records the current Setup237 value with the row.
        mDRG.encType = WSREC.Setup237

        ' Auto comes from ldlAutoSeek, keyed by workplace, chart, insurance kind, admission day
        ' and start day, before ldlTableInsert stores the record.
        mDRG.Auto = ldlAutoSeek(mDRG.Saup, mDRG.Chart, mDRG.Yuhyung, mDRG.Ibymd, mDRG.Startymd, "0")
        ldlTableInsert(mDRG)
    End Sub

#End Region

#Region "    LDRG 일수 재생성 (mdh_pyungga 로 부터)  "

    ''' <summary>
    ''' Same as LDRGListConv for mdh_pyungga rows, saved in chart order through ltcDRGSave090;
    ''' returns True once rows exist, even when every row is skipped.
    ''' </summary>
    Private Function LDRGListConv090(msCon As SqlClient.SqlConnection, Saup As String, Ym As String) As Boolean
        Dim dTable As DataTable = Nothing
        Dim sql As String

        sql = " SELECT * FROM mdh_pyungga  "
        sql &= " WHERE chyymm = '" & Replace(Ym, "'", "''") & "' "
        sql &= " ORDER BY chartno1 ASC, chartno2 ASC "
        dTable = MSSQL_SELECT(msCon, sql, "")

        If dTable.Rows.Count < 1 Then
            dTable.Dispose()
            dTable = Nothing
            Return False
        End If

        For Each dRow As DataRow In dTable.Rows
            ltcDRGSave090(dRow, Saup, Ym)
        Next

        dTable.Dispose()
        dTable = Nothing

        Return True
    End Function
    ''' <summary>
    ''' The same for a row of mdh_pyungga, the sheet of 20191101 (version "090"), its columns named as
    ''' in mdh_pyung (a_10a, c_7b1, f_1a2b2); F1 runs f_1a .. f_1z, then f_1aa and f_1ab.
    ''' </summary>
    Private Sub ltcDRGSave090(dR As DataRow, Saup As String, Ym As String)
        Dim mDRG As modOtherStructure.ltcDrgListRecord = Nothing
        Dim i As Integer, Bet As String = ""
        Dim abc As String = "abcdefghijklmnopqrstuvwxyz"

        mDRG.Initialize()
        ' Version "090" separates these rows from the older sheet's rows, which carry an empty
        ' Version.
        mDRG.Version = "090"
        mDRG.Saup = Saup
        mDRG.Chart = kcomChartMake(dR("chartno1"), dR("chartno2"))
        mDRG.Yuhyung = kcomYuhyungSeek(Trim(dR("insurangb") & ""))
        mDRG.Ibymd = Trim(dR("a_3") & "")
        mDRG.Startymd = Trim(dR("a_4") & "")
        mDRG.Suname = Trim(dR("a_1") & "")
        If LDRGIbwonSeek(mDRG.Chart, mDRG.Ibymd, mDRG.Yuhyung, mDRG.Startymd, mDRG.Fibymd, mDRG.Jumin, mDRG.Sex, mDRG.Nai, mDRG.Byungsil, mDRG.Jinchal, Bet) = False Then Exit Sub

        mDRG.Gubun = Trim(dR("a_5") & "")
        mDRG.Ymd = Trim(dR("a_6") & "")
        mDRG.Stay = Trim(dR("a_7") & "")
        mDRG.Career = Trim(dR("a_8") & "")
        mDRG.BPHigh = CInt(Val(Trim(dR("a_9a") & "")))
        mDRG.BPLow = CInt(Val(Trim(dR("a_9b") & "")))
        For i = 1 To 4 : mDRG.A10(i) = Val(dR("a_10" & Mid(abc, i, 1)) & "") : Next
        mDRG.A11 = Val(dR("a_11") & "")
        mDRG.A12_a = Val(dR("a_12a") & "")
        ' The a_12b answers are numbered by digit, a_12b1 to a_12b8, not by letter.
        For i = 1 To 8 : mDRG.A12_b(i) = Val(dR("a_12b" & i) & "") : Next
        mDRG.A13 = Val(dR("a_13") & "")
        For i = 1 To 7 : mDRG.A14(i) = Val(dR("a_14" & Mid(abc, i, 1)) & "") : Next
        mDRG.B1 = CInt(Val(Trim(dR("b_1") & "")))
        mDRG.B2 = Trim(dR("b_2") & "")
        mDRG.C1 = Trim(dR("c_1") & "")
        mDRG.C2 = Trim(dR("c_2") & "")
        mDRG.C3 = Trim(dR("c_3") & "")
        mDRG.C4 = Trim(dR("c_4") & "")
        For i = 1 To 14 : mDRG.C5(i) = Trim(dR("c_5" & Mid(abc, i, 1)) & "") : Next
        mDRG.C6_a = Trim(dR("c_6a") & "")
        mDRG.C6_b1 = Val(dR("c_6b1") & "")
        mDRG.C6_b2 = Trim(dR("c_6b2") & "")
        mDRG.C7_a = Val(dR("c_7a") & "")
        mDRG.C7_b1 = Val(dR("c_7b1") & "")
        mDRG.C7_b2 = Trim(dR("c_7b2") & "")
        mDRG.C7_c = Val(dR("c_7c") & "")
        mDRG.C7_d1 = Val(dR("c_7d1") & "")
        mDRG.C7_d2 = Trim(dR("c_7d2") & "")
        For i = 1 To 10 : mDRG.D(i) = Val(dR("d_" & i) & "") : Next
        mDRG.D11 = Val(dR("d_11") & "")
        mDRG.E1 = Val(dR("e_1") & "")
        mDRG.E2 = Val(dR("e_2") & "")
        For i = 1 To 8 : mDRG.E3(i) = Val(dR("e_3" & Mid(abc, i, 1)) & "") : Next
        mDRG.E3_g1 = Trim(dR("e_3g1") & "")
        mDRG.E4 = Val(dR("e_4") & "")
        ' Indexes 1 to 26 take f_1a to f_1z; the two answers after z are read separately into 27
        ' and 28.
        For i = 1 To 26 : mDRG.F1(i) = Val(dR("f_1" & Mid(abc, i, 1)) & "") : Next
        mDRG.F1(27) = Val(dR("f_1aa") & "")
        mDRG.F1(28) = Val(dR("f_1ab") & "")
        mDRG.F1_a1_a = Trim(dR("f_1a1a") & "")
        mDRG.F1_a1_b1 = Val(dR("f_1a1b1") & "")
        mDRG.F1_a1_b2 = Val(dR("f_1a1b2") & "")
        mDRG.F1_a2_a = Trim(dR("f_1a2a") & "")
        mDRG.F1_a2_b1 = Val(dR("f_1a2b1") & "")
        mDRG.F1_a2_b2 = Trim(dR("f_1a2b2") & "")
        For i = 1 To 8 : mDRG.F2(i) = Val(dR("f_2" & Mid(abc, i, 1)) & "") : Next
        ' G1 reads seven letters here against five in ltcDRGSave, and the item-a sub-answers
        ' follow in G1_a1 and G1_a2.
        For i = 1 To 7 : mDRG.G1(i) = Val(dR("g_1" & Mid(abc, i, 1)) & "") : Next
        mDRG.G1_a1 = Val(dR("g_1a1") & "")
        mDRG.G1_a2 = Val(dR("g_1a2") & "")
        mDRG.G2_a = Val(dR("g_2a") & "")
        mDRG.G2_b1 = Val(dR("g_2b1") & "")
        mDRG.G2_b2 = Val(dR("g_2b2") & "")
        mDRG.G2_b3 = Val(dR("g_2b3") & "")
        mDRG.G2_c = Val(dR("g_2c") & "")
        mDRG.G3_a = Val(dR("g_3a") & "")
        mDRG.G3_b = Val(dR("g_3b") & "")
        mDRG.G4 = Val(dR("g_4") & "")
        mDRG.H1 = Val(dR("h_1") & "")
        mDRG.H21_a = Val(dR("h_21a") & "")
        mDRG.H21_b1 = Val(dR("h_21b1") & "")
        mDRG.H21_b2 = Trim(dR("h_21b2") & "")
        mDRG.H22 = Val(dR("h_22") & "")
        mDRG.H23_a = Val(dR("h_23a") & "")
        mDRG.H23_b1 = Val(dR("h_23b1") & "")
        mDRG.H23_b2 = Trim(dR("h_23b2") & "")
        mDRG.H3_a = Val(dR("h_3a") & "")
        mDRG.H3_b = Val(dR("h_3b") & "")
        mDRG.H4_a = Trim(dR("h_4a") & "")
        mDRG.H4_b = Trim(dR("h_4b") & "")
        For i = 1 To 4
            mDRG.I1_a(i) = Val(dR("i_1" & Mid(abc, i, 1) & "1") & "")
            mDRG.I1_b(i) = Val(dR("i_1" & Mid(abc, i, 1) & "2") & "")
        Next
        mDRG.I2_a = Val(dR("i_2a") & "")
        mDRG.I2_b = Trim(dR("i_2b") & "")
        mDRG.I3 = Val(dR("i_3") & "")
        For i = 1 To 5 : mDRG.I4(i) = Val(dR("i_4" & Mid(abc, i, 1)) & "") : Next
        ' Unlike ltcDRGSave, this sheet reads no I4_b1/I4_b2 or D12 answers, so those fields keep
        ' what Initialize set.
        For i = 1 To 7 : mDRG.I5(i) = Val(dR("i_5" & Mid(abc, i, 1)) & "") : Next
        mDRG.I5_d1 = Val(dR("i_5d1") & "")
        mDRG.I5_d2 = Val(dR("i_5d2") & "")
        mDRG.I5_e1 = Val(dR("i_5e1") & "")
        mDRG.I5_e2 = Val(dR("i_5e2") & "")
        mDRG.J1 = Val(dR("j_1") & "")
        mDRG.J2 = Val(dR("j_2") & "")
        mDRG.J3 = Val(dR("j_3") & "")
        mDRG.J4 = Val(dR("j_4") & "")
        For i = 1 To 12 : mDRG.K1(i) = Val(dR("k_1" & Mid(abc, i, 1)) & "") : Next
        mDRG.K1_e1 = Val(dR("k_1e1") & "")
        mDRG.K1_e2 = Val(dR("k_1e2") & "")
        mDRG.K1_j1 = Val(dR("k_1j1") & "")
        mDRG.K1_j2 = Val(dR("k_1j2") & "")
        mDRG.K2 = Val(dR("k_2") & "")
        mDRG.Tester = Trim(dR("jk_name") & "")

        mDRG.Etc1 = "0"
        mDRG.Etc2 = mDRG.Fibymd
        ' Car-insurance handling matches ltcDRGSave: accident day in Etc3 and SYoyangNo with "0"
        ' appended.
        If Trim(mDRG.Yuhyung) = "08" Then
            mDRG.Etc3 = SagoymdSeek("", mDRG.Chart, mDRG.Yuhyung, mDRG.Startymd)
            mDRG.YoyangKiho = WKSREC(Saup).SYoyangNo & "0"
        Else
            mDRG.YoyangKiho = WKSREC(Saup).Yoyangno
        End If
        mDRG.Etc11 = 0
        mDRG.encType = WSREC.Setup237

        mDRG.Auto = ldlAutoSeek(mDRG.Saup, mDRG.Chart, mDRG.Yuhyung, mDRG.Ibymd, mDRG.Startymd, "0")
        ldlTableInsert(mDRG)
    End Sub

#End Region

    ''' <summary>
    ''' Finds the admission day for a chart and sequence, preferring ip_inday from mdh_ipwon and
    ''' falling back to kcomIpChungSeek on mdh_ipchung when there is no row or the day is blank.
    ''' ipGubun is "" when there is no row; otherwise it takes ip_gubun even when the day came from
    ''' the fallback.
    ''' </summary>
    Private Function kcomIbwonSeek(msCon As SqlClient.SqlConnection, kChart1 As Long, kChart2 As Long, chartNOSeq As Integer, Optional ByRef ipGubun As String = "") As String
        Dim Rtn As String
        Dim dTable As DataTable = Nothing
        Dim sql As String

        sql = " SELECT ip_inday, ip_gubun FROM mdh_ipwon "
        sql &= " WHERE ip_chno1 = " & kChart1 & " "
        sql &= " AND ip_chno2 = " & kChart2 & " "
        sql &= " AND ip_chnoseq = " & chartNOSeq & " "
        dTable = MSSQL_SELECT(msCon, sql, "")

        If dTable.Rows.Count < 1 Then
            ipGubun = ""
            Rtn = kcomIpChungSeek(msCon, "mdh_ipchung", kChart1, kChart2, chartNOSeq)
        Else
            If Trim(dTable.Rows(0)("ip_inday") & "") = "" Then
                Rtn = kcomIpChungSeek(msCon, "mdh_ipchung", kChart1, kChart2, chartNOSeq)
            Else
                Rtn = Trim(dTable.Rows(0)("ip_inday") & "")
            End If

            ipGubun = Trim(dTable.Rows(0)("ip_gubun") & "")
        End If

        dTable.Dispose()
        dTable = Nothing

        Return Rtn
    End Function

    ''' <summary>
    ''' Returns the earliest ch_startymd in ich for the admission and insurance kind that falls in
    ''' month Ym and has ch_etc4 '3', or "" when there is none. For Ym "202003", "20200315" matches
    ''' because only its first six characters are compared.
    ''' </summary>
    Private Function chStartymdSeek(Chart As String, Ibymd As String, Yuhyung As String, Ym As String) As String
        Dim dTable As DataTable = Nothing
        Dim sql As String

        sql = " SELECT ch_startymd  FROM ich "
        sql &= " WHERE ch_chart = '" & Replace(Chart, "'", "''") & "' "
        sql &= " AND ch_ibymd = '" & Replace(Ibymd, "'", "''") & "' "
        sql &= " AND ch_yuhyung = '" & Replace(Yuhyung, "'", "''") & "' "
        sql &= " AND LEFT(ch_startymd, 6) = '" & Replace(Ym, "'", "''") & "' "
        sql &= " AND ch_etc4 = '3' "
        sql &= " ORDER BY ch_startymd ASC "
        dTable = My_SELECT(myCon, sql, WSREC.DBDir)

        If dTable.Rows.Count < 1 Then
            dTable.Dispose()
            dTable = Nothing
            Return ""
        End If

        chStartymdSeek = Trim(dTable.Rows(0)("ch_startymd") & "")

        dTable.Dispose()
        dTable = Nothing

        Return chStartymdSeek
    End Function

    ''' <summary>
    ''' Converts the month's evaluations (mdh_pyungjg, chktype the kind): before 201911 kind 1 goes
    ''' to the pneumonia table (pneSave), kind 2 to the sepsis table (SEPSave) and other kinds are
    ''' dropped; from 201911 every kind is a version 090 row of ltcdrglist (specifySave). The
    ''' admission period comes from mdh_ipwon (kcomIbwonSeek) and ich. Returns False when the month
    ''' has no evaluation.
    ''' </summary>
    Private Function specifyLIstConv(msCon As SqlClient.SqlConnection, Saup As String, Ym As String) As Boolean
        Dim nChart As String, nIbymd As String, nYuhyung As String, nStartymd As String
        Dim nInsurangb As String, nIpGubun As String = "", nChktype As String

        Dim mR As DataTable = kcomSelect(msCon, " SELECT * FROM mdh_pyungjg WHERE chyymm = @p0 ", Ym)
        ' An empty month returns before any row is saved.
        If mR.Rows.Count < 1 Then Return False

        For Each dR As DataRow In mR.Rows
            nChktype = Trim(dR("chktype") & "")
            nInsurangb = Trim(dR("insurangb") & "")
            nChart = kcomChartMake(dR("chartno1"), dR("chartno2"))

            ' The admission's own insurance kind (ip_gubun) wins over the row's.
            nIbymd = kcomIbwonSeek(msCon, dR("chartno1"), dR("chartno2"), dR("chartnoseq"), nIpGubun)
            If Trim(nIpGubun) <> "" Then nInsurangb = nIpGubun
            nYuhyung = kcomYuhyungSeek(nInsurangb)
            ' A period start of "" is passed on as is when ich has no row for the month.
            nStartymd = chStartymdSeek(nChart, nIbymd, nYuhyung, Ym)

            ' Months are compared as six-digit strings, so "201910" sorts below "201911" and takes
            ' the older branch; the branch is chosen per row, but every row of one call shares the
            ' same Ym.
            If Trim(Ym) < "201911" Then
                Select Case nChktype
                    Case "1" : pneSave(dR, Saup, Ym, nChart, nIbymd, nStartymd, nYuhyung)
                    Case "2" : SEPSave(dR, Saup, Ym, nChart, nIbymd, nStartymd, nYuhyung)
                End Select
            Else
                specifySave(dR, Saup, Ym, nChart, nIbymd, nStartymd, nYuhyung, nChktype)
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Saves one pneumonia evaluation after LDRGIbwonSeek confirms the admission period; FIbymd and
    ''' Jinchal are left out of that call, so their defaults are used. Yuhyung is replaced by the
    ''' admission's own kind. Without a match nothing is stored.
    ''' </summary>
    Private Sub pneSave(dR As DataRow, Saup As String, Ym As String, Chart As String, Ibymd As String, Startymd As String, Yuhyung As String)
        Dim pneR As New pneRecord

        pneR.Initialize()
        pneR.Auto = 0
        pneR.Chart = Chart
        pneR.Yuhyung = Yuhyung
        pneR.Ibymd = Ibymd
        pneR.Startymd = Startymd

        If LDRGIbwonSeek(pneR.Chart, pneR.Ibymd, pneR.Yuhyung, pneR.Startymd, , pneR.Jumin, pneR.Sex, pneR.Nai, pneR.Byungsil, , pneR.Suname) = False Then Exit Sub

        pneR.Ymd = Trim(dR("jinDate") & "")
        ' Each tp answer is "Y" for yes; any other value, blank included, is stored as "0".
        pneR.Q1 = If(Trim(dR("tp1") & "") = "Y", "1", "0")
        pneR.Q2 = If(Trim(dR("tp2") & "") = "Y", "1", "0")
        pneR.Q3 = If(Trim(dR("tp3") & "") = "Y", "1", "0")
        pneR.Q4 = If(Trim(dR("tp4") & "") = "Y", "1", "0")
        pneR.Q5 = If(Trim(dR("tp5") & "") = "Y", "1", "0")
        pneR.Q6 = If(Trim(dR("tp6") & "") = "Y", "1", "0")

        ' Doctor is fixed to "0", while the evaluator's name and id from wdoc and wdocid go to
        ' Tester and inUser.
        pneR.Doctor = "0"
        pneR.Tester = Trim(dR("wdoc") & "")
        pneR.inUser = Trim(dR("wdocid") & "")
        pneR.encType = WSREC.Setup237

        pneTableInsert(pneR)

    End Sub
End Class
