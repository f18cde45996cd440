' Converts scanned chart forms from a source database into this program's EMR tables, and reads a
' claims spreadsheet into records. formConv walks mmain rows sorted by title. mfrCodeMake gives
' each title one mrform code starting with '8', reusing an existing code or creating a new one.
' formConv then fills an emrchartforms row with patient, visit-type and admission data from
' formInjukRead. formSubConv stores each matching mimg image in that form's emrf table. Every
' handler calls selectRecordSetting first, because the checks and conversions that follow read
' selR.
Imports System.Math
Imports System.IO.File
Imports MySql.Data.MySqlClient
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType1
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Sub btnFormCopy_Click(sender As Object, e As EventArgs) Handles btnFormCopy.Click
        ' selR must be filled before its dataDir can be tested below.
        selectRecordSetting()

        If (Trim(selR.dataDir) = "" Or Not IO.Directory.Exists(selR.dataDir)) Then MsgBox("데이터 디렉토리를 선택하세요.!!", MsgBoxStyle.Information, "예시 프로그램") : Exit Sub

        buttonEnabled(False)
        ' Passes the data directory with the mmain and mimg names; these are the two tables
        ' formConv and formSubConv later read from the "test" database.
        FileToTable(selR.dataDir, "mmain")
        FileToTable(selR.dataDir, "mimg")
        buttonEnabled(True)

        MsgBox("기초자료복사 작업이 완료되었습니다.!!", MsgBoxStyle.Information, "예시 프로그램")
    End Sub

    Private Sub btnFormConv_Click(sender As Object, e As EventArgs) Handles btnFormConv.Click
        selectRecordSetting()

        ' Image files are resolved under selR.imageDir in formSubConv, so conversion stops here
        ' when that folder is blank or missing.
        If (Trim(selR.imageDir) = "" Or Not IO.Directory.Exists(selR.imageDir)) Then MsgBox("의사랑 이미지 디렉토리를 선택하세요.!!", MsgBoxStyle.Information, "예시 프로그램") : Exit Sub

        '2021.10.09
        Call TableExist(myCon, "", "emr", "mrform", True)
        ' Both tables are checked before conversion starts, since mrFormCodeSeekFromName,
        ' maxMrCodeSeek and the emrchartforms insert and update calls all depend on them.
        Call TableExist(myCon, "", "emr", "emrchartforms", True)

        buttonEnabled(False)
        formConv()
        buttonEnabled(True)

        MsgBox("서식자료변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예시 프로그램")
    End Sub

    ''' <summary>
    ''' Finds the code of a form with this exact name, searching only codes that start with '8'.
    ''' That is the same range maxMrCodeSeek hands out, so reruns reuse codes created by earlier
    ''' conversions. Returns "" when no row matches, and mfrCodeMake treats "" as "create a new
    ''' one".
    ''' </summary>
    Private Function mrFormCodeSeekFromName(mrfName As String) As String
        Dim SQL As String
        Dim dt As DataTable

        SQL = " SELECT * FROM mrform "
        SQL += " WHERE mrf_name = '" & MySqlHelper.EscapeString(mrfName & "") & "' "
        SQL += " AND LEFT(mrf_code, 1) = '8' "

        dt = My_SELECT(myCon, SQL, "emr")

        If (dt.Rows.Count < 1) Then mrFormCodeSeekFromName = "" : Exit Function

        mrFormCodeSeekFromName = Trim(dt.Rows(0)!mrf_code & "")
    End Function

    ''' <summary>
    ''' Returns the next free '8'-prefixed form code. With no such code yet it starts at
    ''' "8000000001". Otherwise it adds one to the current maximum: "8000000005" becomes 8000000006.
    ''' Val yields a number, which is turned back into a string on return.
    ''' </summary>
    Private Function maxMrCodeSeek() As String
        Dim SQL As String
        Dim dt As DataTable

        SQL = " SELECT IFNULL(MAX(mrf_code), '') AS mrfcode FROM mrform "
        SQL += " WHERE LEFT(mrf_code, 1) = '8' "

        dt = My_SELECT(myCon, SQL, "emr")

        If (dt.Rows.Count < 1) Then
            maxMrCodeSeek = "8000000001"
        Else
            If (Trim(dt.Rows(0)!mrfcode & "") = "") Then
                maxMrCodeSeek = "8000000001"
            Else
                maxMrCodeSeek = Val(Trim(dt.Rows(0)!mrfcode & "")) + 1
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the mrform record for a form created by this conversion. It is a scanned JPG form
    ''' with no classification, a validity range of 19950101 to 99991231, and zeroed flags, margins
    ''' and zoom. Kind "SCAN" and Etc2 "JPG" here pair with the "SCAN"/"JPG" values formConv writes
    ''' into emrchartforms.
    ''' </summary>
    Private Function mrfStructureSetting(mrfCode As String, mrfName As String) As modOtherStructure.mrFormRecord
        mrfStructureSetting.Initialize()

        mrfStructureSetting.Code = mrfCode
        mrfStructureSetting.Name = mrfName
        mrfStructureSetting.formName = mrfName

        mrfStructureSetting.lClass = ""
        mrfStructureSetting.mClass = ""
        mrfStructureSetting.sClass = ""

        mrfStructureSetting.Kind = "SCAN"
        mrfStructureSetting.eSign = "0"
        mrfStructureSetting.Essentiality = "0"
        mrfStructureSetting.Deficiency = "0"
        mrfStructureSetting.Fidelity = "0"
        mrfStructureSetting.allUse = "0"
        mrfStructureSetting.notInquire = ""
        mrfStructureSetting.Input = "0"
        mrfStructureSetting.InscribeAuth = ""
        mrfStructureSetting.InquireAuth = ""
        mrfStructureSetting.Symd = "19950101"
        mrfStructureSetting.Eymd = "99991231"
        mrfStructureSetting.Image = ""
        mrfStructureSetting.File = ""
        mrfStructureSetting.Html = ""
        mrfStructureSetting.Xml = ""
        mrfStructureSetting.Form = ""
        mrfStructureSetting.Username = ""
        mrfStructureSetting.Orientation = ""
        mrfStructureSetting.Header = ""
        mrfStructureSetting.Footer = ""
        mrfStructureSetting.marginBottom = 0.0
        mrfStructureSetting.marginLeft = 0.0
        mrfStructureSetting.marginRight = 0.0
        mrfStructureSetting.marginTop = 0.0
        mrfStructureSetting.Zoom = 0
        mrfStructureSetting.ToFit = "0"
        mrfStructureSetting.efGubun = ""
        mrfStructureSetting.OneDayOverLab = ""
        mrfStructureSetting.yuhyoGubun = ""
        mrfStructureSetting.yuhyoValue = 0
        mrfStructureSetting.Etc1 = "0"
        mrfStructureSetting.Etc2 = "JPG"
        mrfStructureSetting.Etc3 = "2"
        mrfStructureSetting.Etc4 = ""
        mrfStructureSetting.Etc5 = ""
    End Function

    ''' <summary>
    ''' Reuses the code for an already registered title. Otherwise it takes the next code from
    ''' maxMrCodeSeek and inserts the mrform row before returning, so the code is registered before
    ''' any emrf table or chart form refers to it.
    ''' </summary>
    Private Function mfrCodeMake(mrfName As String) As String
        Dim wMrCode As String = ""

        wMrCode = mrFormCodeSeekFromName(mrfName)

        If (Trim(wMrCode) <> "") Then mfrCodeMake = wMrCode : Exit Function

        wMrCode = maxMrCodeSeek()
        mrFormTableInsert(mrfStructureSetting(wMrCode, mrfName))

        mfrCodeMake = wMrCode
    End Function

    ''' <summary>
    ''' Reads the visit type and jinchal value for one visit from the monthly table named "jr" plus
    ''' the first six characters of Ymd; for example, "20210315" reads jr202103. Rows with jr_dc =
    ''' '1' are ignored. When several rows match, the lowest jr_yuhyung, then the lowest jr_jinchal,
    ''' wins. Any exception, such as a month table that does not exist, returns "".
    ''' </summary>
    Private Function jrYuhyungSeek(jinryoDb As String, Saup As String, Weibgu As String, Chart As String, Ymd As String, ByRef Jinchal As String) As String
        Dim SQL As String
        Dim dt As DataTable
        Dim jrTable As String

        jrTable = "jr" & Microsoft.VisualBasic.Left(Ymd, 6)
        ' Cleared first so that callers never keep a stale jinchal value when nothing is found.
        Jinchal = ""

        Try
            SQL = " SELECT jr_yuhyung, jr_jinchal FROM " & jrTable & " "
            SQL += " WHERE jr_saup = '" & MySqlHelper.EscapeString(Saup & "") & "' "
            SQL += " AND jr_weibgu = '" & MySqlHelper.EscapeString(Weibgu & "") & "' "
            SQL += " AND jr_chart = '" & MySqlHelper.EscapeString(Chart & "") & "' "
            SQL += " AND jr_ymd = '" & MySqlHelper.EscapeString(Ymd & "") & "' "
            SQL += " AND jr_dc <> '1' "
            SQL += " ORDER BY jr_yuhyung ASC, jr_jinchal ASC "

            dt = My_SELECT(myCon, SQL, jinryoDb)

            If (dt.Rows.Count < 1) Then jrYuhyungSeek = "" : Exit Function
            Jinchal = Trim(dt.Rows(0)!jr_jinchal & "")
            jrYuhyungSeek = Trim(dt.Rows(0)!jr_yuhyung & "")
        Catch ex As Exception
            jrYuhyungSeek = ""
        End Try
    End Function

    Private Function jinryoYuhyungSeek(Chart As String, Weibgu As String, Ymd As String, ByRef Saup As String, ByRef Jinchal As String) As String
        Dim jrBuho As String = ""
        Dim jinryoDb As String = ""
        Dim dt As DataTable
        Dim SQL As String

        Jinchal = ""

        ' Selects the doctor_saup values active on Ymd. A doctor counts as active when started on
        ' or before Ymd and either never stopped (empty doctor_jungji) or stopped on or after Ymd.
        SQL = " SELECT DISTINCT doctor_saup FROM doctor "
        SQL += " WHERE (( doctor_jungji = '' AND doctor_ymd <= '" & MySqlHelper.EscapeString(Ymd & "") & "' ) "
        SQL += " OR ( doctor_jungji <> '' AND doctor_ymd <= '" & MySqlHelper.EscapeString(Ymd & "") & "' AND doctor_jungji >= '" & MySqlHelper.EscapeString(Ymd & "") & "' )) "
        SQL += " ORDER BY doctor_saup ASC "

        dt = My_SELECT(myCon, SQL, WSREC.DBDir)

        ' No active saup gives an empty result, and Saup is left as the caller passed it.
        If (dt.Rows.Count < 1) Then dt.Dispose() : dt = Nothing : jinryoYuhyungSeek = "" : Exit Function

        For Each row As DataRow In dt.Rows
            Saup = Trim(row!doctor_saup & "")

            ' The visit database for each saup is the MisDir or JinryoDir prefix plus the saup.
            ' kSetup11 = "Y" selects MisDir.
            jinryoDb = If(UCase(WKSREC(Saup).kSetup11) = "Y", WSREC.MisDir & Saup, WSREC.JinryoDir & Saup)
            jrBuho = jrYuhyungSeek(jinryoDb, Saup, Weibgu, Chart, Ymd, Jinchal)

            ' The first saup, in ascending order, that has a visit type wins. If none has one,
            ' Saup holds the last saup tried and the result is "".
            If (Trim(jrBuho) <> "") Then Exit For
        Next

        jinryoYuhyungSeek = jrBuho
    End Function

    ''' <summary>
    ''' Falls back to the patient's registration data: the newest bh row dated on or before Ymd
    ''' supplies the visit type, and wj supplies jinchal. A non-empty Yuhyung argument is kept, and
    ''' returned unchanged when no row exists.
    ''' </summary>
    Private Function injukYuhyungSeek(Chart As String, Ymd As String, ByRef Jinchal As String, Optional Yuhyung As String = "") As String
        Dim SQL As String
        Dim dt As DataTable

        Jinchal = ""
        SQL = " SELECT wj_jinchal, bh_yuhyung FROM wj, bh "
        SQL += " WHERE wj_chart = bh_chart "
        SQL += " AND wj_chart = '" & MySqlHelper.EscapeString(Chart & "") & "' "
        SQL += " AND bh_chymd <= '" & MySqlHelper.EscapeString(Ymd & "") & "' "
        SQL += " ORDER BY bh_chymd DESC, bh_yuhyung ASC "

        dt = My_SELECT(myCon, SQL, WSREC.DBDir)

        If (dt.Rows.Count < 1) Then dt.Dispose() : dt = Nothing : injukYuhyungSeek = Yuhyung : Exit Function

        ' Because of the ORDER BY, row 0 is the newest bh_chymd not after Ymd; among equal dates
        ' it is the lowest bh_yuhyung.
        If (Trim(Yuhyung) = "") Then Yuhyung = Trim(dt.Rows(0)!bh_yuhyung & "")
        If (Trim(Jinchal) = "") Then Jinchal = Trim(dt.Rows(0)!wj_jinchal & "")

        dt.Dispose()
        dt = Nothing

        injukYuhyungSeek = Yuhyung
    End Function

    ''' <summary>
    ''' Decides inpatient or outpatient for the form date and fills the visit fields by reference.
    ''' An admission date found for Ymd means Weibgu "1", with the inpatient type and bsCode looked
    ''' up from that admission. Otherwise it means Weibgu "2", with the type taken from the visit
    ''' tables.
    ''' </summary>
    Private Sub formInjukRead(Chart As String, Ymd As String, ByRef Saup As String, ByRef Weibgu As String, ByRef Yuhyung As String,
                              ByRef Jinchal As String, ByRef Ibymd As String, ByRef bsCode As String)
        Ibymd = ibwonYmdSeek(Chart, Ymd)

        If (Trim(Ibymd) <> "") Then
            Weibgu = "1"
            Yuhyung = ichYuhyungSeek(Chart, Ibymd, Ymd, Saup)
            bsCode = bsCodeSeek(myCon, Chart, Ibymd, Ymd, Jinchal)
        Else
            Weibgu = "2"
            Yuhyung = jinryoYuhyungSeek(Chart, Weibgu, Ymd, Saup, Jinchal)
        End If

        ' If either value is still missing, both are replaced from the registration fallback.
        ' Yuhyung is not passed, so it is re-read rather than kept.
        If (Trim(Yuhyung) = "" OrElse Trim(Jinchal) = "") Then
            Yuhyung = injukYuhyungSeek(Chart, Ymd, Jinchal)
        End If
    End Sub

    Private Sub formConv()
        Dim dt As DataTable
        Dim SQL As String
        Dim ecfR As modOtherStructure.emrChartFormsRecord

        ecfR = New modOtherStructure.emrChartFormsRecord

        Dim maxRecord As Integer = 0
        Dim recordCount As Integer = 0
        Dim wChart As String
        Dim wOno As Integer
        Dim wYeonNO As Integer

        Dim emrfTable As String = ""
        Dim wMrCode As String = ""
        Dim wTitle As String
        Dim wJumin As String = ""
        Dim oldTitle As String = ""

        ' Sorting by title keeps each title's rows together. The form-code lookup and emrf table
        ' check below then run once per run of equal titles, not once per row.
        SQL = " SELECT * FROM mmain "
        SQL += " ORDER BY title ASC, cno ASC, ono ASC, mdate ASC "

        dt = My_SELECT(myCon, SQL, "test")

        If (dt.Rows.Count < 1) Then dt.Dispose() : dt = Nothing : MsgBox("변환할 서식자료가 없습니다.!!", MsgBoxStyle.Information, "예시 프로그램") : Exit Sub

        maxRecord = dt.Rows.Count

        For Each row As DataRow In dt.Rows
            ' Keeps the form and the progress bar responsive during a long loop.
            Application.DoEvents()
            recordCount += 1

            wChart = Trim(row!CNO & "")
            wOno = row!ONO
            wYeonNO = row!IMGNO

            wTitle = Trim(row!title & "")
            ' Rows without a title are grouped under one shared "미등록" form.
            If (Trim(wTitle) = "") Then wTitle = "미등록"

            If (Trim(oldTitle) <> Trim(wTitle)) Then
                wMrCode = mfrCodeMake(wTitle)
                emrfTable = "emrf" & wMrCode
                ' Makes sure the per-form image table, "emrf" plus the form code, is present
                ' before formSubConv inserts into it.
                Call TableExist(myCon, "emrform", "emr", emrfTable, True)
                oldTitle = Trim(wTitle)
            End If

            ecfR.Initialize()

            ecfR.Chart = otherChartSeek(wChart, 0, False)
            ' Source dates such as "2021-03-15" become "20210315", the form that jrYuhyungSeek and
            ' the date comparisons expect.
            ecfR.Ymd = Microsoft.VisualBasic.Strings.Replace(Trim(row!mdate & ""), "-", "")
            ecfR.mrfCode = wMrCode
            ecfR.mrfName = wTitle

            injukRead(ecfR.Chart, ecfR.Suname, "", wJumin, ecfR.Sex)
            ' Only the first three characters of the age string are parsed. Val stops at the first
            ' non-digit, so "45세" becomes 45.
            ecfR.Nai = Val(Microsoft.VisualBasic.Left(AgeCalculate(ecfR.Ymd, wJumin), 3))

            Call formInjukRead(ecfR.Chart, ecfR.Ymd, ecfR.Saup, ecfR.Weibgu, ecfR.Yuhyung, ecfR.Jinchal, ecfR.Ibymd, ecfR.BsCode)

            ecfR.Etc1 = "JPG"
            ecfR.Etc2 = "SCAN"
            ecfR.Etc3 = "2"
            ' The source order number is stored in Etc5 and is part of the lookup key below. Two
            ' orders for the same patient, date and form therefore stay as separate chart forms.
            ecfR.Etc5 = wOno

            ' Upsert by key: update when a row already exists; otherwise insert, then look the key
            ' up again so that ecfR.Auto holds the new row's id.
            ecfR.Auto = ecfAutoSeek(ecfR.Saup, ecfR.Weibgu, ecfR.Chart, ecfR.Yuhyung, ecfR.Jinchal, ecfR.Ymd, ecfR.mrfCode, ecfR.Etc5)
            If (ecfR.Auto > 0) Then
                emrChartFormsTableUpdate(ecfR)
            Else
                emrChartFormsTableInsert(ecfR)
                ecfR.Auto = ecfAutoSeek(ecfR.Saup, ecfR.Weibgu, ecfR.Chart, ecfR.Yuhyung, ecfR.Jinchal, ecfR.Ymd, ecfR.mrfCode, ecfR.Etc5)
            End If

            Call formSubConv(emrfTable, ecfR, wChart, wOno)

            With motherForm.barSub
                ' Percent of source rows processed; for example, row 50 of 200 shows 25 %.
                .Value = CLng((recordCount / maxRecord) * 100)
                .Text = .Value & " %"
            End With
        Next
    End Sub

    ''' <summary>
    ''' Stores the images of one source order (chart cno and order ono) under the chart form
    ''' described by ecfR. Orders without images return before the chart form is touched again.
    ''' </summary>
    Private Sub formSubConv(emrfTable As String, ecfR As modOtherStructure.emrChartFormsRecord, uChart As String, oNO As Integer)
        Dim dt As DataTable
        Dim SQL As String
        Dim emrfR As modOtherStructure.emrFormRecord
        Dim recordCount As Integer = 0

        emrfR = New modOtherStructure.emrFormRecord

        Dim imgNO As Integer = 0
        Dim wImageFile As String = ""
        Dim wImageDir As String = ""

        SQL = " SELECT * FROM mimg "
        SQL += " WHERE cno = '" & MySqlHelper.EscapeString(uChart & "") & "' "
        SQL += " AND ono = " & oNO & " "
        SQL += " ORDER BY imgno ASC "

        dt = My_SELECT(myCon, SQL, "test")

        If (dt.Rows.Count < 1) Then dt.Dispose() : dt = Nothing : Exit Sub

        ' The same upsert as in formConv, repeated here so that ecfR.Auto is the current row id
        ' before it is copied into each image record.
        ecfR.Auto = ecfAutoSeek(ecfR.Saup, ecfR.Weibgu, ecfR.Chart, ecfR.Yuhyung, ecfR.Jinchal, ecfR.Ymd, ecfR.mrfCode, ecfR.Etc5)
        If (ecfR.Auto > 0) Then
            emrChartFormsTableUpdate(ecfR)
        Else
            emrChartFormsTableInsert(ecfR)
            ecfR.Auto = ecfAutoSeek(ecfR.Saup, ecfR.Weibgu, ecfR.Chart, ecfR.Yuhyung, ecfR.Jinchal, ecfR.Ymd, ecfR.mrfCode, ecfR.Etc5)
        End If

        For Each row As DataRow In dt.Rows
            imgNO = row!imgno
            ' Image files are spread over subfolders named by the two-digit hex of imgno \ 255.
            ' For example, imgno 600 gives 600 \ 255 = 2, so the path is imageDir\02\600.jpg, and
            ' imgno 3000 gives 11, which is folder "0B".
            wImageDir = Hex(imgNO \ 255)

            If (Len(wImageDir) = 1) Then wImageDir = "0" & wImageDir
            wImageFile = selR.imageDir & "\" & wImageDir & "\" & imgNO & ".jpg"

            ' Missing files are skipped without counting, so Dup numbers only the images actually
            ' stored: 1, 2, 3 and so on.
            If (Not Exists(wImageFile)) Then Continue For

            recordCount += 1

            With emrfR
                .Initialize()

                .ecfAuto = ecfR.Auto
                .Dup = recordCount
                .Chart = ecfR.Chart
                .Ymd = ecfR.Ymd
                .Status = "0"
                ' Etc1 receives the next serial number for this date and form only when no entry
                ' with this chart form id and Dup exists yet.
                If Not CBool(emrFormExist(emrfTable, .ecfAuto, recordCount)) Then .Etc1 = maxYeonNO(.Ymd, ecfR.mrfCode)
                .imgBuffer = CompressByte(wImageFile)
                emrFormTableInsert(emrfTable, emrfR)
            End With
        Next

        dt.Dispose()
        dt = Nothing
    End Sub

    Private Sub cmdIDir_Click(sender As Object, e As EventArgs) Handles cmdIDir.Click
        ' Only an OK result replaces the image directory text, so cancelling keeps the previous
        ' path.
        With fbdlgConv
            If .ShowDialog() = DialogResult.OK Then
                txtIDir.Text = .SelectedPath
            End If
        End With
    End Sub

    Private Sub cmdExFile_Click(sender As Object, e As EventArgs) Handles cmdExFile.Click
        Dim ofdlgExcel As OpenFileDialog = New OpenFileDialog()
        Try
            txtExFile.Text = ""
            With ofdlgExcel
                .Title = "Open File"
                .Filter = "Form File|*.xlsx|Excel File|*.xls|모든 파일(*.*)|*.*"

                ' A cancelled dialog leaves FileName empty, which the check below turns into an
                ' early exit with the text box cleared.
                .ShowDialog()

                txtExFile.Text = .FileName

                If (Trim(txtExFile.Text) = "") Then Exit Sub

                sprExcel.Open(txtExFile.Text)

                With sprExcel.ActiveSheet
                    ' Trims the sheet to its last row that holds data. The RowCount check in
                    ' cmdNhicConv and any row loop then see only filled rows, so a blank sheet
                    ' ends up with zero rows.
                    .RowCount = (.GetLastNonEmptyRow(NonEmptyItemFlag.Data) + 1)
                End With
            End With
        Catch oExcept As Exception
            MsgBox(oExcept.Message, MsgBoxStyle.Information, "예시 프로그램")
        End Try
    End Sub

    Private Sub cmdNhicConv_Click(sender As Object, e As EventArgs) Handles cmdNhicConv.Click
        Dim wFile As String
        wFile = Trim(txtExFile.Text)

        selectRecordSetting()

        If (Trim(wFile) = "" Or Not IO.File.Exists(wFile)) Then MsgBox("진료확인번호 엑셀파일을 선택하세요.!!", MsgBoxStyle.Information, "예시 프로그램") : Exit Sub
        ' A loaded file whose sheet has no data rows ends quietly, without a message.
        If (sprExcel.ActiveSheet.RowCount < 1) Then Exit Sub

        buttonEnabled(False)
        nhicConv()
        buttonEnabled(True)

        MsgBox("서식자료변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예시 프로그램")
    End Sub

    ''' <summary>
    ''' Maps one sheet row to an nhicExcelRecord by fixed column position, 0 through 16, in the
    ''' order listed below. Numeric columns default to 0 when the cell is blank or not numeric, and
    ''' date columns lose their dashes.
    ''' </summary>
    Private Function spreadToStructureNhic(Row As Integer) As modOtherStructure.nhicExcelRecord
        spreadToStructureNhic.Initialize()

        With sprExcel.ActiveSheet
            'Ymd, Ilsu, Suname, Weibgu, nhType, admNumber, dmdKumak, bonKumak, chungKumak, canDate, Yoyangkiho, Gyobu, specialCode,
            'Kwamok, pregKumak, pregBigup, Hanbang

            spreadToStructureNhic.Ymd = Microsoft.VisualBasic.Strings.Replace(Trim(.Cells(Row, 0).Value), "-", "")
            spreadToStructureNhic.Ilsu = 0
            If (IsNumeric(.Cells(Row, 1).Value)) Then spreadToStructureNhic.Ilsu = .Cells(Row, 1).Value
            spreadToStructureNhic.Suname = Trim(.Cells(Row, 2).Value)
            ' "외래" maps to "2" and any other text maps to "1". These are the same Weibgu codes
            ' formInjukRead uses for outpatient and admitted visits.
            spreadToStructureNhic.Weibgu = If(Trim(.Cells(Row, 3).Value) = "외래", "2", "1")
            spreadToStructureNhic.nhType = Trim(.Cells(Row, 4).Value)
            ' Keeps the text from the 12th character on, then removes its dashes.
            spreadToStructureNhic.admNumber = Microsoft.VisualBasic.Strings.Replace(Mid(Trim(.Cells(Row, 5).Value), 12), "-", "")

            spreadToStructureNhic.dmdKumak = 0.0 : If (IsNumeric(.Cells(Row, 6).Value)) Then spreadToStructureNhic.dmdKumak = .Cells(Row, 6).Value
            spreadToStructureNhic.bonKumak = 0.0 : If (IsNumeric(.Cells(Row, 7).Value)) Then spreadToStructureNhic.bonKumak = .Cells(Row, 7).Value
            spreadToStructureNhic.chungKumak = 0.0 : If (IsNumeric(.Cells(Row, 8).Value)) Then spreadToStructureNhic.chungKumak = .Cells(Row, 8).Value

            spreadToStructureNhic.canDate = Trim(Microsoft.VisualBasic.Strings.Replace(Trim(.Cells(Row, 9).Value), "-", ""))
            spreadToStructureNhic.Yoyangkiho = Trim(.Cells(Row, 10).Value)
            spreadToStructureNhic.Gyobu = Microsoft.VisualBasic.Strings.Replace(Trim(.Cells(Row, 11).Value), "-", "")
            spreadToStructureNhic.specialCode = Trim(.Cells(Row, 12).Value)

            spreadToStructureNhic.Kwamok = Trim(.Cells(Row, 13).Value)
            ' Reduces the department text to a two-character code. Text shorter than four
            ' characters becomes "0" plus its first character, so "3AB" gives "03". Longer text
            ' keeps its first two characters, so "12XX" gives "12".
            spreadToStructureNhic.Kwamok = If(Len(spreadToStructureNhic.Kwamok) < 4, "0" & Microsoft.VisualBasic.Left(spreadToStructureNhic.Kwamok, 1), Microsoft.VisualBasic.Left(spreadToStructureNhic.Kwamok, 2))

            spreadToStructureNhic.pregKumak = 0.0 : If (IsNumeric(.Cells(Row, 14).Value)) Then spreadToStructureNhic.pregKumak = .Cells(Row, 14).Value
            spreadToStructureNhic.pregBigup = 0.0 : If (IsNumeric(.Cells(Row, 15).Value)) Then spreadToStructureNhic.pregBigup = .Cells(Row, 15).Value
            spreadToStructureNhic.Hanbang = Trim(.Cells(Row, 16).Value)
            ' Any value other than "1", including a blank, is stored as "0".
            If (Trim(spreadToStructureNhic.Hanbang) <> "1") Then spreadToStructureNhic.Hanbang = "0"
        End With
    End Function
End Class
