' Copies records from a SQL Server source database into the local database reached through myCon.
' It covers hospital settings, doctors, insurer codes, and patient demographics with their
' insurance rows. firstSetting must run first: it fills the connection defaults and initializes
' selR. On each button click, selectRecordSetting refreshes selR from the form, a SqlConnection is
' opened, and work is dispatched on the button's Tag. Every converter calls TableExist on its
' targets, reads source rows with MSSQL_SELECT, maps each row into a record structure and hands it
' to an insert helper. While it runs, it reports progress through motherForm's barSub and
' lblInfoSub, and Application.DoEvents keeps the window painting.
Imports MySql.Data
Imports MySql.Data.MySqlClient

Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls

Imports milaVia.modOtherStructure

Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon

Public Class frmOtherType6
    ''' <summary>
    ''' Late-bound owner form; the converters read and write its barSub, lblInfoMain and lblInfoSub,
    ''' so it must be assigned to an object exposing those members before any conversion button is
    ''' clicked.
    ''' </summary>
    Public motherForm As Object
    ''' <summary>
    ''' Snapshot of the form's connection and option settings; it is rebuilt by selectRecordSetting
    ''' on every click, and hospInfoConv and doctorConv branch on its hosGubun.
    ''' </summary>
    Dim selR As modOtherStructure.selectRecord
    ''' <summary>
    ''' Puts default connection values and today's date on screen, locks the business combo and
    ''' initializes selR; it always returns True.
    ''' </summary>
    Public Function firstSetting() As Boolean
        txtServer.Text = COMNAME                     ''선택한 투정이름을 화면지정
        txtDatabase.Text = "BogamDB"
        txtID.Text = "sa"
        txtPassword.Text = ""

        ' Format yields a string that is converted back to a Date when assigned, so both pickers
        ' start on today.
        dtpSymd.Value = Format(Now(), "yyyy-MM-dd")
        dtpEymd.Value = Format(Now(), "yyyy-MM-dd")

        With cmbSaup
            .Items.Add("01 사업자")
            .Items.Add("02 사업자")
            .Text = "01 사업자"
            ' With the combo disabled, selectRecordSetting always takes Saup from the "01 사업자"
            ' entry set here.
            .Enabled = False
        End With

        selR.Initialize()

        firstSetting = True
    End Function
    ''' <summary>
    ''' Copies the trimmed text boxes and option buttons into selR; it is called at the start of
    ''' every click, so edits made on screen between runs take effect.
    ''' </summary>
    Private Sub selectRecordSetting()
        With selR
            .Server = Trim(txtServer.Text)
            .Database = Trim(txtDatabase.Text)
            .ID = Trim(txtID.Text)
            .Password = Trim(txtPassword.Text)
            ' hosGubun stays "0" when none of the three options is checked, otherwise it becomes
            ' "1", "2" or "3"; no other value can reach the converters.
            .hosGubun = "0"
            If optMedical.Checked = True Then
                .hosGubun = "1"
            ElseIf optLongterm.Checked = True Then
                .hosGubun = "2"
            ElseIf optHanbang.Checked = True Then
                .hosGubun = "3"
            End If

            .replaceChar = Trim(txtChar.Text)
            .maxChart = Trim(txtMaxChart.Text)

            ' The first two characters of the combo text form the code, e.g. "01 사업자" gives "01".
            .Saup = Microsoft.VisualBasic.Left(cmbSaup.Text, 2)
            ' Same pattern as hosGubun: "0" unless optIb ("1") or optWe ("2") is checked.
            .Weibgu = "0"
            If optIb.Checked = True Then
                .Weibgu = "1"
            ElseIf optWe.Checked = True Then
                .Weibgu = "2"
            End If

            ' Both dates are stored as eight-digit year-month-day strings.
            .Symd = Format(dtpSymd.Value, "yyyyMMdd")
            .Eymd = Format(dtpEymd.Value, "yyyyMMdd")
            .jinryoDelete = False
            If chkDel.Checked = True Then .jinryoDelete = True

        End With
    End Sub

    ''' <summary>
    ''' Disabling the whole tab stops another conversion button from being clicked while
    ''' Application.DoEvents pumps messages during a long run.
    ''' </summary>
    Private Sub buttonEnabled(ByVal nEnabled As Boolean)
        tabConv.Enabled = nEnabled
    End Sub
    ''' <summary>
    ''' Looks up one local wj row by chart number and returns its name, decrypted resident number,
    ''' birthday and sex through the ByRef arguments; when no row matches, all four come back as
    ''' empty strings, and extra rows beyond the first are ignored.
    ''' </summary>
    Private Sub injukRead(ByVal Chart As String, ByRef Suname As String, ByRef Jumin As String, ByRef birthDay As String, ByRef Sex As String)
        Dim tmpSql As String
        Dim tmpDt As DataTable
        ' Decryptsql wraps the stored wj_jumin column, and the row's wj_enctype is then passed to
        ' DecryptValue so each value is decoded with the type it was stored with.
        tmpSql = " SELECT wj_suname, " & Decryptsql("wj_jumin", "wj_jumin") & ", wj_birthday, wj_sex, wj_enctype FROM wj "
        ' Single quotes in the chart are doubled so the value stays one SQL string literal.
        tmpSql = tmpSql & " WHERE wj_chart = '" & Replace(Chart, "'", "''") & "' "
        tmpDt = My_SELECT(myCon, tmpSql, WSREC.DBDir)
        If tmpDt.Rows.Count < 1 Then
            Suname = ""
            Jumin = ""
            birthDay = ""
            Sex = ""
        Else
            Suname = Trim(tmpDt.Rows(0)("wj_suname") & "")
            Jumin = DecryptValue(Trim(tmpDt.Rows(0)("wj_jumin") & ""), Trim(tmpDt.Rows(0)("wj_enctype") & ""))
            birthDay = Trim(tmpDt.Rows(0)("wj_birthday") & "")
            Sex = Trim(tmpDt.Rows(0)("wj_sex") & "")
        End If
        tmpDt = Nothing
    End Sub
    ''' <summary>
    ''' Shared handler for ten buttons; each button's Tag chooses the converter.
    ''' </summary>
    Private Sub cmdConv1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConv1.Click, cmdConv3.Click, cmdConv2.Click, cmdConv4.Click, cmdConv11.Click, cmdConv13.Click, cmdConv12.Click, cmdConv22.Click, cmdConv21.Click, cmdConv23.Click
        Dim msCon As SqlClient.SqlConnection = Nothing
        selectRecordSetting()
        ' On a failed connection the user is told and the handler returns before the tab is
        ' disabled, so the screen stays usable.
        If SQLConnection(msCon, selR.Server, selR.Database, selR.ID, selR.Password) = False Then
            MsgBox("데이터베이스연결을 확인하세요.!!", vbInformation + vbOKOnly, "샘 플 시 스 템 (주)")
            Exit Sub
        End If
        Call buttonEnabled(False)
        ' Val turns the Tag text into a number, so an empty or non-numeric Tag gives 0 and falls
        ' to Case Else; only tags 1, 2, 4 and 11 start any work.
        Select Case Val(sender.Tag)
            Case 1
                Call hospInfoConv(msCon)
            Case 2
                Call doctorConv(msCon)
            Case 4
                Call saupKihoConv(msCon)
            Case 11
                Call injukConv(msCon)
            Case 12, 13, 21, 22
            Case Else

        End Select
        ' The tab is re-enabled and the source connection closed only after the converter returns.
        Call buttonEnabled(True)
        msCon.Close()
        msCon = Nothing
    End Sub
    ''' <summary>
    ''' Reads the first row of the source hospital table and stores each field as a setup entry
    ''' under group "01" with a three-digit key, then adds entries that depend on hosGubun.
    ''' </summary>
    Private Sub hospInfoConv(ByVal msCon As SqlClient.SqlConnection)
        Dim tmpSql As String
        Dim tmpDt As DataTable
        Dim strCode, strVal As String
        strCode = ""
        Call TableExist(myCon, "", WSREC.DBDir, "setup", True)
        strCode = "01"

        ' Only row 0 is used; with no rows, none of the "01" entries are written.
        tmpSql = " SELECT * FROM hospital "
        tmpDt = MSSQL_SELECT(msCon, tmpSql, "")
        If tmpDt.Rows.Count > 0 Then
            With tmpDt.Rows(0)
                strVal = Trim(.Item("hsp_hospno") & "")
                Call setupTableInsert(strCode, "001", strVal)
                strVal = Trim(.Item("hsp_corpname") & "")
                Call setupTableInsert(strCode, "003", strVal)
                ' The corporate name is stored under both "003" and "005"; piInformationAdd later
                ' reads "005" (and "001") from the setup, so this conversion supplies those
                ' values.
                Call setupTableInsert(strCode, "005", strVal)

                strVal = Trim(.Item("hsp_name") & "")
                Call setupTableInsert(strCode, "006", strVal)

                strVal = Trim(.Item("hsp_corpno") & "")
                Call setupTableInsert(strCode, "007", strVal)

                strVal = Trim(.Item("hsp_tel") & "")
                Call setupTableInsert(strCode, "008", strVal)

                strVal = Trim(.Item("hsp_fax") & "")
                Call setupTableInsert(strCode, "009", strVal)

                strVal = Trim(.Item("hsp_drname") & "")
                Call setupTableInsert(strCode, "015", strVal)
                ' The director's name likewise goes under both "015" and "024".
                Call setupTableInsert(strCode, "024", strVal)

                strVal = Trim(.Item("hsp_post") & "")
                Call setupTableInsert(strCode, "011", strVal)

                strVal = Trim(.Item("hsp_addr") & "")
                Call setupTableInsert(strCode, "012", strVal)

                strVal = Trim(.Item("hsp_licenseno") & "")
                Call setupTableInsert(strCode, "016", strVal)

                ' Example: hosGubun "0" writes "의원", "1" and "L"; "1" to "3" all write "병원", "2"
                ' and "M". In addition, "2" sets group "00" key "003" to "Y" and "026" to "Y", and
                ' "3" sets "00"/"003" to "Y,Y,Y" and "032" to "Y".
                Select Case Trim(selR.hosGubun)
                    Case "0"
                        Call setupTableInsert("00", "003", "") '삭감방지 원내조제
                        Call setupTableInsert("00", "111", "")

                        Call setupTableInsert(strCode, "013", "의원")
                        Call setupTableInsert(strCode, "014", "1")
                        Call setupTableInsert(strCode, "026", "")
                        Call setupTableInsert(strCode, "031", "L")
                        Call setupTableInsert(strCode, "032", "")
                    Case "1"
                        Call setupTableInsert("00", "003", "")
                        Call setupTableInsert("00", "111", "")

                        Call setupTableInsert(strCode, "013", "병원")
                        Call setupTableInsert(strCode, "014", "2")
                        Call setupTableInsert(strCode, "026", "")

                        Call setupTableInsert(strCode, "031", "M")
                        Call setupTableInsert(strCode, "032", "")
                    Case "2"
                        Call setupTableInsert("00", "003", "Y")
                        Call setupTableInsert("00", "111", "Y,20071231")

                        Call setupTableInsert(strCode, "013", "병원")
                        Call setupTableInsert(strCode, "014", "2")
                        Call setupTableInsert(strCode, "026", "Y")

                        Call setupTableInsert(strCode, "031", "M")
                        Call setupTableInsert(strCode, "032", "")
                    Case "3"
                        Call setupTableInsert("00", "003", "Y,Y,Y")
                        Call setupTableInsert("00", "111", "")

                        Call setupTableInsert(strCode, "013", "병원")
                        Call setupTableInsert(strCode, "014", "2")
                        Call setupTableInsert(strCode, "026", "")

                        Call setupTableInsert(strCode, "031", "M")
                        Call setupTableInsert(strCode, "032", "Y")

                End Select

                ' Written for every hosGubun, but only when a hospital row exists.
                Call setupTableInsert(strCode, "043", "Y")
            End With
        End If
        tmpDt = Nothing
        ' Written even when the source table returned no row.
        Call setupTableInsert("00", "171", "Y")
        MsgBox("병원정보 변환이 완료되었습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
    End Sub
    ''' <summary>
    ''' Replaces the local doctor table with source staff whose workposition is set and whose 직책 is
    ''' one of six listed codes, ordered by workposition.
    ''' </summary>
    Private Sub doctorConv(ByVal msCon As SqlClient.SqlConnection)
        Dim tmpDocRec As New modOtherStructure.doctorRecord
        Dim tmpSql As String, tmpCmd As String
        Dim tmpDt As DataTable
        Dim tmpDr As DataRow

        Dim tmpRecordCount As Integer, tmpRecordNo As Integer

        tmpCmd = ""
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "doctor", True)
        tmpSql = " SELECT * FROM 직원마스터 "
        tmpSql = tmpSql & " WHERE workposition NOT IN ('0','') "
        tmpSql = tmpSql & " AND 직책 IN ( '01', '014', '03', '034', '13', '033' ) "
        tmpSql = tmpSql & " ORDER BY workposition ASC "
        tmpDt = MSSQL_SELECT(msCon, tmpSql, "")
        ' On an empty result the method returns before the delete, so existing doctor rows
        ' survive.
        If tmpDt.Rows.Count < 1 Then
            MsgBox("의사정보 자료가 없습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
            tmpDt = Nothing
            Exit Sub
        End If

        ' Every existing doctor row is removed before inserting; if the loop stops midway, only
        ' the rows inserted so far remain.
        tmpCmd = " DELETE FROM doctor "
        Call My_EXECUTE(myCon, tmpCmd, WSREC.DBDir)

        tmpRecordCount = tmpDt.Rows.Count
        tmpRecordNo = 0

        For Each tmpDr In tmpDt.Rows
            Application.DoEvents()

            tmpRecordNo = tmpRecordNo + 1
            tmpDocRec.Initialize()
            ' Two-digit code from workposition, e.g. "3" becomes "03"; Format does not shorten
            ' longer values, so "123" stays "123".
            tmpDocRec.Code = Format(Val(tmpDr.Item("workposition")), "00")
            ' Dashes are removed from the hire and leaving dates so they are stored as plain digit
            ' strings.
            tmpDocRec.Ymd = Replace(Trim(tmpDr.Item("입사일") & ""), "-", "")
            tmpDocRec.Jungji = Replace(Trim(tmpDr.Item("퇴사일") & ""), "-", "")

            tmpDocRec.Name = Trim(tmpDr.Item("성명") & "")
            tmpDocRec.Myung = Trim(tmpDr.Item("성명") & "")
            tmpDocRec.Meonheo = Trim(tmpDr.Item("의사면허번호") & "")
            tmpDocRec.Kwamok = Format(Val(Trim(tmpDr.Item("소속부서") & "")), "00")
            ' A department that is empty, zero or non-numeric gives Val 0, and the department then
            ' defaults to "23".
            If Val(tmpDocRec.Kwamok) = 0 Then tmpDocRec.Kwamok = "23"

            tmpDocRec.Jinryogye = "2"
            tmpDocRec.Tel = ""
            tmpDocRec.hpTel = ""
            tmpDocRec.Email = ""
            tmpDocRec.Post = ""
            tmpDocRec.Bunji = ""
            tmpDocRec.University = ""
            tmpDocRec.Hakbun = ""
            tmpDocRec.Etc1 = ""
            tmpDocRec.Etc2 = ""
            tmpDocRec.Etc3 = "0"
            tmpDocRec.User = ""
            tmpDocRec.Sign = ""
            tmpDocRec.Etc4 = ""
            tmpDocRec.Etc5 = ""
            tmpDocRec.Etc6 = ""

            tmpDocRec.skKwamok = "00"

            tmpDocRec.Etc7 = ""
            tmpDocRec.Etc8 = ""
            tmpDocRec.Etc9 = ""
            tmpDocRec.Etc10 = ""

            Select Case Trim(selR.hosGubun)
                Case "3"
                    ' String comparison: "85" counts as 80 or above and gets Kind "3", while a
                    ' three-digit "100" sorts below "80" and gets Kind "1". For hosGubun "3",
                    ' department codes 80 and above go to business "01"; for all other hosGubun
                    ' values they go to "02".
                    If Trim(tmpDocRec.Kwamok) >= "80" Then
                        tmpDocRec.Saup = "01"
                        tmpDocRec.Jong = "한의사"
                        tmpDocRec.Kind = "3"
                    Else
                        tmpDocRec.Saup = "02"
                        tmpDocRec.Jong = "의사"
                        tmpDocRec.Kind = "1"
                    End If
                Case Else
                    If Trim(tmpDocRec.Kwamok) >= "80" Then
                        tmpDocRec.Saup = "02"
                        tmpDocRec.Jong = "한의사"
                        tmpDocRec.Kind = "3"
                    Else
                        tmpDocRec.Saup = "01"
                        tmpDocRec.Jong = "의사"
                        tmpDocRec.Kind = "1"
                    End If
            End Select

            Call doctorTableInsert(tmpDocRec)

            With motherForm.barSub
                ' Percent of rows done, rounded by CLng, e.g. row 2 of 3 gives 66.67, shown as 67
                ' %; the last row always shows 100.
                .Value = CLng(tmpRecordNo / tmpRecordCount * 100)
                .Text = .Value & " %"
            End With
        Next

        tmpDt = Nothing
        MsgBox("의사정보 변환이 완료되었습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
    End Sub
    ''' <summary>
    ''' Inserts one jh record holding only the code, name and type given; every other field keeps
    ''' its value from Initialize.
    ''' </summary>
    Private Sub jhAdd(ByVal Saupkiho As String, ByVal SaupMyung As String, ByVal Yuhyung As String)
        Dim tmpJhRec As New modOtherStructure.jhRecord
        tmpJhRec.Initialize()
        tmpJhRec.saupKiho = Saupkiho
        tmpJhRec.saupMyung = SaupMyung
        tmpJhRec.Yuhyung = Yuhyung
        Call jhTableInsert(tmpJhRec)
    End Sub
    ''' <summary>
    ''' Converts each source customer row into a wj record, then a bh record, then a piinformation
    ''' row, all keyed by the chart number from BogamChartSeek.
    ''' </summary>
    Private Sub injukConv(ByVal msCon As SqlClient.SqlConnection)
        Dim tmpSql As String

        Dim tmpDt, plDt As DataTable
        Dim tmpDr As DataRow
        Dim tmpWj As New pelnodexCalculateStructure.clsCalculateStructure.wjRecord
        Dim tmpBh As New pelnodexCalculateStructure.clsCalculateStructure.bhRecord
        Dim tmpChart As String
        Dim otherChart, plChart As String

        Dim tmpRecordCount, tmpRecordNo As Integer

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "wj", True)
        Call TableExist(myCon, "", WSREC.DBDir, "wjlog", True)

        Call TableExist(myCon, "", WSREC.DBDir, "bh", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bhlog", True)

        Call TableExist(myCon, "", WSREC.DBDir, "sw", True)
        Call TableExist(myCon, "", WSREC.DBDir, "piinformation", True)

        Call TableExist(myCon, "", WSREC.DBDir, "sjc", True)

        ' The LEFT OUTER JOIN keeps customers without a custsub row; their cs_ columns are NULL
        ' and become empty strings through & "".
        tmpSql = " SELECT * FROM custmast " _
               & " LEFT OUTER JOIN custsub on cm_custid = cs_custid "
        tmpSql = tmpSql & " ORDER BY cm_chartid "

        tmpDt = MSSQL_SELECT(msCon, tmpSql, "")
        If tmpDt.Rows.Count < 1 Then
            MsgBox("변환할 인적사항이 없습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
            tmpDt = Nothing
            Exit Sub
        End If

        tmpRecordCount = tmpDt.Rows.Count
        tmpRecordNo = 0


        For Each tmpDr In tmpDt.Rows
            Application.DoEvents()

            tmpRecordNo = tmpRecordNo + 1

            otherChart = Trim(tmpDr.Item("cm_chartid") & "")
            tmpChart = Me.BogamChartSeek(otherChart)

            ' Rows whose mapped chart is not numeric are skipped entirely, apart from advancing
            ' the progress bar.
            If IsNumeric(tmpChart) = True Then
                tmpWj.Initialize()

                tmpWj.Auto = 0
                tmpWj.Chart = tmpChart
                tmpWj.Suname = GetStr(Trim(tmpDr.Item("cm_custname") & ""), 0)
                tmpWj.cSuname = tmpWj.Suname
                ' The first seven characters of cm_lifeno are kept and padded with six zeros, e.g.
                ' "1234567" becomes "1234567000000".
                tmpWj.Jumin = Microsoft.VisualBasic.Left(Trim(tmpDr.Item("cm_lifeno") & ""), 7) & "000000"

                ' The PatReturn lookup uses the new chart padded to seven digits, e.g. "42"
                ' becomes "0000042".
                plChart = " SELECT * FROM BogamSum.dbo.PatReturn "
                plChart = plChart & vbLf & " WHERE plk_chartid = '" & Format(Val(tmpChart), "0000000") & "' "
                plDt = MSSQL_SELECT(msCon, plChart, "")
                If plDt.Rows.Count > 0 Then
                    ' The full number from PatReturn replaces the padded value only when its first
                    ' seven characters match; only the first matching row is checked.
                    If Microsoft.VisualBasic.Left(tmpWj.Jumin, 7) = Microsoft.VisualBasic.Left(plDt.Rows(0)("plk_lifeno"), 7) Then tmpWj.Jumin = plDt.Rows(0)("plk_lifeno")
                End If
                plDt = Nothing

                tmpWj.Tel = Trim(tmpDr.Item("cm_ddd") & "") & Trim(tmpDr.Item("cm_tel") & "")
                tmpWj.Post = ""

                tmpWj.Juso = GetStr(Trim(tmpDr.Item("cs_addr") & ""), 0)
                tmpWj.Bunji = GetStr(Trim(tmpDr.Item("cs_addr") & ""), 0)
                tmpWj.Gongje = ""

                ' cm_firstdate is accepted only if it is numeric, positive and still a valid date
                ' once formatted as 0000-00-00; otherwise Fymd stays empty and gets the fixed
                ' default on the next line.
                If Val(Trim(tmpDr.Item("cm_firstdate") & "")) > 0 Then
                    If IsDate(Format(Val(Trim(tmpDr.Item("cm_firstdate") & "")), "0000-00-00")) Then
                        tmpWj.Fymd = Trim(tmpDr.Item("cm_firstdate") & "")
                    End If
                End If
                If Trim(tmpWj.Fymd) = "" Then tmpWj.Fymd = "19950101"
                ' cm_lastdate is used only when cm_firstdate is positive and cm_lastdate formats
                ' to a valid date; otherwise Lymd copies Fymd.
                tmpWj.Lymd = IIf(Val(Trim(tmpDr.Item("cm_firstdate") & "")) > 0 AndAlso IsDate(Trim(Format(Val(tmpDr.Item("cm_lastdate") & ""), "0000-00-00"))), Trim(tmpDr.Item("cm_lastdate") & ""), tmpWj.Fymd)
                tmpWj.Chamgo = ""
                tmpWj.Rtf = ""

                tmpWj.Jinchal = "01"
                tmpWj.Kwamok = "85"
                tmpWj.Xray = ""

                tmpWj.ibDC = "000" '입원만 적용 한약제 20190812
                tmpWj.weDC = "000" '외래만 적용 한품 20190812

                tmpWj.Mansung = "1"
                tmpWj.USERNAME = ""
                tmpWj.hpTel = Trim(tmpDr.Item("cm_hp") & "")

                tmpWj.Email = ""
                tmpWj.Hanbang = ""

                tmpWj.Etc1 = ""              'etc1 참빛 차트 번호
                tmpWj.Etc2 = ""              'etc2 하트리아 차트번호
                tmpWj.Etc3 = ""              'etc3 가족력
                tmpWj.Um = ""                'UM
                tmpWj.Black = ""             'BLACK

                tmpWj.Memo = GetStr(Trim(tmpDr.Item("cs_email") & ""), 0)

                tmpWj.Wekuk = ""
                tmpWj.birthDay = ""

                tmpWj.Etc4 = ""              'etc4 국적
                tmpWj.Etc5 = ""              'etc5 본인성명
                tmpWj.Etc6 = ""              'etc6 청구사 연락처
                tmpWj.Etc7 = ""              'etc7 청구사 이메일
                tmpWj.Etc8 = ""              'etc8 내보낸의료기관
                tmpWj.ptSeq = 0
                tmpWj.Etc9 = ""              'etc9 합병증
                tmpWj.Etc10 = ""              'etc10 하리분석
                tmpWj.Etc11 = ""              'etc11 신분증구분
                tmpWj.Etc12 = ""              'etc12 발행일자
                tmpWj.Etc13 = ""              'etc13 구분코드
                tmpWj.Etc14 = ""              'etc14 접수번호
                tmpWj.Etc15 = ""              'etc15 수진자번호

                ' The same encryption type from WSREC.Setup237 is also put on the bh record, so
                ' both are written with one setting.
                tmpWj.encType = WSREC.Setup237

                tmpWj.Sex = ""
                tmpWj.bigupChk = ""
                tmpWj.Marry = ""
                tmpWj.motherJumin = ""
                tmpWj.motherName = ""
                tmpWj.Pregnant = "0"

                ' These must follow the Jumin adjustments above, because birthday and sex are
                ' derived from the final Jumin.
                tmpWj.birthDay = birthDaySeek(tmpWj.Jumin)
                tmpWj.Sex = sexSeek(tmpWj.Jumin)

                ' The source chart id is kept in Xray after SqlStr, so each new record can be
                ' traced back to its source.
                tmpWj.Xray = SqlStr(otherChart, 0)
                tmpWj.Chamgo = GetStr(Trim(tmpDr.Item("cs_memo") & ""), 0)

                motherForm.lblInfoSub.Text = "인적사항변환(" & tmpRecordNo & "/" & tmpRecordCount & ") " _
                                           & "=> 차트번호:" & tmpWj.Chart & "  수진자명:" & tmpWj.Suname

                ' wjAutoSeek runs before the insert; if it returned 0, it runs again afterwards so
                ' tmpBh.wjAuto gets the value found once the wj row exists.
                tmpWj.Auto = wjAutoSeek(tmpWj.Chart)
                Call wjTableInsert(tmpWj)

                If tmpWj.Auto = 0 Then tmpWj.Auto = wjAutoSeek(tmpWj.Chart)

                tmpBh.Initialize()

                tmpBh.Auto = 0
                tmpBh.wjAuto = tmpWj.Auto

                tmpBh.Chart = tmpWj.Chart
                ' The bh change date is the patient's first visit date.
                tmpBh.Chymd = tmpWj.Fymd
                tmpBh.saupKiho = Trim(tmpDr.Item("cm_insuasso") & "")
                tmpBh.Piboname = GetStr(Trim(tmpDr.Item("cm_insuname") & ""), 0)

                If Trim(tmpBh.Piboname) = "" Then tmpBh.Piboname = tmpWj.Suname

                tmpBh.Pibojumin = Replace(Trim(tmpDr.Item("cm_insulifeno") & ""), "-", "")
                ' Only cm_insure decides the type: "0" or "1" gives "04", "2" gives "05", "3"
                ' gives "08", "4" gives "07", and anything else gives "06".
                tmpBh.Yuhyung = BogamYuhyungSeek(Trim(tmpDr.Item("cm_insure") & ""), Trim(tmpDr.Item("cm_insukind") & ""), tmpBh.Jongbl, tmpBh.saupKiho)
                ' Backslashes are removed; for type "05", a card number of just "0" is cleared.
                tmpBh.Jungno = Replace(Trim(tmpDr.Item("cm_insuid") & ""), "\", "")
                If Trim(tmpBh.Yuhyung) = "05" And Trim(tmpBh.Jungno) = "0" Then tmpBh.Jungno = ""

                ' Relation codes: "0" and "1" map to "1", "2" to "2", "3" and "4" to "4", "5" to
                ' "3", and anything else to "5".
                Select Case Trim(tmpDr.Item("cm_relate") & "")
                    Case "0", "1"
                        tmpBh.Kwange = "1"
                    Case "2"
                        tmpBh.Kwange = "2"
                    Case "3", "4"
                        tmpBh.Kwange = "4"
                    Case "5"
                        tmpBh.Kwange = "3"
                    Case Else
                        tmpBh.Kwange = "5"
                End Select

                ' A matching name overrides the relation code above.
                If Trim(tmpWj.Suname) = Trim(tmpBh.Piboname) Then tmpBh.Kwange = "1"

                tmpBh.Upchemyung = ""
                tmpBh.Sungkiho = ""
                tmpBh.Sagoymd = ""
                tmpBh.Okymd = ""

                ' Only type "05" keeps a date from cm_welfare, and only "07" takes the company
                ' fields from custsub; other types leave these four fields empty.
                Select Case Trim(tmpBh.Yuhyung)
                    Case "05"
                        tmpBh.Okymd = Trim(tmpDr.Item("cm_welfare") & "")
                    Case "07"
                        tmpBh.Upchemyung = Trim(tmpDr.Item("cs_accno") & "")
                        tmpBh.Sungkiho = Trim(tmpDr.Item("cs_suretyno") & "")
                        tmpBh.Sagoymd = ""
                        tmpBh.Okymd = ""
                    Case "08"
                        tmpBh.Upchemyung = ""
                        tmpBh.Sungkiho = ""
                        tmpBh.Sagoymd = ""
                        tmpBh.Okymd = ""
                End Select

                tmpBh.USERNAME = ""
                tmpBh.acceptNO = ""
                tmpBh.vouchNO = ""

                tmpBh.Etc1 = ""
                tmpBh.Etc2 = ""
                tmpBh.Etc3 = ""
                tmpBh.Etc4 = ""
                tmpBh.Etc5 = ""
                tmpBh.encType = WSREC.Setup237

                ' The key is found by chart, change date and type before the insert.
                tmpBh.Auto = bhAutoSeek(tmpBh.Chart, tmpBh.Chymd, tmpBh.Yuhyung)
                Call bhTableInsert(tmpBh)

                tmpBh = Nothing

                ' Adds a personal-information row under business "01" with relationship "본인",
                ' using the final resident number and first visit date.
                Call piInformationAdd("01", tmpWj.Jumin, tmpWj.Fymd, tmpWj.Suname, "본인")
                tmpWj = Nothing
            End If

            With motherForm.barSub
                .Value = CLng(tmpRecordNo / tmpRecordCount * 100)
                .Text = .Value & " %"
            End With
        Next

        tmpDt = Nothing
        MsgBox("인적사항변환이 완료되었습니다.!!!", vbInformation, "샘 플 시 스 템 (주)")
    End Sub
    ''' <summary>
    ''' Writes one piinformation row with MySQL REPLACE INTO, which replaces any existing row with
    ''' the same unique key instead of failing.
    ''' </summary>
    Private Sub piInformationAdd(ByVal Saup As String, ByVal Jumin As String, ByVal Ymd As String, ByVal Suname As String, ByVal Relationship As String)
        Dim tmpCmd, yoyang, hsp As String

        ' The care-institution code and hospital name come from setup keys "001" and "005" of the
        ' given business, which hospInfoConv fills for "01".
        yoyang = ServerSetupRead(Saup, "001")
        hsp = ServerSetupRead(Saup, "005")

        tmpCmd = " REPLACE INTO piinformation "
        tmpCmd = tmpCmd & " ( pi_saup, pi_yoyangkiho, pi_jumin, pi_ymd, pi_suname, pi_relationship, pi_username, pi_indate, pi_sign, pi_hospital, pi_etc1, pi_etc2, pi_etc3, pi_etc4, pi_etc5 ) "
        tmpCmd = tmpCmd & " VALUES ( "
        ' Text values go through MySqlHelper.EscapeString; the resident number is inserted as the
        ' SQL expression built by Encryptsql, so it is not quoted here.
        tmpCmd = tmpCmd & " '" & MySqlHelper.EscapeString(Saup) & "', " _
                        & "'" & MySqlHelper.EscapeString(yoyang) & "', " _
                        & Encryptsql(Jumin) & ", " _
                        & "'" & MySqlHelper.EscapeString(Ymd) & "', " _
                        & "'" & MySqlHelper.EscapeString(Suname) & "', " _
                        & "'" & MySqlHelper.EscapeString(Relationship) & "', " _
                        & "'', " _
                        & "DATE_FORMAT(now(),'%Y%m%d%H%i%s'), "
        tmpCmd = tmpCmd & " NULL, " _
                        & "'" & MySqlHelper.EscapeString(hsp) & "', " _
                        & "'', " _
                        & "'', " _
                        & "'', " _
                        & "'', " _
                        & "'' ) "

        Call My_EXECUTE(myCon, tmpCmd, WSREC.DBDir)
    End Sub
    ''' <summary>
    ''' Copies each non-empty patient memo from the source 환자메모 table into sjc, mapping the patient
    ''' number through BogamChartSeek; nothing is deleted first, and the mapped chart is not checked
    ''' for being numeric.
    ''' </summary>
    Private Sub sjcConv(ByVal msCon As SqlClient.SqlConnection)
        Dim tmpSql As String
        Dim tmpDt As DataTable
        Dim tmpDr As DataRow
        Dim tmpSjc As New modOtherStructure.sjcRecord
        Dim chartNo As String
        Dim tmpRecordCount, tmpRecordNo As Integer

        chartNo = ""
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "sjc", True)

        tmpSql = " SELECT * FROM 환자메모 "
        tmpSql = tmpSql & " WHERE 메모사항 is not null AND 메모사항 <> '' "
        tmpSql = tmpSql & " ORDER BY 환자번호"

        tmpDt = MSSQL_SELECT(msCon, tmpSql, "")
        If tmpDt.Rows.Count < 1 Then
            MsgBox("주요증상 자료가 없습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
            tmpDt = Nothing
            Exit Sub
        End If

        tmpRecordCount = tmpDt.Rows.Count
        tmpRecordNo = 0

        For Each tmpDr In tmpDt.Rows
            Application.DoEvents()

            tmpRecordNo = tmpRecordNo + 1
            chartNo = Trim(tmpDr.Item("환자번호") & "")

            tmpSjc.Initialize()

            ' Every memo gets Index "0" and empty Rtf and extra fields.
            tmpSjc.Index = "0"
            tmpSjc.Chart = BogamChartSeek(chartNo)
            tmpSjc.Jc = GetStr(Trim(tmpDr.Item("메모사항") & ""), 0)

            tmpSjc.Rtf = ""

            tmpSjc.Etc1 = ""
            tmpSjc.Etc2 = ""
            tmpSjc.Etc3 = ""

            motherForm.lblInfoSub.Text = "주요증상 변환 (" & tmpRecordNo & "/" & tmpRecordCount & ") " _
                                       & "=> 차트번호:" & tmpSjc.Chart

            Call sjcTableInsert(tmpSjc)

            With motherForm.barSub
                .Value = CLng(tmpRecordNo / tmpRecordCount * 100)
                .Text = .Value & " %"
            End With
        Next
        tmpDt = Nothing
        MsgBox("병실변환이 완료되었습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Builds jh rows from two source tables combined with UNION ALL: insuasso rows with type "04"
    ''' or "05", and insucomp rows, all of which get type "07".
    ''' </summary>
    Private Sub saupKihoConv(ByVal msCon As SqlClient.SqlConnection)
        Dim tmpSql As String
        Dim tmpDt As DataTable
        Dim tmpDr As DataRow
        Dim tmpJh As New modOtherStructure.jhRecord

        Dim tmpRecordCount, tmpRecordNo As Integer

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "jh", True)
        tmpSql = " SELECT * FROM ( "
        tmpSql = tmpSql & vbLf & " SELECT ia_code as code, ia_name as name ,   case when ia_part ='1' then  '04' "
        ' The tabs are only whitespace inside the SQL text.
        tmpSql = tmpSql & vbLf & "                " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "when ia_part = '6' then '05' end  yuhyung, '' as edicode FROM insuasso"
        tmpSql = tmpSql & vbLf & " UNION ALL "
        ' inc_code is converted to VARCHAR so both halves of the UNION return a text code column;
        ' the outer ORDER BY therefore sorts codes as text.
        tmpSql = tmpSql & vbLf & " SELECT  CONVERT(VARCHAR,inc_code) as code, inc_name as name, '07' as yuhyung, inc_edicode as edicode  FROM  insucomp"
        tmpSql = tmpSql & vbLf & " ) a"
        tmpSql = tmpSql & " ORDER BY code "

        tmpDt = MSSQL_SELECT(msCon, tmpSql, "")
        If tmpDt.Rows.Count < 1 Then
            MsgBox("사업장기호 자료가 없습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
            tmpDt = Nothing
            Exit Sub
        End If

        tmpRecordCount = tmpDt.Rows.Count
        tmpRecordNo = 0

        For Each tmpDr In tmpDt.Rows
            Application.DoEvents()

            tmpRecordNo = tmpRecordNo + 1

            tmpJh.Initialize()

            tmpJh.saupKiho = Trim(tmpDr.Item("code") & "")
            tmpJh.saupMyung = SqlStr(Trim(tmpDr.Item("name") & ""), 0)
            tmpJh.Yuhyung = Trim(tmpDr.Item("yuhyung") & "")
            tmpJh.Hal = ""
            tmpJh.Username = ""
            tmpJh.Fax = ""
            tmpJh.Etc1 = ""
            tmpJh.Etc2 = ""
            tmpJh.Etc3 = ""

            motherForm.lblInfoSub.Text = "사업장기호 자료변환 (" & tmpRecordNo & "/" & tmpRecordCount & ") " _
                                       & "=> 사업기호:" & tmpJh.saupKiho _
                                       & " 사업명칭:" & tmpJh.saupMyung

            ' Rows with no type are not inserted; rows of type "05" are inserted only when their
            ' code is exactly seven characters long.
            If Trim(tmpJh.Yuhyung) <> "" Then
                If Trim(tmpJh.Yuhyung) = "05" And tmpJh.saupKiho.Length <> 7 Then
                Else
                    Call jhTableInsert(tmpJh)
                End If
            End If

            With motherForm.barSub
                .Value = CLng(tmpRecordNo / tmpRecordCount * 100)
                .Text = .Value & " %"
            End With
        Next

        tmpDt = Nothing
        MsgBox("변환이 완료되었습니다.!!", vbInformation, "샘 플 시 스 템 (주)")

    End Sub
    ''' <summary>
    ''' Maps the source insurance type code to the local two-digit type; only tYu affects the
    ''' result, and the ByRef arguments are never assigned, so callers get them back unchanged.
    ''' </summary>
    Private Function BogamYuhyungSeek(ByVal tYu As String, ByVal InsuKind As String, Optional ByRef Jongbl As String = "", Optional ByRef saupKiho As String = "", Optional ByRef Gongsang As String = "") As String
        Select Case UCase(tYu)
            Case "1", "0"
                BogamYuhyungSeek = "04"
            Case "2"
                BogamYuhyungSeek = "05"
            Case "3"
                BogamYuhyungSeek = "08"
            Case "4"
                BogamYuhyungSeek = "07"
            Case Else
                BogamYuhyungSeek = "06"
        End Select
    End Function
    ''' <summary>
    ''' Maps a source chart id to the local chart number through otherChartSeek with 0 and False;
    ''' injukConv skips any row whose result is not numeric.
    ''' </summary>
    Private Function BogamChartSeek(ByVal aChart As String) As String
        BogamChartSeek = otherChartSeek(aChart, 0, False)
    End Function
End Class
