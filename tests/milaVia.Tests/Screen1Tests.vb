Imports System.IO
Imports System.Text

' Screen 1 (frmOtherType1, 의사랑): its jobs run from its buttons on text exports, an Excel sheet and
' JPEG images that the tests write. The target databases are this part's own (Screen1Db, made again
' for each test); the staging tables in "test" and the forms in "emr" are the ones the screen names,
' and only screen 1 uses them.
Public Class Screen1Db
    Implements IDisposable

    ''' <summary>
    ''' Main is the target database that the constructor assigns to WSREC.DBDir. Jinryo and Mis are
    ''' prefixes: "01" is appended to each to name the databases that are created, while
    ''' WSREC.JinryoDir and WSREC.MisDir get the bare prefixes.
    ''' </summary>
    Public Const Main As String = "s1_milavia"
    Public Const Jinryo As String = "s1_jinryo"
    Public Const Mis As String = "s1_hjinryo"

    ''' <summary>
    ''' Empties the part's databases before each test. The fixture object is shared by every test of
    ''' the class, but each test's constructor calls Reset, so no test sees rows left by another.
    ''' </summary>
    Public Sub Reset()
        ' myCon must be open before My_EXECUTE and My_SELECT can run.
        Connect()
        ' Dropping first lets the CREATE DATABASE below, which has no IF NOT EXISTS, succeed even
        ' after a run that stopped before cleanup.
        Drop()
        For Each db In {Main, Jinryo & "01", Mis & "01"}
            My_EXECUTE(myCon, "CREATE DATABASE " & db, "milavia")
        Next
    End Sub

    ''' <summary>
    ''' Runs once after the class's last test, so the databases and staging tables of the final test
    ''' are removed too.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Connect()
        Drop()
    End Sub

    ' The part's databases and the screen's staging tables in "test" (only screen 1 makes these names).
    Private Shared Sub Drop()
        ' Drops the same three names that Reset creates.
        For Each db In {Main, Jinryo & "01", Mis & "01"}
            My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & db, "milavia")
        Next
        ' The pattern is anchored at both ends. It matches only the fixed staging names and the
        ' six treatment prefixes followed by a four-digit year (jso2019, tri2021 and so on), so
        ' other tables in "test" are left alone.
        Dim staged As DataTable = My_SELECT(myCon, "SELECT TABLE_NAME FROM information_schema.TABLES WHERE TABLE_SCHEMA = 'test' AND TABLE_NAME REGEXP '^(hosinfo|userinfo|patient|patient1|patientc|patient_de|adm|sugacode|examcode|mukkeummain|mukkeumsub|symptomcode|patientestimate|wardinfo|mmain|mimg|(jsi|disi|tri|jso|diso|tro)[0-9]{4})$'", "test")
        ' Each matched table is dropped by name; IF EXISTS makes a repeat harmless.
        For Each r As DataRow In staged.Rows
            My_EXECUTE(myCon, "DROP TABLE IF EXISTS " & r(0).ToString(), "test")
        Next
    End Sub

End Class

