' A WinForms form that copies data from a SQL Server database into the program's MySQL-side
' tables, one conversion per button. firstSetting fills the connection fields and combo boxes with
' defaults and must run first, because it initializes the shared selR record. A click on any
' conversion button copies the current form state into selR, opens a SQL Server connection to the
' "kcomdb1" catalog and disables the tab. It then runs the routine picked by the button's Tag, and
' afterwards re-enables the tab and closes the connection. hospInfoConv and doctorConv read
' selR.hosGubun to choose which values they write.
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports cspModCommon

Partial Public Class frmOtherType10
    Inherits DevComponents.DotNetBar.OfficeForm

    Friend WithEvents cmdConv14 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv15 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents chkOnlyJinryo As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents cmdConv16 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdProgress As DevComponents.DotNetBar.ButtonX

    ''' <summary>
    ''' Declared as Object, so barSub, lblInfoMain and lblInfoSub are resolved late-bound at run
    ''' time; doctorConv fails if the assigned form lacks them.
    ''' </summary>
    Public motherForm As Object
    ''' <summary>
    ''' Shared settings record, refilled from the controls by selectRecordSetting at the start of
    ''' every conversion click and read by the conversion routines.
    ''' </summary>
    Dim selR As selectRecord
    ''' <summary>
    ''' Always returns True. cmbSaup is disabled here, so afterwards only cmbYh_DropDownClosed
    ''' changes its text.
    ''' </summary>
    Function firstSetting() As Boolean
        txtServer.Text = COMNAME
        txtID.Text = "ixnenex"
        txtPassword.Text = "<PASSWORD>"

        ' Format yields a "yyyy-MM-dd" string that is converted back to a date on assignment, so
        ' both pickers start at today with the time of day dropped.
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
            .Enabled = False
        End With
        selR.Initialize()
        Return True
    End Function

    ''' <summary>
    ''' Turns the current control state into codes on selR; the conversion routines read only selR,
    ''' not the controls.
    ''' </summary>
    Private Sub selectRecordSetting()
        With selR
            .Server = Trim(txtServer.Text)
            .ID = Trim(txtID.Text)
            .Password = Trim(txtPassword.Text)

            ' "0" is kept when none of the three options is checked; the first checked option in
            ' this order wins.
            .hosGubun = "0"
            If optMedical.Checked Then
                .hosGubun = "1"
            ElseIf optLongterm.Checked Then
                .hosGubun = "2"
            ElseIf optHanbang.Checked Then
                .hosGubun = "3"
            End If

            ' Only the first character counts, and anything other than "1" becomes "0": "1 한방자료"
            ' gives "1", while empty text gives "0".
            .hanGubun = Strings.Left(cmbYh.Text, 1)
            If Trim(.hanGubun) <> "1" Then
                .hanGubun = "0"
            End If

            ' Takes the two-digit prefix, so "02 사업자" gives "02".
            .Saup = Strings.Left(cmbSaup.Text, 2)
            .Weibgu = "0"
            If optIb.Checked Then
                .Weibgu = "1"
            ElseIf optWe.Checked Then
                .Weibgu = "2"
            End If

            ' Stored as eight-digit yyyyMMdd strings, the same form used for the date columns
            ' compared in doctorConv.
            .Symd = Format(dtpSymd.Value, "yyyyMMdd")
            .Eymd = Format(dtpEymd.Value, "yyyyMMdd")

            .jinryoDelete = False
            If chkDel.Checked Then
                .jinryoDelete = True
            End If

            .autoSugaNotInsert = False
            If chkNotAuto.Checked Then
                .autoSugaNotInsert = True
            End If

            .yeweRegion = False
            If chkYewe.Checked Then
                .yeweRegion = True
            End If

            .onlyJinryo = False
            If chkOnlyJinryo.Checked Then
                .onlyJinryo = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' Disabling the whole tab blocks a second conversion from starting while doctorConv yields to
    ''' the message loop through Application.DoEvents.
    ''' </summary>
    Private Sub buttonEnabled(ByVal nEnabled As Boolean)
        tabConv.Enabled = nEnabled
    End Sub
    ''' <summary>
    ''' Looks up one chart number in wj and returns the name, decrypted resident number, birthday
    ''' and sex through the ByRef parameters. Only the first matching row is used.
    ''' </summary>
    Private Sub injukRead(ByVal Chart As String, ByRef Suname As String, ByRef Jumin As String,
                          ByRef birthDay As String, ByRef Sex As String)
        Dim ds As DataTable
        Dim sql As String

        ' Decryptsql builds the select expression for wj_jumin, and wj_enctype is fetched so
        ' DecryptValue can be told which scheme the stored value uses.
        sql = " SELECT wj_suname, " & Decryptsql("wj_jumin", "wj_jumin") & ", wj_birthday, wj_sex, wj_enctype FROM wj "
        ' Appending "" turns a Nothing chart into an empty string before escaping, so the quoted
        ' literal is always a string.
        sql = sql & " WHERE wj_chart = '" & MySqlHelper.EscapeString(Chart & "") & "' "

        ds = My_SELECT(myCon, sql, WSREC.DBDir)


        ' With no matching row, all four outputs are set to empty strings rather than left at the
        ' caller's values.
        If ds.Rows.Count < 1 Then
            Suname = ""
            Jumin = ""
            birthDay = ""
            Sex = ""
        Else
            Suname = Trim(ds.Rows(0).Item("wj_suname") & "")
            Jumin = DecryptValue(Trim(ds.Rows(0).Item("wj_jumin") & ""), Trim(ds.Rows(0).Item("wj_enctype") & ""))
            birthDay = Trim(ds.Rows(0).Item("wj_birthday") & "")
            Sex = Trim(ds.Rows(0).Item("wj_sex") & "")
        End If

        ds = Nothing
    End Sub
    ''' <summary>
    ''' Keeps the business code in step with the data type: a type starting with "1" selects "01
    ''' 사업자", and any other selects "02 사업자".
    ''' </summary>
    Private Sub cmbYh_DropDownClosed(sender As Object, e As EventArgs) Handles cmbYh.DropDownClosed
        If Trim(Strings.Left(Me.cmbYh.Text, 1)) = "1" Then
            Me.cmbSaup.Text = "01 사업자"
        Else
            Me.cmbSaup.Text = "02 사업자"
        End If
    End Sub

    Private Sub lblBase_Click(sender As Object, e As EventArgs) Handles lblBase.Click
        txtServer.Text = "ixnenex_rd"
        txtID.Text = "sa"
        txtPassword.Text = "<PASSWORD>"
    End Sub
    ''' <summary>
    ''' One handler serves all sixteen buttons and picks the work by the button's Tag. Val returns 0
    ''' for a non-numeric Tag, so such a button, like Tags 12 and 13, only opens and closes the
    ''' connection.
    ''' </summary>
    Private Sub cmdConv1_Click(sender As Object, e As EventArgs) Handles _
                                        cmdConv1.Click, cmdConv2.Click,
                                        cmdConv3.Click, cmdConv4.Click,
                                        cmdConv5.Click, cmdConv6.Click,
                                        cmdConv7.Click, cmdConv8.Click,
                                        cmdConv9.Click, cmdConv10.Click,
                                        cmdConv11.Click, cmdConv12.Click,
                                        cmdConv13.Click, cmdConv14.Click,
                                        cmdConv15.Click, cmdConv16.Click
        Dim msCon As SqlConnection = Nothing

        ' Must run before connecting, because the server, ID and password used next come from
        ' selR.
        Call selectRecordSetting()


        ' On failure the handler leaves before the tab is disabled, so there is nothing to
        ' re-enable and no connection to close.
        If SQLConnection(msCon, selR.Server, "kcomdb1", selR.ID, selR.Password) = False Then
            Msg("Sql Server에 연결할 수 없습니다.", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        Call buttonEnabled(False)
        ' Finally re-enables the tab and closes the connection even when a conversion throws; the
        ' exception still propagates to the caller.
        Try

        Select Case Val(sender.Tag)
            Case 1
                Call hospInfoConv(msCon)

            Case 2
                Call doctorConv(msCon)

            Case 3
                Call bsConv(msCon)

            Case 4
                Call saupKihoConv(msCon)

            Case 5
                Call injukFileUpload()

            Case 6
                Call injukConv(msCon)

            Case 7
                Call itConv(msCon)

            Case 8
                Call sutakConv(msCon)

            Case 9
                Call yakSugaConv(msCon)

            Case 10
                ' The seven target tables are each passed to TableExist with True before mcConv
                ' runs. This case shows its completion message here, while hospInfoConv and
                ' doctorConv show their own.
                TableExist(myCon, "", WSREC.DBDir, "mc", True)
                TableExist(myCon, "", WSREC.DBDir, "mcc", True)
                TableExist(myCon, "", WSREC.DBDir, "mce", True)
                TableExist(myCon, "", WSREC.DBDir, "hmc", True)
                TableExist(myCon, "", WSREC.DBDir, "hmcc", True)
                TableExist(myCon, "", WSREC.DBDir, "hmce", True)
                TableExist(myCon, "", WSREC.DBDir, "groupbase", True)
                Call mcConv(msCon)

                MsgBox("묶음코드변환이 완료되었습니다.!!!", vbOKOnly + vbInformation, "예시솔루션 (주)")

            Case 11
                Call yongbupConv(msCon)

            Case 13

            Case 14
                Call sjcConv(msCon)

            Case 15
                Call kichoGumsaConv(msCon)
            Case 16
                Call nurseMemoConv(msCon)
        End Select

        Finally
        Call buttonEnabled(True)

        msCon.Close()
        msCon = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Copies the first row of hsp_base into setup entries, each keyed by a group code ("00" or
    ''' idWork) and an item code. If hsp_base is empty, only the fixed group "00" entries and the
    ''' two trailing writes are made.
    ''' </summary>
    Private Sub hospInfoConv(ByVal msCon As SqlConnection)
        Dim msDs As DataTable = Nothing
        Dim sql As String
        Dim stmp As String
        Dim idWork As String

        TableExist(myCon, "", WSREC.DBDir, "setup", True)

        idWork = "01"

        sql = " SELECT * FROM hsp_base "
        msDs = MSSQL_SELECT(msCon, sql, "")

        If msDs.Rows.Count > 0 Then
            With msDs.Rows(0)
                stmp = Trim(.Item("gi_ji_giho") & "")
                Call setupTableInsert(idWork, "001", stmp)

                ' Dashes are removed before storing, so "12-34" becomes "1234".
                stmp = Replace(Trim(.Item("gi_san_giho") & ""), "-", "")
                Call setupTableInsert(idWork, "002", stmp)

                stmp = Trim(.Item("gi_hname") & "")
                ' The same hospital name is stored three times: under group "00" item "001", and
                ' under items "003" and "005" of idWork.
                Call setupTableInsert("00", "001", stmp)
                Call setupTableInsert(idWork, "003", stmp)
                Call setupTableInsert(idWork, "005", stmp)

                stmp = Trim(.Item("gi_master") & "")
                Call setupTableInsert(idWork, "006", stmp)
                Call setupTableInsert(idWork, "015", stmp)

                stmp = Trim(.Item("gi_sano") & "")
                Call setupTableInsert(idWork, "007", stmp)

                stmp = Trim(.Item("gi_tel") & "")
                Call setupTableInsert(idWork, "008", stmp)

                stmp = Trim(.Item("gi_fax") & "")
                Call setupTableInsert(idWork, "009", stmp)

                stmp = Trim(.Item("gi_post") & "")
                Call setupTableInsert(idWork, "011", stmp)

                stmp = Trim(.Item("gi_addr") & "")
                Call setupTableInsert(idWork, "012", stmp)

                stmp = Trim(.Item("gi_jkname") & "")
                ' Item "015" was already written from gi_master above; this second write with
                ' gi_jkname is the later of the two calls.
                Call setupTableInsert(idWork, "015", stmp)

                stmp = Trim(.Item("gi_licen") & "")
                Call setupTableInsert(idWork, "016", stmp)

                stmp = Trim(.Item("gi_chname") & "")
                Call setupTableInsert(idWork, "024", stmp)

                stmp = Trim(.Item("gi_jkjuno") & "")
                Call setupTableInsert(idWork, "025", stmp)

                Call setupTableInsert(idWork, "017", "23")
                Call setupTableInsert(idWork, "027", "10100101")
                Call setupTableInsert(idWork, "043", "Y")

                ' Codes "1" to "3" share the values "병원", "2" and "M" and differ only in items
                ' "026" and "032": "2" sets "026" to "Y", and "3" sets "032" to "Y". Any other
                ' code, including the default "0", writes "의원", "1" and "L".
                Select Case Trim(selR.hosGubun)
                    Case "1"
                        Call setupTableInsert(idWork, "013", "병원")
                        Call setupTableInsert(idWork, "014", "2")
                        Call setupTableInsert(idWork, "026", "")
                        Call setupTableInsert(idWork, "031", "M")
                        Call setupTableInsert(idWork, "032", "")
                    Case "2"
                        Call setupTableInsert(idWork, "013", "병원")
                        Call setupTableInsert(idWork, "014", "2")
                        Call setupTableInsert(idWork, "026", "Y")
                        Call setupTableInsert(idWork, "031", "M")
                        Call setupTableInsert(idWork, "032", "")
                    Case "3"
                        Call setupTableInsert(idWork, "013", "병원")
                        Call setupTableInsert(idWork, "014", "2")
                        Call setupTableInsert(idWork, "026", "")
                        Call setupTableInsert(idWork, "031", "M")
                        Call setupTableInsert(idWork, "032", "Y")
                    Case Else
                        Call setupTableInsert(idWork, "013", "의원")
                        Call setupTableInsert(idWork, "014", "1")
                        Call setupTableInsert(idWork, "026", "")
                        Call setupTableInsert(idWork, "031", "L")
                        Call setupTableInsert(idWork, "032", "")
                End Select
            End With
        End If
        msDs = Nothing

        ' Runs whether or not hsp_base had a row, so these group "00" entries are written on every
        ' run; an unknown code writes none of them.
        Select Case Trim(selR.hosGubun)
            Case "0"
                Call setupTableInsert("00", "003", "")
                Call setupTableInsert("00", "111", "")
            Case "1"
                Call setupTableInsert("00", "003", "")
                Call setupTableInsert("00", "111", "")
            Case "2"
                Call setupTableInsert("00", "003", "Y")
                Call setupTableInsert("00", "111", "Y,20071231")
            Case "3"
                Call setupTableInsert("00", "003", "Y,Y,Y")
                Call setupTableInsert("00", "111", "")
        End Select

        Call setupTableInsert(idWork, "043", "Y")
        Call setupTableInsert("00", "171", "Y")

        MsgBox("병원정보 변환이 완료되었습니다.!!", vbOKOnly + vbInformation, "예시솔루션 (주)")
    End Sub

    ''' <summary>
    ''' Copies each hsp_doctor row, ordered by dr_code, into one doctorRecord and inserts it,
    ''' updating the parent form's progress bar after every row.
    ''' </summary>
    Private Sub doctorConv(ByVal msCon As SqlConnection)
        Dim msDs As DataTable = Nothing
        Dim sql As String
        Dim dr As doctorRecord

        dr = New doctorRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        TableExist(myCon, "", WSREC.DBDir, "doctor", True)

        sql = " SELECT * FROM hsp_doctor "
        sql = sql & " ORDER BY dr_code ASC "
        msDs = MSSQL_SELECT(msCon, sql, "")

        ' With no source rows the routine stops after the TableExist call, and no doctor is
        ' written.
        If msDs.Rows.Count < 1 Then
            MsgBox("의사정보 자료가 없습니다.!!", vbOKOnly + vbInformation, "예시솔루션 (주)")
            msDs = Nothing
            Exit Sub
        End If

        Dim cnt As Integer
        Dim n As Integer

        cnt = msDs.Rows.Count
        n = 0

        For Each dsRow As DataRow In msDs.Rows
            ' Lets the progress bar repaint during the loop; the disabled tab keeps this from
            ' starting another conversion.
            Application.DoEvents()
            n = n + 1

            ' The same dr instance is reused for every row, so Initialize is called on it before
            ' any field is set.
            dr.Initialize()

            Dim tmp As String : tmp = Trim(dsRow.Item("dr_jongname") & "")

            ' Pads numeric codes to two digits, so 5 becomes "05"; codes of three or more digits
            ' keep their length.
            dr.Code = Format(dsRow.Item("dr_code"), "00")
            dr.Ymd = Trim(dsRow.Item("dr_indate") & "")
            If Trim(dr.Ymd) = "" Then dr.Ymd = "19950101"

            dr.Jungji = Trim(dsRow.Item("dr_outdate") & "")
            ' This is a string comparison, which orders eight-digit yyyyMMdd values correctly; an
            ' end date at or past the far-future value is cleared to mean no end date.
            If Trim(dr.Jungji) >= "20991231" Then dr.Jungji = ""

            dr.Name = Trim(dsRow.Item("dr_name") & "")
            dr.Myung = dr.Name

            dr.Meonheo = Trim(dsRow.Item("dr_licen") & "")
            dr.Kwamok = Trim(dsRow.Item("dr_gwacode") & "")
            If Trim(dr.Kwamok) = "" Then dr.Kwamok = "23"
            dr.Jinryogye = "2"
            dr.Tel = ""
            dr.hpTel = ""
            dr.Email = ""
            dr.Post = ""
            dr.Bunji = ""
            dr.University = ""
            dr.Hakbun = ""
            dr.Etc1 = ""
            dr.Etc2 = ""
            dr.Etc3 = "0"
            dr.User = ""
            dr.Sign = ""
            dr.Etc4 = Trim(dsRow.Item("dr_licen2") & "")
            dr.Etc5 = ""
            dr.Etc6 = dr.Meonheo
            dr.skKwamok = "00"
            dr.Etc7 = ""
            dr.Etc8 = ""
            dr.Etc9 = ""
            dr.Etc10 = dr.Meonheo

            ' Like without wildcards acts as equality here, and "< 80" is also a string
            ' comparison. A doctor whose type starts with "한의" and whose subject is "23" is moved
            ' to "85", so the check below classifies them as "한의사".
            If Strings.Left(tmp, 2) Like "한의" And Trim(dr.Kwamok) < "80" Then
                dr.Kwamok = "85"
            End If

            ' The business code is swapped by hospital kind. Under "3", a subject of "80" or above
            ' gets "01" and below gets "02"; every other kind gets the reverse. For example, "85"
            ' gives "01" under "3" and "02" otherwise.
            Select Case Trim(selR.hosGubun)
                Case "3"
                    If Trim(dr.Kwamok) >= "80" Then
                        dr.Saup = "01"
                        dr.Jong = "한의사"
                        dr.Kind = "3"
                    Else
                        dr.Saup = "02"
                        dr.Jong = "의사"
                        dr.Kind = "1"
                    End If

                Case Else
                    If Trim(dr.Kwamok) >= "80" Then
                        dr.Saup = "02"
                        dr.Jong = "한의사"
                        dr.Kind = "3"
                    Else
                        dr.Saup = "01"
                        dr.Jong = "의사"
                        dr.Kind = "1"
                    End If
            End Select

            Call doctorTableInsert(dr)

            With motherForm.barSub
                ' CLng rounds the percentage: with 3 rows, the bar shows 33, then 67 (66.67
                ' rounded), then 100 on the last row.
                .Value = CLng(n / cnt * 100)
                .Text = .Value & " %"
            End With
        Next

        msDs = Nothing

        MsgBox("의사정보 변환이 완료되었습니다.!!", vbOKOnly + vbInformation, "예시솔루션 (주)")
    End Sub


End Class
