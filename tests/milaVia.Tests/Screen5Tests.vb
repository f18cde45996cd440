' Screen 5 (frmOtherType5, 전능 Welvavik): each job run from the screen as the main window opens it, on
' the SQL Server database Welvavik_NC (data/screen5/welvavik.sql, served by the TDS stand-in) into this
' part's own target databases (s5milavia, s5jinryo01), where WSREC points during each test.
Public Class Screen5Db
    Implements IDisposable

    ''' <summary>
    ''' Database that receives every statement of welvavik.sql. Empty receives only the CREATE
    ''' statements, so it has the same tables with no rows; the tests point the screen at it to see
    ''' what each job does on a source without data.
    ''' </summary>
    Public Const Source As String = "Welvavik_NC"
    Public Const Empty As String = "s5welvavik_empty"

    ''' <summary>
    ''' xUnit builds this fixture once before the first test of Screen5Tests and disposes it after
    ''' the last one. Connect runs first, because every later step goes through myCon.
    ''' </summary>
    Public Sub New()
        Connect()
        Dim script As String = IO.File.ReadAllText(IO.Path.Combine(AppDir, "data", "screen5", "welvavik.sql"))
        ' Both databases are dropped before they are created, so rows left by an earlier run that
        ' stopped halfway cannot survive into this one.
        For Each db As String In {Source, Empty}
            My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & db, "test")
            My_EXECUTE(myCon, "CREATE DATABASE " & db, "test")
        Next
        ' A statement must end with ";" directly followed by LF; a semicolon anywhere else does
        ' not split. For example, "CREATE TABLE a (x INT);" LF "INSERT INTO a VALUES (1);" LF
        ' gives two pieces, and RemoveEmptyEntries drops the empty tail.
        For Each statement As String In script.Split({";" & vbLf}, StringSplitOptions.RemoveEmptyEntries)
            ' Only lines whose first characters are "--" are removed; an indented comment line is
            ' kept as part of the statement.
            Dim sql As String = String.Join(vbLf, statement.Split({vbLf}, StringSplitOptions.None).Where(Function(l) Not l.StartsWith("--")))
            ' A piece made only of comment lines is blank by now and is not sent to the server.
            If Trim(sql) = "" Then Continue For
            ' A return of -1 from My_EXECUTE fails the fixture, so a broken script stops every
            ' test of the class instead of leaving a half-loaded source.
            Assert.NotEqual(-1, My_EXECUTE(myCon, sql, Source))
            ' The check is case-sensitive and looks only at the start, so only statements that
            ' begin with "CREATE" reach Empty. Its tables therefore exist but never get the
            ' INSERTed rows.
            If sql.StartsWith("CREATE") Then Assert.NotEqual(-1, My_EXECUTE(myCon, sql, Empty))
        Next
    End Sub

    ''' <summary>
    ''' Drops the source, the empty copy and both targets, which the tests recreate per test but
    ''' never drop themselves.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each db As String In {Source, Empty, "s5milavia", "s5jinryo01"}
            My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & db, "test")
        Next
    End Sub

End Class