''' <summary>
''' xUnit builds a new instance for every test. The constructor resets the shared fixture and points
''' the three WSREC directories at the part's databases, and Dispose puts them back. Each test opens
''' the screen itself through Open, after writing the export files it needs.
''' </summary>
Public Class Screen1Tests
    Implements IClassFixture(Of Screen1Db), IDisposable

    ''' <summary>
    ''' The treatment database: the month tables jr, js, jy and jc written by 진료자료변환 and 진료확인번호 land
    ''' here.
    ''' </summary>
    Private Const Site As String = Screen1Db.Jinryo & "01"
    ''' <summary>
    ''' Holds DBDir, JinryoDir and MisDir in that order; Dispose restores them by the same indexes.
    ''' </summary>
    Private ReadOnly saved As String()
    Private ReadOnly dataDir As String
    ''' <summary>
    ''' Set only by Open, so they stay Nothing in a test that never opens the screen; Dispose checks
    ''' for that.
    ''' </summary>
    Private main As frmOtherConversion
    Private screen As frmOtherType1

    Public Sub New(fixture As Screen1Db)
        ' Reset runs per test, not once per class, because the fixture's constructor does not
        ' create the databases.
        fixture.Reset()
        saved = {WSREC.DBDir, WSREC.JinryoDir, WSREC.MisDir}
        WSREC.DBDir = Screen1Db.Main
        WSREC.JinryoDir = Screen1Db.Jinryo
        WSREC.MisDir = Screen1Db.Mis
        ' A GUID-named folder keeps each test's export files apart; Dispose deletes it with
        ' everything inside.
        dataDir = Path.Combine(Path.GetTempPath(), "s1_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dataDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The screen is disposed before the main window that hosts it is released.
        If screen IsNot Nothing Then screen.Dispose()
        If main IsNot Nothing Then Release(main)
        Connect()
        ' Connect comes first so the restored settings apply on an open connection, matching the
        ' order used in the fixture.
        WSREC.DBDir = saved(0) : WSREC.JinryoDir = saved(1) : WSREC.MisDir = saved(2)
        Directory.Delete(dataDir, True)
    End Sub

    ' Opens the screen as the main window's subFormLoad does; the data directory is the test's.
    Private Sub Open()
        ' Follows the main window's own order: both forms are created, the screen is placed in the
        ' main window, then the window is shown.
        main = New frmOtherConversion()
        screen = New frmOtherType1()
        OpenInMainWindow(main, screen)
        main.Show()
        ' Every job reads its exports from this folder. Tests that need an empty or missing folder
        ' set txtUDir again after Open.
        screen.txtUDir.Text = dataDir
    End Sub

    ' One exported line: n fields, the given ones (1-based field number, value) set, the rest blank.
    Private Shared Function Fields(n As Integer, ParamArray values As Object()) As String
        ' Starts with n empty fields; a value's field number must not exceed n, or the index is
        ' out of range.
        Dim f As String() = Enumerable.Repeat("", n).ToArray()
        ' values come in pairs of field number and value. For example Fields(4, 1, "A", 3, "B")
        ' gives "A,,B,".
        For i As Integer = 0 To values.Length - 1 Step 2
            f(CInt(values(i)) - 1) = CStr(values(i + 1))
        Next
        ' Values are joined without quoting, so a value holding a comma becomes two fields unless
        ' the test wraps it in single quotes.
        Return String.Join(",", f)
    End Function

    ' Writes <name>.mon (or another extension) as the vendor exports it: CP949, records ended by CRLF.
    Private Sub Export(name As String, ParamArray lines As String())
        ' The jobs look for name.mon first; ExportAs is used when another extension is needed.
        ExportAs(name & ".mon", lines)
    End Sub

    Private Sub ExportAs(fileName As String, ParamArray lines As String())
        ' Every line, the last included, ends with CRLF. Passing a single empty line therefore
        ' writes a file holding only CRLF, which the empty-source test relies on.
        File.WriteAllText(Path.Combine(dataDir, fileName), String.Join(vbCrLf, lines) & vbCrLf, Encoding.GetEncoding(949))
    End Sub

    ' The rows of a query, each as its values joined by spaces.
    Private Shared Function Lines(sql As String, Optional db As String = Screen1Db.Main) As String()
        ' Columns are joined with single spaces and a null prints as nothing, so a blank column
        ' shows as two spaces in a row, as in "00001902 08  1".
        Return My_SELECT(myCon, sql, db).Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)).ToArray()
    End Function

    Private Shared Function Value(sql As String, Optional db As String = Screen1Db.Main) As String
        ' The first row's text, or Nothing when the query returns no rows.
        Return Lines(sql, db).FirstOrDefault()
    End Function

    ' Ticks only the given copy boxes (전체 off).
    Private Sub CopyOnly(ParamArray boxes As DevComponents.DotNetBar.Controls.CheckBoxX())
        ' chkAll is turned off first because, while it is on, it clears and locks the single boxes
        ' (see the radio-box test).
        screen.chkAll.Checked = False
        For Each box In boxes
            box.Checked = True
        Next
    End Sub

    ' Clicks a button of the screen and returns the texts of the message boxes it showed.
    Private Function Click(button As Button) As List(Of String)
        ' Dialogs.Answer runs the click and collects the text of each message box in the order
        ' shown; an empty list means no box appeared.
        Return Dialogs.Answer(Sub() button.PerformClick())
    End Function

    Private Sub Tab(index As Integer)
        ' The tests use index 0 for 기초자료, 1 for 진료자료, 2 for 서식 and 4 for 진료확인번호.
        screen.tabConv.SelectedTabIndex = index
    End Sub

    ' ---------------------------------------------------------------------------------------------
    ' 기초자료: 복사 and the conversion buttons

    <Fact>
    Public Sub HospInfo_copy_and_conversion_fill_setup_from_the_latest_row()
        ' Field 17 is the row's date. The second row is dated earlier, so the conversion must take
        ' its values from the first row even though both are staged.
        Export("hosinfo",
               Fields(22, 1, "19000001", 2, "새봄의원", 3, "홍길동", 4, "1234567890", 7, "서울시 중구", 11, "04500", 17, "20200101"),
               Fields(22, 1, "19000000", 2, "옛이름의원", 17, "20100101"))
        Open()
        CopyOnly(screen.chkCopy1)
        Assert.Equal({"기초자료복사 작업이 완료되었습니다.!!"}, Click(screen.cmdCopy))
        ' Copying stages every line of the export, so both rows are in test.hosinfo.
        Assert.Equal("2", Value("SELECT COUNT(*) FROM hosinfo", "test"))

        ' Choosing the local institution type is what makes setup item 031 read "L".
        screen.optLocal.Checked = True
        Assert.Equal({"병원정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv1))
        ' Each setup number is read under code "01" and compared, in order, with the value
        ' expected from the newer hosinfo row.
        Assert.Equal({"19000001", "새봄의원", "홍길동", "04500", "L"}, {"001", "005", "024", "007", "031"}.Select(Function(no) ServerSetupRead("01", no)))
    End Sub

    <Fact>
    Public Sub Doctor_conversion_renumbers_the_doctors()
        ' Field 11 decides who is converted: the two rows with "1" become doctors and the row with
        ' "2" is left out.
        Export("userinfo",
               Fields(18, 1, "D7", 3, "이의사", 6, "010-1111-2222", 11, "1", 18, "12345"),
               Fields(18, 1, "D3", 3, "박의사", 11, "1", 18, "23456"),
               Fields(18, 1, "N1", 3, "최간호", 11, "2", 18, "99999"))
        Open()
        CopyOnly(screen.chkCopy2)
        Click(screen.cmdCopy)
        Assert.Equal({"의사정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv2))
        ' Codes are assigned by the source ID, not by file order, so D3 becomes 01 and D7 02.
        ' Hyphens leave the phone number, and the source ID is kept in doctor_etc10.
        Assert.Equal({"01 박의사 23456 D3 ", "02 이의사 12345 D7 01011112222"}, Lines("SELECT doctor_code, doctor_name, doctor_meonheo, doctor_etc10, doctor_etc2 FROM doctor ORDER BY doctor_code"))
    End Sub

    <Fact>
    Public Sub Patient_conversion_writes_patients_insurance_and_consent()
        ' Chart 1901 is padded to eight digits as 00001901, and the raw chart goes to wj_xray. The
        ' birthday comes from the resident number: 800101-1… gives 19800101, and 050505-4… gives
        ' 20050505.
        Export("patient",
               Fields(28, 1, "1901", 2, "김철수", 5, "800101-1234567", 6, "100-011", 7, "서울시 중구", 11, "1", 12, "2019-01-05", 13, "12345678", 15, "4", 16, "1-2345", 18, "김아빠"),
               Fields(28, 1, "1902", 2, "이영희", 5, "050505-4234567", 11, "2", 13, "AB12", 14, "한국화재", 15, "6", 16, "9-87"))
        ' patient1 supplies the mobile number and, through field 10, the first-visit date; 1902
        ' has no patient1 row.
        Export("patient1", Fields(24, 1, "1901", 5, "010-9999-8888", 10, "2018-12-01"))
        Open()
        CopyOnly(screen.chkCopy3)
        Click(screen.cmdCopy)
        Assert.Equal({"인적사항변환이 완료되었습니다.!!!"}, Click(screen.cmdConv3))
        Assert.Equal({"00001901 김철수 1901 20181201 01099998888 19800101 8001011234567", "00001902 이영희 1902 19950101  20050505 0505054234567"},
                     Lines("SELECT wj_chart, wj_suname, wj_xray, wj_fymd, wj_hptel, wj_birthday, " & Decryptsql("wj_jumin", "jumin") & " FROM wj ORDER BY wj_chart"))
        ' Field 15 maps to the insurance type (4 to 05, 6 to 08). Field 16's number with its
        ' hyphen removed lands in bh_kwange as 5 and 1, and field 13 becomes bh_saupkiho.
        Assert.Equal({"00001901 05 2 5 김아빠 12345678", "00001902 08  1 이영희 AB12"}, Lines("SELECT bh_chart, bh_yuhyung, bh_jongbl, bh_kwange, bh_piboname, bh_saupkiho FROM bh ORDER BY bh_chart"))
        ' One consent row per converted patient.
        Assert.Equal("2", Value("SELECT COUNT(*) FROM piinformation"))
        ' Field 14's company name is stored in jh under the patient's field 13 code, with the same
        ' insurance type.
        Assert.Equal("한국화재 08", Value("SELECT jh_saupmyung, jh_yuhyung FROM jh WHERE jh_saupkiho = 'AB12'"))
    End Sub

    ' A long-term-care stay split by month, with its patient ratings, and a short stay in one month.
    <Fact>
    Public Sub Admission_conversion_writes_stays_periods_wards_and_ratings()
        ' Only 1901 has a patient row; 1902 is admitted without one, which shows in its empty name
        ' and its different type below.
        Export("patient", Fields(28, 1, "1901", 2, "김철수", 5, "800101-1234567", 11, "1", 15, "4"))
        Export("patient1", Fields(24, 1, "1901"))
        Export("adm",
               Fields(40, 1, "11", 2, "1901", 5, "23", 6, "2019-03-25", 7, "09:30:00", 9, "2019-05-10", 10, "11:00:00", 16, "1", 19, "4"),
               Fields(40, 1, "12", 2, "1902", 5, "23", 6, "2019-04-02", 7, "10:00:00", 9, "2019-04-05", 16, "0", 19, "0"))
        ' 8 characters followed by 257 ones; the first 8 become ldl_yoyangkiho (see the last
        ' assertion).
        Dim rating As String = "12345678" & New String("1"c, 257)
        Export("patientestimate",
               Fields(8, 1, "201903", 2, "1901", 3, "11", 4, "2019-03-26", 5, rating, 6, "2"),
               Fields(8, 1, "201905", 2, "1901", 3, "11", 4, "2019-05-02", 5, rating, 6, "2"))
        Export("jsi2019", Fields(45, 1, "1", 2, "11", 3, "1901", 4, "2019-03-25"), Fields(45, 1, "2", 2, "12", 3, "1902", 4, "2019-04-02"))
        Open()
        ' The patient, admission and rating exports are staged together, since the admission job
        ' reads all three.
        CopyOnly(screen.chkCopy3, screen.chkCopy5, screen.chkCopy9)
        Click(screen.cmdCopy)
        Click(screen.cmdConv3)
        ' The inpatient treatment export of the stay's year has to be staged as well, so the copy
        ' runs on tab 1 with inpatient chosen.
        TreatmentRange(#2019-01-01#, #2019-12-31#)
        screen.optIb.Checked = True
        Click(screen.cmdJinryoCopy)
        Tab(0)
        ' Long-term care is the type under which a stay is split into monthly ich rows.
        screen.optLongterm.Checked = True

        Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(screen.cmdConv5))
        ' Times lose their colon and seconds (09:30:00 becomes 0930), and it_chamgo keeps the adm
        ' number.
        Assert.Equal({"00001901 20190325 0930 20190510 2 김철수 11", "00001902 20190402 1000 20190405 2  12"}, Lines("SELECT it_chart, it_ibymd, it_ibtime, it_teymd, it_gubun, it_suname, it_chamgo FROM it ORDER BY it_chart"))
        ' 1901's stay spans three months and gets three rows: only the last carries the discharge
        ' (gubun 2), the others stay open (gubun 1). 1902's stay fits in one month and gets a
        ' single gubun 2 row.
        Assert.Equal({"00001901 20190325 20190331 1 05", "00001901 20190401 20190430 1 05", "00001901 20190501 20190510 2 05", "00001902 20190402 20190405 2 06"},
                     Lines("SELECT ch_chart, ch_startymd, ch_endymd, ch_gubun, ch_yuhyung FROM ich ORDER BY ch_chart, ch_startymd"))
        ' One bed row per stay.
        Assert.Equal("2", Value("SELECT COUNT(*) FROM bsh"))
        ' One row per rating month that has a rating. The month of admission starts on the
        ' admission day rather than the 1st, and the month between the two ratings gets no row.
        Assert.Equal({"20190325 20190326 12345678 김철수", "20190501 20190502 12345678 김철수"}, Lines("SELECT ldl_startymd, ldl_ymd, ldl_yoyangkiho, ldl_suname FROM ltcdrglist ORDER BY ldl_startymd"))
    End Sub

    ' Patient 1901 (김철수) with the long-term-care stay of adm number 11 and the given rating rows,
    ' copied and converted up to 입퇴원변환 (cmdConv5).
    Private Sub LongTermStay(admitted As String, discharged As String, ParamArray ratings As String())
        ' Shared setup for the rating tests: the same copy and conversion steps as the admission
        ' test, stopping just before cmdConv5.
        Export("patient", Fields(28, 1, "1901", 2, "김철수", 5, "800101-1234567", 11, "1", 15, "4"))
        Export("patient1", Fields(24, 1, "1901"))
        Export("adm", Fields(40, 1, "11", 2, "1901", 5, "23", 6, admitted, 7, "09:30:00", 9, discharged, 10, "11:00:00", 16, "1", 19, "4"))
        ' The rating lines are exported as given, so a test can leave a month without a rating.
        Export("patientestimate", ratings)
        Export("jsi2019", Fields(45, 1, "1", 2, "11", 3, "1901", 4, admitted))
        Open()
        CopyOnly(screen.chkCopy3, screen.chkCopy5, screen.chkCopy9)
        Click(screen.cmdCopy)
        Click(screen.cmdConv3)
        TreatmentRange(#2019-01-01#, #2019-12-31#)
        screen.optIb.Checked = True
        Click(screen.cmdJinryoCopy)
        Tab(0)
        screen.optLongterm.Checked = True
    End Sub

    ' A rating of stay 11 for month ym, made on ymd.
    Private Shared Function Rating(ym As String, ymd As String) As String
        ' Field 5 is the 8-character code followed by 257 ones, 265 characters in all.
        Return Fields(8, 1, ym, 2, "1901", 3, "11", 4, ymd, 5, "12345678" & New String("1"c, 257), 6, "2")
    End Function

    ' The admission month has no rating: it takes the one of the month after.
    <Fact>
    Public Sub A_first_month_without_a_rating_takes_the_next_months()
        ' The stay begins in March but only April has a rating, so both the March and the April
        ' rows carry the April rating's date.
        LongTermStay("2019-03-25", "2019-04-10", Rating("201904", "2019-04-02"))
        Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(screen.cmdConv5))
        Assert.Equal({"20190325 20190402", "20190401 20190402"}, Lines("SELECT ldl_startymd, ldl_ymd FROM ltcdrglist ORDER BY ldl_startymd"))
    End Sub

    ' A patient and a tester (the rating's last characters) whose names hold an apostrophe.
    <Fact>
    Public Sub Names_with_an_apostrophe_are_stored_in_the_rating()
        LongTermStay("2019-03-05", "2019-03-20", Rating("201903", "2019-03-06"))
        ' LEFT keeps the code and the first 251 ones, then appends the name. The doubled quote is
        ' SQL escaping, so the stored tester name holds one apostrophe.
        My_EXECUTE(myCon, "UPDATE patientestimate SET 필드5 = CONCAT(LEFT(필드5, 259), 'O''Hara')", "test")
        ' The rating row's patient name is taken from wj, so an apostrophe there reaches the
        ' insert too.
        My_EXECUTE(myCon, "UPDATE wj SET wj_suname = 'D''Arcy'", Screen1Db.Main)
        Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(screen.cmdConv5))
        Assert.Equal({"20190305 D'Arcy O'Hara"}, Lines("SELECT ldl_startymd, ldl_suname, ldl_tester FROM ltcdrglist"))
    End Sub

    ' 약수가: drugs from sugacode, then fees from examcode (sugaConv), with their dated prices.
    <Fact>
    Public Sub Drug_and_fee_conversion_writes_codes_prices_and_labs()
        ' Field 61 becomes the drug's code, and field 3 is kept as jk_ycode. The price dates are
        ' fields 7 and 8, with prices in fields 10, 11 and 16.
        Export("sugacode",
               Fields(64, 1, "A", 2, "0001", 3, "641900010", 4, "T", 5, "타이레놀정", 7, "2019-01-01", 8, "2020-01-01", 10, "100", 11, "120", 16, "150", 22, "1", 23, "3", 25, "0301", 26, "3", 61, "TYL"),
               Fields(64, 1, "A", 2, "0002", 3, "641900011", 5, "빠지는약", 23, "3", 25, "0301", 61, "#OLD"),
               Fields(64, 1, "A", 2, "?003", 3, "641900012", 5, "물음표", 23, "3", 25, "0301", 61, "QQ"))
        ' Fee codes come from field 53 and their price from field 13 from the date in field 10.
        ' Field 46 is the lab's institution code.
        Export("examcode",
               Fields(55, 2, "E1", 3, "AA157", 4, "초진진찰료", 6, "1", 10, "2019-01-01", 13, "10000", 24, "0101", 53, "AA157"),
               Fields(55, 2, "E2", 3, "C3711", 4, "혈액검사", 6, "1", 8, "5", 10, "2019-01-01", 13, "2000", 24, "0901", 46, "11100011", 53, "C3711"))
        Open()
        CopyOnly(screen.chkCopy6)
        Click(screen.cmdCopy)

        ' The query below joins jk on a single price date, so only codes priced from that day
        ' appear in it.
        Assert.Equal({"약수가코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv6))
        ' The group code keeps its first two digits and ends in "10": 0301 gives 0310, 0101 gives
        ' 0110. The fee whose field 8 is 5 gets sutakgu 05.
        Assert.Equal({"AA157 0110 1  AA157", "C3711 0910 1 05 C3711", "TYL 0310 3  641900010"},
                     Lines("SELECT ys_code, ys_hmcode, ys_yakgu, ys_sutakgu, jk_ycode FROM ys, jk WHERE jk_code = ys_code AND jk_ymd = '20190101' ORDER BY ys_code"))
        ' Field 16's price applies only to the first date's ildanga; from the second date all
        ' three prices are field 11's.
        Assert.Equal({"20190101 100 100 150", "20200101 120 120 120"}, Lines("SELECT jk_ymd, ROUND(jk_bodanga), ROUND(jk_jbdanga), ROUND(jk_ildanga) FROM jk WHERE jk_code = 'TYL' ORDER BY jk_ymd"))
        Assert.Equal("3", Value("SELECT COUNT(*) FROM yj"))
        ' The lab whose code (05) the fee named gets field 46 as its institution code.
        Assert.Equal("11100011", Value("SELECT dp_yoyangkiho FROM dp WHERE dp_gubun = '01' AND dp_code = '05'"))
    End Sub

    ' 묶음자료: bundles with their note and items (a group item marks its bundle); 용법: each code twice.
    <Fact>
    Public Sub Bundle_and_usage_conversions_write_mc_and_br()
        ' mc_grpcheck is 1 for B1 because one of its items is a group item; B2 has no items and
        ' stays 0.
        Export("mukkeummain", Fields(14, 2, "B1", 3, "4", 4, "감기세트", 9, "하루 세번"), Fields(14, 2, "B2", 3, "5", 4, "빈묶음"))
        Export("mukkeumsub",
               Fields(14, 2, "B1", 3, "1234", 4, "해열제", 5, "1", 6, "3", 7, "2", 11, "1", 14, "3"),
               Fields(14, 2, "B1", 3, "XB9", 4, "묶음안묶음", 5, "4", 11, "2"),
               Fields(14, 2, "B1", 3, "J06.9", 4, "상병", 5, "0", 11, "3"))
        Export("symptomcode", Fields(4, 2, "01", 3, "1일 3회 식후"), Fields(4, 2, "02", 3, "취침전"))
        Open()
        CopyOnly(screen.chkCopy7, screen.chkCopy8)
        Click(screen.cmdCopy)

        Assert.Equal({"묶음코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv7))
        Assert.Equal({"B1 01 감기세트 1", "B2 05 빈묶음 0"}, Lines("SELECT mc_code, mc_hmcode, mc_myung, mc_grpcheck FROM mc ORDER BY mc_code"))
        Assert.Equal("하루 세번", Value("SELECT cc_myung FROM mcc WHERE cc_mccode = 'B1'"))
        ' Field 11's types 1 and 2 are filed under index A and type 3 under B. The number 1234 is
        ' padded to 00001234, XB9 loses its first character, and the diagnosis loses its dot.
        Assert.Equal({"A 00001234 2 3 3", "A B9 1 1 1", "B J069   "}, Lines("SELECT mce_index, mce_yscode, mce_ilto, mce_chongto, mce_haesu FROM mce WHERE mce_code = 'B1' ORDER BY mce_dup"))

        Assert.Equal({"용법변환이 완료되었습니다.!!"}, Click(screen.cmdConv8))
        ' Each usage code is written twice, prefixed with 04 and with 13, under the same text.
        Assert.Equal({"0401 1일 3회 식후", "0402 취침전", "1301 1일 3회 식후", "1302 취침전"}, Lines("SELECT br_code, br_myung FROM br ORDER BY br_code"))
    End Sub

    ' ---------------------------------------------------------------------------------------------
    ' 진료자료: 진료내역복사 and 진료내역변환 (the month loop)

    Private Sub TreatmentRange(first As Date, last As Date)
        ' The range pickers sit on the 진료자료 tab, which is selected first.
        Tab(1)
        screen.dtpSymd.Value = first
        screen.dtpEymd.Value = last
    End Sub

    <Fact>
    Public Sub Treatment_copy_loads_the_chosen_kind_for_each_year_of_the_range()
        ' Every kind has one row for the first year and two for the second, so each staged table's
        ' count shows which year's file it came from.
        For Each name In {"jso", "diso", "tro", "jsi", "disi", "tri"}
            Export(name & "2021", Fields(3, 1, "1", 2, "1"))
            Export(name & "2022", Fields(3, 1, "2", 2, "1"), Fields(3, 1, "3", 2, "1"))
        Next
        Open()
        TreatmentRange(#2021-11-01#, #2022-02-01#)
        ' Outpatient only: the staged tables are jso, diso and tro for both years the range
        ' touches.
        screen.optWe.Checked = True
        Assert.Equal({"진료자료복사 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoCopy))
        Assert.Equal(100, main.barMain.Value)
        For Each name In {"jso", "diso", "tro"}
            Assert.Equal({"1", "2"}, {"2021", "2022"}.Select(Function(y) Value("SELECT COUNT(*) FROM " & name & y, "test")))
        Next
        ' The inpatient kinds are not staged when outpatient is chosen.
        Assert.False(TableExist(myCon, "", "test", "jsi2021", False))
    End Sub

    ' One outpatient visit a month (diagnoses, a note, one fee; the AA fee is left out as 자동산정수가;
    ' April's fee is priced only from May) and one inpatient day, converted month by month into the site's treatment tables and history;
    ' a second run replaces the months (기존자료삭제).
    <Fact>
    Public Sub Treatment_conversion_writes_each_month_of_visits()
        ' Treatment conversion needs the patient, drug and fee codes and the admissions converted
        ' first, which the steps from 494 to 502 do.
        Export("patient", Fields(28, 1, "1901", 2, "김철수", 5, "800101-1234567", 11, "1", 15, "4"))
        Export("patient1", Fields(24, 1, "1901"))
        Export("sugacode", Fields(64, 1, "A", 2, "0001", 3, "641900010", 5, "타이레놀정", 23, "3", 25, "0301", 61, "TYL"))
        Export("examcode", Fields(55, 2, "E1", 3, "MM010", 4, "표층열치료", 6, "1", 10, "2019-01-01", 13, "1000", 24, "0701", 53, "MM010"),
               Fields(55, 2, "E2", 3, "MM020", 4, "심층열치료", 6, "1", 10, "2019-05-01", 13, "2000", 24, "0701", 53, "MM020"))
        Export("adm", Fields(40, 1, "11", 2, "1901", 6, "2019-03-25", 9, "2019-03-27", 16, "1", 19, "4"))
        Export("jsi2019", Fields(45, 1, "201", 2, "11", 3, "1901", 4, "2019-03-26", 22, "1"))
        Export("disi2019", Fields(18, 1, "11", 2, "1", 5, "S52.5"))
        Export("tri2019", Fields(48, 1, "201", 2, "1", 5, "MM010", 13, "1", 16, "1", 17, "1", 48, "MM010"))
        ' The backslash in field 38 separates note lines, and field 6 becomes jr_chojae (1 for the
        ' March visit, 2 for April's).
        Export("jso2019",
               Fields(70, 1, "101", 2, "1901", 5, "2019-03-04", 6, "1", 10, "4", 38, "감기\기침", 39, "3"),
               Fields(70, 1, "102", 2, "1901", 5, "2019-04-08", 6, "2", 10, "4", 39, "1"))
        Export("diso2019", Fields(16, 1, "101", 2, "1", 5, "J06.9"), Fields(16, 1, "101", 2, "2", 5, "R05"), Fields(16, 1, "102", 2, "1", 5, "J20.9"))
        Export("tro2019",
               Fields(48, 1, "101", 2, "1", 5, "AA157", 13, "1", 16, "1", 17, "1", 48, "AA157"),
               Fields(48, 1, "101", 2, "2", 5, "MM010", 13, "1", 16, "1", 17, "2", 48, "MM010"),
               Fields(48, 1, "102", 2, "1", 5, "MM020", 6, "1500", 9, "2019-04-08", 13, "1", 16, "1", 17, "1", 48, "MM020"))
        Open()
        CopyOnly(screen.chkCopy3, screen.chkCopy5, screen.chkCopy6)
        Click(screen.cmdCopy)
        Click(screen.cmdConv3)
        Click(screen.cmdConv6)
        TreatmentRange(#2019-03-01#, #2019-04-30#)
        Click(screen.cmdJinryoCopy)
        Tab(0)
        Click(screen.cmdConv5)
        Tab(1)

        ' The second run has to leave exactly the same rows, because converting a month again
        ' first deletes what it holds.
        For run As Integer = 1 To 2
            Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
            ' March holds the inpatient day (weibgu 1) and the outpatient visit (weibgu 2).
            Assert.Equal({"1 20190326 05 1", "2 20190304 05 1"}, Lines("SELECT jr_weibgu, jr_ymd, jr_yuhyung, jr_chojae FROM jr201903 ORDER BY jr_weibgu", Site))
            Assert.Equal({"1 S525", "2 J069", "2 R05"}, Lines("SELECT js_weibgu, js_skcode FROM js201903 ORDER BY js_weibgu, js_dup", Site))
            ' The AA157 line is absent. The outpatient MM010 line has 2 in field 17 where the
            ' inpatient line has 1, giving 2000 against 1000 at the same price.
            Assert.Equal({"1 MM010 07 10 1000", "2 MM010 07 10 2000"}, Lines("SELECT jy_weibgu, jy_yscode, jy_hcode, jy_mcode, ROUND(jy_kumak) FROM jy201903 ORDER BY jy_weibgu", Site))
            ' One jc row per line of the note.
            Assert.Equal({"감기", "기침"}, Lines("SELECT jc_chamgo FROM jc201903 ORDER BY jc_dup", Site))
            Assert.Equal({"20190408 2 J209"}, Lines("SELECT jr_ymd, jr_chojae, js_skcode FROM jr201904, js201904 WHERE js_jrauto = jr_auto", Site))
            ' A fee not yet priced on the visit's date takes the line's own price.
            Assert.Equal({"MM020 1500"}, Lines("SELECT jy_yscode, ROUND(jy_kumak) FROM jy201904", Site))
            Assert.Equal("9", Value("SELECT COUNT(*) FROM dd"))
        Next
        ' wj_lymd becomes the date of the latest converted visit.
        Assert.Equal("20190408", Value("SELECT wj_lymd FROM wj"))
        ' The latest visit's doctor and subject go to wj together with its date.
        Assert.Equal(Lines("SELECT jr_jinchal, jr_kwamok FROM jr201904", Site), Lines("SELECT wj_jinchal, wj_kwamok FROM wj"))
        Assert.Equal(100, main.barMain.Value)
        Assert.Equal("2019년 03월 외래 데이터변환...", main.lblInfoMain.Text)
    End Sub

    ' ---------------------------------------------------------------------------------------------
    ' 서식: 서식복사 and 서식변환 (scanned pages into emr)

    <Fact>
    Public Sub Form_copy_and_conversion_store_the_scanned_pages()
        ' Scanned pages are read as images/01/<image number>.jpg; image 302 is listed in mimg
        ' without a file.
        Dim images As String = Path.Combine(dataDir, "images")
        Directory.CreateDirectory(Path.Combine(images, "01"))
        Using page As New Drawing.Bitmap(8, 8)
            page.Save(Path.Combine(images, "01", "300.jpg"), Drawing.Imaging.ImageFormat.Jpeg)
            page.Save(Path.Combine(images, "01", "301.jpg"), Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        ' Field 4 ties a form to its image number; the second form has no name and is filed under
        ' 미등록.
        Export("mmain", Fields(7, 1, "1901", 2, "1", 3, "2019-03-04", 4, "300", 5, "s1동의서"), Fields(7, 1, "1901", 2, "2", 3, "2019-03-05", 4, "301"))
        Export("mimg", Fields(9, 1, "300", 2, "1901", 3, "1", 8, "7", 9, "메모"), Fields(9, 1, "302", 2, "1901", 3, "1"), Fields(9, 1, "301", 2, "1901", 3, "2"))
        Open()
        Tab(2)
        screen.txtIDir.Text = images
        ' The emr database is not reset by the fixture, so Finally removes the test's forms, their
        ' tables and the chart rows even when an assertion fails.
        Try
            Assert.Equal({"기초자료복사 작업이 완료되었습니다.!!"}, Click(screen.btnFormCopy))
            Assert.Equal("1901 1 7 메모", Value("SELECT CNO, ONO, DOCTYPE, INFO FROM mimg WHERE IMGNO = 300", "test"))
            Assert.Equal({"서식자료변환이 완료되었습니다.!!!"}, Click(screen.btnFormConv))
            Dim consent As String = Value("SELECT mrf_code FROM mrform WHERE mrf_name = 's1동의서'", "emr")
            Dim untitled As String = Value("SELECT mrf_code FROM mrform WHERE mrf_name = '미등록'", "emr")
            ' The form codes created here begin with 8.
            Assert.StartsWith("8", consent)
            Assert.Equal({"20190304 s1동의서 2", "20190305 미등록 2"}, Lines("SELECT ecf_ymd, ecf_mrfname, ecf_weibgu FROM emrchartforms WHERE ecf_chart = '00001901' ORDER BY ecf_ymd", "emr"))
            ' Each form code has its own table emrf<code>, holding the image bytes per chart.
            Assert.Equal("1", Value("SELECT COUNT(*) FROM emrf" & consent & " WHERE emrf_chart = '00001901' AND LENGTH(emrf_image) > 0", "emr"))
            Assert.Equal("1", Value("SELECT COUNT(*) FROM emrf" & untitled, "emr"))
        Finally
            For Each code In Lines("SELECT mrf_code FROM mrform WHERE mrf_name IN ('s1동의서', '미등록')", "emr")
                My_EXECUTE(myCon, "DROP TABLE IF EXISTS emrf" & code, "emr")
            Next
            My_EXECUTE(myCon, "DELETE FROM mrform WHERE mrf_name IN ('s1동의서', '미등록')", "emr")
            My_EXECUTE(myCon, "DELETE FROM emrchartforms WHERE ecf_chart = '00001901'", "emr")
        End Try
    End Sub

    ' ---------------------------------------------------------------------------------------------
    ' 진료확인번호: the Excel sheet's numbers go into the notes of the visits already converted

    <Fact>
    Public Sub Confirmation_numbers_go_to_the_notes_of_the_visits()
        ' Stands for visits that were already converted; the numbers are matched to them by date
        ' and name.
        TableExist(myCon, "jinryo", Site, "jr201903", True)
        My_EXECUTE(myCon, "INSERT INTO jr201903 (jr_saup, jr_weibgu, jr_chart, jr_yuhyung, jr_jinchal, jr_dd, jr_ymd, jr_suname, jr_dc) VALUES " &
                   "('01', '2', '00001901', '05', '01', '04', '20190304', '김철수', '0'), ('01', '2', '00001902', '05', '01', '05', '20190305', '이영희', '0')", Site)
        Dim sheet As String = Path.Combine(dataDir, "nhic.xlsx")
        ' The second row carries a cancellation date, and no note for 00001902 appears in the
        ' result.
        WriteXlsx(sheet, "yyyy-mm-dd", {
            New Object() {"진료일자", "일수", "수진자명", "구분", "유형", "진료확인번호", "a", "b", "c", "취소일자", "기관", "교부", "특정기호", "과목", "d", "e", "f"},
            New Object() {"2019-03-04", 1, "김철수", "외래", "", "ABCDEFGHIJK12-34", 0, 0, 0, "", "", "", "V252", "23", 0, 0, ""},
            New Object() {"2019-03-05", 1, "이영희", "외래", "", "ABCDEFGHIJK56-78", 0, 0, 0, "2019-03-10", "", "", "", "23", 0, 0, ""}})
        Open()
        Tab(4)
        ' What cmdExFile's file dialog does with the chosen file.
        screen.txtExFile.Text = sheet
        ' Done by hand in place of cmdExFile's dialog: the path goes to the text box and the sheet
        ' is loaded into the grid.
        screen.sprExcel.Open(sheet)
        ' RowCount is cut to the last row holding data, so trailing blank rows are not read as
        ' entries.
        screen.sprExcel.ActiveSheet.RowCount = screen.sprExcel.ActiveSheet.GetLastNonEmptyRow(FarPoint.Win.Spread.NonEmptyItemFlag.Data) + 1

        Assert.Equal({"서식자료변환이 완료되었습니다.!!!"}, Click(screen.cmdNhicConv))
        ' The special code goes in under MT018 and the confirmation number's last part, without
        ' its hyphen, under MT019: "12-34" becomes 1234.
        Assert.Equal({"00001901 MT018 V252", "00001901 MT019 1234"}, Lines("SELECT jc_chart, jc_spcode, jc_chamgo FROM jc201903 ORDER BY jc_chart, jc_dup", Site))
    End Sub

    ' ---------------------------------------------------------------------------------------------
    ' The rules the jobs rest on

    <Fact>
    Public Sub Each_job_stops_with_a_message_when_its_input_is_missing()
        Open()
        ' The copy stops before staging anything, so hosinfo is never created.
        screen.txtUDir.Text = ""
        Assert.Equal({"데이터 디렉토리를 선택하세요.!!"}, Click(screen.cmdCopy))
        Assert.False(TableExist(myCon, "", "test", "hosinfo", False))
        Tab(1)
        Assert.Equal({"데이터 디렉토리를 선택하세요.!!"}, Click(screen.cmdJinryoCopy))
        Tab(2)
        ' A folder that does not exist is treated like an empty one.
        screen.txtUDir.Text = Path.Combine(dataDir, "nowhere")
        Assert.Equal({"데이터 디렉토리를 선택하세요.!!"}, Click(screen.btnFormCopy))
        Assert.Equal({"의사랑 이미지 디렉토리를 선택하세요.!!"}, Click(screen.btnFormConv))
        Tab(4)
        screen.txtExFile.Text = Path.Combine(dataDir, "none.xlsx")
        Assert.Equal({"진료확인번호 엑셀파일을 선택하세요.!!"}, Click(screen.cmdNhicConv))
        ' Aborted jobs leave the tabs enabled.
        Assert.True(screen.tabConv.Enabled)
    End Sub

    <Fact>
    Public Sub A_start_date_after_the_end_date_stops_the_treatment_jobs()
        Export("jso2019", Fields(70, 1, "101", 2, "1901", 5, "2019-04-04"))
        Open()
        ' The start is after the end, so both treatment jobs must stop before touching "test" or
        ' the site database.
        TreatmentRange(#2019-05-01#, #2019-04-01#)
        Assert.Equal({"시작일자가 종료일자 보다 큽니다.!!"}, Click(screen.cmdJinryoCopy))
        Assert.False(TableExist(myCon, "", "test", "jso2019", False))
        Assert.Equal({"시작일자가 종료일자 보다 큽니다.!!"}, Click(screen.cmdJinryoConv))
        Assert.Empty(Lines("SHOW TABLES", Site))
    End Sub

    <Fact>
    Public Sub Empty_sources_stop_the_conversions_and_keep_what_is_there()
        ' An existing doctor must survive a conversion that finds no doctor rows.
        TableExist(myCon, "", Screen1Db.Main, "doctor", True)
        My_EXECUTE(myCon, "INSERT INTO doctor (doctor_code, doctor_ymd, doctor_saup, doctor_name) VALUES ('01', '19950101', '01', '김원장')", Screen1Db.Main)
        Export("userinfo", Fields(18, 1, "N1", 3, "최간호", 11, "2"))
        ' patient.mon holds only CRLF and patient1 is missing, so the copy reports the missing
        ' file by its .ctt name and still finishes.
        ExportAs("patient.mon", "")
        Open()
        CopyOnly(screen.chkCopy2, screen.chkCopy3)
        Assert.Equal({dataDir & "\patient1.ctt이(가) 없습니다.!!", "기초자료복사 작업이 완료되었습니다.!!"}, Click(screen.cmdCopy))
        Assert.Equal({"의사정보 자료가 없습니다.!!"}, Click(screen.cmdConv2))
        Assert.Equal({"김원장"}, Lines("SELECT doctor_name FROM doctor"))
        ' With no staged patients, wj stays empty.
        Assert.Equal({"변환할 인적사항이 없습니다.!!" & vbCrLf & "기초자료 복사작업을 수행하세요.!!"}, Click(screen.cmdConv3))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM wj"))

        ' A month whose treatment tables were never copied is skipped.
        TreatmentRange(#2019-03-01#, #2019-03-31#)
        screen.optWe.Checked = True
        ' The month's outpatient list was never staged, so the month is skipped with a message and
        ' the run still reports completion.
        Assert.Equal({" 외래 진료명단 데이터가 없습니다.!!" & vbCrLf & "진료자료복사 작업을 수행하세요.!!", "진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        ' No month was converted, so the main bar stays at 0.
        Assert.Equal(0, main.barMain.Value)
    End Sub

    ' Fields are split on commas outside single quotes; a missing .mon is looked for as .ctt.
    <Fact>
    Public Sub Exports_are_read_as_CP949_lines_with_quoted_commas_and_ctt_in_place_of_mon()
        ' Only hosinfo.ctt exists. The quoted comma stays in one field, and the quotes and the
        ' comma are gone from the staged value.
        ExportAs("hosinfo.ctt", Fields(22, 1, "19000001", 2, "'새봄,의원'", 3, "홍길동"))
        Open()
        CopyOnly(screen.chkCopy1)
        Click(screen.cmdCopy)
        Assert.Equal("19000001 새봄의원 홍길동", Value("SELECT 필드1, 필드2, 필드3 FROM hosinfo", "test"))
    End Sub

    ' ---------------------------------------------------------------------------------------------
    ' The DevComponents stand-in as this screen uses it

    <Fact>
    Public Sub Radio_boxes_exclude_each_other_only_within_their_group()
        Open()
        ' optMedical is checked on opening; checking optLongterm clears only its own group.
        Assert.True(screen.optMedical.Checked)
        screen.optLongterm.Checked = True
        Assert.Equal({False, False, True}, {screen.optLocal.Checked, screen.optMedical.Checked, screen.optLongterm.Checked})
        Assert.True(screen.optAll.Checked)
        ' The 진료자료 kind group is separate, so choosing 입원 there leaves optLongterm checked.
        screen.optIb.Checked = True
        Assert.Equal({False, True, False}, {screen.optAll.Checked, screen.optIb.Checked, screen.optWe.Checked})
        Assert.True(screen.optLongterm.Checked)
        ' 전체 clears and locks the single copy boxes.
        screen.chkAll.Checked = False
        screen.chkCopy4.Checked = True
        ' Turning chkAll on clears the box checked just before and disables grpCopy.
        screen.chkAll.Checked = True
        Assert.False(screen.chkCopy4.Checked)
        Assert.False(screen.grpCopy.Enabled)
    End Sub

    <Fact>
    Public Sub A_selected_tab_shows_its_panel_and_its_buttons_reach_their_handlers()
        Open()
        screen.txtUDir.Text = ""
        ' Tab 0's panel shows on opening, and tab 2's is hidden.
        Assert.True(screen.SuperTabControlPanel1.Visible)
        Assert.False(screen.SuperTabControlPanel3.Visible)
        ' A button on a hidden tab does nothing, so no message appears until tab 2 is selected.
        Assert.Empty(Click(screen.btnFormCopy))
        Tab(2)
        Assert.True(screen.SuperTabControlPanel3.Visible)
        Assert.False(screen.SuperTabControlPanel1.Visible)
        Assert.Equal({"데이터 디렉토리를 선택하세요.!!"}, Click(screen.btnFormCopy))
    End Sub

    ' firstSetting's start date is read back by the copy job: the files of 2014 are looked for.
    <Fact>
    Public Sub The_date_set_by_firstSetting_is_read_as_a_date()
        Open()
        ' The screen's own setup sets the start to the first day of 2014 and the end to today.
        Assert.Equal(#2014-01-01#, screen.dtpSymd.Value)
        Assert.Equal(Today, screen.dtpEymd.Value)
        Tab(1)
        screen.dtpEymd.Value = #2014-06-30#
        screen.optIb.Checked = True
        ' Only one year is in range, so the three inpatient files of 2014 are reported missing, in
        ' this order and under .ctt names, before the completion message.
        Assert.Equal({"jsi2014", "disi2014", "tri2014"}.Select(Function(f) dataDir & "\" & f & ".ctt이(가) 없습니다.!!").Concat({"진료자료복사 작업이 완료되었습니다.!!"}),
                     Click(screen.cmdJinryoCopy))
    End Sub

End Class
