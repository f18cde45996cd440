Imports System.Text.RegularExpressions

' Screen 2 (frmOtherType2, 프리포스): each job run from the screen as the main window opens it, on the
' Oracle source of data/screen2/orahan.sql (MariaDB's database orahan, through stubs/OracleClient). The
' targets are this part's own databases: WSREC.DBDir, JinryoDir and MisDir point at s2_* during each test.
Public Class Screen2Db
    Implements IDisposable

    ''' <summary>
    ''' Fresh recreates these before every test. The tests query s2_jinryo01 and s2_hjinryo01 while
    ''' the test constructor sets JinryoDir and MisDir to s2_jinryo and s2_hjinryo, so they read
    ''' those targets as the setting followed by 01.
    ''' </summary>
    Public Shared ReadOnly Databases As String() = {"s2_milavia", "s2_jinryo01", "s2_hjinryo01"}
    ''' <summary>
    ''' Filled from the script's CREATE TABLE statements, so the constructor and Dispose drop the
    ''' tables the script builds without keeping a separate list.
    ''' </summary>
    Private ReadOnly sourceTables As New List(Of String)

    Public Sub New()
        Connect()
        Dim script As String = IO.File.ReadAllText(IO.Path.Combine(AppDir, "data", "screen2", "orahan.sql"))
        For Each m As Match In Regex.Matches(script, "CREATE TABLE (\w+)")
            sourceTables.Add(m.Groups(1).Value)
        Next
        ' Dropping first lets the script's CREATE TABLE statements run again over tables left by
        ' an earlier run; the drop and the whole script go to the server as one multi-statement
        ' command.
        Source("DROP TABLE IF EXISTS " & String.Join(", ", sourceTables) & "; " & script)
    End Sub

    ''' <summary>Runs statements on the Oracle source (database orahan).</summary>
    Public Shared Sub Source(sql As String)
        ' myCon is shared by the whole program, so this switch stays in effect for later callers;
        ' My_EXECUTE and My_SELECT here each name their own database.
        myCon.ChangeDatabase("orahan")
        Using cmd As New MySqlCommand(sql, myCon)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Empty target databases for each test.</summary>
    Public Shared Sub Fresh()
        ' Called from each Screen2Tests constructor, so every test starts with the three target
        ' databases empty, and no test depends on another's rows.
        For Each db In Databases
            My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & db, "milavia")
            My_EXECUTE(myCon, "CREATE DATABASE " & db, "milavia")
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The fixture is disposed once, after the last test of Screen2Tests, so the source tables
        ' serve every test of the class.
        Source("DROP TABLE IF EXISTS " & String.Join(", ", sourceTables))
        For Each db In Databases
            My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & db, "milavia")
        Next
    End Sub

End Class

