' Copies exported data files from a user-chosen directory into database tables, and provides
' lookups used during conversion. Both copy buttons first call selectRecordSetting to fill the
' shared selR record from the form controls, then call FileToTable once per file name. FileToTable
' reads the whole file, uses LineCheck to turn unquoted commas into tabs, and hands each row's
' fields to ReplaceTable. Progress goes to motherForm's bars and labels, and tabConv stays
' disabled while a copy runs. usrChart, usrJinchalSeek and injukRead resolve chart numbers, doctor
' codes and patient details against the database.
Imports DevComponents.DotNetBar

Partial Public Class frmOtherType1
    Inherits OfficeForm

    ''' <summary>
    ''' Sets the start and end dates to 2014-01-01 and today, and locks the combo to its single "01"
    ''' entry. It also resets selR. It always returns True.
    ''' </summary>
    Public Function firstSetting() As Boolean

        dtpSymd.Value = CDate("2014-01-01")
        dtpEymd.Value = CDate(Format(Now, "yyyy-MM-dd"))

        With cmbSaup
            .Items.Add("01 사업자")
            .Text = "01 사업자"
            .Enabled = False
        End With

        selR.Initialize()

        firstSetting = True
    End Function

    Private Sub cmdUDir_Click(sender As Object, e As EventArgs) Handles cmdUDir.Click
        With fbdlgConv
            If .ShowDialog() = DialogResult.OK Then
                txtUDir.Text = .SelectedPath
            End If
        End With
    End Sub

    ''' <summary>
    ''' Each checked box, or chkAll, copies its table group. "wardinfo" is only copied when chkAll
    ''' is checked, because no individual box selects it.
    ''' </summary>
    Private Sub cmdCopy_Click(sender As Object, e As EventArgs) Handles cmdCopy.Click

        Call selectRecordSetting()

        ' selR.dataDir is only current after selectRecordSetting, so that call must come first.
        If Trim(selR.dataDir) = "" Or Not IO.Directory.Exists(selR.dataDir) Then
            MsgBox("데이터 디렉토리를 선택하세요.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
            Exit Sub
        End If

        ' FileToTable calls Application.DoEvents, so tabConv is disabled to stop clicks on other
        ' buttons from running during the copy.
        Call buttonEnabled(False)

        If chkAll.Checked Or chkCopy1.Checked Then Call FileToTable(selR.dataDir, "hosinfo")
        If chkAll.Checked Or chkCopy2.Checked Then Call FileToTable(selR.dataDir, "userinfo")
        If chkAll.Checked Or chkCopy3.Checked Then
            Call FileToTable(selR.dataDir, "patient")
            Call FileToTable(selR.dataDir, "patient1")
        End If

        If chkAll.Checked Or chkCopy4.Checked Then Call FileToTable(selR.dataDir, "patient_de")
        If chkAll.Checked Or chkCopy5.Checked Then Call FileToTable(selR.dataDir, "adm")
        If chkAll.Checked Or chkCopy6.Checked Then
            Call FileToTable(selR.dataDir, "sugacode")
            Call FileToTable(selR.dataDir, "examcode")
        End If

        If chkAll.Checked Or chkCopy7.Checked Then
            Call FileToTable(selR.dataDir, "mukkeummain")
            Call FileToTable(selR.dataDir, "mukkeumsub")
        End If

        If chkAll.Checked Or chkCopy8.Checked Then Call FileToTable(selR.dataDir, "symptomcode")
        If chkAll.Checked Or chkCopy9.Checked Then Call FileToTable(selR.dataDir, "patientestimate")

        If chkAll.Checked Then Call FileToTable(selR.dataDir, "wardinfo")

        Call buttonEnabled(True)
        MsgBox("기초자료복사 작업이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")

    End Sub

    Private Sub cmdJinryoCopy_Click(sender As Object, e As EventArgs) Handles cmdJinryoCopy.Click
        Dim intCnt As Integer
        Dim allCnt As Integer
        Dim yyyy As Integer

        motherForm.barMain.Value = 0

        Call selectRecordSetting()

        If Trim(selR.dataDir) = "" Or Not IO.Directory.Exists(selR.dataDir) Then
            MsgBox("데이터 디렉토리를 선택하세요.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
            Exit Sub
        End If

        ' Symd and Eymd are fixed-width yyyyMMdd strings, so comparing them as text orders them
        ' the same way as the dates.
        If Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
            Exit Sub
        End If

        Call buttonEnabled(False)

        ' Progress advances once per calendar year. For example, Symd 20140101 and Eymd 20160630
        ' give allCnt = 2016 - 2014 + 1 = 3, and the bar reads 33, 67 and 100 as CLng rounds each
        ' fraction.
        allCnt = Val(Microsoft.VisualBasic.Left(selR.Eymd, 4)) - Val(Microsoft.VisualBasic.Left(selR.Symd, 4)) + 1
        intCnt = 0
        For yyyy = Val(Microsoft.VisualBasic.Left(selR.Symd, 4)) To Val(Microsoft.VisualBasic.Left(selR.Eymd, 4))
            intCnt = intCnt + 1

            Dim tmpJs As String
            Dim tmpDs As String
            Dim tmpTr As String

            ' A Weibgu of "0" copies both file sets for the year, "1" copies only jsi/disi/tri and
            ' "2" copies only jso/diso/tro. For example, Weibgu "0" in 2015 loads six files, from
            ' jsi2015 through tro2015.
            If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then
                tmpJs = "jsi" & yyyy
                tmpDs = "disi" & yyyy
                tmpTr = "tri" & yyyy
                Call FileToTable(selR.dataDir, tmpJs)
                Call FileToTable(selR.dataDir, tmpDs)
                Call FileToTable(selR.dataDir, tmpTr)
            End If

            If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then
                tmpJs = "jso" & yyyy
                tmpDs = "diso" & yyyy
                tmpTr = "tro" & yyyy
                Call FileToTable(selR.dataDir, tmpJs)
                Call FileToTable(selR.dataDir, tmpDs)
                Call FileToTable(selR.dataDir, tmpTr)
            End If

            With motherForm.barMain
                .Value = CLng((intCnt / allCnt) * 100)
                .Text = .Value & " %"
            End With
        Next

        Call buttonEnabled(True)

        MsgBox("진료자료복사 작업이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
    End Sub

    ''' <summary>
    ''' When chkAll is checked, the individual boxes are cleared and grpCopy is disabled, so only
    ''' chkAll decides what cmdCopy copies.
    ''' </summary>
    Private Sub chkAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkAll.CheckedChanged

        If chkAll.Checked Then
            Call checkBoxChecked(False)
            grpCopy.Enabled = False
        Else
            grpCopy.Enabled = True
        End If
    End Sub

    Private Sub checkBoxChecked(nChecked As Boolean)
        Me.chkCopy1.Checked = nChecked
        Me.chkCopy2.Checked = nChecked
        Me.chkCopy3.Checked = nChecked
        Me.chkCopy4.Checked = nChecked
        Me.chkCopy5.Checked = nChecked
        Me.chkCopy6.Checked = nChecked
        Me.chkCopy7.Checked = nChecked
        Me.chkCopy8.Checked = nChecked
        Me.chkCopy9.Checked = nChecked
    End Sub

    ''' <summary>
    ''' TableCheck runs on uFile before the file is opened, so it runs even when the file is
    ''' missing. The .mon extension is tried before .ctt. If neither file exists, the user sees a
    ''' message and the function returns False. The file is decoded as ks_c_5601-1987 and read whole
    ''' into memory.
    ''' </summary>
    Private Function FileToTable(uDir As String, uFile As String) As Boolean
        Dim oriFile As String
        Dim aData As String
        Dim allDatas() As String
        Dim Keys() As String
        Dim i As Integer, cnt As Integer, allCnt As Integer
        Dim tmpData As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableCheck(uFile)

        oriFile = uDir & "\" & uFile & ".mon"
        If IO.File.Exists(oriFile) = False Then
            oriFile = uDir & "\" & uFile & ".ctt"
            If IO.File.Exists(oriFile) = False Then
                MsgBox(oriFile & "이(가) 없습니다.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
                Return False
            End If
        End If

        Dim objReader As New IO.StreamReader(oriFile, System.Text.Encoding.GetEncoding("ks_c_5601-1987"))
        aData = objReader.ReadToEnd
        objReader.Close()

        ' A blank file returns True without touching the table or the progress bar.
        If Trim(aData) = "" Then Return True
        allDatas = Split(aData, vbCrLf)

        cnt = 0
        allCnt = allDatas.Count

        ' allCnt counts every CRLF-separated line, including blank ones. cnt counts only lines
        ' that are non-empty after LineCheck, and it drives both the label and barSub.
        For i = 0 To allDatas.Count - 1
            Application.DoEvents()
            tmpData = LineCheck(allDatas(i))
            If Trim(tmpData) <> "" Then
                cnt = cnt + 1
                ' Fields are split on the tabs that LineCheck inserted. Each field goes through
                ' getStr2 with 0 and is trimmed, and the array is then passed to ReplaceTable
                ' under the file's base name.
                Keys = Split(tmpData, vbTab)
                For j = 0 To UBound(Keys)
                    Keys(j) = Trim(getStr2(Keys(j), 0))
                Next
                motherForm.lblInfoMain.Text = " 의사랑 파일 로드 - " & uFile & " (" & cnt & " / " & allCnt & " ) "
                motherForm.lblInfoSub.Text = tmpData
                Call ReplaceTable(uFile, Keys)

                With motherForm.barSub
                    .Value = CLng((cnt / allCnt) * 100)
                    .Text = .Value & " %"
                End With
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' A single quote toggles an in-quote flag, and commas outside quotes become tabs. The quote
    ''' characters themselves are kept. For example, a,'b,c',d becomes
    ''' a&lt;TAB&gt;'b,c'&lt;TAB&gt;d.
    ''' </summary>
    Private Function LineCheck(lineRec As String) As String
        Dim i As Long
        Dim cnt As Long
        Dim chkComma As Boolean = False
        Dim aStr As String
        Dim tmpData As String = ""

        cnt = Len(lineRec)
        For i = 1 To cnt
            aStr = Mid(lineRec, i, 1)
            If Trim(aStr) = "'" Then
                If chkComma Then
                    chkComma = False
                Else
                    chkComma = True
                End If
            End If

            If Not chkComma And Trim(aStr) = "," Then
                aStr = vbTab
            End If
            tmpData = tmpData & aStr
        Next

        Return tmpData
    End Function

    ''' <summary>
    ''' Copies the state of every option control into selR, which the copy handlers and later
    ''' conversion code read. Each flag defaults to False or "0" and is set only when its control is
    ''' checked.
    ''' </summary>
    Private Sub selectRecordSetting()

        With selR
            .dataDir = Trim(txtUDir.Text)

            .hosGubun = "0"
            If optMedical.Checked Then
                .hosGubun = "1"
            ElseIf optLongterm.Checked Then
                .hosGubun = "2"
            End If

            .chartToIlyun = False
            If chkIlyun.Checked Then .chartToIlyun = True

            .charChart = False
            If chkCharChart.Checked Then .charChart = True

            .chartNotReConv = False
            If chkChartNotReConv.Checked Then .chartNotReConv = True

            ' Only the code prefix is kept, so "01 사업자" becomes "01".
            .Saup = Microsoft.VisualBasic.Left(cmbSaup.Text, 2)

            .Weibgu = "0"
            If optIb.Checked Then
                .Weibgu = "1"
            ElseIf optWe.Checked Then
                .Weibgu = "2"
            End If

            ' The yyyyMMdd format is what lets cmdJinryoCopy_Click take the year with Left(...,4)
            ' and compare dates as strings.
            .Symd = Format(dtpSymd.Value, "yyyyMMdd")
            .Eymd = Format(dtpEymd.Value, "yyyyMMdd")

            .jinryoDelete = False
            If chkDel.Checked Then .jinryoDelete = True

            .autoSugaNotInsert = False
            If chkNotAuto.Checked Then .autoSugaNotInsert = True

            .yeweRegion = False
            If chkYewe.Checked Then .yeweRegion = True

            .replaceChar = Trim(txtChar.Text)
            .imageDir = Trim(txtIDir.Text)
        End With

    End Sub

    Private Sub buttonEnabled(nEnabled As Boolean)
        tabConv.Enabled = nEnabled
    End Sub

    ''' <summary>
    ''' When chartToIlyun or addConv is set, the chart is looked up through otherChartSeek, and
    ''' maxChartSeek("") is used if that returns blank. Otherwise a numeric chart is zero-padded to
    ''' eight digits, for example "123" becomes "00000123". A non-numeric chart is returned
    ''' unchanged, with notNumeric set to True through ByRef.
    ''' </summary>
    Private Function usrChart(ByRef uChart As String, Optional ByRef notNumeric As Boolean = False, Optional addConv As Boolean = False) As String

        If selR.chartToIlyun Or addConv Then
            Dim aChart As String = uChart
            Dim ilyunChart As String
            Dim lastChart As Long = 0
            ilyunChart = otherChartSeek(aChart, lastChart, False)
            If Trim(ilyunChart) = "" Then
                ilyunChart = maxChartSeek("")
            End If

            usrChart = ilyunChart
        Else
            usrChart = uChart
            If NumericString(uChart) Then
                usrChart = Format(Val(uChart), "00000000")
            Else
                notNumeric = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the doctor_code from the row with the latest doctor_ymd on or before Ymd whose
    ''' doctor_etc10 matches uJinchal, or "01" if no row matches. Single quotes are doubled so the
    ''' values stay inside the SQL literals. doctor_ymd is compared as a string, so Ymd must use the
    ''' same fixed-width format.
    ''' </summary>
    Private Function usrJinchalSeek(uJinchal As String, Ymd As String) As String
        Dim sql As String
        Dim dt As DataTable

        sql = " SELECT doctor_code FROM doctor "
        sql = sql & " WHERE doctor_etc10 = '" & Replace(uJinchal, "'", "''") & "' "
        sql = sql & " AND doctor_ymd <= '" & Replace(Ymd, "'", "''") & "' "
        sql = sql & " ORDER BY doctor_ymd DESC "

        dt = My_SELECT(myCon, sql, WSREC.DBDir)
        If dt.Rows.Count < 1 Then
            usrJinchalSeek = "01"
        Else
            usrJinchalSeek = Trim(dt.Rows(0)("doctor_code") & "")
        End If

        dt = Nothing

    End Function

    ''' <summary>
    ''' Results are returned through the ByRef parameters, and all four are set to empty strings
    ''' when no wj row has the chart. wj_jumin is selected through Decryptsql and then passed to
    ''' DecryptValue along with that row's wj_enctype.
    ''' </summary>
    Private Sub injukRead(Chart As String, ByRef Suname As String, ByRef Jumin As String, ByRef birthDay As String, ByRef Sex As String)
        Dim sql As String
        Dim dt As DataTable

        sql = " SELECT wj_suname, " & Decryptsql("wj_jumin", "wj_jumin") & ", wj_birthday, wj_sex, wj_enctype FROM wj "
        sql = sql & " WHERE wj_chart = '" & Replace(Chart, "'", "''") & "' "
        dt = My_SELECT(myCon, sql, WSREC.DBDir)
        If dt.Rows.Count < 1 Then
            Suname = "" : Jumin = "" : birthDay = "" : Sex = ""
        Else
            Suname = Trim(dt.Rows(0)("wj_suname") & "")
            Jumin = DecryptValue(Trim(dt.Rows(0)("wj_jumin") & ""), Trim(dt.Rows(0)("wj_enctype") & ""))
            birthDay = Trim(dt.Rows(0)("wj_birthday") & "")
            Sex = Trim(dt.Rows(0)("wj_sex") & "")
        End If

        dt = Nothing
    End Sub

End Class
