Partial Public Class frmOtherType11
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "  K COM 변환관련 함수들 "

    Private Function kcomNhicSeek(msCon As SqlClient.SqlConnection, kChart1 As Integer, kChart2 As Integer, treatDate As String, msgType As String, colunmName As String) As String
        Dim Rtn As String = ""

        Dim sql As String = " SELECT " & colunmName & " FROM nhic_msg "
        sql &= " WHERE treatdate = '" & Replace(treatDate, "'", "''") & "' "
        sql &= " AND chartno1 = " & kChart1 & " "
        sql &= " AND chartno2 = " & kChart2 & " "
        sql &= " AND msgtype = '" & Replace(msgType, "'", "''") & "' "
        Dim dTable As DataTable = MSSQL_SELECT(msCon, sql, "")

        If dTable.Rows.Count > 0 Then
            ' Only col05 and col10 are read back; any other column name returns "" even when a row
            ' exists. Only the first row counts.
            Select Case Trim(colunmName)
                Case "col05"
                    Rtn = Trim(dTable.Rows(0)("col05") & "")
                Case "col10"
                    Rtn = Trim(dTable.Rows(0)("col10") & "")
            End Select
        End If

        dTable.Dispose()
        dTable = Nothing

        Return Rtn
    End Function

    Private Function jinryoConvStart(msCon As SqlClient.SqlConnection, msR As monthSelectRecord, Weibgu As String, Optional oHanbang As Boolean = False) As Boolean

        Return True
    End Function

    Private Function jcConv(msCon As SqlClient.SqlConnection, msR As monthSelectRecord, ktrR As kcomTreatmentRecord, jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord, ByRef Dup As Integer,
                            Optional oHanbang As Boolean = False) As Boolean
        Dim Rtn As Boolean
        Dim Chamgo As String

        Dim jcR As New pelnodexCalculateStructure.clsCalculateStructure.jcRecord

        ' A blank claim memo returns False without touching Dup, so the caller's numbering has no
        ' gap.
        If Trim(ktrR.claimMemo) = "" Then Return False
        Chamgo = GetStr(ktrR.claimMemo, 0)

        ' Dup is ByRef and is raised before the insert, so successive calls keep numbering the
        ' same treatment.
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

        jcTableInsert(msR.jinryoDbName, msR.jcTable, jcR)

        Rtn = True

        Return Rtn
    End Function

    Private Function jsConv(msCon As SqlClient.SqlConnection, msR As monthSelectRecord, ktrR As kcomTreatmentRecord, jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord,
                            Optional oHanbang As Boolean = False) As Boolean
        Dim Rtn As Boolean
        Dim dTable As DataTable
        Dim sql As String
        Dim Dis As String
        Dim jsR As New pelnodexCalculateStructure.clsCalculateStructure.jsRecord
        ' Diagnosis numbering restarts at 1 on every call and follows the sequnccnt order of the
        ' query.
        Dim Dup As Integer = 0

        sql = " SELECT * FROM " & msR.mdhDTable & " "
        sql &= " WHERE treatdate = '" & Replace(ktrR.treatDate, "'", "''") & "' "
        sql &= " AND chartno1 = " & ktrR.kChart1 & " "
        sql &= " AND chartno2 = " & ktrR.kChart2 & " "
        sql &= " AND insurangb = '" & Replace(ktrR.insuranGb, "'", "''") & "' "
        sql &= " ORDER BY sequnccnt ASC "
        dTable = MSSQL_SELECT(msCon, sql, "")

        ' Returns False when the treatment has no diagnosis rows, and nothing is inserted.
        If dTable.Rows.Count < 1 Then
            dTable = Nothing
            Return False
        End If

        For Each dRow As DataRow In dTable.Rows
            Dis = Trim(dRow("disname") & "")

            Dup += 1
            ' jsR is reused for every row, so Initialize must run first to clear the previous
            ' row's values.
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

            ' Dots are stripped from the code, and discd2 is used only when discd is blank.
            jsR.skCode = Replace(Trim(dRow("discd") & ""), ".", "")
            If Trim(jsR.skCode) = "" Then jsR.skCode = Replace(Trim(dRow("discd2") & ""), ".", "")
            jsR.Symd = jsR.Ymd

            ' The first two characters of disname go to Kwamok and the rest to Etc4, e.g. "XYabc"
            ' gives "XY" and "abc". A blank disname takes the Kwamok of the treatment.
            jsR.Kwamok = Strings.Left(Dis, 2)
            If Trim(jsR.Kwamok) = "" Then jsR.Kwamok = jrR.Kwamok

            jsR.Sanghae = ""
            jsR.SpecialCode = Trim(dRow("SpecialMark") & "")
            jsR.Result = "1"
            jsR.Username = ""

            jsR.Part = ""
            jsR.Js1 = ""
            jsR.Js2 = ""
            jsR.Js3 = ""
            jsR.docKind = jrR.Etc10
            jsR.docMeonheo = jrR.Etc11
            jsR.Etc4 = Mid(Dis, 3)

            jsTableInsert(msR.jinryoDbName, msR.jsTable, jsR)
        Next

        dTable = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Returns "" when no row matches the month, chart pair and unioncd.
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
        ' Formats rst1 as a two-digit number, e.g. "7" becomes "07"; a non-numeric value becomes
        ' "", and a blank day1 blanks the result too.
        iRes = If(IsNumeric(iRes), Format(Val(iRes), "00"), "")
        If Trim(iDay) = "" Then iRes = ""

        Dim dDay As String = Trim(dTable.Rows(0)("day2") & "")
        Dim dRes As String = Trim(dTable.Rows(0)("rst2") & "")
        dRes = If(IsNumeric(dRes), Format(Val(dRes), "0.0"), "")
        ' With no day2 the slot holds " . " rather than "", so the field is never empty; a numeric
        ' rst2 such as 12.34 becomes "12.3".
        If Trim(dDay) = "" Then dRes = " . "

        Dim sDay As String = Trim(dTable.Rows(0)("day3") & "")
        Dim sRes As String = Trim(dTable.Rows(0)("rst3") & "")
        sRes = If(IsNumeric(sRes), Val(sRes), "")
        If Trim(sDay) = "" Then sRes = ""

        dTable.Dispose()
        dTable = Nothing

        ' Builds six slash-separated fields, each a result followed by its day, cut by HLeft to
        ' widths 2, 8, 3, 8, 1 and 8. Only the first matching row is used.
        Rtn = HLeft(iRes, 2, False) & "/" & HLeft(iDay, 8, False) & "/" & HLeft(dRes, 3, False) & "/" & HLeft(dDay, 8, False) & "/" & HLeft(sRes, 1, False) & "/" & HLeft(sDay, 8, False)

        Return Rtn
    End Function

    ''' <summary>
    ''' jyDup is ByRef and shared with the caller, so order numbers keep rising across calls. ktrR
    ''' is not changed here.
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
            jyR.Simya = "0"
            jyR.ysCode = ""
            jyR.yCode = ""

            jyR.Myung = GetStr(Trim(dRow("ordername") & ""), 0)

            jyDup += 1
            jyR.Etc8 = jrR.Jinchal
            jyR.Etc9 = jrR.Etc10
            jyR.Etc10 = jrR.Etc11
            jyR.Dup = jyDup
            ' mIlto takes the same running number as Dup.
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

    Private Function LDRGListConv(msCon As SqlClient.SqlConnection, Saup As String, Ym As String) As Boolean
        Dim dTable As DataTable = Nothing
        Dim sql As String

        sql = " SELECT * FROM mdh_pyung  "
        sql &= " WHERE chyymm = '" & Replace(Ym, "'", "''") & "' "
        dTable = MSSQL_SELECT(msCon, sql, "")

        ' Returns False when the month has no rows; otherwise each row is handed to ltcDRGSave.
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
    ''' Joins it and ich on chart and admission date for one start date. On False, none of the ByRef
    ''' outputs are assigned.
    ''' </summary>
    Private Function LDRGIbwonSeek(Chart As String, Ibymd As String, ByRef Yuhyung As String, Startymd As String, Optional ByRef FIbymd As String = "",
                            Optional ByRef Jumin As String = "", Optional ByRef Sex As String = "", Optional ByRef Nai As String = "",
                            Optional ByRef Byungsil As String = "", Optional ByRef Jinchal As String = "", Optional ByRef Suname As String = "") As Boolean
        Dim dTable As DataTable
        Dim sql As String

        sql = " SELECT *, " & Decryptsql("it_jumin", "itjumin") & " FROM it, ich "
        sql &= " WHERE it_chart = ch_chart "
        sql &= " AND it_ibymd = ch_ibymd "
        sql &= " AND it_chart = '" & Replace(Chart, "'", "''") & "' "
        sql &= " AND it_ibymd = '" & Replace(Ibymd, "'", "''") & "' "
        sql &= " AND ch_startymd = '" & Replace(Startymd, "'", "''") & "' "
        ' ch_jabo is compared as a string, so only values sorting below '1' pass.
        sql &= " AND ch_jabo < '1' "
        dTable = My_SELECT(myCon, sql, WSREC.DBDir)

        If dTable.Rows.Count < 1 Then
            dTable.Dispose()
            dTable = Nothing
            Return False
        End If

        Yuhyung = Trim(dTable.Rows(0)("ch_yuhyung") & "")
        Suname = Trim(dTable.Rows(0)("it_suname") & "")

        Jumin = DecryptValue(Trim(dTable.Rows(0)("itjumin") & ""), Trim(dTable.Rows(0)("it_enctype") & ""))

        Sex = sexSeek(Jumin)
        ' Age is the numeric value of the first three characters returned by NaiGaesan for the
        ' start date.
        Nai = Val(Strings.Left(NaiGaesan(Startymd, Jumin), 3))

        FIbymd = Trim(dTable.Rows(0)("it_fymd") & "")
        Byungsil = bsCodeSeek(myCon, Chart, Ibymd, Startymd, Jinchal)

        dTable.Dispose()
        dTable = Nothing

        Return True
    End Function

    Private Sub ltcDRGSave(dR As DataRow, Saup As String, Ym As String)


    End Sub

