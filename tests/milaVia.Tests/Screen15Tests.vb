' Screen 15 (frmOtherType15, 지누스): each job run from the screen as the main window opens it. The source
' is an Excel sheet that the tests write and upload through the screen into test.eonmlist (charts 159...,
' the only rows removed there); the jobs write into this part's own target database s15milavia, where
' WSREC.DBDir points during each test.
Public Class Screen15Tests
    Implements IDisposable

    Private Const Target As String = "s15milavia"
    Private ReadOnly saved As pelnodexVarSetup.clsVarSetup.SuRec
    Private ReadOnly main As frmOtherConversion
    Private ReadOnly screen As frmOtherType15
    Private ReadOnly sheet As String = IO.Path.Combine(IO.Path.GetTempPath(), "s15eonm.xlsx")

    Public Sub New()
        Connect()
        saved = WSREC
        My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & Target, "test")
        My_EXECUTE(myCon, "CREATE DATABASE " & Target, "test")
        WSREC.DBDir = Target
        RemoveSource()
        ComNameSeek()
        ' As frmOtherConversion.subFormLoad opens the screen.
        main = New frmOtherConversion()
        main.Show()
        screen = New frmOtherType15()
        OpenInMainWindow(main, screen)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Release(main)
        RemoveSource()
        My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & Target, "test")
        WSREC = saved
        IO.File.Delete(sheet)
    End Sub

    Private Sub RemoveSource()
        If My_SELECT(myCon, "SHOW TABLES LIKE 'eonmlist'", "test").Rows.Count > 0 Then
            My_EXECUTE(myCon, "DELETE FROM eonmlist WHERE el_chart LIKE '159%'", "test")
        End If
    End Sub

    Private Function Rows(sql As String, Optional db As String = Target) As String()
        Return My_SELECT(myCon, sql, db).Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) v & ""))).ToArray()
    End Function

    ''' <summary>One row of the export: the 31 columns, with the values the tests vary.</summary>
    Private Function Patient(no As Integer, room As String, chart As String, name As String, jumin As String, ibymd As Object, teymd As Object,
                             yuhyung As String, Optional chojae As String = "신환", Optional ibLoad As String = "", Optional otherIlsu As Integer = 0) As Object()
        Return New Object() {no, "3병동", room, chart, name, jumin, New Date(1959, 1, 1), "65", "남", ibymd, teymd, 10, otherIlsu, "", "내과", "김의사",
                             chojae, ibLoad, yuhyung, "", "", "", "", "", "02-159-0000", "서울시 " & name, "", "", "", "메모 " & name, "010-1590-0000"}
    End Function

    ''' <summary>Clicks a button; returns the texts of the message boxes it showed.</summary>
    Private Function Click(button As Button) As List(Of String)
        Return Dialogs.Answer(Sub() button.PerformClick())
    End Function

    ''' <summary>Writes the sheet (a header row, then rows) and uploads it.</summary>
    Private Function Upload(ParamArray patients As Object()()) As List(Of String)
        WriteXlsx(sheet, "yyyy.mm.dd", {New Object() {"No", "병동", "병실", "차트번호", "성명"}}.Concat(patients).ToArray())
        Return UploadFile(sheet)
    End Function

    ''' <summary>Clicks 엑셀업로드; the file dialog keeps the name given and is closed as it opens.</summary>
    Private Function UploadFile(path As String) As List(Of String)
        screen.fdlgConv.FileName = path
        Dim shown As List(Of String) = Nothing
        WithFileDialog(Sub() shown = Click(screen.cmdConv0), DialogResult.OK)
        Return shown
    End Function

    <Fact>
    Public Sub Excel_upload_stages_the_sheet_in_test_eonmlist()
        Dim shown = Upload(Patient(1, "305", "15900001", "김일오", "590101-1234567", New Date(2024, 1, 15), New Date(2024, 3, 10), "보험"),
                           Patient(2, "306", "", "빈차트", "590303-1234567", New Date(2024, 1, 15), "", "보험"),
                           Patient(3, "1201", "1590002", "이일오", "590202-2234567", "2024.02.01", "2999.12.31", "보호1종", "재진", "외래", 5))
        Assert.Equal({"인적사항파일 업로드가 완료되었습니다.!!"}, shown)
        ' The row without a chart counts towards the bar but is not staged; the bar divides by rows + 1.
        Assert.Equal(75, main.barSub.Value)
        Assert.True(screen.tabConv.Enabled)
        ' Hyphens leave the resident number and dots the dates, whether the cell is a date or text.
        Assert.Equal({"1|305|15900001|김일오|5901011234567|19590101|20240115|20240310|0|신환||보험|02-159-0000|010-1590-0000",
                      "3|1201|1590002|이일오|5902022234567|19590101|20240201|29991231|5|재진|외래|보호1종|02-159-0000|010-1590-0000"},
                     Rows("SELECT el_no, el_room, el_chart, el_suname, " & Decryptsql("el_jumin") & ", el_birthday, el_ibymd, el_teymd, el_otherilsu, el_chojae, el_ibload, el_yuhyung, el_tel, el_hptel FROM eonmlist WHERE el_chart LIKE '159%' ORDER BY el_no", "test"))
    End Sub

    <Fact>
    Public Sub Patients_become_wj_and_bh_rows()
        ' A source chart already known through wj_xray keeps the chart it was given.
        TableExist(myCon, "", Target, "wj", True)
        My_EXECUTE(myCon, "INSERT INTO wj (wj_auto, wj_chart, wj_suname, wj_xray) VALUES (7, '15909999', '옛이름', '1593')", Target)
        Upload(Patient(1, "305", "15900001", "김일오", "590101-1234567", New Date(2024, 1, 15), New Date(2024, 3, 10), "보험"),
               Patient(2, "306", "1590002", "이일오", "590202-2234567", New Date(2024, 2, 1), "", "보호2종"),
               Patient(3, "307", "1593", "박일오", "590303-1234567", New Date(2024, 3, 1), "", "일반"))
        Assert.Equal({"인적사항변환이 완료되었습니다.!!!"}, Click(screen.cmdConv1))
        Assert.Equal("인적사항변환(3/3) => 차트번호:15909999  수진자명:박일오", main.lblInfoSub.Text)
        Assert.Equal(100, main.barSub.Value)
        ' A numeric chart not yet known is padded to eight digits; the source chart is kept in wj_xray.
        Assert.Equal({"7|15909999|박일오|5903031234567|20240301|20240301|1593|서울시 박일오|메모 박일오|010-1590-0000|19590101|남|23",
                      "8|15900001|김일오|5901011234567|20240115|20240115|15900001|서울시 김일오|메모 김일오|010-1590-0000|19590101|남|23",
                      "9|01590002|이일오|5902022234567|20240201|20240201|1590002|서울시 이일오|메모 이일오|010-1590-0000|19590101|남|23"},
                     Rows("SELECT wj_auto, wj_chart, wj_suname, " & Decryptsql("wj_jumin") & ", wj_fymd, wj_lymd, wj_xray, wj_juso, wj_chamgo, wj_hptel, wj_birthday, wj_sex, wj_kwamok FROM wj ORDER BY wj_auto"))
        ' 보험 is 04, 보호2종 05 with 종별 2, any other type 06 with business code 1.
        Assert.Equal({"01590002|20240201|05||1|이일오|2", "15900001|20240115|04||1|김일오|", "15909999|20240301|06|1|1|박일오|"},
                     Rows("SELECT bh_chart, bh_chymd, bh_yuhyung, bh_saupkiho, bh_kwange, bh_piboname, bh_jongbl FROM bh JOIN wj ON wj_auto = bh_wjauto ORDER BY bh_chart"))
    End Sub

    <Fact>
    Public Sub Admissions_become_it_ich_and_bsh_rows()
        TableExist(myCon, "", Target, "doctor", True)
        My_EXECUTE(myCon, "INSERT INTO doctor (doctor_code, doctor_ymd, doctor_kwamok) VALUES ('01', '20200101', '01')", Target)
        Upload(Patient(1, "305", "15900001", "김일오", "590101-1234567", New Date(2024, 1, 15), New Date(2024, 3, 10), "보험"),
               Patient(2, "1201", "1590002", "이일오", "590202-2234567", New Date(2024, 2, 1), New Date(2999, 12, 31), "보호1종", "재진", "외래"),
               Patient(3, "307", "15900003", "외래만", "590303-1234567", "", "", "보험"))
        Click(screen.cmdConv1)
        screen.optLocal.Checked = True
        Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(screen.cmdConv2))
        Assert.Equal("입퇴원변환 => (2/2)", main.lblInfoMain.Text)
        Assert.Equal("입퇴원변환 => 차트번호:01590002  수진자명:이일오  입원일자:2024년 02월 01일", main.lblInfoSub.Text)
        ' A discharge on 29991231 is an open stay (gubun 0); a discharged one is gubun 2 at 1200. The bed
        ' code is built from the room; 신환 is 1, 재진 2; only 외래 is admitted from outpatients (2).
        ' The name and resident number come from the patient's wj row; a row without admission date is left out.
        Assert.Equal({"01590002|20240201|2|0|이일오|5902022234567|||100120100|3|2|0",
                      "15900001|20240115|1|2|김일오|5901011234567|20240310|1200|300030500|3|1|0"},
                     Rows("SELECT it_chart, it_ibymd, it_chojae, it_gubun, it_suname, " & Decryptsql("it_jumin") & ", it_teymd, it_tetime, it_bscode, it_doload, it_ibload, it_etc2 FROM it ORDER BY it_chart"))
        Assert.Equal({"01590002|05|20240201||0||01|1", "15900001|04|20240115|20240310|2|1200|01|"},
                     Rows("SELECT ch_chart, ch_yuhyung, ch_startymd, ch_endymd, ch_gubun, ch_tetime, ch_kwamok, ch_etc2 FROM ich JOIN it ON it_auto = ch_itauto ORDER BY ch_chart"))
        Assert.Equal({"01590002|20240201|1200|100120100|01", "15900001|20240115|1200|300030500|01"},
                     Rows("SELECT bsh_chart, bsh_ymd, bsh_time, bsh_bscode, bsh_jinchal FROM bsh JOIN it ON it_auto = bsh_itauto ORDER BY bsh_chart"))
        Assert.Equal({"2|2|2"}, Rows("SELECT (SELECT COUNT(*) FROM itlog), (SELECT COUNT(*) FROM ichlog), (SELECT COUNT(*) FROM bshlog)"))
    End Sub

    <Fact>
    Public Sub Long_term_care_splits_a_stay_into_one_ich_row_a_month()
        Upload(Patient(1, "305", "15900001", "김일오", "590101-1234567", New Date(2024, 1, 15), New Date(2024, 3, 10), "보험"))
        ' 요양병원 is the screen's default institution type.
        Assert.True(screen.optLongterm.Checked)
        Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(screen.cmdConv2))
        Assert.Equal({"15900001|1"}, Rows("SELECT it_chart, it_etc2 FROM it"))
        ' The first month takes the place of the whole stay's row; only the last keeps the discharge.
        Assert.Equal({"20240115|20240131|1||1", "20240201|20240229|1||1", "20240301|20240310|2|1200|1"},
                     Rows("SELECT ch_startymd, ch_endymd, ch_gubun, ch_tetime, ch_etc4 FROM ich ORDER BY ch_startymd"))
    End Sub

    <Fact>
    Public Sub Jobs_stop_with_a_message_without_a_file_or_source_rows()
        ' No file chosen: nothing is staged, so the patient job finds no rows.
        Assert.Equal({"인적사항 엑셀파일을 선택하세요.!!"}, UploadFile(IO.Path.Combine(IO.Path.GetTempPath(), "s15-none.xlsx")))
        Assert.True(screen.tabConv.Enabled)
        Assert.Equal({"변환할 인적사항이 없습니다.!!"}, Click(screen.cmdConv1))
        ' Rows without an admission date give no admissions.
        Upload(Patient(1, "305", "15900001", "김일오", "590101-1234567", "", "", "보험"))
        Assert.Equal({"변환할 입퇴원이 없습니다.!!"}, Click(screen.cmdConv2))
        Assert.Empty(Rows("SELECT * FROM it"))
    End Sub

End Class
