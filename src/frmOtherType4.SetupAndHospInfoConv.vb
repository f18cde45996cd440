' Collects connection and option settings from the form's controls and runs one of several
' conversions that copy data from a SQL Server source database into the target reached through
' myCon. Every conversion button goes through cmdConv1_Click. It first calls selectRecordSetting
' to load selR and tblR from the controls, then opens the source connection, disables the tab and
' dispatches on the button's Tag. firstSetting fills the combo boxes whose leading codes
' selectRecordSetting later cuts apart. hospInfoConv shows the common pattern: it reads source
' rows and writes each value as a setup entry keyed by a group code and an item code.
Imports MySql.Data.MySqlClient
Imports pelnodexModCommon.modCommon
Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

    Function firstSetting() As Boolean
        ' The server box starts with COMNAME, and the login fields start with placeholder text.
        ' selectRecordSetting reads these boxes only when a conversion is started.
        txtServer.Text = COMNAME
        txtID.Text = "demouser"
        txtPassword.Text = "YOUR_PASSWORD"

        ' Format returns text, which is converted back to a Date on assignment. Both pickers
        ' therefore start at today with no time part.
        dtpSymd.Value = Format(Now, "yyyy-MM-dd")
        dtpEymd.Value = Format(Now, "yyyy-MM-dd")

        With cmbYh
            .Items.Add("0 양방자료")
            .Items.Add("1 한방자료")
            .Text = "0 양방자료"
        End With

        With cmbSaup
            .Items.Add("01 사업자")
            .Items.Add("02 사업자")
            .Text = "01 사업자"
            ' The business combo is disabled, so the user cannot change it. Only
            ' cmbYh_DropDownClosed changes its text.
            .Enabled = False
        End With

        selR.Initialize()


        ' The function has no failure path and always returns True.
        firstSetting = True
    End Function
    ''' <summary>
    ''' Rebuilds selR and tblR from the current controls. Because cmdConv1_Click calls it before
    ''' every conversion, each conversion sees the form as it is at that moment.
    ''' </summary>
    Private Sub selectRecordSetting()

        With selR
            .Server = Trim(txtServer.Text)
            .ID = Trim(txtID.Text)
            .Password = Trim(txtPassword.Text)

            ' "0" is the default when none of the three option buttons is checked. Otherwise the
            ' value is "1", "2" or "3", which hospInfoConv matches case by case.
            .hosGubun = "0"
            If optMedical.Checked = True Then
                .hosGubun = "1"
            ElseIf optLongterm.Checked = True Then
                .hosGubun = "2"
            ElseIf optHanbang.Checked = True Then
                .hosGubun = "3"
            End If

            .chartToIlyun = False
            If chkIlyun.Checked = True Then .chartToIlyun = True

            .brainEMR = False
            If chkBrainEMR.Checked = True Then .brainEMR = True

            .patientInfoInsert = False
            If chkPerson.Checked = True Then .patientInfoInsert = True

            .replaceChar = Trim(txtChar.Text)

            ' Only the leading code of the combo text is kept, and anything except "1" becomes
            ' "0". For example, "1 한방자료" gives "1", while "0 양방자료" or empty text gives "0".
            .hanGubun = Microsoft.VisualBasic.Left(cmbYh.Text, 1)
            If Trim(.hanGubun) <> "1" Then .hanGubun = "0"
            ' The first two characters are kept. For example, "02 사업자" gives "02", and empty text
            ' gives "".
            .Saup = Microsoft.VisualBasic.Left(cmbSaup.Text, 2)
            .Weibgu = "0"
            If optIb.Checked = True Then
                .Weibgu = "1"
            ElseIf optWe.Checked = True Then
                .Weibgu = "2"
            End If
            ' Both dates are stored as eight-digit yyyyMMdd text, not as Date values.
            .Symd = Format(dtpSymd.Value, "yyyyMMdd")
            .Eymd = Format(dtpEymd.Value, "yyyyMMdd")


            .jinryoDelete = False
            If chkDel.Checked = True Then .jinryoDelete = True
            .autoSugaNotInsert = False
            If chkNotAuto.Checked = True Then .autoSugaNotInsert = True
            .yeweRegion = False
            If chkYewe.Checked = True Then .yeweRegion = True
            .encryptExcel = ""
            ' encryptExcel stays an empty string unless the checkbox is ticked, in which case it
            ' is "H".
            If chkEncrytion.Checked = True Then .encryptExcel = "H"
        End With

        ' Every source table name is chosen from selR.brainASP, which this method reads but does
        ' not assign. When it is True the asp-prefixed names are used, otherwise the w-prefixed
        ' names.
        With tblR
            .medmTbl = IIf(selR.brainASP = True, "aspmedm", "wmedm")
            .dctrTbl = IIf(selR.brainASP = True, "aspdctr", "wdctr")
            .bedmTbl = IIf(selR.brainASP = True, "aspbedm", "wbedm")

            .orgmTbl = IIf(selR.brainASP = True, "asporgm", "worgm")
            .chamTbl = IIf(selR.brainASP = True, "aspcham", "wcham")
            .chamEtcTbl = IIf(selR.brainASP = True, "aspchametc", "wchametc")
            .chaoTbl = IIf(selR.brainASP = True, "aspchao", "wchao")
            .iinfTbl = IIf(selR.brainASP = True, "aspiinf", "wiinf")
            .iinfsTbl = IIf(selR.brainASP = True, "aspiinfs", "wiinfs")
            .bhisTbl = IIf(selR.brainASP = True, "aspbhis", "wbhis")
            .suorTbl = IIf(selR.brainASP = True, "aspsuor", "wsuor")
            .mommTbl = IIf(selR.brainASP = True, "aspmomm", "wmomm")
            .momnTbl = IIf(selR.brainASP = True, "aspmomu", "wmomn")
            .danbTbl = IIf(selR.brainASP = True, "aspdanb", "wdanb")
            .danjTbl = IIf(selR.brainASP = True, "aspdanj", "wdanj")
            .daniTbl = IIf(selR.brainASP = True, "aspdani", "wdani")
            .ijubTbl = IIf(selR.brainASP = True, "aspijub", "wijub")
            .ichbTbl = IIf(selR.brainASP = True, "aspichb", "wichb")
            .idisTbl = IIf(selR.brainASP = True, "aspidis", "widis")
            .idamTbl = IIf(selR.brainASP = True, "aspidam", "widam")
            .ojubTbl = IIf(selR.brainASP = True, "aspojub", "wojub")
            .odisTbl = IIf(selR.brainASP = True, "aspodis", "wodis")
            .odamTbl = IIf(selR.brainASP = True, "aspodam", "wodam")
            .cbangTbl = IIf(selR.brainASP = True, "aspcbang", "wcbang")
            .ochbTbl = IIf(selR.brainASP = True, "aspochb", "wochb")
        End With

    End Sub

    Private Sub buttonEnabled(ByVal nEnabled As Boolean)
        tabConv.Enabled = nEnabled

    End Sub
    ''' <summary>
    ''' Looks up one patient in wj by chart number and returns the fields through the ByRef
    ''' arguments. If no row matches, all four outputs are set to empty strings. If several rows
    ''' match, only the first is used.
    ''' </summary>
    Private Sub injukRead(ByVal Chart As String, ByRef Suname As String, ByRef Jumin As String, ByRef birthDay As String, ByRef Sex As String)
        Dim sql As String
        Dim tmpDtbl As DataTable

        ' The Decryptsql expression must still produce a column named wj_jumin, because the value
        ' is read back under that name below.
        sql = " SELECT wj_suname, " & Decryptsql("wj_jumin", "wj_jumin") & ", wj_birthday, wj_sex, wj_enctype FROM wj "
        ' Backslashes are doubled and single quotes are doubled, so a chart such as A'1 becomes
        ' the literal 'A''1' inside the query. Appending "" turns Nothing into an empty string.
        sql = sql & " WHERE wj_chart = '" & Replace(Replace(Chart & "", "\", "\\"), "'", "''") & "' "

        tmpDtbl = My_SELECT(myCon, sql, WSREC.DBDir)

        If tmpDtbl.Rows.Count < 1 Then
            Suname = ""
            Jumin = ""
            birthDay = ""
            Sex = ""
            tmpDtbl = Nothing
            Exit Sub
        End If
        Suname = Trim(tmpDtbl.Rows(0).Item("wj_suname") & "")
        ' The stored number is decrypted using that row's own wj_enctype, so rows encrypted in
        ' different ways can be read side by side.
        Jumin = DecryptValue(Trim(tmpDtbl.Rows(0).Item("wj_jumin") & ""), Trim(tmpDtbl.Rows(0).Item("wj_enctype") & ""))
        birthDay = Trim(tmpDtbl.Rows(0).Item("wj_birthday") & "")
        Sex = Trim(tmpDtbl.Rows(0).Item("wj_sex") & "")
        tmpDtbl = Nothing
    End Sub

    Private Sub cmbYh_DropDownClosed(sender As Object, e As EventArgs) Handles cmbYh.DropDownClosed
        ' A "1" selection sets the business to "02", and any other selection sets it to "01",
        ' as the form starts; a 한방병원 pairs them the other way, as doctorConv does.
        If (Trim(Microsoft.VisualBasic.Left(cmbYh.Text, 1)) = "1") <> optHanbang.Checked Then
            cmbSaup.Text = "02 사업자"
        Else
            cmbSaup.Text = "01 사업자"
        End If
    End Sub

    Private Sub lblBase_Click(sender As Object, e As EventArgs) Handles lblBase.Click
        txtServer.Text = "192.168.1.195"
        txtID.Text = "sa"
        txtPassword.Text = "YOUR_PASSWORD"
    End Sub


    ''' <summary>
    ''' The thirteen conversion buttons share this handler, and Val(sender.Tag) picks the work. A
    ''' Tag that is missing or not numeric gives 0, which matches no case, so the connection is only
    ''' opened and closed.
    ''' </summary>
    Private Sub cmdConv1_Click(sender As Object, e As EventArgs) Handles cmdConv1.Click,
                                                                         cmdConv2.Click,
                                                                         cmdConv3.Click,
                                                                         cmdConv4.Click,
                                                                         cmdConv5.Click,
                                                                         cmdConv6.Click,
                                                                         cmdConv7.Click,
                                                                         cmdConv8.Click,
                                                                         cmdConv9.Click,
                                                                         cmdConv10.Click,
                                                                         cmdConv11.Click,
                                                                         cmdConv12.Click,
                                                                         cmdConv13.Click
        Dim msCon As SqlClient.SqlConnection = Nothing
        Dim subCon As SqlClient.SqlConnection = Nothing

        selectRecordSetting()
        ' The source connection goes to the brwonmu database. If it fails, the handler leaves
        ' before the tab is disabled, so nothing needs to be undone.
        If SQLConnection(msCon, selR.Server, "brwonmu", selR.ID, selR.Password) = False Then
            Exit Sub
        End If

        buttonEnabled(False)
        ' The Finally block runs even when a conversion throws or a case exits early, so the tab
        ' is always re-enabled and the open connections are closed.
        Try
        Select Case Val(sender.Tag)
            Case 1
                hospInfoConv(msCon)

            Case 2
                doctorConv(msCon)

            Case 3
                bsConv(msCon)

            Case 4
                saupKihoConv(msCon)

            Case 5
                ' Case 5 does not use msCon, yet a working source connection is still required to
                ' reach this point.
                injukFileUpload()

            Case 6
                injukConv(msCon)

            Case 7
                itConv(msCon)

            Case 8
                sutakConv(msCon)

            Case 9
                yakSugaConv(msCon)

            Case 10

                ' Each target table is checked by TableExist on myCon before mcConv and the
                ' follow-up steps write to it.
                Call TableExist(myCon, "", WSREC.DBDir, "mc", True)
                Call TableExist(myCon, "", WSREC.DBDir, "mcc", True)
                Call TableExist(myCon, "", WSREC.DBDir, "mce", True)

                Call TableExist(myCon, "", WSREC.DBDir, "hmc", True)
                Call TableExist(myCon, "", WSREC.DBDir, "hmcc", True)
                Call TableExist(myCon, "", WSREC.DBDir, "hmce", True)
                Call TableExist(myCon, "", WSREC.DBDir, "groupbase", True)

                mcConv(msCon)

                ' Lab, X-ray and hotkey data come from a second database, brocs, opened only after
                ' mcConv has finished with msCon.
                If SQLConnection(subCon, selR.Server, "brocs", selR.ID, selR.Password) = False Then
                    subCon = Nothing
                    ' This path re-enables the tab and closes msCon itself before Exit Sub.
                    buttonEnabled(True)
                    msCon.Close()
                    ' Clearing msCon matters because Finally still runs on this Exit Sub. Its
                    ' IsNot Nothing check then skips a second Close.
                    msCon = Nothing
                    Exit Sub
                End If

                mcConvLab(subCon)
                mcConvXray(subCon)
                ' The hotkey step needs both connections, so it runs while msCon and subCon are
                ' both open.
                mcConvHotkey(msCon, subCon)

                ' subCon exists only for this case, so it is closed here. The shared cleanup
                ' closes it only when this case stops early.
                subCon.Close()
                ' Clearing subCon makes the Finally block skip it, so it is not closed twice.
                subCon = Nothing

                MsgBox("묶음코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예시시스템 (주)")

            Case 11
                yongbupConv(msCon)

            Case 12
                yakSugaConvH(msCon)

            Case 13
                dementiaResultListConv(msCon)

        End Select
        Finally
            ' subCon is closed first, the tab is re-enabled, and then msCon is closed.
            If subCon IsNot Nothing Then subCon.Close()
            buttonEnabled(True)
            If msCon IsNot Nothing Then msCon.Close()
            msCon = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Copies hospital master data from wmedm into setup entries. Detail group "01" holds most
    ''' items, and group "00" holds hospital-wide flags.
    ''' </summary>
    Private Sub hospInfoConv(ByVal msCon As SqlClient.SqlConnection)
        Dim sql As String
        Dim tmpDtbl As DataTable

        Dim getDetail As String, nBarthday As String
        ' The setup table is checked before any entries are written.
        Call TableExist(myCon, "", WSREC.DBDir, "setup", True)

        getDetail = "01"

        sql = " SELECT * FROM wmedm "
        ' Rows are handled newest medm_s_date first. With several rows, every key is written once
        ' per row, so the oldest row's values are written last.
        sql = sql & " ORDER BY medm_s_date DESC "
        tmpDtbl = MSSQL_SELECT(msCon, sql, "")

        If tmpDtbl.Rows.Count > 0 Then
            For Each DR As DataRow In tmpDtbl.Rows
                ' nBarthday is reused as a scratch holder for whichever field is being written
                ' next.
                nBarthday = Trim(DR.Item("medm_key") & "")
                setupTableInsert(getDetail, "001", nBarthday)
                nBarthday = Trim(DR.Item("medm_sanjisa") & "")
                setupTableInsert(getDetail, "002", nBarthday)
                nBarthday = Trim(DR.Item("medm_h_name") & "")
                ' The hospital name goes to three keys: 00/001, 01/003 and 01/005. The owner
                ' likewise goes to 006, 015 and 024.
                setupTableInsert("00", "001", nBarthday)
                setupTableInsert(getDetail, "003", nBarthday)
                setupTableInsert(getDetail, "005", nBarthday)
                nBarthday = Trim(DR.Item("medm_owner") & "")
                setupTableInsert(getDetail, "006", nBarthday)
                setupTableInsert(getDetail, "015", nBarthday)
                setupTableInsert(getDetail, "024", nBarthday)
                nBarthday = Trim(DR.Item("medm_mk_no") & "")
                setupTableInsert(getDetail, "007", nBarthday)
                nBarthday = Trim(DR.Item("medm_tel") & "")
                setupTableInsert(getDetail, "008", nBarthday)
                nBarthday = Trim(DR.Item("medm_fax") & "")
                setupTableInsert(getDetail, "009", nBarthday)
                nBarthday = Trim(DR.Item("medm_posm") & "")
                setupTableInsert(getDetail, "011", nBarthday)
                nBarthday = Trim(DR.Item("medm_juso") & "")
                setupTableInsert(getDetail, "012", nBarthday)
                ' Only the first six characters of the trimmed medm_jumin value are stored.
                nBarthday = Microsoft.VisualBasic.Left(Trim(DR.Item("medm_jumin") & ""), 6)
                setupTableInsert(getDetail, "025", nBarthday)
                ' hosGubun is always "0" to "3" here, because selectRecordSetting sets it just
                ' before. For example, with optLongterm checked it is "2", so 01/026 gets "Y" and
                ' 00/111 gets a fixed flag string. "0" alone writes 의원, 1 and L; the other three
                ' write 병원, 2 and M.
                Select Case Trim(selR.hosGubun)
                    Case "0"
                        setupTableInsert("00", "003", "")
                        setupTableInsert("00", "111", "")
                        setupTableInsert(getDetail, "013", "의원")
                        setupTableInsert(getDetail, "014", "1")
                        setupTableInsert(getDetail, "026", "")
                        setupTableInsert(getDetail, "031", "L")
                        setupTableInsert(getDetail, "032", "")
                    Case "1"
                        setupTableInsert("00", "003", "")
                        setupTableInsert("00", "111", "")
                        setupTableInsert(getDetail, "013", "병원")
                        setupTableInsert(getDetail, "014", "2")
                        setupTableInsert(getDetail, "026", "")
                        setupTableInsert(getDetail, "031", "M")
                        setupTableInsert(getDetail, "032", "")
                    Case "2"
                        setupTableInsert("00", "003", "Y")
                        setupTableInsert("00", "111", "Y,20071231")
                        setupTableInsert(getDetail, "013", "병원")
                        setupTableInsert(getDetail, "014", "2")
                        setupTableInsert(getDetail, "026", "Y")
                        setupTableInsert(getDetail, "031", "M")
                        setupTableInsert(getDetail, "032", "")
                    Case "3"
                        setupTableInsert("00", "003", "Y,Y,Y")
                        setupTableInsert("00", "111", "")
                        setupTableInsert(getDetail, "013", "병원")
                        setupTableInsert(getDetail, "014", "2")
                        setupTableInsert(getDetail, "026", "")
                        setupTableInsert(getDetail, "031", "M")
                        setupTableInsert(getDetail, "032", "Y")
                End Select

                setupTableInsert(getDetail, "043", "Y")
            Next
        End If
        tmpDtbl = Nothing

        ' Even when wmedm has no rows, this flag is still written and the completion message still
        ' appears.
        setupTableInsert("00", "171", "Y")
        MsgBox("병원정보 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "예시시스템 (주)")
    End Sub
End Class
