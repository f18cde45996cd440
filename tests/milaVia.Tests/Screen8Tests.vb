' Screen 8 (frmOtherType8, 네오 SENSE): each job run from the screen as the main window opens it, on the
' SQL Server database Sense (data/screen8/sense.sql, served by the TDS stand-in) into this part's own
' target databases (s8milavia, s8jinryo01, s8hjinryo01), where WSREC points during each test.
Public Class Screen8Db
    Implements IDisposable

    ''' <summary>
    ''' Target is the database WSREC.DBDir points at during each test, and it holds the screen's own
    ''' tables (doctor, bs, wj, mc, ns and the rest).
    ''' </summary>
    Public Const Target As String = "s8milavia"
    ''' <summary>
    ''' Empty is given the same tables as Sense but no rows. An_empty_source_keeps_the_target_rows
    ''' reads from it.
    ''' </summary>
    Public Const Empty As String = "s8sense_empty"
    ''' <summary>
    ''' The test constructor drops and recreates each of these before every test, and the fixture's
    ''' Dispose drops them once the class is done.
    ''' </summary>
    Public Shared ReadOnly Targets As String() = {Target, "s8jinryo01", "s8hjinryo01"}

    ''' <summary>
    ''' As an IClassFixture this constructor runs once for the whole class. It rebuilds Sense and
    ''' Empty from the script, and every test then reads that same shared source.
    ''' </summary>
    Public Sub New()
        Connect()
        For Each db As String In {"Sense", Empty}
            ' Dropping first means a database left behind by an interrupted run cannot make the
            ' CREATE fail. Both statements run with milavia as the database context, not the one
            ' being dropped.
            My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & db, "milavia")
            My_EXECUTE(myCon, "CREATE DATABASE " & db, "milavia")
        Next
        ' The CREATE statements alone make the empty source.
        Dim script As String = IO.File.ReadAllText(IO.Path.Combine(AppDir, "data", "screen8", "sense.sql"))
        ' A statement ends only where a semicolon closes a line, so a semicolon inside a line
        ' stays in its statement. This depends on the script having LF line endings: with CRLF, no
        ' ";" is followed directly by vbLf and nothing would split.
        For Each statement As String In script.Split({";" & vbLf}, StringSplitOptions.RemoveEmptyEntries)
            ' Only lines that begin with "--" in their first column are dropped. For example, "--
            ' wards" followed by "INSERT ..." becomes just "INSERT ...". A chunk made only of
            ' comment lines becomes blank and is skipped on the next line.
            Dim sql As String = String.Join(vbLf, statement.Split({vbLf}, StringSplitOptions.None).Where(Function(l) Not l.StartsWith("--")))
            If Trim(sql) = "" Then Continue For
            ' A result of -1 is taken as a failed statement, so a broken script fails the fixture
            ' instead of leaving a half-built source behind.
            Assert.NotEqual(-1, My_EXECUTE(myCon, sql, "Sense"))
            ' TrimStart lets a CREATE preceded by blank lines still be recognised. The match is
            ' case-sensitive, so a lowercase "create" would not be copied into Empty.
            If sql.TrimStart().StartsWith("CREATE") Then Assert.NotEqual(-1, My_EXECUTE(myCon, sql, Empty))
        Next
    End Sub

    ''' <summary>
    ''' The per-test constructor leaves the three targets in place, so they are dropped here along
    ''' with the two sources.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each db As String In Targets.Concat({"Sense", Empty})
            My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & db, "milavia")
        Next
    End Sub

End Class

''' <summary>
''' xUnit builds a new instance for each test, so the constructor and Dispose wrap every single
''' test. The Screen8Db fixture is shared across all of them.
''' </summary>
Public Class Screen8Tests
    Implements IClassFixture(Of Screen8Db), IDisposable

    ''' <summary>
    ''' Holds WSREC as it was before the test, and Dispose puts it back, so tests outside this class
    ''' see their usual settings.
    ''' </summary>
    Private ReadOnly saved As pelnodexVarSetup.clsVarSetup.SuRec
    Private ReadOnly main As frmOtherConversion
    Private ReadOnly screen As frmOtherType8

    Public Sub New(fixture As Screen8Db)
        saved = WSREC
        ' The tests read month tables from s8jinryo01 and s8hjinryo01, which are the two prefixes
        ' set below with 01 added.
        WSREC.DBDir = Screen8Db.Target
        WSREC.JinryoDir = "s8jinryo"
        WSREC.MisDir = "s8hjinryo"
        ' Every test starts from empty targets, so rows written by one test never reach another.
        ' Source rows come from the shared Sense database instead.
        For Each db As String In Screen8Db.Targets
            My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & db, "Sense")
            My_EXECUTE(myCon, "CREATE DATABASE " & db, "Sense")
        Next
        ' This runs only after WSREC points at the test databases.
        ComNameSeek()
        ' As frmOtherConversion.subFormLoad opens the screen.
        main = New frmOtherConversion()
        ' The main window is shown before the screen is opened inside it, in the same order the
        ' application uses.
        main.Show()
        screen = New frmOtherType8()
        OpenInMainWindow(main, screen)
        ' The range 2024-01-01 to 2024-01-10 covers the visits the treatment tests expect, and all
        ' of them land in the 202401 month tables.
        screen.dtpSymd.Value = New Date(2024, 1, 1)
        screen.dtpEymd.Value = New Date(2024, 1, 10)
    End Sub

    ''' <summary>
    ''' Releases the main window, which was opened with the screen inside it, and then restores the
    ''' saved WSREC.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Release(main)
        WSREC = saved
    End Sub

    ''' <summary>Clicks the buttons in turn; returns the texts of the message boxes the last one showed.</summary>
    Private Function Click(ParamArray buttons As Button()) As List(Of String)
        ' Stays Nothing when no buttons are passed.
        Dim shown As List(Of String) = Nothing
        For Each button As Button In buttons
            ' The treatment buttons sit on the second tab.
            screen.tabConv.SelectedTab = If(button.Parent Is screen.SuperTabControlPanel2, screen.SuperTabItem2, screen.SuperTabItem1)
            ' Only the last button's messages are kept, so setup clicks such as doctors and wards
            ' before admissions go unchecked.
            shown = Dialogs.Answer(Sub() button.PerformClick())
        Next
        Return shown
    End Function

    Private Function Rows(sql As String, Optional db As String = Screen8Db.Target) As String()
        ' Each row becomes its columns joined by "|". A DBNull prints as an empty string, which is
        ' why expectations such as "감기1|2||||식후 복용" contain empty fields.
        Return My_SELECT(myCon, sql, db).Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray)).ToArray()
    End Function

    <Fact>
    Public Sub Hospital_information_goes_into_setup()
        Assert.Equal({"병원정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv1))
        Assert.Equal("89123456", ServerSetupRead("01", "001"))
        Assert.Equal("팔구병원", ServerSetupRead("00", "001"))
        Assert.Equal("02-890-8989", ServerSetupRead("01", "002"))
        ' optMedical (병원) is the screen's default.
        Assert.Equal("병원", ServerSetupRead("01", "013"))
    End Sub

    <Fact>
    Public Sub Doctors_go_into_doctor()
        Assert.Equal({"의사정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv2))
        Assert.Equal({"01|김의사|01|01|20200101|1|89001", "02|박한의|02|80|20210301|3|89002"},
                     Rows("SELECT doctor_code, doctor_name, doctor_saup, doctor_kwamok, doctor_ymd, doctor_kind, doctor_meonheo FROM doctor ORDER BY doctor_code"))
        ' The sub progress bar ends at 100 once the doctor job finishes.
        Assert.Equal(100, main.barSub.Value)
    End Sub

    <Fact>
    Public Sub Wards_go_into_bs_and_bsbase()
        Assert.Equal({"병실변환이 완료되었습니다.!!"}, Click(screen.cmdConv3))
        Assert.Equal({"300|0001|특실", "300|0301|301", "500|0501|501"}, Rows("SELECT bs_dong, bs_sil, bs_etc3 FROM bs ORDER BY bs_dong, bs_sil"))
        Assert.Equal({"300|3병동", "500|5병동"}, Rows("SELECT bsb_station, bsb_stationname FROM bsbase ORDER BY bsb_station"))
    End Sub

    <Fact>
    Public Sub The_Excel_upload_goes_into_test_brainwj()
        ' The workbook's first row is a header and the second holds one person. Its ID number
        ' carries a hyphen that the expected row below no longer has.
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "s8injuk.xlsx")
        WriteXlsx(file, "yyyy-mm-dd", {New Object() {"번호", "", "차트", "이름", "주민"}, New Object() {1, "", "89080001", "박팔구", "890909-1234567"}})
        ' The screen asks for the file; the dialog is closed as it opens and keeps the name given.
        screen.fdlgConv.FileName = file
        ' brainwj lives in the test database, which the fixture never rebuilds, so the Finally
        ' removes the inserted row and the temporary file even when an assertion fails.
        Try
            Dim shown As List(Of String) = Nothing
            WithFileDialog(Sub() shown = Click(screen.cmdConv5), DialogResult.Cancel)
            Assert.Equal({"인적사항파일 업로드가 완료되었습니다.!!"}, shown)
            ' Decryptsql turns the stored jumin column into a readable expression, so the
            ' assertion compares plain text.
            Assert.Equal({"89080001|박팔구|8909091234567"}, Rows("SELECT bchart, suname, " & Decryptsql("jumin", "") & " FROM brainwj WHERE bchart = '89080001'", "test"))
        Finally
            My_EXECUTE(myCon, "DELETE FROM brainwj WHERE bchart = '89080001'", "test")
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub Patients_go_into_wj_and_bh()
        Assert.Equal({"인적사항변환이 완료되었습니다.!!!"}, Click(screen.cmdConv6))
        Assert.Equal({"89000001|김팔구|89000001|20230501|20240105|19890101|890101000000", "89000002|이팔구|89000002|20230101|20230101|18850505|850505000000"},
                     Rows("SELECT wj_chart, wj_suname, wj_xray, wj_fymd, wj_lymd, wj_birthday, " & Decryptsql("wj_jumin", "") & " FROM wj ORDER BY wj_chart"))
        ' 보험구분 3 is 지역 (07); 보호종별 6 becomes 7.
        Assert.Equal({"89000001|07|20230501||8912345|1", "89000002|07|20230101|7||5"},
                     Rows("SELECT bh_chart, bh_yuhyung, bh_chymd, bh_jongbl, bh_saupkiho, bh_kwange FROM bh ORDER BY bh_chart"))
    End Sub

    <Fact>
    Public Sub Admissions_go_into_it_ich_and_bsh()
        ' Admissions refer to doctors, wards and patients, so those three jobs run first.
        Click(screen.cmdConv2, screen.cmdConv3, screen.cmdConv6)
        Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(screen.cmdConv7))
        Assert.Equal({"89000002|20240103|0930|20240110|1100|2|01|30003012|이팔구"},
                     Rows("SELECT it_chart, it_ibymd, it_ibtime, it_teymd, it_tetime, it_gubun, it_saup, it_bscode, it_suname FROM it"))
        Assert.Equal({"89000002|07|20240103|20240110|2"}, Rows("SELECT ch_chart, ch_yuhyung, ch_startymd, ch_endymd, ch_gubun FROM ich"))
        ' A ward row of the source is a move at 12:00.
        Assert.Equal({"89000002|20240103|30003012|1200"}, Rows("SELECT bsh_chart, bsh_ymd, bsh_bscode, bsh_time FROM bsh"))
    End Sub

    <Fact>
    Public Sub Labs_go_into_dp()
        Assert.Equal({"위탁검사요양기관 변환이 완료되었습니다.!!!"}, Click(screen.cmdConv8))
        Assert.Equal({"01|03|89300001|팔구검사센터"}, Rows("SELECT dp_gubun, dp_code, dp_yoyangkiho, dp_myung FROM dp"))
    End Sub

    <Fact>
    Public Sub Fees_go_into_ys_jk_and_yj()
        Assert.Equal({"약수가코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv9))
        Assert.Equal({"AA157|0110", "L1|1410", "T1|0310"}, Rows("SELECT ys_code, ys_hmcode FROM ys ORDER BY ys_code"))
        Assert.Equal({"T1|20230101|648900010|100", "T1|20240101|648900010|110"},
                     Rows("SELECT jk_code, jk_ymd, jk_ycode, jk_bodanga FROM jk WHERE jk_code = 'T1' ORDER BY jk_ymd"))
        ' yj holds the latest price.
        Assert.Equal({"T1|20240101|110"}, Rows("SELECT ys_code, jk_ymd, jk_bodanga FROM yj WHERE ys_code = 'T1'"))
    End Sub

    <Fact>
    Public Sub Bundles_go_into_mc_and_hmc()
        Assert.Equal({"묶음코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv10))
        Assert.Equal({"감기1|감기묶음"}, Rows("SELECT mc_code, mc_myung FROM mc"))
        Assert.Equal({"감기1|1|T1|3|3|", "감기1|2||||식후 복용"}, Rows("SELECT mce_code, mce_dup, mce_yscode, mce_chongto, mce_haesu, mce_chamgo FROM mce ORDER BY mce_dup"))
        Assert.Equal({"한방1|한방묶음"}, Rows("SELECT mc_code, mc_myung FROM hmc"))
        Assert.Equal({"한방1|1|H1"}, Rows("SELECT mce_code, mce_dup, mce_yscode FROM hmce"))
    End Sub

    ' A second bundle of the same code takes the code and a counter; a code that fits is kept whole.
    <Fact>
    Public Sub A_repeated_bundle_code_keeps_the_code_before_its_counter()
        ' The extra row goes into the shared Sense database, so the Finally must remove it or
        ' every later bundle test would see two bundles.
        Assert.Equal(1, My_EXECUTE(myCon, "INSERT INTO tb_묶음코드 VALUES ('감기1', '0', '감기묶음2')", "Sense"))
        Try
            Assert.Equal({"묶음코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv10))
            ' The first bundle keeps its code whole and the repeated one gets "-1" after it, which
            ' the ORDER BY puts second.
            Assert.Equal({"감기1", "감기1-1"}, Rows("SELECT mc_code FROM mc ORDER BY mc_code"))
        Finally
            My_EXECUTE(myCon, "DELETE FROM tb_묶음코드 WHERE 명칭 = '감기묶음2'", "Sense")
        End Try
    End Sub

    <Fact>
    Public Sub Usages_go_into_br()
        Assert.Equal({"용법변환이 완료되었습니다.!!!"}, Click(screen.cmdConv11))
        ' Only 복약구분 03..; each code twice, as 04 and 13.
        Assert.Equal({"04TID|1일3회 식후|100101", "13TID|1일3회 식후|100101"}, Rows("SELECT br_code, br_myung, br_toyak FROM br ORDER BY br_code"))
    End Sub

    <Fact>
    Public Sub Hanbang_fees_go_into_hys_hjk_and_hyj()
        Assert.Equal({"한방약수가코드 변환이 완료되었습니다.!!!"}, Click(screen.cmdConv12))
        Assert.Equal({"H1|0412"}, Rows("SELECT ys_code, ys_hmcode FROM hys"))
        Assert.Equal({"H1|20230101|40011|침술"}, Rows("SELECT jk_code, jk_ymd, jk_ycode, jk_kormyung FROM hjk"))
        Assert.Equal({"H1|04|12"}, Rows("SELECT ys_code, ys_hcode, ys_mcode FROM hyj"))
    End Sub

    <Fact>
    Public Sub Dementia_results_go_into_dementiaresultlist()
        ' Dementia results and memos are linked to patients, so the patient job runs first.
        Click(screen.cmdConv6)
        Assert.Equal({"변환이 완료되었습니다.!!"}, Click(screen.cmdConv13))
        Assert.Equal({"89000001|20240105|20240705|김팔구|24|0.5|3"}, Rows("SELECT drl_chart, drl_symd, drl_eymd, drl_suname, drl_mmse, drl_cdr, drl_gds FROM dementiaresultlist"))
    End Sub

    <Fact>
    Public Sub Memos_go_into_sjc()
        Click(screen.cmdConv6)
        Assert.Equal({"주요증상 변환이 완료되었습니다.!!"}, Click(screen.cmdConv14))
        ' Memo kind 2 is index 1.
        Assert.Equal({"0|89000002|요통", "1|89000001|두통"}, Rows("SELECT sjc_index, sjc_chart, sjc_jc FROM sjc ORDER BY sjc_index"))
    End Sub

    ' 2024-01-01 .. 10, 양방, 외래/입원 전체, 식이변환안함: visits 7001 (외래 01-05) and 7002 (입원 01-04).
    <Fact>
    Public Sub Treatments_go_into_the_month_tables()
        ' Doctors, wards, patients, fees and admissions are loaded in that order before the
        ' treatment run. Checking chkNotEat leaves meal records out.
        Click(screen.cmdConv2, screen.cmdConv3, screen.cmdConv6, screen.cmdConv9, screen.cmdConv7)
        screen.chkNotEat.Checked = True
        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        Assert.Equal(100, main.barMain.Value)
        ' The main label still shows the last month processed once the run ends.
        Assert.Equal("2024년 01월 양방외래 데이터변환...", main.lblInfoMain.Text)

        Const J As String = "s8jinryo01"
        Assert.Equal({"1|89000002|20240104|01|*|1200|이팔구", "2|89000001|20240105|01|0|1020|김팔구"},
                     Rows("SELECT jr_weibgu, jr_chart, jr_ymd, jr_jinchal, jr_yewe, jr_time, jr_suname FROM jr202401 ORDER BY jr_ymd", J))
        Assert.Equal({"89000001|1|J00|", "89000001|2|R05|D"}, Rows("SELECT js_chart, js_dup, js_skcode, js_part FROM js202401 ORDER BY js_dup", J))
        Assert.Equal({"89000001|MX999|심사 참고"}, Rows("SELECT jc_chart, jc_spcode, jc_chamgo FROM jc202401", J))
        ' jyConv: 진찰료 (자동산정) and 식대 are left out; the 원외 line takes the prescription number
        ' from kbConv; the inpatient's own medicine (tb_self처방) follows the orders.
        Assert.Equal({"89000001|1|T1|팔구정|03|10||1|3|3|89105|330",
                      "89000002|1|T1|팔구정|03|10|*|1|3|1|0|110",
                      "89000002|2||자가 혈압약|||*|1|1|1|0|0"},
                     Rows("SELECT jy_chart, jy_dup, jy_yscode, jy_myung, jy_hcode, jy_mcode, jy_wecode, jy_ilto, jy_haesu, jy_chongto, jy_gyobu, jy_kumak FROM jy202401 ORDER BY jy_chart, jy_dup", J))
        Assert.Equal({"89000001|89105|3|3"}, Rows("SELECT kb_chart, kb_gyobu, kb_gigan, kb_chongto FROM kb202401", J))
        ' One jn row for each of the two visits in the range.
        Assert.Equal(2, Rows("SELECT jn_chart FROM jn202401", J).Length)

        Assert.Equal({"89000002|20240103|20240104|최간호|수면 양호"}, Rows("SELECT ns_chart, ns_ibymd, ns_ymd, ns_nurse, ns_neyong2 FROM ns"))
        Assert.Equal({"89000002|080000|80|120|72"}, Rows("SELECT vs_chart, vs_time, vs_hulap1, vs_hulap2, vs_maekbak FROM vs"))
        Assert.Equal({"89000001|20240105|103000|콧물, 기침 3일"}, Rows("SELECT prog_chart, prog_ymd, prog_time, prog_progress FROM progressnote"))
        ' HistoryAdd copies the month into dd.
        Assert.Equal(6, Rows("SELECT dd_chart FROM dd").Length)
    End Sub

    ' The inpatient's own medicine keeps its 복약법 in jy_chamgo, the quotes as typed.
    <Fact>
    Public Sub A_usage_note_with_an_apostrophe_keeps_its_prescription_row()
        ' The doubled quotes in the SQL literal store single quotes in the value. The Finally
        ' restores 'QD', so the other tests see the source as the script built it.
        Assert.Equal(1, My_EXECUTE(myCon, "UPDATE tb_self처방 SET 복약법 = '1일1회 ''아침''' WHERE 입원ID_s = 801", "Sense"))
        Try
            Click(screen.cmdConv2, screen.cmdConv3, screen.cmdConv6, screen.cmdConv9, screen.cmdConv7)
            screen.chkNotEat.Checked = True
            Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
            Assert.Equal({"89000002|2|1일1회 '아침'"},
                         Rows("SELECT jy_chart, jy_dup, jy_chamgo FROM jy202401 WHERE jy_myung = '자가 혈압약'", "s8jinryo01"))
        Finally
            My_EXECUTE(myCon, "UPDATE tb_self처방 SET 복약법 = 'QD' WHERE 입원ID_s = 801", "Sense")
        End Try
    End Sub

    ' A long-term care stay of 2019-10 with a sep sheet (문서구분 3, before 2019-11-01): the sheet's
    ' text is the date, five answers, one doctor character and the tester.
    <Fact>
    Public Sub A_sep_sheet_keeps_its_date_doctor_and_tester()
        ' The stay, visit and sheet all fall in 2019-10, outside the default 2024 range, so no
        ' other test converts them. The sheet's text packs the date, five answers, a doctor
        ' character and the tester's name into one string.
        Dim inserts As String() = {
            "INSERT INTO tb_입원정보 VALUES (802, 0, '89000002', '1', '0', '2019-10-01', '09:00:00', '', '01', '0', '0', '2019-10-02', '10:00:00', '3병동', '301', '1', '1', '1', '', '01', '3')",
            "INSERT INTO tb_진료기본 VALUES ('2019', '10', '01', '2019-10-01', '89000002', 7005, '1', '0', '0', '0', '3', '', '01', '01', 'u1', '09:00:00', '802', '', '', 0, '', '', 0, 1, '', 1, 0, '', '')",
            "INSERT INTO tb_환자평가표기본 VALUES (901, '89000002', 3, '2019-10-01', '2019-10-02', 'u1', '2019-10-01', 'n1', '2019-10-01', '', '', '', 802, '2019-10-01', 0, '', '', '', 'u1')",
            "INSERT INTO tb_환자평가표내용 VALUES ('89000002', 901, 1, '20191001101012최검사')"}
        For Each sql As String In inserts
            Assert.Equal(1, My_EXECUTE(myCon, sql, "Sense"))
        Next
        Try
            ' The long-term care option and the 2019 dates must be set before the run. The fee job
            ' is not needed here.
            screen.optLongterm.Checked = True
            screen.dtpSymd.Value = New Date(2019, 10, 1)
            screen.dtpEymd.Value = New Date(2019, 10, 2)
            Click(screen.cmdConv2, screen.cmdConv3, screen.cmdConv6, screen.cmdConv7)
            Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
            Assert.Equal({"89000002|20191001|20191001|1|0|1|0|1|2|최검사|n1"},
                         Rows("SELECT sep_chart, sep_startymd, sep_ymd, sep_q1, sep_q21, sep_q22, sep_q23, sep_q24, sep_doctor, sep_tester, sep_inuser FROM seplist"))
        Finally
            ' Each row inserted above is removed from the shared source whatever the outcome.
            For Each sql As String In {"DELETE FROM tb_입원정보 WHERE 입원ID = 802", "DELETE FROM tb_진료기본 WHERE 진료번호 = 7005",
                                       "DELETE FROM tb_환자평가표기본 WHERE 일련번호 = 901", "DELETE FROM tb_환자평가표내용 WHERE 평가표ID = 901"}
                My_EXECUTE(myCon, sql, "Sense")
            Next
        End Try
    End Sub

    <Fact>
    Public Sub The_nursing_button_writes_only_nursing_records()
        ' Wards are not loaded, yet the nursing record still comes through.
        Click(screen.cmdConv2, screen.cmdConv6, screen.cmdConv7)
        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdNs))
        Assert.Equal({"89000002|20240104|수면 양호"}, Rows("SELECT ns_chart, ns_ymd, ns_neyong2 FROM ns"))
        ' The nursing button writes ns and nothing else: no orders, vitals or progress notes.
        Assert.Empty(Rows("SELECT jy_chart FROM jy202401", "s8jinryo01"))
        Assert.Empty(Rows("SELECT vs_chart FROM vs"))
        Assert.Empty(Rows("SELECT prog_chart FROM progressnote"))
    End Sub

    ' 한방자료: visit 7004 (진료과목 80) goes to the 한방 database; the points of 침술 come from 복약법.
    <Fact>
    Public Sub Hanbang_treatments_go_into_the_hanbang_database()
        Click(screen.cmdConv2, screen.cmdConv6, screen.cmdConv12)
        ' With the hanbang choice selected, visits go to s8hjinryo01 and the 양방 month tables stay
        ' empty. The run's message is not checked.
        screen.cmbYh.Text = "1 한방자료"
        Click(screen.cmdJinryoConv)
        Assert.Equal({"89000001|20240108|02"}, Rows("SELECT jr_chart, jr_ymd, jr_jinchal FROM jr202401", "s8hjinryo01"))
        Assert.Equal({"H1|침술|04|합곡|족삼리||3000"}, Rows("SELECT jy_yscode, jy_myung, jy_hcode, jy_hyul1, jy_hyul2, jy_hyul3, jy_kumak FROM jy202401", "s8hjinryo01"))
        Assert.Empty(Rows("SELECT jr_chart FROM jr202401", "s8jinryo01"))
    End Sub

    <Fact>
    Public Sub A_second_run_replaces_the_month_instead_of_adding_to_it()
        ' cmdJinryoConv is the last button in this list, so the first run happens here. The second
        ' run must give the same order rows, not twice as many.
        Click(screen.cmdConv2, screen.cmdConv6, screen.cmdConv9, screen.cmdConv7, screen.cmdJinryoConv)
        Dim first As String() = Rows("SELECT jy_chart, jy_dup, jy_yscode FROM jy202401 ORDER BY jy_chart, jy_dup", "s8jinryo01")
        Click(screen.cmdJinryoConv)
        Assert.Equal(first, Rows("SELECT jy_chart, jy_dup, jy_yscode FROM jy202401 ORDER BY jy_chart, jy_dup", "s8jinryo01"))
        ' The nursing record is also written once, not added again by the second run.
        Assert.Equal(1, Rows("SELECT ns_chart FROM ns").Length)
    End Sub

    <Fact>
    Public Sub A_start_date_after_the_end_date_converts_nothing()
        ' Setting the start to 2024-01-11 puts it one day after the end of 2024-01-10, which is
        ' what triggers the date check.
        screen.dtpSymd.Value = New Date(2024, 1, 11)
        Assert.Equal({"시작일자가 종료일자 보다 큽니다.!!"}, Click(screen.cmdJinryoConv))
        Assert.Equal({"시작일자가 종료일자 보다 큽니다.!!"}, Click(screen.cmdNs))
        ' No tables at all in the month database shows that the check stops both jobs before
        ' anything is created.
        Assert.Empty(Rows("SHOW TABLES", "s8jinryo01"))
    End Sub

    <Fact>
    Public Sub Treatments_need_a_site()
        ' With no site chosen, both treatment buttons refuse to run.
        screen.cmbSaup.Text = ""
        Assert.Equal({"사업자를 선택하세요.!!"}, Click(screen.cmdJinryoConv))
        Assert.Equal({"사업자를 선택하세요.!!"}, Click(screen.cmdNs))
        Assert.Empty(Rows("SHOW TABLES", "s8jinryo01"))
    End Sub

    ' The database box names the source; an empty one leaves the target as it was.
    <Fact>
    Public Sub An_empty_source_keeps_the_target_rows()
        Click(screen.cmdConv2, screen.cmdConv3)
        ' The source is switched only after doctors and wards have been loaded from Sense, so the
        ' target already holds rows that the empty source must not remove.
        screen.txtDataBase.Text = Screen8Db.Empty
        Assert.Equal({"의사정보 자료가 없습니다.!!"}, Click(screen.cmdConv2))
        Assert.Equal({"병실 자료가 없습니다.!!"}, Click(screen.cmdConv3))
        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        ' These counts are the same as after the first load, 2 doctors and 3 wards.
        Assert.Equal(2, Rows("SELECT doctor_code FROM doctor").Length)
        Assert.Equal(3, Rows("SELECT bs_dong FROM bs").Length)
        ' The treatment run still reports completion but writes no visits.
        Assert.Empty(Rows("SELECT jr_chart FROM jr202401", "s8jinryo01"))
    End Sub

End Class
