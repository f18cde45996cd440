' Copies data from a SQL Server database named nix into the database behind modCommon.myCon.
' firstSetting fills the form defaults and resets selR. Each conversion click then copies the form
' into selR through selectRecordSetting, opens the SQL Server connection with those values and
' dispatches on the clicked button's Tag. selR is the state shared with the conversion routines,
' so it is refreshed from the form at the start of every click. hospInfoConv reads the latest
' source rows and writes them as keyed entries into the setup table.
Option Explicit On

Imports pelnodexModCommon

Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Fills the form defaults and always returns True. The picker lines assign today's date
    ''' formatted as a string, so each picker ends up on today with no time part. At startup cmbYh
    ''' reads "0" while cmbSaup reads "01", and cmbSaup stays locked.
    ''' </summary>
    Public Function firstSetting() As Boolean
        txtServer.Text = COMNAME
        txtID.Text = "dbuser"
        txtPassword.Text = "<PASSWORD>"
        dtpSymd.Value = Format(Now, "yyyy-MM-dd")
        dtpEymd.Value = Format(Now, "yyyy-MM-dd")
        dtpCSymd.Value = Format(Now, "yyyy-MM-dd")
        dtpCEymd.Value = Format(Now, "yyyy-MM-dd")
        With cmbYh
            .Items.Add("0 양방자료")
            .Items.Add("1 한방자료")
            .Text = "0 양방자료"
        End With

        With cmbSaup
            .Items.Add("01 사업자")
            .Items.Add("02 사업자")
            .Text = "01 사업자"
            .Enabled = False
        End With
        ' Resets selR so that no earlier settings carry over; selectRecordSetting fills it again
        ' before each run.
        selR.Initialize()

        Return True
    End Function

    ''' <summary>
    ''' Turns the form's controls into the plain flags and codes kept in selR. Each flag is first
    ''' set to its default and then overridden only when its control is checked, so every field is
    ''' written on every call.
    ''' </summary>
    Private Sub selectRecordSetting()
        With selR
            .Server = Trim(txtServer.Text)
            .ID = Trim(txtID.Text)
            .Password = Trim(txtPassword.Text)

            ' optMedical gives "1", optLongterm "2" and optHanbang "3". With none of them checked
            ' the value stays "0", which hospInfoConv treats the same as a clinic.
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

            ' Takes the first character of the combo text. "1 한방자료" gives "1", and anything else,
            ' including empty or typed text, is forced to "0".
            .hanGubun = Microsoft.VisualBasic.Left(cmbYh.Text, 1)
            If Trim(.hanGubun) <> "1" Then
                .hanGubun = "0"
            End If

            ' Keeps the two-digit prefix, so "02 사업자" becomes "02".
            .Saup = Microsoft.VisualBasic.Left(cmbSaup.Text, 2)

            .Weibgu = "0"
            If optIb.Checked = True Then
                .Weibgu = "1"
            ElseIf optWe.Checked = True Then
                .Weibgu = "2"
            End If

            ' The yyyyMMdd format always yields an eight-digit string, such as "20240305" for
            ' March 5, 2024.
            .Symd = Format(dtpSymd.Value, "yyyyMMdd")
            .Eymd = Format(dtpEymd.Value, "yyyyMMdd")

            .jinryoDelete = False
            If chkDel.Checked = True Then .jinryoDelete = True

            .autoSugaNotInsert = False
            If chkNotAuto.Checked = True Then .autoSugaNotInsert = True

            .yeweRegion = False
            If chkYewe.Checked = True Then .yeweRegion = True

            .onlyJinryo = False
            If chkOnlyJinryo.Checked = True Then .onlyJinryo = True
        End With
    End Sub

    ''' <summary>
    ''' Locks or unlocks the whole conversion tab, so a second conversion cannot be started while
    ''' one is running.
    ''' </summary>
    Private Sub buttonEnabled(ByVal nEnabled As Boolean)
        tabConv.Enabled = nEnabled
    End Sub

    ''' <summary>
    ''' Looks up one patient by chart number in wj and returns the fields through the ByRef
    ''' parameters.
    ''' </summary>
    Private Sub injukRead(ByVal Chart As String, _
                          ByRef Suname As String, _
                          ByRef Jumin As String, _
                          ByRef birthDay As String, _
                          ByRef Sex As String)
        Dim mySQL As String
        Dim myDataTable As DataTable

        ' Decryptsql builds the column expression for wj_jumin and keeps that name as its alias,
        ' so the row can still be read by wj_jumin. wj_enctype is fetched so the value can be
        ' decoded further below.
        mySQL = " SELECT wj_suname, " & Decryptsql("wj_jumin", "wj_jumin") & ", wj_birthday, wj_sex, wj_enctype FROM wj "
        ' Doubles backslashes and single quotes in the chart number so it stays inside the quoted
        ' literal. For example, O'1 becomes O''1.
        mySQL = mySQL & " WHERE wj_chart = '" & Replace(Replace(Chart, "\", "\\"), "'", "''") & "' "
        myDataTable = modCommon.My_SELECT(modCommon.myCon, mySQL, modCommon.WSREC.DBDir)
        With myDataTable
            ' When no row is found, all four outputs are set to empty strings. When several rows
            ' are found, only the first one is used.
            If .Rows.Count < 1 Then
                Suname = ""
                Jumin = ""
                birthDay = ""
                Sex = ""
            Else
                ' Joining with "" turns a DBNull column into an empty string before Trim.
                Suname = Trim(.Rows(0).Item("wj_suname") & "")
                Jumin = DecryptValue(Trim(.Rows(0).Item("wj_jumin") & ""), Trim(.Rows(0).Item("wj_enctype") & ""))
                birthDay = Trim(.Rows(0).Item("wj_birthday") & "")
                Sex = Trim(.Rows(0).Item("wj_sex") & "")
            End If
            myDataTable = Nothing
        End With
    End Sub

    ''' <summary>
    ''' Keeps the business code in step with the data type: "1" selects "01", and any other choice
    ''' selects "02".
    ''' </summary>
    Private Sub cmbYh_DropDownClosed(sender As Object, e As System.EventArgs) Handles cmbYh.DropDownClosed

        If Trim(Microsoft.VisualBasic.Left(cmbYh.Text, 1)) = "1" Then
            cmbSaup.Text = "01 사업자"
        Else
            cmbSaup.Text = "02 사업자"
        End If
    End Sub

    ''' <summary>
    ''' Clicking this label fills the server and login boxes with a fixed set of values.
    ''' </summary>
    Private Sub lblBase_Click(sender As System.Object, e As System.EventArgs) Handles lblBase.Click
        txtServer.Text = "192.168.1.195"
        txtID.Text = "sa"
        txtPassword.Text = "<PASSWORD>"
    End Sub

    ''' <summary>
    ''' One handler serves all of the conversion buttons, and each button picks its routine through
    ''' its Tag.
    ''' </summary>
    Private Sub cmdConv1_Click(sender As Object, e As System.EventArgs) Handles _
        cmdConv9.Click, cmdConv8.Click, cmdConv7.Click, cmdConv6.Click, cmdConv4.Click,
        cmdConv3.Click, cmdConv2.Click, cmdConv1.Click, cmdConv12.Click, cmdConv11.Click,
        cmdConv10.Click, cmdConv5.Click, cmdConv13.Click, cmdConv14.Click, cmdConv15.Click,
        cmdConv16.Click, cmdConv17.Click, cmdConv18.Click
        Dim fConnection As SqlClient.SqlConnection = Nothing

        ' selR must be filled before the connection call, because the server name and login come
        ' from it.
        selectRecordSetting()
        ' If the connection fails, the handler leaves before the tab is disabled, so the Finally
        ' block never runs with an unopened connection.
        If SQLConnection(fConnection, selR.Server, "nix", selR.ID, selR.Password) = False Then
            Msg("Sql Server에 연결할 수 없습니다.", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        buttonEnabled(False)
        Try

        ' Val turns a missing or non-numeric Tag into 0. A Tag with no matching case does nothing
        ' beyond connecting, unlocking the tab and closing the connection.
        Select Case Val(sender.Tag)
            Case 1
                hospInfoConv(fConnection)
            Case 2
                doctorConv(fConnection)
            Case 3
                bsConv(fConnection)
            Case 4
                saupKihoConv(fConnection)
            Case 5
                injukFileUpload()
            Case 6
                injukConv(fConnection)
            Case 7
                itConv(fConnection)
            Case 8
                sutakConv(fConnection)
            Case 9
                yakSugaConv(fConnection)
            Case 10
                ' Makes sure each target table exists in the modCommon database before mcConv
                ' writes bundle codes into it.
                TableExist(myCon, "", WSREC.DBDir, "mc", True)
                TableExist(myCon, "", WSREC.DBDir, "mcc", True)
                TableExist(myCon, "", WSREC.DBDir, "mce", True)
                TableExist(myCon, "", WSREC.DBDir, "hmc", True)
                TableExist(myCon, "", WSREC.DBDir, "hmcc", True)
                TableExist(myCon, "", WSREC.DBDir, "hmce", True)
                TableExist(myCon, "", WSREC.DBDir, "groupbase", True)
                TableExist(myCon, "", WSREC.DBDir, "ys", True)
                TableExist(myCon, "", WSREC.DBDir, "jk", True)
                TableExist(myCon, "", WSREC.DBDir, "yj", True)

                mcConv(fConnection)
                MsgBox("묶음코드변환이 완료되었습니다.!!!", vbInformation, "예시상사 (주)")
            Case 11
                yongbupConv(fConnection)
            Case 14
                sjcConv(fConnection)
            Case 15
                kichoGumsaConv(fConnection)
            Case 16
                nurseMemoConv(fConnection)
            Case 17
                careConv(fConnection)
            Case 18
                ccConv(fConnection)
        End Select

        Finally
            ' Runs even when a conversion throws. The tab is re-enabled and the connection closed,
            ' and with no Catch block the exception still propagates to the caller.
            buttonEnabled(True)
            fConnection.Close()
            fConnection = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns ykiho from the m2result row with the latest ymd, or an empty string when the table
    ''' has no rows.
    ''' </summary>
    Private Function nixYoyangkihoSeek(ByVal msCon As SqlClient.SqlConnection) As String
        Dim mySQL As String
        Dim myDataTable As DataTable

        mySQL = " SELECT TOP 1 ykiho FROM m2result "
        mySQL = mySQL & " ORDER BY ymd DESC "
        myDataTable = MSSQL_SELECT(msCon, mySQL, "")
        With myDataTable
            If .Rows.Count < 1 Then
                nixYoyangkihoSeek = ""
            Else
                nixYoyangkihoSeek = Trim(.Rows(0).Item("ykiho") & "")
            End If
            .Dispose()
            myDataTable = Nothing
        End With
    End Function

    ''' <summary>
    ''' Writes hospital identity and type settings into the setup table. The group code "01" holds
    ''' the hospital fields, and "00" holds general options.
    ''' </summary>
    Private Sub hospInfoConv(ByVal msCon As SqlClient.SqlConnection)
        Dim mySQL, ykiho, Code, tmp As String
        Dim myDataTable As DataTable

        ' Makes sure the setup table exists before any setupTableInsert call.
        TableExist(myCon, "", WSREC.DBDir, "setup", True)

        ' Looked up first because it is written as the first 01 entry once a head row is found.
        ykiho = nixYoyangkihoSeek(msCon)

        Code = "01"
        ' Takes the single newest head row by hdate and then hcount. Rows whose hdate is not ten
        ' characters long are skipped.
        mySQL = " SELECT TOP 1 * FROM incmn_head "
        mySQL = mySQL & " WHERE LEN(hdate) = 10 "
        mySQL = mySQL & " ORDER BY hdate DESC, hcount DESC "
        myDataTable = MSSQL_SELECT(msCon, mySQL, "")
        If myDataTable.Rows.Count > 0 Then
            With myDataTable.Rows(0)
                tmp = ykiho
                setupTableInsert(Code, "001", tmp)
                'KIHO 병원기호
                tmp = Trim(.Item("hbnm") & "")
                ' hbnm is written under three keys: 00/001, 01/003 and 01/005.
                setupTableInsert("00", "001", tmp)
                'cInfoship 개설자
                setupTableInsert(Code, "003", tmp)
                'housename 병원명
                setupTableInsert(Code, "005", tmp)
                'housename2
                tmp = Trim(.Item("hdnm") & "")
                ' hdnm is stored under 006 and 015, and 015 is written with it again after the
                ' address.
                setupTableInsert(Code, "006", tmp)
                'tel 대표자
                setupTableInsert(Code, "015", tmp)
                'new대표자
                tmp = Trim(.Item("hbno") & "")
                setupTableInsert(Code, "007", tmp)
                'housenum 사업자번호
                tmp = Trim(.Item("hbaddr") & "")
                setupTableInsert(Code, "012", tmp)
                'zipcode 우편번호
                tmp = Trim(.Item("hdnm") & "")
                setupTableInsert(Code, "015", tmp)
                'db 접속 대표자
                tmp = Trim(.Item("hpnm") & "")
                setupTableInsert(Code, "024", tmp)
                'cpgmnm 개인정보 관리자명
                tmp = Trim(.Item("hpno") & "")
                setupTableInsert(Code, "025", tmp)
                'cpgmno 개인정보 관리자번호
                setupTableInsert(Code, "017", "12")
                'db dbdir ODBC_IP
                setupTableInsert(Code, "027", "10100101")
                'db admindir
                setupTableInsert(Code, "043", "Y")
                'pass_finger

                Select Case Trim(selR.hosGubun)
                    Case "1"
                        setupTableInsert(Code, "013", "병원")      'hostype 병원유형
                        setupTableInsert(Code, "014", "2")         'hosjong 병원종별
                        setupTableInsert(Code, "026", "")          'multyhos 진료과목
                        setupTableInsert(Code, "031", "M")         'hosclss
                        setupTableInsert(Code, "032", "")          'hostel bkey
                    Case "2"
                        setupTableInsert(Code, "013", "병원")      'hostype 병원유형
                        setupTableInsert(Code, "014", "2")         'hosjong 병원종별
                        setupTableInsert(Code, "026", "Y")         'multyhos 진료과목
                        setupTableInsert(Code, "031", "M")         'hosclss
                        setupTableInsert(Code, "032", "")          'hostel bkey
                    Case "3"
                        setupTableInsert(Code, "013", "병원")      'hostype 병원유형
                        setupTableInsert(Code, "014", "2")         'hosjong 병원종별
                        setupTableInsert(Code, "026", "")          'multyhos 진료과목
                        setupTableInsert(Code, "031", "M")         'hosclss
                        setupTableInsert(Code, "032", "Y")         'hostel bkey
                    Case Else
                        setupTableInsert(Code, "013", "의원")      'hostype 병원유형
                        setupTableInsert(Code, "014", "1")         'hosjong 병원종별
                        setupTableInsert(Code, "026", "")          'multyhos 진료과목
                        setupTableInsert(Code, "031", "L")         'hosclss
                        setupTableInsert(Code, "032", "")          'hostel bkey
                End Select
            End With
        End If
        ' Everything below runs even when incmn_head returned no rows, so the 00 keys and 043 are
        ' written in every case.
        myDataTable = Nothing

        ' A hosGubun outside "0" to "3" matches no case here, so neither 00/003 nor 00/111 is
        ' written for it.
        Select Case Trim(selR.hosGubun)
            Case "0"
                setupTableInsert("00", "003", "")              '진료대장 보험분류
                setupTableInsert("00", "111", "")              '보험청구사용 & 전산매체일련번호
            Case "1"
                setupTableInsert("00", "003", "")              '진료대장 보험분류
                setupTableInsert("00", "111", "")              '보험청구사용 & 전산매체일련번호
            Case "2"
                setupTableInsert("00", "003", "Y")             '진료대장 보험분류
                setupTableInsert("00", "111", "Y,20071231")    '보험청구사용 & 전산매체일련번호
            Case "3"
                setupTableInsert("00", "003", "Y,Y,Y")         '진료대장 보험분류
                setupTableInsert("00", "111", "")              '보험청구사용 & 전산매체일련번호
        End Select

        ' Written again here, outside the head-row block, so 043 is set even when incmn_head is
        ' empty.
        setupTableInsert(Code, "043", "Y")             'pass_finger

        setupTableInsert("00", "171", "Y")             '정보보호원격

        ' The completion message is shown whether or not a head row was found.
        MsgBox("병원정보 변환이 완료되었습니다.!!", vbInformation, "예시상사 (주)")
    End Sub
End Class
