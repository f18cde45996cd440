Imports pelnodexModCommon.modCommon
Imports pelnodexCalculateStructure

Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Fills msR for one month Ym (yyyymm), clipped to the selected range selR.Symd to selR.Eymd.
    ''' Fymd is the range start when Ym is the start month, and day 01 otherwise. Lymd is the range
    ''' end when Ym is the end month, and otherwise Ym followed by NalsuGaesan2's value for that
    ''' year and month. For example, with a range of 20230115 to 20230310 and Ym 202303, Fymd
    ''' becomes 20230301 and Lymd becomes 20230310. It returns True on every path.
    ''' </summary>
    Private Function monthSelectRecordSetting(ByRef msR As monthSelectRecord, ByVal Ym As String, ByVal hanGubun As String) As Boolean
        msR.Initialize()
        msR.Ym = Ym
        If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Symd, 6)) Then
            msR.Fymd = selR.Symd
            If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
                msR.Lymd = selR.Eymd
            Else
                msR.Lymd = Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Mid(Ym, 5, 2)))
            End If
        Else
            If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
                msR.Fymd = Ym & "01"
                msR.Lymd = selR.Eymd
            Else
                msR.Fymd = Ym & "01"
                msR.Lymd = Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Mid(Ym, 5, 2)))
            End If
        End If
        ' Each monthly table name is a fixed prefix plus the full yyyymm, so Ym 202303 gives
        ' jr202303, jc202303 and so on.
        msR.jrTable = "jr" & Ym
        msR.jcTable = "jc" & Ym
        msR.jnTable = "jn" & Ym
        msR.jsTable = "js" & Ym
        msR.jyTable = "jy" & Ym
        msR.kbTable = "kb" & Ym
        msR.syTable = "sy" & Ym
        ' hanGubun "1" picks the MisDir base and the "hjinryo" group, and any other value picks
        ' JinryoDir and "jinryo". In both cases the database name is that base followed by
        ' selR.Saup.
        If Trim(hanGubun) = "1" Then
            msR.jinryoDbName = WSREC.MisDir & selR.Saup
            msR.jinryoGu = "hjinryo"
        Else
            msR.jinryoDbName = WSREC.JinryoDir & selR.Saup
            msR.jinryoGu = "jinryo"
        End If

        ' All seven monthly tables pass through TableExist before jinryoDelete or the conversion
        ' touches them. The shown code ignores the result.
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jrTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jcTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jnTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jsTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jyTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.kbTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.syTable, True)

        ' Source names use two date forms. Left(Ym, 4) is the year, so 202303 gives nix2023 and
        ' list2023. Mid(Ym, 3, 4) is yymm, so 202303 gives ch_slip2303 and ps_head2303.
        msR.nixJDbName = "nix" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.nixLstTbl = "list" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.nixChHedTbl = "ch_head" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.nixChLicTbl = "ch_license" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.nixChMemTbl = "ch_slipmemo" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.nixChSlpTbl = "ch_slip" & Mid(Ym, 3, 4)
        msR.nixChDisTbl = "ch_dis" & Mid(Ym, 3, 4)
        msR.nixChDdyTbl = "ch_disday" & Mid(Ym, 3, 4)
        msR.nixChPreTbl = "ch_present" & Mid(Ym, 3, 4)
        msR.nixPsMemTbl = "ps_slipmemo" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.nixPsHedTbl = "ps_head" & Mid(Ym, 3, 4)
        msR.nixPsSlpTbl = "ps_slip" & Mid(Ym, 3, 4)
        msR.nixLabEtcTbl = "labetc" & Microsoft.VisualBasic.Left(Ym, 4)

        monthSelectRecordSetting = True
    End Function

    ''' <summary>
    ''' Validates the selection, opens the "nix" connection and checks the shared tables. It then
    ''' converts one month at a time from the end month back to the start month, updating the main
    ''' progress bar as it goes.
    ''' </summary>
    Private Sub cmdJinryoConv_Click(sender As Object, e As EventArgs) Handles cmdJinryoConv.Click
        Dim orgYm As String
        Dim orgYear As Integer, orgMonth As Integer
        Dim monthCount As Integer, currentCount As Integer
        Dim msR As monthSelectRecord = Nothing
        Dim nixConnect As SqlClient.SqlConnection = Nothing

        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""

        ' selectRecordSetting fills selR. Each check below exits before any table is touched and
        ' before the buttons are disabled.
        selectRecordSetting()
        If Trim(selR.Saup) = "" Then
            MsgBox("사업자를 선택하세요.!!", MsgBoxStyle.Information, "가 람 시 스 템 (주)")
            Exit Sub
        End If
        ' This is a string comparison, which orders correctly only because both values are
        ' eight-digit yyyymmdd strings.
        If Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!", MsgBoxStyle.Information, "가 람 시 스 템 (주)")
            Exit Sub
        End If

        ' A failed connection exits here, before buttonEnabled(False), so the form stays usable.
        If Not SQLConnection(nixConnect, selR.Server, "nix", selR.ID, selR.Password) Then
            Msg("Sql Server에 연결할 수 없습니다.", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)
        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ltcdrglist", True)
        TableExist(myCon, "", WSREC.DBDir, "pnelist", True)
        TableExist(myCon, "", WSREC.DBDir, "seplist", True)
        TableExist(myCon, "", WSREC.DBDir, "ns", True)
        TableExist(myCon, "", WSREC.DBDir, "nslogs", True)
        TableExist(myCon, "", WSREC.DBDir, "vs", True)
        TableExist(myCon, "", WSREC.DBDir, "vslog", True)
        TableExist(myCon, "", WSREC.DBDir, "progressnote", True)
        TableExist(myCon, "", WSREC.DBDir, "input", True)

        buttonEnabled(False)
        ' Counts calendar months inclusively. For 20230115 to 20230310, DateDiff("m") gives 2, and
        ' adding 1 gives 3. Format(Val(x), "0000-00-00") turns yyyymmdd into a string that
        ' DateDiff can parse.
        monthCount = DateDiff("m", Format(Val(selR.Symd), "0000-00-00"), Format(Val(selR.Eymd), "0000-00-00")) + 1
        currentCount = 0
        ' The loop runs backward from the end month and stops once orgYm drops below the start
        ' month's yyyymm. Because both are six-digit strings, string order matches date order.
        orgYm = Microsoft.VisualBasic.Left(selR.Eymd, 6)
        Do While Trim(orgYm) >= Trim(Microsoft.VisualBasic.Left(selR.Symd, 6))
            Call System.Windows.Forms.Application.DoEvents()

            orgYear = Val(Microsoft.VisualBasic.Left(orgYm, 4))
            orgMonth = Val(Mid(orgYm, 5, 2))
            ' monthSelectRecordSetting always returns True in the shown code, so every month in
            ' the range is processed.
            If monthSelectRecordSetting(msR, orgYm, selR.hanGubun) Then
                currentCount = currentCount + 1
                motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 데이터변환..."
                ' Deleting first when jinryoDelete is set makes a rerun of a month replace its
                ' rows rather than add to them.
                If selR.jinryoDelete Then
                    Call jinryoDelete(msR, selR.Weibgu)
                End If
                ' HistoryAdd runs only when jinryoConvStart reports success for this month.
                If jinryoConvStart(nixConnect, msR, selR.Weibgu, False) Then
                    Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                End If
                msR = Nothing
            End If
            ' For example, 2 of 3 months gives 66.67, which is shown as 67 %.
            motherForm.barMain.Value = CLng(currentCount / monthCount * 100)
            motherForm.barMain.Text = motherForm.barMain.Value & " %"
            ' Steps back one month and wraps January to December of the previous year, so 202301
            ' becomes 202212.
            orgMonth = orgMonth - 1
            If orgMonth < 1 Then
                orgYear = orgYear - 1
                orgMonth = 12
            End If
            orgYm = Format(orgYear, "0000") & Format(orgMonth, "00")
        Loop

        buttonEnabled(True)

        ' The nix connection is closed only when the loop finishes normally.
        nixConnect.Close()
        nixConnect = Nothing
        MsgBox("진료자료 변환 작업이 완료되었습니다.!!", MsgBoxStyle.Information, "가 람 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Removes the selected business's rows for one month from the seven monthly tables and from
    ''' ns, vs and progressnote. Most of these deletes are limited to Fymd through Lymd.
    ''' </summary>
    Private Sub jinryoDelete(ByVal msR As monthSelectRecord, ByVal Weibgu As String)
        Dim SQL As String

        SQL = " DELETE FROM " & msR.jrTable & " "
        SQL = SQL & " WHERE jr_saup = '" & selR.Saup & "' "
        ' When Weibgu is "0", no weibgu filter is added, so rows of every weibgu value are
        ' deleted. Any other value restricts the delete to that value. The same rule repeats for
        ' each table below.
        If Trim(Weibgu) <> "0" Then SQL = SQL & " AND jr_weibgu = '" & Weibgu & "' "
        SQL = SQL & " AND jr_ymd >= '" & msR.Fymd & "' "
        SQL = SQL & " AND jr_ymd <= '" & msR.Lymd & "' "
        Call My_EXECUTE(myCon, SQL, msR.jinryoDbName)

        SQL = " DELETE FROM " & msR.jcTable & " "
        SQL = SQL & " WHERE jc_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then SQL = SQL & " AND jc_weibgu = '" & Weibgu & "' "
        SQL = SQL & " AND jc_ymd >= '" & msR.Fymd & "' "
        SQL = SQL & " AND jc_ymd <= '" & msR.Lymd & "' "
        Call My_EXECUTE(myCon, SQL, msR.jinryoDbName)

        ' The jn delete has no date condition. It therefore removes every row for the business in
        ' that month's jn table, even when Fymd to Lymd covers only part of the month.
        SQL = " DELETE FROM " & msR.jnTable & " "
        SQL = SQL & " WHERE jn_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then SQL = SQL & " AND jn_weibgu = '" & Weibgu & "' "
        Call My_EXECUTE(myCon, SQL, msR.jinryoDbName)

        SQL = " DELETE FROM " & msR.jsTable & " "
        SQL = SQL & " WHERE js_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then SQL = SQL & " AND js_weibgu = '" & Weibgu & "' "
        SQL = SQL & " AND js_ymd >= '" & msR.Fymd & "' "
        SQL = SQL & " AND js_ymd <= '" & msR.Lymd & "' "
        Call My_EXECUTE(myCon, SQL, msR.jinryoDbName)

        SQL = " DELETE FROM " & msR.jyTable & " "
        SQL = SQL & " WHERE jy_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then SQL = SQL & " AND jy_weibgu = '" & Weibgu & "' "
        SQL = SQL & " AND jy_ymd >= '" & msR.Fymd & "' "
        SQL = SQL & " AND jy_ymd <= '" & msR.Lymd & "' "
        Call My_EXECUTE(myCon, SQL, msR.jinryoDbName)

        SQL = " DELETE FROM " & msR.kbTable & " "
        SQL = SQL & " WHERE kb_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then SQL = SQL & " AND kb_weibgu = '" & Weibgu & "' "
        SQL = SQL & " AND kb_ymd >= '" & msR.Fymd & "' "
        SQL = SQL & " AND kb_ymd <= '" & msR.Lymd & "' "
        Call My_EXECUTE(myCon, SQL, msR.jinryoDbName)

        SQL = " DELETE FROM " & msR.syTable & " "
        SQL = SQL & " WHERE sy_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then SQL = SQL & " AND sy_weibgu = '" & Weibgu & "' "
        SQL = SQL & " AND sy_ymd >= '" & msR.Fymd & "' "
        SQL = SQL & " AND sy_ymd <= '" & msR.Lymd & "' "
        Call My_EXECUTE(myCon, SQL, msR.jinryoDbName)

        ' ns and vs are cleared unless Weibgu is "2", and they are never filtered by Weibgu. They
        ' live in WSREC.DBDir, not in the monthly database.
        If Trim(Weibgu) <> "2" Then  '간호
            SQL = " DELETE FROM ns "
            SQL = SQL & " WHERE ns_saup = '" & selR.Saup & "' "
            SQL = SQL & " AND ns_ymd >= '" & msR.Fymd & "' "
            SQL = SQL & " AND ns_ymd <= '" & msR.Lymd & "' "
            Call My_EXECUTE(myCon, SQL, WSREC.DBDir)

            SQL = " DELETE FROM vs "
            SQL = SQL & " WHERE vs_saup = '" & selR.Saup & "' "
            SQL = SQL & " AND vs_ymd >= '" & msR.Fymd & "' "
            SQL = SQL & " AND vs_ymd <= '" & msR.Lymd & "' "
            Call My_EXECUTE(myCon, SQL, WSREC.DBDir)
        End If

        ' progressnote also lives in WSREC.DBDir, but unlike ns and vs it uses the Weibgu filter
        ' and is cleared for every Weibgu value.
        SQL = " DELETE FROM progressnote "
        SQL = SQL & " WHERE prog_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then SQL = SQL & " AND prog_weibgu = '" & Weibgu & "' "
        SQL = SQL & " AND prog_ymd >= '" & msR.Fymd & "' "
        SQL = SQL & " AND prog_ymd <= '" & msR.Lymd & "' "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Copies the patient and insurance header fields from jrR into a freshly initialized jn
    ''' record. Every other field keeps its Initialize default.
    ''' </summary>
    Private Function jnRecordSetting(ByVal jrR As clsCalculateStructure.jrRecord) As clsCalculateStructure.jnRecord
        Dim jnR As clsCalculateStructure.jnRecord
        jnR = Nothing
        jnR.Initialize()
        jnR.Saup = jrR.Saup
        jnR.Weibgu = jrR.Weibgu
        jnR.Chart = jrR.Chart
        jnR.Yuhyung = jrR.Yuhyung
        jnR.Jinchal = jrR.Jinchal
        jnR.SaupKiho = jrR.SaupKiho
        jnR.Suname = jrR.Suname
        jnR.Jumin = jrR.Jumin
        jnR.Jungno = jrR.Jungno
        jnR.Piboname = jrR.Piboname
        jnR.Jongbl = jrR.Jongbl
        jnR.Gongje = jrR.Gongje
        jnR.Gongsang = jrR.Gongsang
        jnR.Username = jrR.Username

        jnRecordSetting = jnR
    End Function

    ''' <summary>
    ''' Maps nxGongsang values 1 through 6 to fixed codes, and any other value returns oGongsang
    ''' unchanged. In Case 1 the number 4 is converted to the string "4".
    ''' </summary>
    Private Function nixGongsangSeek(ByVal nxGongsang As Integer, ByVal oGongsang As String) As String
        Select Case nxGongsang
            Case 1
                nixGongsangSeek = 4 '자격
                Exit Function
            Case 2
                nixGongsangSeek = "H" '의료보호(1,2종)
                Exit Function
            Case 3
                nixGongsangSeek = "C" '산재
                Exit Function
            Case 4
                nixGongsangSeek = "E" '교통사고
                Exit Function
            Case 5
                nixGongsangSeek = "F" '기타
                Exit Function
            Case 6
                nixGongsangSeek = "G" '보훈
                Exit Function
        End Select
        nixGongsangSeek = oGongsang
    End Function

    Private Function jrStructureSetting(ByRef jrR As clsCalculateStructure.jrRecord, ByVal msR As monthSelectRecord, ByVal nlR As nixListRecord,
                                ByVal drR As DataRow, Optional ByVal oHanbang As Boolean = False) As Boolean

        jrStructureSetting = True
    End Function

    ''' <summary>
    ''' Deletes the jy rows tied to one jr record, matched by its Auto, chart and date. Any
    ''' exception is caught and ignored, so the caller continues either way.
    ''' </summary>
    Private Sub jyDateDelete(ByVal jinryoDbName As String, ByVal jyTable As String, ByVal jrR As clsCalculateStructure.jrRecord)
        Try
            Dim SQL As String
            SQL = " DELETE FROM " & jyTable & " "
            SQL = SQL & " WHERE jy_jrauto = " & jrR.Auto & " "
            SQL = SQL & " AND jy_chart = '" & jrR.Chart & "' "
            SQL = SQL & " AND jy_ymd = '" & jrR.Ymd & "' "
            Call My_EXECUTE(myCon, SQL, jinryoDbName)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Takes bh_sagoymd from the newest bh row for this chart and type dated on or before Startymd.
    ''' When no row exists, or the value is not a valid date once formatted as 0000-00-00 (for
    ''' example "20230230"), it returns "" and sets errmessage. On success errmessage is left
    ''' unchanged.
    ''' </summary>
    Private Function SagoymdSeek(ByRef errmessage As String, ByVal Chart As String, ByVal Yuhyung As String, ByVal Startymd As String) As String
        Dim dt As DataTable
        Dim SQL As String
        SQL = " SELECT * FROM bh "
        SQL = SQL & " WHERE bh_chart = '" & Chart & "' "
        SQL = SQL & " AND bh_yuhyung = '" & Yuhyung & "' "
        SQL = SQL & " AND bh_chymd <= '" & Startymd & "' "
        SQL = SQL & " ORDER BY bh_chymd DESC "
        dt = My_SELECT(myCon, SQL, WSREC.DBDir)
        Dim sagoYmd As String
        If dt.Rows.Count < 1 Then
            errmessage = "산재로 등록된 인적내역이 없습니다.!!"
            sagoYmd = ""
        Else
            sagoYmd = Trim(dt.Rows(0)("bh_sagoymd") & "")
            If Not IsDate(Format(Val(sagoYmd), "0000-00-00")) Then
                errmessage = "재해발생 일자가 없거나 잘 못 입력되었습니다.!!"
                sagoYmd = ""
            End If
        End If
        dt = Nothing
        SagoymdSeek = sagoYmd
    End Function

    ''' <summary>
    ''' Returns the start date of the newest ich row for this chart, admission date and type whose
    ''' start is on or before Ymd, and sets Endymd and Jabo through ByRef. oHanbang selects kwamok
    ''' values of '80' and above, and otherwise values below '80', compared as strings. When no row
    ''' matches, all three results are "".
    ''' </summary>
    Private Function ichStartYmdSeek(ByVal Chart As String, ByVal Ibymd As String, ByVal Yuhyung As String, ByVal Ymd As String,
                                     ByRef Endymd As String, ByRef Jabo As String, Optional ByVal oHanbang As Boolean = False) As String
        Dim dt As DataTable = Nothing
        Dim SQL As String
        Dim startYmd As String = ""
        SQL = " SELECT ch_startymd, ch_endymd, ch_jabo FROM ich "
        SQL = SQL & " WHERE ch_chart = '" & Chart & "' "
        SQL = SQL & " AND ch_ibymd = '" & Ibymd & "' "
        SQL = SQL & " AND ch_yuhyung = '" & Yuhyung & "' "
        SQL = SQL & " AND ch_startymd <= '" & Ymd & "' "
        If oHanbang Then
            SQL = SQL & " AND ch_kwamok >= '80' "
        Else
            SQL = SQL & " AND ch_kwamok < '80' "
        End If
        SQL = SQL & " ORDER BY ch_startymd DESC "
        dt = My_SELECT(myCon, SQL, WSREC.DBDir)
        If dt.Rows.Count < 1 Then
            Endymd = ""
            Jabo = ""
            ichStartYmdSeek = ""
        Else
            startYmd = Trim(dt.Rows(0)("ch_startymd") & "")
            Endymd = Trim(dt.Rows(0)("ch_endymd") & "")
            ' A blank end date is filled from the start month. For example, a start of 20230305
            ' gives 202303 followed by NalsuGaesan2's value for 2023 and 3.
            If Trim(Endymd) = "" Then
                Endymd = Microsoft.VisualBasic.Left(startYmd, 6) & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(startYmd, 4)), Val(Mid(startYmd, 5, 2)))
            End If
            Jabo = Trim(dt.Rows(0)("ch_jabo") & "")
            ichStartYmdSeek = startYmd
        End If
    End Function
End Class
