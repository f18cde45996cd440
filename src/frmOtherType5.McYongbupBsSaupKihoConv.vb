' Copies records from a SQL Server source, read through msCon, into local target tables in four
' separate routines: order bundles with their detail lines, dosage instructions, wards with their
' rooms, and workplace codes. Each routine resets the progress bar and labels on motherForm and
' calls TableExist on myCon for its target tables. It then reads the source rows with
' MSSQL_SELECT, fills a reused record buffer for each row and passes it to the matching
' TableInsert routine. Each routine stops with a message box before inserting anything when its
' source query returns no rows, and shows a completion message at the end.
Option Strict Off
Option Explicit On

Imports DevComponents.DotNetBar
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.CalcEngine
Imports System.Data.SqlClient
Imports System.Data
Imports cspCalculateStructure.modStructure
Imports milaVia.modOtherStructure
Imports cspModCommon.modCommon
Imports cspModComRecord.modComRecord
Partial Public Class frmOtherType5
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Builds one mc header for each distinct bundle code of the facility in WKSREC("01"). For each
    ''' header it adds one mce line per source detail row, with Dup numbered 1, 2, 3… in the order
    ''' of 병원전용코드 and then 줄번호.
    ''' </summary>
    Private Sub mcConv(ByVal msCon As SqlConnection)
        Dim adamR As DataTable
        Dim mySql As String
        Dim adamR2 As DataTable
        Dim mySql2 As String
        Dim bufR As mcRecord = New mcRecord
        Dim bufR2 As mceRecord = New mceRecord
        Dim adamGroupCode As String
        Dim rCnt, cnt As Integer
        Dim myDup = 0

        Dim myJepum = "01"
        Dim adamJepum = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "mc", True)
        Call TableExist(myCon, "", WSREC.DBDir, "mcc", True)
        Call TableExist(myCon, "", WSREC.DBDir, "mce", True)

        '병원기사용묶음변환
        mySql = " SELECT DISTINCT 병원약속코드, 병원약속명 From 병원약속자료 "
        ' Single quotes are doubled so that values can sit inside SQL string literals, and both
        ' queries in this routine escape their values this way.
        mySql = mySql & " WHERE 요양기관기호 = '" & Replace(WKSREC(myJepum).Yoyangno, "'", "''") & "' "
        mySql = mySql & " ORDER BY 병원약속코드 ASC "
        adamR = MSSQL_SELECT(msCon, mySql, "")
        If adamR.Rows.Count < 1 Then
            Call MsgBox("변환할 묶음이 없습니다.!!", vbInformation + vbOKOnly, "melnono (주)")
            adamR = Nothing
            Exit Sub
        End If
        rCnt = adamR.Rows.Count
        cnt = 0
        For Each mRow As DataRow In adamR.Rows
            Application.DoEvents()
            cnt = cnt + 1
            ' Appending "" turns a DBNull field into an empty string before Trim, so a missing
            ' code gives "" instead of an error.
            adamGroupCode = Trim(mRow("병원약속코드") & "")
            Call bufR.Initialize()
            bufR.Code = adamGroupCode
            ' adamGroupCode is shortened here, but the detail query at the next SELECT matches on
            ' the full source code. bufR.Code keeps the full value.
            If HLen(bufR.Code) > 8 Then
                adamGroupCode = GetStr(HLeft(adamGroupCode, 8, False), 0)
            End If
            ' A leading dot is replaced by selR.replaceChar, so ".AB" becomes replaceChar followed
            ' by "AB". The detail lines copy this adjusted code, which keeps them linked to their
            ' header.
            If Strings.Left(bufR.Code, 1) = "." Then
                bufR.Code = selR.replaceChar & Mid(bufR.Code, 2)
            End If
            bufR.Jinchal = "00"
            bufR.HmCode = "99"
            bufR.Myung = GetStr(Trim(mRow("병원약속명") & ""), 0)
            bufR.grpCheck = "0"
            Call mcTableInsert(bufR)
            ' Dup restarts for every bundle, so each bundle's lines are numbered from 1.
            myDup = 0
            '기사용묶음세부 변환 
            mySql2 = " SELECT * FROM 병원약속자료 "
            mySql2 = mySql2 & " WHERE 병원약속코드 = '" & Replace(Trim(mRow("병원약속코드") & ""), "'", "''") & "' "
            mySql2 = mySql2 & " AND 요양기관기호 = '" & Replace(WKSREC(myJepum).Yoyangno, "'", "''") & "' "
            mySql2 = mySql2 & " ORDER BY 병원전용코드 ASC, 줄번호 "
            adamR2 = MSSQL_SELECT(msCon, mySql2, "")
            If adamR2.Rows.Count < 1 Then
                adamR2 = Nothing
            Else
                For Each mRow2 As DataRow In adamR2.Rows
                    Application.DoEvents()
                    adamJepum = Trim(mRow2("병원전용코드") & "")
                    Dim adamGupyeo = Trim(mRow2("급여구분") & "")
                    myDup = myDup + 1
                    Call bufR2.Initialize()
                    bufR2.Code = bufR.Code
                    bufR2.Index = "A"
                    bufR2.Dup = myDup
                    ' The target drug code comes from welvavikYscodeSeek, looked up with the
                    ' source 병원전용코드.
                    bufR2.ysCode = welvavikYscodeSeek(adamJepum, 0)
                    bufR2.ilto = "1"
                    ' ilto stays "1" unless 일투 parses as a number. For example, "0.5" gives 0.5,
                    ' while "abc" or an empty field keeps 1.
                    If IsNumeric(Trim(mRow2("일투") & "")) = True Then
                        bufR2.ilto = CSng(Trim(mRow2("일투") & ""))
                    End If
                    bufR2.chongto = "1"
                    bufR2.Haesu = "1"
                    ' Haesu is taken from the 메모 column only when that value is numeric, and Int
                    ' truncates it, so "2.7" gives 2.
                    If IsNumeric(Trim(mRow2("메모") & "")) = True Then
                        bufR2.Haesu = Int(Trim(mRow2("메모") & ""))
                    End If
                    ' A value of zero, whether parsed or produced by Int (such as "0.4"), is
                    ' lifted back to 1, so neither field is stored as 0.
                    If Val(bufR2.ilto) = 0 Then bufR2.ilto = 1
                    If Val(bufR2.Haesu) = 0 Then bufR2.Haesu = 1
                    bufR2.Yongbup = Trim(mRow2("용법") & "")
                    bufR2.Gupyeo = "0"
                    ' 급여구분 "1" gives an empty Gupyeo and "2" gives "2". Any other value, including
                    ' an empty one, keeps the default "0".
                    Select Case Trim(adamGupyeo)
                        Case "1"
                            bufR2.Gupyeo = ""
                        Case "2"
                            bufR2.Gupyeo = "2"
                    End Select
                    motherForm.lblInfoSub.Text = "묶음코드변환 (" & cnt & "/" & rCnt & ")  => 묶음코드:" & bufR.Code & " 묶음명칭:" & bufR.Myung & " 약수가코드:" & bufR2.ysCode

                    Call mceTableInsert(bufR2)
                Next
                adamR2 = Nothing
            End If
            ' Progress counts headers, not detail lines. For example, 3 of 8 bundles gives
            ' CLng(37.5) = 38.
            motherForm.barSub.Value = CLng(cnt / rCnt * 100)
            motherForm.barSub.Text = motherForm.barSub.Value & " %"
        Next
        adamR = Nothing

        Call MsgBox("묶음코드변환이 완료되었습니다.!!!", vbInformation + vbOKOnly, "melnono (주)")
    End Sub
    ''' <summary>
    ''' Copies each row of 처방전용법 into br twice, once under the code "04" plus the usage code and
    ''' once under "13" plus the usage code.
    ''' </summary>
    Private Sub yongbupConv(ByVal msCon As SqlConnection)
        Dim adamR As DataTable
        Dim mySql As String
        Dim bufR As brRecord = New brRecord
        Dim adamYoungbup As String
        Dim rCnt As Long
        Dim cnt As Long
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""


        Call TableExist(myCon, "", WSREC.DBDir, "br", True)
        mySql = " SELECT * From 처방전용법 "
        mySql = mySql & " ORDER BY 용법코드 "
        adamR = MSSQL_SELECT(msCon, mySql, "")
        If adamR.Rows.Count < 1 Then
            Call MsgBox("용법자료가 없습니다.!!", vbInformation + vbOKOnly, "melnono (주)")
            adamR = Nothing
            Exit Sub
        End If
        rCnt = adamR.Rows.Count
        cnt = 0
        For Each daR As DataRow In adamR.Rows
            Application.DoEvents()
            cnt = cnt + 1
            adamYoungbup = Trim(daR("용법코드") & "")

            Call bufR.Initialize()
            bufR.Code = "04" & adamYoungbup
            bufR.Myung = GetStr(Trim(daR("용법명칭") & ""), 0)
            bufR.Toyak = "00000"
            motherForm.lblInfoSub.Text = "용법자료 변환 => 용법코드:" & adamYoungbup & " 용법내용:" & bufR.Myung
            Call brTableInsert(bufR)
            ' The buffer is reused for the second insert and only Code changes, so both rows carry
            ' the same Myung and Toyak.
            bufR.Code = "13" & adamYoungbup
            Call brTableInsert(bufR)
            motherForm.barSub.Value = CLng(cnt / rCnt * 100)
            motherForm.barSub.Text = motherForm.barSub.Value & " %"
        Next
        adamR = Nothing

        Call MsgBox("용법변환이 완료되었습니다.!!", vbInformation + vbOKOnly, "melnono (주)")
    End Sub
    ''' <summary>
    ''' Inserts one bsbase header for a ward, named from the ward code's first character followed by
    ''' "병동". For example, Dong "300" gives the stationName "3병동", and "1200" gives "1병동".
    ''' </summary>
    Private Sub bsBaseAdd(ByVal Dong As String)
        Dim adamR As New bsBaseRecord
        adamR.Index = "0"
        adamR.Station = Dong
        adamR.Dup = 0
        adamR.Ward = ""
        adamR.stationName = Strings.Left(Dong, 1) & "병동"
        adamR.wardName = ""
        adamR.Etc1 = ""
        adamR.Etc2 = ""
        adamR.Etc3 = ""
        Call bsBaseTableInsert(adamR)
    End Sub
    ''' <summary>
    ''' Rebuilds bs from the room master. Each room is inserted as one bs row, and a bsbase header
    ''' is added whenever the ward differs from the previous row's ward.
    ''' </summary>
    Private Sub bsConv(ByVal msCon As SqlConnection)
        Dim adamR As DataTable
        Dim mySql As String
        Dim muR As bsRecord = New bsRecord
        Dim rCnt As Integer
        Dim cnt As Integer
        Dim adamDong As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "bs", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bsbase", True)

        mySql = " SELECT * FROM 병실마스터 "
        mySql = mySql & " ORDER BY 병동코드 ASC, 병실코드 ASC "
        adamR = MSSQL_SELECT(msCon, mySql, "")
        If adamR.Rows.Count < 1 Then
            Call MsgBox("병실 자료가 없습니다.!!", vbInformation + vbOKOnly, "melnono (주)")
            adamR = Nothing
            Exit Sub
        End If
        ' The delete runs only after the empty check, so an empty source leaves the existing bs
        ' rows untouched.
        mySql = " DELETE FROM bs "
        Call My_EXECUTE(myCon, mySql, WSREC.DBDir)
        rCnt = adamR.Rows.Count
        cnt = 0

        For Each daR As DataRow In adamR.Rows
            Application.DoEvents()
            cnt = cnt + 1
            Call muR.Initialize()

            ' The ward code is normalised by Val and then suffixed with "00". A source value of "
            ' 3" becomes "300", and non-numeric text becomes "000".
            muR.Dong = Val(Trim(daR("병동코드") & "")) & "00"
            ' The room code is padded to four digits, so "12" becomes "0012".
            muR.Sil = Format(Val(Trim(daR("병실코드") & "")), "0000")
            ' Val turns an empty or non-numeric bed count into 0.
            muR.Bed = CInt(Val(Trim(daR("실병상수") & "")))
            muR.Symd = "19950101"
            muR.Eymd = "99991231"
            muR.Sex = ""
            muR.Chamgo = ""
            muR.Username = ""
            muR.Gubun = ""
            muR.Yewe = ""
            muR.ysCode = ""
            muR.Etc1 = ""
            muR.Etc2 = ""
            muR.Etc3 = ""
            motherForm.lblInfoSub.Text = "병실자료 변환 (" & cnt & "/" & rCnt & ") => 병동:" & muR.Dong & " 병실:" & muR.Sil
            ' Rows are sorted by 병동코드, so one bsbase header is written for each run of equal Dong
            ' values. The comparison uses the normalised Dong, not the raw source code.
            If Trim(adamDong) <> Trim(muR.Dong) Then
                Call bsBaseAdd(muR.Dong)
                adamDong = muR.Dong
            End If
            Call bsTableInsert(muR)

            motherForm.barSub.Value = CLng(cnt / rCnt * 100)
            motherForm.barSub.Text = motherForm.barSub.Value & " %"
        Next
        adamR = Nothing

        Call MsgBox("병실변환이 완료되었습니다.!!", vbInformation + vbOKOnly, "melnono (주)")
    End Sub

    ''' <summary>
    ''' Reads the distinct combinations of 조합기호, 직장명 and 보험종류 and writes a jh row for each
    ''' combination whose 보험종류 maps to a non-empty type. The same 조합기호 can appear on several rows
    ''' when its name or type differs, and each of those rows goes to jhTableInsert.
    ''' </summary>
    Private Sub saupKihoConv(ByVal msCon As SqlConnection)
        Dim adamR As DataTable
        Dim mySql As String
        Dim jhR As jhRecord
        jhR = New jhRecord

        Dim rCnt As Integer
        Dim cnt As Integer
        Dim buf As String
        Dim TuksuNo As String = ""
        Dim JeroNo As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "jh", True)

        mySql = " SELECT DISTINCT 조합기호, 직장명, 보험종류 FROM 보험마스터 "
        mySql = mySql & " ORDER BY 조합기호 "

        adamR = MSSQL_SELECT(msCon, mySql, "")
        If adamR.Rows.Count < 1 Then
            Call MsgBox("사업장기호 자료가 없습니다.!!", vbInformation + vbOKOnly, "melnono (주)")
            adamR = Nothing
            Exit Sub
        End If

        rCnt = adamR.Rows.Count
        cnt = 0

        For Each daR As DataRow In adamR.Rows
            Application.DoEvents()
            cnt = cnt + 1
            Call jhR.Initialize()
            jhR.saupKiho = Trim(daR("조합기호") & "")
            ' SqlStr is applied to the workplace name before storing it, while the code is stored
            ' trimmed.
            jhR.saupMyung = SqlStr(Trim(daR("직장명") & ""), 0)
            buf = Trim(daR("보험종류") & "")
            ' JeroNo and TuksuNo are cleared before each lookup, so no value from the previous row
            ' is passed into welvavikYuhyungSeek.
            JeroNo = ""
            TuksuNo = ""
            jhR.Yuhyung = welvavikYuhyungSeek(buf, JeroNo, TuksuNo)
            jhR.Hal = ""
            jhR.Username = ""
            jhR.Fax = ""
            jhR.Etc1 = ""
            jhR.Etc2 = ""
            jhR.Etc3 = ""
            motherForm.lblInfoSub.Text = "사업장기호 자료변환 (" & cnt & "/" & rCnt & ") => 사업기호:" & jhR.saupKiho & " 사업명칭:" & jhR.saupMyung
            ' Rows with an empty type are skipped. For type "05", only codes exactly 7 characters
            ' long are inserted, so "1234567" is kept and "12345678" is dropped.
            If Trim(jhR.Yuhyung) <> "" Then
                '직장에서 가추식사업장이 가입자개인코드가 7자리이다. 거르기위해서...
                If Trim(jhR.Yuhyung) = "05" And (jhR.saupKiho.Length <> 7) Then
                Else
                    Call jhTableInsert(jhR)
                End If
            End If
            motherForm.barSub.Value = CLng(cnt / rCnt * 100)
            motherForm.barSub.Text = motherForm.barSub.Value & " %"
        Next
        adamR = Nothing

        Call MsgBox("변환이 완료되었습니다.!!", vbInformation + vbOKOnly, "melnono (주)")
    End Sub

End Class
