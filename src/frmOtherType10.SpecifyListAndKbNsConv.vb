' Converts one month of rows from a SQL Server source (the mdh_* tables, REC_NURSES) into this
' program's own records, as part of frmOtherType10. specifyLIstConv drives the main path: for each
' row it finds the admission date with kcomIbwonSeek, the stay start date with chStartymdSeek,
' then hands off to pneSave or SEPSave before 201911, or to specifySave from 201911 on. kbConv and
' nsConvOne each handle one visit and share ByRef sequence counters with their caller, so row
' numbers keep rising across calls. chStartymdSeek reads through the form-level myCon, not the
' msCon passed to the others.
Imports System.Data.SqlClient
Imports pelnodexModCommon.modCommon
Imports pelnodexCalculateStructure.clsCalculateStructure

Partial Public Class frmOtherType10
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Returns False when the month has no mdh_pyungga rows; otherwise passes each row to
    ''' ltcDRGSave090 in chart-number order and returns True, whatever each save does.
    ''' </summary>
    Private Function LDRGListConv090(msCon As SqlConnection, Saup As String, Ym As String) As Boolean

        Dim mR As DataTable = Nothing
        Dim SQL As String

        SQL = " SELECT * FROM mdh_pyungga  "
        ' Ym is matched as text against chyymm, so it must use the same yyyymm form; doubling
        ' quotes keeps the literal intact.
        SQL += " WHERE chyymm = '" & Replace(Ym, "'", "''") & "' "
        SQL += " ORDER BY chartno1 ASC, chartno2 ASC "
        mR = MSSQL_SELECT(msCon, SQL, "")
        If mR.Rows.Count < 1 Then
            mR.Dispose()
            mR = Nothing
            Return False
        End If

        For Each dR As DataRow In mR.Rows

            ltcDRGSave090(dR, Saup, Ym)

        Next

        mR.Dispose()
        mR = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Returns the admission date for one chart and sequence, and passes the admission type back
    ''' through ipGubun; only the first matching mdh_ipwon row is used.
    ''' </summary>
    Private Function kcomIbwonSeek(msCon As SqlConnection, kChart1 As Long, kChart2 As Long, chartNOSeq As Integer, Optional ByRef ipGubun As String = "") As String

        Dim mR As DataTable = Nothing
        Dim SQL As String

        SQL = " SELECT ip_inday, ip_gubun FROM mdh_ipwon "
        SQL += " WHERE ip_chno1 = " & kChart1 & " "
        SQL += " AND ip_chno2 = " & kChart2 & " "
        SQL += " AND ip_chnoseq = " & chartNOSeq & " "

        mR = MSSQL_SELECT(msCon, SQL, "")
        ' With no mdh_ipwon row, ipGubun is cleared so a caller reusing the variable never keeps
        ' the last chart's type, and the date comes from mdh_ipchung instead.
        If mR.Rows.Count < 1 Then
            ipGubun = ""
            kcomIbwonSeek = kcomIpChungSeek(msCon, "mdh_ipchung", kChart1, kChart2, chartNOSeq)
        Else
            ' A row with a blank ip_inday still falls back to mdh_ipchung for the date, but its
            ' ip_gubun is still returned below.
            If Trim(mR.Rows(0)("ip_inday") & "") = "" Then
                kcomIbwonSeek = kcomIpChungSeek(msCon, "mdh_ipchung", kChart1, kChart2, chartNOSeq)
            Else
                kcomIbwonSeek = Trim(mR.Rows(0)("ip_inday") & "")
            End If
            ipGubun = Trim(mR.Rows(0)("ip_gubun") & "")
        End If

        mR.Dispose()
        mR = Nothing

    End Function

    ''' <summary>
    ''' Returns the earliest ch_startymd in month Ym for this chart, admission date and type among
    ''' ich rows with ch_etc4 = '3', or "" when none match.
    ''' </summary>
    Private Function chStartymdSeek(Chart As String, Ibymd As String, Yuhyung As String, Ym As String) As String

        Dim mR As DataTable = Nothing
        Dim SQL As String

        SQL = " SELECT ch_startymd  FROM ich "
        SQL += " WHERE ch_chart = '" & Replace(Chart, "'", "''") & "' "
        SQL += " AND ch_ibymd = '" & Replace(Ibymd, "'", "''") & "' "
        SQL += " AND ch_yuhyung = '" & Replace(Yuhyung, "'", "''") & "' "
        ' Only the first six characters are compared, so a start date of "20191105" matches Ym
        ' "201911".
        SQL += " AND LEFT(ch_startymd, 6) = '" & Replace(Ym, "'", "''") & "' "
        SQL += " AND ch_etc4 = '3' "
        SQL += " ORDER BY ch_startymd ASC "
        mR = My_SELECT(myCon, SQL, WSREC.DBDir)

        If mR.Rows.Count < 1 Then
            chStartymdSeek = ""
        Else
            chStartymdSeek = Trim(mR.Rows(0)("ch_startymd") & "")
        End If

        mR.Dispose()
        mR = Nothing

    End Function


    ''' <summary>
    ''' Returns False when mdh_pyungjg has no rows for the month; otherwise converts every row and
    ''' returns True.
    ''' </summary>
    Private Function specifyLIstConv(msCon As SqlConnection, Saup As String, Ym As String) As Boolean

        Dim mR As DataTable = Nothing
        Dim SQL As String
        Dim Chart1 As Integer, Chart2 As Integer, ChartSeq As Integer
        Dim nChart As String

        Dim nYuhyung As String, nIbymd As String, nStartymd As String
        Dim nInsurangb As String, nIpGubun As String = ""

        Dim nChktype As String


        SQL = " SELECT * FROM mdh_pyungjg  "
        SQL += " WHERE chyymm = '" & Replace(Ym, "'", "''") & "' "

        mR = MSSQL_SELECT(msCon, SQL, "")

        If mR.Rows.Count < 1 Then
            mR.Dispose()
            mR = Nothing
            Return False
        End If

        For Each dR As DataRow In mR.Rows

            Chart1 = dR("chartno1")
            Chart2 = dR("chartno2")
            ChartSeq = dR("chartNOSeq")
            nChktype = Trim(dR("chktype") & "")
            nInsurangb = Trim(dR("Insurangb") & "")

            nChart = kcomChartMake(Chart1, Chart2)

            ' nIpGubun is overwritten on every call, so a blank result means this chart had no
            ' mdh_ipwon row or no type, and the row's own Insurangb is kept.
            nIbymd = kcomIbwonSeek(msCon, Chart1, Chart2, ChartSeq, nIpGubun)
            If Trim(nIpGubun) <> "" Then nInsurangb = nIpGubun

            nYuhyung = kcomYuhyungSeek(nInsurangb, "", "", "")
            nStartymd = chStartymdSeek(nChart, nIbymd, nYuhyung, Ym)

            ' A text comparison works here because both sides are yyyymm: "201910" < "201911"
            ' picks the pne/sep path, while "201911" and later go to specifySave.
            If Trim(Ym) < "201911" Then         'pne & sep

                Select Case Trim(nChktype)

                    Case "1"        'pne

                        pneSave(dR, Saup, Ym, nChart, nIbymd, nStartymd, nYuhyung)

                    ' Rows whose chktype is neither "1" nor "2" are skipped on this path.
                    Case "2"        'sep

                        SEPSave(dR, Saup, Ym, nChart, nIbymd, nStartymd, nYuhyung)

                End Select
            Else
                specifySave(dR, Saup, Ym, nChart, nIbymd, nStartymd, nYuhyung, nChktype)
            End If

        Next

        mR.Dispose()
        mR = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Builds and inserts one pne record, but only when LDRGIbwonSeek returns True; otherwise
    ''' nothing is written.
    ''' </summary>
    Private Sub pneSave(dR As DataRow, Saup As String, Ym As String, Chart As String, Ibymd As String, Startymd As String, Yuhyung As String)

        Dim pneR As pneRecord

        pneR = New pneRecord
        pneR.Initialize()

        pneR.Auto = 0
        pneR.Chart = Chart
        pneR.Yuhyung = Yuhyung
        pneR.Ibymd = Ibymd
        pneR.Startymd = Startymd

        If LDRGIbwonSeek(pneR.Chart, pneR.Ibymd, pneR.Yuhyung, pneR.Startymd, "", pneR.Jumin, pneR.Sex, pneR.Nai, pneR.Byungsil, "", pneR.Suname) = True Then

            pneR.Ymd = Trim(dR("jinDate") & "")
            ' Each tp column becomes "1" only when it is exactly "Y" after trimming; blank, null
            ' or any other value gives "0".
            pneR.Q1 = If(Trim(dR("tp1") & "") = "Y", "1", "0")
            pneR.Q2 = If(Trim(dR("tp2") & "") = "Y", "1", "0")
            pneR.Q3 = If(Trim(dR("tp3") & "") = "Y", "1", "0")
            pneR.Q4 = If(Trim(dR("tp4") & "") = "Y", "1", "0")
            pneR.Q5 = If(Trim(dR("tp5") & "") = "Y", "1", "0")
            pneR.Q6 = If(Trim(dR("tp6") & "") = "Y", "1", "0")
            pneR.Doctor = "0"
            pneR.Tester = Trim(dR("wdoc") & "")
            pneR.inUser = Trim(dR("wdocid") & "")
            pneR.encType = WSREC.Setup237

            pneTableInsert(pneR)

        End If

    End Sub

    ''' <summary>
    ''' Same flow as pneSave, but the five tp columns map to Q1 and Q21 to Q24, and tp6 is not used.
    ''' </summary>
    Private Sub SEPSave(dR As DataRow, Saup As String, Ym As String, Chart As String, Ibymd As String, Startymd As String, Yuhyung As String)

        Dim sepR As sepRecord

        sepR = New sepRecord

        sepR.Chart = Chart
        sepR.Yuhyung = Yuhyung
        sepR.Ibymd = Ibymd
        sepR.Startymd = Startymd

        If LDRGIbwonSeek(sepR.Chart, sepR.Ibymd, sepR.Yuhyung, sepR.Startymd, "", sepR.Jumin, sepR.Sex, sepR.Nai, sepR.Byungsil, "", sepR.Suname) = True Then

            sepR.Ymd = Trim(dR("jinDate") & "")
            sepR.Q1 = If(Trim(dR("tp1") & "") = "Y", "1", "0")
            sepR.Q21 = If(Trim(dR("tp2") & "") = "Y", "1", "0")
            sepR.Q22 = If(Trim(dR("tp3") & "") = "Y", "1", "0")
            sepR.Q23 = If(Trim(dR("tp4") & "") = "Y", "1", "0")
            sepR.Q24 = If(Trim(dR("tp5") & "") = "Y", "1", "0")
            sepR.Doctor = "0"
            sepR.Tester = Trim(dR("wdoc") & "")
            sepR.inUser = Trim(dR("wdocid") & "")
            sepR.encType = WSREC.Setup237

            sepTableInsert(sepR)

        End If

    End Sub

    ''' <summary>
    ''' Returns False, and writes nothing, when LDRGIbwonSeek fails or Index is not 1, 2 or 3;
    ''' otherwise inserts one ltcDrgListRecord and returns True.
    ''' </summary>
    Private Function specifySave(dR As DataRow, Saup As String, Ym As String, Chart As String, Ibymd As String, Startymd As String, Yuhyung As String, Index As String) As Boolean

        Dim ldlR As ltcDrgListRecord

        ldlR = New ltcDrgListRecord
        ldlR.Initialize()

        ldlR.Version = "090"
        ldlR.Saup = Saup
        ldlR.Chart = Chart
        ldlR.Yuhyung = Yuhyung
        ldlR.Ibymd = Ibymd
        ldlR.Startymd = Startymd

        ' Unlike pneSave and SEPSave, this call also passes Fibymd and Jinchal from the record.
        If LDRGIbwonSeek(ldlR.Chart, ldlR.Ibymd, ldlR.Yuhyung, ldlR.Startymd, ldlR.Fibymd, ldlR.Jumin, ldlR.Sex, ldlR.Nai, ldlR.Byungsil, ldlR.Jinchal, ldlR.Suname) = False Then
            Return False
        End If

        ldlR.Index = Index
        ' Type "08" takes the site's SYoyangNo with "0" appended; every other type takes Yoyangno.
        If Trim(ldlR.Yuhyung) = "08" Then
            ldlR.YoyangKiho = WKSREC(ldlR.Saup).SYoyangNo & "0"
        Else
            ldlR.YoyangKiho = WKSREC(ldlR.Saup).Yoyangno
        End If

        ldlR.Ymd = Trim(dR("jinDate") & "")
        ldlR.lineText = ""

        ' Index 1 joins six tp values, 2 joins five and 3 joins three, each with "/", then adds
        ' the date; for example, index 3 with Y, N, Y and 20191105 gives "Y/N/Y/20191105".
        Select Case Index

            Case 1
                ldlR.lineText = Trim(dR("tp1") & "") & "/" & Trim(dR("tp2") & "") & "/" & Trim(dR("tp3") & "") & "/" & Trim(dR("tp4") & "") & "/" & Trim(dR("tp5") & "") & "/" & Trim(dR("tp6") & "") & "/" & ldlR.Ymd
                ldlR.Doctor = "0"
            Case 2
                ldlR.lineText = Trim(dR("tp1") & "") & "/" & Trim(dR("tp2") & "") & "/" & Trim(dR("tp3") & "") & "/" & Trim(dR("tp4") & "") & "/" & Trim(dR("tp5") & "") & "/" & ldlR.Ymd
                ldlR.Doctor = "0"
            Case 3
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


    ''' <summary>
    ''' Adds one fixed discharge-medicine fee order line to the visit's jy table; its total comes
    ''' from jrR.teChongto.
    ''' </summary>
    Private Sub tewonTalmeroInsert(msR As monthSelectRecord, jrR As jrRecord, ByRef Dup As Integer)

        Dim jyR As jyRecord

        jyR = New jyRecord

        ' Dup goes up before it is used, so a caller starting at 0 gets row 1, and the caller's
        ' counter keeps the next free number.
        Dup = Dup + 1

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
        ' rIlto takes the same sequence number as Dup.
        jyR.rIlto = jyR.Dup

        jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)

        jyR = Nothing


    End Sub

    ''' <summary>
    ''' Returns False when the source table has no row for this visit's date, chart and insurance
    ''' type; otherwise inserts one kb record from the first matching row, plus its memo, and
    ''' returns True.
    ''' </summary>
    Private Function kbConv(msCon As SqlConnection, msR As monthSelectRecord, ktrR As kcomTreatmentRecord, jrR As jrRecord, ByRef jyDup As Integer, ByRef jcDup As Integer) As Boolean

        Dim mR As DataTable
        Dim SQL As String, JoMemo As String
        Dim kbR As kbRecord

        kbR = New kbRecord

        SQL = " SELECT * FROM " & msR.mdhBTable & " "
        SQL += " WHERE treatdate = '" & Replace(ktrR.treatDate, "'", "''") & "' "
        SQL += " AND chartno1 = " & ktrR.kChart1 & " "
        SQL += " AND chartno2 = " & ktrR.kChart2 & " "
        SQL += " AND insurangb = '" & Replace(ktrR.insuranGb, "'", "''") & "' "
        mR = MSSQL_SELECT(msCon, SQL, "")

        If mR.Rows.Count < 1 Then
            mR = Nothing
            Return False
        End If

        ' The memo is read from the first row only; any other matching rows are not used.
        JoMemo = GetStr(Trim(mR.Rows(0)("JoMemo") & ""), 0)

        kbR.Initialize()

        kbR.jrAuto = jrR.Auto
        kbR.Saup = jrR.Saup
        kbR.Weibgu = jrR.Weibgu
        kbR.Chart = jrR.Chart
        kbR.Yuhyung = jrR.Yuhyung
        kbR.Jinchal = jrR.Jinchal
        kbR.Dd = Trim(jrR.Dd)
        kbR.Ymd = Trim(jrR.Ymd)

        kbR.Gyobu = mR.Rows(0)("balno")
        ' Val turns a blank or non-numeric useday into 0.
        kbR.Gigan = Val(Trim(mR.Rows(0)("useday") & ""))
        kbR.Chongto = 0

        ' This must run before kbTableInsert: Chongto is set to 0 just above and is only filled in
        ' by the prescription pass.
        kbJyConv(msCon, msR, ktrR, jrR, kbR, jyDup, jcDup)

        kbTableInsert(msR.jinryoDbName, msR.kbTable, kbR)

        ' A non-blank memo adds one jc row through jcInsertOne with the shared jcDup counter,
        ' after the kb row.
        If Trim(JoMemo) <> "" Then
            jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, jcDup, "2", "", "", JoMemo, "", 0, False)
        End If

        mR.Dispose()
        mR = Nothing

        Return True

    End Function

    ''' <summary>
    ''' The prescriptions handed out with issue kbR.Gyobu (mdh_prescribeout) become jy rows that
    ''' carry the issue number; kbR.Chongto takes their most days. jyDup goes on from the visit's
    ''' own orders.
    ''' </summary>
    Private Sub kbJyConv(msCon As SqlConnection, msR As monthSelectRecord, ktrR As kcomTreatmentRecord, jrR As jrRecord,
                         ByRef kbR As kbRecord, ByRef jyDup As Integer, ByRef jcDup As Integer)
        prescribeJyConv(msCon, msR, msR.mdhPOTable, ktrR, jrR, kbR.Gyobu, jyDup, kbR.Chongto)
    End Sub

    ''' <summary>
    ''' Makes one nursing note from a REC_NURSES row; a row with blank actions is skipped before
    ''' nsDup goes up, so the numbers stay gapless.
    ''' </summary>
    Private Sub nsConvFromDr(dR As DataRow, ktrR As kcomTreatmentRecord, jrR As jrRecord, Nurse As String, ByRef nsDup As Integer)

        Dim nsR As nsRecord
        Dim Neyong As String

        nsR = New nsRecord

        Neyong = ""

        Neyong = Trim(dR("actions") & "")

        If Trim(Neyong) = "" Then Exit Sub

        nsDup = nsDup + 1

        nsR.Initialize()

        nsR.Shift = "D"
        nsR.Auto = 0

        nsR.Saup = jrR.Saup
        nsR.Chart = jrR.Chart
        nsR.Ibymd = ktrR.FIbymd
        nsR.Ymd = ktrR.treatDate
        nsR.Dup = nsDup
        ' Colons are removed from the time, so "09:30" is stored as "0930".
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

        ' Suname, Yuhyung and Jinchal were blanked above and are set here from the visit record.
        nsR.Suname = jrR.Suname
        nsR.Yuhyung = jrR.Yuhyung
        nsR.Jinchal = jrR.Jinchal

        nsTableInsert(nsR)

    End Sub

    ''' <summary>
    ''' Converts all nursing notes for one visit date and chart.
    ''' </summary>
    Private Sub nsConvOne(msCon As SqlConnection, ktrR As kcomTreatmentRecord, jrR As jrRecord)

        ' RecDup starts at 0 on each call, so note numbering starts again for every visit.
        Dim mR As DataTable, SQL As String, Nurse As String, RecDup As Integer = 0

        SQL = " SELECT * FROM REC_NURSES "
        SQL += " WHERE treatdate = '" & Replace(ktrR.treatDate, "'", "''") & "' "
        SQL += " AND chno1 = " & ktrR.kChart1 & " "
        SQL += " AND chno2 = " & ktrR.kChart2 & " "
        ' Ordering by time makes the Dup numbers follow the order in which the notes were written.
        SQL += " ORDER BY time ASC "
        mR = MSSQL_SELECT(msCon, SQL, "")

        If mR.Rows.Count < 1 Then

            mR.Dispose()
            mR = Nothing
            Exit Sub

        End If

        For Each SMDR As DataRow In mR.Rows

            Nurse = Trim(SMDR("sign") & "")

            nsConvFromDr(SMDR, ktrR, jrR, Nurse, RecDup)

        Next

        mR.Dispose()
        mR = Nothing

    End Sub

End Class
