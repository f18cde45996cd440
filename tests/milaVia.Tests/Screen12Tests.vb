' Screen 12 (frmOtherType12, 닉스): each job run from the screen as the main window opens it, on source
' tables that the tests make in the SQL Server databases nix and nix2039 (MariaDB databases of those
' names, through the SQL Server stand-in). The targets are this part's own databases: WSREC.DBDir,
' JinryoDir and MisDir point at s12_* during each test. Source charts and codes start with 129.
Public Class Screen12Db
    Implements IDisposable

    ''' <summary>
    ''' Fresh and Dispose act only on these three names and on the source databases the fixture
    ''' made, so every target database a job writes into must be listed here.
    ''' </summary>
    Public Shared ReadOnly Databases As String() = {"s12_milavia", "s12_jinryo01", "s12_hjinryo01"}
    ''' <summary>
    ''' Holds the database-qualified name of every table Source builds; Source adds a name on each
    ''' call, so the same table can appear several times.
    ''' </summary>
    Public ReadOnly Made As New List(Of String)
    ''' <summary>
    ''' Lists only the source databases this fixture had to create, so Dispose leaves a nix or
    ''' nix2039 database that existed beforehand in place.
    ''' </summary>
    Private ReadOnly createdDbs As New List(Of String)

    Public Sub New()
        ' Opens the shared myCon that every helper here passes to My_SELECT and My_EXECUTE, so it
        ' must run before any query.
        Connect()
        For Each db In {"nix", "nix2039"}
            ' SHOW DATABASES LIKE returns no rows when the database is absent, and only then is it
            ' created and recorded for removal.
            If My_SELECT(myCon, "SHOW DATABASES LIKE '" & db & "'", "test").Rows.Count = 0 Then
                My_EXECUTE(myCon, "CREATE DATABASE " & db, "test")
                createdDbs.Add(db)
            End If
        Next
    End Sub

    ''' <summary>Empty target databases for each test.</summary>
    Public Shared Sub Fresh()
        ' Dropping and recreating each target gives every test empty databases; the test
        ' constructor calls this after pointing WSREC at the s12 names.
        For Each db In Databases
            My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & db, "test")
            My_EXECUTE(myCon, "CREATE DATABASE " & db, "test")
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Distinct issues one DROP per table, although tests that rebuild the same source table
        ' added its name more than once.
        For Each t In Made.Distinct()
            My_EXECUTE(myCon, "DROP TABLE IF EXISTS " & t, "test")
        Next
        ' Source tables are dropped first; dropping a created database afterwards also removes
        ' anything left inside it.
        For Each db In Databases.Concat(createdDbs)
            My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & db, "test")
        Next
        ' The drug price job writes its code map into tempcode in the test database, not the
        ' targets, so the rows with the test codes are removed here.
        My_EXECUTE(myCon, "DELETE FROM tempcode WHERE tc_ocode LIKE 'N129%'", "test")
    End Sub

End Class

''' <summary>
''' xUnit builds one Screen12Db for the whole class but a new Screen12Tests, with its own
''' constructor and Dispose, for each test.
''' </summary>
Public Class Screen12Tests
    Implements IClassFixture(Of Screen12Db), IDisposable

    Private ReadOnly db As Screen12Db
    Private ReadOnly saved As String()
    Private ReadOnly main As frmOtherConversion
    Private ReadOnly screen As frmOtherType12

    Public Sub New(fixture As Screen12Db)
        db = fixture
        ' The three global directory names are kept in this order so Dispose can restore them by
        ' index after each test.
        saved = {WSREC.DBDir, WSREC.JinryoDir, WSREC.MisDir}
        WSREC.DBDir = "s12_milavia" : WSREC.JinryoDir = "s12_jinryo" : WSREC.MisDir = "s12_hjinryo"
        ' Runs after the WSREC directories are repointed and before the forms are built, so each
        ' screen starts against empty targets.
        Screen12Db.Fresh()
        ' As frmOtherConversion.subFormLoad opens a screen in pnlRight.
        main = New frmOtherConversion()
        screen = New frmOtherType12()
        OpenInMainWindow(main, screen)
        main.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The WSREC values are restored only after the main window is released.
        Release(main)
        WSREC.DBDir = saved(0) : WSREC.JinryoDir = saved(1) : WSREC.MisDir = saved(2)
    End Sub

    ''' <summary>
    ''' Flattens each result row into one string of trimmed values joined by bars, so a test
    ''' compares whole rows; an empty value shows as nothing between two bars. The database defaults
    ''' to s12_milavia.
    ''' </summary>
    Private Shared Function Rows(sql As String, Optional dbName As String = "s12_milavia") As String()
        Return My_SELECT(myCon, sql, dbName).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) Trim(v & "")))).ToArray()
    End Function

    ''' <summary>
    ''' Makes a source table (database.table, nix when none is named). A column is text unless typed
    ''' INT or DOUBLE; a name holding # stands for the names with 1 to n in its place.
    ''' </summary>
    Private Sub Source(table As String, n As Integer, columns As String, ParamArray rows As String())
        ' A bare table name goes into nix; a qualified one such as nix2039.list2039 is used as
        ' given.
        If Not table.Contains(".") Then table = "nix." & table
        ' The name is recorded before the table is built, so Dispose drops it even if a later step
        ' fails.
        db.Made.Add(table)
        Dim cols As New List(Of String)
        For Each c In columns.Split(","c).Select(Function(x) x.Trim())
            ' With n = 5, Jk# becomes Jk1 to Jk5, and Price1# becomes Price11 to Price15, which is
            ' why Talmero fills Price14 and Price15. With n = 0 the range is empty and a # column
            ' would vanish, so the tests that pass 0 use no # names.
            Dim names = If(c.Contains("#"), Enumerable.Range(1, n).Select(Function(i) c.Replace("#", CStr(i))), {c})
            For Each name In names
                Dim parts = name.Split(" "c)
                ' A typed column such as hcount INT gets DEFAULT 0, and any other column gets
                ' VARCHAR(40) DEFAULT ''. Because of these defaults a row lists only the columns
                ' it needs.
                cols.Add("`" & parts(0) & "` " & If(parts.Length > 1, parts(1) & " DEFAULT 0", "VARCHAR(40) DEFAULT ''"))
            Next
        Next
        ' The same source table is rebuilt by several tests, and by ConvertTreatments callers in
        ' sequence, so any earlier copy is dropped first.
        Exec("DROP TABLE IF EXISTS " & table)
        Exec("CREATE TABLE " & table & " (" & String.Join(", ", cols) & ") ENGINE=Aria")
        For Each r In rows
            ' A row is "col1, col2 = 'v1', 'v2'".
            Dim i = r.IndexOf("=")
            ' Splits at the first = only, and the value text goes into the statement verbatim, so
            ' values must be written as SQL literals. For example, room, bed = '301', '1' becomes
            ' INSERT INTO nix.roomsetup (`room`, `bed`) VALUES ( '301', '1').
            Exec("INSERT INTO " & table & " (`" & String.Join("`, `", r.Substring(0, i).Split(","c).Select(Function(x) x.Trim())) & "`) VALUES (" & r.Substring(i + 1) & ")")
        Next
    End Sub

    Private Shared Sub Exec(sql As String)
        ' A return of -1 from My_EXECUTE is taken as failure, so a broken setup statement fails
        ' the test at once instead of leaving a missing source table.
        Assert.NotEqual(-1, My_EXECUTE(myCon, sql, "test"))
    End Sub

    ''' <summary>Clicks a button of the screen; returns the texts of the message boxes it showed.</summary>
    Private Function Click(button As DevComponents.DotNetBar.ButtonX) As List(Of String)
        Return Answer(Sub() button.PerformClick())
    End Function

    <Fact>
    Public Sub Hospital_info_writes_the_setup_keys()
        ' Of the two m2result rows, the test expects the ykiho of the one with the later ymd,
        ' 12900011, in setup 01/001.
        Source("m2result", 0, "ykiho, ymd", "ykiho, ymd = '12900011', '20390101'", "ykiho, ymd = '12900000', '20380101'")
        ' Two rows share a date with hcount 1 and 2, and the test expects the name from the hcount
        ' 2 row in setup 00/001. The third row writes its date without dashes.
        Source("incmn_head", 0, "hdate, hcount INT, hbnm, hdnm, hbno, hbaddr, hpnm, hpno",
               "hdate, hcount, hbnm, hdnm = '2039-01-01', 1, '닉스의원', '김원장'", "hdate, hcount, hbnm = '2039-01-01', 2, '닉스새의원'", "hdate, hcount, hbnm = '20390201', 1, '짧은날짜'")
        ' Comparing the whole list checks that exactly one message box appeared.
        Assert.Equal({"병원정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv1))
        Assert.Equal({"00|001|닉스새의원", "01|001|12900011", "01|013|의원", "01|043|Y"},
                     Rows("SELECT su_kwamok, su_no, su_value FROM setup WHERE (su_kwamok, su_no) IN (('00','001'),('01','001'),('01','013'),('01','043')) ORDER BY 1, 2"))
    End Sub

    <Fact>
    Public Sub Doctor_info_writes_doctors_by_subject()
        ' Only the two ugb 1 users are expected as doctors, numbered 01 and 02 in uid order. The
        ' outdate of 99991231 leaves doctor_jungji empty, while the other outdate is copied, and
        ' ukwa 0 and 80 become subjects 12 and 80.
        Source("UserList", 0, "uid INT, ugb INT, outdate, uname, ulic, ukwa, ujumin, uspeclic",
               "uid, ugb, outdate, uname, ulic, ukwa, ujumin = 1, 1, '99991231', '김의사', '12901', '0', '7001011234567'",
               "uid, ugb, outdate, uname, ulic, ukwa = 2, 1, '20390101', '박한의', '12902', '80'",
               "uid, ugb, uname = 3, 2, '간호사'")
        Assert.Equal({"의사정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv2))
        Assert.Equal({"01|김의사|12|01|의사|", "02|박한의|80|02|한의사|20390101"},
                     Rows("SELECT doctor_code, doctor_myung, doctor_kwamok, doctor_saup, doctor_jong, doctor_jungji FROM doctor ORDER BY 1"))
    End Sub

    ' One bs row a room; its last bed in bed order gives the room's bed count.
    <Fact>
    Public Sub Room_info_writes_rooms_and_their_wards()
        ' Room 301 has beds 1 and 2, so its bs row gets bed count 02. Room numbers are padded to
        ' 0301, and ward 300 or 500 is taken from the hundreds digit.
        Source("roomsetup", 0, "room, bed", "room, bed = '301', '1'", "room, bed = '301', '2'", "room, bed = '502', '1'")
        Assert.Equal({"병실변환이 완료되었습니다.!!"}, Click(screen.cmdConv3))
        Assert.Equal({"300|0301|02", "500|0502|01"}, Rows("SELECT bs_dong, bs_sil, bs_bed FROM bs ORDER BY 2"))
        Assert.Equal({"300|3병동", "500|5병동"}, Rows("SELECT bsb_station, bsb_stationname FROM bsbase ORDER BY 1"))
    End Sub

    ' Patients 129001 (one insurance period, type jhbr1) and 129002 (none: a default 06 period).
    Private Function Patients(Optional jhbr As String = "") As List(Of String)
        ' n = 5 gives five sets of the insurance columns; only set 1 of patient 129001 is filled,
        ' and jhbr carries the insurance type that the eligibility test sets to 2.
        Source("person", 5, "code, gb1 INT, nm, ID, Tel, Post, addr1, addr2, ymd, lastymd, mv, mm, gb2, hpp, Email, pid, Jk#, jhbr#, jh#, jhid#, pnm#, fm#",
               "code, gb1, nm, ID, Post, addr1, addr2, ymd, gb2, Jk1, jhbr1, jhid1, fm1 = '129001', 0, '김닉스', '3901011234567', '129-01', '서울', '1번지', '20390101', '1', '20390101', '" & jhbr & "', '12345', '0'",
               "code, gb1, nm, ID, ymd, lastymd, gb2 = '129002', 0, '이닉스', '3902022234567', '20390102', '20390201', '2'")
        Return Click(screen.cmdConv6)
    End Function

    <Fact>
    Public Sub Patients_write_wj_and_bh()
        Assert.Equal({"인적사항변환이 완료되었습니다.!!!"}, Patients())
        ' Charts are numbered 00000001 and up in the order of the source codes. Post 129-01 loses
        ' its hyphen, the source code lands in wj_xray, and gb2 1 or 2 becomes subject 01 or 02.
        Assert.Equal({"00000001|김닉스|3901011234567|12901|20390101|20390101|129001|01", "00000002|이닉스|3902022234567||20390102|20390201|129002|02"},
                     Rows("SELECT wj_chart, wj_suname, " & Decryptsql("wj_jumin") & ", wj_post, wj_fymd, wj_lymd, wj_xray, wj_kwamok FROM wj ORDER BY 1"))
        ' Both patients get type 06; 129002 has no jhid1, so its bh_jungno stays empty.
        Assert.Equal({"00000001|20390101|06|12345|1", "00000002|20390102|06||1"},
                     Rows("SELECT bh_chart, bh_chymd, bh_yuhyung, bh_jungno, bh_kwange FROM bh ORDER BY 1"))
    End Sub

    ' Patient 129002 in room 301, bed 2, from 2039-03-05 10:30 to 2039-03-06.
    Private Function Admissions() As List(Of String)
        ' Row 2 has no dates, and the test expects no it row for 129001.
        Source("ipinf", 0, "key, code, bun INT, inil, chostartil, outil, choendil, intime, outtime, ipbil, iproom, nursenm, drnm, jabocode, jabojnum, jabobnum",
               "key, code, bun, inil, outil, intime, ipbil, iproom = '1', '129002', 0, '20390305', '20390306', '10:30', '301', '2'",
               "key, code, bun = '2', '129001', 0")
        Return Click(screen.cmdConv7)
    End Function

    <Fact>
    Public Sub Admissions_write_it_ich_and_bed_history()
        Patients()
        Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Admissions())
        ' An empty outtime yields 1200 for it_tetime. The bed code 300030102 joins ward 300, room
        ' 0301 and bed 02 from the room conversion.
        Assert.Equal({"00000002|20390305|1030|20390306|1200|2|300030102"},
                     Rows("SELECT it_chart, it_ibymd, it_ibtime, it_teymd, it_tetime, it_gubun, it_bscode FROM it"))
        Assert.Equal({"00000002|06|20390305|20390306"}, Rows("SELECT ch_chart, ch_yuhyung, ch_startymd, ch_endymd FROM ich"))
        Assert.Equal({"00000002|20390305|300030102"}, Rows("SELECT bsh_chart, bsh_ymd, bsh_bscode FROM bsh"))
    End Sub

    ' Drug N129A (Br1 12: 0310, 투약) and lab N129B (Br1 30, 위탁 to lab 12900001), with their prices
    ' in the last filled slots, counted from slot 5 down.
    Private Sub Talmero()
        ' Z1290 shares Br1 12 with N129A, but neither ys nor dp is expected to hold a row for it.
        Source("talmero", 5, "Code, No INT, Unit, Br1 INT, Br2 INT, Br3 INT, Br4 INT, Br5 INT, Br6 INT, Br7 INT, Nc INT, Fixs INT, Tn1 INT, Tn2 INT, Deche, Junmun, " &
               "sw_Sigan, sw_Nai, sw_Hengwi, sw_Wonwe, sw_Chonggu, sw_Etc, sw_Cdate, Adrg INT, Dementia INT, JTMemo INT, pCode#, dCode#, Age#, Dos#, Day#, Jg#, Jk#, " &
               "Price1# DOUBLE, Price2# DOUBLE, Price3# DOUBLE, Price4# DOUBLE, Price5# DOUBLE, nmK#, nmE#, Ycode#, Tt#, Comp#, Sungbun#, durSw#, durAge# INT, durAgeSw# INT, " &
               "Br1# INT, Br2# INT, Br3# INT, Br4# INT, Br5# INT, Br6# INT, Br7# INT, Surgical# INT, Thoracic# INT, RTLP# INT, AskUnit#",
               "Code, Unit, Br1, Br4, Jk4, Price14, nmK4, Jk5, Price15, nmK5, Ycode5 = 'N129A', 'T', 12, 2, '20380101', 100, '닉스정', '20390101', 120, '닉스정', '129000001'",
               "Code, Unit, Br1, Br4, Jk5, Price15, nmK5 = 'N129B', '12900001', 30, 1, '20390101', 500, '닉스검사'",
               "Code, Br1, Jk5, nmK5 = 'Z1290', 12, '20390101', '제외'")
    End Sub

    <Fact>
    Public Sub Outside_labs_number_the_dp_entries()
        Talmero()
        Assert.Equal({"위탁검사요양기관 변환이 완료되었습니다.!!!"}, Click(screen.cmdConv8))
        ' Only N129B has a number in Unit, and that number becomes the single dp entry, numbered
        ' 01.
        Assert.Equal({"01|01|12900001"}, Rows("SELECT dp_gubun, dp_code, dp_yoyangkiho FROM dp"))
    End Sub

    <Fact>
    Public Sub Drug_prices_write_ys_jk_yj_and_the_code_map()
        Talmero()
        ' The outside lab job runs first so that ys_sutakgu for N129B can carry the dp code 01.
        Click(screen.cmdConv8)
        Assert.Equal({"약수가코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv9))
        ' The expected values map Br1 12 to 0310 and Br1 30 to 0911, and Br4 to ys_yakgu.
        Assert.Equal({"N129A|0310|2|||3", "N129B|0911|1|12900001|01|1.1"}, Rows("SELECT ys_code, ys_hmcode, ys_yakgu, ys_yoyangno, ys_sutakgu, ys_ilto FROM ys ORDER BY 1"))
        ' N129A has prices in slots 4 and 5, so it gets one jk row per slot and date; N129B has
        ' one.
        Assert.Equal({"N129A|20380101|닉스정|100", "N129A|20390101|닉스정|120", "N129B|20390101|닉스검사|500"},
                     Rows("SELECT jk_code, jk_ymd, jk_kormyung, jk_bodanga FROM jk ORDER BY 1, 2"))
        Assert.Equal({"N129A", "N129B"}, Rows("SELECT ys_code FROM yj ORDER BY 1"))
        ' The code map lives in the test database, which is why this query names it and Dispose
        ' cleans it.
        Assert.Equal({"N129A|N129A", "N129B|N129B"}, Rows("SELECT tc_ocode, tc_yscode FROM tempcode WHERE tc_ocode LIKE 'N129%' ORDER BY 1", "test"))
    End Sub

    <Fact>
    Public Sub Bundles_write_mc_and_mce_lines()
        Talmero()
        ' Drug prices are converted first here so ys already exists;
        ' Bundles_and_treatments_run_without_drug_prices_first covers the other order.
        Click(screen.cmdConv9)
        Source("routine_slip", 30, "key, code, ymd, no, gb1 INT, gb2 INT, gb3 INT, gb4 INT, gb5 INT, tt1, tn2 INT, tt2, defday, Code#, nm#, Dos# DOUBLE, Day# INT, yb#, sw# INT, bun# INT",
               "key, no, defday, Code1, Dos1, Day1, yb1, Code2, nm2 = '129', '1', '닉스묶음', 'N129A', 2, 3, '39', 'M', '식후'")
        Source("routine_dis", 0, "key, code1, code2, code3, code4, code5, code6, Kwa1, Kwa2, Kwa3, Kwa4, Kwa5, Kwa6", "key, code1, Kwa1 = '129', 'J129', '01'")
        Source("routine_present", 30, "key, pre#", "key, pre1 = '129', '묶음 메모'")
        Assert.Equal({"묶음코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv10))
        Assert.Equal({"GR129|99|닉스묶음"}, Rows("SELECT mc_code, mc_hmcode, mc_myung FROM mc"))
        ' The expected lines run in this order: the diagnosis line (index B, Kwa1 in mce_yewe),
        ' the routine_present memo, the drug, and then the Code2 M line whose nm2 text lands in
        ' mce_chamgo. mc_code is GR followed by the key.
        Assert.Equal({"GR129|1|B|J129||01", "GR129|2|A||묶음 메모|", "GR129|3|A|N129A||", "GR129|4|A||식후|"},
                     Rows("SELECT mce_code, mce_dup, mce_index, mce_yscode, mce_chamgo, mce_yewe FROM mce ORDER BY 2"))
        ' Dos1 2 and Day1 3 of the drug line are expected as mce_ilto 2 and mce_chongto 3.
        Assert.Equal({"2|3"}, Rows("SELECT mce_ilto, mce_chongto FROM mce WHERE mce_dup = 3"))
    End Sub

    ' A bundle over two routine_slip rows takes its diagnosis and memo lines once.
    <Fact>
    Public Sub A_bundle_of_two_slip_rows_takes_its_diagnosis_and_memo_once()
        Talmero()
        Click(screen.cmdConv9)
        Source("routine_slip", 30, "key, code, ymd, no, gb1 INT, gb2 INT, gb3 INT, gb4 INT, gb5 INT, tt1, tn2 INT, tt2, defday, Code#, nm#, Dos# DOUBLE, Day# INT, yb#, sw# INT, bun# INT",
               "key, no, defday, Code1, Dos1, Day1, yb1 = '129', '1', '닉스묶음', 'N129A', 2, 3, '39'",
               "key, no, defday, Code1, nm1 = '129', '2', '닉스묶음', 'M', '취침전'")
        Source("routine_dis", 0, "key, code1, code2, code3, code4, code5, code6, Kwa1, Kwa2, Kwa3, Kwa4, Kwa5, Kwa6", "key, code1, Kwa1 = '129', 'J129', '01'")
        Source("routine_present", 30, "key, pre#", "key, pre1 = '129', '묶음 메모'")
        Assert.Equal({"묶음코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv10))
        Assert.Equal({"GR129|1|B|J129||01", "GR129|2|A||묶음 메모|", "GR129|3|A|N129A||", "GR129|4|A||취침전|"},
                     Rows("SELECT mce_code, mce_dup, mce_index, mce_yscode, mce_chamgo, mce_yewe FROM mce ORDER BY 2"))
    End Sub

    <Fact>
    Public Sub Usages_write_br_twice()
        Source("slipyb_sel", 0, "code, usetext", "code, usetext = '39', '하루 세번'")
        Assert.Equal({"용법변환이 완료되었습니다.!!!"}, Click(screen.cmdConv11))
        ' The one usage 39 is expected twice, as 0439 and 1339, with the same text.
        Assert.Equal({"0439|하루 세번", "1339|하루 세번"}, Rows("SELECT br_code, br_myung FROM br ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub Main_symptoms_join_a_charts_lines_by_date()
        Patients()
        ' Chart 129999 has no patient in wj and is expected to be left out. Chart 129001's two
        ' lines of one day are joined by a space, and its two days are separated by vbCrLf.
        Source("historynew", 0, "chtno, ymd, row INT, tx",
               "chtno, ymd, row, tx = '129001', '20390301', 1, '두통'", "chtno, ymd, row, tx = '129001', '20390301', 2, '발열'",
               "chtno, ymd, row, tx = '129001', '20390305', 1, '호전'", "chtno, ymd, row, tx = '129999', '20390301', 1, '없는환자'")
        Assert.Equal({"주요증상 변환이 완료되었습니다.!!"}, Click(screen.cmdConv14))
        Assert.Equal({"00000001|2039-03-01: 두통 발열" & vbCrLf & "2039-03-05 호전"}, Rows("SELECT sjc_chart, sjc_jc FROM sjc"))
    End Sub

    <Fact>
    Public Sub Basic_exams_write_kc()
        Patients()
        ' Only the row marked 기 is expected in kc, with its dashed date compacted and nm1 and nm2
        ' as kc_1 and kc_2.
        Source("labetc", 20, "key, code, ymd, no, sw, nm#",
               "code, ymd, sw, nm1, nm2 = '129001', '2039-03-01', '기', '120', '80'", "code, ymd, sw, nm1 = '129001', '20390302', '안', '0.8'")
        Assert.Equal({"기초검사 변환이 완료되었습니다.!!"}, Click(screen.cmdConv15))
        Assert.Equal({"00000001|20390301|120|80"}, Rows("SELECT kc_chart, kc_ymd, kc_1, kc_2 FROM kc"))
    End Sub

    <Fact>
    Public Sub Eligibility_checks_write_nmsgdis_and_mark_the_car_insurance()
        ' Type 2 in jhbr1 gives patient 1 the car insurance mark that the last assertion expects
        ' as type 05 with bh_jongbl 4.
        Patients("2")
        Source("m2result", 19, "ykiho, ymd, sujinjaJuminNo, sujinjaJuminNm, qlfType, sbrdnType, obstRegDt, qlfChwidukDt, disRegPrson#",
               "ymd, sujinjaJuminNo, sujinjaJuminNm, qlfType, sbrdnType, disRegPrson1 = '20390301', '3901011234567', '김닉스', '7', 'M011', 'A   2039010120391231J1290'")
        Assert.Equal({"자격확인내역 변환이 완료되었습니다.!!"}, Click(screen.cmdConv17))
        Assert.Equal({"1|3901011234567|20390101|20391231|김닉스|A|J1290"},
                     Rows("SELECT ndis_index, " & Decryptsql("ndis_jumin") & ", ndis_symd, ndis_eymd, ndis_suname, ndis_gongsang, ndis_skcode1 FROM nmsgdis"))
        Assert.Equal({"00000001|05|4"}, Rows("SELECT bh_chart, bh_yuhyung, bh_jongbl FROM bh WHERE bh_chart = '00000001'"))
    End Sub

    <Fact>
    Public Sub Symptoms_write_cc()
        Source("select_pre", 0, "code, nm", "code, nm = 'S129', '기침'")
        Assert.Equal({"증상 변환이 완료되었습니다.!!"}, Click(screen.cmdConv18))
        Assert.Equal({"01|S129|기침"}, Rows("SELECT cc_gubun, cc_code, cc_myung FROM cc"))
    End Sub

    ''' <summary>Sets the 진료 tab's dates and clicks 진료내역변환.</summary>
    Private Function ConvertTreatments(fromDay As Date, toDay As Date) As List(Of String)
        ' Tab index 1 holds the date pickers that cmdJinryoConv reads.
        screen.tabConv.SelectedTabIndex = 1
        screen.dtpSymd.Value = fromDay
        screen.dtpEymd.Value = toDay
        Return Click(screen.cmdJinryoConv)
    End Function

    ' An outpatient visit of 129001 on 2039-03-10 (a drug on a prescription slip, a free-text line, a
    ' diagnosis, a note, an eye lab) and the discharge day of 129002 (a drug for five days).
    <Fact>
    Public Sub Treatments_write_jr_jy_jc_js_kb_and_input()
        Patients()
        Admissions()
        Talmero()
        Click(screen.cmdConv9)
        ' K1 (gb1 0) and K2 (gb1 6) fall in the period and are expected with jr_weibgu 2 and 1,
        ' while K3 lies outside it. Tables named for the month, such as jr203903, are read from
        ' s12_jinryo01.
        Source("nix2039.list2039", 5, "key, code, ymd, id, nm, gb1 INT, gb2, gb3 INT, gb4 INT, gb5 INT, gb6 INT, nw INT, tme, sw# INT, Tn# INT, tt#",
               "key, code, ymd, gb1, gb2, tme, Tn1 = 'K1', '129001', '20390310', 0, '01', '09:30', 1",
               "key, code, ymd, gb1, gb2 = 'K2', '129002', '20390306', 6, '01'",
               "key, code, ymd, gb1, gb2 = 'K3', '129001', '20390401', 0, '01'")
        Source("nix2039.ch_head2039", 0, "chtno, ymd, userid INT", "chtno, ymd, userid = '129001', '20390310', 1")
        Source("nix2039.ch_slip3903", 30, "key, code, ymd, no, gb1 INT, gb2 INT, gb3 INT, gb4 INT, gb5 INT, tn1 INT, tn2 INT, tt1, tt2, johap_bun INT, johap, kwange, boho_sung, " &
               "jumin, yulyek, nm, pnm, gb6 INT, code#, nm#, dos# DOUBLE, day# INT, yb#, sw# INT, bun# INT, sw_a#",
               "key, no, code1, dos1, day1, yb1, code2, nm2 = 'K1', '1', 'N129A', 1, 3, '39', 'M', '식후 30분'",
               "key, no, code1, dos1, day1 = 'K2', '1', 'N129A', 1, 5")
        ' The diagnosis code J12.9+ is expected in js as J129, with js_part R.
        Source("nix2039.ch_disday3903", 12, "key, code, ymd, sw, no INT, tn1 INT, tn2 INT, tt1, tt2, license, temptext1, temptext2, temptext3, temptext4, temptext5, temptext6, " &
               "code#, nm#, tuk#, sang#, gb#, susul#, kwa#, day#, way#, kulka#, ro#, disid#",
               "key, code, ymd, code1, nm1, day1 = 'K1', '129001', '20390310', 'J12.9+', '닉스염', '20390310'")
        Source("nix2039.ch_present3903", 30, "key, pre#", "key, pre1 = 'K1', '외래 메모'")
        ' The visit's ps_head seq 00007 matches the expected jy_gyobu and kb_gyobu of 7 for chart
        ' 1.
        Source("nix2039.ps_head3903", 0, "chtno, ymd, seq, uday INT", "chtno, ymd, seq, uday = '129001', '20390310', '00007', 3")
        Source("nix2039.ps_slip3903", 0, "chtno, ymd, seq, rowno INT, tt1, mday INT, mdos INT, mcap DOUBLE",
               "chtno, ymd, seq, rowno, tt1, mday, mdos, mcap = '129001', '20390310', '00007', 1, 'N129A', 3, 3, 1")
        Source("nix2039.labetc2039", 20, "key, code, ymd, no, sw, nm#", "key, code, ymd, no, sw, nm1, nm2 = 'E1', '129001', '20390310', '1', '좌', '시력', '1.0'")
        Assert.Equal({"진료자료 변환 작업이 완료되었습니다.!!"}, ConvertTreatments(#3/1/2039#, #3/31/2039#))
        Assert.Equal({"2|00000001|20390310|06|01|0930", "1|00000002|20390306|06|01|"},
                     Rows("SELECT jr_weibgu, jr_chart, jr_ymd, jr_yuhyung, jr_jinchal, jr_time FROM jr203903 ORDER BY 2", "s12_jinryo01"))
        Assert.Equal({"00000001|1|N129A|닉스정|03|10||3|3|7|1339|", "00000002|1|N129A|닉스정|03|10|*|5|1|0||1", "00000002|2|00001000|퇴원약조제료|03|22|*|5|1|0||1"},
                     Rows("SELECT jy_chart, jy_dup, jy_yscode, jy_myung, jy_hcode, jy_mcode, jy_wecode, jy_chongto, jy_haesu, jy_gyobu, jy_yongbup, jy_tewonyak FROM jy203903 ORDER BY 1, 2", "s12_jinryo01"))
        Assert.Equal({"00000001|1|3|외래 메모", "00000001|2|3|식후 30분"}, Rows("SELECT jc_chart, jc_dup, jc_chgubun, jc_chamgo FROM jc203903 ORDER BY 2", "s12_jinryo01"))
        Assert.Equal({"00000001|J129|R|닉스염"}, Rows("SELECT js_chart, js_skcode, js_part, js_etc4 FROM js203903", "s12_jinryo01"))
        Assert.Equal({"00000001|7|3"}, Rows("SELECT kb_chart, kb_gyobu, kb_chongto FROM kb203903", "s12_jinryo01"))
        Assert.Equal({"00000001|20390310|시력|1.0"}, Rows("SELECT in_chart, in_ymd, in_section, in_var1 FROM input"))
        ' The main window's progress bar is expected to finish at 100 after the job.
        Assert.Equal(100, main.barMain.Value)
    End Sub

    ' New target databases without 약수가등록 first: 묶음자료 and 진료내역변환 make ys, jk and yj themselves.
    <Fact>
    Public Sub Bundles_and_treatments_run_without_drug_prices_first()
        Patients()
        Talmero()
        ' Removing ys, jk and yj makes the bundle job build these tables itself before it can map
        ' N129A.
        Exec("DROP TABLE IF EXISTS s12_milavia.ys, s12_milavia.jk, s12_milavia.yj")
        Source("routine_slip", 30, "key, code, ymd, no, gb1 INT, gb2 INT, gb3 INT, gb4 INT, gb5 INT, tt1, tn2 INT, tt2, defday, Code#, nm#, Dos# DOUBLE, Day# INT, yb#, sw# INT, bun# INT",
               "key, no, defday, Code1, Dos1, Day1 = '129', '1', '닉스묶음', 'N129A', 2, 3")
        Assert.Equal({"묶음코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv10))
        Assert.Equal({"GR129|N129A"}, Rows("SELECT mce_code, mce_yscode FROM mce WHERE mce_yscode LIKE 'N129%'"))
        ' They are dropped again so the treatment job also starts without them.
        Exec("DROP TABLE IF EXISTS s12_milavia.ys, s12_milavia.jk, s12_milavia.yj")
        Source("nix2039.list2039", 5, "key, code, ymd, id, nm, gb1 INT, gb2, gb3 INT, gb4 INT, gb5 INT, gb6 INT, nw INT, tme, sw# INT, Tn# INT, tt#",
               "key, code, ymd, gb1, gb2 = 'K1', '129001', '20390310', 0, '01'")
        Source("nix2039.ch_slip3903", 30, "key, code, ymd, no, gb1 INT, gb2 INT, gb3 INT, gb4 INT, gb5 INT, tn1 INT, tn2 INT, tt1, tt2, johap_bun INT, johap, kwange, boho_sung, " &
               "jumin, yulyek, nm, pnm, gb6 INT, code#, nm#, dos# DOUBLE, day# INT, yb#, sw# INT, bun# INT, sw_a#", "key, no, code1, dos1, day1 = 'K1', '1', 'N129A', 1, 3")
        Assert.Equal({"진료자료 변환 작업이 완료되었습니다.!!"}, ConvertTreatments(#3/1/2039#, #3/31/2039#))
        Assert.Equal({"00000001|20390310"}, Rows("SELECT jr_chart, jr_ymd FROM jr203903", "s12_jinryo01"))
        Assert.Equal({"00000001|N129A|닉스정"}, Rows("SELECT jy_chart, jy_yscode, jy_myung FROM jy203903", "s12_jinryo01"))
    End Sub

    ' Two images of 129001 on 2039-03-10 in folders A and B; the third is missing, the fourth is dated
    ' after the period.
    <Fact>
    Public Sub Captures_write_ca_and_the_yearly_cap_table()
        Patients()
        ' The folder sits under the temp path, and the Finally block removes it even when an
        ' assertion fails.
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "screen12-capture")
        ' Only folders A, B and D are made, so row c3 points at a missing folder C, and row c4
        ' with D falls after the period.
        For Each f In {"A", "B", "D"}
            IO.Directory.CreateDirectory(IO.Path.Combine(dir, f))
            IO.File.WriteAllBytes(IO.Path.Combine(dir, f, "129001.jpg"), Text.Encoding.ASCII.GetBytes("image " & f))
        Next
        Source("capture", 0, "key, code, ymd, picno INT, picnm, tt2",
               "key, code, ymd, picno, picnm, tt2 = 'c1', '129001', '20390310', 1, 'jpg', 'A'", "key, code, ymd, picno, picnm, tt2 = 'c2', '129001', '20390310', 2, 'jpg', 'B'",
               "key, code, ymd, picno, picnm, tt2 = 'c3', '129001', '20390310', 3, 'jpg', 'C'", "key, code, ymd, picno, picnm, tt2 = 'c4', '129001', '20390401', 1, 'jpg', 'D'")
        Try
            screen.tabConv.SelectedTabIndex = 2
            screen.txtIDir.Text = dir
            screen.dtpCSymd.Value = #3/1/2039#
            screen.dtpCEymd.Value = #3/31/2039#
            ' The capture job is expected to show two message boxes, in this order.
            Assert.Equal({"캡쳐 변환이 완료되었습니다.!!", "캡쳐자료변환이 완료되었습니다.!!!"}, Click(screen.cmdCapture))
            Dim ca = Rows("SELECT ca_auto, ca_chart, ca_ymd, ca_gubun FROM ca")
            ' ca_auto is generated, so it is cut off before comparing; the two images of one chart
            ' and day share a single ca row.
            Assert.Equal({"00000001|20390310|S"}, ca.Select(Function(r) r.Substring(r.IndexOf("|") + 1)).ToArray())
            Dim caAuto = ca(0).Split("|"c)(0)
            ' Each cap2039 row is tied back to that ca row through cap_caauto.
            Assert.Equal({caAuto & "|00000001|1", caAuto & "|00000001|2"}, Rows("SELECT cap_caauto, cap_chart, cap_no FROM cap2039 ORDER BY cap_no"))
            ' cap_image holds the file bytes gzip-compressed; decompressing returns the text
            ' written into each file above.
            Dim images = My_SELECT(myCon, "SELECT cap_image FROM cap2039 ORDER BY cap_no", "s12_milavia").Rows.Cast(Of DataRow).Select(
                Function(r) New IO.StreamReader(New IO.Compression.GZipStream(New IO.MemoryStream(CType(r(0), Byte())), IO.Compression.CompressionMode.Decompress)).ReadToEnd())
            Assert.Equal({"image A", "image B"}, images.ToArray())
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    ' The rules the jobs rest on: the screen's checks of its inputs, an empty source.
    <Fact>
    Public Sub A_period_that_ends_before_it_starts_is_refused()
        ' The reversed period is refused before any work, so the tab stays enabled and no jr2039
        ' table is created.
        Assert.Equal({"시작일자가 종료일자 보다 큽니다.!!"}, ConvertTreatments(#4/1/2039#, #3/1/2039#))
        Assert.True(screen.tabConv.Enabled)
        Assert.Empty(Rows("SHOW TABLES LIKE 'jr2039%'", "s12_jinryo01"))
    End Sub

    <Fact>
    Public Sub Captures_need_an_existing_folder()
        screen.tabConv.SelectedTabIndex = 2
        screen.txtIDir.Text = IO.Path.Combine(IO.Path.GetTempPath(), "screen12-no-such-folder")
        ' A folder that does not exist stops the capture job before ca is created.
        Assert.Equal({"닉스 캡쳐 디렉토리를 선택하세요.!!"}, Click(screen.cmdCapture))
        Assert.Empty(Rows("SHOW TABLES LIKE 'ca'"))
    End Sub

    <Fact>
    Public Sub An_empty_source_writes_no_patients()
        ' No row strings are passed, so the person table exists but is empty.
        Source("person", 5, "code, gb1 INT, nm, ID, Tel, Post, addr1, addr2, ymd, lastymd, mv, mm, gb2, hpp, Email, pid, Jk#, jhbr#, jh#, jhid#, pnm#, fm#")
        Assert.Equal({"변환할 인적사항이 없습니다.!!"}, Click(screen.cmdConv6))
        ' wj is still queried without error, which shows the table exists with no rows.
        Assert.Empty(Rows("SELECT * FROM wj"))
    End Sub

    <Fact>
    Public Sub An_unreachable_server_stops_the_job()
        screen.txtServer.Text = "127.0.0.1,1"
        Assert.Equal({"Sql Server에 연결할 수 없습니다."}, Click(screen.cmdConv2))
        ' The failed connection leaves the tab enabled, as the refused period does.
        Assert.True(screen.tabConv.Enabled)
    End Sub

End Class
