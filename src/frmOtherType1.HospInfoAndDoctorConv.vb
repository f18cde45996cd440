' Converts rows from older tables into the current schema. Ten conversion buttons share one click
' handler, which reads each button's Tag to pick a routine and keeps the buttons disabled while it
' runs. Routines read source rows with My_SELECT over the shared myCon connection, write them
' through insert helpers such as setupTableInsert and doctorTableInsert, and show progress on
' motherForm. Small helpers turn one source row or code into target values, and patient1Seek and
' usrYuhyungSeek hand their results back through ByRef parameters.
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports pelnodexModCommon

Partial Public Class frmOtherType1
    Inherits DevComponents.DotNetBar.OfficeForm
    Private Sub cmdConv1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        cmdConv1.Click, cmdConv2.Click, cmdConv3.Click,
        cmdConv4.Click, cmdConv5.Click, cmdConv6.Click,
        cmdConv7.Click, cmdConv8.Click, cmdConv9.Click,
        cmdConv10.Click
        selectRecordSetting()
        buttonEnabled(False)

        ' Val turns the Tag text into a number. A Tag that is empty or not numeric gives 0, which
        ' matches no case, so nothing is converted and the buttons are simply enabled again.
        Select Case Val(sender.Tag)
            Case 1
                hospInfoConv()
            Case 2
                doctorConv()
            Case 3
                injukConv("patient", False)

            Case 4
                injukConv1()
            Case 5
                itConv()
            Case 6
                yakSugaConv()
            Case 7
                mcConv()
            Case 8
                yongbupConv()
            Case 9
                ldrgConv()
            Case 10
                bsConv()
        End Select
        buttonEnabled(True)
    End Sub

    Private Sub hospInfoConv()
        Dim strSQL As String
        Dim dt As DataTable
        Dim uData As String
        TableExist(myCon, "", WSREC.DBDir, "setup", True)


        ' Only one source row is used: the one with the largest 필드17. Any other hosinfo rows are
        ' ignored.
        strSQL = " SELECT * FROM hosinfo "
        strSQL = strSQL & " ORDER BY 필드17 DESC "
        strSQL = strSQL & " LIMIT 1 "
        dt = My_SELECT(myCon, strSQL, "test")

        If dt.Rows.Count > 0 Then
            Dim mRow As DataRow = dt.Rows(0)
            uData = Trim(mRow("필드1") & "")
            setupTableInsert("01", "001", uData)
            uData = Trim(mRow("필드2") & "")
            ' One source value can feed several setup keys. 필드2 goes to group "00" key "001" and
            ' to group "01" keys "003" and "005".
            setupTableInsert("00", "001", uData)
            setupTableInsert("01", "003", uData)
            setupTableInsert("01", "005", uData)

            uData = Trim(mRow("필드3") & "")
            setupTableInsert("01", "006", uData)
            setupTableInsert("01", "015", uData)
            setupTableInsert("01", "024", uData)

            uData = Trim(mRow("필드4") & "")
            setupTableInsert("01", "025", uData)

            uData = Trim(mRow("필드5") & "")
            setupTableInsert("01", "011", uData)

            uData = Trim(mRow("필드6") & "")
            setupTableInsert("01", "012", uData)

            uData = Trim(mRow("필드7") & "")
            setupTableInsert("01", "008", uData)

            uData = Trim(mRow("필드11") & "")
            setupTableInsert("01", "007", uData)

            ' For hosGubun "0" and "1", keys "111" and "026" are blanked and "031" gets "L" or
            ' "M". Any other value, including empty, sets the "Y" flags and "M".
            Select Case Trim(selR.hosGubun)
                Case "0"
                    setupTableInsert("00", "111", "")
                    setupTableInsert("01", "026", "")
                    setupTableInsert("01", "031", "L")

                Case "1"
                    setupTableInsert("00", "111", "")
                    setupTableInsert("01", "026", "")
                    setupTableInsert("01", "031", "M")

                Case Else
                    setupTableInsert("00", "111", "Y,20071231")
                    setupTableInsert("01", "026", "Y")
                    setupTableInsert("01", "031", "M")

            End Select
        End If
        dt = Nothing

        ' The completion message appears even when hosinfo had no rows and nothing was written.
        MsgBox("병원정보 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "샘 플 메 디 (주)")


    End Sub

    Private Sub doctorConv()
        Dim strSQL As String
        Dim dt As DataTable
        Dim TotCNT, i As Integer
        Dim uData As String
        Dim doctorR As New doctorRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        TableExist(myCon, "", WSREC.DBDir, "doctor", True)


        strSQL = " SELECT * FROM userinfo "
        strSQL = strSQL & " WHERE 필드11 = '1' "
        strSQL = strSQL & " ORDER BY 필드1 ASC "
        dt = My_SELECT(myCon, strSQL, "test")

        ' The check comes before the DELETE, so an empty source leaves the existing doctor rows in
        ' place.
        If dt.Rows.Count < 1 Then
            MsgBox("의사정보 자료가 없습니다.!!", MsgBoxStyle.Information, "샘 플 메 디 (주)")
            dt = Nothing
            Exit Sub
        End If

        ' Existing doctors under "01" are removed first, so the renumbered rows below do not pile
        ' up on top of an earlier run's rows.
        strSQL = " DELETE FROM doctor "
        strSQL = strSQL & " WHERE doctor_saup = '01' "
        My_EXECUTE(myCon, strSQL, WSREC.DBDir)

        TotCNT = dt.Rows.Count
        i = 0
        For Each mRow As DataRow In dt.Rows
            Application.DoEvents()
            i = i + 1
            With doctorR
                .Initialize()
                ' The old code is kept in Etc10 because Code is replaced with a new sequence
                ' number.
                uData = Trim(mRow("필드1") & "")  '이전 의사코드
                ' Codes are reassigned by position in 필드1 order: the first row gets "01" and the
                ' ninth gets "09". From the 100th row on, Format gives three digits.
                .Code = Format(i, "00")
                .Ymd = "19950101"
                .Saup = "01"
                .Jungji = ""
                .Name = Trim(mRow("필드3") & "")
                .Myung = .Name
                .Meonheo = Trim(mRow("필드18") & "")
                .Kwamok = "23"
                .Jong = "의사"
                .Jinryogye = "2"
                .Tel = ""
                .hpTel = ""
                .Email = ""

                .Post = ""
                .Bunji = ""
                .University = ""

                .Hakbun = ""
                .Etc1 = ""
                .Etc2 = Replace(Trim(mRow("필드6") & ""), "-", "")
                .Etc3 = "0"
                .User = ""
                .Sign = ""
                .Etc4 = ""
                .Etc5 = ""
                .Etc6 = ""
                .Kind = "1"
                .skKwamok = "00"
                .Etc7 = ""
                .Etc8 = ""
                .Etc9 = ""
                .Etc10 = uData
            End With

            doctorTableInsert(doctorR)

            With motherForm.barSub
                ' Progress is rows done over the total. For example, 3 of 8 rows gives 37.5, which
                ' CLng rounds to 38, and the last row gives 100.
                .Value = CLng((i / TotCNT) * 100)
                .Text = .Value & " %"
            End With
        Next
        dt = Nothing

        MsgBox("의사정보 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "샘 플 메 디 (주)")


    End Sub
    Private Sub wjAlter()

        Dim sTxt As String
        ' Any error raised by the ALTER is ignored, so the routine returns quietly whether or not
        ' the index was added.
        On Error Resume Next
        sTxt = " ALTER TABLE wj "
        sTxt = sTxt & " ADD INDEX wjxray2 ( wj_xray ) "
        My_EXECUTE(myCon, sTxt, WSREC.DBDir)
        On Error GoTo 0

    End Sub

    Private Sub jhAdd(Saupkiho As String, SaupMyung As String, Yuhyung As String)
        Dim jhR As New jhRecord

        ' Fields not set here keep whatever Initialize gives them.
        With jhR
            .Initialize()
            .saupKiho = Saupkiho
            .saupMyung = SaupMyung
            .Yuhyung = Yuhyung

        End With
        jhTableInsert(jhR)
    End Sub

    Private Sub CharChartSave(dR As DataRow)
        ' The array has one slot per column, in column order, so PatSave receives values in the
        ' row's column order.
        Dim Arr(0 To dR.Table.Columns.Count - 1) As String
        Dim i As Integer

        For i = 0 To Arr.Length - 1
            ' Appending "" turns a DBNull into an empty string before Trim.
            Arr(i) = Trim(dR(i) & "")
        Next
        PatSave("patientc", Arr)

    End Sub


    Private Sub patient1Seek(uChart As String, ByRef hpPhone As String, ByRef Fymd As String)
        Dim strSQL As String
        Dim dt As DataTable

        strSQL = " SELECT 필드5, 필드10, 필드21 FROM patient1 "
        strSQL = strSQL & " WHERE 필드1 = '" & MySqlHelper.EscapeString(uChart & "") & "' "
        dt = My_SELECT(myCon, strSQL, "test")

        ' When no row matches, the ByRef arguments are left as the caller passed them.
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Exit Sub
        End If

        ' Hyphens are removed from both the phone and the date-like field.
        hpPhone = Replace(Trim(dt.Rows(0)("필드5") & ""), "-", "")
        Fymd = Replace(Trim(dt.Rows(0)("필드10") & ""), "-", "")

        dt = Nothing

    End Sub

    ''' <summary>
    ''' Maps a one-character type code to a two-digit code. For some codes it also rewrites the
    ''' ByRef arguments, setting Jongbl only for "3" and "4" and saupKiho only for "0" and unmatched
    ''' codes.
    ''' </summary>
    Private Function usrYuhyungSeek(uYuhyung As String, ByRef Jongbl As String, _
                                Optional ByRef saupKiho As String = "", Optional ByRef jungNO As String = "", _
                                Optional ByRef upcheMyung As String = "", Optional ByRef sungKiho As String = "", _
                                Optional ByRef piboName As String = "", Optional Suname As String = "") As String
        Select Case Trim(uYuhyung)
            Case "0"    '0 : 한전
                saupKiho = "55"
                Return "06"
            Case "1"    '지역조합
                Return "04"
            Case "2"    '조합
                Return "04"
            Case "3"    '공단(지역)
                Jongbl = "1"
                Return "05"
            Case "4"    '공단(직장)
                Jongbl = "2"
                Return "05"
            ' The reads happen before the overwrites, so the order of these lines matters. With
            ' jungNO "A", piboName "B" and Suname "C", code "5" gives upcheMyung "A", sungKiho
            ' "B", jungNO "" and piboName "C". Code "6" swaps the first two, giving upcheMyung "B"
            ' and sungKiho "A".
            Case "5"    '공상 0: 공상 7 : 공상
                upcheMyung = Trim(jungNO)
                sungKiho = Trim(piboName)
                jungNO = ""
                piboName = Trim(Suname)
                Return "07"
            Case "6"    '자보 8 : 자보
                upcheMyung = Trim(piboName)
                sungKiho = Trim(jungNO)
                jungNO = ""
                piboName = Trim(Suname)
                Return "08"
            ' An unmatched or empty code is handled exactly like "0".
            Case Else
                saupKiho = "55"
                Return "06"
        End Select

    End Function

End Class