Public Class Screen2Tests
    Implements IClassFixture(Of Screen2Db), IDisposable

    ''' <summary>
    ''' The WSREC settings are global. Dispose puts them back so other test classes see their own
    ''' values after this test.
    ''' </summary>
    Private ReadOnly saved As String()
    Private ReadOnly main As frmOtherConversion
    Private ReadOnly screen As frmOtherType2

    Public Sub New(fixture As Screen2Db)
        saved = {WSREC.DBDir, WSREC.JinryoDir, WSREC.MisDir}
        WSREC.DBDir = "s2_milavia" : WSREC.JinryoDir = "s2_jinryo" : WSREC.MisDir = "s2_hjinryo"
        Screen2Db.Fresh()
        ' As frmOtherConversion.subFormLoad opens a screen in pnlRight.
        main = New frmOtherConversion()
        screen = New frmOtherType2()
        ' The existing comment covers the hosting. The window is then shown because
        ' Button.PerformClick raises Click only for a button that can be selected, and that needs
        ' its form visible.
        OpenInMainWindow(main, screen)
        main.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Release(main)
        ' Restored after Release, so the window is released while the test's s2_* settings are
        ' still in place.
        WSREC.DBDir = saved(0) : WSREC.JinryoDir = saved(1) : WSREC.MisDir = saved(2)
    End Sub

    ' Clicks the screen's buttons in turn and returns the messages the last one showed.
    Private Function Click(ParamArray buttons As Button()) As List(Of String)
        ' Stays Nothing when no button is given. Earlier buttons run the jobs a later one reads
        ' from, and their messages are dropped.
        Dim shown As List(Of String) = Nothing
        For Each b In buttons
            shown = Dialogs.Answer(Sub() b.PerformClick())
        Next
        Return shown
    End Function

    ' The rows of a query, a row's values joined by "," and the rows by "|".
    Private Function Text(sql As String, Optional db As String = "s2_milavia") As String
        ' Each value is turned into a string with & "" and trimmed, so padded fixed-width columns
        ' compare without spaces. A NULL or empty column shows as nothing between two commas, as
        ' in it_teymd of the second admission.
        Return String.Join("|", My_SELECT(myCon, sql, db).Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray.Select(Function(v) Trim(v & "")))))
    End Function

    ' The 진료자료 tab over the given dates, as a user sets it.
    Private Sub TreatmentTab(symd As Date, eymd As Date)
        ' Selecting the tab and setting both date pickers sets up the same controls the treatment
        ' buttons read in the tests below.
        screen.tabConv.SelectedTab = screen.SuperTabItem2
        screen.dtpSymd.Value = symd
        screen.dtpEymd.Value = eymd
    End Sub

    <Fact>
    Public Sub Hospital_info_writes_setup()
        ' Comparing with a one-element array also checks that the job showed exactly one message.
        Assert.Equal({"병원정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv1))
        Assert.Equal("00,001,이구요양병원|00,111,Y,20071231|01,001,29000001|01,013,병원|01,026,Y",
                     Text("SELECT su_kwamok, su_no, su_value FROM setup WHERE su_no IN ('001', '111', '013', '026') ORDER BY 1, 2"))
    End Sub

    ' Only departments of deptflag 1; a subject from 80 up is a 한의사 of business 02.
    <Fact>
    Public Sub Doctor_info_writes_the_doctors()
        Assert.Equal({"의사정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv2))
        Assert.Equal("01,01,최의사,29111,01,1|51,02,한의사,29222,80,3",
                     Text("SELECT doctor_code, doctor_saup, doctor_name, doctor_meonheo, doctor_kwamok, doctor_kind FROM doctor ORDER BY 1"))
        ' barSub ends at 100 when the doctor job has run to completion.
        Assert.Equal(100, main.barSub.Value)
    End Sub

    <Fact>
    Public Sub Rooms_write_bs_and_a_station_per_ward()
        Assert.Equal({"병실변환이 완료되었습니다.!!"}, Click(screen.cmdConv3))
        Assert.Equal("300,0012,04|300,0013,02|500,0001,06", Text("SELECT bs_dong, bs_sil, bs_bed FROM bs ORDER BY 1, 2"))
        ' Each ward gets a single bsbase row, so wards 300 and 500 appear once each even though
        ' ward 300 has two rooms in bs.
        Assert.Equal("300,3병동|500,5병동", Text("SELECT bsb_station, bsb_stationname FROM bsbase ORDER BY 1"))
    End Sub

    ' A 의료급여 (05) code is kept only when it has 7 characters.
    <Fact>
    Public Sub Business_codes_write_jh()
        Assert.Equal({"변환이 완료되었습니다.!!"}, Click(screen.cmdConv4))
        Assert.Equal("2900001,이구상사,04|2900002,이구의료급여,05", Text("SELECT jh_saupkiho, jh_saupmyung, jh_yuhyung FROM jh ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub Patients_write_wj_and_bh()
        Assert.Equal({"인적사항변환이 완료되었습니다.!!!"}, Click(screen.cmdConv5))
        Assert.Equal("00029001,김이구,20240102,29001,19800101,M|00029002,박이구,19950101,29002,19900202,F",
                     Text("SELECT wj_chart, wj_suname, wj_fymd, wj_xray, wj_birthday, wj_sex FROM wj ORDER BY 1"))
        ' wj_jumin is stored encrypted. Decryptsql builds the SQL that decrypts it, so the check
        ' compares the plain number.
        Assert.Equal("8001011234567", Text("SELECT " & Decryptsql("wj_jumin", "j") & " FROM wj WHERE wj_chart = '00029001'"))
        Assert.Equal("00029001,20240101,04,A2901,29000011,1|00029002,20240101,04,A2902,29000022,5",
                     Text("SELECT bh_chart, bh_chymd, bh_yuhyung, bh_saupkiho, bh_jungno, bh_kwange FROM bh ORDER BY 1"))
    End Sub

    ' Deleted stays are skipped; a department that ordered besides the last one gets its own ich row.
    <Fact>
    Public Sub Admissions_write_it_ich_and_bsh()
        ' Doctors and patients are converted first because the admissions job runs on top of them;
        ' only the admissions job's message is checked.
        Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(screen.cmdConv2, screen.cmdConv5, screen.cmdConv6))
        Assert.Equal("00029001,01,20240110,0930,20240102,20240305,2,300001201,4,김이구|00029002,02,20240201,1000,20240201,,0,500000102,1,박이구",
                     Text("SELECT it_chart, it_saup, it_ibymd, it_ibtime, it_fymd, it_teymd, it_gubun, it_bscode, it_chojae, it_suname FROM it ORDER BY 1"))
        ' Patient 00029001 has one stay but two ich rows: department 01 under business 01, and
        ' department 80 under business 02.
        Assert.Equal("00029001,01,20240110,20240305,01,0|00029001,02,20240110,20240305,80,4|00029002,02,20240201,,80,0",
                     Text("SELECT ch_chart, ch_saup, ch_startymd, ch_endymd, ch_kwamok, ch_jabo FROM ich ORDER BY 1, 2"))
        Assert.Equal("00029001,300001201|00029002,500000102", Text("SELECT bsh_chart, bsh_bscode FROM bsh ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub Consult_split_writes_an_ich_row_a_month()
        Assert.Equal({"입퇴원 협진분리 작업이 완료되었습니다.!!"}, Click(screen.cmdConv2, screen.cmdConv6, screen.cmdConv7))
        ' The stay from 20240110 to 20240305 is cut at each month end: January 10–31, all of
        ' February 2024 (a leap year, so to the 29th), then March 1–5. Only the last piece has
        ' ch_gubun 2.
        Assert.Equal("20240110,20240131,1|20240201,20240229,1|20240301,20240305,2",
                     Text("SELECT ch_startymd, ch_endymd, ch_gubun FROM ich WHERE ch_chart = '00029001' AND ch_saup = '01' ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub Assessments_write_ltcdrglist()
        Assert.Equal({"환자평가표 변환이 완료되었습니다.!!"}, Click(screen.cmdConv5, screen.cmdConv6, screen.cmdConv8))
        Assert.Equal("20240112,00029001,20240110,20240110,29000001,김이구,44,이간호,1001",
                     Text("SELECT ldl_ymd, ldl_chart, ldl_ibymd, ldl_startymd, ldl_yoyangkiho, ldl_suname, ldl_nai, ldl_tester, ldl_etc4 FROM ltcdrglist"))
    End Sub

    ' One row a month of the check's period; a check without an end runs to this month and stays open.
    <Fact>
    Public Sub Pneumonia_and_sepsis_checks_write_a_row_a_month()
        Assert.Equal({"폐렴,페혈증 변환이 완료되었습니다.!!"}, Click(screen.cmdConv6, screen.cmdConv9))
        Assert.Equal("20240110,1,0,1,1|20240201,1,0,1,1", Text("SELECT pne_startymd, pne_q1, pne_q2, pne_q3, pne_doctor FROM pnelist ORDER BY 1"))
        ' The row count depends on the day the test runs. DateDiff counts month boundaries from
        ' February, and the current month is included: three months after February gives 3, so 4
        ' rows are expected.
        Dim months As Integer = DateDiff("m", #2024-02-01#, Today) + 1
        Assert.Equal(months & ",20240201,간호사", Text("SELECT COUNT(*), MIN(sep_startymd), MIN(sep_tester) FROM seplist"))
        ' The newest ich row written for a check has no end date and ch_gubun 0, which is the
        ' check left open.
        Assert.Equal("0,", Text("SELECT ch_gubun, ch_endymd FROM ich WHERE ch_chart = '00029001' AND ch_etc4 = '3' ORDER BY ch_startymd DESC LIMIT 1"))
    End Sub

    ' Prices from bas044t/bas045t by check (1 보험, 2 일반, 3 자보); a zero price carries the one before.
    <Fact>
    Public Sub Drug_fees_write_ys_jk_and_yj()
        Assert.Equal({"약수가코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv10))
        Assert.Equal("00001001,0310,3,01|00001002,0420,1,02", Text("SELECT ys_code, ys_hmcode, ys_ilto, ys_bucode FROM ys ORDER BY 1"))
        Assert.Equal("00001001,20230101,90,90,90,0|00001001,20240101,100,110,120,0|00001002,20230101,0,0,0,4",
                     Text("SELECT jk_code, jk_ymd, jk_bodanga, jk_jbdanga, jk_ildanga, jk_bogu FROM jk ORDER BY 1, 2"))
        Assert.Equal("2", Text("SELECT COUNT(*) FROM yj"))
    End Sub

    <Fact>
    Public Sub Bundles_write_mc_and_mce()
        Assert.Equal({"묶음코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv11))
        Assert.Equal("M29,이구묶음,99", Text("SELECT mc_code, mc_myung, mc_hmcode FROM mc"))
        ' mce_dup numbers the bundle's lines from 1 in order.
        Assert.Equal("1,00001001,2,3,1|2,00001002,1,1,3", Text("SELECT mce_dup, mce_yscode, mce_ilto, mce_chongto, mce_haesu FROM mce ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub Hanbang_fees_write_hys_hjk_and_hyj()
        Assert.Equal({"한방약수가코드 변환이 완료되었습니다.!!!"}, Click(screen.cmdConv12))
        Assert.Equal("00003001,0450,3", Text("SELECT ys_code, ys_hmcode, ys_yakgu FROM hys"))
        Assert.Equal("00003001,20230101,이구침,900,900,900", Text("SELECT jk_code, jk_ymd, jk_kormyung, jk_bodanga, jk_jbdanga, jk_ildanga FROM hjk"))
        Assert.Equal("1", Text("SELECT COUNT(*) FROM hyj"))
    End Sub

    ' The acupoints' names become their codes through baspoint.
    <Fact>
    Public Sub Hanbang_bundles_write_hmc_and_hmce()
        Assert.Equal({"한방묶음코드 변환이 완료되었습니다.!!!"}, Click(screen.cmdConv13))
        Assert.Equal("HM29,한방묶음", Text("SELECT mc_code, mc_myung FROM hmc"))
        ' The bundle has two acupoints, so mce_hyul3 is empty and the text ends with a comma.
        Assert.Equal("00003001,1,2,LI4,ST36,", Text("SELECT mce_yscode, mce_ilto, mce_chongto, mce_hyul1, mce_hyul2, mce_hyul3 FROM hmce"))
    End Sub

    ' Inpatient orders (adm230t) and outpatient visits (adm050t) of each month go to the month's tables;
    ' the visit's own orders and its prescription slip's orders (adm130t) to jy, the slip to kb. Run twice:
    ' 기존자료삭제 replaces the months' rows.
    <Fact>
    Public Sub Treatment_records_convert_each_month()
        Click(screen.cmdConv2, screen.cmdConv5, screen.cmdConv10)
        TreatmentTab(#2024-01-01#, #2024-02-29#)
        ' The first run is ignored. The second must still report success and leave a single copy
        ' of each row, as the two jr202401 rows below show.
        Click(screen.cmdJinryoConv)
        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        Assert.Equal(100, main.barMain.Value)
        Assert.Equal("2024년 01월 양방외래 데이터변환...", main.lblInfoMain.Text)

        ' The JinryoDir target followed by 01, where the 양방 month tables go.
        Const db As String = "s2_jinryo01"
        Assert.Equal("1,20240110,1,*,김이구,A2901|1,20240111,1,*,김이구,A2901",
                     Text("SELECT jr_weibgu, jr_ymd, jr_chojae, jr_yewe, jr_suname, jr_saupkiho FROM jr202401 ORDER BY jr_ymd", db))
        Assert.Equal("20240110,1,00001001,이구정,*,03,300|20240111,1,00001002,이구주,*,04,500",
                     Text("SELECT jy_ymd, jy_dup, jy_yscode, jy_myung, jy_wecode, jy_hcode, jy_kumak FROM jy202401 ORDER BY jy_ymd, jy_dup", db))
        Assert.Equal("J189,J189", Text("SELECT MIN(js_skcode), MAX(js_skcode) FROM js202401", db))
        Assert.Equal("1,MX999,입원메모", Text("SELECT jc_chgubun, jc_spcode, jc_chamgo FROM jc202401", db))

        Assert.Equal("2,00029001,20240205,2,1015,김이구", Text("SELECT jr_weibgu, jr_chart, jr_ymd, jr_chojae, jr_time, jr_suname FROM jr202402", db))
        Assert.Equal("1,00002001,01,15000,0|2,00001001,03,500,7",
                     Text("SELECT jy_dup, jy_yscode, jy_hcode, jy_kumak, jy_gyobu FROM jy202402 ORDER BY jy_dup", db))
        Assert.Equal("7,3,5", Text("SELECT kb_gyobu, kb_gigan, kb_chongto FROM kb202402", db))
        Assert.Equal("J000,V29", Text("SELECT js_skcode, js_specialcode FROM js202402", db))
        Assert.Equal("2,외래수납메모", Text("SELECT jc_chgubun, jc_chamgo FROM jc202402", db))
        ' The December visit lies before the range: its month is not read.
        Assert.Equal("0", Text("SELECT COUNT(*) FROM information_schema.TABLES WHERE TABLE_SCHEMA = 's2_jinryo01' AND TABLE_NAME = 'jr202312'"))
    End Sub

    ' An inpatient order with two notes (adm215t) keeps both in jc, one line each.
    <Fact>
    Public Sub Two_notes_of_an_inpatient_order_both_go_to_jc()
        ' A second note is added for the same order. The Finally block removes it because the
        ' fixture's source data is shared by every test of the class.
        Screen2Db.Source("INSERT INTO adm215t VALUES ('29001', '1', '20240110', '01', '입원메모2')")
        Try
            Click(screen.cmdConv2, screen.cmdConv5, screen.cmdConv10)
            TreatmentTab(#2024-01-01#, #2024-01-31#)
            Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
            ' The two notes get jc_dup 0 and 1, one jc row each.
            Assert.Equal("0,입원메모|1,입원메모2", Text("SELECT jc_dup, jc_chamgo FROM jc202401 ORDER BY jc_dup", "s2_jinryo01"))
        Finally
            Screen2Db.Source("DELETE FROM adm215t WHERE remark = '입원메모2'")
        End Try
    End Sub

    ' 한방자료: departments from 50 up, into the 한방 database (MisDir), with the acupoints' codes.
    <Fact>
    Public Sub Hanbang_treatment_records_go_to_the_hanbang_database()
        Click(screen.cmdConv5, screen.cmdConv12)
        TreatmentTab(#2024-02-01#, #2024-02-29#)
        ' Choosing 한방자료 in cmbYh changes the target database and the departments that are read.
        screen.cmbYh.Text = "1 한방자료"
        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        Assert.Equal("1,20240203,박이구|2,20240206,박이구", Text("SELECT jr_weibgu, jr_ymd, jr_suname FROM jr202402 ORDER BY jr_weibgu", "s2_hjinryo01"))
        Assert.Equal("1,00003001,이구침,04,LI4,ST36|2,00003001,이구침,04,LI4,",
                     Text("SELECT jy_weibgu, jy_yscode, jy_myung, jy_hcode, jy_hyul1, jy_hyul2 FROM jy202402 ORDER BY jy_weibgu", "s2_hjinryo01"))
        Assert.Equal("U20", Text("SELECT js_skcode FROM js202402", "s2_hjinryo01"))
        ' A 한방 run leaves the JinryoDir target without a single table.
        Assert.Equal("0", Text("SELECT COUNT(*) FROM information_schema.TABLES WHERE TABLE_SCHEMA = 's2_jinryo01'"))
    End Sub

    <Fact>
    Public Sub Treatment_conversion_refuses_a_start_after_the_end()
        TreatmentTab(#2024-03-01#, #2024-02-01#)
        Assert.Equal({"시작일자가 종료일자 보다 큽니다.!!"}, Click(screen.cmdJinryoConv))
        ' The check happens before any month table is created, so the target stays empty.
        Assert.Equal("0", Text("SELECT COUNT(*) FROM information_schema.TABLES WHERE TABLE_SCHEMA = 's2_jinryo01'"))
    End Sub

    <Fact>
    Public Sub Treatment_conversion_asks_for_a_business()
        TreatmentTab(#2024-02-01#, #2024-02-29#)
        ' Clearing cmbSaup leaves no business selected, which the job checks before converting.
        screen.cmbSaup.Text = ""
        Assert.Equal({"사업자를 선택하세요.!!"}, Click(screen.cmdJinryoConv))
        Assert.Equal("0", Text("SELECT COUNT(*) FROM information_schema.TABLES WHERE TABLE_SCHEMA = 's2_jinryo01'"))
    End Sub

    <Fact>
    Public Sub An_empty_source_writes_nothing_and_says_so()
        ' The empty copy made with LIKE has the same columns, so the job finds no rows instead of
        ' failing on a missing table; the Finally block restores the full table for later tests.
        Screen2Db.Source("RENAME TABLE bas080t TO bas080t_full; CREATE TABLE bas080t LIKE bas080t_full")
        Try
            Assert.Equal({"사업장기호 자료가 없습니다.!!"}, Click(screen.cmdConv4))
            ' For this count to run, jh must exist in the fresh s2_milavia, so the test passes
            ' only if the job creates jh and then finds the source empty.
            Assert.Equal("0", Text("SELECT COUNT(*) FROM jh"))
        Finally
            Screen2Db.Source("DROP TABLE bas080t; RENAME TABLE bas080t_full TO bas080t")
        End Try
    End Sub

End Class
