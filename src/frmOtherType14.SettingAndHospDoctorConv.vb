' Reads conversion settings from the form's controls and copies hospital and doctor data from a
' SQL Server database named "hospital" into local tables. firstSetting fills default control
' values and clears selR. Each conversion button click then calls selectRecordSetting to copy the
' controls into selR, opens msCon, disables the tab, and runs the routine picked by the button's
' Tag. The local side goes through myCon and WSREC.DBDir, and the routines read selR.hosGubun to
' choose type-specific values. muYuhyungSeek and muJongblSeek translate source codes into target
' codes, and muYuhyungSeek can also return extra values by reference.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord

Partial Public Class frmOtherType14
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Fills the controls with defaults and clears selR, and always returns True, so conversions
    ''' see empty settings until selectRecordSetting copies the controls.
    ''' </summary>
    Public Function firstSetting() As Boolean
        txtServer.Text = COMNAME
        txtID.Text = "convuser"
        txtPassword.Text = "YOUR_PASSWORD"

        ' Option Strict Off lets the formatted string convert back to a Date, so both pickers
        ' start at today's date with no time part.
        dtpSymd.Value = Format(Now, "yyyy-MM-dd")
        dtpEymd.Value = Format(Now, "yyyy-MM-dd")

        With cmbYh
            .Items.Add("0 양방자료")
            .Items.Add("1 한방자료")
            ' Each item text starts with its code, because selectRecordSetting and
            ' cmbYh_DropDownClosed read only the leading characters.
            .Text = "0 양방자료"
        End With

        With cmbSaup
            .Items.Add("01 사업자")
            .Items.Add("02 사업자")
            .Text = "01 사업자"
            ' Disabled, so the business number changes only through cmbYh_DropDownClosed.
            .Enabled = False
        End With

        '쿼리 변환시 필요한 기초자료 정보를 클리어한다.
        selR.Initialize()
        firstSetting = True
    End Function
    ''' <summary>
    ''' Must run before any conversion routine, because those routines read selR rather than the
    ''' controls. hosGubun is "0" when none of the three options is checked.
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

            ' "1 한방자료" gives "1". Any other first character, including empty text, is forced to
            ' "0".
            .hanGubun = Microsoft.VisualBasic.Left(cmbYh.Text, 1)
            If Trim(.hanGubun) <> "1" Then .hanGubun = "0"

            ' Takes the two-digit prefix, so "01 사업자" gives "01".
            .Saup = Microsoft.VisualBasic.Left(cmbSaup.Text, 2)

            .Weibgu = "0"
            If optIb.Checked = True Then
                .Weibgu = "1"
            ElseIf optWe.Checked = True Then
                .Weibgu = "2"
            End If

            ' Dates become eight-digit year-month-day strings with no separators, the form the
            ' conversion routines compare against.
            .Symd = Format(dtpSymd.Value, "yyyyMMdd")
            .Eymd = Format(dtpEymd.Value, "yyyyMMdd")

            ' Each flag is reset before its checkbox is read, so every click reflects the current
            ' checkbox state and not an earlier run.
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
    ''' Disabling the whole tab stops a second conversion from starting while one runs, which
    ''' matters because doctorConv calls DoEvents inside its loop.
    ''' </summary>
    Private Sub buttonEnabled(ByVal nEnabled As Boolean)
        tabConv.Enabled = nEnabled
    End Sub
    ''' <summary>
    ''' Looks up one patient by chart number in the local wj table and returns four values by
    ''' reference. When no row matches, all four are set to empty strings; when several rows match,
    ''' only the first is used.
    ''' </summary>
    Private Sub injukRead(ByVal Chart As String, ByRef Suname As String, ByRef Jumin As String, ByRef birthDay As String, ByRef Sex As String)
        Dim SQL As String

        SQL = " SELECT wj_suname, " & Decryptsql("wj_jumin", "wj_jumin") & ", wj_birthday, wj_sex, wj_enctype FROM wj "
        ' Backslashes are doubled before single quotes are doubled, and appending "" turns a
        ' Nothing chart into an empty string.
        SQL = SQL & " WHERE wj_chart = '" & Replace(Replace(Chart & "", "\", "\\"), "'", "''") & "' "

        Dim adoList As DataTable
        adoList = My_SELECT(myCon, SQL, WSREC.DBDir)
        If adoList.Rows.Count < 1 Then
            Suname = ""
            Jumin = ""
            birthDay = ""
            Sex = ""
            Exit Sub
        End If
        Suname = Trim(adoList.Rows(0).Item("wj_suname") & "")
        ' The jumin column is selected through Decryptsql, and the value is then passed together
        ' with that row's wj_enctype to DecryptValue.
        Jumin = DecryptValue(Trim(adoList.Rows(0).Item("wj_jumin") & ""), Trim(adoList.Rows(0).Item("wj_enctype") & ""))
        birthDay = Trim(adoList.Rows(0).Item("wj_birthday") & "")
        Sex = Trim(adoList.Rows(0).Item("wj_sex") & "")

        adoList = Nothing

    End Sub
    ''' <summary>
    ''' Keeps cmbSaup paired with cmbYh: "1" selects "01 사업자", and every other choice selects "02
    ''' 사업자".
    ''' </summary>
    Private Sub cmbYh_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbYh.DropDownClosed
        If Trim(Microsoft.VisualBasic.Left(cmbYh.Text, 1)) = "1" Then
            cmbSaup.Text = "01 사업자"
        Else
            cmbSaup.Text = "02 사업자"
        End If
    End Sub

    ''' <summary>
    ''' Fills the connection fields with a preset server, ID and password so they need not be typed.
    ''' </summary>
    Private Sub lblBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblBase.Click
        txtServer.Text = "192.168.1.195"
        txtID.Text = "sa"
        txtPassword.Text = "YOUR_PASSWORD"
    End Sub

    ''' <summary>
    ''' One handler serves all sixteen buttons, and the button's Tag picks the routine. A Tag of 12,
    ''' or a non-numeric Tag (Val gives 0), matches no case, so the connection is opened and closed
    ''' with no conversion.
    ''' </summary>
    Private Sub cmdConv1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles cmdConv10.Click, cmdConv11.Click, cmdConv12.Click, cmdConv13.Click, cmdConv14.Click,
            cmdConv2.Click, cmdConv3.Click, cmdConv4.Click, cmdConv5.Click, cmdConv6.Click, cmdConv7.Click, cmdConv8.Click,
            cmdConv9.Click, cmdConv1.Click, cmdConv15.Click, cmdConv16.Click

        Dim msCon As SqlConnection = Nothing

        '먼저 입력된 변환자료가 모두 정상적으로 입력되었는지 확인한다.
        Call selectRecordSetting()

        ' The connection is opened before the tab is disabled, so a failed connection shows a
        ' message and leaves the controls enabled.
        If modOtherConversion.SQLConnection(msCon, selR.Server, "hospital", selR.ID, selR.Password) = False Then
            Msg("Sql Server에 연결할 수 없습니다.", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        Call buttonEnabled(False)

        Try
        ' sender is an Object, so reading Tag relies on late binding under Option Strict Off.
        Select Case Val(sender.Tag)
            Case 1
                Call hospInfoConv(msCon)
            Case 2
                Call doctorConv(msCon)
            Case 3  '병상 자료 전환
                Call bsConv(msCon)
            Case 4
                Call saupKihoConv(msCon)
            Case 5
                Call injukFileUpload()
            Case 6
                Call injukConv(msCon)
            Case 7
                Call itConv(msCon)
            Case 8
                Call sutakConv(msCon)
            Case 9
                Call yakSugaConv(msCon)
            Case 10
                ' Each of these local tables is passed to TableExist with a last argument of True
                ' before mcConv runs.
                Call TableExist(myCon, "", WSREC.DBDir, "mc", True)     '약사가 
                Call TableExist(myCon, "", WSREC.DBDir, "mcc", True)     '약사가 
                Call TableExist(myCon, "", WSREC.DBDir, "mce", True)     '약사가 
                Call TableExist(myCon, "", WSREC.DBDir, "hmc", True)     '약사가 
                Call TableExist(myCon, "", WSREC.DBDir, "hmcc", True)     '약사가 
                Call TableExist(myCon, "", WSREC.DBDir, "hmce", True)     '약사가 
                Call TableExist(myCon, "", WSREC.DBDir, "groupbase", True)     '약사가 
                Call TableExist(myCon, "", WSREC.DBDir, "ys", True)
                Call TableExist(myCon, "", WSREC.DBDir, "jk", True)
                Call TableExist(myCon, "", WSREC.DBDir, "yj", True)
                Call TableExist(myCon, "", WSREC.DBDir, "kt", True)

                Call mcConv(msCon)
                MsgBox("묶음코드변환이 완료되었습니다.!!!", vbInformation, "샘 플 회 사 (주)")
            Case 11
                Call yongbupConv(msCon)
            Case 13
                Call dementiaResultListConv(msCon)
            Case 14
                Call sjcConv(msCon)
            Case 15
                Call kichoGumsaConv(msCon)
            Case 16
                Call nurseMemoConv(msCon)
        End Select

        Finally
        ' The buttons are re-enabled and the connection closed even when the selected routine
        ' throws.
        Call buttonEnabled(True)
        msCon.Close()
        msCon = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reads tb_병원 ordered by 병원_id. Each row's 병원_ID picks the setup keys that receive its 데이터
    ''' text. Section "00" holds shared items and saupKiho "01" holds business-specific items. For
    ''' example, a row with 병원_ID 4 writes its value under items 006, 015 and 024 of section "01".
    ''' </summary>
    Private Sub hospInfoConv(ByVal msCon As SqlClient.SqlConnection)
        Dim adoList As DataTable
        Dim SQL As String = ""
        Dim hnValue As String
        Dim sCode As Integer
        Dim saupKiho As String

        Call TableExist(myCon, "", WSREC.DBDir, "setup", True)
        saupKiho = "01"

        SQL = " SELECT * FROM tb_병원 "
        SQL = SQL & " ORDER BY 병원_id "

        adoList = MSSQL_SELECT(msCon, SQL, "")
        If adoList.Rows.Count > 0 Then
            For Each dR As DataRow In adoList.Rows
                sCode = dR("병원_ID")
                hnValue = Trim(dR("데이터") & "")
                ' IDs 6, 7, 8 and 14 are matched but write nothing, and any ID not listed is
                ' skipped silently.
                Select Case sCode
                    Case 1  '병원명
                        Call setupTableInsert("00", "001", hnValue)
                        Call setupTableInsert(saupKiho, "003", hnValue)
                        Call setupTableInsert(saupKiho, "005", hnValue)
                    Case 2  '병원대표자
                        Call setupTableInsert(saupKiho, "001", hnValue)
                    Case 3  '사업자번호
                        Call setupTableInsert(saupKiho, "007", hnValue)
                    Case 4  '우편번호
                        Call setupTableInsert(saupKiho, "006", hnValue)
                        Call setupTableInsert(saupKiho, "015", hnValue)
                        Call setupTableInsert(saupKiho, "024", hnValue)
                    Case 5  '주소
                        Call setupTableInsert(saupKiho, "025", hnValue)
                    Case 9  '지원코드
                        Call setupTableInsert(saupKiho, "008", hnValue)
                    Case 10     '지원명
                        Call setupTableInsert(saupKiho, "009", hnValue)
                    Case 11     '시스템
                        Call setupTableInsert(saupKiho, "010", hnValue)
                    Case 12     '년도
                        Call setupTableInsert(saupKiho, "011", hnValue)
                    Case 13     '직인
                        Call setupTableInsert(saupKiho, "012", hnValue)
                    Case 15     '전화번호
                        Call setupTableInsert(saupKiho, "002", hnValue)
                    Case 119   '전화번호
                        Call setupTableInsert("00", "013", hnValue)
                    Case 6      '사업장분류기호
                    Case 7      '사업장종류
                    Case 8      '병동타입
                    Case 14 '호스피스지정        
                End Select
            Next

            ' These fixed values and the type-specific block below are written only when tb_병원
            ' returned at least one row.
            Call setupTableInsert(saupKiho, "017", "23")        '지원연도
            Call setupTableInsert(saupKiho, "027", "10100101")  '전산자료추출기간
            '수가버전명 및 수가시작일자는 별도의 수가 테이블 변환시 설정한다.
            Call setupTableInsert(saupKiho, "043", "Y")     '신규 진료 방식의 사용에 동의했습니다.

            ' Values "1", "2" and "3" all write 병원 and "2" with "M", and differ only in items 026
            ' and 032. Every other value, including "0", writes 의원, "1" and "L".
            Select Case Trim(selR.hosGubun)
                Case "1"  '의원
                    Call setupTableInsert(saupKiho, "013", "병원")
                    Call setupTableInsert(saupKiho, "014", "2")
                    Call setupTableInsert(saupKiho, "026", "")
                    Call setupTableInsert(saupKiho, "031", "M")
                    Call setupTableInsert(saupKiho, "032", "")
                Case "2"    '정신병원
                    Call setupTableInsert(saupKiho, "013", "병원")
                    Call setupTableInsert(saupKiho, "014", "2")
                    Call setupTableInsert(saupKiho, "026", "Y")
                    Call setupTableInsert(saupKiho, "031", "M")
                    Call setupTableInsert(saupKiho, "032", "")
                Case "3"    '치과병원
                    Call setupTableInsert(saupKiho, "013", "병원")
                    Call setupTableInsert(saupKiho, "014", "2")
                    Call setupTableInsert(saupKiho, "026", "")
                    Call setupTableInsert(saupKiho, "031", "M")
                    Call setupTableInsert(saupKiho, "032", "Y")
                Case Else
                    Call setupTableInsert(saupKiho, "013", "의원")
                    Call setupTableInsert(saupKiho, "014", "1")
                    Call setupTableInsert(saupKiho, "026", "")
                    Call setupTableInsert(saupKiho, "031", "L")
                    Call setupTableInsert(saupKiho, "032", "")
            End Select

        End If
        adoList = Nothing
        '병원의 종류
        '0 : 보건소
        '1 : 종합한방병원
        '2 : 요양병원
        '3 : 치과병원
        Select Case Trim(selR.hosGubun)
            ' This second Select runs even when tb_병원 was empty, so section "00" items 003 and 111
            ' are always written for hosGubun "0" to "3".
            Case "0"
                Call setupTableInsert("00", "003", "") '    '병원대표자 입력여부 및 설정
                Call setupTableInsert("00", "111", "") '    'X-Ray 장비 보유 사항
            Case "1"   '종합한방병원
                Call setupTableInsert("00", "003", "")
                Call setupTableInsert("00", "111", "")
            Case "2"    '요양병원
                Call setupTableInsert("00", "003", "Y") '    '병원대표자 입력여부 및 설정
                Call setupTableInsert("00", "111", "Y,20071231") '    'X-Ray 장비 보유 사항
            Case "3"    '치과병원 
                Call setupTableInsert("00", "003", "Y,Y,Y") '    '병원대표자 입력여부 및 설정
                Call setupTableInsert("00", "111", "") '    'X-Ray 장비 보유 사항
        End Select

        '수가시작일자는 수가 변환 테이블 변환시 설정한다.
        Call setupTableInsert(saupKiho, "043", "Y")       '신규 진료 방식의 사용에 동의했습니다.
        ' Item 043 is written again here, so it exists even when the source table returned no
        ' rows.
        Call setupTableInsert("00", "171", "Y")       '   입원기간 체크 적용선택 여부 (선택시 "Y")

        MsgBox("병원정보 변환이 완료되었습니다.!!", vbInformation, "샘 플 회 사 (주)")
    End Sub
    ''' <summary>
    ''' Rebuilds doctor rows from tb_직원 entries whose 직종 is '02', ordered by 지원코드. It reuses one
    ''' doctorRecord, which Initialize clears for each row before the fields are set and
    ''' doctorTableInsert is called. A progress bar on motherForm tracks the loop.
    ''' </summary>
    Private Sub doctorConv(ByVal msCon As SqlClient.SqlConnection)
        Dim adoList As DataTable
        Dim SQL As String
        Dim nRecord As modOtherStructure.doctorRecord
        Dim tCnt As Integer, rCnt As Integer
        Dim nYmd As Date

        nRecord = New modOtherStructure.doctorRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "doctor", True)

        SQL = " SELECT * FROM tb_직원 "
        SQL = SQL & " WHERE 직종 = '02' "
        SQL = SQL & " ORDER BY 지원코드 ASC "

        adoList = MSSQL_SELECT(msCon, SQL, "")
        If adoList.Rows.Count < 1 Then
            MsgBox("의사정보 자료가 없습니다.!!", vbInformation, "샘 플 회 사 (주)")
            adoList = Nothing
            Exit Sub
        End If
        tCnt = adoList.Rows.Count
        rCnt = 0

        For Each dR As DataRow In adoList.Rows
            System.Windows.Forms.Application.DoEvents()

            rCnt = rCnt + 1
            nRecord.Initialize()

            nRecord.Code = Trim(dR("지원코드") & "")
            ' An 입사일 that is not a valid date ends up empty and then falls back to "19950101".
            If IsDate(Trim(dR("입사일") & "")) Then
                nYmd = Trim(dR("입사일") & "")
                nRecord.Ymd = Format(nYmd, "yyyyMMdd")
            Else
                nRecord.Ymd = ""
            End If
            If Trim(nRecord.Ymd) = "" Then nRecord.Ymd = "19950101"
            ' A value such as yyyy-MM-dd becomes eight digits once the hyphens are removed, and
            ' anything that is still not numeric is cleared.
            nRecord.Jungji = Replace(Trim(dR("퇴사일") & ""), "-", "")
            If IsNumeric(Trim(nRecord.Jungji)) = False Then nRecord.Jungji = ""

            nRecord.Name = Trim(dR("이름") & "")
            nRecord.Myung = nRecord.Name

            nRecord.Meonheo = Trim(dR("면허번호") & "")
            nRecord.Kwamok = Trim(dR("과목") & "")
            ' An empty 과목 defaults to "03", which also sends the record down the 의사 branch below.
            If Trim(nRecord.Kwamok) = "" Then nRecord.Kwamok = "03"
            nRecord.Jinryogye = "2"
            nRecord.Tel = ""    '전화번호 
            nRecord.hpTel = ""  '이동전화번호
            nRecord.Email = ""  '이메일주소
            nRecord.Post = ""   '우편번호
            nRecord.Bunji = ""  '주소1
            nRecord.University = "" '주소2
            nRecord.Hakbun = ""     '주소3.
            nRecord.Etc1 = ""   '비고
            nRecord.Etc2 = ""
            nRecord.Etc3 = "0"    '사용여부 (1).
            nRecord.User = ""   '사용자ID
            nRecord.Sign = ""   '사인이미지

            nRecord.Etc4 = Trim(dR("전문의번호") & "")
            nRecord.Etc5 = ""
            nRecord.Etc6 = nRecord.Meonheo
            nRecord.skKwamok = "00"
            nRecord.Etc7 = ""   '태블릿사용 모바일번호
            nRecord.Etc8 = ""   '전문진료과목
            nRecord.Etc9 = ""   '전문의종목
            nRecord.Etc10 = nRecord.Meonheo '치과용 면허번호

            Select Case Trim(selR.hosGubun)
                Case "3"  '치과
                    ' This is a string comparison, so "85" counts as at least "80", and so does
                    ' "9", because its first character is greater than "8". hosGubun "3" swaps
                    ' which Saup code goes to each kind.
                    If Trim(nRecord.Kwamok) >= "80" Then
                        nRecord.Saup = "01"
                        nRecord.Jong = "한의사"
                        nRecord.Kind = "3"
                    Else
                        nRecord.Saup = "02"
                        nRecord.Jong = "의사"
                        nRecord.Kind = "1"
                    End If
                Case Else
                    If Trim(nRecord.Kwamok) >= "80" Then
                        nRecord.Saup = "02"
                        nRecord.Jong = "한의사"
                        nRecord.Kind = "3"
                    Else
                        nRecord.Saup = "01"
                        nRecord.Jong = "의사"
                        nRecord.Kind = "1"
                    End If
            End Select

            Call doctorTableInsert(nRecord)

            With motherForm.barSub
                ' rCnt / tCnt is floating-point division, so CLng rounds the percentage. For
                ' example, 1 of 3 rows gives 33, and the last row always gives 100.
                .Value = CLng(rCnt / tCnt * 100)
                .Text = .Value & " %"
            End With
        Next dR

        adoList = Nothing
        MsgBox("의사정보 변환이 완료되었습니다.!!", vbInformation, "샘 플 회 사 (주)")
    End Sub

    ''' <summary>
    ''' Maps a source type code to a two-digit target code. Codes 1, 3 and 7 give "04", 5 and 8 give
    ''' "08", and 6 and 9 give "07". Only code 7 sets Gongsang, and only 8, 9 and unmatched codes
    ''' set saupKiho, so in other cases the caller's values are left unchanged.
    ''' </summary>
    Private Function muYuhyungSeek(ByVal muYuhyung As String, Optional ByRef saupKiho As String = "", Optional ByRef Gongsang As String = "0") As String
        Select Case Trim(muYuhyung)
            Case "1"
                muYuhyungSeek = "04"
            Case "3"
                muYuhyungSeek = "04"
            Case "2"
                muYuhyungSeek = "09"
            Case "4"
                muYuhyungSeek = "05"
            Case "5"
                muYuhyungSeek = "08"
            Case "6"
                muYuhyungSeek = "07"
            Case "7"
                muYuhyungSeek = "04"
                Gongsang = "1"
            Case "8"
                muYuhyungSeek = "08"
                saupKiho = "99"
            Case "9"
                muYuhyungSeek = "07"
                saupKiho = "88"
            ' Any unmatched code, including empty text, gives "06" and sets saupKiho to "100".
            Case Else
                muYuhyungSeek = "06"
                saupKiho = "100"
        End Select
    End Function

    ''' <summary>
    ''' "6" and "8" both become "7". Any other input is returned exactly as passed, without the
    ''' trimming used for matching.
    ''' </summary>
    Private Function muJongblSeek(ByVal muJongbl As String) As String
        Select Case Trim(muJongbl)
            Case "6", "8"
                muJongblSeek = "7"
            Case Else
                muJongblSeek = muJongbl
        End Select
    End Function
End Class
