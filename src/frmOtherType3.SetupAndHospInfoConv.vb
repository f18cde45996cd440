' Converts data from a SQL Server source into local tables, with one conversion per button. Each
' click first copies the form's options into selR and picks the source table names into tblR. It
' then opens a SQL Server connection from the entered credentials and runs the conversion chosen
' by the button's Tag. The conversion tab is disabled while the job runs, and afterwards the tab
' is re-enabled and the connection closed. The hospital-information conversion copies fields from
' the medm master table into the local setup table under group and item codes. injukRead looks up
' a patient's identity fields in the local wj table by chart number.
Imports System.Data.SqlClient
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports pelnodexCalculateStructure
Imports pelnodexCalculateStructure.CalcuETCday
Imports pelnodexCalculateStructure.calcuInterface
Imports pelnodexModCommon.modCommon
Imports pelnodexModCommon.modCommon.modTables
Imports pelnodexModCommon.clsFile
Imports pelnodexModCommon.clsString
Imports pelnodexModCommon.modEncrypt

Partial Public Class frmOtherType3
    Inherits DevComponents.DotNetBar.OfficeForm

#Region " 전역변수 "

#End Region

    ''' <summary>
    ''' Fills the server, ID and password boxes and sets both date pickers to today. It fills the
    ''' two combos and selects their first items, then resets selR. It returns True on every path.
    ''' The business combo is disabled, so the Saup value stays "01" unless code changes it.
    ''' </summary>
    Public Function firstSetting() As Boolean
        txtServer.Text = COMNAME
        txtID.Text = "ixnenex"
        txtPassword.Text = "<password>"

        dtpSymd.Value = Format(Now, "yyyy-MM-dd")
        dtpEymd.Value = Format(Now, "yyyy-MM-dd")

        ' The leading digits of each combo item are what selectRecordSetting reads with Left, so
        ' edited item text must keep its code prefix.
        With Me.cmbYh
            .Items.Add("0 양방자료")
            .Items.Add("1 한방자료")
            .Text = "0 양방자료"
        End With
        With Me.cmbSaup
            .Items.Add("01 사업자")
            .Items.Add("02 사업자")
            .Text = "01 사업자"
            .Enabled = False
        End With
        selR.Initialize()

        firstSetting = True
    End Function

    ''' <summary>
    ''' Runs at the start of every conversion click, so option changes made between clicks take
    ''' effect. It also fills tblR, so it must run before any conversion routine reads a table name.
    ''' </summary>
    Private Sub selectRecordSetting()
        With selR
            .Server = Trim(txtServer.Text)
            .ID = Trim(txtID.Text)
            .Password = Trim(txtPassword.Text)

            '2014.02.25
            '어떤 자료를 변환할 것인지 대한 설정
            .hosGubun = "0"
            If optMedical.Checked = True Then
                .hosGubun = "1"
            ElseIf optLongterm.Checked = True Then
                .hosGubun = "2"
            ElseIf optHanbang.Checked = True Then
                .hosGubun = "3"
            End If

            '2011.5.11
            '차트번호로 환자이력 지정하여 변환기능 추가
            .chartToIlyun = False
            If chkIlyun.Checked = True Then
                .chartToIlyun = True
            End If

            '2015.11.18 : 두뇌 EMR 설정 추가
            .brainEMR = False
            If chkBrainEMR.Checked = True Then
                .brainEMR = True
            End If

            .patientInfoInsert = False
            If chkPerson.Checked = True Then
                .patientInfoInsert = True
            End If

            '2015.10.30
            'bring ASP설정 추가
            .brainASP = False
            If chkASP.Checked = True Then
                .brainASP = True
            End If

            .replaceChar = Trim(txtChar.Text)
            ' Only the first character of the combo text is kept, and anything other than "1"
            ' collapses to "0". For example, "1 한방자료" gives "1", and a blank or typed value gives
            ' "0".
            .hanGubun = Microsoft.VisualBasic.Left(cmbYh.Text, 1)
            If Trim(.hanGubun) <> "1" Then
                .hanGubun = "0"
            End If

            ' Takes the two-character code, so "01 사업자" gives "01".
            .Saup = Microsoft.VisualBasic.Left(cmbSaup.Text, 2)

            ' "0" means neither option is checked, "1" means optIb and "2" means optWe.
            .Weibgu = "0"
            If optIb.Checked = True Then
                .Weibgu = "1"
            ElseIf optWe.Checked = True Then
                .Weibgu = "2"
            End If

            ' Both dates become eight-digit year-month-day strings with no separators.
            .Symd = Format(dtpSymd.Value, "yyyyMMdd")
            .Eymd = Format(dtpEymd.Value, "yyyyMMdd")

            .jinryoDelete = False
            If chkDel.Checked = True Then
                .jinryoDelete = True
            End If

            .autoSugaNotInsert = False
            If chkNotAuto.Checked = True Then
                .autoSugaNotInsert = True
            End If

            .yeweRegion = False

            If chkYewe.Checked = True Then
                .yeweRegion = True
            End If

            ' Each source table name gets the "asp" prefix when brainASP is set and the "w" prefix
            ' otherwise, so medm becomes aspmedm or wmedm. The momn entry follows a different
            ' pattern: it maps to aspmomu or wmomn.
            With tblR
                '2015.11.04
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
                .usagTbl = IIf(selR.brainASP = True, "aspusag", "wusag")
                .toiaTbl = IIf(selR.brainASP = True, "asptoia", "wtoia")
                .tomaTbl = IIf(selR.brainASP = True, "asptoma", "wtoma")
                .slabTbl = IIf(selR.brainASP = True, "aspslab", "wslab")
                .slabsTbl = IIf(selR.brainASP = True, "aspslabs", "wslabs")
                .sradpTbl = IIf(selR.brainASP = True, "aspsradp", "wsradp")
                .hotkeyTbl = IIf(selR.brainASP = True, "asphotkey", "whotkey")
                .hotkeysTbl = IIf(selR.brainASP = True, "asphotkeys", "whotkeys")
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

        End With
    End Sub


    ''' <summary>
    ''' Toggling the whole tab control blocks a second conversion click while one is running.
    ''' </summary>
    Private Sub buttonEnabled(ByVal nEnabled As Boolean)

        Me.tabConv.Enabled = nEnabled

    End Sub
