' Converts a patient list taken from a spreadsheet into this program's patient, insurance and
' admission tables, driven by three buttons on a form. First, the spreadsheet rows are copied into
' a staging table called eonmlist, in the "test" database. Next, injukConv builds wj (patient) and
' bh (insurance) records from the staged rows. Last, itConv builds it, ich and bsh admission
' records from staged rows that have an admission date. selR holds the on-screen options;
' firstSetting must run before any button is used, and selectRecordSetting refreshes selR at the
' start of every button click. Progress goes to motherForm's barSub, lblInfoMain and lblInfoSub.
Imports MySql.Data.MySqlClient
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports cspCalculateStructure.clsCalculateStructure
Imports cspModCommon.modCommon
Imports cspModComRecord.modComRecord

Public Class frmOtherType15
    ''' <summary>
    ''' Host form, used late-bound: it must expose barSub (with Value and Text), lblInfoMain and
    ''' lblInfoSub, or the conversion routines fail when they report progress.
    ''' </summary>
    Public motherForm As Object

    Private Structure monthSelectRecord
        Dim Ym As String
        Dim Fymd As String
        Dim Lymd As String
        Dim jrTable As String
        Dim jcTable As String
        Dim jnTable As String
        Dim jsTable As String
        Dim jyTable As String
        Dim kbTable As String
        Dim syTable As String
        Dim jinryoDbName As String
        Dim jinryoGu As String
        Dim nixJDbName As String
        Dim nixLstTbl As String
        Dim nixChHedTbl As String
        Dim nixChLicTbl As String
        Dim nixChMemTbl As String
        Dim nixChSlpTbl As String
        Dim nixChDisTbl As String
        Dim nixChDdyTbl As String
        Dim nixChPreTbl As String
        Dim nixPsHedTbl As String
        Dim nixPsSlpTbl As String
        Dim nixPsMemTbl As String
        Dim nixLabEtcTbl As String

        ''' <summary>
        ''' String fields in a structure start as Nothing, so this sets every field to "" before the
        ''' record is used in string comparisons or concatenation.
        ''' </summary>
        Sub Initialize()
            Ym = ""
            Fymd = ""
            Lymd = ""
            jrTable = ""
            jcTable = ""
            jnTable = ""
            jsTable = ""
            jyTable = ""
            kbTable = ""
            syTable = ""

            jinryoDbName = ""
            jinryoGu = ""

            nixJDbName = ""
            nixLstTbl = ""
            nixChHedTbl = ""
            nixChLicTbl = ""
            nixChMemTbl = ""
            nixChSlpTbl = ""
            nixChDisTbl = ""
            nixChDdyTbl = ""
            nixChPreTbl = ""
            nixPsHedTbl = ""
            nixPsSlpTbl = ""
            nixPsMemTbl = ""
            nixLabEtcTbl = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Set by selectRecordSetting on each button click; itConvOne and itConv read hosGubun from it,
    ''' so it must be filled before any conversion starts.
    ''' </summary>
    Private selR As selectRecord
    ''' <summary>
    ''' Fills the connection boxes, sets both date pickers to today and sets the two combo boxes to
    ''' their first items. cmbSaup is disabled, so after this only cmbYh_DropDownClosed changes it.
    ''' Returns True once selR has been initialised.
    ''' </summary>
    Public Function firstSetting() As Boolean
        txtServer.Text = COMNAME
        txtID.Text = "convuser"
        txtPassword.Text = "<password>"

        dtpSymd.Value = Format(Now(), "yyyy-MM-dd")
        dtpEymd.Value = Format(Now(), "yyyy-MM-dd")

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

        Call selR.Initialize()
        firstSetting = True
    End Function

    ''' <summary>
    ''' Copies the form's current choices into selR. hosGubun is "0" by default, or "1", "2" or "3"
    ''' for the medical, long-term or hanbang option. hanGubun takes the first character of cmbYh,
    ''' and any value other than "1" becomes "0". Weibgu is "0", "1" or "2". Dates are stored as
    ''' yyyyMMdd.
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

            .chartToIlyun = False
            If chkIlyun.Checked = True Then .chartToIlyun = True

            .hanGubun = Microsoft.VisualBasic.Left(cmbYh.Text, 1)
            If Trim(.hanGubun) <> "1" Then .hanGubun = "0"

            .Saup = Microsoft.VisualBasic.Left(cmbSaup.Text, 2)

            .Weibgu = "0"
            If optIb.Checked Then
                .Weibgu = "1"
            ElseIf optWe.Checked Then
                .Weibgu = "2"
            End If

            .Symd = Format(dtpSymd.Value, "yyyyMMdd")
            .Eymd = Format(dtpEymd.Value, "yyyyMMdd")
            .jinryoDelete = False
            If chkDel.Checked Then .jinryoDelete = True
            .autoSugaNotInsert = False
            If chkNotAuto.Checked Then .autoSugaNotInsert = True
            .yeweRegion = False
            If chkYewe.Checked Then .yeweRegion = True
            .onlyJinryo = False
            If chkOnlyJinryo.Checked Then .onlyJinryo = True
        End With
    End Sub

    ''' <summary>
    ''' Disables the whole tab control, not single buttons, so no second conversion can start while
    ''' one is running.
    ''' </summary>
    Private Sub buttonEnabled(ByVal nEnabled As Boolean)
        tabConv.Enabled = nEnabled
    End Sub

    ''' <summary>
    ''' Keeps the disabled business combo in step with the data-type combo: type "1" selects
    ''' business "01" and every other type selects "02".
    ''' </summary>
    Private Sub cmbYh_DropDownClosed(sender As Object, e As EventArgs) Handles cmbYh.DropDownClosed
        If Trim(Microsoft.VisualBasic.Left(cmbYh.Text, 1)) = "1" Then
            cmbSaup.Text = "01 사업자"
        Else
            cmbSaup.Text = "02 사업자"
        End If
    End Sub

    Private Sub lblBase_Click(sender As Object, e As EventArgs) Handles lblBase.Click
        txtServer.Text = "192.168.1.195"
        txtID.Text = "sa"
        txtPassword.Text = "<password>"
    End Sub

    ''' <summary>
    ''' One handler serves all three buttons and picks the job from the sender's Tag: 0 uploads the
    ''' spreadsheet, 1 converts patients, 2 converts admissions. Val returns 0 for an empty or
    ''' non-numeric Tag, so such a button runs the upload.
    ''' </summary>
    Private Sub cmdConv1_Click(sender As Object, e As EventArgs) Handles cmdConv0.Click, cmdConv1.Click, cmdConv2.Click
        Dim nTag As Double

        Call selectRecordSetting()
        Call buttonEnabled(False)

        nTag = Val(sender.Tag)
        If nTag = 0 Then
            Call excelFileUpload()

        ElseIf nTag = 1 Then
            Call injukConv()

        ElseIf nTag = 2 Then
            Call itConv()

        End If

        Call buttonEnabled(True)
    End Sub

    ''' <summary>
    ''' Prepares a value for a single-quoted MySQL literal by doubling backslashes first and then
    ''' quotes, so O'Neil becomes O''Neil. The &amp; "" turns Nothing into an empty string.
    ''' </summary>
    Private Function sqlText(ByVal value As String) As String
        Return Replace(Replace(value & "", "\", "\\"), "'", "''")
    End Function

    ''' <summary>
    ''' Creates the eonmlist staging table in the "test" database. On Error Resume Next ignores the
    ''' error raised when the table already exists, so repeated uploads add to or overwrite the
    ''' existing rows instead of failing. Every column is NOT NULL, so the insert must supply "" or
    ''' 0 for every field.
    ''' </summary>
    Private Sub eonmTableCreate()
        On Error Resume Next
        Dim sSql As String

        sSql = " CREATE TABLE eonmlist ( "
        sSql += " el_no Integer Not NULL, "
        sSql += " el_ward VARCHAR(10) Not NULL, "
        sSql += " el_room VARCHAR(10) Not NULL, "
        sSql += " el_chart VARCHAR(20) Not NULL, "
        sSql += " el_suname VARCHAR(50) Not NULL, "
        sSql += " el_jumin VARCHAR(48) Not NULL, "
        sSql += " el_birthday VARCHAR(10) Not NULL, "
        sSql += " el_age VARCHAR(5) Not NULL, "
        sSql += " el_sex VARCHAR(4) Not NULL, "
        sSql += " el_ibymd VARCHAR(10) Not NULL, "
        sSql += " el_teymd VARCHAR(10) Not NULL, "
        sSql += " el_ilsu Integer Not NULL, "
        sSql += " el_otherilsu Integer Not NULL, "
        sSql += " el_consult VARCHAR(4) Not NULL, "
        sSql += " el_jinchal VARCHAR(20) Not NULL, "
        sSql += " el_doctorname VARCHAR(50) Not NULL, "
        sSql += " el_chojae VARCHAR(20) Not NULL, "
        sSql += " el_ibload VARCHAR(10) Not NULL, "
        sSql += " el_yuhyung VARCHAR(20) Not NULL, "
        sSql += " el_subyuhyung VARCHAR(20) Not NULL, "
        sSql += " el_saupmyung VARCHAR(20) Not NULL, "
        sSql += " el_tetype VARCHAR(20) Not NULL, "
        sSql += " el_bohungubun VARCHAR(20) Not NULL, "
        sSql += " el_otherhospital VARCHAR(100) Not NULL, "
        sSql += " el_tel VARCHAR(20) Not NULL, "
        sSql += " el_juso VARCHAR(200) Not NULL, "
        sSql += " el_skname VARCHAR(200) Not NULL, "
        sSql += " el_addinfo VARCHAR(200) Not NULL, "
        sSql += " el_user VARCHAR(20) Not NULL, "
        sSql += " el_chamgo VARCHAR(2000) Not NULL, "
        sSql += " el_hptel VARCHAR(20) Not NULL, "
        ' el_no is the only key, so the REPLACE INTO in eonmListTableInsert overwrites any earlier
        ' row with the same number.
        sSql += " PRIMARY KEY ( el_no )) "
        sSql += " ENGINE=Aria, Row_Format=Page, Transactional=0;"

        Call My_EXECUTE(myCon, sSql, "test")
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' One spreadsheet row as staged in eonmlist. Jumin holds the plain value in memory; it is
    ''' stored encrypted.
    ''' </summary>
    Private Structure eonmListRecord
        Dim No As Integer
        Dim Ward As String
        Dim Room As String
        Dim Chart As String
        Dim Suname As String
        Dim Jumin As String
        Dim birthDay As String
        Dim Age As String
        Dim Sex As String
        Dim Ibymd As String
        Dim Teymd As String
        Dim Ilsu As Integer
        Dim otherIlsu As Integer
        Dim Consult As String
        Dim Jinchal As String
        Dim doctorName As String
        Dim Chojae As String
        Dim ibLoad As String
        Dim Yuhyung As String
        Dim subYuhyung As String
        Dim saupMyung As String
        Dim teType As String
        Dim bohunGubun As String
        Dim otherHospital As String
        Dim Tel As String
        Dim Juso As String
        Dim skName As String
        Dim addInfo As String
        Dim User As String
        Dim Chamgo As String
        Dim hpTel As String

        Sub Initialize()
            No = 0
            Ward = ""
            Room = ""
            Chart = ""
            Suname = ""
            Jumin = ""
            birthDay = ""
            Age = ""
            Sex = ""
            Ibymd = ""
            Teymd = ""
            Ilsu = 0
            otherIlsu = 0
            Consult = ""
            Jinchal = ""
            doctorName = ""
            Chojae = ""
            ibLoad = ""
            Yuhyung = ""
            subYuhyung = ""
            saupMyung = ""
            teType = ""
            bohunGubun = ""
            otherHospital = ""
            Tel = ""
            Juso = ""
            skName = ""
            addInfo = ""
            User = ""
            Chamgo = ""
            hpTel = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Builds a record from a row returned by the SELECT in injukConv or itConv. Text columns use
    ''' &amp; "" so a DBNull becomes an empty string before Trim. el_no, el_ilsu and el_otherilsu
    ''' are assigned directly, which relies on their NOT NULL columns.
    ''' </summary>
    Private Function elReadFromDr(dR As DataRow) As eonmListRecord
        Dim elR As New eonmListRecord
        With elR
            .Initialize()

            .No = dR.Item("el_no")
            .Ward = Trim(dR.Item("el_ward") & "")
            .Room = Trim(dR.Item("el_room") & "")
            .Chart = Trim(dR.Item("el_chart") & "")
            .Suname = Trim(dR.Item("el_suname") & "")
            ' Reads the decrypted alias eljumin produced by Decryptsql in the callers' SELECT, not
            ' the stored el_jumin column, so a query without that alias fails here.
            .Jumin = DecryptValue(Trim(dR.Item("eljumin") & ""), "")
            .birthDay = Trim(dR.Item("el_birthday") & "")
            .Age = Trim(dR.Item("el_age") & "")
            .Sex = Trim(dR.Item("el_sex") & "")
            .Ibymd = Trim(dR.Item("el_ibymd") & "")
            .Teymd = Trim(dR.Item("el_teymd") & "")
            .Ilsu = dR.Item("el_ilsu")
            .otherIlsu = dR.Item("el_otherilsu")
            .Consult = Trim(dR.Item("el_consult") & "")
            .Jinchal = Trim(dR.Item("el_jinchal") & "")
            .doctorName = Trim(dR.Item("el_doctorname") & "")
            .Chojae = Trim(dR.Item("el_chojae") & "")
            .ibLoad = Trim(dR.Item("el_ibload") & "")
            .Yuhyung = Trim(dR.Item("el_yuhyung") & "")
            .subYuhyung = Trim(dR.Item("el_subyuhyung") & "")
            .saupMyung = Trim(dR.Item("el_saupmyung") & "")
            .teType = Trim(dR.Item("el_tetype") & "")
            .bohunGubun = Trim(dR.Item("el_bohungubun") & "")
            .otherHospital = Trim(dR.Item("el_otherhospital") & "")
            .Tel = Trim(dR.Item("el_tel") & "")
            .Juso = Trim(dR.Item("el_juso") & "")
            .skName = Trim(dR.Item("el_skname") & "")
            .addInfo = Trim(dR.Item("el_addinfo") & "")
            .User = Trim(dR.Item("el_user") & "")
            .Chamgo = Trim(dR.Item("el_chamgo") & "")
            .hpTel = Trim(dR.Item("el_hptel") & "")
        End With

        elReadFromDr = elR
    End Function

    ''' <summary>
    ''' Asks for a spreadsheet, loads it into sprExcel and writes each data row into eonmlist. Row 0
    ''' is skipped, taking the first row as a header, and columns 0 to 30 are mapped in a fixed
    ''' order.
    ''' </summary>
    Private Sub excelFileUpload()
        Dim eFile As String = ""
        Dim tot As Integer = 0
        Dim tt As Integer = 0
        Dim n As Integer = 0
        Dim eR As New eonmListRecord

        With Me.motherForm
            .barSub.Value = 0
            .lblInfoMain.Text = ""
            .lblInfoSub.Text = ""
        End With

        With fdlgConv
            .ShowDialog()
            eFile = .FileName
            ' A cancelled dialog leaves FileName empty or unchanged. This check stops the upload
            ' unless the chosen file exists.
            If Not System.IO.File.Exists(eFile) Then
                Call Msg("인적사항 엑셀파일을 선택하세요.!!", MessageBoxButtons.OK, 1, "")
                Exit Sub
            End If
        End With

        sprExcel.OpenExcel(eFile)
        Call eonmTableCreate()
        tot = 0

        With sprExcel.Sheets(0)
            ' The last row that holds data; the loop runs from row 1 to this row.
            tot = .GetLastNonEmptyRow(NonEmptyItemFlag.Data)

            For n = 1 To tot
                tt = tt + 1

                eR.Initialize()
                eR.No = Val(.Cells(n, 0).Text)
                eR.Ward = Trim(.Cells(n, 1).Text)
                eR.Room = Trim(.Cells(n, 2).Text)
                eR.Chart = Trim(.Cells(n, 3).Text)
                eR.Suname = Trim(.Cells(n, 4).Text)
                ' The resident number has its hyphens removed here and is encrypted only when
                ' inserted, through Encryptsql.
                eR.Jumin = Replace(.Cells(n, 5).Text, "-", "")
                ' Dates are turned into digit strings by removing dots, so "2023.01.15" becomes
                ' "20230115", which itConv and chSeparation then slice by position.
                eR.birthDay = Replace(.Cells(n, 6).Text, ".", "")
                eR.Age = Trim(.Cells(n, 7).Text)
                eR.Sex = Trim(.Cells(n, 8).Text)
                eR.Ibymd = Replace(.Cells(n, 9).Text, ".", "")
                eR.Teymd = Replace(.Cells(n, 10).Text, ".", "")
                eR.Ilsu = Val(.Cells(n, 11).Text)
                eR.otherIlsu = Val(.Cells(n, 12).Text)
                eR.Consult = Trim(.Cells(n, 13).Text)
                eR.Jinchal = Trim(.Cells(n, 14).Text)
                eR.doctorName = Trim(.Cells(n, 15).Text)
                eR.Chojae = Trim(.Cells(n, 16).Text)
                eR.ibLoad = Trim(.Cells(n, 17).Text)
                eR.Yuhyung = Trim(.Cells(n, 18).Text)
                eR.subYuhyung = Replace(.Cells(n, 19).Text, "-", "")
                eR.saupMyung = Trim(.Cells(n, 20).Text)
                eR.teType = Trim(Replace(.Cells(n, 21).Text, "-", ""))
                eR.bohunGubun = Replace(.Cells(n, 22).Text, "-", "")
                eR.otherHospital = Trim(.Cells(n, 23).Text)
                ' Only the exact sequence "- -" is removed, so a phone number such as
                ' 010-1234-5678 keeps its hyphens.
                eR.Tel = Trim(Replace(.Cells(n, 24).Text, "- -", ""))
                eR.Juso = Trim(.Cells(n, 25).Text)
                eR.skName = Trim(.Cells(n, 26).Text)
                eR.addInfo = Trim(.Cells(n, 27).Text)
                eR.User = Trim(.Cells(n, 28).Text)
                eR.Chamgo = Trim(.Cells(n, 29).Text)
                eR.hpTel = Trim(Replace(.Cells(n, 30).Text, "- -", ""))

                ' Rows without a chart number are skipped but still counted in tt, so the progress
                ' bar keeps moving.
                If Trim(eR.Chart) = "" Then Continue For

                Call eonmListTableInsert(eR)
                With Me.motherForm.barSub
                    ' tot + 1 keeps the ratio below 1: with tot = 99 the last row shows 99 / 100 *
                    ' 100 = 99 %.
                    .Value = CLng(tt / (tot + 1) * 100)
                    .Text = .Value & " %"
                End With
            Next
        End With

        Call MsgBox("인적사항파일 업로드가 완료되었습니다.!!", vbOKOnly + vbInformation, "한 울 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Writes one staged row. REPLACE INTO deletes and re-inserts on a duplicate el_no, so
    ''' uploading the same file again overwrites rows rather than raising key errors. Numbers are
    ''' inserted unquoted, the resident number goes through Encryptsql, and every other value is
    ''' escaped by sqlText.
    ''' </summary>
    Private Sub eonmListTableInsert(ByVal elR As eonmListRecord)
        Dim sSql As String = " REPLACE INTO eonmlist "
        sSql += " ( el_no, el_ward, el_room, el_chart, el_suname, el_jumin, el_birthday, el_age, el_sex, el_ibymd, el_teymd, el_ilsu, el_otherilsu, el_consult, el_jinchal, "
        sSql += " el_doctorname, el_chojae, el_ibload, el_yuhyung, el_subyuhyung, el_saupmyung, el_tetype, el_bohungubun, el_otherhospital, el_tel, el_juso, el_skname, "
        sSql += " el_addinfo, el_user, el_chamgo, el_hptel ) "
        sSql += " VALUES ( "
        sSql += " " & elR.No & ", '" & sqlText(elR.Ward) & "', '" & sqlText(elR.Room) & "', '" & sqlText(elR.Chart) & "', '" & sqlText(elR.Suname) & "', " & Encryptsql(elR.Jumin) & ", '" & sqlText(elR.birthDay) & "', '" & sqlText(elR.Age) & "', "
        sSql += " '" & sqlText(elR.Sex) & "', '" & sqlText(elR.Ibymd) & "', '" & sqlText(elR.Teymd) & "', " & elR.Ilsu & ", " & elR.otherIlsu & ", '" & sqlText(elR.Consult) & "', '" & sqlText(elR.Jinchal) & "', '" & sqlText(elR.doctorName) & "', "
        sSql += " '" & sqlText(elR.Chojae) & "', '" & sqlText(elR.ibLoad) & "', '" & sqlText(elR.Yuhyung) & "', '" & sqlText(elR.subYuhyung) & "', '" & sqlText(elR.saupMyung) & "', '" & sqlText(elR.teType) & "', '" & sqlText(elR.bohunGubun) & "', "
        sSql += " '" & sqlText(elR.otherHospital) & "', '" & sqlText(elR.Tel) & "', '" & sqlText(elR.Juso) & "', '" & sqlText(elR.skName) & "', '" & sqlText(elR.addInfo) & "', '" & sqlText(elR.User) & "', '" & sqlText(elR.Chamgo) & "', '" & sqlText(elR.hpTel) & "' ) "

        Call My_EXECUTE(myCon, sSql, "test")
    End Sub

    ''' <summary>
    ''' Maps a spreadsheet chart number to a wj chart by searching wj_xray, which uses the index
    ''' added by wjIndexAdd. If a row matches, wjAuto receives its wj_auto and its wj_chart is
    ''' returned. Otherwise a numeric value is padded to 8 digits, so "123" becomes "00000123", and
    ''' any other value is returned unchanged.
    ''' </summary>
    Private Function eonmChartSeek(ByVal eonmChart As String, Optional ByRef wjAuto As Double = 0) As String
        Dim mySql As String = " Select wj_auto, wj_chart FROM wj "
        mySql += " WHERE wj_xray = '" & sqlText(eonmChart) & "' "
        Dim dataTable = My_SELECT(myCon, mySql, WSREC.DBDir)

        If dataTable.Rows.Count < 1 Then
            eonmChartSeek = If(IsNumeric(eonmChart), Format(Val(eonmChart), "00000000"), eonmChart)
        Else
            wjAuto = dataTable.Rows(0)("wj_auto")

            eonmChartSeek = Trim(dataTable.Rows(0)("wj_chart") & "")
        End If

        dataTable.Dispose()
        dataTable = Nothing
    End Function

    ''' <summary>
    ''' Converts the spreadsheet's insurance-type text into a type code and fills ByRef outputs:
    ''' "05" with Jongbl "1" or "2" for the two protection grades, and "06" with saupKiho "1" for
    ''' any unlisted text. The cases that do not set an output leave the caller's variable as it
    ''' was.
    ''' </summary>
    Private Function eonmYuhyungSeek(ByVal eonmYuhyung As String, Optional ByRef saupKiho As String = "", Optional ByRef Jongbl As String = "") As String
        Select Case Trim(eonmYuhyung)
            Case "보험"
                eonmYuhyungSeek = "04"

            Case "보호1종"
                Jongbl = "1"
                eonmYuhyungSeek = "05"

            Case "보호2종"
                Jongbl = "2"
                eonmYuhyungSeek = "05"

            Case "자보"
                eonmYuhyungSeek = "07"

            Case "산재"
                eonmYuhyungSeek = "08"

            Case Else
                saupKiho = "1"
                eonmYuhyungSeek = "06"

        End Select
    End Function

    ''' <summary>
    ''' Adds an index on wj_xray for the lookups in eonmChartSeek. On Error Resume Next ignores the
    ''' error raised when the index already exists on a repeat run.
    ''' </summary>
    Private Sub wjIndexAdd()
        On Error Resume Next
        Dim sSql As String = " ALTER TABLE wj "
        sSql += " ADD INDEX wjconvindex ( wj_xray ) "
        Call My_EXECUTE(myCon, sSql, WSREC.DBDir)
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Builds a wj patient record and a bh insurance record from each staged row. Rows are read in
    ''' chart and admission-date order, so repeated chart numbers are handled one after another.
    ''' </summary>
    Private Sub injukConv()
        Dim sSql As String
        Dim dtTable As DataTable
        Dim pf As New wjRecord
        Dim tot, n As Integer
        Dim eR As New eonmListRecord

        With Me.motherForm
            .barSub.Value = 0
            .lblInfoMain.Text = ""
            .lblInfoSub.Text = ""
        End With

        ' Each required target table is checked through TableExist before any insert.
        Call TableExist(myCon, "", WSREC.DBDir, "wj", True)
        Call TableExist(myCon, "", WSREC.DBDir, "wjlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bh", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bhlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "sw", True)
        Call TableExist(myCon, "", WSREC.DBDir, "piinformation", True)
        Call TableExist(myCon, "", WSREC.DBDir, "sjc", True)

        Call wjIndexAdd()

        ' Decryptsql adds the decrypted resident number under the alias eljumin, which
        ' elReadFromDr reads.
        sSql = " SELECT *, " & Decryptsql("el_jumin", "eljumin") & " FROM eonmlist "
        sSql += " ORDER BY el_chart ASC, el_ibymd ASC "
        dtTable = My_SELECT(myCon, sSql, "test")
        If dtTable.Rows.Count < 1 Then
            Call MsgBox("변환할 인적사항이 없습니다.!!", vbOKOnly + vbInformation, "한 울 시 스 템 (주)")
            dtTable = Nothing
            Exit Sub
        End If
        tot = dtTable.Rows.Count
        n = 0

        For Each dtRow As DataRow In dtTable.Rows
            Application.DoEvents()
            n = n + 1
            eR = elReadFromDr(dtRow)

            pf.Initialize()
            pf.Auto = 0
            pf.Chart = eonmChartSeek(eR.Chart)
            pf.Suname = eR.Suname
            pf.cSuname = pf.Suname
            pf.Jumin = eR.Jumin
            pf.Tel = eR.Tel
            pf.Post = ""
            pf.Bunji = ""
            pf.Juso = eR.Juso
            pf.Gongje = ""
            ' Fymd and Lymd are both set to the admission date; the staged row has no separate
            ' last-visit date.
            pf.Fymd = eR.Ibymd
            pf.Lymd = eR.Ibymd
            pf.Chamgo = SqlStr(eR.Chamgo, 0)
            pf.Rtf = ""
            pf.Jinchal = "01"
            pf.Kwamok = "23"
            ' Xray keeps the chart number exactly as it was in the spreadsheet. eonmChartSeek
            ' searches wj_xray for that value, which lets a spreadsheet chart map to an existing
            ' wj chart.
            pf.Xray = eR.Chart
            pf.ibDC = "000"
            pf.weDC = "000"
            pf.Mansung = "1"
            pf.USERNAME = ""
            pf.hpTel = eR.hpTel
            pf.Email = ""
            pf.Hanbang = ""
            pf.Etc1 = ""
            pf.Etc2 = ""
            pf.Etc3 = ""
            pf.Um = ""
            pf.Black = ""
            pf.Memo = ""
            pf.Wekuk = ""
            pf.Etc4 = ""
            pf.Etc5 = ""
            pf.Etc6 = ""
            pf.Etc7 = ""
            pf.Etc8 = ""
            pf.ptSeq = 0
            pf.Etc9 = ""
            pf.Etc10 = ""
            pf.Etc11 = ""
            pf.Etc12 = ""
            pf.Etc13 = ""
            pf.Etc14 = ""
            pf.Etc15 = ""
            pf.encType = WSREC.Setup237
            pf.Sex = ""
            pf.bigupChk = ""
            pf.Marry = ""
            pf.motherJumin = ""
            pf.motherName = ""
            pf.Pregnant = "0"
            pf.birthDay = eR.birthDay
            pf.Sex = eR.Sex

            Me.motherForm.lblInfoSub.Text = "인적사항변환(" & n & "/" & tot & ") => 차트번호:" & pf.Chart & "  수진자명:" + pf.Suname

            ' Looks up the existing key for this chart first, so a rerun targets the same record.
            ' If the insert created a new record, the key is fetched again afterwards so that bh
            ' can reference it through wjAuto.
            pf.Auto = wjAutoSeek(pf.Chart)
            Call wjTableInsert(pf)

            If pf.Auto = 0 Then pf.Auto = wjAutoSeek(pf.Chart)

            Dim bR As New bhRecord
            bR.Initialize()
            bR.Auto = 0
            bR.wjAuto = pf.Auto
            bR.Chart = pf.Chart
            bR.Chymd = pf.Fymd
            bR.Pibojumin = ""
            bR.Piboname = pf.Suname
            bR.saupKiho = ""
            ' saupKiho and Jongbl are passed ByRef, so the insurance-type lookup fills them as
            ' side effects.
            bR.Yuhyung = eonmYuhyungSeek(eR.Yuhyung, bR.saupKiho, bR.Jongbl)
            bR.Kwange = "1"
            bR.Jungno = ""

            ' For type "05", Jongbl is limited to "1", "2", "4", "7" or "9"; any other value
            ' becomes "1".
            If Trim(bR.Yuhyung) = "05" Then
                Select Case Trim(bR.Jongbl)
                    Case "1"
                    Case "2"
                    Case "4"
                    Case "7"
                    Case "9"
                    Case Else
                        bR.Jongbl = "1"
                End Select
            End If

            bR.Upchemyung = ""
            bR.Sungkiho = ""
            bR.Sagoymd = ""
            bR.Okymd = ""
            bR.USERNAME = ""
            bR.acceptNO = ""
            bR.vouchNO = ""
            bR.Etc1 = ""
            bR.Etc2 = ""
            bR.Etc3 = ""
            bR.Etc4 = ""
            bR.Etc5 = ""
            bR.encType = WSREC.Setup237
            ' Looks up an existing bh key for this chart, start date and insurance type before
            ' inserting.
            bR.Auto = bhAutoSeek(bR.Chart, bR.Chymd, bR.Yuhyung)
            Call bhTableInsert(bR)

            ' Fresh instances for the next row, so no field carries over from one patient to the
            ' next.
            bR = New bhRecord
            pf = New wjRecord

            With Me.motherForm.barSub
                ' n / tot reaches exactly 100 % on the last row.
                .Value = CLng(n / tot * 100)
                .Text = .Value & " %"
            End With
            dtRow = Nothing
        Next

        dtTable = Nothing

        Call MsgBox("인적사항변환이 완료되었습니다.!!!", vbOKOnly + vbInformation, "한 울 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Writes a personal-information record. The care-institution number and the hospital name come
    ''' from server setup entries "001" and "005" for the given business. pi_indate is the server's
    ''' current time formatted as yyyyMMddHHmmss, and pi_sign is stored as NULL. REPLACE INTO
    ''' overwrites any row with the same key.
    ''' </summary>
    Private Sub piInformationAdd(ByVal Saup As String, ByVal Jumin As String, ByVal Ymd As String, ByVal Suname As String, ByVal Relationship As String)
        Dim sSql As String
        Dim panu As String = ServerSetupRead(Saup, "001")
        Dim hospital As String = ServerSetupRead(Saup, "005")

        sSql = " REPLACE INTO piinformation "
        sSql += " ( pi_saup, pi_yoyangkiho, pi_jumin, pi_ymd, pi_suname, pi_relationship, pi_username, pi_indate, pi_sign, pi_hospital, pi_etc1, pi_etc2, pi_etc3, pi_etc4, pi_etc5 ) "
        sSql += " VALUES ( "
        sSql += " '" & sqlText(Saup) & "', '" & sqlText(panu) & "', " & Encryptsql(Jumin) & ", '" & sqlText(Ymd) & "', '" & sqlText(Suname) & "', '" & sqlText(Relationship) & "', '', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), "
        sSql += " NULL, '" & sqlText(hospital) & "', '', '', '', '', '' ) "

        Call My_EXECUTE(myCon, sSql, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Maps the visit-type text to an admission code: the new-patient and first-visit texts give
    ''' "1", the revisit text gives "2", and any other text gives "7".
    ''' </summary>
    Private Function eonmIbwonChoajeSeek(ByVal eonmChojae As String) As String
        Select Case Trim(eonmChojae)
            Case "신환", "초진"
                eonmIbwonChoajeSeek = "1"

            Case "재진"
                eonmIbwonChoajeSeek = "2"

            Case Else
                eonmIbwonChoajeSeek = "7"

        End Select
    End Function

    ''' <summary>
    ''' Builds a bed code of ward, room and "00". The ward is the room's first character followed by
    ''' "00"; the room is its numeric value padded to 4 digits. Room "305" becomes "300" &amp;
    ''' "0305" &amp; "00" = "300030500". A non-numeric room gives Val = 0, so "A12" becomes
    ''' "A00000000".
    ''' </summary>
    Private Function eonmRoomSeek(ByVal eonmRoom As String) As String
        Dim ward As String = Microsoft.VisualBasic.Left(eonmRoom, 1) & "00"
        Dim room As String = Format(Val(eonmRoom), "0000")

        eonmRoomSeek = ward & room & "00"
    End Function

    ''' <summary>
    ''' Converts each staged row that has an admission date into admission records through
    ''' itConvOne. The SQL filter and the check in the loop both leave out rows with an empty
    ''' el_ibymd, which chSeparation needs because it slices that date.
    ''' </summary>
    Private Sub itConv()
        Dim sSql As String
        Dim d1Table As DataTable
        Dim tot, n As Integer
        Dim eR As New eonmListRecord

        With Me.motherForm
            .barSub.Value = 0
            .lblInfoMain.Text = ""
            .lblInfoSub.Text = ""
        End With

        Call TableExist(myCon, "", WSREC.DBDir, "it", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ich", True)
        Call TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bshlog", True)

        sSql = " SELECT *, " & Decryptsql("el_jumin", "eljumin") & " FROM eonmlist "
        sSql += " WHERE el_ibymd <> '' "
        sSql += " ORDER BY el_chart ASC, el_ibymd ASC "
        d1Table = My_SELECT(myCon, sSql, "test")
        If d1Table.Rows.Count < 1 Then
            Call MsgBox("변환할 입퇴원이 없습니다.!!", vbOKOnly + vbInformation, "한 울 시 스 템 (주)")
            d1Table = Nothing
            Exit Sub
        End If
        tot = d1Table.Rows.Count
        n = 0

        For Each dtRow As DataRow In d1Table.Rows
            Application.DoEvents()
            eR = elReadFromDr(dtRow)
            n = n + 1
            If Trim(eR.Ibymd) <> "" Then Call itConvOne(eR)

            Me.motherForm.lblInfoMain.Text = "입퇴원변환 => (" & n & "/" & tot & ")"
            With Me.motherForm.barSub
                .Value = CLng(n / tot * 100)
                .Text = .Value & " %"
            End With
            dtRow = Nothing
        Next

        d1Table = Nothing

        Call MsgBox("입퇴원변환이 완료되었습니다.!!!", vbOKOnly + vbInformation, "한 울 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Creates one admission: an it row, an ich insurance row covering the whole stay, and a bsh
    ''' bed row dated on the admission day. For the long-term option it also adds month-by-month ich
    ''' rows through chSeparation. The it key comes back from itTableInsert or from itAutoSeek, so
    ''' it must be known before ich and bsh are built. The function always returns True.
    ''' </summary>
    Private Function itConvOne(ByVal elR As eonmListRecord) As Boolean
        Dim itR As New itRecord
        Dim bshR As New bshRecord
        Dim wjAuto As Double
        Dim ninyn As String = ""
        Dim yuhyung As String = ""
        With elR
            ' The protection grade ("1" or "2" for type "05") goes into ninyn through the Jongbl
            ' parameter. ninyn is later passed to InjukSeek and stored in ichR.Etc2.
            yuhyung = eonmYuhyungSeek(.Yuhyung, , ninyn)

            itR.Initialize()
            itR.Chart = otherChartSeek(.Chart, wjAuto, False)
            itR.Ibymd = .Ibymd
            itR.IbTime = ""
            itR.Fymd = Trim(itR.Ibymd)
            itR.Saup = "01"
            itR.Jinchal = "01"
            itR.Chojae = eonmIbwonChoajeSeek(.Chojae)
            itR.Teymd = .Teymd
            ' A discharge date of 29991231 counts as still admitted and is cleared.
            If Trim(itR.Teymd) = "29991231" Then itR.Teymd = ""
            itR.TeTime = ""
            itR.Gubun = "0"
            ' Gubun is "0" for a stay still open and "2" once discharged. A discharged stay with
            ' no time gets 1200 as its discharge time.
            If Trim(itR.Teymd) <> "" Then
                itR.Gubun = "2"
                If Trim(itR.TeTime) = "" Then itR.TeTime = "1200"
            End If
            itR.bsCode = eonmRoomSeek(.Room)
            itR.doLoad = "3"
            ' An admission route of outpatient gives "2"; any other value, including empty, gives
            ' "1".
            itR.ibLoad = If(Trim(.ibLoad) = "외래", "2", "1")
            itR.Chamgo = SqlStr(.Chamgo, 0)
            itR.sangGubun = "0"
            itR.teDaegi = "0"
            itR.Username = ""
            itR.Etc1 = ""
            itR.Etc2 = 0
            itR.Etc3 = ""
            itR.Etc4 = "0"
            itR.Etc5 = ""
            itR.encType = UCase(WSREC.Setup237)
            itR.Gongsang = ""
            itR.Etc19 = .otherIlsu
            itR.Etc2 = 0
            ' Only the long-term option ("2") sets Etc2 to "1"; the same option sets ichR.Etc4 and
            ' triggers chSeparation below.
            If Trim(selR.hosGubun) = "2" Then itR.Etc2 = "1"

            ' Fills Suname, Jumin, Sex and birthDay of itR from the patient data for this chart,
            ' before the insert.
            Call InjukSeek(itR.Chart, yuhyung, itR.Ibymd, "", itR.Suname, itR.Jumin, "", "", ninyn, itR.Sex, itR.birthDay)
            Call itTableInsert(itR)
            If itR.Auto = 0 Then itR.Auto = itAutoSeek(itR.Chart, itR.Ibymd)
            Me.motherForm.lblInfoSub.Text = "입퇴원변환 => 차트번호:" & itR.Chart & "  수진자명:" & itR.Suname & "  입원일자:" & Format(Val(itR.Ibymd), "0000년 00월 00일")

            Dim ichR As New ichRecord
            ichR.Initialize()

            ichR.itAuto = itR.Auto
            ichR.Chart = Trim(itR.Chart)
            ichR.Ibymd = Trim(itR.Ibymd)
            ichR.Saup = Trim(itR.Saup)
            ichR.Etc2 = ninyn
            ichR.Yuhyung = yuhyung
            ichR.Jabo = "0"
            ichR.Kwamok = doctorKwamokSeek(itR.Jinchal, ichR.Ibymd)
            ichR.ToyakIlsu = 0
            ichR.simChk = "0"
            ichR.Etc1 = 0
            ichR.Sang = 0
            ichR.bonKumak = 0
            ichR.Etc3 = ""
            ichR.Etc4 = "0"
            ichR.Etc5 = "0"
            ichR.Startymd = Trim(itR.Ibymd)
            ichR.Endymd = Trim(itR.Teymd)
            ichR.TeTime = Trim(itR.TeTime)
            ichR.Gubun = itR.Gubun
            If Trim(selR.hosGubun) = "2" Then
                If Trim(itR.Etc2) = "1" Then
                    ichR.Etc4 = 1
                End If
            End If

            Call ichTableInsert(ichR)
            ' The whole-stay ich row is already written; in long-term mode the month-by-month rows
            ' are added alongside it.
            If Trim(selR.hosGubun) = "2" Then Call chSeparation(itR, ichR)

            bshR.Initialize()
            bshR.itAuto = itR.Auto
            bshR.Chart = itR.Chart
            bshR.Ibymd = itR.Ibymd
            bshR.Ymd = itR.Ibymd
            ' The bed assignment is dated on the admission day at a fixed 1200.
            bshR.Time = "1200"
            bshR.bsCode = itR.bsCode
            bshR.Jinchal = itR.Jinchal
            bshR.Sayu = ""
            Call bshTableInsert(bshR)

            Return True
        End With
    End Function

    ''' <summary>
    ''' Writes one ich row per calendar month of the stay, from the start month up to the end month.
    ''' An open stay runs to the current month. Months are compared as yyyyMM strings, which works
    ''' because both sides are 6 digits.
    ''' </summary>
    Private Sub chSeparation(ByVal itR As itRecord, ByVal oichR As ichRecord)
        Dim nichR As New ichRecord
        Dim startYm As String = oichR.Startymd
        Dim endYm As String = oichR.Endymd

        ' An open stay has no end date, so today decides the last month.
        If Trim(endYm) = "" Then endYm = Format(Now(), "yyyyMMdd")
        Dim baseYm As String = Microsoft.VisualBasic.Left(startYm, 6)

        Do While Trim(baseYm) <= Microsoft.VisualBasic.Left(endYm, 6)
            Dim yyyy As Integer = Microsoft.VisualBasic.Left(baseYm, 4)
            Dim mm As Integer = Mid(baseYm, 5, 2)
            Dim sDate As String, eDate As String, Gubun As String
            ' The first month starts on the admission date. If it is also the last month, it ends
            ' on the discharge date with the stay's Gubun, or stays open with Gubun "0". Otherwise
            ' it ends on the day NalsuGaesan2 returns for that month, with Gubun "1".
            If Trim(baseYm) = Microsoft.VisualBasic.Left(startYm, 6) Then
                sDate = startYm
                If Trim(baseYm) = Microsoft.VisualBasic.Left(endYm, 6) Then
                    If Trim(itR.Teymd) = "" Then
                        Gubun = "0"
                        eDate = ""
                    Else
                        Gubun = itR.Gubun
                        eDate = itR.Teymd
                    End If
                Else
                    eDate = baseYm & NalsuGaesan2(yyyy, mm)
                    Gubun = "1"
                End If

            ElseIf Trim(baseYm) = Microsoft.VisualBasic.Left(endYm, 6) Then
                sDate = baseYm & "01"
                If Trim(itR.Teymd) = "" Then
                    Gubun = "0"
                    eDate = ""
                Else
                    Gubun = itR.Gubun
                    eDate = itR.Teymd
                End If

            Else
                sDate = baseYm & "01"
                eDate = baseYm & NalsuGaesan2(yyyy, mm)
                Gubun = "1"
            End If

            ' nichR is reused in every pass, so it is reset each time before being filled from the
            ' whole-stay record.
            nichR.Initialize()
            nichR.itAuto = oichR.itAuto
            nichR.Chart = oichR.Chart
            nichR.Ibymd = oichR.Ibymd
            nichR.Saup = oichR.Saup
            nichR.Yuhyung = oichR.Yuhyung
            nichR.Etc2 = oichR.Etc2
            nichR.Startymd = sDate
            nichR.Endymd = eDate
            nichR.Kwamok = oichR.Kwamok
            nichR.Gubun = Gubun
            nichR.TeTime = ""
            ' Only a row that ends in discharge carries the discharge time; month-end rows leave
            ' it empty.
            If Trim(nichR.Gubun) = "2" Then
                nichR.TeTime = oichR.TeTime
            End If
            nichR.Jabo = oichR.Jabo
            nichR.Etc4 = oichR.Etc4
            nichR.Etc5 = oichR.Etc5
            nichR.inUser = oichR.inUser
            Call ichTableInsert(nichR)

            ' Steps to the next month, rolling December over to January of the next year. For
            ' example 202312 becomes 202401 before the loop test runs again.
            mm = mm + 1
            If mm > 12 Then
                yyyy = yyyy + 1
                mm = 1
            End If

            baseYm = Format(yyyy, "0000") & Format(mm, "00")
        Loop
    End Sub
End Class
