' Converts one visit's rows from the source SQL Server tables into local records, each written
' through a table insert helper: assessment answers, specified codes and requests, discharge drug
' dispensing fees, treatment and material slips with their order lines, nurse notes, vital signs
' and blood sugar readings. Callers pass the visit key (kcomTreatmentRecord) and the converted
' visit header (jrRecord). The header supplies the chart, type, department and extra fields that
' every row copies. Running line numbers (jyDup, jcDup, nsDup) are passed ByRef and raised only
' when a row is really written, so numbering stays gap-free when source rows are skipped. Order
' lines are read through the calculator object loaded by DllReflection, and a code it lacks is
' converted once and read again.
Imports System.Data.SqlClient
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure


Partial Public Class frmOtherType11
    Inherits DevComponents.DotNetBar.OfficeForm
#Region "순환계(1)"
    ''' <summary>
    ''' Builds one assessment record for the admission and inserts it, or writes nothing when
    ''' LDRGIbwonSeek finds no admission for the chart, admission date, type and start date. The
    ''' seek also fills the patient fields.
    ''' </summary>
    Private Sub SEPSave(ByVal dR As DataRow, ByVal Saup As String, ByVal Ym As String, ByVal Chart As String, ByVal Ibymd As String, ByVal Startymd As String, ByVal Yuhyung As String)
        Dim SEPR As sepRecord = Nothing
        SEPR.Chart = Chart
        SEPR.Yuhyung = Yuhyung
        SEPR.Ibymd = Ibymd
        SEPR.Startymd = Startymd

        If LDRGIbwonSeek(SEPR.Chart, SEPR.Ibymd, SEPR.Yuhyung, SEPR.Startymd, "", SEPR.Jumin, SEPR.Sex, SEPR.Nai, SEPR.Byungsil, "", SEPR.Suname) = False Then Exit Sub
        SEPR.Ymd = Trim(dR("jinDate") & "")
        ' Each answer is "1" only for the exact text "Y" after trimming; blank, null or any other
        ' value gives "0".
        SEPR.Q1 = If(Trim(dR("tp1") & "") = "Y", "1", "0")
        SEPR.Q21 = If(Trim(dR("tp2") & "") = "Y", "1", "0")
        SEPR.Q22 = If(Trim(dR("tp3") & "") = "Y", "1", "0")
        SEPR.Q23 = If(Trim(dR("tp4") & "") = "Y", "1", "0")
        SEPR.Q24 = If(Trim(dR("tp5") & "") = "Y", "1", "0")

        SEPR.Doctor = "0"
        SEPR.Tester = Trim(dR("wdoc") & "")
        SEPR.inUser = Trim(dR("wdocid") & "")
        SEPR.encType = WSREC.Setup237

        sepTableInsert(SEPR)
    End Sub
#End Region
#Region "특정기호 &의뢰서"
    ''' <summary>
    ''' Builds one specified-code or request line for the admission and inserts it. Returns False
    ''' without writing when the admission is not found or Index is not "1", "2" or "3", and True
    ''' after the insert.
    ''' </summary>
    Private Function specifySave(ByVal dR As DataRow, ByVal Saup As String, ByVal Ym As String, ByVal Chart As String, ByVal Ibymd As String,
                                 ByVal Startymd As String, ByVal Yuhyung As String, ByVal Index As String) As Boolean
        Dim ldlR As ltcDrgListRecord = Nothing
        ldlR.Initialize()

        ldlR.Version = "090"
        ldlR.Saup = Saup
        ldlR.Chart = Chart
        ldlR.Yuhyung = Yuhyung
        ldlR.Ibymd = Ibymd
        ldlR.Startymd = Startymd
        '자료점검 
        If LDRGIbwonSeek(ldlR.Chart, ldlR.Ibymd, ldlR.Yuhyung, ldlR.Startymd, ldlR.Fibymd, ldlR.Jumin, ldlR.Sex, ldlR.Nai, ldlR.Byungsil,
                         ldlR.Jinchal, ldlR.Suname) = False Then Return False


        ldlR.Index = Index
        ' Type "08" uses the secondary institution number with "0" appended; every other type uses
        ' the main institution number of the same Saup.
        If Trim(ldlR.Yuhyung) = "08" Then
            ldlR.YoyangKiho = WKSREC(ldlR.Saup).SYoyangNo & "0"
        Else
            ldlR.YoyangKiho = WKSREC(ldlR.Saup).Yoyangno
        End If
        ldlR.Ymd = Trim(dR("jinDate") & "")

        ldlR.lineText = ""

        ' The Index sets how many answer fields are joined with "/" before the date: six for "1",
        ' five for "2", three for "3". For example, Index "3" with tp1 "A", tp2 empty, tp3 "B" and
        ' jinDate D gives "A//B/D", so an empty answer keeps its slot.
        Select Case Index
            Case "1"
                ldlR.lineText = Trim(dR("tp1") & "") & "/" & Trim(dR("tp2") & "") & "/" & Trim(dR("tp3") & "") & "/" & Trim(dR("tp4") & "") & "/" & Trim(dR("tp5") & "") & "/" & Trim(dR("tp6") & "") & "/" & ldlR.Ymd
                ldlR.Doctor = "0"
            Case "2"
                ldlR.lineText = Trim(dR("tp1") & "") & "/" & Trim(dR("tp2") & "") & "/" & Trim(dR("tp3") & "") & "/" & Trim(dR("tp4") & "") & "/" & Trim(dR("tp5") & "") & "/" & ldlR.Ymd
                ldlR.Doctor = "0"
            Case "3"
                ldlR.lineText = Trim(dR("tp1") & "") & "/" & Trim(dR("tp2") & "") & "/" & Trim(dR("tp3") & "") & "/" & ldlR.Ymd
                ldlR.Doctor = "0"
            Case Else
                Return False
        End Select


        ldlR.Tester = Trim(dR("wdoc") & "")
        ldlR.inUser = Trim(dR("wdocid") & "")
        ldlR.encType = WSREC.Setup237

        ldlTableInsert(ldlR)

        Return True
    End Function