#End Region

#Region "    LDRG 일수 재생성 (mdh_pyungga 로 부터)  "

    Private Function LDRGListConv090(msCon As SqlClient.SqlConnection, Saup As String, Ym As String) As Boolean
        Dim dTable As DataTable = Nothing
        Dim sql As String

        sql = " SELECT * FROM mdh_pyungga  "
        sql &= " WHERE chyymm = '" & Replace(Ym, "'", "''") & "' "
        ' Rows are processed in chart order.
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
    Private Sub ltcDRGSave090(dR As DataRow, Saup As String, Ym As String)

    End Sub

#End Region

    Private Function kcomIbwonSeek(msCon As SqlClient.SqlConnection, kChart1 As Long, kChart2 As Long, chartNOSeq As Integer, Optional ByRef ipGubun As String = "") As String
        Dim Rtn As String
        Dim dTable As DataTable = Nothing
        Dim sql As String

        sql = " SELECT ip_inday, ip_gubun FROM mdh_ipwon "
        sql &= " WHERE ip_chno1 = " & kChart1 & " "
        sql &= " AND ip_chno2 = " & kChart2 & " "
        sql &= " AND ip_chnoseq = " & chartNOSeq & " "
        dTable = MSSQL_SELECT(msCon, sql, "")

        ' When mdh_ipwon has no row, the admission day comes from mdh_ipchung and ipGubun is
        ' cleared.
        If dTable.Rows.Count < 1 Then
            ipGubun = ""
            Rtn = kcomIpChungSeek(msCon, "mdh_ipchung", kChart1, kChart2, chartNOSeq)
        Else
            ' A row with a blank ip_inday also falls back to mdh_ipchung, but its ip_gubun is
            ' still returned.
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
    ''' Returns the earliest ch_startymd in the month with ch_etc4 = '3', or "" when there is none.
    ''' </summary>
    Private Function chStartymdSeek(Chart As String, Ibymd As String, Yuhyung As String, Ym As String) As String
        Dim dTable As DataTable = Nothing
        Dim sql As String

        sql = " SELECT ch_startymd  FROM ich "
        sql &= " WHERE ch_chart = '" & Replace(Chart, "'", "''") & "' "
        sql &= " AND ch_ibymd = '" & Replace(Ibymd, "'", "''") & "' "
        sql &= " AND ch_yuhyung = '" & Replace(Yuhyung, "'", "''") & "' "
        ' The first six characters of ch_startymd must equal Ym, so Ym has to be in the same
        ' year-month form.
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

    Private Function specifyLIstConv(msCon As SqlClient.SqlConnection, Saup As String, Ym As String) As Boolean

        Return True

    End Function

    ''' <summary>
    ''' Saves one pneumonia evaluation row for an admission and start date.
    ''' </summary>
    Private Sub pneSave(dR As DataRow, Saup As String, Ym As String, Chart As String, Ibymd As String, Startymd As String, Yuhyung As String)
        Dim pneR As New pneRecord

        pneR.Initialize()
        pneR.Auto = 0
        pneR.Chart = Chart
        pneR.Yuhyung = Yuhyung
        pneR.Ibymd = Ibymd
        pneR.Startymd = Startymd

        ' Stops without inserting when the admission lookup fails. On success the lookup also
        ' replaces Yuhyung and fills the resident number, sex, age, room and name.
        If LDRGIbwonSeek(pneR.Chart, pneR.Ibymd, pneR.Yuhyung, pneR.Startymd, , pneR.Jumin, pneR.Sex, pneR.Nai, pneR.Byungsil, , pneR.Suname) = False Then Exit Sub

        pneR.Ymd = Trim(dR("jinDate") & "")
        ' Only "Y" maps to "1"; blank or any other value maps to "0".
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

    End Sub
End Class
