' Converts data from a source SQL Server database into local tables, with one button per
' conversion. The shared button handler first copies the form's connection and option fields into
' selR and opens the SQL Server connection with them. It then disables the conversion tab and
' dispatches on the button's Tag to one conversion routine. The tab is re-enabled and the
' connection closed afterwards, even if the routine throws. Routines read source rows through
' CCP.MSSQL_SELECT and depend on selR.hosGubun, so selectRecordSetting must run before any of
' them.
Imports MySql.Data.MySqlClient
Imports CAS = milaVia.modOtherStructure
Imports CCP = pelnodexModCommon.modCommon
Imports CCX = milaVia.modOtherConversion
Imports System.Type
Imports DevComponents.DotNetBar

Partial Public Class frmOtherType5
    Inherits OfficeForm

    ''' <summary>
    ''' Takes a snapshot of the form inputs into selR, which both the connection call and the
    ''' conversion routines read; every text field is trimmed.
    ''' </summary>
    Private Sub selectRecordSetting()
        With selR
            .Server = Trim(txtServer.Text)
            .Database = Trim(txtDatabase.Text)
            .ID = Trim(txtID.Text)
            .Password = Trim(txtPassword.Text)
            ' hosGubun and Weibgu start at "0" and stay there when none of their option buttons is
            ' checked, which hospInfoConv treats as the "0" case.
            .hosGubun = "0"
            If optMedical.Checked Then
                .hosGubun = "1"
            ElseIf optLongterm.Checked Then
                .hosGubun = "2"
            ElseIf optHanbang.Checked Then
                .hosGubun = "3"
            End If
            .replaceChar = Trim(txtChar.Text)
            .maxChart = Trim(txtMaxChart.Text)
            ' Only the first two characters of the combo text are kept, so an entry beginning "01"
            ' yields "01".
            .Saup = Microsoft.VisualBasic.Left(cmbSaup.Text, 2)
            .Weibgu = "0"
            If optIb.Checked Then
                .Weibgu = "1"
            ElseIf optWe.Checked Then
                .Weibgu = "2"
            End If
            ' The yyyyMMdd format gives an eight-digit string with no separators.
            .Symd = Format(dtpSymd.Value, "yyyyMMdd")
            .Eymd = Format(dtpEymd.Value, "yyyyMMdd")
            .jinryoDelete = False
            If chkDel.Checked Then .jinryoDelete = True
        End With
    End Sub
    Private Sub buttonEnabled(nEnabled As Boolean)
        ' Disabling the whole tab blocks every conversion button at once, so a second conversion
        ' cannot start while DoEvents in a running loop lets clicks through.
        tabConv.Enabled = nEnabled
    End Sub
    ''' <summary>
    ''' Looks up one chart in the local wj table and returns its fields through the ByRef
    ''' parameters.
    ''' </summary>
    Private Sub injukRead(Chart As String, ByRef Suname As String, ByRef Jumin As String, ByRef birthDay As String, ByRef Sex As String)
        Dim RecCount As Long
        Dim SelectQry As String
        Dim dt As DataTable

        SelectQry = " SELECT wj_suname, " & CCP.Decryptsql("wj_jumin", "wj_jumin") & ", wj_birthday, wj_sex, wj_enctype FROM wj "
        ' Single quotes are doubled so that a chart such as a'b becomes 'a''b' inside the SQL
        ' literal.
        SelectQry = SelectQry & " WHERE wj_chart = '" & Replace(Chart, "'", "''") & "' "
        dt = CCP.My_SELECT(CCP.myCon, SelectQry, CCP.WSREC.DBDir)
        RecCount = dt.Rows.Count
        ' With no matching row all four outputs are set to empty strings, so callers can test for
        ' "" instead of handling a missing record.
        If RecCount < 1 Then
            Suname = ""
            Jumin = ""
            birthDay = ""
            Sex = ""
        Else
            ' Only the first row is used; appending "" turns a DBNull column into an empty string
            ' before Trim.
            Suname = Trim(dt.Rows(0)("wj_suname") & "")
            ' The jumin value is passed together with that row's own wj_enctype to
            ' CCP.DecryptValue, so each row is handled by its own enctype setting.
            Jumin = CCP.DecryptValue(Trim(dt.Rows(0)("wj_jumin") & ""), Trim(dt.Rows(0)("wj_enctype") & ""))
            birthDay = Trim(dt.Rows(0)("wj_birthday") & "")
            Sex = Trim(dt.Rows(0)("wj_sex") & "")
        End If
        dt = Nothing
    End Sub
    ''' <summary>
    ''' One handler serves every conversion button; the button's Tag value picks the routine.
    ''' </summary>
    Private Sub cmdConv1_Click(sender As Object, e As EventArgs) Handles cmdConv22.Click, cmdConv21.Click, cmdConv13.Click, cmdConv12.Click, cmdConv4.Click, cmdConv3.Click, cmdConv2.Click, cmdConv1.Click, cmdConv23.Click, cmdConv11.Click, cmdConv32.Click, cmdConv31.Click

        Dim msCon As SqlClient.SqlConnection = Nothing
        ' This must run before the connection attempt because the server, database and login come
        ' from selR.
        selectRecordSetting()
        If CCX.SQLConnection(msCon, selR.Server, selR.Database, selR.ID, selR.Password) = False Then
            MsgBox("데이터베이스연결을 확인하세요.!!", vbInformation, "예 시 회 사 (주)")
            Exit Sub
        End If
        buttonEnabled(False)
        Try

        ' Val returns 0 for a missing or non-numeric Tag, which matches no case, so such a click
        ' only opens and closes the connection.
        Select Case Val(sender.Tag)
            Case 1
                '병원정보
                hospInfoConv(msCon)
            Case 2
                '시설정보 - 퇴사등을 제외
                doctorConv(msCon)
            Case 3
                '부서정보
                bsConv(msCon)
            Case 4
                '사업장기호
                saupKihoConv(msCon)
            Case 11
                '수진자등록
                injukConv(msCon)
            Case 12
                '수진자내역
                itConv(msCon)
            Case 13
                '상병코드
                sjcConv(msCon)
            Case 21
                '약품등록
                yakSugaConv(msCon)
            Case 22
                '물건등록
                mcConv(msCon)
            Case 23
                '용법코드
                yongbupConv(msCon)
            Case 31
                '장기요양급여
                ltcDrgConv(msCon)
            Case 32
                '혈압체온
                pneSepConv(msCon)
        End Select

        Finally
        ' There is no Catch, so an exception from a routine still passes through here, re-enabling
        ' the tab and closing the connection before it propagates.
        buttonEnabled(True)
        msCon.Close()
        msCon = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Writes hospital settings into the local setup table, using the source's institution code
    ''' table and the newest deduction summary row.
    ''' </summary>
    Private Sub hospInfoConv(msCon As SqlClient.SqlConnection) '병원정보
        Dim SelectQry As String
        Dim O_YAG As String
        Dim Wj04 As String

        Dim dt As DataTable
        Dim No_Yag As String = ""

        'setup table 생성
        CCP.TableExist(CCP.myCon, "", CCP.WSREC.DBDir, "setup", True)

        No_Yag = "01"

        SelectQry = " SELECT * FROM 요양기관기호 "
        dt = CCP.MSSQL_SELECT(msCon, SelectQry, "")
        ' With no institution code row, the routine exits without a message and writes nothing
        ' beyond ensuring the table exists.
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Exit Sub
        Else
            O_YAG = Trim(dt.Rows(0)("요양기관기호") & "")
        End If
        dt = Nothing

        Wj04 = O_YAG
        ' The institution code is stored under group "01", item "001".
        Call setupTableInsert(No_Yag, "001", Wj04)

        SelectQry = " SELECT * FROM 소득공제집계표 "
        SelectQry = SelectQry & " WHERE 요양기관기호 = '" & Replace(O_YAG, "'", "''") & "' "
        ' Sorting by claim number descending puts the most recent claim first, and only row 0 is
        ' read.
        SelectQry = SelectQry & " ORDER BY 청구번호 DESC "
        dt = CCP.MSSQL_SELECT(msCon, SelectQry, "")
        If dt.Rows.Count > 0 Then
            ' The name goes to four keys and the representative to three; each key pair receives
            ' its value through setupTableInsert.
            With dt.Rows(0)
                Wj04 = Trim(.Item("요양기관명칭") & "")
                setupTableInsert("00", "001", Wj04)
                setupTableInsert(No_Yag, "003", Wj04)
                setupTableInsert(No_Yag, "005", Wj04)
                Wj04 = Trim(.Item("대표자") & "")
                setupTableInsert(No_Yag, "006", Wj04)
                setupTableInsert(No_Yag, "015", Wj04)
                setupTableInsert(No_Yag, "024", Wj04)
                Wj04 = Trim(.Item("사업자등록번호") & "")
                setupTableInsert(No_Yag, "007", Wj04)
                Wj04 = Trim(.Item("연락처") & "")
                setupTableInsert(No_Yag, "008", Wj04)
                '병원구분정하기
                Select Case Trim(selR.hosGubun)
                    Case "0"    '의원급
                        setupTableInsert("00", "003", "")   '요양기관종류
                        setupTableInsert("00", "111", "")   '일괄적용년월
                        setupTableInsert(No_Yag, "013", "의원")     '병원구분(병원,의원,기타)
                        setupTableInsert(No_Yag, "014", "1")
                        setupTableInsert(No_Yag, "026", "")
                        setupTableInsert(No_Yag, "031", "L")
                        setupTableInsert(No_Yag, "032", "")
                    Case "1"    '의료원
                        setupTableInsert("00", "003", "")   '요양기관종류
                        setupTableInsert("00", "111", "")   '일괄적용년월
                        setupTableInsert(No_Yag, "013", "병원")     '병원구분(병원,의원,기타)
                        setupTableInsert(No_Yag, "014", "2")
                        setupTableInsert(No_Yag, "026", "")
                        setupTableInsert(No_Yag, "031", "M")
                        setupTableInsert(No_Yag, "032", "")
                    Case "2"    '요양병원
                        setupTableInsert("00", "003", "Y")   '요양기관종류
                        setupTableInsert("00", "111", "Y,20071231")   '일괄적용년월
                        setupTableInsert(No_Yag, "013", "병원")     '병원구분(병원,의원,기타)
                        setupTableInsert(No_Yag, "014", "2")
                        setupTableInsert(No_Yag, "026", "Y")
                        setupTableInsert(No_Yag, "031", "M")
                        setupTableInsert(No_Yag, "032", "")
                    Case "3"    '한방병원
                        setupTableInsert("00", "003", "Y,Y,Y")   '요양기관종류
                        setupTableInsert("00", "111", "")   '일괄적용년월
                        setupTableInsert(No_Yag, "013", "병원")     '병원구분(병원,의원,기타)
                        setupTableInsert(No_Yag, "014", "2")
                        setupTableInsert(No_Yag, "026", "")
                        setupTableInsert(No_Yag, "031", "M")
                        setupTableInsert(No_Yag, "032", "Y")
                End Select

                ' This key and the rest of this block are written only when a summary row exists.
                setupTableInsert(No_Yag, "043", "Y")

            End With

        End If
        dt = Nothing

        ' This is written in every run that gets past the institution code check, even when no
        ' summary row was found.
        setupTableInsert("00", "171", "Y")
        MsgBox("병원정보 변환이 완료되었습니다.!!", vbInformation, "예 시 회 사 (주)")

    End Sub
    ''' <summary>
    ''' Replaces the local doctor table with source staff rows whose workposition is set and whose
    ''' 직책 is one of the listed codes.
    ''' </summary>
    Private Sub doctorConv(msCon As SqlClient.SqlConnection)
        Dim SelectQry As String
        Dim dt As DataTable
        Dim TotCnt As Integer
        Dim Counter As Integer
        Dim drRec As CAS.doctorRecord = Nothing
        Dim InsertQry As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        '테이블 생성
        CCP.TableExist(CCP.myCon, "", CCP.WSREC.DBDir, "doctor", True)

        SelectQry = " SELECT * FROM 직원마스터 "
        SelectQry = SelectQry & " WHERE workposition NOT IN ('0','') "
        SelectQry = SelectQry & " AND 직책 IN ( '01', '014', '03', '034', '13', '033' ) "
        SelectQry = SelectQry & " ORDER BY workposition ASC "
        dt = CCP.MSSQL_SELECT(msCon, SelectQry, "")
        ' Returning here, before the DELETE, leaves existing local doctor rows untouched when the
        ' source has none.
        If dt.Rows.Count < 1 Then
            MsgBox("의사정보 자료가 없습니다.!!", vbInformation, "예 시 회 사 (주)")
            dt = Nothing
            Exit Sub
        Else

            ' Clearing first keeps this run's inserts from being added to rows left by an earlier
            ' run.
            InsertQry = " DELETE FROM doctor "
            CCP.My_EXECUTE(CCP.myCon, InsertQry, CCP.WSREC.DBDir)

            TotCnt = dt.Rows.Count
            Counter = 0

            For Each ro As DataRow In dt.Rows
                ' DoEvents lets the progress bar repaint during the loop; the caller has already
                ' disabled the tab.
                System.Windows.Forms.Application.DoEvents()
                Counter += 1

                ' Initialize resets the record on each iteration so no value carries over from the
                ' previous row.
                drRec.Initialize()
                ' Val followed by the "00" format pads the position to two digits, e.g. "3"
                ' becomes "03".
                drRec.Code = Format(Val(ro("workposition")), "00")
                ' Dashes are stripped so that a dashed date becomes eight digits.
                drRec.Ymd = Replace(Trim(ro("입사일") & ""), "-", "")
                drRec.Jungji = Replace(Trim(ro("퇴사일") & ""), "-", "")
                drRec.Name = Trim(ro("성명") & "")
                drRec.Myung = Trim(ro("성명") & "")
                drRec.Meonheo = Trim(ro("의사면허번호") & "")
                ' A department that Val reads as 0, including empty or non-numeric text, gets the
                ' default "23".
                drRec.Kwamok = Format(Val(Trim(ro("소속부서") & "")), "00")
                If Val(drRec.Kwamok) = 0 Then
                    drRec.Kwamok = "23"
                End If
                drRec.Jinryogye = "2"
                drRec.Tel = ""
                drRec.hpTel = ""
                drRec.Email = ""
                drRec.Post = ""
                drRec.Bunji = ""
                drRec.University = ""
                drRec.Hakbun = ""
                drRec.Etc1 = ""
                drRec.Etc2 = ""
                drRec.Etc3 = "0"
                drRec.User = ""
                drRec.Sign = ""
                drRec.Etc4 = ""
                drRec.Etc5 = ""
                drRec.Etc6 = ""
                drRec.skKwamok = "00"
                drRec.Etc7 = ""
                drRec.Etc8 = ""
                drRec.Etc9 = ""
                drRec.Etc10 = ""

                Select Case Trim(selR.hosGubun)
                    Case "3" '한방병원
                        ' The padded two-digit strings compare as text, so codes "80" to "99" take
                        ' the 한의사 branch; for hosGubun "3" that branch gets Saup "01", otherwise
                        ' "02".
                        If Trim(drRec.Kwamok) >= "80" Then
                            drRec.Saup = "01"
                            drRec.Jong = "한의사"
                            drRec.Kind = "3"
                        Else
                            drRec.Saup = "02"
                            drRec.Jong = "의사"
                            drRec.Kind = "1"
                        End If
                    Case Else
                        If Trim(drRec.Kwamok) >= "80" Then
                            drRec.Saup = "02"
                            drRec.Jong = "한의사"
                            drRec.Kind = "3"
                        Else
                            drRec.Saup = "01"
                            drRec.Jong = "의사"
                            drRec.Kind = "1"
                        End If
                End Select

                doctorTableInsert(drRec)

                With motherForm.barSub
                    ' This is the percent done; e.g. row 3 of 8 gives 37.5, which CLng rounds to
                    ' 38.
                    .Value = CLng((Counter / TotCnt) * 100)
                    .Text = .Value & " %"
                End With

            Next
        End If
        dt = Nothing

        MsgBox("의사정보 변환이 완료되었습니다.!!", vbInformation, "예 시 회 사 (주)")

    End Sub
    ''' <summary>
    ''' Builds a jhRecord from the three arguments and hands it to CCX.jhTableInsert.
    ''' </summary>
    Private Sub jhAdd(Saupkiho As String, SaupMyung As String, Yuhyung As String)
        Dim drRec As CAS.jhRecord

        drRec.Initialize()
        drRec.saupKiho = Saupkiho
        drRec.saupMyung = SaupMyung
        drRec.Yuhyung = Yuhyung

        CCX.jhTableInsert(drRec)
    End Sub
End Class