#Region " 변환 버튼 "
    '2009.11.18
    '관리번호 설정
    Private Sub injukRead(ByVal Chart As String, ByRef Suname As String, ByRef Jumin As String, ByRef birthDay As String, ByRef Sex As String)
        ' Returns the name, decrypted resident number, birthday and sex for a chart, reading only
        ' the first matching row. When nothing matches, all four outputs are set to empty strings.
        Dim sql, Sugo As String
        Dim tmpData As DataTable

        ' Decryptsql wraps the stored resident-number column, and wj_enctype is fetched so
        ' DecryptValue can use it below.
        sql = " SELECT wj_suname, " + Decryptsql("wj_jumin", "wj_jumin") + ", wj_birthday, wj_sex, wj_enctype FROM wj "
        ' Backslashes are doubled first, then single quotes, before the chart is embedded in the
        ' literal; for example, O'K becomes O''K.
        sql = sql & " WHERE wj_chart = '" & Replace(Replace(Chart, "\", "\\"), "'", "''") & "' "

        tmpData = My_SELECT(myCon, sql, WSREC.DBDir)
        If tmpData.Rows.Count < 1 Then
            Suname = ""
            Jumin = ""
            birthDay = ""
            Sex = ""
        Else
            ' Appending "" turns DBNull into an empty string before Trim.
            Suname = Trim(tmpData.Rows(0).Item("wj_suname") & "")
            '2017.02.20
            '암호화 된 주민번호 복호화 처리
            Jumin = DecryptValue(Trim(tmpData.Rows(0).Item("wj_jumin") & ""), Trim(tmpData.Rows(0).Item("wj_enctype") & ""))

            birthDay = Trim(tmpData.Rows(0).Item("wj_birthday") & "")
            Sex = Trim(tmpData.Rows(0).Item("wj_sex") & "")
        End If

        tmpData = Nothing
    End Sub
#End Region


    ''' <summary>
    ''' All twelve conversion buttons share this handler, and each button's Tag number selects the
    ''' routine. Val turns a missing or non-numeric Tag into 0, which matches no case.
    ''' </summary>
    Private Sub cmdConv1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConv1.Click, cmdConv2.Click, cmdConv3.Click, cmdConv4.Click, cmdConv5.Click, cmdConv6.Click, cmdConv7.Click, cmdConv8.Click, cmdConv9.Click, cmdConv10.Click, cmdConv11.Click, cmdConv12.Click
        Dim msCon As SqlConnection = Nothing


        selectRecordSetting()

        ' On a failed connection the handler exits before the tab is disabled and before the Try,
        ' so the Finally block never runs.
        If SQLConnection(msCon, selR.Server, "ASP", selR.ID, selR.Password) <> True Then Exit Sub

        buttonEnabled(False)

        Try
        ' The file-upload case (5) does not use msCon, yet it still needs the connection to
        ' succeed.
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
                injukFileUpload()
            Case 6
                injukConv(msCon)
            Case 7
                itConv(msCon)
            Case 8
                sutakConv(msCon)
            Case 9
                ' The ASP variant of the drug-price conversion runs only when the ASP checkbox was
                ' ticked at click time.
                If selR.brainASP = True Then
                    yakSugaConv_ASP(msCon)
                Else
                    yakSugaConv(msCon)
                End If
            Case 10
                ' The three bundle tables are checked first, and then the four bundle conversions
                ' run in a fixed order: general, lab, X-ray, hotkey.
                TableExist(myCon, "", WSREC.DBDir, "mc", True)
                TableExist(myCon, "", WSREC.DBDir, "mcc", True)
                TableExist(myCon, "", WSREC.DBDir, "mce", True)
                mcConv(msCon)
                mcConvLab(msCon)
                mcConvXray(msCon)
                mcConvHotkey(msCon)
                MsgBox("묶음코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "알 파 메 디 (주)")
            Case 11
                YongbupConv(msCon)
            Case 12
                yakSugaConvH(msCon)
        End Select

        Finally
        ' This runs even when a conversion throws, so the tab always comes back and the connection
        ' closes; the exception still reaches the caller.
        buttonEnabled(True)

        msCon.Close()
        msCon = Nothing
        End Try

    End Sub

    '2018-10-15
    '병원정보 변환
    Private Sub hospInfoConv(ByVal msCon As SqlConnection)
        ' Reads every row of the medm table chosen by brainASP. Each row's fields are written into
        ' setup under group "01", while the hospital name and type flags go under group "00". The
        ' type flags depend on selR.hosGubun.
        Dim myTbl As DataTable

        Dim sql As String
        Dim i As Integer
        Dim sValue As String

        ' Checks the local setup table before any setupTableInsert call.
        TableExist(myCon, "", WSREC.DBDir, "setup", True)

        Dim sFKey As String
        sFKey = "01"

        '2021.07.08
        sql = " SELECT * FROM " & tblR.medmTbl & " "
        ' Rows are processed from the newest medm_f_date down.
        sql = sql & " ORDER BY medm_f_date DESC "

        myTbl = MSSQL_SELECT(msCon, sql, "")
        If myTbl.Rows.Count > 0 Then
            For Each r As DataRow In myTbl.Rows

                sValue = Trim(r("medm_key") & "")
                Call setupTableInsert(sFKey, "001", sValue)

                sValue = Trim(r("medm_san_no") & "")
                Call setupTableInsert(sFKey, "002", sValue)

                sValue = Trim(r("medm_h_name") & "")
                ' The hospital name is written to three slots: 00/001, 01/003 and 01/005.
                Call setupTableInsert("00", "001", sValue)
                Call setupTableInsert(sFKey, "003", sValue)
                Call setupTableInsert(sFKey, "005", sValue)

                sValue = Trim(r("medm_owner") & "")
                Call setupTableInsert(sFKey, "006", sValue)
                Call setupTableInsert(sFKey, "015", sValue)
                Call setupTableInsert(sFKey, "024", sValue)

                sValue = Trim(r("medm_mk_no") & "")
                Call setupTableInsert(sFKey, "007", sValue)

                sValue = Trim(r("medm_tel") & "")
                Call setupTableInsert(sFKey, "008", sValue)

                sValue = Trim(r("medm_fax") & "")
                Call setupTableInsert(sFKey, "009", sValue)

                sValue = Trim(r("medm_posm") & "")
                Call setupTableInsert(sFKey, "011", sValue)

                sValue = Trim(r("medm_juso") & "")
                Call setupTableInsert(sFKey, "012", sValue)

                sValue = Trim(r("medm_owner") & "")
                Call setupTableInsert(sFKey, "024", sValue)

                ' Only the first six characters are stored, so "123456-7..." becomes "123456".
                sValue = Microsoft.VisualBasic.Left(Trim(r("medm_jumin") & ""), 6)
                Call setupTableInsert(sFKey, "025", sValue)

                ' "0" writes 의원 with 014 "1" and 031 "L". "1", "2" and "3" write 병원 with 014 "2"
                ' and 031 "M". "2" also writes a Y-prefixed 00/111 and 01/026 "Y". "3" writes
                ' 00/003 "Y,Y,Y" and 01/032 "Y".
                Select Case Trim(selR.hosGubun)
                    Case "0"
                        Call setupTableInsert("00", "003", "")
                        Call setupTableInsert("00", "111", "")

                        sValue = "의원"

                        Call setupTableInsert(sFKey, "013", sValue)
                        Call setupTableInsert(sFKey, "014", "1")
                        Call setupTableInsert(sFKey, "026", "")
                        Call setupTableInsert(sFKey, "031", "L")
                        Call setupTableInsert(sFKey, "032", "")
                    Case "1"
                        Call setupTableInsert("00", "003", "")
                        Call setupTableInsert("00", "111", "")

                        sValue = "병원"

                        Call setupTableInsert(sFKey, "013", sValue)
                        Call setupTableInsert(sFKey, "014", "2")
                        Call setupTableInsert(sFKey, "026", "")
                        Call setupTableInsert(sFKey, "031", "M")
                        Call setupTableInsert(sFKey, "032", "")
                    Case "2"
                        Call setupTableInsert("00", "003", "Y")
                        Call setupTableInsert("00", "111", "Y,20071231")

                        sValue = "병원"

                        Call setupTableInsert(sFKey, "013", sValue)
                        Call setupTableInsert(sFKey, "014", "2")
                        Call setupTableInsert(sFKey, "026", "Y")
                        Call setupTableInsert(sFKey, "031", "M")
                        Call setupTableInsert(sFKey, "032", "")
                    Case "3"
                        Call setupTableInsert("00", "003", "Y,Y,Y")
                        Call setupTableInsert("00", "111", "")

                        sValue = "병원"

                        Call setupTableInsert(sFKey, "013", sValue)
                        Call setupTableInsert(sFKey, "014", "2")
                        Call setupTableInsert(sFKey, "026", "")
                        Call setupTableInsert(sFKey, "031", "M")
                        Call setupTableInsert(sFKey, "032", "Y")
                End Select

                ' Item 043 is set to "Y" for every row, whatever the hospital type.
                Call setupTableInsert(sFKey, "043", "Y")
            Next
        End If

        myTbl = Nothing

        ' Written once after the loop, so 00/171 becomes "Y" even when medm has no rows.
        Call setupTableInsert("00", "171", "Y")

        MsgBox("병원정보 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "알 파 메 디 (주)")
    End Sub

End Class
