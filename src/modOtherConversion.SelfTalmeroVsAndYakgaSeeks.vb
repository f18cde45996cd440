' Reads and writes MySQL rows by building SQL text, passing text values through sqlStr, and
' running it with My_SELECT or My_EXECUTE on the shared connection myCon. Most calls target the
' database named in WSREC.DBDir; the otherchart routines use "test" instead. Every write uses
' REPLACE INTO, so a row that clashes on a primary or unique key is deleted and written again
' rather than rejected. selfTalmeroYsInsert chains the other lookups in a fixed order: yCodeExist,
' then yakgaCodeSeek, then maxSelfCodeSeek, then the ys, jk and yj inserts. vsTableInsert writes
' to vs first, resolves the key through vsAutoSeek, and then writes the same values to vslog.
Imports pelnodexModCommon
Imports pelnodexModComRecord
Imports MySql.Data.MySqlClient

Partial Module modOtherConversion
    ''' <summary>
    ''' Writes one dementiaresultlist row from the record. Auto, itAuto and jrAuto go in unquoted as
    ''' numbers, and every other field is quoted after sqlStr.
    ''' </summary>
    Public Sub drlTableInsert(drlR As modOtherStructure.dementiaResultList)

        Dim SQL As String = " REPLACE INTO dementiaresultlist "
        SQL += " ( drl_auto, drl_itauto, drl_jrauto, drl_check, drl_saup, drl_weibgu, drl_chart, drl_ibymd, drl_symd, drl_eymd, drl_suname, drl_sex, drl_age, drl_bscode, drl_mmse, drl_cdr, drl_gds, "
        SQL += " drl_nurse, drl_dc, drl_indate, drl_update, drl_dcdate, drl_inuser, drl_upuser, drl_dcuser, drl_insign, drl_upsign, drl_dcsign, drl_incert, drl_upcert, drl_dccert, drl_etc1, drl_etc2, "
        SQL += " drl_etc3, drl_etc4, drl_etc5 ) "
        SQL += " VALUES ( "
        SQL += " " & drlR.Auto & ", " & drlR.itAuto & ", " & drlR.jrAuto & ", '" & sqlStr(drlR.Check) & "', '" & sqlStr(drlR.Saup) & "', '" & sqlStr(drlR.Weibgu) & "', '" & sqlStr(drlR.Chart) & "', '" & sqlStr(drlR.Ibymd) & "', '" &
               sqlStr(drlR.Symd) & "', '" & sqlStr(drlR.Eymd) & "', "
        SQL += " '" & sqlStr(drlR.Suname) & "', '" & sqlStr(drlR.Sex) & "', '" & sqlStr(drlR.Age) & "', '" & sqlStr(drlR.bsCode) & "', '" & sqlStr(drlR.MMSE) & "', '" & sqlStr(drlR.CDR) & "', '" & sqlStr(drlR.GDS) & "', '" & sqlStr(drlR.Nurse) & "', '" & sqlStr(drlR.Dc) & "', '" & sqlStr(drlR.inDate) & "', "
        ' The three sign columns are always written as NULL, whatever the record holds.
        SQL += " '" & sqlStr(drlR.upDate) & "', '" & sqlStr(drlR.dcDate) & "', '" & sqlStr(drlR.inUser) & "', '" & sqlStr(drlR.upUser) & "', '" & sqlStr(drlR.dcUser) & "', NULL, NULL, NULL, '" & sqlStr(drlR.inCert) & "', '" & sqlStr(drlR.upCert) & "', '" & sqlStr(drlR.dcCert) & "', "
        SQL += " '" & sqlStr(drlR.Etc1) & "', '" & sqlStr(drlR.Etc2) & "', '" & sqlStr(drlR.Etc3) & "', '" & sqlStr(drlR.Etc4) & "', '" & sqlStr(drlR.Etc5) & "' ) "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)


    End Sub

    ''' <summary>
    ''' Returns the vs_auto of the first vs row matching chart, date and time exactly, or 0 when
    ''' there is none.
    ''' </summary>
    Public Function vsAutoSeek(Chart As String, Ymd As String, vsTime As String) As Double

        vsAutoSeek = 0

        Dim vsTbl As DataTable = Nothing

        Dim SQL As String = " SELECT vs_auto AS vsauto FROM vs "
        SQL += " WHERE vs_chart = '" & sqlStr(Chart) & "' "
        SQL += " AND vs_ymd = '" & sqlStr(Ymd) & "' "
        SQL += " AND vs_time = '" & sqlStr(vsTime) & "' "
        ' Rows flagged vs_dc = '1' are skipped, so a flagged row is never returned as the key.
        SQL += " AND vs_dc <> '1' "
        vsTbl = My_SELECT(myCon, SQL, WSREC.DBDir)
        If vsTbl.Rows.Count < 1 Then
            vsAutoSeek = 0
        Else
            ' The column is aliased vsauto but read as "vsAuto". This works because DataTable
            ' column lookup ignores case when the name is unique.
            vsAutoSeek = vsTbl.Rows(0).Item("vsAuto")
        End If

        vsTbl = Nothing
    End Function

    ''' <summary>
    ''' Sends the same values to vs and to vslog. In both, vs_weymd is forced to '' and vs_dc to
    ''' '0'. vs_indate is stamped by the server as a 14-digit year-month-day-hour-minute-second
    ''' string. The update and discard columns are left empty, and the sign columns are NULL.
    ''' </summary>
    Public Sub vsTableInsert(vsR As modOtherStructure.vsRecord)

        Dim SQL As String = " REPLACE INTO vs "
        SQL += " ( vs_auto, vs_saup, vs_chart, vs_ibymd, vs_ymd, vs_time, vs_teymd, vs_yuhyung, vs_bscode, vs_jinchal, vs_suname, vs_jumin, vs_nurse, vs_weymd, vs_hulap1, vs_hulap2, vs_maekbak, "
        SQL += " vs_cheon, vs_hohup, vs_weight, vs_height, vs_bmi, vs_intake, vs_urine, vs_stools, vs_fluids, vs_blood, vs_aspiration, vs_drainage, vs_vomitus, vs_username, vs_glucose, vs_spo2, "
        SQL += " vs_etc1, vs_etc2, vs_etc3, vs_etc4, vs_etc5, vs_dc, vs_indate, vs_update, vs_dcdate, vs_upuser, vs_dcuser, vs_insign, vs_upsign, vs_dcsign, vs_incert, vs_upcert, vs_dccert, vs_etc6, "
        SQL += " vs_etc7, vs_etc8, vs_etc9, vs_etc10, vs_shift )  "
        SQL += " VALUES ( "
        SQL += " " & vsR.Auto & ", '" & sqlStr(vsR.Saup) & "', '" & sqlStr(vsR.Chart) & "', '" & sqlStr(vsR.Ibymd) & "', '" & sqlStr(vsR.Ymd) & "', '" & sqlStr(vsR.Time) & "', '" & sqlStr(vsR.Teymd) & "', '" & sqlStr(vsR.Yuhyung) & "', '" & sqlStr(vsR.bsCode) & "', '" &
               sqlStr(vsR.Jinchal) & "', "
        SQL += " '" & sqlStr(vsR.Suname) & "', '" & sqlStr(vsR.Jumin) & "', '" & sqlStr(vsR.Nurse) & "', '', '" & sqlStr(vsR.Hulap1) & "', '" & sqlStr(vsR.Hulap2) & "', '" & sqlStr(vsR.Maekbak) & "', '" & sqlStr(vsR.Cheon) & "', '" & sqlStr(vsR.Hohup) & "', '" & sqlStr(vsR.Weight) & "', "
        SQL += " '" & sqlStr(vsR.Height) & "', '" & sqlStr(vsR.Bmi) & "', '" & sqlStr(vsR.inTake) & "', '" & sqlStr(vsR.Urine) & "', "
        SQL += " '" & sqlStr(vsR.Stools) & "', '" & sqlStr(vsR.Fluids) & "', '" & sqlStr(vsR.Blood) & "', '" & sqlStr(vsR.Aspiration) & "', '" & sqlStr(vsR.Drainage) & "', "
        SQL += " '" & sqlStr(vsR.Vomitus) & "', '" & sqlStr(vsR.Username) & "', '" & sqlStr(vsR.Glucose) & "', '" & sqlStr(vsR.SPO2) & "', '" & sqlStr(vsR.Etc1) & "', '" & sqlStr(vsR.Etc2) & "', '" & sqlStr(vsR.Etc3) & "', '" & sqlStr(vsR.Etc4) & "', '" & sqlStr(vsR.Etc5) & "', '0', "
        SQL += " DATE_FORMAT(Now(), '%Y%m%d%H%i%s'), '', '', '', '', NULL, Null, Null, '', '', '', '" & sqlStr(vsR.Etc6) & "', '" & sqlStr(vsR.Etc7) & "', '" & sqlStr(vsR.Etc8) & "', '" & sqlStr(vsR.Etc9) & "', '" & sqlStr(vsR.Etc10) & "', '" & sqlStr(vsR.Shift) & "' ) "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)

        ' This lookup must run after the vs write. When the caller passed 0, it gives the vslog
        ' row the key the vs row now has, found by chart, date and time. If no unflagged row
        ' matches, the log row still carries 0.
        If vsR.Auto = 0 Then vsR.Auto = vsAutoSeek(vsR.Chart, vsR.Ymd, vsR.Time)

        SQL = " REPLACE INTO vslog "
        SQL += " ( vs_auto, vs_saup, vs_chart, vs_ibymd, vs_ymd, vs_time, vs_teymd, vs_yuhyung, vs_bscode, vs_jinchal, vs_suname, vs_jumin, vs_nurse, vs_weymd, vs_hulap1, vs_hulap2, vs_maekbak, "
        SQL += " vs_cheon, vs_hohup, vs_weight, vs_height, vs_bmi, vs_intake, vs_urine, vs_stools, vs_fluids, vs_blood, vs_aspiration, vs_drainage, vs_vomitus, vs_username, vs_glucose, vs_spo2, "
        SQL += " vs_etc1, vs_etc2, vs_etc3, vs_etc4, vs_etc5, vs_dc, vs_indate, vs_update, vs_dcdate, vs_upuser, vs_dcuser, vs_insign, vs_upsign, vs_dcsign, vs_incert, vs_upcert, vs_dccert, vs_etc6, "
        SQL += " vs_etc7, vs_etc8, vs_etc9, vs_etc10, vs_shift )  "
        SQL += " VALUES ( "
        SQL += " " & vsR.Auto & ", '" & sqlStr(vsR.Saup) & "', '" & sqlStr(vsR.Chart) & "', '" & sqlStr(vsR.Ibymd) & "', '" & sqlStr(vsR.Ymd) & "', '" & sqlStr(vsR.Time) & "', '" & sqlStr(vsR.Teymd) & "', '" & sqlStr(vsR.Yuhyung) & "', '" & sqlStr(vsR.bsCode) & "', '" &
              sqlStr(vsR.Jinchal) & "', "
        SQL += " '" & sqlStr(vsR.Suname) & "', '" & sqlStr(vsR.Jumin) & "', '" & sqlStr(vsR.Nurse) & "', '', '" & sqlStr(vsR.Hulap1) & "', '" & sqlStr(vsR.Hulap2) & "', '" & sqlStr(vsR.Maekbak) & "', '" & sqlStr(vsR.Cheon) & "', '" & sqlStr(vsR.Hohup) & "', '" & sqlStr(vsR.Weight) & "', "
        SQL += " '" & sqlStr(vsR.Height) & "', '" & sqlStr(vsR.Bmi) & "', '" & sqlStr(vsR.inTake) & "', '" & sqlStr(vsR.Urine) & "', "
        SQL += " '" & sqlStr(vsR.Stools) & "', '" & sqlStr(vsR.Fluids) & "', '" & sqlStr(vsR.Blood) & "', '" & sqlStr(vsR.Aspiration) & "', '" & sqlStr(vsR.Drainage) & "', "
        SQL += " '" & sqlStr(vsR.Vomitus) & "', '" & sqlStr(vsR.Username) & "', '" & sqlStr(vsR.Glucose) & "', '" & sqlStr(vsR.SPO2) & "', '" & sqlStr(vsR.Etc1) & "', '" & sqlStr(vsR.Etc2) & "', '" & sqlStr(vsR.Etc3) & "', '" & sqlStr(vsR.Etc4) & "', '" & sqlStr(vsR.Etc5) & "', '0', "
        SQL += " DATE_FORMAT(Now(), '%Y%m%d%H%i%s'), '', '', '', '', NULL, Null, Null, '', '', '', '" & sqlStr(vsR.Etc6) & "', '" & sqlStr(vsR.Etc7) & "', '" & sqlStr(vsR.Etc8) & "', '" & sqlStr(vsR.Etc9) & "', '" & sqlStr(vsR.Etc10) & "', '" & sqlStr(vsR.Shift) & "' ) "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)

    End Sub

    ''' <summary>
    ''' Fills yaR from the yakga row for the code whose ya_ymd is the latest one not after Ymd, and
    ''' returns True. If no row qualifies, it returns False and leaves yaR as it was. Dates are
    ''' compared as strings, so they must share one fixed-width format. For example, with rows dated
    ''' A &lt; B &lt; C and Ymd between B and C, the query returns A and B, and B comes first.
    ''' </summary>
    Public Function yakgaCodeSeek(ByRef yaR As modComRecord.YakgaRecord, yCode As String, Ymd As String) As Boolean

        yakgaCodeSeek = False

        Dim yakgaTbl As DataTable = Nothing

        Dim SQL As String = " SELECT * FROM yakga "
        SQL += " WHERE ya_code = '" & sqlStr(yCode) & "' "
        SQL += " AND ya_ymd <= '" & sqlStr(Ymd) & "' "
        SQL += " ORDER BY ya_ymd DESC "
        yakgaTbl = My_SELECT(myCon, SQL, WSREC.DBDir)
        If yakgaTbl.Rows.Count < 1 Then
            yakgaTbl = Nothing
            Exit Function
        End If

        yaR = yakgaReadFromDr(yakgaTbl.Rows(0))

        yakgaTbl = Nothing

        yakgaCodeSeek = True

    End Function

    ''' <summary>
    ''' Appending "" to each field turns DBNull into an empty string before Trim, so null text
    ''' columns become "".
    ''' </summary>
    Public Function yakgaReadFromDr(dR As DataRow) As modComRecord.YakgaRecord

        yakgaReadFromDr = New modComRecord.YakgaRecord
        With yakgaReadFromDr
            .Code = Trim(dR.Item("ya_code") & "")
            .Ymd = Trim(dR.Item("ya_ymd") & "")
            .delGu = Trim(dR.Item("ya_delgu") & "")
            ' Danga and Tejang are assigned straight from the field without the empty-string
            ' guard, so they keep their typed values rather than trimmed text.
            .Danga = dR.Item("ya_danga")
            .Tejang = dR.Item("ya_tejang")
            .Toyeo = Trim(dR.Item("ya_toyeo") & "")
            .Myung = Trim(dR.Item("ya_myung") & "")
            .Fixed = Trim(dR.Item("ya_fixed") & "")
            .Danwi = Trim(dR.Item("ya_danwi") & "")
            .Site = Trim(dR.Item("ya_site") & "")
            .Bunryu = Trim(dR.Item("ya_bunryu") & "")
            .Sungbun = Trim(dR.Item("ya_sungbun") & "")
            .Junmun = Trim(dR.Item("ya_junmun") & "")
            .TejangGu = Trim(dR.Item("ya_tejanggu") & "")
            .Dongdeung = Trim(dR.Item("ya_dongdeung") & "")
            .Daeche = Trim(dR.Item("ya_daeche") & "")
            .Yewe1 = Trim(dR.Item("ya_yewe1") & "")
            .Yewe2 = Trim(dR.Item("ya_yewe2") & "")
            .Yewe3 = Trim(dR.Item("ya_yewe3") & "")
            .Jojegu = Trim(dR.Item("ya_jojegu") & "")
            .Bigub = Trim(dR.Item("ya_bigub") & "")
            .Dur = Trim(dR.Item("ya_dur") & "")
            .Age = Trim(dR.Item("ya_age") & "")
            .ageDanwi = Trim(dR.Item("ya_agedanwi") & "")
            .Cymd = Trim(dR.Item("ya_cymd") & "")
            .Etc1 = Trim(dR.Item("ya_etc1") & "")
            .Etc2 = Trim(dR.Item("ya_etc2") & "")
            .Etc3 = Trim(dR.Item("ya_etc3") & "")
            .Rarity = Trim(dR.Item("ya_rarity") & "")
            ._Not = Trim(dR.Item("ya_not") & "")
            .Etc4 = Trim(dR.Item("ya_etc4") & "")
            .Etc5 = Trim(dR.Item("ya_etc5") & "")
            .Etc6 = Trim(dR.Item("ya_etc6") & "")
        End With

    End Function

    ''' <summary>
    ''' Builds the next "YY" code. It takes the six characters after the "YY" prefix, finds their
    ''' string maximum, adds 1 and zero-pads the result to six digits. For example, a highest code
    ''' of YY000041 gives "000041", then 42, then YY000042.
    ''' </summary>
    Public Function maxSelfCodeSeek() As String

        Dim selfTbl As DataTable = Nothing

        ' IFNULL turns the no-match case into 0. The aggregate still returns one row, so the
        ' result is YY000001.
        Dim SQL As String = " SELECT IFNULL(MAX(MID(ys_code, 3, 6)), 0) AS maxcode FROM ys "
        SQL += " WHERE ys_code LIKE 'YY%' "
        selfTbl = My_SELECT(myCon, SQL, WSREC.DBDir)
        If selfTbl.Rows.Count < 1 Then
            maxSelfCodeSeek = "YY000001"

        Else
            maxSelfCodeSeek = "YY" & Format(Val(Trim(selfTbl.Rows(0).Item("maxcode") & "")) + 1, "000000")
        End If

        selfTbl = Nothing

    End Function
    ''' <summary>
    ''' Treats the last pPos characters of a numeric string as the fraction. For example, "12345"
    ''' with pPos 2 becomes "123.45", which is 123.45. A shorter string such as "5" with pPos 2
    ''' becomes ".5", which is 0.5. Non-numeric input returns 0.
    ''' </summary>
    Public Function sosuCalculate(Value As String, pPos As Integer) As Double
        sosuCalculate = 0
        If Not IsNumeric(Value) Then Exit Function
        sosuCalculate = CDbl(Left(Value, Math.Max(0, Len(Value) - pPos)) & "." & Right(Value, pPos))

    End Function
    Public Sub otherChartTableInsert(Chart As String, Suname As String, Jumin As String)

        ' No column list is given, so the values must follow the table's own column order: chart,
        ' name, then the encrypted value.
        Dim SQL As String = " REPLACE INTO otherchart "
        SQL += " VALUES ( "
        ' The result of Encryptsql is placed in the statement unquoted, so it must already be a
        ' complete SQL expression.
        SQL += " '" & sqlStr(Chart) & "', '" & sqlStr(Suname) & "', " & Encryptsql(Jumin) & " ) "
        Call My_EXECUTE(myCon, SQL, "test")

    End Sub

    ''' <summary>
    ''' Looks up the stored value for a chart and decrypts it with the WSREC.Setup237 setting. It
    ''' returns "" when the chart is absent or when any step throws.
    ''' </summary>
    Public Function otherJuminSeek(otherChart As String) As String

        ' Numeric charts are normalised through Val, so "00123" is looked up as "123". Non-numeric
        ' charts are used as given.
        Dim ocNo As String = IIf(IsNumeric(otherChart), Val(otherChart), otherChart)
        Dim ocTbl As DataTable
        Dim SQL As String

        Try

            ' The row is read by the name oc_jumin, so the expression Decryptsql returns must
            ' yield a column under that name.
            SQL = " SELECT " & Decryptsql("oc_jumin", "oc_jumin") & " FROM otherchart "
            SQL += " WHERE oc_chart = '" & sqlStr(ocNo) & "' "
            ocTbl = My_SELECT(myCon, SQL, "test")
            If ocTbl.Rows.Count < 1 Then
                otherJuminSeek = ""
                Exit Try
            End If

            otherJuminSeek = DecryptValue(Trim(ocTbl.Rows(0).Item("oc_jumin") & ""), WSREC.Setup237)

            ocTbl.Dispose()
            ocTbl = Nothing

        Catch ex As Exception
            otherJuminSeek = ""
        End Try

    End Function
    ''' <summary>
    ''' The target table comes from the caller, so it goes through sqlName instead of sqlStr.
    ''' </summary>
    Public Sub ktTableInsert(ktTbl As String, ktCode As String, ktMyung As String, ktKita As String, ktUser As String)

        Dim SQL As String = " REPLACE INTO " & sqlName(ktTbl) & " "
        SQL += " ( kt_code, kt_myung, kt_kita, kt_username ) "
        SQL += " VALUES ( "
        SQL += " '" & sqlStr(ktCode) & "', '" & sqlStr(ktMyung) & "', '" & sqlStr(ktKita) & "', '" & sqlStr(ktUser) & "' ) "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)

    End Sub

    ''' <summary>
    ''' Writes one kc row. Kc_1 to Kc_10 go to kc_1 to kc_10 in order.
    ''' </summary>
    Public Sub kcTableInsert(kcR As modOtherStructure.kichoRecord)

        Dim SQL As String = " REPLACE INTO kc "
        SQL += "  ( kc_chart, kc_yuhyung, kc_ymd, kc_kctime, kc_1, kc_2, kc_3, kc_4, kc_5, kc_6, kc_7, kc_8, kc_9, kc_10, kc_username ) "
        SQL += " VALUES ( "
        SQL += " '" & sqlStr(kcR.Chart) & "', '" & sqlStr(kcR.Yuhyung) & "', '" & sqlStr(kcR.Ymd) & "', '" & sqlStr(kcR.kcTime) & "', '" & sqlStr(kcR.Kc_1) & "', '" & sqlStr(kcR.Kc_2) & "', '" & sqlStr(kcR.Kc_3) & "', '" & sqlStr(kcR.Kc_4) & "', "
        SQL += " '" & sqlStr(kcR.Kc_5) & "', '" & sqlStr(kcR.Kc_6) & "', '" & sqlStr(kcR.Kc_7) & "', '" & sqlStr(kcR.Kc_8) & "', '" & sqlStr(kcR.Kc_9) & "', '" & sqlStr(kcR.Kc_10) & "', '" & sqlStr(kcR.Username) & "' ) "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)

    End Sub
    ''' <summary>
    ''' True if any kc row exists for the chart on that date, whatever its kc_kctime.
    ''' </summary>
    Public Function kcExist(Chart As String, Ymd As String) As Boolean

        kcExist = False

        Dim tbl As DataTable

        Dim SQL As String = " SELECT * FROM kc "
        SQL += " WHERE kc_chart = '" & sqlStr(Chart) & "' "
        SQL += " AND kc_ymd = '" & sqlStr(Ymd) & "' "
        tbl = My_SELECT(myCon, SQL, WSREC.DBDir)
        If tbl.Rows.Count < 1 Then
            kcExist = False
        Else
            kcExist = True
        End If
    End Function

    ''' <summary>
    ''' Returns the jk_code that sorts first as a string among rows mapped to yCode, or "" when none
    ''' exist.
    ''' </summary>
    Public Function yCodeExist(yCode As String) As String

        yCodeExist = ""

        Dim jkTbl As DataTable = Nothing

        Dim SQL As String = " SELECT * FROM jk "
        SQL += " WHERE jk_ycode = '" & sqlStr(yCode) & "' "
        SQL += " ORDER BY jk_code ASC "
        jkTbl = My_SELECT(myCon, SQL, WSREC.DBDir)
        If jkTbl.Rows.Count < 1 Then
            Exit Function
        End If

        yCodeExist = Trim(jkTbl.Rows(0).Item("jk_code") & "")

    End Function
    ''' <summary>
    ''' Returns the code linked to yCode, creating the links if needed. An existing jk mapping is
    ''' returned at once, so repeated calls do not mint new codes. Without a yakga row valid on Ymd,
    ''' nothing is written and "" is returned. Otherwise a new YY code is used for the ys, jk and yj
    ''' rows.
    ''' </summary>
    Public Function selfTalmeroYsInsert(yCode As String, Ymd As String) As String

        Dim yaR As New modComRecord.YakgaRecord
        Dim ysR As New modComRecord.YsRecord
        Dim jkR As New modComRecord.JkRecord

        Dim newCode As String = yCodeExist(yCode)
        If Trim(newCode) <> "" Then
            selfTalmeroYsInsert = newCode
            Exit Function
        End If

        If Not yakgaCodeSeek(yaR, yCode, Ymd) Then
            selfTalmeroYsInsert = ""
            Exit Function
        End If

        ysR.Initialize()

        ' The new code depends on the ys rows present at this moment, so it must be taken just
        ' before the ys insert.
        ysR.Code = maxSelfCodeSeek()
        ' The remaining ys fields are fixed defaults. Only Bunryu, Danwi and Sungbun come from the
        ' price row.
        ysR.Yakgu = "3"
        ysR.hmCode = "0390"
        ysR.Sutakgu = ""
        ysR.Yoyangno = ""
        ysR.Bunryu = yaR.Bunryu
        ysR.Danwi = yaR.Danwi
        ysR.DCode = ""
        ysR.Ilto = 3
        ysR.Haesu = 3
        ysR.Day = 1
        ysR.buCode = ""
        ysR.skCode = ""
        ysR.Yewe = ""
        ysR.gmCode = ""
        ysR.Amp = ""
        ysR.DayCheck = 0
        ysR.HaesuCheck = 0
        ysR.Yongbup = ""
        ysR.Jobang = ""
        ysR.Chamgo = ""
        ysR.Sungbun = yaR.Sungbun
        ysR.UserName = ""
        ysR.Minwg = 0
        ysR.Maxwg = 0
        ysR.Addwg = 0
        ysR.MinIlto = 0
        ysR.AddIlto = 0
        ysR.WeChk = ""
        ysR.Etc1 = ""
        ysR.Etc2 = ""
        ysR.Etc3 = "000"
        ysR.Jinchal = ""
        ysR.MaxIlto = 0
        ysR.Etc4 = ""
        ysR.Etc5 = ""
        ysR.Etc6 = ""
        ysR.Jungji = ""

        Call ysTableInsert(ysR)

        jkR.Initialize()
        jkR.Code = Trim(ysR.Code)
        ' The jk row takes its date from the matched yakga row, not from the Ymd argument.
        jkR.Ymd = yaR.Ymd

        jkR.yCode = yCode
        jkR.KorMyung = yaR.Myung
        ' The English name is simply the trimmed Korean name copied over.
        jkR.EngMyung = Trim(jkR.KorMyung)

        jkR.boGu = "3"
        jkR.jbGu = "3"
        jkR.sjGu = "3"
        jkR.BoGasan = "1"
        jkR.JbGasan = "1"
        jkR.SjGasan = "1"
        jkR.GhCheck = ""
        jkR.Smcheck = ""
        jkR.NaiCheck = ""
        jkR.Xraycheck = ""
        jkR.MaCheck = ""
        jkR.yCodeCheck = ""
        ' The yakga unit price goes into BoDanga, BoKDanga, jbDanga and ilDanga. The other price
        ' columns are zero.
        jkR.BoDanga = yaR.Danga
        jkR.BoKDanga = yaR.Danga
        jkR.Bosdanga = 0
        jkR.jbDanga = yaR.Danga
        jkR.Jbkdanga = 0
        jkR.Jbsdanga = 0
        jkR.ilDanga = yaR.Danga
        jkR.NoinCheck = ""
        jkR.Extend = ""
        jkR.Daeche = ""
        jkR.UserName = ""
        jkR.AddPct = "0"
        jkR.MinusPct = "0"
        jkR.Etc1 = ""
        jkR.Etc2 = ""
        jkR.Etc3 = ""
        jkR.Dur = ""
        jkR.Age = ""
        jkR.AgeDanwi = ""
        jkR.Tejang = yaR.Tejang

        Call jkTableInsert(jkR)

        ' yjTableInsert receives both records after both rows are written.
        Call yjTableInsert(ysR, jkR)

        selfTalmeroYsInsert = ysR.Code

    End Function

    ''' <summary>
    ''' Builds a bh record for a chart and date, adjusts it by Yuhyung, and writes it with
    ''' bhTableInsert.
    ''' </summary>
    Public Sub bhNewInsert(Chart As String, Ymd As String, Yuhyung As String, saupKiho As String, jungNO As String, Jongbl As String, piboName As String)

        Dim bhR As New pelnodexCalculateStructure.clsCalculateStructure.bhRecord

        Dim wjAuto As Double = wjAutoSeek(Chart)

        bhR.Initialize()

        bhR.Auto = 0
        bhR.wjAuto = wjAuto
        bhR.Chart = Chart
        bhR.Chymd = Ymd
        bhR.Yuhyung = Yuhyung
        bhR.saupKiho = saupKiho
        bhR.Jungno = jungNO
        bhR.Piboname = piboName

        ' For "06", the caller's saupKiho is replaced by "55". For "07" or "08", the company,
        ' number, jungNO and piboName values are cleared, so those arguments are discarded.
        Select Case Trim(bhR.Yuhyung)

            Case "06"
                bhR.saupKiho = "55"

            Case "07", "08"

                bhR.Upchemyung = ""
                bhR.Sungkiho = ""
                bhR.Jungno = ""
                bhR.Piboname = ""

        End Select

        bhR.Kwange = "5"
        bhR.Jongbl = Jongbl
        ' The encryption type is the same WSREC.Setup237 setting that otherJuminSeek uses for
        ' decryption.
        bhR.encType = WSREC.Setup237
        ' The Auto of 0 set above is replaced here by the result of bhAutoSeek for chart, date and
        ' type, before the write.
        bhR.Auto = bhAutoSeek(bhR.Chart, bhR.Chymd, bhR.Yuhyung)

        Call bhTableInsert(bhR)

        bhR = Nothing

    End Sub

    ''' <summary>
    ''' Quotes a possibly dotted name for use as a SQL identifier. Each dot-separated part is
    ''' wrapped in backticks, and backticks inside it are doubled. For example, db.tab`x becomes
    ''' `db`.`tab``x`. A Nothing name is treated as empty and gives ``.
    ''' </summary>
    Private Function sqlName(name As String) As String
        Dim parts() As String = Trim(name & "").Split("."c)
        For i As Integer = 0 To parts.Length - 1
            parts(i) = "`" & parts(i).Replace("`", "``") & "`"
        Next
        Return String.Join(".", parts)
    End Function

End Module
