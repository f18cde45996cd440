' Converts doctor records read from an SQL Server source into the local doctor table, and supplies
' helpers that map source insurance and section codes to type codes, load chart/personal-number
' pairs from an Excel sheet into a brainwj table, and derive 8-digit chart numbers. doctorConv
' reads every source doctor row through msCon, clears the local table only after rows are found,
' builds one doctorRecord per row and inserts it while advancing motherForm's progress bar.
' brainJuminSeek only finds rows that injukFileUpload has stored in brainwj. The chart helpers
' branch on selR.chartToIlyun, choosing between otherChartSeek lookup and positional trimming of
' the source chart.
Option Strict Off
Option Explicit On

Imports pelnodexModCommon

Partial Public Class frmOtherType3
    Inherits DevComponents.DotNetBar.OfficeForm
    '선택환경변수

    Private Sub doctorConv(ByVal msCon As SqlClient.SqlConnection)
        Dim SQL As String
        Dim dTable As DataTable
        Dim Dr As DataRow
        Dim DuzonCode As String, ix As Integer
        Dim tInfo As modOtherStructure.doctorRecord, iRow As Integer, iNumb As Integer
        Dim rsCnt As Integer, sCnt As Integer

        DuzonCode = ""
        tInfo = New modOtherStructure.doctorRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        TableExist(myCon, "", WSREC.DBDir, "doctor", True)

        SQL = " SELECT * FROM " & tblR.dctrTbl & " "
        SQL = SQL & " ORDER BY  dctr_close, dctr_gwam, dctr_key ASC "
        ' The sort on dctr_close, dctr_gwam, dctr_key sets the order in which doctors are inserted
        ' locally.
        dTable = MSSQL_SELECT(msCon, SQL, "")

        ' An empty source exits before the DELETE below, so existing local doctor rows are kept.
        If dTable.Rows.Count < 1 Then
            Call MsgBox("의사정보 자료가 없습니다.!!", MsgBoxStyle.Information, "가 온 시 스 템 (주)")
            dTable = Nothing
            Exit Sub
        End If

        ' Every local doctor row is removed and rebuilt from the source, so the conversion
        ' replaces rather than merges.
        SQL = " DELETE FROM doctor "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)

        rsCnt = dTable.Rows.Count
        sCnt = 0

        For Each Dr In dTable.Rows
            ' DoEvents lets the form repaint the progress bar during a long loop.
            Application.DoEvents()

            sCnt = sCnt + 1
            tInfo.Initialize()

            ' Appending "" turns a DBNull field into an empty string before Trim. The source key
            ' is kept in both Etc6 and Etc10.
            DuzonCode = Trim(Dr.Item("dctr_key") & "")

            tInfo.Code = ""                     '코드
            tInfo.Ymd = "19950101"              '적용연월
            tInfo.Jungji = ""
            tInfo.Name = Trim(Dr.Item("dctr_name") & "")     '성명
            tInfo.Myung = Trim(Dr.Item("dctr_alias") & "")
            If Trim(tInfo.Myung) = "" Then
                tInfo.Myung = tInfo.Name
            End If
            tInfo.Meonheo = Trim(Dr.Item("dctr_lics") & "")
            ' The subject code is forced to two digits, e.g. "7" becomes "07". A blank or
            ' non-numeric value gives "00", which the next check replaces with "23".
            tInfo.Kwamok = Format(Val(Trim(Dr.Item("dctr_gwam") & "")), "00")     'M_의사 과목
            If Val(tInfo.Kwamok) = 0 Then
                tInfo.Kwamok = "23"
            End If
            tInfo.Jinryogye = "2"
            tInfo.Tel = ""
            tInfo.hpTel = ""
            tInfo.Email = ""
            tInfo.Post = ""
            tInfo.Bunji = ""
            tInfo.University = ""
            tInfo.Hakbun = ""
            tInfo.Etc1 = ""
            tInfo.Etc2 = ""
            tInfo.Etc3 = "0"
            tInfo.User = ""
            tInfo.Sign = ""
            tInfo.Etc4 = ""
            tInfo.Etc5 = ""
            tInfo.Etc6 = DuzonCode
            tInfo.skKwamok = "00"
            tInfo.Etc7 = ""
            tInfo.Etc8 = ""
            tInfo.Etc9 = ""
            tInfo.Etc10 = DuzonCode

            ' hosGubun "3" swaps the Saup codes: there 한의사 gets "01" and 의사 "02", otherwise the
            ' reverse. Kwamok is compared as text, so a three-digit value such as "123" sorts
            ' below "80" and is treated as 의사.
            Select Case Trim(selR.hosGubun)       'Doctor
                Case "3"
                    ' The code is the key's numeric value padded to two digits, e.g. "5" gives
                    ' "05"; a non-numeric key gives "00".
                    tInfo.Code = Format(Val(DuzonCode), "00")
                    If Trim(tInfo.Kwamok) >= "80" Then  'M_의사 과목 check
                        tInfo.Saup = "01"
                        tInfo.Jong = "한의사"
                        tInfo.Kind = "3"
                    Else
                        tInfo.Saup = "02"
                        tInfo.Jong = "의사"
                        tInfo.Kind = "1"
                    End If
                Case Else
                    tInfo.Code = Format(Val(DuzonCode), "00")
                    If Trim(tInfo.Kwamok) >= "80" Then  'M_의사 과목 check
                        tInfo.Saup = "02"
                        tInfo.Jong = "한의사"
                        tInfo.Kind = "3"
                    Else
                        tInfo.Saup = "01"
                        tInfo.Jong = "의사"
                        tInfo.Kind = "1"
                    End If
            End Select

            Call doctorTableInsert(tInfo)

            With motherForm.barSub
                ' Percent done, e.g. 3 of 12 rows gives 25. rsCnt is at least 1 here because empty
                ' input exited earlier.
                .Value = CLng(sCnt / rsCnt * 100)
                .Text = .Value & " %"
            End With
        Next

        dTable = Nothing
        Call MsgBox("의사정보 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "가 온 시 스 템 (주)")
    End Sub
    Private Sub wjAlter()
        Dim SQL As String

        ' Any error raised by the ALTER is ignored, so calling this when it cannot apply does not
        ' stop the caller.
        On Error Resume Next

        SQL = " ALTER TABLE wj "
        SQL = SQL & " ADD INDEX wjxray2 ( wj_xray ) "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)

        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Builds an initialized jhRecord holding only the three given values and hands it to
    ''' jhTableInsert.
    ''' </summary>
    Private Sub jhAdd(ByVal Saupkiho As String, ByVal SaupMyung As String, ByVal Yuhyung As String)
        Dim tInfo As modOtherStructure.jhRecord

        tInfo = New modOtherStructure.jhRecord
        tInfo.Initialize()

        tInfo.saupKiho = Saupkiho
        tInfo.saupMyung = SaupMyung
        tInfo.Yuhyung = Yuhyung

        Call jhTableInsert(tInfo)
    End Sub
    ''' <summary>
    ''' hpPhone and Fymd are ByRef outputs. With no matching chart they are left untouched, so the
    ''' caller keeps its earlier values. When a row is found, dashes are stripped, e.g.
    ''' "010-1234-5678" becomes "01012345678".
    ''' </summary>
    Private Sub patient1Seek(ByVal uChart As String, ByRef hpPhone As String, ByRef Fymd As String)
        Dim SQL As String
        Dim dTable As DataTable

        SQL = " SELECT 필드5, 필드10, 필드21 FROM patient1 "
        SQL = SQL & " WHERE 필드1 = '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(uChart & "") & "' "
        dTable = My_SELECT(myCon, SQL, "test")

        If dTable.Rows.Count < 1 Then
            dTable = Nothing
            Exit Sub
        End If

        hpPhone = Replace(Trim(dTable.Rows(0).Item("필드5") & ""), "-", "")
        Fymd = Replace(Trim(dTable.Rows(0).Item("필드10") & ""), "-", "")

        dTable = Nothing
    End Sub
    ''' <summary>
    ''' A bPrt of zero, blank or non-numeric text (all give Val 0) lets tPrt choose the type, with
    ''' Jongbl above 0 turning "04" into "05". Any other bPrt is matched as trimmed text, so "04"
    ''' misses case "4" and yields "06". Gongsang is reset on each call and set to "1" only for
    ''' "61". Saupkiho is written only for "62"/"71" with NotJH, e.g. "62" gives "08" and Saupkiho
    ''' "99".
    ''' </summary>
    Private Function brainYuhyungSeek(ByVal bPrt As String, Optional ByVal NotJH As Boolean = False, Optional ByVal tPrt As String = "", Optional ByRef Jongbl As String = "", Optional ByRef Saupkiho As String = "", Optional ByRef Gongsang As String = "") As Object
        Dim yuhyung As String

        Gongsang = 0
        If Val(bPrt) = "0" Then
            Select Case Trim(tPrt)
                Case "0"
                    If Val(Trim(Jongbl)) > 0 Then
                        yuhyung = "05"
                    Else
                        yuhyung = "04"
                    End If
                Case "1"
                    yuhyung = "08"
                Case "2"
                    yuhyung = "07"
                Case "3"
                    yuhyung = "06"
                Case Else
                    yuhyung = "06"
            End Select
        Else
            Select Case Trim(bPrt)
                Case "1", "4"
                    yuhyung = "04"
                Case "61"
                    yuhyung = "04"
                    Gongsang = "1"
                Case "2"
                    yuhyung = "09"
                Case "5"
                    yuhyung = "05"
                Case "6"
                    yuhyung = "08"
                Case "62"
                    yuhyung = "08"
                    If NotJH = True Then
                        Saupkiho = "99"
                    End If
                Case "7"
                    yuhyung = "07"
                Case "71"
                    yuhyung = "07"
                    If NotJH = True Then
                        Saupkiho = "88"
                    End If
                Case Else
                    yuhyung = "06"
            End Select
        End If

        brainYuhyungSeek = yuhyung
    End Function
    ''' <summary>
    ''' All three ByRef outputs are reset first, so an unmatched Section returns "06" with Jongbl
    ''' "", Gongsang "0" and Huhyu "0". Example: "52" returns "05" with Jongbl "2".
    ''' </summary>
    Private Function friposYuhyungSeek(ByVal Section As String, Optional ByRef Jongbl As String = "", Optional ByRef Gongsang As String = "", Optional ByRef Huhyu As String = "") As String
        Dim yuhyung As String

        Jongbl = ""
        Gongsang = "0"
        Huhyu = "0"
        Select Case Trim(Section)
            Case "12", "13", "19"
                yuhyung = "09"
            Case "21"
                yuhyung = "07"
            Case "31"
                yuhyung = "04"
            Case "35"
                yuhyung = "04"
                Gongsang = "C"
            Case "36"
                yuhyung = "04"
                Gongsang = "E"
            Case "38"
                yuhyung = "04"
                Gongsang = "F"
            Case "41"
                yuhyung = "08"
            Case "42"
                yuhyung = "04"
                Gongsang = "1"
            Case "43"
                yuhyung = "08"
                Huhyu = "9"
            Case "51"
                yuhyung = "05"
                Jongbl = "1"
            Case "52"
                yuhyung = "05"
                Jongbl = "2"
            Case "54"
                yuhyung = "05"
                Jongbl = "4"
            Case "55"
                yuhyung = "05"
                Jongbl = "5"
            Case "56", "58"
                yuhyung = "05"
                Jongbl = "7"
            Case Else
                yuhyung = "06"
        End Select
        friposYuhyungSeek = yuhyung
    End Function
    Private Sub injukTableCreate()
        Dim SQL As String

        On Error Resume Next

        ' Errors are ignored, so when brainwj already exists it is left as is. bchart is the
        ' primary key, one row per chart.
        SQL = " CREATE TABLE brainwj ( "
        SQL = SQL & " bchart VARCHAR(10) NOT NULL, "
        SQL = SQL & " suname VARCHAR(50) NOT NULL, "
        SQL = SQL & " jumin VARCHAR(48) NOT NULL, "
        SQL = SQL & " PRIMARY KEY ( bchart )) "
        SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        Call My_EXECUTE(myCon, SQL, "test")

        On Error GoTo 0
    End Sub
    Private Sub injukFileUpload()
        Dim fName As String
        Dim i As Integer
        Dim bChart As String, suName As String, Jumin As String
        Dim SQL As String, iRow As Integer

        fName = ""

        ' The dialog result is not checked. A cancelled or empty choice is caught by the
        ' File.Exists test below.
        With fdlgConv
            .ShowDialog()
            fName = .FileName
        End With

        If Not System.IO.File.Exists(fName) Then
            Call Msg("인적사항 엑셀파일을 선택하세요.!!", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        Call sprExcel.OpenExcel(fName)

        Call injukTableCreate()

        With sprExcel.Sheets(0)
            ' Rows run from 0 to the last row holding data. Any row with a blank chart or blank
            ' personal number is skipped.
            iRow = .GetLastNonEmptyRow(FarPoint.Win.Spread.NonEmptyItemFlag.Data)
            For i = 0 To iRow
                bChart = .Cells(i, 0).Text
                If Trim(bChart) = "" Then Continue For
                suName = .Cells(i, 1).Text
                Jumin = Replace(.Cells(i, 2).Text, "-", "")
                If Trim(Jumin) = "" Then Continue For

                ' Numeric charts are reduced to their value, e.g. "00123" is stored as "123".
                ' brainJuminSeek applies the same reduction, so its lookups match.
                If IsNumeric(bChart) = True Then
                    bChart = Val(bChart)
                End If

                ' REPLACE INTO overwrites an earlier row with the same bchart, so the last sheet
                ' row for a chart wins.
                SQL = " REPLACE INTO brainwj "
                SQL = SQL & " VALUES ( "
                SQL = SQL & " '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(bChart & "") & "', "
                SQL = SQL & " '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(suName & "") & "', "
                ' The dash-free personal number is stored through Encryptsql, so the column holds
                ' the encrypted form.
                SQL = SQL & Encryptsql(Jumin) & " ) "
                Call My_EXECUTE(myCon, SQL, "test")
            Next
        End With
    End Sub
    ''' <summary>
    ''' Looks up the chart through brainChartSeek. When chartToIlyun is set and nothing is found, it
    ''' falls back to maxChartSeek(""). The result is padded to 8 digits, and a blank lookup becomes
    ''' "00000000".
    ''' </summary>
    Private Function brainChartMake(ByVal bChart As String) As String
        Dim rtnStr As String, newChart As String
        Dim maxL As String

        newChart = brainChartSeek(bChart)

        If selR.chartToIlyun = True AndAlso Trim(newChart) = "" Then
            maxL = maxChartSeek("")
            newChart = maxL
        End If

        rtnStr = Format(Val(newChart), "00000000")

        brainChartMake = rtnStr
    End Function
    Private Function brainChartSeek(ByVal bChart As String) As String
        Dim rtnStr As String
        Dim orgStr As String
        Dim orgLen As Long

        If selR.chartToIlyun = True Then
            rtnStr = otherChartSeek(bChart, 0, True)
        Else
            orgStr = bChart
            orgLen = Len(orgStr)
            ' Only charts longer than 8 characters are trimmed. With a dash at position 3, the
            ' 2-char prefix is joined to the last 6 characters padded, e.g. "12-0001234" becomes
            ' "12001234". Otherwise the last 8 characters are kept, e.g. "1234567890" becomes
            ' "34567890".
            If orgLen > 8 Then
                If Mid(bChart, 3, 1) = "-" Then
                    orgStr = Microsoft.VisualBasic.Left(bChart, 2) & Format(Microsoft.VisualBasic.Right(bChart, 6), "000000")
                Else
                    orgStr = Mid(bChart, orgLen - 8 + 1, 8)
                End If
            End If

            rtnStr = Format(Val(orgStr), "00000000")
        End If

        brainChartSeek = rtnStr
    End Function
    Private Function brainJuminSeek(ByVal bChart As String) As String
        Dim chart As String
        Dim SQL As String
        Dim dTable As DataTable

        chart = bChart
        If IsNumeric(chart) = True Then
            chart = Val(bChart)
        End If

        ' Decryptsql builds the select expression for the jumin column. The value read is then
        ' passed through DecryptValue with WSREC.Setup237, and a chart with no row returns "".
        SQL = " SELECT " & Decryptsql("jumin", "jumin") & " FROM test.brainwj "
        SQL = SQL & " WHERE bchart = '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(chart & "") & "' "
        dTable = My_SELECT(myCon, SQL, "test")

        If dTable.Rows.Count < 1 Then
            brainJuminSeek = ""
        Else
            brainJuminSeek = DecryptValue(Trim(dTable.Rows(0).Item("Jumin") & ""), WSREC.Setup237)
        End If

        dTable = Nothing
    End Function
    Private Function brainPartSeek(ByVal msCon As SqlClient.SqlConnection, ByVal bSaupkiho As String) As String
        Dim SQL As String
        Dim dTable As DataTable

        SQL = " SELECT orgm_part FROM " & tblR.orgmTbl & " "
        ' Single quotes are doubled for the SQL Server literal. An unknown organization key
        ' returns "9".
        SQL = SQL & " WHERE orgm_key = '" & Replace(bSaupkiho & "", "'", "''") & "' "
        dTable = MSSQL_SELECT(msCon, SQL, "")

        If dTable.Rows.Count < 1 Then
            brainPartSeek = "9"
        Else
            brainPartSeek = Trim(dTable.Rows(0).Item("orgm_part") & "")
        End If

        dTable = Nothing
    End Function
End Class