#End Region
#Region "퇴원약조제료"
    ''' <summary>
    ''' Inserts one fixed discharge drug dispensing fee line for the visit, with fixed code
    ''' "00001000" and claim codes 03/22. Its total days come from the visit header's teChongto.
    ''' </summary>
    Private Sub tewonTalmeroInsert(ByVal msR As monthSelectRecord, ByVal jrR As jrRecord, ByRef Dup As Integer)
        Dim jyR As jyRecord = Nothing
        Dup += 1

        jyR.Initialize()

        jyR.Auto = 0
        jyR.jrAuto = jrR.Auto
        jyR.Saup = jrR.Saup
        jyR.Weibgu = jrR.Weibgu
        jyR.Chart = jrR.Chart
        jyR.Yuhyung = jrR.Yuhyung
        jyR.Jinchal = jrR.Jinchal
        jyR.Dd = Trim(jrR.Dd)
        jyR.Ymd = Trim(jrR.Ymd)
        jyR.Dup = Dup

        jyR.ysCode = "00001000"

        jyR.Myung = "퇴원약조제료"

        jyR.Wecode = "*"
        jyR.hCode = "03"
        jyR.mCode = "22"

        jyR.Ilto = 1
        jyR.Haesu = 1
        jyR.Chongto = jrR.teChongto
        jyR.Htoyak = 1

        jyR.OrderDay = jyR.Ymd
        jyR.OrderChongto = jyR.Chongto
        jyR.TewonYak = "1"

        jyR.Etc8 = jyR.Jinchal
        jyR.Etc9 = jrR.Etc10
        jyR.Etc10 = jrR.Etc11

        ' rIlto repeats the line number.
        jyR.rIlto = jyR.Dup

        jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)


        jyR = Nothing
    End Sub
