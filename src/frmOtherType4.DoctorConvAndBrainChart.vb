' Converts data from another system and provides lookup helpers for that conversion. doctorConv
' copies doctor rows from the MSSQL table wdctr into the local doctor table. injukFileUpload loads
' chart number, name and resident number from a spreadsheet into brainwj, and brainJuminSeek later
' reads those rows back by chart number. The remaining functions map exam-type codes, normalise
' chart numbers and look up part codes. All of them share the selR settings and report progress
' through motherForm.barSub.
Imports System.Data.SqlClient
Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

    '
    Private Sub doctorConv(ByVal msCon As System.Data.SqlClient.SqlConnection)
        Dim myDt As DataTable

        Dim myStr As String
        Dim oldCode As String = ""
        ' One record is reused for every row, so Initialize and the explicit assignments below
        ' must reset each field before each insert.
        Dim drR As New doctorRecord
        '
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' This runs before the DELETE so that the doctor table can be cleared and refilled.
        TableExist(myCon, "", WSREC.DBDir, "doctor", True)

        myStr = " SELECT * FROM wdctr "
        ' Rows are inserted in this order: closed flag, then department, then key.
        myStr += " ORDER BY  dctr_close, dctr_gwam, dctr_key ASC "
        myDt = MSSQL_SELECT(msCon, myStr, "")
        ' With no source rows the method exits before the DELETE, so the existing doctor rows are
        ' kept.
        If myDt.Rows.Count < 1 Then
            MsgBox("의사정보 자료가 없습니다.!!",
                    MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "샘 플 시 스 템 (주)")
            myDt = Nothing
            Exit Sub
        End If
        '
        myStr = " DELETE FROM doctor "
        ' The whole doctor table is replaced rather than merged, so the local rows come only from
        ' wdctr.
        My_EXECUTE(myCon, myStr, WSREC.DBDir)
        Dim totalCnt As Integer = myDt.Rows.Count
        Dim nowCnt As Integer = 0
        '
        For Each Row As DataRow In myDt.Rows
            Application.DoEvents()
            nowCnt += 1
            drR.Initialize()
            ' The source key is kept in both Etc6 and Etc10 and is also the base for the new Code.
            oldCode = Trim(Row("dctr_key") & "")
            drR.Code = ""
            drR.Ymd = "19950101"
            drR.Jungji = ""
            drR.Name = Trim(Row("dctr_name") & "")
            drR.Myung = Trim(Row("dctr_alias") & "")
            If Trim(drR.Myung) = "" Then drR.Myung = drR.Name
            drR.Meonheo = Trim(Row("dctr_lics") & "")
            drR.Kwamok = Format(Val(Trim(Row("dctr_gwam") & "")), "00")
            If Val(drR.Kwamok) = 0 Then drR.Kwamok = "23"
            drR.Jinryogye = "2"
            drR.Tel = ""
            drR.hpTel = ""
            drR.Email = ""
            drR.Post = ""
            drR.Bunji = ""
            drR.University = ""
            drR.Hakbun = ""
            drR.Etc1 = ""
            drR.Etc2 = ""
            drR.Etc3 = "0"
            drR.User = ""
            drR.Sign = ""
            drR.Etc4 = ""
            drR.Etc5 = ""
            drR.Etc6 = oldCode
            drR.skKwamok = "00"
            drR.Etc7 = ""
            drR.Etc8 = ""
            drR.Etc9 = ""
            drR.Etc10 = oldCode
            '
            Select Case Trim(selR.hosGubun)
                ' For hosGubun "3" the Saup codes are swapped: here 한의사 get "01" and 의사 get "02",
                ' the reverse of Case Else.
                Case "3" '강남
                    ' Code is the numeric key padded to two digits, so "7" becomes "07" and "12"
                    ' stays "12".
                    drR.Code = Format(Val(oldCode), "00")
                    ' Because Kwamok is padded, two-digit codes compare as numbers: "85" is at or
                    ' above "80" and "23" is below it.
                    If Trim(drR.Kwamok) >= "80" Then
                        drR.Saup = "01"
                        drR.Jong = "한의사"
                        drR.Kind = "3"
                    Else
                        drR.Saup = "02"
                        drR.Jong = "의사"
                        drR.Kind = "1"
                    End If
                Case Else
                    drR.Code = Format(Val(oldCode), "00")
                    If Trim(drR.Kwamok) >= "80" Then
                        drR.Saup = "02"
                        drR.Jong = "한의사"
                        drR.Kind = "3"
                    Else
                        drR.Saup = "01"
                        drR.Jong = "의사"
                        drR.Kind = "1"
                    End If
            End Select
            '
            doctorTableInsert(drR)
            '
            With motherForm.barSub
                ' For example, row 3 of 8 gives 37.5, which CLng rounds to 38.
                .Value = CLng(nowCnt / totalCnt * 100)
                .Text = .Value & " %"
            End With
        Next
        myDt = Nothing
        '
        MsgBox("의사정보 변환이 완료되었습니다.!!",
            MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "샘 플 시 스 템 (주)")

    End Sub

    Private Sub wjAlter()
        'WJ 테이블 차트번호 INDEX 추가 (iCenter 주민번호 변환)
        On Error Resume Next

        Dim myStr As String

        myStr = " ALTER TABLE wj "
        myStr += " ADD INDEX wjxray2 ( wj_xray ) "
        ' On Error Resume Next means a failure, such as an index that already exists, is ignored,
        ' so the method can run on every conversion.
        My_EXECUTE(myCon, myStr, WSREC.DBDir)

        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Builds a fresh jhRecord from the three given values and inserts it.
    ''' </summary>
    Private Sub jhAdd(Saupkiho As String, SaupMyung As String, Yuhyung As String)
        '
        Dim jhR As New jhRecord
        jhR.Initialize()
        jhR.saupKiho = Saupkiho
        jhR.saupMyung = SaupMyung
        jhR.Yuhyung = Yuhyung
        '
        jhTableInsert(jhR)
        '
    End Sub
    ''' <summary>
    ''' Maps an exam code to a type code. When bPrt is numerically 0, tPrt and Jongbl decide the
    ''' result; otherwise bPrt alone decides it. For example, bPrt "62" with NotJH True returns "08"
    ''' and sets Saupkiho to "99".
    ''' </summary>
    Private Function brainYuhyungSeek(bPrt As String, Optional NotJH As Boolean = False,
                            Optional tPrt As String = "", Optional ByRef Jongbl As String = "",
                            Optional ByRef Saupkiho As String = "", Optional ByRef Gongsang As String = "") As Object
        '2015.12.11 유형 변환 (강남)
        '
        Dim myStr As String
        ' Gongsang is ByRef and is reset on every call, so it reads "1" only after bPrt "61".
        Gongsang = 0
        ' A blank or non-numeric bPrt has Val 0 and takes this branch.
        If Val(bPrt) = "0" Then
            Select Case Trim(tPrt)
                Case "0"  '검진이외
                    '0: 일반건강검진 01: 영유아건강검진 02: 건강보험공단 
                    '03: 근로자특수건강검진 04: 보험사건강검진 05: 건강보험 
                    '06: 근로복지공단 07: 국가검진 08: 단체건강검진 
                    '09: 학생건강검진 10: 반일건강검진 11: 개인건강검진
                    If Val(Trim(Jongbl)) > 0 Then
                        ' Any positive Jongbl turns a non-exam row into "05"; otherwise it becomes
                        ' "04".
                        myStr = "05" '종합건강검진
                    Else
                        myStr = "04" '1차일반건강검진
                    End If
                Case "1"  '암
                    myStr = "08"
                Case "2"  '입시
                    myStr = "07"
                Case "3"  '방사능
                    myStr = "06"
                Case Else  '기타
                    myStr = "06"  '기타
            End Select
        Else
            Select Case Trim(bPrt)
                Case "1", "4" '1차일반건강검진(1), 1차일반건강검진(사업장부분부담공단400)
                    myStr = "04"
                Case "61" '1차종합(직업병검진)
                    myStr = "04"
                    Gongsang = "1"
                Case "2" '학생건강검진
                    myStr = "09"
                Case "5" '종합건강검진
                    myStr = "05"
                Case "6" '건강보험공단일반건강검진
                    myStr = "08"
                Case "62" '암검진
                    myStr = "08"
                    If NotJH = True Then
                        Saupkiho = "99"
                    End If
                Case "7" '입시건강검진
                    myStr = "07"
                Case "71" '직업병건강검진
                    myStr = "07"
                    If NotJH = True Then
                        Saupkiho = "88"
                    End If
                Case Else
                    myStr = "06" '기타건강검진 및 청구용
            End Select
        End If
        brainYuhyungSeek = myStr
    End Function
    ''' <summary>
    ''' On Error Resume Next lets CREATE fail silently when brainwj already exists, so rows from
    ''' earlier uploads stay until they are replaced.
    ''' </summary>
    Private Sub injukTableCreate()
        'brainwj 테이블 생성
        On Error Resume Next

        Dim myStr As String

        myStr = " CREATE TABLE brainwj ( "
        myStr += " bchart VARCHAR(10) NOT NULL, "
        myStr += " suname VARCHAR(50) NOT NULL, "
        myStr += " jumin VARCHAR(48) NOT NULL, "
        myStr += " PRIMARY KEY ( bchart )) "
        ' These are MariaDB Aria table options; the table is created non-transactional.
        myStr += " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, myStr, "test")

        On Error GoTo 0
    End Sub
    '
    Private Sub injukFileUpload()
        Dim xlsName As String = ""
        Dim jCnt As Integer = 0
        Dim totalCnt As Integer = 0
        Dim nowInt As Integer = 0
        Dim chart As String = ""
        Dim suname As String = ""
        Dim jumin As String = ""
        Dim myStr As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        With fdlgConv
            .ShowDialog()
            xlsName = .FileName
        End With

        ' The upload only continues when the chosen path exists on disk.
        If Not System.IO.File.Exists(xlsName) Then
            Msg("인적사항 엑셀파일을 선택하세요.!!", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        sprExcel.OpenExcel(xlsName)

        '테이블 생성
        Call injukTableCreate()

        jCnt = 0
        With sprExcel.Sheets(0)
            ' GetLastNonEmptyRow gives the index of the last data row, and the loop includes it,
            ' so it covers totalCnt + 1 rows.
            totalCnt = .GetLastNonEmptyRow(FarPoint.Win.Spread.NonEmptyItemFlag.Data)
            For nowInt = 0 To totalCnt
                jCnt += 1
                chart = .Cells(nowInt, 0).Text
                ' Blank chart cells and the header text "차트번호" are skipped.
                If Trim(chart) = "" Or Trim(chart) = "차트번호" Then Continue For
                suname = .Cells(nowInt, 1).Text
                ' Hyphens are stripped so the resident number is stored as digits only.
                jumin = Replace(.Cells(nowInt, 2).Text, "-", "")
                If Trim(jumin) = "" Then Continue For
                '
                If IsNumeric(chart) Then chart = Val(chart)
                ' When encryptExcel is "H" (in either case), the sheet value is decrypted first
                ' and then re-encrypted by Encryptsql for storage.
                If UCase(selR.encryptExcel) = "H" Then jumin = DecryptValue(jumin, selR.encryptExcel)
                '
                myStr = " REPLACE INTO brainwj "
                myStr += " VALUES ( "
                myStr += " '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(chart & "") & "'" & ", '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(suname & "") & "', " & Encryptsql(jumin) & " ) "
                My_EXECUTE(myCon, myStr, "test")
                '
                With motherForm.barSub
                    ' jCnt also counts skipped rows, so the bar reaches 100 on the last sheet row.
                    .Value = CLng(jCnt / (totalCnt + 1) * 100)
                    .Text = .Value & " %"
                End With
                '
            Next
        End With
        '
        MsgBox("인적사항파일 업로드가 완료되었습니다.!!",
                MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "샘 플 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Returns an 8-digit chart number. When chartToIlyun is set and no match is found, the number
    ''' from maxChartSeek is used instead; an empty result becomes "00000000".
    ''' </summary>
    Private Function brainChartMake(bChart As String) As String
        Dim myStr As String

        myStr = brainChartSeek(bChart)

        If selR.chartToIlyun And Trim(myStr) = "" Then
            myStr = maxChartSeek("")
        End If
        brainChartMake = Format(Val(myStr), "00000000")
    End Function
    Private Function brainChartSeek(bChart As String) As String
        '                                   20180206 완료
        '기존 brainctr 에서 자료를 읽었기 때문에 자료가 누락된 것이 있다.
        '20180129 이후 자료는 기존 1+7 자리 -> 1+8 자리로 수정되었다.
        '차트번호가 기존 8자리로 바뀐후 일련번호로 바뀌기 전에 일시적로 B-500608 식으로 쓰인 것이 있다.
        If selR.chartToIlyun Then
            ' With chartToIlyun set, the lookup is handed entirely to otherChartSeek.
            brainChartSeek = otherChartSeek(bChart, 0, True)
            Exit Function
        End If
        '
        Dim outChar As String = bChart
        Dim stNum As Long = Len(outChar)

        ' Only charts longer than 8 characters are trimmed. Without a dash at position 3 the last
        ' 8 characters are kept, so "123456789" becomes "23456789", while "1234" pads to
        ' "00001234".
        If stNum > 8 Then
            If Mid(bChart, 3, 1) = "-" Then
                outChar = Microsoft.VisualBasic.Left(bChart, 2) + Format(Val(Microsoft.VisualBasic.Right(bChart, 6)), "000000")
            Else
                outChar = Mid(bChart, stNum - 8 + 1, 8)
            End If
        End If
        '
        brainChartSeek = Format(Val(outChar), "00000000")
    End Function
    Private Function brainJuminSeek(bChart As String) As String
        Dim myStr As String
        Dim myDt As DataTable

        Dim chartKey As String = bChart
        If IsNumeric(chartKey) Then chartKey = Val(bChart)

        myStr = " SELECT " & Decryptsql("jumin", "jumin") & " FROM test.brainwj "
        myStr += " WHERE bchart = '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(chartKey & "") & "' "
        ' The lookup reads the brainwj rows written by injukFileUpload in the test database.
        myDt = My_SELECT(myCon, myStr, "test")
        If myDt.Rows.Count < 1 Then
            brainJuminSeek = ""
        Else
            ' The value is decrypted with WSREC.Setup237; an unknown chart returns an empty
            ' string.
            brainJuminSeek = DecryptValue(Trim(myDt.Rows(0)("Jumin") & ""), WSREC.Setup237)  '주민번호
        End If
        myDt = Nothing
    End Function
    Private Function brainPartSeek(msCon As SqlConnection, bSaupkiho As String) As String
        Dim myStr As String
        Dim myDt As DataTable

        myStr = " SELECT orgm_part FROM " & tblR.orgmTbl & " "
        ' Single quotes are doubled so the key is a valid MSSQL string literal.
        myStr += " WHERE orgm_key = '" & Replace(bSaupkiho & "", "'", "''") & "' "
        myDt = MSSQL_SELECT(msCon, myStr, "")
        If myDt.Rows.Count < 1 Then
            ' An unknown business key maps to part "9".
            brainPartSeek = "9"
        Else
            brainPartSeek = Trim(myDt.Rows(0)("orgm_part") & "")
        End If
        '
        myDt = Nothing
    End Function

End Class
