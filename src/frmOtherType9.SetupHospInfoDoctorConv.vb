' Converts clinic data from an SQL Server source database ("dbbasic") into the local database
' reached through myCon. firstSetting fills the form defaults. Each conversion button first runs
' selectRecordSetting, which copies the form options into the shared record selR, and then opens a
' SqlConnection. It disables the tab, runs the routine chosen by the button's Tag, and in Finally
' re-enables the tab and closes the connection. hospInfoConv and doctorConv read source tables and
' write through setupTableInsert and doctorTableInsert, using selR.hosGubun to choose
' institution-specific values, with progress shown on motherForm.
Imports System.Data.SqlClient
Imports pelnodexModCommon

Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

    '변환Record(전역변수)

    Public Function firstSetting() As Boolean
        txtServer.Text = COMNAME
        txtID.Text = "convuser"
        txtPassword.Text = "YOUR_PASSWORD"
        ' Both pickers start at today, so the converted range is a single day until the user
        ' changes either one.
        dtpSymd.Value = Format(Now(), "yyyy-MM-dd")
        dtpEymd.Value = Format(Now(), "yyyy-MM-dd")

        ' selectRecordSetting reads only the leading digit of the chosen item with Left(…, 1), so
        ' any new item text must keep that digit prefix.
        With cmbYh
            .Items.Add("0 양방자료")
            .Items.Add("1 한방자료")
            .Text = "0 양방자료"
        End With

        ' The user cannot change this combo; only cmbYh_DropDownClosed sets it, and
        ' selectRecordSetting reads its first two characters as Saup.
        With cmbSaup
            .Items.Add("01 사업자")
            .Items.Add("02 사업자")
            .Text = "01 사업자"
            .Enabled = False
        End With

        ' selR is the shared record that the conversion routines read, so it is reset before any
        ' conversion fills it.
        selR.Initialize()

        firstSetting = True
    End Function

    ''' <summary>
    ''' Must run before each conversion, because the routines take their options from selR and not
    ''' from the controls. hosGubun is "0" when none of the three options is checked; for example,
    ''' optLongterm checked gives "2".
    ''' </summary>
    Private Sub selectRecordSetting()
        With selR
            .Server = Trim(txtServer.Text)
            .ID = Trim(txtID.Text)
            .Password = Trim(txtPassword.Text)
            .hosGubun = "0"
            If optMedical.Checked = True Then
                .hosGubun = "1"
            ElseIf optLongterm.Checked = True Then
                .hosGubun = "2"
            ElseIf optHanbang.Checked = True Then
                .hosGubun = "3"
            End If
            ' Any leading character other than "1" becomes "0". For example, "0 양방자료" gives "0",
            ' and an empty combo text also gives "0".
            .hanGubun = Microsoft.VisualBasic.Left(cmbYh.Text, 1)
            If Trim(.hanGubun) <> "1" Then
                .hanGubun = "0"
            End If
            ' The first two characters become Saup, e.g. "02 사업자" gives "02".
            .Saup = Microsoft.VisualBasic.Left(cmbSaup.Text, 2)
            ' Weibgu stays "0" when neither optIb nor optWe is checked.
            .Weibgu = "0"
            If optIb.Checked = True Then
                .Weibgu = "1"
            ElseIf optWe.Checked = True Then
                .Weibgu = "2"
            End If
            ' Dates are stored as eight-digit yyyyMMdd strings.
            .Symd = Format(dtpSymd.Value, "yyyyMMdd")
            .Eymd = Format(dtpEymd.Value, "yyyyMMdd")
            ' Each of the three flags stays False unless its checkbox is checked.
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
        End With
    End Sub
    ''' <summary>
    ''' Disabling the whole tab blocks every conversion button while a routine runs. doctorConv
    ''' calls DoEvents, so clicks would otherwise still be processed mid-run.
    ''' </summary>
    Private Sub buttonEnabled(ByVal nEnabled As Boolean)
        tabConv.Enabled = nEnabled
    End Sub


    ''' <summary>
    ''' Looks up one patient by chart number in the local wj table and returns the fields through
    ''' ByRef arguments. When no row matches, all four outputs are set to "". When several rows
    ''' match, only the first is used.
    ''' </summary>
    Private Sub injukRead(ByVal Chart As String, ByRef Suname As String, ByRef Jumin As String, ByRef birthDay As String, ByRef Sex As String)
        Dim SQL As String
        Dim dTable As DataTable

        ' Decryptsql supplies the select expression for the jumin column. The value is then passed
        ' to DecryptValue together with that row's wj_enctype.
        SQL = " SELECT wj_suname, " & Decryptsql("wj_jumin", "wj_jumin") & ", wj_birthday, wj_sex, wj_enctype FROM wj "
        ' Backslashes and single quotes are doubled before the chart is embedded, e.g. O'K\
        ' becomes 'O''K\\'.
        SQL = SQL & " WHERE wj_chart = '" & Replace(Replace(Chart, "\", "\\"), "'", "''") & "' "

        dTable = My_SELECT(myCon, SQL, WSREC.DBDir)

        If dTable.Rows.Count < 1 Then
            Suname = ""
            Jumin = ""
            birthDay = ""
            Sex = ""
            dTable = Nothing
            Exit Sub
        End If

        ' Appending "" turns a DBNull field into an empty string before Trim.
        Suname = Trim(dTable.Rows(0)("wj_suname") & "")
        Jumin = DecryptValue(Trim(dTable.Rows(0)("wj_jumin") & ""), Trim(dTable.Rows(0)("wj_enctype") & ""))
        birthDay = Trim(dTable.Rows(0)("wj_birthday") & "")
        Sex = Trim(dTable.Rows(0)("wj_sex") & "")

        dTable = Nothing
    End Sub

    ''' <summary>
    ''' After the dropdown closes, the business code follows the chosen kind: "1" selects "01 사업자",
    ''' anything else selects "02 사업자".
    ''' </summary>
    Private Sub cmbYh_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbYh.DropDownClosed
        If Trim(Microsoft.VisualBasic.Left(cmbYh.Text, 1)) = "1" Then
            cmbSaup.Text = "01 사업자"
        Else
            cmbSaup.Text = "02 사업자"
        End If
    End Sub

    ''' <summary>
    ''' Clicking the label replaces the connection fields with an alternate server and login.
    ''' </summary>
    Private Sub lblBase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBase.Click
        txtServer.Text = "192.168.1.195"
        txtID.Text = "sa"
        txtPassword.Text = "YOUR_PASSWORD"
    End Sub

    ''' <summary>
    ''' One handler serves all fifteen buttons, and each button's Tag number picks the routine to
    ''' run.
    ''' </summary>
    Private Sub cmdConv1_Click(sender As Object, e As EventArgs) Handles _
                                                                        cmdConv1.Click, cmdConv2.Click, cmdConv3.Click, _
                                                                        cmdConv4.Click, cmdConv5.Click, cmdConv6.Click, _
                                                                        cmdConv7.Click, cmdConv8.Click, cmdConv9.Click, _
                                                                        cmdConv10.Click, cmdConv11.Click, cmdConv12.Click, _
                                                                        cmdConv13.Click, cmdConv14.Click, cmdConv15.Click
        Dim msCon As SqlConnection
        Dim tNumber As Double

        msCon = Nothing
        selectRecordSetting()

        ' SQLConnection fills msCon by reference. On failure the handler exits before the tab is
        ' disabled, so nothing needs restoring.
        If SQLConnection(msCon, selR.Server, "dbbasic", selR.ID, selR.Password) = False Then Exit Sub

        buttonEnabled(False)
        Try
        ' Val turns the Tag into a number. A Tag outside 1–15 matches no branch, so only the
        ' Finally block runs.
        tNumber = Val(sender.Tag)
        If tNumber = 1 Then     '1.병원정보
            hospInfoConv(msCon)
        ElseIf tNumber = 2 Then '2.의사정보
            doctorConv(msCon)
        ElseIf tNumber = 3 Then '3.B/S 처방코드
            bsConv(msCon)
        ElseIf tNumber = 4 Then '4.사업기호
            saupKihoConv(msCon)
        ElseIf tNumber = 5 Then '5.주민번호
            ' This branch uploads a file and does not use msCon.
            injukFileUpload()
        ElseIf tNumber = 6 Then '6.환자정보
            injukConv(msCon)
        ElseIf tNumber = 7 Then '7.진료정보
            itConv(msCon)
        ElseIf tNumber = 8 Then '8.수탁검사처방
            sutakConv(msCon)
        ElseIf tNumber = 9 Then '9.약가/수가정보
            yakSugaConv(msCon)
        ElseIf tNumber = 10 Then '10.묶음코드변환
            ' Each of the eleven local tables that the bundle-code conversion touches goes through
            ' TableExist before mcConv runs.
            Call TableExist(myCon, "", WSREC.DBDir, "mc", True)
            Call TableExist(myCon, "", WSREC.DBDir, "mcc", True)
            Call TableExist(myCon, "", WSREC.DBDir, "mce", True)
            Call TableExist(myCon, "", WSREC.DBDir, "hmc", True)
            Call TableExist(myCon, "", WSREC.DBDir, "hmcc", True)
            Call TableExist(myCon, "", WSREC.DBDir, "hmce", True)
            Call TableExist(myCon, "", WSREC.DBDir, "groupbase", True)
            Call TableExist(myCon, "", WSREC.DBDir, "ys", True)
            Call TableExist(myCon, "", WSREC.DBDir, "jk", True)
            Call TableExist(myCon, "", WSREC.DBDir, "yj", True)
            Call TableExist(myCon, "", WSREC.DBDir, "kt", True)
            mcConv(msCon)
            MsgBox("묶음코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
        ElseIf tNumber = 11 Then    '11.상병명변환
            yongbupConv(msCon)
        ElseIf tNumber = 12 Then    '12.한방(5단위)수가정보
            yakSugaConvH(msCon)
        ElseIf tNumber = 13 Then    '13.치매판정결과 변환
            dementiaResultListConv(msCon)
        ElseIf tNumber = 14 Then    '14.임신출산의료비신청
            sjcConv(msCon)
        ElseIf tNumber = 15 Then    '15.기침감사변환
            kichoGumsaConv(msCon)
        End If
        Finally
            ' Runs even when a routine throws, so the tab comes back and the source connection is
            ' closed; the exception still propagates.
            buttonEnabled(True)

            msCon.Close()
            msCon = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Uses only the newest 병원정보 row (sorted by 적용일 descending) and stores each column in the setup
    ''' table under a pair of group and item codes.
    ''' </summary>
    Private Sub hospInfoConv(ByVal msCon As SqlConnection)
        Dim SQL As String, tCode As String, tMemo As String
        Dim dTable As DataTable

        Call TableExist(myCon, "", WSREC.DBDir, "setup", True)

        Dim dRow As DataRow

        tCode = "01"

        SQL = " SELECT * FROM dbbasic..병원정보 "
        SQL = SQL & " ORDER BY 적용일 DESC "
        dTable = MSSQL_SELECT(msCon, SQL, "")

        ' When the source table is empty, the column-based keys are skipped, but the hosGubun keys
        ' and the two final keys below are still written.
        If dTable.Rows.Count > 0 Then
            dRow = dTable.Rows(0)
            With dRow
                tMemo = Trim(.Item("요양기관기호") & "")
                setupTableInsert("01", "001", tMemo)
                tMemo = Trim(.Item("산재기호") & "")
                ' Dashes are removed, e.g. "123-45-67" becomes "1234567".
                tMemo = Replace(tMemo, "-", "")
                setupTableInsert("01", "002", tMemo)
                ' The institution name is stored under three separate keys.
                tMemo = Trim(.Item("명칭") & "")
                setupTableInsert("00", "001", tMemo)
                setupTableInsert("01", "003", tMemo)
                setupTableInsert("01", "005", tMemo)
                tMemo = Trim(.Item("대표자") & "")
                setupTableInsert("01", "006", tMemo)
                setupTableInsert("01", "015", tMemo)
                tMemo = Trim(.Item("청구담당성명") & "")
                setupTableInsert("01", "024", tMemo)
                tMemo = Trim(.Item("청구담당주민번호") & "")
                setupTableInsert("01", "025", tMemo)
                tMemo = Trim(.Item("우편번호") & "")
                setupTableInsert("01", "011", tMemo)
                tMemo = Trim(.Item("주소") & "")
                setupTableInsert("01", "012", tMemo)
                tMemo = Trim(.Item("전화번호") & "")
                setupTableInsert("01", "008", tMemo)
                tMemo = Trim(.Item("전송번호") & "")
                setupTableInsert("01", "009", tMemo)
                tMemo = Trim(.Item("사업자번호") & "")
                setupTableInsert("01", "007", tMemo)

            End With
        End If
        dTable = Nothing

        ' The fixed values depend on the institution type from selectRecordSetting. For example,
        ' optLongterm ("2") writes "Y" for 00/003 and 01/026, and only type "3" writes "Y" for
        ' 01/032.
        Select Case Trim(selR.hosGubun)
            Case "0"
                setupTableInsert("00", "003", "")
                setupTableInsert("00", "111", "")
                setupTableInsert("01", "013", "의원")
                setupTableInsert("01", "014", "1")
                setupTableInsert("01", "026", "")
                setupTableInsert("01", "031", "L")
                setupTableInsert("01", "032", "")
            Case "1"
                setupTableInsert("00", "003", "")
                setupTableInsert("00", "111", "")
                setupTableInsert("01", "013", "병원")
                setupTableInsert("01", "014", "2")
                setupTableInsert("01", "026", "")
                setupTableInsert("01", "031", "M")
                setupTableInsert("01", "032", "")
            Case "2"
                setupTableInsert("00", "003", "Y")
                setupTableInsert("00", "111", "Y,20071231")
                setupTableInsert("01", "013", "병원")
                setupTableInsert("01", "014", "2")
                setupTableInsert("01", "026", "Y")
                setupTableInsert("01", "031", "M")
                setupTableInsert("01", "032", "")
            Case "3"
                setupTableInsert("00", "003", "Y,Y,Y")
                setupTableInsert("00", "111", "")
                setupTableInsert("01", "013", "병원")
                setupTableInsert("01", "014", "2")
                setupTableInsert("01", "026", "")
                setupTableInsert("01", "031", "M")
                setupTableInsert("01", "032", "Y")
        End Select
        ' These two keys are written for every type, whatever the source held.
        setupTableInsert("01", "043", "Y")
        setupTableInsert("00", "171", "Y")

        MsgBox("병원정보 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
    End Sub

    ''' <summary>
    ''' Rebuilds the doctor table from non-deleted users with 직종 'D'. Codes are numbered 01, 02, …
    ''' in order of 근무기간1 and then 등록일시.
    ''' </summary>
    Private Sub doctorConv(ByVal msCon As SqlConnection)
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "doctor", True)

        Dim SQL As String, tCode As String
        Dim dTable As DataTable
        Dim doctorR As doctorRecord
        doctorR = New doctorRecord

        SQL = " SELECT * FROM dbbasic..사용자정보 "
        SQL = SQL & " WHERE 직종 = 'D' "
        SQL = SQL & " AND 삭제 = '' "
        SQL = SQL & " ORDER BY 근무기간1 ASC, 등록일시 ASC "
        dTable = MSSQL_SELECT(msCon, SQL, "")

        ' The routine exits before the DELETE, so existing doctor rows stay when the source has
        ' none.
        If dTable.Rows.Count < 1 Then
            MsgBox("의사정보 자료가 없습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
            dTable = Nothing
            Exit Sub
        End If

        ' The whole table is cleared first. If an insert fails partway, only the doctors inserted
        ' before it remain.
        SQL = " DELETE FROM doctor "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)

        Dim dRow As DataRow, iCount As Integer, nCount As Integer

        iCount = dTable.Rows.Count
        nCount = 0

        For Each dRow In dTable.Rows
            ' DoEvents lets the progress bar repaint during the loop.
            Application.DoEvents()
            nCount = nCount + 1
            Call doctorR.Initialize()

            ' The code is the row's position, e.g. the third doctor gets "03". From the hundredth
            ' row on, it has three digits.
            tCode = Format(nCount, "00")
            doctorR.Code = tCode
            ' CDate is applied to 근务기간1 without a check, so a null or non-date start date throws.
            ' 근무기간2 is checked with IsDate first.
            doctorR.Ymd = Format(CDate(dRow("근무기간1")), "yyyyMMdd")
            doctorR.Jungji = ""
            If IsDate(dRow("근무기간2")) = True Then
                doctorR.Jungji = Format(CDate(dRow("근무기간2")), "yyyyMMdd")
            End If
            ' This is a string comparison on yyyyMMdd. An end date of 20991231 or later counts as
            ' no end date and is cleared, while an empty value stays empty.
            If Trim(doctorR.Jungji) >= "20991231" Then
                doctorR.Jungji = ""
            End If
            doctorR.Name = Trim(dRow("성명") & "")
            doctorR.Myung = Trim(dRow("표시성명") & "")
            doctorR.Meonheo = Trim(dRow("면허번호") & "")
            doctorR.Kwamok = Trim(dRow("부서코드") & "")
            doctorR.Jinryogye = "2"
            doctorR.Tel = ""
            doctorR.hpTel = ""
            doctorR.Email = ""
            doctorR.Post = ""
            doctorR.Bunji = ""
            doctorR.University = ""
            doctorR.Hakbun = ""
            doctorR.Etc1 = ""
            doctorR.Etc2 = ""
            doctorR.Etc3 = "0"
            doctorR.User = ""
            doctorR.Sign = ""
            doctorR.Etc4 = ""
            doctorR.Etc5 = ""
            ' The license number is copied into both Etc6 and Etc10.
            doctorR.Etc6 = doctorR.Meonheo
            doctorR.skKwamok = "00"
            doctorR.Etc7 = ""
            doctorR.Etc8 = ""
            doctorR.Etc9 = ""
            doctorR.Etc10 = doctorR.Meonheo

            ' Department codes are compared as strings, so "80" and above (and also "9") mean 한의사
            ' with Kind "3". For type "3", 한의사 gets Saup "01" and 의사 gets "02"; every other type
            ' swaps them. For example, Kwamok "81" with type "0" gives Saup "02".
            Select Case Trim(selR.hosGubun)
                Case "3"
                    If Trim(doctorR.Kwamok) >= "80" Then
                        doctorR.Saup = "01"
                        doctorR.Jong = "한의사"
                        doctorR.Kind = "3"
                    Else
                        doctorR.Saup = "02"
                        doctorR.Jong = "의사"
                        doctorR.Kind = "1"
                    End If
                Case Else
                    If Trim(doctorR.Kwamok) >= "80" Then
                        doctorR.Saup = "02"
                        doctorR.Jong = "한의사"
                        doctorR.Kind = "3"
                    Else
                        doctorR.Saup = "01"
                        doctorR.Jong = "의사"
                        doctorR.Kind = "1"
                    End If
            End Select

            Call doctorTableInsert(doctorR)

            With motherForm.barSub
                ' Percentage of rows done, e.g. 3 of 8 gives 37.5, which CLng rounds to 38.
                .Value = CLng((nCount / iCount) * 100)
                .Text = .Value & " %"
            End With
        Next


        dTable = Nothing
        MsgBox("의사정보 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
    End Sub

    ''' <summary>
    ''' Adds the wjxray2 index on wj_xray. Resume Next ignores any error from the statement, so
    ''' repeated calls do not stop.
    ''' </summary>
    Private Sub wjAlter()
        On Error Resume Next
        Dim SQL As String

        SQL = " ALTER TABLE wj "
        SQL = SQL & " ADD INDEX wjxray2 ( wj_xray ) "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Initialize clears the other fields of jhRecord before the three given values are set and the
    ''' record is inserted.
    ''' </summary>
    Private Sub jhAdd(ByVal Saupkiho As String, ByVal SaupMyung As String, ByVal Yuhyung As String)
        Dim jhR As jhRecord
        jhR = New jhRecord

        jhR.Initialize()
        jhR.saupKiho = Saupkiho
        jhR.saupMyung = SaupMyung
        jhR.Yuhyung = Yuhyung
        Call jhTableInsert(jhR)
    End Sub


End Class
