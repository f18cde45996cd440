Imports System.Data.SqlClient
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.Runtime.InteropServices
Imports GrapeCity.Spreadsheet
Imports MySql.Data.MySqlClient
Imports cspModCommon

Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Fills the connection fields and the date pickers, seeds both combo boxes and calls
    ''' selR.Initialize. The Boolean result is always True.
    ''' </summary>
    Public Function firstSetting() As Boolean
        firstSetting = True

        ' Prefills the connection fields. selectRecordSetting later reads them back, trimmed, into
        ' selR.
        txtServer.Text = modCommon.COMNAME : txtID.Text = "convuser" : txtPassword.Text = "<DB_PASSWORD>"

        ' Formatting Now as a date-only string and converting it back with CDate drops the time of
        ' day. All four pickers therefore start at today's midnight.
        dtpSymd.Value = CDate(Format(Now, "yyyy-MM-dd")) : dtpEymd.Value = CDate(Format(Now, "yyyy-MM-dd"))
        dtpCSymd.Value = CDate(Format(Now, "yyyy-MM-dd")) : dtpCEymd.Value = CDate(Format(Now, "yyyy-MM-dd"))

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
    End Function
    ''' <summary>
    ''' Copies every UI choice into selR so the conversion routines read settings from one place.
    ''' The click handler calls it before anything else.
    ''' </summary>
    Private Sub selectRecordSetting()
        With selR
            .Server = Trim(txtServer.Text)
            .ID = Trim(txtID.Text)
            .Password = Trim(txtPassword.Text)

            ' The single-line If/Else If chain stops at the first checked option, so at most one
            ' value sticks. With no option checked the value stays "0"; for example, with only
            ' optLongterm checked the result is "2".
            .hosGubun = "0" : If optMedical.Checked = True Then .hosGubun = "1" Else If optLongterm.Checked = True Then .hosGubun = "2" Else If optHanbang.Checked = True Then .hosGubun = "3"
            .chartToIlyun = False : If chkIlyun.Checked = True Then .chartToIlyun = True
            ' Only a leading "1" survives; anything else, including empty combo text, becomes "0".
            ' For example, "1 한방자료" gives "1".
            .hanGubun = Microsoft.VisualBasic.Left(cmbYh.Text, 1) : If Trim(.hanGubun) <> "1" Then .hanGubun = "0"
            ' Takes the two-digit prefix of the combo text, so "01 사업자" becomes "01".
            .Saup = Microsoft.VisualBasic.Left(cmbSaup.Text, 2)
            .Weibgu = "0" : If optIb.Checked = True Then .Weibgu = "1" Else If optWe.Checked = True Then .Weibgu = "2"
            ' Dates are stored as eight-digit yyyyMMdd strings, not as Date values.
            .Symd = Format(dtpSymd.Value, "yyyyMMdd") : .Eymd = Format(dtpEymd.Value, "yyyyMMdd")
            .jinryoDelete = False : If chkDel.Checked = True Then .jinryoDelete = True
            .autoSugaNotInsert = False : If chkNotAuto.Checked = True Then .autoSugaNotInsert = True
            .yeweRegion = False : If chkYewe.Checked = True Then .yeweRegion = True
            .onlyJinryo = False : If chkOnlyJinryo.Checked = True Then .onlyJinryo = True
        End With
    End Sub
    ''' <summary>
    ''' Disabling the tab control disables every conversion button on it at once.
    ''' </summary>
    Private Sub buttonEnabled(ByVal nEnabled As Boolean)
        tabConv.Enabled = nEnabled
    End Sub

    ''' <summary>
    ''' Looks up one patient by chart number and returns the results through the ByRef parameters.
    ''' If no row matches, all four outputs are blank; if several match, only the first row is used.
    ''' </summary>
    Private Sub injukRead(ByVal Chart As String, ByRef Suname As String, ByRef Jumin As String, ByRef birthDay As String, ByRef Sex As String)
        Dim Dt As DataTable = Nothing
        Dim strSQL As String = " SELECT wj_suname, " + modCommon.Decryptsql("wj_jumin", "wj_jumin") + ", wj_birthday, wj_sex, wj_enctype FROM wj "
        ' Appending "" turns a Nothing chart into an empty string before escaping.
        strSQL = strSQL & " WHERE wj_chart = '" & MySqlHelper.EscapeString(Chart & "") & "' "
        Dt = modCommon.My_SELECT(modCommon.myCon, strSQL, WSREC.DBDir)
        If Dt.Rows.Count < 1 Then
            Suname = "" : Jumin = "" : birthDay = "" : Sex = ""
        Else
            Suname = Trim(Dt.Rows(0).Item("wj_suname") & "")
            ' The jumin column is decrypted twice: once in SQL through Decryptsql and again here
            ' with DecryptValue, using the row's wj_enctype.
            Jumin = modCommon.DecryptValue(Trim(Dt.Rows(0).Item("wj_jumin") & ""), Trim(Dt.Rows(0).Item("wj_enctype") & ""))
            birthDay = Trim(Dt.Rows(0).Item("wj_birthday") & "")
            Sex = Trim(Dt.Rows(0).Item("wj_sex") & "")
        End If
        Dt = Nothing
    End Sub
    ''' <summary>
    ''' Ties the second combo to the first: a leading "1" selects "01 사업자", and any other choice
    ''' selects "02 사업자".
    ''' </summary>
    Private Sub cmbYh_DropDownClosed(sender As Object, e As EventArgs) Handles cmbYh.DropDownClosed
        If Trim(Microsoft.VisualBasic.Left(cmbYh.Text, 1)) = "1" Then
            cmbSaup.Text = "01 사업자"
        Else
            cmbSaup.Text = "02 사업자"
        End If
    End Sub

    Private Sub lblBase_Click(sender As Object, e As EventArgs) Handles lblBase.Click
        txtServer.Text = "192.168.1.195" : txtID.Text = "sa" : txtPassword.Text = "<DB_PASSWORD>"
    End Sub
    ''' <summary>
    ''' One handler serves all conversion buttons, and each button's Tag picks the routine. Val
    ''' returns 0 for a non-numeric Tag, so those buttons, and any Tag other than 5, 6, 7 or 19,
    ''' only disable and then re-enable the tab.
    ''' </summary>
    Private Sub cmdConv1_Click(sender As Object, e As EventArgs) _
        Handles cmdConv1.Click, cmdConv2.Click, cmdConv3.Click, _
        cmdConv4.Click, cmdConv5.Click, cmdConv6.Click, cmdConv7.Click, _
        cmdConv8.Click, cmdConv9.Click, cmdConv10.Click, cmdConv12.Click, cmdConv11.Click, _
        cmdConv13.Click, cmdConv14.Click, cmdConv15.Click, cmdConv16.Click, _
        cmdConv17.Click, cmdConv18.Click, cmdConv19.Click

        ' msCon is still Nothing when it is passed to injukConv or itConv.
        Dim msCon As SqlClient.SqlConnection : msCon = Nothing

        ' Settings are captured before the controls are disabled, so the routines see the values
        ' shown on screen.
        selectRecordSetting()

        buttonEnabled(False)

        Select Case Val(sender.Tag)
            Case 5 ' 환자정보파일 업로드
                injukFileUpload()
            Case 6
                injukConv(msCon)
            Case 7
                itConv(msCon)
            Case 19 ' 원무환자파일
                ibwonFileUpload()
        End Select

        buttonEnabled(True)
    End Sub

    ''' <summary>
    ''' Returns the ykiho from the m2result row with the latest ymd, or an empty string when the
    ''' table has no rows.
    ''' </summary>
    Private Function nixYoyangkihoSeek(ByVal msCon As SqlClient.SqlConnection) As String
        Dim Dt As DataTable = Nothing
        Dim strSQL As String = " SELECT TOP 1 ykiho FROM m2result "
        strSQL = strSQL & " ORDER BY ymd DESC "
        Dt = modCommon.MSSQL_SELECT(msCon, strSQL, "")
        If Dt.Rows.Count < 1 Then
            nixYoyangkihoSeek = ""
        Else
            nixYoyangkihoSeek = Trim(Dt.Rows(0).Item("ykiho") & "")
        End If
        Dt.Dispose()
        Dt = Nothing
    End Function

    ''' <summary>
    ''' Copies hospital header data from the SQL Server source into setup rows keyed by a group code
    ''' and an item number. It then writes fixed values that depend on selR.hosGubun.
    ''' </summary>
    Private Sub hospInfoConv(ByVal msCon As SqlClient.SqlConnection)
        Dim Dt As DataTable = Nothing
        Dim Yoyangkiho As String = ""
        Dim tmpAddata As String
        Dim viewYoyangkiho As String

        ' Runs TableExist on the setup table before any setupTableInsert call.
        Call TableExist(modCommon.myCon, "", WSREC.DBDir, "setup", True)

        ' The group key is fixed at "01", and the looked-up code becomes a stored value under item
        ' 001.
        viewYoyangkiho = nixYoyangkihoSeek(msCon) : Yoyangkiho = "01"

        ' Picks a single header row: among rows whose hdate is exactly ten characters long, the
        ' latest hdate wins, and hcount breaks ties.
        Dim strSQL As String = " SELECT TOP 1 * FROM incmn_head "
        strSQL = strSQL & " WHERE LEN(hdate) = 10 "
        strSQL = strSQL & " ORDER BY hdate DESC, hcount DESC "
        Dt = modCommon.MSSQL_SELECT(msCon, strSQL, "")
        If Dt.Rows.Count > 0 Then
            With Dt.Rows(0)
                tmpAddata = viewYoyangkiho : Call setupTableInsert(Yoyangkiho, "001", tmpAddata)
                ' The hbnm value is written under three keys: group "00" item 001, and group "01"
                ' items 003 and 005.
                tmpAddata = Trim(.Item("hbnm") & "") : Call setupTableInsert("00", "001", tmpAddata) : Call setupTableInsert(Yoyangkiho, "003", tmpAddata) : Call setupTableInsert(Yoyangkiho, "005", tmpAddata)
                tmpAddata = Trim(.Item("hdnm") & "") : Call setupTableInsert(Yoyangkiho, "006", tmpAddata) : Call setupTableInsert(Yoyangkiho, "015", tmpAddata)
                tmpAddata = Trim(.Item("hbno") & "") : Call setupTableInsert(Yoyangkiho, "007", tmpAddata)
                tmpAddata = Trim(.Item("hbaddr") & "") : Call setupTableInsert(Yoyangkiho, "012", tmpAddata)
                tmpAddata = Trim(.Item("hdnm") & "") : Call setupTableInsert(Yoyangkiho, "015", tmpAddata)
                tmpAddata = Trim(.Item("hpnm") & "") : Call setupTableInsert(Yoyangkiho, "024", tmpAddata)
                tmpAddata = Trim(.Item("hpno") & "") : Call setupTableInsert(Yoyangkiho, "025", tmpAddata)

                Call setupTableInsert(Yoyangkiho, "017", "12")
                Call setupTableInsert(Yoyangkiho, "027", "10100101")
                Call setupTableInsert(Yoyangkiho, "043", "Y")
                ' Cases 1, 2 and 3 share the values 병원, "2" and "M", and differ only in items 026
                ' ("Y" for 2) and 032 ("Y" for 3). Case Else, which includes "0", writes 의원, "1"
                ' and "L".
                Select Case Trim(selR.hosGubun)
                    Case "1"
                        Call setupTableInsert(Yoyangkiho, "013", "병원")
                        Call setupTableInsert(Yoyangkiho, "014", "2")
                        Call setupTableInsert(Yoyangkiho, "026", "")
                        Call setupTableInsert(Yoyangkiho, "031", "M")
                        Call setupTableInsert(Yoyangkiho, "032", "")
                    Case "2"
                        Call setupTableInsert(Yoyangkiho, "013", "병원")
                        Call setupTableInsert(Yoyangkiho, "014", "2")
                        Call setupTableInsert(Yoyangkiho, "026", "Y")
                        Call setupTableInsert(Yoyangkiho, "031", "M")
                        Call setupTableInsert(Yoyangkiho, "032", "")
                    Case "3"
                        Call setupTableInsert(Yoyangkiho, "013", "병원")
                        Call setupTableInsert(Yoyangkiho, "014", "2")
                        Call setupTableInsert(Yoyangkiho, "026", "")
                        Call setupTableInsert(Yoyangkiho, "031", "M")
                        Call setupTableInsert(Yoyangkiho, "032", "Y")
                    Case Else
                        Call setupTableInsert(Yoyangkiho, "013", "의원")
                        Call setupTableInsert(Yoyangkiho, "014", "1")
                        Call setupTableInsert(Yoyangkiho, "026", "")
                        Call setupTableInsert(Yoyangkiho, "031", "L")
                        Call setupTableInsert(Yoyangkiho, "032", "")
                End Select
            End With
        End If
        ' If no header row is found, this block is skipped, but the group "00" rows below are
        ' still written.
        Dt = Nothing

        ' There is no Case Else here. hosGubun as set by selectRecordSetting is always "0" to "3",
        ' so one branch always runs.
        Select Case Trim(selR.hosGubun)
            Case "0"
                Call setupTableInsert("00", "003", "") : Call setupTableInsert("00", "111", "")
            Case "1"
                Call setupTableInsert("00", "003", "") : Call setupTableInsert("00", "111", "")
            Case "2"
                Call setupTableInsert("00", "003", "Y") : Call setupTableInsert("00", "111", "Y,20071231")
            Case "3"
                Call setupTableInsert("00", "003", "Y,Y,Y") : Call setupTableInsert("00", "111", "")
        End Select

        ' Item 043 is written again here, so it is set even when no header row was found.
        Call setupTableInsert(Yoyangkiho, "043", "Y")
        Call setupTableInsert("00", "171", "Y")

        MsgBox("병원정보 변환이 완료되었습니다.!!", vbInformation + vbOKOnly, "자료 변환")
    End Sub

End Class