''' <summary>
''' xUnit makes a new instance for each test, so the constructor and Dispose run around every single
''' test, while Screen5Db is shared by all of them.
''' </summary>
Public Class Screen5Tests
    Implements IClassFixture(Of Screen5Db), IDisposable

    ''' <summary>
    ''' The target that WSREC.DBDir points at during a test; setup, doctor, wj and the other
    ''' converted tables are read from here.
    ''' </summary>
    Private Const Target As String = "s5milavia"
    ''' <summary>
    ''' The monthly tables (jr202403, jy202403, ...) are read from this database while
    ''' WSREC.JinryoDir is set to the same name without its "01".
    ''' </summary>
    Private Const Jinryo As String = "s5jinryo01"
    ''' <summary>
    ''' Holds WSREC as it was before the test and is put back in Dispose, so later test classes do
    ''' not run against this part's databases.
    ''' </summary>
    Private ReadOnly saved As pelnodexVarSetup.clsVarSetup.SuRec
    Private ReadOnly main As frmOtherConversion
    Private ReadOnly screen As frmOtherType5

    ''' <summary>
    ''' The fixture parameter is not used here, but asking for it makes xUnit create Screen5Db, and
    ''' so load the source, before the first test. WSREC is pointed at the targets before anything
    ''' else runs, because the screen opening below already writes into them.
    ''' </summary>
    Public Sub New(fixture As Screen5Db)
        saved = WSREC
        WSREC.DBDir = Target
        WSREC.JinryoDir = "s5jinryo"
        ' Each test starts with two empty targets; their tables come only from the jobs or from
        ' TableExist calls in the test itself.
        For Each db As String In {Target, Jinryo}
            My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & db, "test")
            My_EXECUTE(myCon, "CREATE DATABASE " & db, "test")
        Next
        ' Runs with WSREC already pointing at the fresh target.
        ComNameSeek()
        ' As frmOtherConversion.subFormLoad opens the screen.
        main = New frmOtherConversion()
        ' The main window is shown before the screen is created and placed in it.
        main.Show()
        screen = New frmOtherType5()
        OpenInMainWindow(main, screen)
    End Sub

    ''' <summary>
    ''' The windows are released before WSREC is restored, so nothing they do while closing reaches
    ''' the former databases.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Release(main)
        WSREC = saved
    End Sub

    ''' <summary>
    ''' Selects the second tab first for the treatment button only; every other button is clicked on
    ''' whichever tab is shown. Returns the texts of the dialogs answered during the click, or an
    ''' empty list when none appeared.
    ''' </summary>
    Private Function Click(button As Button) As List(Of String)
        If button Is screen.cmdJinryoConv Then screen.tabConv.SelectedTab = screen.SuperTabItem2
        Return Dialogs.Answer(Sub() button.PerformClick())
    End Function

    ''' <summary>The rows of a query, each as its values joined by "|".</summary>
    Private Function Rows(sql As String, Optional db As String = Target) As String()
        ' Each value is joined with ToString, so a DBNull becomes empty text. For example, the row
        ' ('00', '003', NULL) reads "00|003|".
        Return My_SELECT(myCon, sql, db).Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray)).ToArray()
    End Function

    ''' <summary>
    ''' The treatment job reads its range from these two pickers; setting them directly skips any
    ''' typing.
    ''' </summary>
    Private Sub Month(first As Date, last As Date)
        screen.dtpSymd.Value = first
        screen.dtpEymd.Value = last
    End Sub

    <Fact>
    Public Sub Hospital_information_goes_into_setup()
        ' Exactly one dialog is expected, so an extra warning during the job would fail this line.
        Assert.Equal({"병원정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv1))
        ' The newest summary row of the institution gives name, owner, number and phone.
        Assert.Equal({"00|001|웰바빅의원", "00|003|", "00|171|Y", "01|001|59595959", "01|003|웰바빅의원", "01|005|웰바빅의원", "01|006|김대표", "01|007|5959595959",
                      "01|008|02-590-5959", "01|013|의원", "01|031|L"},
                     Rows("SELECT su_kwamok, su_no, su_value FROM setup WHERE su_no IN ('001','003','005','006','007','008','013','031','171') ORDER BY 1, 2"))
        ' Opening the screen made its code table.
        Assert.Single(Rows("SHOW TABLES LIKE 'adamscode'", "test"))
    End Sub

    <Fact>
    Public Sub The_hospital_kind_decides_the_setup_and_the_doctors_site()
        ' The hospital kind is chosen before the click, because the setup values below depend on
        ' it.
        screen.optHanbang.Checked = True
        Click(screen.cmdConv1)
        ' The LIKE filter drops the rows holding the institution's name, so only the keys that
        ' change with the kind remain.
        Assert.Equal({"00|003|Y,Y,Y", "01|013|병원", "01|026|", "01|032|Y"}, Rows("SELECT su_kwamok, su_no, su_value FROM setup WHERE su_no IN ('003','013','026','032') AND su_value NOT LIKE '웰%' ORDER BY 1, 2"))
        ' A hanbang hospital keeps its herbal doctors (subject 80 and up) at site 01.
        Click(screen.cmdConv2)
        ' The doctor job runs after the hospital job in the same test, so the setup it reads
        ' already holds the hanbang values.
        Assert.Equal({"01|01|02|의사", "02|80|01|한의사"}, Rows("SELECT doctor_code, doctor_kwamok, doctor_saup, doctor_jong FROM doctor ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub Doctors_replace_the_doctor_table()
        ' Makes sure doctor exists so an old row can be planted. The missing '99' in the result
        ' below shows that the job replaces the table instead of adding to it.
        TableExist(myCon, "", Target, "doctor", True)
        My_EXECUTE(myCon, "INSERT INTO doctor (doctor_code, doctor_name) VALUES ('99', '옛의사')", Target)
        Assert.Equal({"의사정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv2))
        ' Only doctors' positions with a code count; a stop date loses its dashes.
        Assert.Equal({"01|20150302|01||김의사|59001|01|의사|1", "02|20160104|02|20201231|박한의|59002|80|한의사|3"},
                     Rows("SELECT doctor_code, doctor_ymd, doctor_saup, doctor_jungji, doctor_name, doctor_meonheo, doctor_kwamok, doctor_jong, doctor_kind FROM doctor ORDER BY 1"))
        ' The sub progress bar ends at 100 once the doctor job is done.
        Assert.Equal(100, main.barSub.Value)
    End Sub

    <Fact>
    Public Sub Rooms_go_into_bs_and_their_wards_into_bsbase()
        Assert.Equal({"병실변환이 완료되었습니다.!!"}, Click(screen.cmdConv3))
        ' One row per room: ward, room number and bed count. Ward 500 has rooms 0001 and 0002;
        ' ward 600 has one room.
        Assert.Equal({"500|0001|04", "500|0002|02", "600|0001|06"}, Rows("SELECT bs_dong, bs_sil, bs_bed FROM bs ORDER BY 1, 2"))
        ' bsbase gets one row per distinct ward of the rooms above, with its name.
        Assert.Equal({"500|5병동", "600|6병동"}, Rows("SELECT bsb_station, bsb_stationname FROM bsbase ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub Patients_go_into_wj_bh_and_piinformation()
        ' The three exclamation marks are part of this job's message; a message with two would not
        ' match.
        Assert.Equal({"인적사항변환이 완료되었습니다.!!!"}, Click(screen.cmdConv11))
        ' A patient without a registration date starts on 19950101.
        Assert.Equal({"05900001|홍길동|8001011234567|20200102|19800101|M|5900001|페니실린", "05900002|김영희|8505052234567|19950101|19850505|F|5900002|"},
                     Rows("SELECT wj_chart, wj_suname, " & Decryptsql("wj_jumin", "jumin") & ", wj_fymd, wj_birthday, wj_sex, wj_xray, wj_chamgo FROM wj ORDER BY 1"))
        ' Insurance kinds: 1 -> 04, 25 -> 05 (class 1, with its facility code), J -> 07 with the car and the
        ' accident's day and time.
        Assert.Equal({"05900001|20190501|04||1|홍길동|||", "05900002|19950101|05|1|5|김철수|||F59", "05900002|20230701|07||1|김영희|59가5959|20230630|140509"},
                     Rows("SELECT bh_chart, bh_chymd, bh_yuhyung, bh_jongbl, bh_kwange, bh_piboname, bh_upchemyung, bh_sagoymd, bh_okymd FROM bh ORDER BY 1, 2"))
        ' Sorted by name in descending order; the second patient has no registration date and
        ' takes 19950101 here as in wj.
        Assert.Equal({"20200102|홍길동", "19950101|김영희"}, Rows("SELECT pi_ymd, pi_suname FROM piinformation ORDER BY pi_suname DESC"))
    End Sub

    <Fact>
    Public Sub Admissions_go_into_it_ich_and_bsh()
        ' The admission job starts from an empty target, with no patients converted before it.
        Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(screen.cmdConv12))
        ' A single admission for the second patient, written with its times and its ward/room/bed
        ' code.
        Assert.Equal({"05900002|20240310|1400|20240412|1100|2|500000100|V"},
                     Rows("SELECT it_chart, it_ibymd, it_ibtime, it_teymd, it_tetime, it_gubun, it_bscode, it_gongsang FROM it"))
        ' One claim period per month of the stay; the last one ends with the discharge.
        Assert.Equal({"20240310|20240331|1|05", "20240401|20240412|2|05"}, Rows("SELECT ch_startymd, ch_endymd, ch_gubun, ch_yuhyung FROM ich ORDER BY 1"))
        ' The room history gets one row, dated on the admission day, with the same code as
        ' it_bscode.
        Assert.Equal({"20240310|500000100"}, Rows("SELECT bsh_ymd, bsh_bscode FROM bsh"))
    End Sub

    <Fact>
    Public Sub Memos_go_into_sjc()
        ' Of the memos, only one row reaches sjc.
        Assert.Equal({"주요증상변환이 완료되었습니다.!!"}, Click(screen.cmdConv13))
        Assert.Equal({"05900001|고혈압 관찰"}, Rows("SELECT sjc_chart, sjc_jc FROM sjc"))
    End Sub

    <Fact>
    Public Sub Fee_codes_go_into_ys_jk_and_yj()
        ' Runs on an empty target: ys, jk and yj exist only because of this job.
        Assert.Equal({"약수가코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv21))
        ' J codes of kind 2 are left out; a numeric code is padded to eight digits.
        Assert.Equal({"00590001|0310|3||3", "W59LAB|0410|5|01|1"}, Rows("SELECT ys_code, ys_hmcode, ys_yakgu, ys_sutakgu, ys_ilto FROM ys ORDER BY 1"))
        ' A general price of 0 takes the insurance price.
        Assert.Equal({"00590001|20200101|A59000001|웰바정|100.00|100.00", "W59LAB|20210101|B5900002|혈액검사|2000.00|3000.00"},
                     Rows("SELECT jk_code, jk_ymd, jk_ycode, jk_kormyung, jk_bodanga, jk_ildanga FROM jk ORDER BY 1"))
        ' Only the count of yj rows is checked, and it equals the two fee codes kept in ys.
        Assert.Equal(2, Rows("SELECT * FROM yj").Length)
    End Sub

    <Fact>
    Public Sub Bundles_of_the_institution_go_into_mc_and_mce()
        ' Hospital information is converted first, so setup holds the institution's values before
        ' the bundles are read.
        Click(screen.cmdConv1)
        Assert.Equal({"묶음코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv22))
        Assert.Equal({"MC59|감기세트"}, Rows("SELECT mc_code, mc_myung FROM mc"))
        ' ORDER BY 2 is mce_dup, so the drug line (dup 1) comes before the lab line (dup 2).
        Assert.Equal({"MC59|1|00590001|3|2||TID", "MC59|2|W59LAB|1|1|2|"}, Rows("SELECT mce_code, mce_dup, mce_yscode, mce_ilto, mce_haesu, mce_gupyeo, mce_yongbup FROM mce ORDER BY 2"))
    End Sub

    <Fact>
    Public Sub Dosing_instructions_go_into_br_twice()
        ' One source instruction gives two br rows with the same text, one under the code prefix
        ' 04 and one under 13.
        Assert.Equal({"용법변환이 완료되었습니다.!!"}, Click(screen.cmdConv23))
        Assert.Equal({"04T59|1일 3회 식후", "13T59|1일 3회 식후"}, Rows("SELECT br_code, br_myung FROM br ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub Assessments_of_admitted_patients_go_into_ltcdrglist()
        ' The assessment rows need the admission (ldl_ibymd 20240310) and the institution number
        ' that the hospital job wrote into setup 01|001 (59595959).
        Click(screen.cmdConv1)
        Click(screen.cmdConv12)
        Assert.Equal({"환자평가표 변환이 완료되었습니다.!!"}, Click(screen.cmdConv31))
        Assert.Equal({"20240315|05900002|05|20240310|20240310|59595959|1|2|3|130|85|1|Y|4|1|2|3|1|간호사59"},
                     Rows("SELECT ldl_ymd, ldl_chart, ldl_yuhyung, ldl_ibymd, ldl_startymd, ldl_yoyangkiho, ldl_gubun, ldl_stay, ldl_career, ldl_bphigh, ldl_bplow, " &
                          "ldl_b1, ldl_c5_b, ldl_d10, ldl_e3_h, ldl_f1_w, ldl_i1_b4, ldl_k1_l, ldl_tester FROM ltcdrglist"))
    End Sub

    <Fact>
    Public Sub Pneumonia_and_sepsis_go_into_pnelist_and_seplist()
        ' Only admissions are converted first, because each assessment is matched to one of the
        ' claim periods in ich.
        Click(screen.cmdConv12)
        Assert.Equal({"폐렴,패혈증 변환이 완료되었습니다.!!"}, Click(screen.cmdConv32))
        ' Each takes the claim period open on its day; an unknown patient is left out.
        Assert.Equal({"20240312|05900002|20240310|20240310|1|0|1|0|0|1|간호사59"},
                     Rows("SELECT pne_ymd, pne_chart, pne_ibymd, pne_startymd, pne_q1, pne_q2, pne_q3, pne_q4, pne_q5, pne_q6, pne_tester FROM pnelist"))
        ' The sepsis row of 20240403 falls into the second claim period, so its start date is
        ' 20240401; the pneumonia row of 20240312 took 20240310.
        Assert.Equal({"20240403|05900002|20240401|0|1|1|1|1"}, Rows("SELECT sep_ymd, sep_chart, sep_startymd, sep_q1, sep_q21, sep_q22, sep_q23, sep_q24 FROM seplist"))
    End Sub

    <Fact>
    Public Sub Treatments_of_the_months_go_into_the_monthly_tables()
        ' Patients, admissions and fee codes are converted first, because the visit rows take
        ' their names, inpatient periods and code names from them.
        Click(screen.cmdConv11)
        Click(screen.cmdConv12)
        Click(screen.cmdConv21)
        Month(New Date(2024, 3, 1), New Date(2024, 3, 31))
        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        ' Source 외래입원 2 is an inpatient (1) visit, 1 an outpatient (2) one; April stays out.
        Assert.Equal({"1|05900002|05|20240311|1|*|김영희", "2|05900001|04|20240305|3||홍길동"},
                     Rows("SELECT jr_weibgu, jr_chart, jr_yuhyung, jr_ymd, jr_chojae, jr_yewe, jr_suname FROM jr202403 ORDER BY 1", Jinryo))
        ' jyConv: the orders with the fee code's name and items; outpatient drugs carry the
        ' prescription number, inpatient ones are given in the ward (*).
        Assert.Equal({"05900002|1|00590001|웰바정|03|10|*|1|3|1|0|100", "05900001|4|00590001|웰바정|03|10||1|3|7|59001|700", "05900001|5|W59LAB|혈액검사|04|10||1|1|1|59001|2000"},
                     Rows("SELECT jy_chart, jy_dup, jy_yscode, jy_myung, jy_hcode, jy_mcode, jy_wecode, jy_ilto, jy_haesu, jy_chongto, jy_gyobu, jy_kumak FROM jy202403 ORDER BY 1 DESC, 2", Jinryo))
        ' One outpatient prescription: prescription number 59001, 3 days, total 7, as on the
        ' patient's orders above. In every jy row jy_kumak equals the price times jy_ilto times
        ' jy_chongto, for example 100 × 1 × 7 = 700.
        Assert.Equal({"05900001|59001|3|7"}, Rows("SELECT kb_chart, kb_gyobu, kb_gigan, kb_chongto FROM kb202403", Jinryo))
        Assert.Equal({"J000"}, Rows("SELECT js_skcode FROM js202403", Jinryo))
        Assert.Equal({"1|MX999|특이소견 59", "2|MT018|세부내역 59", "3||두통 호소"}, Rows("SELECT jc_dup, jc_spcode, jc_chamgo FROM jc202403 ORDER BY 1", Jinryo))
        Assert.Equal({"A|05900001|경과 양호"}, Rows("SELECT prog_gubun, prog_chart, prog_progress FROM progressnote"))
        Assert.Equal({"05900002|20240310|간호기록 59"}, Rows("SELECT ns_chart, ns_ibymd, ns_neyong1 FROM ns"))
        ' Only the number of dd rows is checked: seven for the March visits.
        Assert.Equal(7, Rows("SELECT * FROM dd").Length)
        ' The main progress bar reaches 100 when the treatment job ends.
        Assert.Equal(100, main.barMain.Value)
    End Sub

    <Fact>
    Public Sub Treatments_bring_the_doctor_and_subject_of_the_last_visit_to_the_patient()
        Click(screen.cmdConv11)
        Click(screen.cmdConv21)
        ' Clears the patient's last doctor, subject and visit date, so the check below shows that
        ' the treatment job writes them back.
        My_EXECUTE(myCon, "UPDATE wj SET wj_jinchal = '', wj_kwamok = '', wj_lymd = ''", Target)
        Month(New Date(2024, 3, 1), New Date(2024, 3, 31))
        Click(screen.cmdJinryoConv)
        ' As the visits' jr rows have them.
        Assert.Equal({"05900001|01|01|20240305", "05900002|02|01|20240311"}, Rows("SELECT jr_chart, jr_jinchal, jr_kwamok, jr_ymd FROM jr202403 ORDER BY 1", Jinryo))
        Assert.Equal({"05900001|01|01|20240305", "05900002|02|01|20240311"}, Rows("SELECT wj_chart, wj_jinchal, wj_kwamok, wj_lymd FROM wj ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub Treatments_outside_the_dates_are_left_out()
        Click(screen.cmdConv21)
        ' The range starts on March 6, so the first patient's visit of 20240305 falls outside it
        ' and only the visit of 20240311 is converted.
        Month(New Date(2024, 3, 6), New Date(2024, 3, 31))
        Click(screen.cmdJinryoConv)
        Assert.Equal({"05900002|20240311"}, Rows("SELECT jr_chart, jr_ymd FROM jr202403", Jinryo))
        Assert.Equal({"05900002|20240311"}, Rows("SELECT jy_chart, jy_ymd FROM jy202403", Jinryo))
    End Sub

    <Fact>
    Public Sub A_start_after_the_end_is_refused()
        ' Start and end are swapped on purpose.
        Month(New Date(2024, 3, 31), New Date(2024, 3, 1))
        Assert.Equal({"시작일자가 종료일자 보다 큽니다.!!"}, Click(screen.cmdJinryoConv))
        ' The refusal comes before any monthly table is made, so Jinryo stays without tables.
        Assert.Empty(Rows("SHOW TABLES", Jinryo))
    End Sub

    <Fact>
    Public Sub An_empty_source_changes_nothing()
        ' An old doctor row is planted to show that an empty source does not clear the table.
        TableExist(myCon, "", Target, "doctor", True)
        My_EXECUTE(myCon, "INSERT INTO doctor (doctor_code, doctor_name) VALUES ('99', '옛의사')", Target)
        ' Empty has every table but no rows, so the job can open its source and finds nothing in
        ' it.
        screen.txtDatabase.Text = Screen5Db.Empty
        Assert.Equal({"의사정보 자료가 없습니다.!!"}, Click(screen.cmdConv2))
        Assert.Equal({"99|옛의사"}, Rows("SELECT doctor_code, doctor_name FROM doctor"))
        Month(New Date(2024, 3, 1), New Date(2024, 3, 31))
        ' The treatment job still reports success on the empty source, but writes no visit row.
        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        Assert.Empty(Rows("SELECT * FROM jr202403", Jinryo))
    End Sub

    <Fact>
    Public Sub A_database_that_cannot_be_opened_is_reported()
        ' No database of this name is created anywhere, so the connection fails.
        screen.txtDatabase.Text = "s5welvavik_none"
        Assert.Equal({"데이터베이스연결을 확인하세요.!!"}, Click(screen.cmdConv1))
        ' The tabs are enabled again after the failure, so the user can pick another database.
        Assert.True(screen.tabConv.Enabled)
        ' The failed job created no setup table in the target.
        Assert.Empty(Rows("SHOW TABLES LIKE 'setup'"))
    End Sub

End Class