#End Region
#Region "치료재료"
    ''' <summary>
    ''' Builds the visit's treatment slip from the first matching mdhBTable row, adds its order
    ''' lines through kbJyConv, then inserts the slip and an optional note. Returns False, writing
    ''' nothing, when the visit has no slip row.
    ''' </summary>
    Private Function kbConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal ktrR As kcomTreatmentRecord, ByVal jrR As jrRecord, ByRef jyDup As Integer, ByRef jcDup As Integer) As Boolean
        Dim dbT As DataTable = Nothing, SQL As String = "", kJoMemo As String = ""
        Dim kbR As kbRecord = Nothing

        SQL = " SELECT * FROM " & msR.mdhBTable & " "           ' 외래치료내역(치료 및 재료 처방)
        SQL += " WHERE treatdate = '" & Replace(ktrR.treatDate, "'", "''") & "' "
        SQL += " AND chartno1 = " & ktrR.kChart1 & " "
        SQL += " AND chartno2 = " & ktrR.kChart2 & " "
        SQL += " AND insurangb = '" & Replace(ktrR.insuranGb, "'", "''") & "' "

        dbT = MSSQL_SELECT(msCon, SQL, "")
        If dbT.Rows.Count < 1 Then dbT = Nothing : Return False

        ' Only the first row is used, even when several match.
        kJoMemo = GetStr(Trim(dbT.Rows(0)("JoMemo") & ""), 0)
        kbR.Initialize()

        kbR.jrAuto = jrR.Auto
        kbR.Saup = jrR.Saup
        kbR.Weibgu = jrR.Weibgu
        kbR.Chart = jrR.Chart
        kbR.Yuhyung = jrR.Yuhyung
        kbR.Jinchal = jrR.Jinchal
        kbR.Dd = Trim(jrR.Dd)
        kbR.Ymd = Trim(jrR.Ymd)
        kbR.Gyobu = dbT.Rows(0)("balno")
        ' Val turns a blank or non-numeric useday into 0.
        kbR.Gigan = Val(Trim(dbT.Rows(0)("useday") & ""))
        ' Starts at 0 so that kbJyConv can raise it to the longest days among the lines it writes.
        kbR.Chongto = 0

        ' Must run before kbTableInsert: it sets the slip's Chongto and numbers the lines with
        ' jyDup. Its result is not checked, so a slip with no lines is still inserted with Chongto
        ' 0.
        kbJyConv(msCon, msR, ktrR, jrR, kbR, jyDup, jcDup)

        kbTableInsert(msR.jinryoDbName, msR.kbTable, kbR)
        ' A non-blank slip memo becomes one note row of kind "2", numbered through jcDup.
        If Trim(kJoMemo) <> "" Then
            jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, jcDup, "2", "", "", kJoMemo, "", 0, False)
        End If


        dbT.Dispose() : dbT = Nothing
        Return True
    End Function

    ''' <summary>
    ''' The lines of the visit's outside prescription (mdh_prescribeout): numbered on from jyDup,
    ''' each carrying the slip's number (kbR.Gyobu); kbR.Chongto takes the longest drug days.
    ''' </summary>
    Private Function kbJyConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal ktrR As kcomTreatmentRecord, ByVal jrR As jrRecord, ByRef kbR As kbRecord,
                              ByRef jyDup As Integer, ByRef jcDup As Integer) As Boolean
        Dim jyR As jyRecord = Nothing
        Dim dbT As DataTable = kcomSelect(msCon, " SELECT * FROM " & msR.mdhPOTable & " WHERE treatdate = @p0 AND chartno1 = @p1 AND chartno2 = @p2 AND insurangb = @p3 ORDER BY sequnccnt ASC ",
                                          ktrR.treatDate, ktrR.kChart1, ktrR.kChart2, ktrR.insuranGb)
        ' No prescription lines leaves kbR.Chongto and jyDup unchanged.
        If dbT.Rows.Count < 1 Then Return False

        ' The calculator is created once per call and used late-bound for every line.
        Dim clsCalculate As Object = DllReflection("pelnodexCalculate.dll", "clsCalculate")
        For Each dR As DataRow In dbT.Rows
            If Not kcomJyRecordSetting(msCon, msR, ktrR, dR, jrR, clsCalculate, jyR) Then Continue For
            jyR.Gyobu = kbR.Gyobu
            ' The counter is raised only for rows that kcomJyRecordSetting accepts, so skipped
            ' rows leave no gaps.
            jyDup += 1
            jyR.Dup = jyDup
            jyR.mIlto = jyR.Dup
            jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
            ' Only lines with claim code 03 or 04 count toward the slip's days. For example, lines
            ' of 03 for 7 days and 04 for 14 days give Chongto 14, while a 05 line of 30 days is
            ' ignored.
            If (Trim(jyR.hCode) = "03" Or Trim(jyR.hCode) = "04") And jyR.Chongto > kbR.Chongto Then kbR.Chongto = jyR.Chongto
        Next
        Return True
    End Function

    ''' <summary>
    ''' The visit's orders (mdh_prescribe, in sequnccnt order) as jy rows numbered on from jyDup,
    ''' then the doctor's order notes (jcJyConv).
    ''' </summary>
    Private Function jyConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal ktrR As kcomTreatmentRecord, ByVal jrR As jrRecord, ByRef jyDup As Integer) As Boolean
        Dim jyR As jyRecord = Nothing
        ' Parameters go through kcomSelect as @p0–@p3; lines come in sequnccnt order, so jy
        ' numbers follow the source order.
        Dim dbT As DataTable = kcomSelect(msCon, " SELECT * FROM " & msR.mdhPTable & " WHERE treatdate = @p0 AND chartno1 = @p1 AND chartno2 = @p2 AND insurangb = @p3 ORDER BY sequnccnt ASC ",
                                          ktrR.treatDate, ktrR.kChart1, ktrR.kChart2, ktrR.insuranGb)
        Dim clsCalculate As Object = DllReflection("pelnodexCalculate.dll", "clsCalculate")
        For Each dR As DataRow In dbT.Rows
            If Not kcomJyRecordSetting(msCon, msR, ktrR, dR, jrR, clsCalculate, jyR) Then Continue For
            jyDup += 1
            jyR.Dup = jyDup
            jyR.mIlto = jyR.Dup
            jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
        Next
        ' The notes are converted even when the visit has no order lines, continuing the same
        ' jyDup numbering.
        Call jcJyConv(msCon, msR, ktrR, jrR, jyDup)
        ' True means rows were found, not that any were written; every row may still have been
        ' skipped for a blank code.
        Return dbT.Rows.Count > 0
    End Function

    ''' <summary>
    ''' One order line (maincd, unioncd, presqty, prescnt, presday, uses) as a jy row of the visit:
    ''' the code as yakSugaConvOne stores it in ys, its name and claim codes from ys/jk (a code not
    ''' in ys yet is converted first), the usage "13" + uses and the month's results of mdh_imbec
    ''' as the note. A line without a code gives False.
    ''' </summary>
    Private Function kcomJyRecordSetting(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal ktrR As kcomTreatmentRecord,
                                         ByVal dR As DataRow, ByVal jrR As jrRecord, ByVal clsCalculate As Object, ByRef jyR As jyRecord) As Boolean
        Dim wysR As wysRecord

        ' A blank main code ends the call before jyR is reset, so the caller skips the row and
        ' keeps its counter.
        If Trim(dR("maincd") & "") = "" Then Return False

        jyR.Initialize()
        jyR.Auto = 0
        jyR.jrAuto = jrR.Auto
        jyR.Saup = jrR.Saup
        jyR.Weibgu = jrR.Weibgu
        jyR.Chart = jrR.Chart
        jyR.Yuhyung = jrR.Yuhyung
        jyR.Jinchal = jrR.Jinchal
        jyR.Ymd = jrR.Ymd
        jyR.Dd = jrR.Dd
        jyR.ysCode = kcomCodeSeek(Trim(dR("maincd") & ""))
        jyR.yCode = Trim(dR("unioncd") & "")

        ' Quantity, count and days default to 1 unless the source value is numeric.
        jyR.Ilto = 1 : If IsNumeric(dR("presqty")) Then jyR.Ilto = dR("presqty")
        jyR.Haesu = 1 : If IsNumeric(dR("prescnt")) Then jyR.Haesu = dR("prescnt")
        jyR.Chongto = 1 : If IsNumeric(dR("presday")) Then jyR.Chongto = dR("presday")
        ' The per-dose amount is quantity divided by count; for example, presqty 3 and prescnt 3
        ' give 1. A count of 0 or less leaves the value set by Initialize.
        If jyR.Haesu > 0 Then jyR.Htoyak = jyR.Ilto / jyR.Haesu
        ' A blank usage leaves Yongbup as set by Initialize; otherwise "13" is put in front of the
        ' source usage code.
        If Trim(dR("uses") & "") <> "" Then jyR.Yongbup = "13" & Trim(dR("uses") & "")

        ' The lookup uses the converted code with the visit's date and type. A blank hCode is
        ' taken as "not found".
        wysR = clsCalculate.ysReadFromCode(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, "")
        ' A code not in ys yet is converted from bs_prescribe first and read again.
        If Trim(wysR.hCode) = "" Then
            yakSugaConvOne(msCon, Trim(dR("maincd") & ""), "")
            ' If the code is still missing after conversion, the name and claim codes stay blank
            ' and the line is still returned as True.
            wysR = clsCalculate.ysReadFromCode(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, "")
        End If
        jyR.Myung = wysR.korMyung
        jyR.hCode = wysR.hCode
        jyR.mCode = wysR.mCode
        jyR.Gu = wysR.Gu
        ' An inpatient line keeps its exception code when it is a number, otherwise "*".
        If Trim(jrR.Weibgu) = "1" Then jyR.Wecode = IIf(IsNumeric(Trim(wysR.Yewe)), Trim(wysR.Yewe), "*")

        ' The test date, order day and ordered days mirror the visit date and the line's own days.
        jyR.Gumsaymd = jyR.Ymd
        jyR.gsChk = "0"
        jyR.Giwang = "0"
        jyR.Simya = "0"
        jyR.OrderDay = jyR.Ymd
        jyR.OrderChongto = jyR.Chongto
        jyR.Etc8 = jrR.Jinchal
        jyR.Etc9 = jrR.Etc10
        jyR.Etc10 = jrR.Etc11
        ' The test results that mdh_imbec holds for the code in this month.
        jyR.Chamgo = kcomImBecSeek(msCon, msR, ktrR.kChart1, ktrR.kChart2, jyR.yCode)
        Return True
    End Function
#End Region
#Region "간호기록"

    ''' <summary>
    ''' Inserts one nurse note from a REC_NURSES row. A blank actions text is skipped before nsDup
    ''' is raised, so numbering stays gap-free.
    ''' </summary>
    Private Sub nsConvFromDr(ByVal dR As DataRow, ByVal ktrR As kcomTreatmentRecord, ByVal jrR As jrRecord, ByVal Nurse As String, ByRef nsDup As Integer)
        Dim nsR As nsRecord = Nothing
        Dim Neyong As String = ""

        Neyong = Trim(dR("actions") & "")
        If Trim(Neyong) = "" Then Exit Sub

        nsDup += 1

        nsR.Initialize()

        nsR.Shift = "D"
        nsR.Auto = 0
        nsR.Saup = jrR.Saup
        nsR.Chart = jrR.Chart
        nsR.Ibymd = ktrR.FIbymd
        nsR.Ymd = ktrR.treatDate
        nsR.Dup = nsDup
        ' Colons are removed from the time, so "09:30" becomes "0930".
        nsR.Time = Replace(Trim(dR("time") & ""), ":", "")
        nsR.Teymd = ""
        nsR.Yuhyung = ""
        nsR.bsCode = ""
        nsR.Jinchal = ""
        nsR.Suname = ""
        nsR.Jumin = ""
        nsR.Nurse = Nurse
        nsR.Weymd = ""
        nsR.Neyong1 = ""
        nsR.Neyong2 = SqlStr(Neyong, 0)
        nsR.Username = Trim(dR("signid") & "")
        nsR.ntpsAuto = 0
        nsR.Etc1 = ""
        nsR.Etc2 = ""
        nsR.Etc3 = ""
        nsR.Etc4 = ""
        nsR.Etc5 = ""
        nsR.NeyongRTF1 = ""
        nsR.NeyongRTF2 = ""
        nsR.inDate = ""
        nsR.upDate = ""
        nsR.dcDate = ""
        nsR.upUser = ""
        nsR.dcUser = ""
        nsR.inSign = ""
        nsR.upSign = ""
        nsR.dcSign = ""
        nsR.inCert = ""
        nsR.upCert = ""
        nsR.dcCert = ""
        nsR.Etc6 = ""
        nsR.Etc7 = ""
        nsR.Etc8 = ""
        nsR.Etc9 = ""
        nsR.Etc10 = ""
        ' The name, type and department cleared above are replaced here with the visit header's
        ' values before the insert.
        nsR.Suname = jrR.Suname
        nsR.Yuhyung = jrR.Yuhyung
        nsR.Jinchal = jrR.Jinchal
        nsTableInsert(nsR)
    End Sub

    ''' <summary>
    ''' Converts all nurse notes of the visit date for the patient, in time order. nsDup starts at 0
    ''' on each call, so numbers restart for every visit date.
    ''' </summary>
    Private Sub nsConvOne(ByVal msCon As SqlConnection, ByVal ktrR As kcomTreatmentRecord, ByVal jrR As jrRecord)
        Dim dbT As DataTable
        Dim SQL As String, Nurse As String
        Dim nsDup As Integer = 0


        SQL = " SELECT * FROM REC_NURSES "
        SQL += " WHERE treatdate = '" & Replace(ktrR.treatDate, "'", "''") & "' "
        SQL += " AND chno1 = " & ktrR.kChart1 & " "
        SQL += " AND chno2 = " & ktrR.kChart2 & " "
        SQL += " ORDER BY time ASC "
        dbT = MSSQL_SELECT(msCon, SQL, "")
        ' With no notes nothing is written and the table is released at once.
        If dbT.Rows.Count < 1 Then dbT.Dispose() : dbT = Nothing : Exit Sub

        For Each dR As DataRow In dbT.Rows
            Nurse = Trim(dR("sign") & "")
            nsConvFromDr(dR, ktrR, jrR, Nurse, nsDup)
        Next
        dbT.Dispose()
        dbT = Nothing
    End Sub

#End Region
#Region "활력증후(ip_vital,ip_hyuldang)"
    ''' <summary>
    ''' Converts the visit date's vital sign rows and then its blood sugar rows. Both go to the same
    ''' vital sign table through separate builders, each set in chkdatetime order.
    ''' </summary>
    Private Sub vsConvOne(ByVal msCon As SqlConnection, ByVal ktrR As kcomTreatmentRecord, ByVal jrR As jrRecord)
        Dim dbT As DataTable
        Dim SQL As String, Nurse As String

        SQL = " SELECT * FROM ip_vital "
        SQL += " WHERE chkdate = '" & Replace(ktrR.treatDate, "'", "''") & "' "
        SQL += " AND chno1 = " & ktrR.kChart1 & " "
        SQL += " AND chno2 = " & ktrR.kChart2 & " "
        SQL += " ORDER BY chkdatetime ASC "
        dbT = MSSQL_SELECT(msCon, SQL, "")
        If dbT.Rows.Count > 0 Then
            For Each dR As DataRow In dbT.Rows
                Nurse = Trim(dR("sign") & "")
                vsConvFromDr(dR, ktrR, jrR, Nurse)
            Next
        End If
        dbT.Dispose()
        dbT = Nothing

        ''혈당 
        SQL = " SELECT * FROM ip_hyuldang "
        SQL += " WHERE chkdate = '" & Replace(ktrR.treatDate, "'", "''") & "' "
        SQL += " AND chno1 = " & ktrR.kChart1 & " "
        SQL += " AND chno2 = " & ktrR.kChart2 & " "
        SQL += " ORDER BY chkdatetime ASC "
        dbT = MSSQL_SELECT(msCon, SQL, "")
        If dbT.Rows.Count > 0 Then
            For Each dR As DataRow In dbT.Rows
                Nurse = Trim(dR("sign") & "")
                bstConvFromDr(dR, ktrR, jrR, Nurse)
            Next
        End If
        dbT.Dispose()
        dbT = Nothing
    End Sub


    ''' <summary>
    ''' Inserts one vital sign record: blood pressure (hyulb, hyula), temperature, pulse,
    ''' respiration and weight, each passed through SqlStr. The shift is fixed to "D".
    ''' </summary>
    Private Sub vsConvFromDr(ByVal dR As DataRow, ByVal ktrR As kcomTreatmentRecord, ByVal jrR As jrRecord, ByVal Nurse As String)
        Dim vsR As vsRecord = Nothing

        vsR.Initialize()

        vsR.Auto = 0
        vsR.Saup = jrR.Saup
        vsR.Chart = jrR.Chart
        vsR.Ibymd = ktrR.FIbymd
        vsR.Ymd = ktrR.treatDate
        ' The time is characters 9 to 12 after colons are removed. For a value shaped
        ' "YYYYMMDDhh:mm…" this gives "hhmm"; a shorter value gives a shorter or empty time.
        vsR.Time = Mid(Replace(Trim(dR("chkdatetime") & ""), ":", ""), 9, 4)
        vsR.Nurse = Nurse
        vsR.Hulap1 = SqlStr(Trim(dR("hyulb") & ""), 0)
        vsR.Hulap2 = SqlStr(Trim(dR("hyula") & ""), 0)
        vsR.Cheon = SqlStr(Trim(dR("t") & ""), 0)
        vsR.Maekbak = SqlStr(Trim(dR("p") & ""), 0)
        vsR.Hohup = SqlStr(Trim(dR("r") & ""), 0)
        vsR.Weight = SqlStr(Trim(dR("weight") & ""), 0)
        vsR.Username = ""
        vsR.Shift = "D"
        vsR.Suname = jrR.Suname
        vsR.Yuhyung = jrR.Yuhyung
        vsR.Jinchal = jrR.Jinchal
        vsR.inDate = ""
        vsTableInsert(vsR)
    End Sub
#End Region
#Region "활력증후(혈당)"
    ''' <summary>
    ''' Inserts one blood sugar reading as a vital sign record. Only the Blood field is filled, and
    ''' the sugar text is stored trimmed, without SqlStr.
    ''' </summary>
    Private Sub bstConvFromDr(ByVal dR As DataRow, ByVal ktrR As kcomTreatmentRecord, ByVal jrR As jrRecord, ByVal Nurse As String)
        Dim vsR As vsRecord = Nothing

        vsR.Initialize()

        vsR.Auto = 0
        vsR.Saup = jrR.Saup
        vsR.Chart = jrR.Chart
        vsR.Ibymd = ktrR.FIbymd
        vsR.Ymd = ktrR.treatDate
        vsR.Time = Mid(Replace(Trim(dR("chkdatetime") & ""), ":", ""), 9, 4)
        vsR.Nurse = Nurse
        vsR.Blood = Trim(dR("sugar") & "")
        vsR.Username = ""
        vsR.Shift = "D"
        vsR.Suname = jrR.Suname
        vsR.Yuhyung = jrR.Yuhyung
        vsR.Jinchal = jrR.Jinchal
        vsR.inDate = ""
        vsTableInsert(vsR)
    End Sub
#End Region
#Region "it seek"
    ''' <summary>
    ''' Looks up the patient's name, type and department for an admission on a given date through
    ''' ByRef outputs. When nothing matches, all three are set to empty.
    ''' </summary>
    Private Sub itDataSeek(ByVal Chart As String, ByVal Ibymd As String, ByVal Ymd As String, ByRef Suname As String, ByRef Yuhyung As String, ByRef Jinchal As String)
        Dim SQL As String = "", dbT As DataTable = Nothing

        SQL = " SELECT * FROM it, ich "
        SQL += " WHERE it_auto = ch_itauto "
        SQL += " AND it_chart = '" & Replace(Chart, "'", "''") & "' "
        SQL += " AND it_ibymd = '" & Replace(Ibymd, "'", "''") & "' "
        ' A coverage period matches when it starts on or before Ymd and has no end date or ends on
        ' or after it. The dates are compared as text.
        SQL += " AND ch_startymd <= '" & Replace(Ymd, "'", "''") & "' "
        SQL += " AND ( ch_endymd = '' OR ( ch_endymd <> '' AND ch_endymd >= '" & Replace(Ymd, "'", "''") & "' ) ) "
        SQL += " AND ch_jabo < '1' "
        ' With several matching periods, the one with the latest start date is used.
        SQL += " ORDER BY ch_startymd DESC "
        dbT = My_SELECT(myCon, SQL, WSREC.DBDir)
        If dbT.Rows.Count < 1 Then Suname = "" : Yuhyung = "" : Jinchal = "" : dbT = Nothing : Exit Sub

        Suname = Trim(dbT.Rows(0)("it_suname") & "")
        Yuhyung = Trim(dbT.Rows(0)("ch_yuhyung") & "")
        Jinchal = Trim(dbT.Rows(0)("it_jinchal") & "")


        dbT = Nothing
    End Sub
#End Region

End Class
