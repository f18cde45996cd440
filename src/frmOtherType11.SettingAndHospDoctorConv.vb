' The form copies its control values into the shared selR record and opens a SQL Server connection
' to the "Almighty" database. It then runs one conversion routine, chosen by the Tag of the
' clicked button, and writes the results into local tables through the modOtherConversion helpers.
' firstSetting must run before any conversion click, because it resets selR and fills the combo
' boxes whose leading characters selectRecordSetting parses. Every click re-reads all controls, so
' selR always reflects the form at click time. Hospital and doctor conversion both branch on
' selR.hosGubun, and doctor conversion reports progress on the parent form's barSub.
Imports System
Imports System.Data
Imports VB = Microsoft.VisualBasic
Imports DevComponents.DotNetBar
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient

Imports pelnodexVarSetup.modVarSetup
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon
Imports pelnodexModCommon.modCommon
Partial Public Class frmOtherType11
    Inherits DevComponents.DotNetBar.OfficeForm

    'Mother 폼 선언 (barSub 사용위해)

    Public Function firstSetting() As Boolean

        ' These defaults are what selectRecordSetting later trims and copies into selR when the
        ' user leaves them unchanged.
        txtServer.Text = modCommon.COMNAME
        txtID.Text = "ixnenex"
        txtPassword.Text = "PASSWORD_PLACEHOLDER"

        ' Format yields a string that is converted back to a date, so both pickers start at
        ' today's date with no time part.
        dtpSymd.Value = Format(Now, "yyyy-MM-dd")
        dtpEymd.Value = Format(Now, "yyyy-MM-dd")

        ' Each item begins with its code digit, because selectRecordSetting and
        ' cmbYh_DropDownClosed read only the first character.
        With cmbYh
            .Items.Add("0 양방자료")
            .Items.Add("1 한방자료")
            .Text = "0 양방자료"
        End With

        ' The two-character prefix becomes selR.Saup. The combo is disabled, so its value changes
        ' only through cmbYh_DropDownClosed.
        With cmbSaup
            .Items.Add("01 사업자")
            .Items.Add("02 사업자")
            .Text = "01 사업자"
            .Enabled = False
        End With


        ' Puts selR into its default state before any conversion, and each click later overwrites
        ' its fields.
        selR.Initialize()


        firstSetting = True

    End Function

    ''' <summary>
    ''' Each flag and code is first set to its default and then overridden, so an unchecked control
    ''' always yields the default value.
    ''' </summary>
    Private Sub selectRecordSetting()

        With selR
            .Server = Trim(txtServer.Text)
            .ID = Trim(txtID.Text)
            .Password = Trim(txtPassword.Text)

            ' Stays "0" when none of the three options is checked. For example, checking
            ' optLongterm gives "2". hospInfoConv and doctorConv branch on this value.
            .hosGubun = "0"
            If optMedical.Checked = True Then
                .hosGubun = "1"
            ElseIf optLongterm.Checked = True Then
                .hosGubun = "2"
            ElseIf optHanbang.Checked = True Then
                .hosGubun = "3"
            End If

            .hanGubun = VB.Left(cmbYh.Text, 1)
            ' Only "1" is kept; any other first character, including that of an empty text,
            ' becomes "0".
            If Trim(.hanGubun) <> "1" Then .hanGubun = "0"

            ' For example, "02 사업자" gives "02".
            .Saup = VB.Left(cmbSaup.Text, 2)

            ' Stays "0" when neither optIb nor optWe is checked.
            .Weibgu = "0"
            If optIb.Checked = True Then
                .Weibgu = "1"
            ElseIf optWe.Checked = True Then
                .Weibgu = "2"
            End If

            ' Both dates become eight-digit yyyyMMdd strings, which allows plain string
            ' comparison.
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
    ''' Disabling the whole tab blocks a second conversion from starting while one runs, since the
    ''' loops call Application.DoEvents.
    ''' </summary>
    Private Sub buttonEnabled(ByVal nEnabled As Boolean)
        tabConv.Enabled = nEnabled
    End Sub

    ''' <summary>
    ''' Looks up one patient by chart in the local wj table and returns name, decrypted jumin,
    ''' birthday and sex through the ByRef arguments. When no row matches, all four are set to empty
    ''' strings.
    ''' </summary>
    Private Sub injukRead(ByVal Chart As String, ByRef Suname As String, ByRef Jumin As String, _
                          ByRef birthDay As String, ByRef Sex As String)
        Dim DtTemp As DataTable
        Dim strSQL As String = ""

        strSQL = " SELECT wj_suname, " & modCommon.Decryptsql("wj_jumin", "wj_jumin") & ", wj_birthday, wj_sex, wj_enctype FROM wj "
        ' Appending "" turns Nothing into an empty string before escaping.
        strSQL = strSQL & " WHERE wj_chart = '" & MySqlHelper.EscapeString(Chart & "") & "' "

        DtTemp = modCommon.My_SELECT(modCommon.myCon, strSQL, modCommon.WSREC.DBDir)
        If DtTemp.Rows.Count < 1 Then
            Suname = "" : Jumin = "" : birthDay = "" : Sex = ""

        Else
            ' Only the first row is used if several rows share the chart.
            Suname = Trim(DtTemp.Rows(0)("wj_suname") & "")
            ' The row's own wj_enctype is passed along, so each value is decrypted according to
            ' the type stored with it.
            Jumin = modCommon.DecryptValue(Trim(DtTemp.Rows(0)("wj_jumin") & ""), Trim(DtTemp.Rows(0)("wj_enctype") & ""))

            birthDay = Trim(DtTemp.Rows(0)("wj_birthday") & "")
            Sex = Trim(DtTemp.Rows(0)("wj_sex") & "")

        End If

        DtTemp = Nothing

    End Sub

    Private Sub cmbYh_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbYh.DropDownClosed
        ' Choosing code "1" selects business "01", and anything else selects "02".
        If Trim(VB.Left(cmbYh.Text, 1)) = "1" Then
            cmbSaup.Text = "01 사업자"
        Else
            cmbSaup.Text = "02 사업자"
        End If
    End Sub

    Private Sub lblBase_Click(sender As Object, e As EventArgs) Handles lblBase.Click
        ' Clicking the label replaces the connection fields with a fixed preset.
        txtServer.Text = "192.168.1.195"
        txtID.Text = "sa"
        txtPassword.Text = "PASSWORD_PLACEHOLDER"
    End Sub

    ''' <summary>
    ''' All sixteen buttons share this handler, and Val of the sender's Tag picks the routine. A Tag
    ''' matching no branch only connects and disconnects.
    ''' </summary>
    Private Sub cmdConv1_Click(sender As Object, e As EventArgs) Handles cmdConv1.Click, cmdConv2.Click,
                                                                         cmdConv3.Click, cmdConv4.Click, cmdConv5.Click,
                                                                         cmdConv6.Click, cmdConv7.Click, cmdConv8.Click,
                                                                         cmdConv9.Click, cmdConv10.Click, cmdConv11.Click,
                                                                         cmdConv12.Click, cmdConv13.Click, cmdConv14.Click,
                                                                         cmdConv15.Click, cmdConv16.Click

        Dim msCon As SqlClient.SqlConnection = Nothing
        Dim nTag As Double

        ' This must come first so that selR holds the current server, credentials and options.
        selectRecordSetting()

        ' On failure the method returns before the Try, so buttons stay enabled and no Close is
        ' attempted.
        If modOtherConversion.SQLConnection(msCon, selR.Server, "Almighty", selR.ID, selR.Password) = False Then
            modCommon.Msg("Ms SQL Server 연결에 실패하였습니다.!!", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        ' Finally re-enables the tab and closes the connection even when a routine throws.
        buttonEnabled(False)
        Try

        nTag = Val(sender.Tag)

        If nTag = 1 Then
            hospInfoConv(msCon)
        ElseIf nTag = 2 Then
            doctorConv(msCon)
        ElseIf nTag = 3 Then
            bsConv(msCon)
        ElseIf nTag = 4 Then
            saupKihoConv(msCon)
        ElseIf nTag = 5 Then
            injukFileUpload()
        ElseIf nTag = 6 Then
            injukConv(msCon)
        ElseIf nTag = 7 Then
            itConv(msCon)
        ElseIf nTag = 8 Then
            sutakConv(msCon)
        ElseIf nTag = 9 Then
            yakSugaConv(msCon)
        ElseIf nTag = 10 Then

            ' All seven local tables are checked through TableExist before mcConv reads from SQL
            ' Server.
            Call TableExist(myCon, "", WSREC.DBDir, "mc", True)
            Call TableExist(myCon, "", WSREC.DBDir, "mcc", True)
            Call TableExist(myCon, "", WSREC.DBDir, "mce", True)

            Call TableExist(myCon, "", WSREC.DBDir, "hmc", True)
            Call TableExist(myCon, "", WSREC.DBDir, "hmcc", True)
            Call TableExist(myCon, "", WSREC.DBDir, "hmce", True)

            Call TableExist(myCon, "", WSREC.DBDir, "groupbase", True)

            mcConv(msCon)


            MsgBox("묶음코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "샘 플 시 스 템 (주)")

        ElseIf nTag = 11 Then
            yongbupConv(msCon)
        ElseIf nTag = 13 Then
        ElseIf nTag = 14 Then
            sjcConv(msCon)
        ElseIf nTag = 15 Then
            kichoGumsaConv(msCon)
        ElseIf nTag = 16 Then
            nurseMemoConv(msCon)
        End If

        Finally
        buttonEnabled(True)

        msCon.Close()
        msCon = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Reads the first orga_info row and writes setup entries under group strYeo ("01"), plus one
    ''' group "00" entry. The group "00" entries after the row block are written even when orga_info
    ''' is empty.
    ''' </summary>
    Private Sub hospInfoConv(ByVal msCon As SqlClient.SqlConnection)
        Dim DtTemp As DataTable
        Dim StrSQL As String
        Dim strYeo As String = ""
        Dim strKey As String

        Call TableExist(myCon, "", WSREC.DBDir, "setup", True)
        strYeo = "01"
        StrSQL = " Select * FROM orga_info "
        DtTemp = MSSQL_SELECT(msCon, StrSQL, "")

        If DtTemp.Rows.Count > 0 Then
            With DtTemp.Rows(0)
                strKey = Trim(.Item("care_org_id") & "")
                ' The organisation id goes under key 001, and the name is stored under three keys.
                modOtherConversion.setupTableInsert(strYeo, "001", strKey)

                strKey = Trim(.Item("care_org_name") & "")
                modOtherConversion.setupTableInsert("00", "001", strKey)
                modOtherConversion.setupTableInsert(strYeo, "003", strKey)
                modOtherConversion.setupTableInsert(strYeo, "005", strKey)

                modOtherConversion.setupTableInsert(strYeo, "017", "23")
                modOtherConversion.setupTableInsert(strYeo, "027", "10100101")
                modOtherConversion.setupTableInsert(strYeo, "043", "Y")

                ' Cases "1", "2" and "3" write the same 013, 014 and 031 values and differ only in
                ' 026 and 032. Any other hosGubun, including "0", takes the Else branch.
                Select Case Trim(selR.hosGubun)
                    Case "1"
                        modOtherConversion.setupTableInsert(strYeo, "013", "병원")
                        modOtherConversion.setupTableInsert(strYeo, "014", "2")
                        modOtherConversion.setupTableInsert(strYeo, "026", "")
                        modOtherConversion.setupTableInsert(strYeo, "031", "M")
                        modOtherConversion.setupTableInsert(strYeo, "032", "")

                    Case "2"
                        modOtherConversion.setupTableInsert(strYeo, "013", "병원")
                        modOtherConversion.setupTableInsert(strYeo, "014", "2")
                        modOtherConversion.setupTableInsert(strYeo, "026", "Y")
                        modOtherConversion.setupTableInsert(strYeo, "031", "M")
                        modOtherConversion.setupTableInsert(strYeo, "032", "")

                    Case "3"
                        modOtherConversion.setupTableInsert(strYeo, "013", "병원")
                        modOtherConversion.setupTableInsert(strYeo, "014", "2")
                        modOtherConversion.setupTableInsert(strYeo, "026", "")
                        modOtherConversion.setupTableInsert(strYeo, "031", "M")
                        modOtherConversion.setupTableInsert(strYeo, "032", "Y")

                    Case Else
                        modOtherConversion.setupTableInsert(strYeo, "013", "의원")
                        modOtherConversion.setupTableInsert(strYeo, "014", "1")
                        modOtherConversion.setupTableInsert(strYeo, "026", "")
                        modOtherConversion.setupTableInsert(strYeo, "031", "L")
                        modOtherConversion.setupTableInsert(strYeo, "032", "")

                End Select

            End With
        End If
        DtTemp = Nothing

        'setup 의 00 코드 정보
        Select Case Trim(selR.hosGubun)
            ' These group "00" entries depend only on hosGubun. A value outside "0" to "3" writes
            ' none of them.
            Case "0"
                modOtherConversion.setupTableInsert("00", "003", "")
                modOtherConversion.setupTableInsert("00", "111", "")
            Case "1"
                modOtherConversion.setupTableInsert("00", "003", "")
                modOtherConversion.setupTableInsert("00", "111", "")
            Case "2"
                modOtherConversion.setupTableInsert("00", "003", "Y")
                modOtherConversion.setupTableInsert("00", "111", "Y,20071231")
            Case "3"
                modOtherConversion.setupTableInsert("00", "003", "Y,Y,Y")
                modOtherConversion.setupTableInsert("00", "111", "")
        End Select

        ' Written again here, so key 043 in group "01" is set even when orga_info returned no
        ' rows.
        modOtherConversion.setupTableInsert(strYeo, "043", "Y")
        modOtherConversion.setupTableInsert("00", "171", "Y")
        MsgBox("병원정보 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "샘 플 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Reads hsp_doctor ordered by dr_code and builds one doctorRecord per row. Each record is
    ''' passed to doctorTableInsert, and the routine stops with a message when the table is empty.
    ''' </summary>
    Private Sub doctorConv(ByVal msCon As SqlClient.SqlConnection)

        Dim StrSQL As String
        Dim DtTemp As DataTable

        Dim i As Integer, NewMeta As Integer

        Dim doctR As modOtherStructure.doctorRecord

        ' Initialize runs again for each row, so no field value carries over from the previous
        ' doctor.
        doctR = Nothing
        'Progress bar 0으로 초기화
        motherForm.barSub.Value = 0

        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "doctor", True)
        StrSQL = " Select * FROM hsp_doctor "
        StrSQL += " ORDER BY dr_code ASC "
        DtTemp = MSSQL_SELECT(msCon, StrSQL, "")

        If DtTemp.Rows.Count < 1 Then
            MsgBox("의사정보 자료가 없습니다.!!", MsgBoxStyle.Information, "샘 플 시 스 템 (주)")
            DtTemp = Nothing
            Exit Sub
        End If

        NewMeta = DtTemp.Rows.Count
        i = 0

        For Each DR As DataRow In DtTemp.Rows
            ' DoEvents lets the progress bar and labels repaint during the loop.
            Application.DoEvents()

            i = i + 1

            doctR.Initialize()
            Dim DR_JongName As String = Trim(DR("dr_jongname") & "")

            ' Format with "00" pads a numeric code, so 3 becomes "03".
            doctR.Code = Format(DR("dr_code"), "00")
            doctR.Ymd = Trim(DR("dr_indate") & "")
            ' A missing start date falls back to 19950101.
            If Trim(doctR.Ymd) = "" Then doctR.Ymd = "19950101"
            doctR.Jungji = Trim(DR("dr_outdate") & "")
            ' The comparison is on strings, so any outdate sorting at or after "20991231" is
            ' treated as having no stop date.
            If Trim(doctR.Jungji) >= "20991231" Then doctR.Jungji = ""

            doctR.Name = Trim(DR("dr_name") & "")
            doctR.Myung = doctR.Name

            doctR.Meonheo = Trim(DR("dr_licen") & "")
            doctR.Kwamok = Trim(DR("dr_gwacode") & "")
            ' An empty department code defaults to "23".
            If Trim(doctR.Kwamok) = "" Then doctR.Kwamok = "23"
            doctR.Jinryogye = "2"

            doctR.Tel = ""
            doctR.hpTel = ""
            doctR.Email = ""
            doctR.Post = ""
            doctR.Bunji = ""
            doctR.University = ""
            doctR.Hakbun = ""
            doctR.Etc1 = ""
            doctR.Etc2 = ""
            doctR.Etc3 = "0"

            doctR.User = ""
            doctR.Sign = ""

            doctR.Etc4 = Trim(DR("dr_licen2") & "")
            doctR.Etc5 = ""
            doctR.Etc6 = doctR.Meonheo

            doctR.skKwamok = "00"
            doctR.Etc7 = ""
            doctR.Etc8 = ""
            doctR.Etc9 = ""
            doctR.Etc10 = doctR.Meonheo

            ' Like without wildcards requires an exact match, so only names whose first two
            ' characters are "한의" qualify.
            If VB.Left(DR_JongName, 2) Like "한의" Then
                ' Compared as a number: a code such as "23" is below 80 and is raised to "85".
                If Val(Trim(doctR.Kwamok)) < 80 Then
                    doctR.Kwamok = "85"
                End If
            End If

            ' Kwamok of 80 or above gives 한의사 with Kind "3"; otherwise 의사 with Kind "1". Only the
            ' business code swaps with hosGubun. For example, with hosGubun "0" and Kwamok "85",
            ' Saup is "02", while with hosGubun "3" it is "01".
            Select Case Trim(selR.hosGubun)
                Case "3"
                    '추가 한방이였는지, 양방이였는지 체크.(임의)
                    If Val(Trim(doctR.Kwamok)) >= 80 Then
                        doctR.Saup = "01"
                        doctR.Jong = "한의사"
                        doctR.Kind = "3"
                    Else
                        doctR.Saup = "02"
                        doctR.Jong = "의사"
                        doctR.Kind = "1"
                    End If
                Case Else
                    If Val(Trim(doctR.Kwamok)) >= 80 Then
                        doctR.Saup = "02"
                        doctR.Jong = "한의사"
                        doctR.Kind = "3"
                    Else
                        doctR.Saup = "01"
                        doctR.Jong = "의사"
                        doctR.Kind = "1"
                    End If
            End Select

            modOtherConversion.doctorTableInsert(doctR)

            With motherForm.barSub
                ' Gives the percentage of rows processed; row 5 of 20 shows 25.
                .Value = CLng((i / NewMeta) * 100)
                .Text = .Value & " %"
            End With

        Next
        DtTemp = Nothing

        MsgBox("의사정보 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "샘 플 시 스 템 (주)")


    End Sub
    ''' <summary>
    ''' Maps insrKind to a two-digit code, and UCase lets "j" and "s" match. Jongbl is cleared first
    ''' and set only for kind "2" with types 01, 02 or 04. For example, ("2", "02") returns "05"
    ''' with Jongbl "2", and an unknown kind returns "06".
    ''' </summary>
    Private Function welvavikYuhyungSeek(ByVal insrKind As String, ByVal insrKindType As String, Optional ByRef Jongbl As String = "") As String

        Dim strYh As String

        Jongbl = ""

        Select Case UCase(insrKind)
            Case "1"
                strYh = "04"
            Case "2"
                strYh = "05"

                Select Case Trim(insrKindType)
                    Case "01"
                        Jongbl = "1"
                    Case "02"
                        Jongbl = "2"
                    Case "04"
                        Jongbl = "4"
                End Select

            Case "J"
                strYh = "07"
            Case "S"
                strYh = "08"
            Case Else
                strYh = "06"
        End Select

        welvavikYuhyungSeek = strYh

    End Function

End Class
