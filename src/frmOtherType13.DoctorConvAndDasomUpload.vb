Imports pelnodexModCommon.modCommon
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure
Imports MySql.Data.MySqlClient
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.IO

Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Reads rows with ugb = 1 from the source UserList table in uid order, maps each one onto a
    ''' doctorRecord and writes it with doctorTableInsert, moving motherForm's sub progress bar as
    ''' it goes.
    ''' </summary>
    Private Sub doctorConv(msCon As SqlClient.SqlConnection)
        Dim MSDt As DataTable
        Dim MSQuery As String
        ' One record object is reused for every row and reset by Initialize at the top of each
        ' pass, so no value carries over from the previous doctor.
        Dim nixDoctor As New doctorRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' The doctor table is checked in the target database before the source is read, so it is
        ' in place by the time doctorTableInsert runs.
        Call TableExist(myCon, "", WSREC.DBDir, "doctor", True)
        MSQuery = " SELECT * FROM UserList "
        MSQuery += " WHERE ugb = 1 "
        MSQuery += " ORDER BY uid ASC "
        MSDt = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, MSQuery, "")
        ' With no matching rows, the method shows a message and returns without inserting
        ' anything.
        If MSDt.Rows.Count < 1 Then
            MsgBox("의사정보 자료가 없습니다.!!", MsgBoxStyle.Information, "예 제 시 스 템")
            MSDt = Nothing
            Exit Sub
        End If

        Dim myTotal As Integer = MSDt.Rows.Count
        Dim nowCount As Integer = 0
        For Each MyRow As DataRow In MSDt.Rows
            ' DoEvents lets the form repaint the progress bar and labels while the loop runs on
            ' the UI thread.
            System.Windows.Forms.Application.DoEvents()
            nowCount += 1

            nixDoctor.Initialize()
            ' A numeric uid is padded to at least two digits, e.g. 5 becomes "05", while 123 stays
            ' "123".
            nixDoctor.Code = Format(MyRow.Item("uid"), "00")
            nixDoctor.Ymd = "20000101"
            nixDoctor.Jungji = Trim(MyRow.Item("outdate") & "")

            ' This is a string comparison, which orders 8-digit yyyyMMdd values by date. Any
            ' outdate of "20991231" or later, e.g. "99991231", is treated as having no stop date
            ' and is cleared.
            If Trim(nixDoctor.Jungji) >= "20991231" Then
                nixDoctor.Jungji = ""
            End If

            nixDoctor.Name = Trim(MyRow.Item("uname") & "")
            nixDoctor.Myung = nixDoctor.Name
            nixDoctor.Meonheo = Trim(MyRow.Item("ulic") & "")
            nixDoctor.Kwamok = Trim(MyRow.Item("ukwa") & "")
            ' A subject code of "0" is stored as "12".
            If Trim(nixDoctor.Kwamok) = "0" Then nixDoctor.Kwamok = "12"
            nixDoctor.Jinryogye = "2"
            nixDoctor.Tel = ""
            nixDoctor.hpTel = ""
            nixDoctor.Email = ""
            nixDoctor.Post = ""
            nixDoctor.Bunji = ""
            nixDoctor.University = ""
            nixDoctor.Hakbun = ""
            nixDoctor.Etc1 = ""
            nixDoctor.Etc2 = Trim(MyRow.Item("ujumin") & "")
            ' Only the first 7 characters are kept, followed by six zeros, e.g. "1234567890123"
            ' becomes "1234567000000". A blank value stays blank.
            If Trim(nixDoctor.Etc2) <> "" Then
                nixDoctor.Etc2 = Strings.Left(nixDoctor.Etc2, 7) & "000000"
            End If
            nixDoctor.Etc3 = "0"
            nixDoctor.User = ""
            nixDoctor.Sign = ""
            nixDoctor.Etc4 = Trim(MyRow.Item("uspeclic") & "")
            nixDoctor.Etc5 = ""
            nixDoctor.Etc6 = ""
            nixDoctor.skKwamok = "00"
            nixDoctor.Etc7 = ""
            nixDoctor.Etc8 = ""
            nixDoctor.Etc9 = ""
            nixDoctor.Etc10 = ""

            ' hosGubun "3" swaps the Saup values the two doctor kinds get elsewhere. The Kwamok
            ' test is a string comparison, e.g. "81" and "9" count as 80 or above but "100" does
            ' not. So Kwamok "81" under hosGubun "3" gives Saup "01" and Kind "3".
            Select Case Trim(selR.hosGubun)
                Case "3"
                    If Trim(nixDoctor.Kwamok) >= "80" Then
                        nixDoctor.Saup = "01"
                        nixDoctor.Jong = "한의사"
                        nixDoctor.Kind = "3"
                    Else
                        nixDoctor.Saup = "02"
                        nixDoctor.Jong = "의사"
                        nixDoctor.Kind = "1"
                    End If
                Case Else
                    If Trim(nixDoctor.Kwamok) >= "80" Then
                        nixDoctor.Saup = "02"
                        nixDoctor.Jong = "한의사"
                        nixDoctor.Kind = "3"
                    Else
                        nixDoctor.Saup = "01"
                        nixDoctor.Jong = "의사"
                        nixDoctor.Kind = "1"
                    End If
            End Select

            doctorTableInsert(nixDoctor)
            With motherForm.barSub
                ' CLng uses banker's rounding, e.g. 1 of 3 gives 33.33 and shows 33, and the last
                ' row always gives 100.
                .Value = CLng(nowCount / myTotal * 100)
                .Text = .Value & " %"
            End With
        Next

        MSDt = Nothing
        MsgBox("의사정보 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "예 제 시 스 템")
    End Sub

    ''' <summary>
    ''' Creates the two staging tables that the upload routines fill and injukConv and itConv read,
    ''' both in the "test" database.
    ''' </summary>
    Public Sub dasomTableCreate()
        ' 다솜입력 관련 테이블 생성...
        On Error Resume Next
        Dim nowQuery As String

        ' di_chart is the only key, so each chart has at most one row, and REPLACE INTO overwrites
        ' it. di_chamgo is the only column that accepts NULL.
        nowQuery = " CREATE TABLE dasominjuk ( "
        nowQuery += " di_chart VARCHAR(10) NOT NULL, "
        nowQuery += " di_suname VARCHAR(50) NOT NULL, "
        nowQuery += " di_jumin VARCHAR(48) NOT NULL, "
        nowQuery += " di_piboname VARCHAR(50) NOT NULL, "
        nowQuery += " di_yuhyung VARCHAR(50) NOT NULL, "
        nowQuery += " di_fymd VARCHAR(10) NOT NULL, "
        nowQuery += " di_lymd VARCHAR(10) NOT NULL, "
        nowQuery += " di_tel VARCHAR(20) NOT NULL, "
        nowQuery += " di_hptel VARCHAR(20) NOT NULL, "
        nowQuery += " di_juso VARCHAR(255) NOT NULL, "
        nowQuery += " di_email VARCHAR(100) NOT NULL, "
        nowQuery += " di_chamgo TEXT, "
        nowQuery += " PRIMARY KEY ( di_chart )) "
        ' Aria with Transactional=0 is a MariaDB storage setting, so these tables are not
        ' transactional.
        nowQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, nowQuery, "test")

        ' The key is chart plus admission date, so a patient can have several stays but only one
        ' per admission date.
        nowQuery = " CREATE TABLE dasomibwon ( "
        nowQuery += " di_chart VARCHAR(10) NOT NULL, "
        nowQuery += " di_suname VARCHAR(50) NOT NULL, "
        nowQuery += " di_jumin VARCHAR(48) NOT NULL, "
        nowQuery += " di_yuhyung VARCHAR(50) NOT NULL, "
        nowQuery += " di_ibymd VARCHAR(10) NOT NULL, "
        nowQuery += " di_teymd VARCHAR(10) NOT NULL, "
        nowQuery += " di_kwamyung VARCHAR(255) NOT NULL, "
        nowQuery += " di_memo TEXT, "
        nowQuery += " di_saupkiho VARCHAR(20) NOT NULL, "
        nowQuery += " PRIMARY KEY ( di_chart, di_ibymd )) "
        nowQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, nowQuery, "test")
        ' Restores normal error handling so later errors in the caller are raised again.
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Loads a comma-separated text export in the ks_c_5601-1987 encoding, one patient per line,
    ''' and writes each row with a chart number into dasominjuk.
    ''' </summary>
    Private Sub injukFileUpload()
        Dim nowFile As String = ""
        Dim nowTotal As Integer = 0
        Dim nowCount As Integer = 0

        Dim nixDasom As New dasomInjukRecord
        Dim nixData As String
        Dim nixLine() As String
        Dim nixItem() As String

        Dim nixD As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        With fdlgConv
            If .ShowDialog() = DialogResult.OK Then nowFile = .FileName
        End With

        ' Cancelling the dialog leaves nowFile empty, which fails File.Exists and ends with the
        ' message.
        If File.Exists(nowFile) = False Then
            Msg("인적사항 엑셀파일을 선택하세요.!!", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        sprExcel.OpenExcel(nowFile)
        dasomTableCreate()

        Dim sr As New IO.StreamReader(nowFile, System.Text.Encoding.GetEncoding("ks_c_5601-1987"))
        nixData = sr.ReadToEnd()
        sr.Close()

        ' An empty or whitespace-only file returns silently, with no completion message.
        If Trim(nixData) = "" Then Exit Sub
        ' Lines are split on CRLF only, so a file that uses bare LF line endings reads as a single
        ' line.
        nixLine = Split(nixData, vbCrLf)

        nowCount = 0
        nowTotal = nixLine.Count
        For rCount As Integer = 0 To nowTotal - 1
            System.Windows.Forms.Application.DoEvents()
            nixD = nixLine(rCount)
            If Trim(nixD) <> "" Then
                nowCount += 1

                nixItem = Split(nixD, ",")
                ' Short rows are extended to 12 elements so indexes 0 to 11 below always exist.
                ' Longer rows keep their extra fields, which are ignored.
                If UBound(nixItem) < 11 Then ReDim Preserve nixItem(11)
                For pCount = 0 To UBound(nixItem)
                    nixItem(pCount) = Trim(getStr2(nixItem(pCount), 0))
                Next pCount

                ' The header row is recognised by its first cell text and skipped.
                If Trim(nixItem(0)) <> "차트번호" Then
                    nixDasom.Initialize()

                    nixDasom.Chart = Trim(nixItem(0))
                    If Trim(nixDasom.Chart) <> "" Then
                        ' All spaces are removed from names, e.g. "A B" becomes "AB". These fields
                        ' are escaped with SqlStr here, so dasomInjukTableInsert places them as
                        ' they are.
                        nixDasom.Suname = SqlStr(Replace(Trim(nixItem(1)), " ", ""), 0)
                        nixDasom.Jumin = Replace(nixItem(2), "-", "")
                        nixDasom.piboName = SqlStr(Replace(Trim(nixItem(3)), " ", ""), 0)
                        nixDasom.Yuhyung = Trim(nixItem(4))
                        ' Dots are removed, so a dotted year.month.day value becomes eight digits.
                        nixDasom.Fymd = Replace(nixItem(5), ".", "")
                        nixDasom.Lymd = Replace(nixItem(6), ".", "")
                        nixDasom.Tel = SqlStr(Trim(nixItem(7)), 0)
                        nixDasom.hpTel = SqlStr(Trim(nixItem(8)), 0)
                        nixDasom.Juso = SqlStr(Trim(nixItem(9)), 0)
                        nixDasom.Email = SqlStr(Trim(nixItem(10)), 0)
                        nixDasom.Chamgo = SqlStr(Trim(nixItem(11)), 0)

                        dasomInjukTableInsert(nixDasom)
                    End If
                End If
            End If

            With motherForm.barSub
                ' Blank lines are not counted but the divisor is the line count plus one, so the
                ' bar ends below 100, e.g. 9 non-blank lines give 9/10*100 = 90.
                .Value = CLng(nowCount / (nowTotal + 1) * 100)
                .Text = .Value & " %"
            End With
        Next rCount

        MsgBox("인적사항파일 업로드가 완료되었습니다.!!", MsgBoxStyle.Information, "예 제 시 스 템")
    End Sub

    Private Sub dasomInjukTableInsert(diR As dasomInjukRecord)
        Dim nowQuery As String = ""

        nowQuery = " REPLACE INTO dasominjuk "
        nowQuery += " ( di_chart, di_suname, di_jumin, di_piboname, di_yuhyung, di_fymd, di_lymd, di_tel, di_hptel, di_juso, di_email, di_chamgo ) "
        nowQuery += " VALUES ( "
        ' Chart, Jumin, Yuhyung and the dates are escaped here. The other text fields arrive
        ' already escaped by injukFileUpload.
        nowQuery += " '" & SqlStr(diR.Chart, 0) & "', '" & diR.Suname & "', '" & SqlStr(diR.Jumin, 0) & "', '" & diR.piboName & "', '" & SqlStr(diR.Yuhyung, 0) & "', '" & SqlStr(diR.Fymd, 0) & "', '" & SqlStr(diR.Lymd, 0) & "', "
        nowQuery += " '" & diR.Tel & "', '" & diR.hpTel & "', '" & diR.Juso & "', '" & diR.Email & "', '" & diR.Chamgo & "' ) "
        My_EXECUTE(myCon, nowQuery, "test")
    End Sub

    ''' <summary>
    ''' Reads the first sheet of a spreadsheet through sprExcel and writes each row with a chart
    ''' number into dasomibwon, then passes the chart, name and resident number to
    ''' otherChartTableInsert.
    ''' </summary>
    Private Sub ibwonFileUpload()
        Dim nowFile As String = ""
        Dim nowTotal As Integer = 0
        Dim Ridx As Integer = 0
        Dim nowCount As Integer = 0
        Dim nixSprd As SheetView

        Dim nixDasom As New dasomIbwonRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        With fdlgConv
            If .ShowDialog() = DialogResult.OK Then nowFile = .FileName
        End With

        If File.Exists(nowFile) = False Then
            Msg("인적사항 엑셀파일을 선택하세요.!!", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        sprExcel.OpenExcel(nowFile)
        dasomTableCreate()
        injukTableCreate()

        nowTotal = 0
        nixSprd = sprExcel.Sheets(0)
        nowTotal = nixSprd.GetLastNonEmptyRow(NonEmptyItemFlag.Data)
        ' The loop starts at row 1, so row 0 is never read. Columns 1 to 9 are read and column 0
        ' is not.
        For Ridx = 1 To nowTotal
            nowCount += 1
            nixDasom.Initialize()

            nixDasom.Chart = Trim(nixSprd.Cells(Ridx, 1).Value)
            If Trim(nixDasom.Chart) <> "" Then
                nixDasom.Suname = SqlStr(Trim(nixSprd.Cells(Ridx, 2).Value), 0)
                nixDasom.Jumin = Replace(nixSprd.Cells(Ridx, 3).Value, "-", "")
                nixDasom.Yuhyung = Trim(nixSprd.Cells(Ridx, 4).Value)
                nixDasom.Ibymd = Replace(nixSprd.Cells(Ridx, 5).Value, ".", "")
                nixDasom.Teymd = Replace(nixSprd.Cells(Ridx, 6).Value, ".", "")
                nixDasom.kwaMyung = SqlStr(Trim(nixSprd.Cells(Ridx, 7).Value), 0)
                ' Memo takes the cell's displayed Text, while the other fields take the raw Value.
                nixDasom.Memo = SqlStr(Trim(nixSprd.Cells(Ridx, 8).Text), 0)
                nixDasom.saupKiho = SqlStr(Trim(nixSprd.Cells(Ridx, 9).Value), 0)

                dasomIbwonTableInsert(nixDasom)
                otherChartTableInsert(nixDasom.Chart, nixDasom.Suname, nixDasom.Jumin)
            End If

            With motherForm.barSub
                ' Every row counts, including ones skipped for a blank chart, and the divisor is
                ' nowTotal + 1, e.g. nowTotal 4 ends at 4/5*100 = 80.
                .Value = CLng(nowCount / (nowTotal + 1) * 100)
                .Text = .Value & " %"
            End With
        Next Ridx

        nixSprd = Nothing
        MsgBox("인적사항파일 업로드가 완료되었습니다.!!", MsgBoxStyle.Information, "예 제 시 스 템")
    End Sub

    Private Sub dasomIbwonTableInsert(diR As dasomIbwonRecord)
        Dim nowQuery As String = ""

        nowQuery = " REPLACE INTO dasomibwon "
        nowQuery += " ( di_chart, di_suname, di_jumin, di_yuhyung, di_ibymd, di_teymd, di_kwamyung, di_memo, di_saupkiho ) "
        nowQuery += " VALUES ( "
        ' The resident number goes through Encryptsql and is placed without quotes, as its own SQL
        ' expression.
        nowQuery += " '" & SqlStr(diR.Chart, 0) & "', '" & diR.Suname & "', " & Encryptsql(diR.Jumin) & ", '" & SqlStr(diR.Yuhyung, 0) & "', '" & SqlStr(diR.Ibymd, 0) & "', '" & SqlStr(diR.Teymd, 0) & "', "
        nowQuery += " '" & diR.kwaMyung & "', '" & diR.Memo & "', '" & diR.saupKiho & "' ) "
        My_EXECUTE(myCon, nowQuery, "test")
    End Sub

    ''' <summary>
    ''' Finds the converted patient whose wj_xray holds the source chart number, the value injukConv
    ''' stores in Xray. If a match exists, it returns the first row's wj_chart and sets wjAuto.
    ''' Otherwise it returns maxChartSeek("") and leaves wjAuto unchanged.
    ''' </summary>
    Private Function dasomChartSeek(nixChart As String, Optional ByRef wjAuto As Double = 0) As String
        Dim nowQuery As String
        Dim nowDt As DataTable

        nowQuery = " SELECT wj_auto, wj_chart FROM wj "
        nowQuery += " WHERE wj_xray = '" & SqlStr(nixChart, 0) & "' "
        nowDt = My_SELECT(myCon, nowQuery, WSREC.DBDir)

        If nowDt.Rows.Count < 1 Then
            dasomChartSeek = maxChartSeek("")
        Else
            wjAuto = nowDt.Rows(0).Item("wj_auto")
            dasomChartSeek = Trim(nowDt.Rows(0).Item("wj_chart") & "")
        End If

        nowDt.Dispose()
        nowDt = Nothing
    End Function


    ''' <summary>
    ''' Codes "0" to "3" map to the next digit up, and anything else, blank included, maps to "5".
    ''' </summary>
    Private Function nixRelationSeek(nixKwange As String) As String
        Select Case Trim(nixKwange)
            Case "0"
                nixRelationSeek = "1"
            Case "1"
                nixRelationSeek = "2"
            Case "2"
                nixRelationSeek = "3"
            Case "3"
                nixRelationSeek = "4"
            Case Else
                nixRelationSeek = "5"
        End Select
    End Function

    ''' <summary>
    ''' Classifies by the first two characters of the type text. The ByRef outputs are assigned only
    ''' in some branches, so in the others they keep the caller's values.
    ''' </summary>
    Private Function dasomYuhyungSeek(dasomYuhyung As String, Optional ByRef saupKiho As String = "", Optional ByRef Jongbl As String = "", Optional ByRef Gongsang As String = "") As String
        Select Case Strings.Left(dasomYuhyung, 2)
            Case "국민"
                dasomYuhyungSeek = "04"
            Case "의료"
                If InStr(dasomYuhyung, "1종") > 0 Then
                    Jongbl = "1"
                ElseIf InStr(dasomYuhyung, "2종장애") > 0 Then
                    Jongbl = "7"
                ElseIf InStr(dasomYuhyung, "2종") > 0 Then
                    Jongbl = "2"
                ElseIf InStr(dasomYuhyung, "행려") > 0 Then
                    Jongbl = "4"
                Else
                    Jongbl = "1"
                End If
                dasomYuhyungSeek = "05"
            Case "일반"
                saupKiho = "1"
                dasomYuhyungSeek = "06"
            Case "자보"
                dasomYuhyungSeek = "07"
            Case "산재"
                dasomYuhyungSeek = "08"
            Case Else
                ' The three-character prefix is checked only when no two-character prefix matched.
                Dim nixGubun As String = Strings.Left(dasomYuhyung, 3)
                Select Case nixGubun
                    Case "차상위"
                        ' If none of the substrings is present, Gongsang keeps its incoming value,
                        ' but the result is still "04".
                        If InStr(dasomYuhyung, "1종") > 0 Then
                            Gongsang = "C"
                        ElseIf InStr(dasomYuhyung, "2종장애") > 0 Then
                            Gongsang = "F"
                        ElseIf InStr(dasomYuhyung, "2종") > 0 Then
                            Gongsang = "E"
                        End If
                        dasomYuhyungSeek = "04"
                    Case Else
                        saupKiho = "1"
                        dasomYuhyungSeek = "06"
                End Select
        End Select
    End Function


    ''' <summary>
    ''' Adds an index on wj_xray so the lookups in dasomChartSeek do not scan the whole table. If an
    ''' error is raised, for example because the index already exists, it is ignored.
    ''' </summary>
    Private Sub wjIndexAdd()
        On Error Resume Next
        Dim nowQuery As String

        nowQuery = " ALTER TABLE wj "
        nowQuery += " ADD INDEX wjconvindex ( wj_xray ) "
        My_EXECUTE(myCon, nowQuery, WSREC.DBDir)
        On Error GoTo 0
    End Sub
End Class
