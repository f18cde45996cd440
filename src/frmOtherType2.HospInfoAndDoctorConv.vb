' Converts data read over an Oracle connection into the local tables reached through myCon:
' hospital settings, doctors, and the other kinds chosen by button Tag. A shared button handler
' first copies the form's connection and option controls into selR and connects with it. It then
' disables the tab and runs one converter with that connection. Finally it re-enables the tab and
' closes the connection. The helper lookups map chart numbers and section codes, read patient
' details, and add records, for use by the converters.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports DevComponents.DotNetBar
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread
Imports System.Data.OracleClient
Imports pelnodexModCommon
Partial Public Class frmOtherType2
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Copies the form's inputs into the shared selR so that oracleConnect and the converters read
    ''' one consistent snapshot; it has to run before oracleConnect, which receives selR.
    ''' </summary>
    Private Sub selectRecordSetting()

        With selR
            .Server = Trim(txtServer.Text)
            .Database = Trim(txtDataBase.Text)
            .ID = Trim(txtID.Text)
            .Password = Trim(txtPassword.Text)
            ' hosGubun defaults to "0" and becomes "1" or "2" only when optMedical or optLongterm
            ' is checked; hospInfoConv branches on exactly these three values.
            .hosGubun = "0"

            If optMedical.Checked = True Then
                .hosGubun = "1"
            ElseIf optLongterm.Checked = True Then
                .hosGubun = "2"
            End If

            ' Only the first character of the combo text is kept, and anything other than "1" is
            ' forced to "0", so "2 ..." or an empty combo both give "0".
            .hanGubun = Strings.Left(cmbYh.Text, 1)
            If Trim(.hanGubun) <> "1" Then
                .hanGubun = "0"
            End If

            ' Saup keeps the first two characters of the combo text, so the combo items are
            ' expected to start with a two-character code.
            .Saup = Strings.Left(cmbSaup.Text, 2)

            .Weibgu = "0"
            If optIb.Checked = True Then
                .Weibgu = "1"
            ElseIf optWe.Checked = True Then
                .Weibgu = "2"
            End If

            ' Both dates are stored as yyyyMMdd strings, so they compare correctly as text.
            .Symd = Format(dtpSymd.Value, "yyyyMMdd")
            .Eymd = Format(dtpEymd.Value, "yyyyMMdd")

            .jinryoDelete = False
            If chkDel.Checked = True Then
                .jinryoDelete = True
            End If

            .autoSugaNotInsert = False
            If chkNotAuto.Checked = True Then
                .autoSugaNotInsert = True
            End If

            .yeweRegion = False
            If chkYewe.Checked = True Then
                .yeweRegion = True
            End If
        End With

    End Sub

    ''' <summary>
    ''' Disabling tabConv blocks every convert button at once, which keeps a second conversion from
    ''' starting while DoEvents in a converter lets clicks through.
    ''' </summary>
    Private Sub buttonEnabled(ByVal nEnabled As Boolean)
        tabConv.Enabled = nEnabled
    End Sub

    ''' <summary>
    ''' Pads numeric chart numbers to eight digits by value, so "0001" and "1" both become
    ''' "00000001"; non-numeric input is returned unchanged.
    ''' </summary>
    Private Function friposChartSeek(ByVal fChart As String) As String

        '프리포스 에서는 0001 같이 들어가는 경우 있으므로,,,,차트 번호를 찾아준다

        If IsNumeric(fChart) = True Then
            friposChartSeek = Format(Val(fChart), "00000000")
        Else
            friposChartSeek = fChart
        End If

    End Function

    ''' <summary>
    ''' Fills the four ByRef outputs from the first wj row matching the chart, or sets all of them
    ''' to empty strings when no row matches, so callers always get defined values.
    ''' </summary>
    Private Sub injukRead(ByVal Chart As String, ByRef Suname As String, ByRef Jumin As String, ByRef birthDay As String, ByRef Sex As String)

        '인적사항을 가져온다
        '--------------------------------------------------------------------------------------------------
        Dim ds As DataTable
        Dim SQL As String
        '--------------------------------------------------------------------------------------------------

        SQL = " SELECT wj_suname, " & Decryptsql("wj_jumin", "wj_jumin") &
              ", wj_birthday, wj_sex, wj_enctype FROM wj "

        ' Backslashes are doubled and single quotes doubled so the chart value can sit inside a
        ' MySQL string literal without ending it early.
        SQL = SQL & " WHERE wj_chart = '" & Replace(Replace(Chart, "\", "\\"), "'", "''") & "' "
        ds = My_SELECT(myCon, SQL, WSREC.DBDir)

        If ds.Rows.Count < 1 Then
            Suname = ""
            Jumin = ""
            birthDay = ""
            Sex = ""
        Else
            Suname = Trim(ds.Rows(0).Item("wj_suname") & "")
            ' The jumin column, selected through Decryptsql, is passed together with wj_enctype to
            ' DecryptValue to produce the returned value.
            Jumin = DecryptValue(Trim(ds.Rows(0).Item("wj_jumin") & ""), Trim(ds.Rows(0).Item("wj_enctype") & ""))
            birthDay = Trim(ds.Rows(0).Item("wj_birthday") & "")
            Sex = Trim(ds.Rows(0).Item("wj_sex") & "")

        End If

        ds = Nothing
    End Sub

    ''' <summary>
    ''' One handler serves all thirteen convert buttons; the clicked button's Tag selects the
    ''' converter, and late binding on sender is allowed because Option Strict is Off.
    ''' </summary>
    Private Sub cmdConv1_Click(sender As Object, e As EventArgs) _
        Handles cmdConv9.Click, cmdConv10.Click, cmdConv8.Click, cmdConv7.Click, cmdConv6.Click,
                cmdConv5.Click, cmdConv4.Click, cmdConv3.Click, cmdConv2.Click, cmdConv1.Click, cmdConv13.Click, cmdConv12.Click, cmdConv11.Click


        Dim orCon As OracleConnection = Nothing

        ' selR must be filled before connecting, because oracleConnect takes it as the connection
        ' settings.
        selectRecordSetting()
        '--------------------------------------------------------------------------------------------------
        If oracleConnect(selR, orCon) = False Then
            ' On a failed connection the handler leaves before disabling the tab, so the Finally
            ' block, which closes orCon, is never reached with an unopened connection.
            Exit Sub
        End If
        buttonEnabled(False)

        Try
        ' A Tag that is missing or outside 1–13 gives a Val with no matching Case, so nothing
        ' converts, but the Finally block still re-enables the tab and closes the connection.
        Select Case Val(sender.Tag)
            Case 1      '병원정보 변환 부분
                hospInfoConv(orCon)
            Case 2      '의사 정보 변환 부분
                doctorConv(orCon)
            Case 3
                bsConv(orCon)       '직원 정보 변환 부분
            Case 4
                saupKihoConv(orCon) '사업기호 변환 부분
            Case 5      '환자 인적사항 변환 부분
                injukConv(orCon)
            Case 6      '처방 정보 변환 부분
                itConv(orCon)
            Case 9
                pneSepConv(orCon)
            Case 7      '진료의뢰서 정보 변환 부분
                ' Case 7 is the only converter called without the Oracle connection.
                itConsultConv()
            Case 8      '장기요양 상세내역 변환
                ltcDrgConv(orCon)
            Case 10     '약품코드 변환
                yakSugaConv(orCon)
            Case 11     '보험환자 변환 
                mcConv(orCon)
            Case 12     '약품코드 변환 묶음
                yakSugaConvH(orCon)
            Case 13     '보험환자 변환 묶음
                mcConvH(orCon)
        End Select
        '--------------------------------------------------------------------------------------------------
        Finally
        buttonEnabled(True)
        orCon.Close()
        orCon = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Reads every bas000t row and writes its fields as numbered setup keys under a section chosen
    ''' per row; keys under section "00" are shared, so each row rewrites them.
    ''' </summary>
    Private Sub hospInfoConv(ByVal orCon As OracleConnection)

        Dim ds As DataTable
        Dim SQL As String


        Dim GigiGubun As String
        Dim fieldValue As String
        Dim hospNo As String
        '--------------------------------------------------------------------------------------------------

        GigiGubun = ""
        hospNo = ""

        TableExist(myCon, "", WSREC.DBDir, "setup", True)
        '--------------------------------------------------------------------------------------------------
        SQL = " SELECT * FROM bas000t "

        ' Rows come in descending hspcode order, so for the shared "00" keys the row with the
        ' lowest hspcode is the last one written.
        SQL = SQL & " ORDER BY hspcode DESC "
        ds = or_Select(orCon, SQL)

        If ds.Rows.Count > 0 Then

            For Each dr As DataRow In ds.Rows
                GigiGubun = Trim(dr("yhflag") & "")

                ' yhflag 2 sends the row to section "01", and any other value, including empty, to
                ' "02".
                If Val(GigiGubun) = 2 Then
                    hospNo = "01"
                Else

                    hospNo = "02"

                End If

                fieldValue = Trim(dr("treatcode") & "")
                setupTableInsert(hospNo, "001", fieldValue)      '면허번호1
                fieldValue = Trim(dr("indcode") & "")
                setupTableInsert(hospNo, "002", fieldValue)      '사업자번호
                fieldValue = Trim(dr("treatname") & "")
                setupTableInsert("00", "001", fieldValue)          '병원명
                setupTableInsert(hospNo, "003", fieldValue)      '상호
                setupTableInsert(hospNo, "005", fieldValue)      '병원명
                fieldValue = Trim(dr("chairman") & "")
                setupTableInsert(hospNo, "006", fieldValue)      '대표의사성명
                setupTableInsert(hospNo, "015", fieldValue)      '의료기관장
                setupTableInsert(hospNo, "024", fieldValue)      '병원장
                fieldValue = Trim(dr("wrkrecno") & "")
                setupTableInsert(hospNo, "007", fieldValue)      '노양연금번호
                fieldValue = Trim(dr("reqtelno") & "")
                setupTableInsert(hospNo, "008", fieldValue)      '청구지전화번호
                fieldValue = Trim(dr("zipcode") & "")
                setupTableInsert(hospNo, "011", fieldValue)      '우편번호
                fieldValue = Trim(dr("address1") & "")
                setupTableInsert(hospNo, "012", fieldValue)      '주소
                fieldValue = Trim(dr("requester") & "")
                setupTableInsert(hospNo, "024", fieldValue)      '청구직원성명
                fieldValue = Trim(dr("reqjumin") & "")
                setupTableInsert(hospNo, "025", fieldValue)      '주민번호

                ' Key 032 is set to "Y" only for yhflag exactly "1", which also lands in section
                ' "02".
                If Trim(GigiGubun) = "1" Then

                    setupTableInsert(hospNo, "032", "Y")

                End If

                ' The clinic kind from selectRecordSetting decides keys 013, 014, 026, 031 and the
                ' shared 111: "0" writes the clinic set with 031 "L", "1" the hospital set with
                ' 031 "M", and "2" also writes "M" and sets 026 to "Y" and 111 to a fixed
                ' Y-prefixed value.
                If Trim(selR.hosGubun) = "0" Then
                    setupTableInsert("00", "111", "")
                    setupTableInsert(hospNo, "013", "의원")
                    setupTableInsert(hospNo, "014", "1")
                    setupTableInsert(hospNo, "026", "")
                    setupTableInsert(hospNo, "031", "L")

                ElseIf Trim(selR.hosGubun) = "1" Then   '병원
                    setupTableInsert("00", "111", "")
                    setupTableInsert(hospNo, "013", "병원")
                    setupTableInsert(hospNo, "014", "2")
                    setupTableInsert(hospNo, "026", "")
                    setupTableInsert(hospNo, "031", "M")
                Else
                    setupTableInsert("00", "111", "Y,20071231")
                    setupTableInsert(hospNo, "013", "병원")
                    setupTableInsert(hospNo, "014", "2")

                    setupTableInsert(hospNo, "026", "Y")
                    setupTableInsert(hospNo, "031", "M")

                End If

                setupTableInsert(hospNo, "043", "Y")

            Next dr


        End If

        ds = Nothing
        '-------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------
        MsgBox("병원정보 변환이 완료되었습니다.!!", 64 + vbOKOnly, "새 벽 시 스 템")
        '-------------------------------------------------------------------------------------

    End Sub
    ''' <summary>
    ''' Joins bas100t to sys040t by doctor code, keeps only deptflag 1 rows, and inserts one
    ''' doctorRecord per row while advancing the main form's progress bar.
    ''' </summary>
    Private Sub doctorConv(ByVal orCon As OracleConnection)

        '-------------------------------------------------------------------------------------
        Dim ds As DataTable
        Dim SQL As String

        Dim drRecord As doctorRecord

        Dim itemValue As String

        '-------------------------------------------------------------------------------------
        drRecord = New doctorRecord

        ' The progress bar and both info labels are reset first so an earlier run's text does not
        ' stay on screen.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        '-------------------------------------------------------------------------------------
        TableExist(myCon, "", WSREC.DBDir, "doctor", True)
        '-------------------------------------------------------------------------------------
        SQL = " SELECT a.deptcode AS deptcode, a.startdate AS startdate, a.deptkornam AS deptkornam, b.username AS username, b.licenceno AS licenceno, "
        SQL = SQL & " a.reqdept AS reqdept, a.enddate AS enddate "
        SQL = SQL & " FROM bas100t a, sys040t b "
        SQL = SQL & " WHERE a.doctorcode = B.user_id "
        SQL = SQL & " AND a.deptflag = 1 "

        SQL = SQL & " ORDER BY a.deptcode ASC "
        ds = or_Select(orCon, SQL)
        '--------------------------------------------------------------------------------------------------
        If ds.Rows.Count < 1 Then
            MsgBox("의사정보 자료가 없습니다.!!", 64, "새 벽 시 스 템")
            ds = Nothing
            Exit Sub
        End If


        Dim iMaxCount As Integer = ds.Rows.Count
        Dim iCount As Integer = 0
        For Each dr As DataRow In ds.Rows

            ' DoEvents lets the form repaint the progress bar during the loop.
            Application.DoEvents()

            iCount = iCount + 1

            ' The same drRecord object is reused, so Initialize clears the previous row's values
            ' before any field is set.
            drRecord.Initialize()

            ' itemValue holds deptcode; it becomes Code and is also stored in Etc10.
            itemValue = Trim(dr("deptcode") & "")       '원장님 면허번호
            drRecord.Code = itemValue

            drRecord.Ymd = Trim(dr("startdate") & "")
            drRecord.Jungji = Trim(dr("enddate") & "")
            drRecord.Name = Trim(dr("username") & "")

            drRecord.Myung = Trim(dr("deptkornam") & "")
            drRecord.Meonheo = Trim(dr("licenceno") & "")
            '-------------------------------------------------------------------------------------
            drRecord.Kwamok = Trim(dr("reqdept") & "")

            drRecord.Jinryogye = "2"
            drRecord.Tel = ""
            drRecord.hpTel = ""
            drRecord.Email = ""
            drRecord.Post = ""
            drRecord.Bunji = ""
            drRecord.University = ""
            drRecord.Hakbun = ""
            drRecord.Etc1 = ""
            drRecord.Etc2 = ""
            drRecord.Etc3 = "0"
            drRecord.User = ""
            drRecord.Sign = ""
            drRecord.Etc4 = ""
            drRecord.Etc5 = ""
            drRecord.Etc6 = ""

            drRecord.skKwamok = "00"
            drRecord.Etc7 = ""
            drRecord.Etc8 = ""
            drRecord.Etc9 = ""

            drRecord.Etc10 = itemValue  '면허번호 대신에 뺏던 과목을 넣어준다

            ' This is a string comparison, so "81" and also "9" take the first branch, while "79"
            ' takes the second.
            If Trim(drRecord.Kwamok) >= "80" Then
                drRecord.Saup = "02"
                drRecord.Jong = "한의사"
                drRecord.Kind = "3"
            Else
                drRecord.Saup = "01"
                drRecord.Jong = "의사"
                drRecord.Kind = "1"
            End If
            '-------------------------------------------------------------------------------------
            doctorTableInsert(drRecord)


            With motherForm.barSub
                ' The percentage is the row count so far over the total; with 3 of 8 rows, 37.5
                ' rounds through CLng to 38.
                .Value = CLng(iCount / iMaxCount * 100)
                .Text = .Value & " %"
            End With
        Next

        ds = Nothing
        '-------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------
        MsgBox("의사정보 변환이 완료되었습니다.!!", 64, "새 벽 시 스 템")
        '-------------------------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Adds the wjxray2 index on wj_xray; On Error Resume Next discards any error from the ALTER,
    ''' so running it when the index already exists does not stop the caller.
    ''' </summary>
    Private Sub wjAlter()

        '환자인적사항 인덱스 추가
        '-------------------------------------------------------------------------------------
        Dim SQL As String
        '-------------------------------------------------------------------------------------
        On Error Resume Next
        '-------------------------------------------------------------------------------------
        SQL = " ALTER TABLE wj "
        SQL = SQL & " ADD INDEX wjxray2 ( wj_xray ) "
        My_EXECUTE(myCon, SQL, WSREC.DBDir)
        '-------------------------------------------------------------------------------------
        On Error GoTo 0
    End Sub
    '사업기호 추가
    Private Sub jhAdd(ByVal Saupkiho As String, ByVal SaupMyung As String, ByVal Yuhyung As String)

        Dim jRecord As jhRecord

        jRecord = New jhRecord

        jRecord.Initialize()

        jRecord.saupKiho = Saupkiho
        jRecord.saupMyung = SaupMyung
        jRecord.Yuhyung = Yuhyung

        jhTableInsert(jRecord)


    End Sub
    ''' <summary>
    ''' Looks up the chart in patient1 in the "test" database rather than WSREC.DBDir; the ByRef
    ''' outputs are set only when a row is found, otherwise the caller's values stay as they were.
    ''' </summary>
    Private Sub patient1Seek(ByVal uChart As String, ByRef hpPhone As String, ByRef Fymd As String)

        '--------------------------------------------------------------------------------------------------
        Dim ds As DataTable
        Dim SQL As String
        '--------------------------------------------------------------------------------------------------

        SQL = " SELECT 필드5, 필드10, 필드21 FROM patient1 "
        SQL = SQL & " WHERE 필드1 = '" & Replace(Replace(uChart, "\", "\\"), "'", "''") & "' "

        ds = My_SELECT(myCon, SQL, "test")

        If ds.Rows.Count < 1 Then
            ds = Nothing
            Exit Sub
        End If

        ' Hyphens are removed, so "010-1234-5678" comes back as "01012345678", and a dashed date
        ' as eight digits.
        hpPhone = Replace(Trim(ds.Rows(0).Item("필드5") & ""), "-", "")
        Fymd = Replace(Trim(ds.Rows(0).Item("필드10") & ""), "-", "")

        ds = Nothing
    End Sub
    ''' <summary>
    ''' Maps a section code to a two-digit type code and resets the three optional outputs to "",
    ''' "0" and "0" before the Select.
    ''' </summary>
    Private Function friposYuhyungSeek(ByVal Section As String, Optional ByRef Jongbl As String = "", Optional ByRef Gongsang As String = "", Optional ByRef Huhyu As String = "") As String

        '--------------------------------------------------------------------------------------------------
        Jongbl = ""

        Gongsang = "0"
        Huhyu = "0"

        ' Examples: "35" returns "04" with Gongsang "C", "43" returns "08" with Huhyu "9", "52"
        ' returns "05" with Jongbl "2", and an unlisted code such as "" returns "06" with the
        ' defaults.
        Select Case Trim(Section)
            Case "12", "13", "19"
                friposYuhyungSeek = "09"

            Case "21"
                friposYuhyungSeek = "07"

            Case "31"
                friposYuhyungSeek = "04"

            Case "35"
                friposYuhyungSeek = "04"
                Gongsang = "C"

            Case "36"
                friposYuhyungSeek = "04"
                Gongsang = "E"

            Case "38"
                friposYuhyungSeek = "04"
                Gongsang = "F"

            Case "41"
                friposYuhyungSeek = "08"

            Case "42"
                friposYuhyungSeek = "04"
                Gongsang = "1"

            Case "43"
                friposYuhyungSeek = "08"
                Huhyu = "9"

            Case "51"
                friposYuhyungSeek = "05"
                Jongbl = "1"

            Case "52"
                friposYuhyungSeek = "05"
                Jongbl = "2"

            Case "54"
                friposYuhyungSeek = "05"
                Jongbl = "4"

            Case "55"
                friposYuhyungSeek = "05"
                Jongbl = "5"

            Case "56", "58"
                friposYuhyungSeek = "05"
                Jongbl = "7"

            Case Else
                friposYuhyungSeek = "06"

        End Select

        '--------------------------------------------------------------------------------------------------
    End Function

End Class
