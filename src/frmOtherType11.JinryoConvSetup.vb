' Converts visit data from the SQL Server database "kcomdb1" into this program's MySQL tables, one
' month at a time, for the business and date range chosen on the form. cmdJinryoConv_Click walks
' the months from the end of the range back to its start. For each month, monthSelectRecordSetting
' fills a monthSelectRecord with the clipped date range, the month's table names and the target
' database. The helpers below build jr and jn rows, look up doctors, accident dates and ich
' episodes, and delete a month's rows before it is converted again. They all share the form-level
' selR selection, the myCon connection and the WSREC directories, and they escape every quoted
' literal through sqlValue.
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon
Imports milaVia.modOtherStructure

Imports MySql.Data
Imports MySql.Data.MySqlClient

Imports System.Data.SqlClient

Partial Public Class frmOtherType11
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Returns True on every path; callers still test the result. The month is clipped to the
    ''' selected range. For example, with Symd 20230315 and Eymd 20230510, Ym 202303 gives Fymd
    ''' 20230315 and Lymd "202303" followed by NalsuGaesan2(2023, 3). Ym 202304 gives 20230401 up to
    ''' NalsuGaesan2(2023, 4), and Ym 202305 gives 20230501 to 20230510.
    ''' </summary>
    Private Function monthSelectRecordSetting(ByRef msR As monthSelectRecord, ByVal Ym As String, ByVal hanGubun As String) As Boolean
        msR.Initialize()
        msR.Ym = Ym

        ' Only the first six characters (yyyymm) of the range ends are compared, so a range inside
        ' one month takes both ends from selR.
        If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Symd, 6)) Then
            msR.Fymd = selR.Symd
            If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
                msR.Lymd = selR.Eymd
            Else
                ' The day part is whatever NalsuGaesan2 returns for the year and month, appended
                ' to Ym.
                msR.Lymd = Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Mid(Ym, 5, 2)))
            End If
        ElseIf Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
            msR.Fymd = Ym & "01"
            msR.Lymd = selR.Eymd
        Else
            msR.Fymd = Ym & "01"
            msR.Lymd = Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Mid(Ym, 5, 2)))
        End If

        ' Month tables are named by prefix plus yyyymm, e.g. "jr202303", so each month's data
        ' lives in its own set of tables.
        msR.jrTable = "jr" & Ym
        msR.jcTable = "jc" & Ym
        msR.jnTable = "jn" & Ym
        msR.jsTable = "js" & Ym
        msR.jyTable = "jy" & Ym
        msR.kbTable = "kb" & Ym
        msR.syTable = "sy" & Ym

        ' hanGubun "1" points the month at the MisDir database with group "hjinryo"; every other
        ' value uses JinryoDir and "jinryo". The business code is appended to the directory in
        ' both cases.
        If Trim(hanGubun) = "1" Then
            msR.jinryoDbName = WSREC.MisDir & selR.Saup
            msR.jinryoGu = "hjinryo"
        Else
            msR.jinryoDbName = WSREC.JinryoDir & selR.Saup
            msR.jinryoGu = "jinryo"
        End If

        ' Each of the seven month tables is passed to TableExist with True before jinryoDelete or
        ' the conversion touches it.
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jrTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jcTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jnTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jsTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jyTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.kbTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.syTable, True)

        ' These mdh table names are fixed and do not change with the month.
        msR.mdhTTable = "mdh_treatment"
        msR.mdhDTable = "mdh_disease"
        msR.mdhPTable = "mdh_prescribe"
        msR.mdhPOTable = "mdh_prescribeout"
        msR.mdhBTable = "mdh_balgup"
        msR.mdhITable = "mdh_imbec"

        monthSelectRecordSetting = True
    End Function

    ''' <summary>
    ''' Runs the whole conversion: validate the selection, connect, then loop over months newest
    ''' first, delete, convert, record history and convert lists per month, while reporting progress
    ''' on motherForm.
    ''' </summary>
    Private Sub cmdJinryoConv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdJinryoConv.Click
        Dim Ym As String
        Dim iY, iM As Integer
        Dim iTot, iCnt As Integer
        Dim wrkYm As String

        Dim msR As monthSelectRecord

        Dim msCon As SqlConnection = Nothing

        msR = Nothing

        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""

        ' selR is refreshed here, and everything below reads the selection only through it.
        Call selectRecordSetting()

        If Trim(selR.Saup) = "" Then
            MsgBox("사업자를 선택하세요.!!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "한 빛 정 보 (주)")
            Exit Sub
        End If

        ' Dates are fixed-width yyyymmdd strings, so a plain string comparison orders them
        ' correctly.
        If Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "한 빛 정 보 (주)")
            Exit Sub
        End If

        ' Returns before any button is disabled, so a failed connection leaves the form usable.
        If modOtherConversion.SQLConnection(msCon, selR.Server, "kcomdb1", selR.ID, selR.Password) = False Then
            Exit Sub
        End If

        ' The shared, non-monthly tables in DBDir go through TableExist once per run, before the
        ' loop.
        Call TableExist(myCon, "", WSREC.DBDir, "it", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ich", True)
        Call TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ichlog", True)

        Call TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bshlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ltcdrglist", True)
        Call TableExist(myCon, "", WSREC.DBDir, "pnelist", True)
        Call TableExist(myCon, "", WSREC.DBDir, "seplist", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ns", True)
        Call TableExist(myCon, "", WSREC.DBDir, "nslogs", True)

        Call TableExist(myCon, "", WSREC.DBDir, "vs", True)
        Call TableExist(myCon, "", WSREC.DBDir, "vslog", True)

        Call TableExist(myCon, "", WSREC.DBDir, "progressnote", True)

        Call TableExist(myCon, "", WSREC.DBDir, "ys", True)
        Call TableExist(myCon, "", WSREC.DBDir, "jk", True)
        Call TableExist(myCon, "", WSREC.DBDir, "yj", True)

        ' Buttons stay disabled until the Finally block below, even when the loop throws.
        Call buttonEnabled(False)

        Try
        ' Counts months inclusively. For 20230315 to 20230510, DateDiff gives 2 and iTot becomes
        ' 3.
        iTot = DateDiff("m", Format(Val(selR.Symd), "0000-00-00"), Format(Val(selR.Eymd), "0000-00-00")) + 1
        iCnt = 0

        wrkYm = Microsoft.VisualBasic.Left(selR.Eymd, 6)

        ' Stops once wrkYm passes below the start month; yyyymm strings compare correctly as text.
        Do While Trim(wrkYm) >= Trim(Microsoft.VisualBasic.Left(selR.Symd, 6))
            ' Lets the form repaint and update the progress bar between months.
            Application.DoEvents()

            iY = Val(Microsoft.VisualBasic.Left(wrkYm, 4))
            iM = Val(Mid(wrkYm, 5, 2))

            If monthSelectRecordSetting(msR, wrkYm, selR.hanGubun) Then
                iCnt = iCnt + 1

                motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") + " 데이터변환..."

                ' Deleting first means the conversion refills the month's date range rather than
                ' adding to old rows.
                If selR.jinryoDelete = True Then
                    Call jinryoDelete(msR, selR.Weibgu)
                End If

                ' History is recorded only for months whose conversion returned True.
                If jinryoConvStart(msCon, msR, selR.Weibgu, False) Then
                    Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                End If

                ' List conversion runs only when hosGubun is "2", the month is 200801 or later,
                ' Weibgu is not "2" and onlyJinryo is off. Months up to 201911 use LDRGListConv;
                ' later months use LDRGListConv090.
                If selR.hosGubun = "2" And Microsoft.VisualBasic.Left(msR.Ym, 6) >= "200801" And Trim(selR.Weibgu) <> "2" And selR.onlyJinryo = False Then
                    If Trim(msR.Ym) <= "201911" Then
                        Call LDRGListConv(msCon, selR.Saup, msR.Ym)
                    Else
                        Call LDRGListConv090(msCon, selR.Saup, msR.Ym)
                    End If
                    Call specifyLIstConv(msCon, selR.Saup, msR.Ym)
                End If

                ' Cleared so the next month starts from a fresh record.
                msR = Nothing
            End If

            With motherForm.barMain
                ' For example, after 1 of 3 months, 33.33 becomes 33 %.
                .Value() = CLng((iCnt / iTot) * 100)
                .Text = .Value & " %"
            End With

            ' Steps back one month and wraps the year, so 202301 becomes iY 2022, iM 12, i.e.
            ' "202212".
            iM = iM - 1

            If iM < 1 Then
                iY = iY - 1
                iM = 12
            End If

            wrkYm = Format(iY, "0000") & Format(iM, "00")
        Loop

        Finally
            ' Runs even on an exception, so the buttons come back and the SQL Server connection is
            ' closed.
            Call buttonEnabled(True)

            msCon.Close()
            msCon = Nothing
        End Try

        ' Reached only when no exception escaped the loop.
        MsgBox("진료자료변환 작업이 완료되었습니다.!!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "한 빛 정 보 (주)")
    End Sub

    ''' <summary>
    ''' Turns Nothing into an empty string and escapes the value for use inside single-quoted MySQL
    ''' literals. Table names are concatenated elsewhere without passing through it.
    ''' </summary>
    Private Function sqlValue(ByVal value As String) As String
        Return MySqlHelper.EscapeString(If(value, ""))
    End Function

    ''' <summary>
    ''' Removes the selected business's rows for the month's date range from each month table, then
    ''' from ns, vs and progressnote in DBDir. Weibgu "0" drops the weibgu condition, so all weibgu
    ''' values are deleted.
    ''' </summary>
    Private Sub jinryoDelete(ByVal msR As monthSelectRecord, ByVal Weibgu As String)
        Dim SQL As String

        SQL = " DELETE FROM " & msR.jrTable & " "
        SQL = SQL & " WHERE jr_saup = '" & sqlValue(selR.Saup) & "' "
        If Trim(Weibgu) <> "0" Then
            SQL = SQL & " AND jr_weibgu = '" & sqlValue(Weibgu) & "' "
        End If
        SQL = SQL & " AND jr_ymd >= '" & sqlValue(msR.Fymd) & "' "
        SQL = SQL & " AND jr_ymd <= '" & sqlValue(msR.Lymd) & "' "

        Call My_EXECUTE(myCon, SQL, msR.jinryoDbName)

        SQL = " DELETE FROM " & msR.jcTable & " "
        SQL = SQL & " WHERE jc_saup = '" & sqlValue(selR.Saup) & "' "
        If Trim(Weibgu) <> "0" Then
            SQL = SQL & " AND jc_weibgu = '" & sqlValue(Weibgu) & "' "
        End If
        SQL = SQL & " AND jc_ymd >= '" & sqlValue(msR.Fymd) & "' "
        SQL = SQL & " AND jc_ymd <= '" & sqlValue(msR.Lymd) & "' "

        Call My_EXECUTE(myCon, SQL, msR.jinryoDbName)

        ' Unlike the other month tables, this jn delete has no date condition, so it clears the
        ' business's rows in the whole month table.
        SQL = " DELETE FROM " & msR.jnTable & " "
        SQL = SQL & " WHERE jn_saup = '" & sqlValue(selR.Saup) & "' "
        If Trim(Weibgu) <> "0" Then
            SQL = SQL & " AND jn_weibgu = '" & sqlValue(Weibgu) & "' "
        End If

        Call My_EXECUTE(myCon, SQL, msR.jinryoDbName)


        SQL = " DELETE FROM " & msR.jsTable & " "
        SQL = SQL & " WHERE js_saup = '" & sqlValue(selR.Saup) & "' "
        If Trim(Weibgu) <> "0" Then
            SQL = SQL & " AND js_weibgu = '" & sqlValue(Weibgu) & "' "
        End If
        SQL = SQL & " AND js_ymd >= '" & sqlValue(msR.Fymd) & "' "
        SQL = SQL & " AND js_ymd <= '" & sqlValue(msR.Lymd) & "' "

        Call My_EXECUTE(myCon, SQL, msR.jinryoDbName)

        SQL = " DELETE FROM " & msR.jyTable & " "
        SQL = SQL & " WHERE jy_saup = '" & sqlValue(selR.Saup) & "' "
        If Trim(Weibgu) <> "0" Then
            SQL = SQL & " AND jy_weibgu = '" & sqlValue(Weibgu) & "' "
        End If
        SQL = SQL & " AND jy_ymd >= '" & sqlValue(msR.Fymd) & "' "
        SQL = SQL & " AND jy_ymd <= '" & sqlValue(msR.Lymd) & "' "

        Call My_EXECUTE(myCon, SQL, msR.jinryoDbName)

        SQL = " DELETE FROM " & msR.kbTable & " "
        SQL = SQL & " WHERE kb_saup = '" & sqlValue(selR.Saup) & "' "
        If Trim(Weibgu) <> "0" Then
            SQL = SQL & " AND kb_weibgu = '" & sqlValue(Weibgu) & "' "
        End If
        SQL = SQL & " AND kb_ymd >= '" & sqlValue(msR.Fymd) & "' "
        SQL = SQL & " AND kb_ymd <= '" & sqlValue(msR.Lymd) & "' "

        Call My_EXECUTE(myCon, SQL, msR.jinryoDbName)

        SQL = " DELETE FROM " & msR.syTable & " "
        SQL = SQL & " WHERE sy_saup = '" & sqlValue(selR.Saup) & "' "
        If Trim(Weibgu) <> "0" Then
            SQL = SQL & " AND sy_weibgu = '" & sqlValue(Weibgu) & "' "
        End If
        SQL = SQL & " AND sy_ymd >= '" & sqlValue(msR.Fymd) & "' "
        SQL = SQL & " AND sy_ymd <= '" & sqlValue(msR.Lymd) & "' "

        Call My_EXECUTE(myCon, SQL, msR.jinryoDbName)

        ' ns and vs are kept when Weibgu is "2". They have no weibgu column condition, so any
        ' other value clears them by date alone.
        If Trim(Weibgu) <> "2" Then
            SQL = " DELETE FROM ns "
            SQL = SQL & " WHERE ns_saup = '" & sqlValue(selR.Saup) & "' "
            SQL = SQL & " AND ns_ymd >= '" & sqlValue(msR.Fymd) & "' "
            SQL = SQL & " AND ns_ymd <= '" & sqlValue(msR.Lymd) & "' "

            Call My_EXECUTE(myCon, SQL, WSREC.DBDir)

            SQL = " DELETE FROM vs "
            SQL = SQL & " WHERE vs_saup = '" & sqlValue(selR.Saup) & "' "
            SQL = SQL & " AND vs_ymd >= '" & sqlValue(msR.Fymd) & "' "
            SQL = SQL & " AND vs_ymd <= '" & sqlValue(msR.Lymd) & "' "

            Call My_EXECUTE(myCon, SQL, WSREC.DBDir)
        End If

        SQL = " DELETE FROM progressnote "
        SQL = SQL & " WHERE prog_saup = '" & sqlValue(selR.Saup) & "' "
        If Trim(Weibgu) <> "0" Then
            SQL = SQL & " AND prog_weibgu = '" & sqlValue(Weibgu) & "' "
        End If
        SQL = SQL & " AND prog_ymd >= '" & sqlValue(msR.Fymd) & "' "
        SQL = SQL & " AND prog_ymd <= '" & sqlValue(msR.Lymd) & "' "

        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Builds a fresh jnRecord carrying the patient, insurance and doctor fields of a jr row; all
    ''' other fields keep their Initialize values.
    ''' </summary>
    Private Function jnRecordSetting(ByVal jrR As jrRecord) As jnRecord
        Dim tR As jnRecord = Nothing

        tR.Initialize()

        tR.Saup = jrR.Saup
        tR.Weibgu = jrR.Weibgu
        tR.Chart = jrR.Chart

        tR.Yuhyung = jrR.Yuhyung
        tR.Jinchal = jrR.Jinchal

        tR.SaupKiho = jrR.SaupKiho
        tR.Suname = jrR.Suname
        tR.Jumin = jrR.Jumin
        tR.Jungno = jrR.Jungno
        tR.Piboname = jrR.Piboname
        tR.Jongbl = jrR.Jongbl
        tR.Gongje = jrR.Gongje
        tR.Gongsang = jrR.Gongsang
        tR.Username = jrR.Username

        jnRecordSetting = tR
    End Function

    ''' <summary>
    ''' A doctor qualifies when they started on or before Ymd and either have no stop date or
    ''' stopped on or after Ymd. The lowest qualifying code wins, and "80" is returned when none
    ''' qualifies.
    ''' </summary>
    Private Function jinchalCodeSeekH(ByVal Saup As String, ByVal Ymd As String) As String
        Dim SQL As String
        Dim dTbl As DataTable

        SQL = " SELECT doctor_code FROM doctor "
        SQL = SQL & " WHERE doctor_saup = '" & sqlValue(Saup) & "' "
        SQL = SQL & " AND (( doctor_jungji = '' AND doctor_ymd <= '" & sqlValue(Ymd) & "' ) "
        SQL = SQL & " OR ( doctor_jungji <> '' AND doctor_ymd <= '" & sqlValue(Ymd) & "' AND doctor_jungji >= '" & sqlValue(Ymd) & "' )) "

        SQL = SQL & " ORDER BY doctor_code ASC "

        dTbl = My_SELECT(myCon, SQL, WSREC.DBDir)

        If dTbl.Rows.Count < 1 Then
            jinchalCodeSeekH = "80"
        Else
            jinchalCodeSeekH = Trim(dTbl.Rows(0).Item("doctor_code") & "")
        End If
    End Function

    ''' <summary>
    ''' Fills jrR from one visit and writes it to the month's jr table (replacing the visit when it
    ''' is there already); jrR.Auto is the stored key afterwards. The patient's name, number and
    ''' insurance come from wj and bh; a visit whose insurance type the patient has no bh row of
    ''' gets one (bhNewInsert). The patient's last visit and doctor go to wj (injukUpdate).
    ''' </summary>
    Private Function jrStructureSetting(ByRef jrR As jrRecord, ByVal msR As monthSelectRecord, ByVal ktrR As kcomTreatmentRecord, ByVal drR As DataRow, ByVal Weibgu As String, Optional ByVal oHanbang As Boolean = False) As Boolean
        jrR.Initialize()
        jrR.Auto = 0
        jrR.Saup = Trim(selR.Saup)
        jrR.Weibgu = Trim(ktrR.Weibgu)
        jrR.Chart = ktrR.Chart
        ' This runs right after Initialize, so SaupKiho, Jongbl and Jungno hold their initial
        ' values when passed here.
        jrR.Yuhyung = kcomYuhyungSeek(ktrR.insuranGb, jrR.SaupKiho, jrR.Jongbl, jrR.Jungno)
        jrR.Ymd = ktrR.Ymd
        jrR.Dd = Mid(jrR.Ymd, 7, 2)
        ' Gwa holds the doctor's licence number.
        jrR.Jinchal = kcomJinchalSeek(ktrR.Gwa, jrR.Ymd, jrR.Kwamok, "", jrR.docKind, jrR.docMeonheo)
        ' Only Weibgu "2" derives Chojae from treatGb; every other visit is stored as "1".
        jrR.Chojae = IIf(Trim(jrR.Weibgu) = "2", kcomChojaeSeek(ktrR.treatGb), "1")
        jrR.Time = Microsoft.VisualBasic.Left(ktrR.jinTime, 4)
        jrR.Gongsang = ktrR.hcChk
        jrR.Gongje = "0"
        ' Etc9 to Etc11 copy the doctor values that kcomJinchalSeek returned through its ByRef
        ' arguments.
        jrR.Etc9 = jrR.Jinchal
        jrR.Etc10 = jrR.docKind
        jrR.Etc11 = jrR.docMeonheo
        ' SaupKiho, Jungno and Piboname are blanked here so that InjukSeek below supplies them.
        jrR.SaupKiho = ""
        jrR.Jungno = ""
        jrR.Piboname = ""
        ' Weibgu "1" gets "*"; otherwise the value is "01" when selR.yeweRegion is set, and empty
        ' when it is not.
        jrR.Yewe = IIf(Trim(jrR.Weibgu) = "1", "*", IIf(selR.yeweRegion, "01", ""))
        jrR.sjGubun = "0"
        jrR.Stat = "0"
        jrR.Simsa = "0"
        jrR.Gongdong = "0"
        ' When the lookup fails, a bh row is added and the lookup is repeated once; the second
        ' result is not checked.
        If InjukSeek(jrR.Chart, jrR.Yuhyung, jrR.Ymd, jrR.SaupKiho, jrR.Suname, jrR.Jumin, jrR.Jungno, jrR.Piboname, jrR.Jongbl, jrR.Sex, jrR.birthDay) = False Then
            bhNewInsert(jrR.Chart, jrR.Ymd, jrR.Yuhyung, jrR.SaupKiho, jrR.Jungno, jrR.Jongbl, jrR.Piboname)
            InjukSeek(jrR.Chart, jrR.Yuhyung, jrR.Ymd, jrR.SaupKiho, jrR.Suname, jrR.Jumin, jrR.Jungno, jrR.Piboname, jrR.Jongbl, jrR.Sex, jrR.birthDay)
        End If
        ' Only the first three characters of AgeCalculate's result are turned into a number.
        jrR.Age = Val(Microsoft.VisualBasic.Left(AgeCalculate(jrR.Ymd, jrR.birthDay), 3))
        jrR.encType = WSREC.Setup237

        ' A non-zero key from this lookup marks an existing visit. When it is 0 the row is new,
        ' and its key is read back after the insert.
        jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)
        jrTableInsert(msR.jinryoDbName, msR.jrTable, jrR)
        If jrR.Auto = 0 Then jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)

        Call injukUpdate(jrR)

        jrStructureSetting = True
    End Function

    ''' <summary>
    ''' Clears the jy rows tied to one visit by its key, chart and date; the Catch rethrows the
    ''' exception unchanged.
    ''' </summary>
    Private Sub jyDateDelete(ByVal jinryoDbName As String, ByVal jyTable As String, ByVal jrR As jrRecord)
        Dim SQL As String

        Try
            SQL = " DELETE FROM " & jyTable & " "
            SQL = SQL & " WHERE jy_jrauto = " & jrR.Auto & " "
            SQL = SQL & " AND jy_chart = '" & sqlValue(jrR.Chart) & "' "
            SQL = SQL & " AND jy_ymd = '" & sqlValue(jrR.Ymd) & "' "

            Call My_EXECUTE(myCon, SQL, jinryoDbName)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Takes the newest bh row of this chart and insurance type that starts on or before Startymd.
    ''' errmessage is written only on failure and is left untouched otherwise.
    ''' </summary>
    Private Function SagoymdSeek(ByRef errmessage As String, ByVal Chart As String, ByVal Yuhyung As String, ByVal Startymd As String) As String
        Dim SQL As String
        Dim dTbl As DataTable

        Dim Sagoymd As String

        SQL = " SELECT * FROM bh "
        SQL = SQL & " WHERE bh_chart = '" & sqlValue(Chart) & "' "
        SQL = SQL & " AND bh_yuhyung = '" & sqlValue(Yuhyung) & "' "
        SQL = SQL & " AND bh_chymd <= '" & sqlValue(Startymd) & "' "
        SQL = SQL & " ORDER BY bh_chymd DESC "

        dTbl = My_SELECT(myCon, SQL, WSREC.DBDir)

        If dTbl.Rows.Count < 1 Then
            errmessage = "산재로 등록된 인적내역이 없습니다.!!"
            Sagoymd = ""
        Else
            Sagoymd = Trim(dTbl.Rows(0).Item("bh_sagoymd") & "")
            ' A value like "20230105" formats to "2023-01-05" and passes; an empty value becomes
            ' 0, formats to "0000-00-00" and fails.
            If Not IsDate(Format(Val(Sagoymd), "0000-00-00")) Then
                errmessage = "재해발생 일자가 없거나 잘 못 입력되었습니다.!!"
                Sagoymd = ""
            End If
        End If

        dTbl = Nothing

        SagoymdSeek = Sagoymd
    End Function

    ''' <summary>
    ''' Finds the latest ich episode for the chart, ibymd and insurance type that started on or
    ''' before Ymd. It returns the start date and passes the end date and ch_jabo back by reference,
    ''' all empty when there is no match.
    ''' </summary>
    Private Function ichStartYmdSeek(ByVal Chart As String, ByVal Ibymd As String, ByVal Yuhyung As String, ByVal Ymd As String, ByRef Endymd As String, ByRef Jabo As String, Optional ByVal oHanbang As Boolean = False) As String
        Dim dTbl As DataTable = Nothing
        Dim SQL As String
        Dim Startymd As String

        Startymd = ""

        SQL = " SELECT ch_startymd, ch_endymd, ch_jabo FROM ich "
        SQL = SQL & " WHERE ch_chart = '" & sqlValue(Chart) & "' "
        SQL = SQL & " AND ch_ibymd = '" & sqlValue(Ibymd) & "' "
        SQL = SQL & " AND ch_yuhyung = '" & sqlValue(Yuhyung) & "' "
        SQL = SQL & " AND ch_startymd <= '" & sqlValue(Ymd) & "' "

        ' ch_kwamok is compared as text against '80': oHanbang selects codes from "80" upward,
        ' otherwise codes below it.
        If oHanbang Then
            SQL = SQL & " AND ch_kwamok >= '80' "
        Else
            SQL = SQL & " AND ch_kwamok < '80' "
        End If

        SQL = SQL & " ORDER BY ch_startymd DESC "

        dTbl = My_SELECT(myCon, SQL, WSREC.DBDir)

        If dTbl.Rows.Count < 1 Then
            Endymd = ""
            Jabo = ""
            ichStartYmdSeek = ""
        Else
            Startymd = Trim(dTbl.Rows(0).Item("ch_startymd") & "")
            Endymd = Trim(dTbl.Rows(0).Item("ch_endymd") & "")
            ' An open episode ends at its start month's NalsuGaesan2 day, e.g. a start of 20230310
            ' gives "202303" plus NalsuGaesan2(2023, 3).
            If Trim(Endymd) = "" Then
                Endymd = Microsoft.VisualBasic.Left(Startymd, 6) & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Startymd, 4)), Val(Mid(Startymd, 5, 2)))
            End If

            Jabo = Trim(dTbl.Rows(0).Item("ch_jabo") & "")

            ichStartYmdSeek = Startymd
        End If
    End Function
End Class
