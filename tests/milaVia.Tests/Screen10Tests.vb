' Screen 10 (frmOtherType10, KCom): each job run from the screen as the main window opens it, on
' source tables that the tests make in the SQL Server database kcomdb1 (MariaDB database kcomdb1,
' through the SQL Server stand-in); the rows written to the target are checked. Charts start with
' 109 (chart parts 10 and 9xxxxx), codes with K10, treatment months lie in 2109.
Public Class Screen10Tests
    Implements IDisposable

    ''' <summary>
    ''' Every table Source makes is listed here so Dispose can drop it; a test may make the same
    ''' table more than once, hence Distinct there.
    ''' </summary>
    Private ReadOnly made As New List(Of String)
    Private ReadOnly main As frmOtherConversion
    Private ReadOnly screen As frmOtherType10

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test starts with its own main window and
    ''' screen; kcomdb1 is created only if missing and outlives the tests, while its tables are
    ''' dropped per test. The screen is placed in the main window before Show, as the main window's
    ''' tiles do.
    ''' </summary>
    Public Sub New()
        Connect()
        ComNameSeek()
        Exec("CREATE DATABASE IF NOT EXISTS kcomdb1", "test")
        main = New frmOtherConversion
        screen = New frmOtherType10
        OpenInMainWindow(main, screen)
        main.Show()
    End Sub

    ''' <summary>
    ''' Only source tables are dropped here; the rows the jobs write into milavia, jinryo01 and test
    ''' are removed by each test's Finally block.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each t In made.Distinct()
            Exec("DROP TABLE IF EXISTS " & t, "kcomdb1")
        Next
        Release(main)
    End Sub

    ''' <summary>
    ''' -1 is My_EXECUTE's error result, so a failing setup or cleanup statement fails the test at
    ''' once instead of showing up later as missing rows.
    ''' </summary>
    Private Shared Sub Exec(sql As String, db As String)
        Assert.NotEqual(-1, My_EXECUTE(myCon, sql, db))
    End Sub

    ''' <summary>
    ''' Each row becomes its trimmed values joined by "|", DBNull giving "" through v &amp; "", so
    ''' expectations are plain strings; a row of 1, NULL and "x " reads "1||x".
    ''' </summary>
    Private Shared Function Rows(sql As String, Optional db As String = "milavia") As String()
        Return My_SELECT(myCon, sql, db).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) Trim(v & "")))).ToArray()
    End Function

    ''' <summary>A source table of kcomdb1: columns (text unless typed) and rows.</summary>
    Private Sub Source(table As String, columns As String, ParamArray values As String())
        ' Listed before the create, so even a table whose create fails is dropped by Dispose.
        made.Add(table)
        Exec("DROP TABLE IF EXISTS " & table, "kcomdb1")
        ' An entry with a space keeps its own type and the others become VARCHAR(40) DEFAULT '';
        ' for example "cnt INT, reqgb" gives "cnt INT, reqgb VARCHAR(40) DEFAULT ''".
        Exec("CREATE TABLE " & table & " (" & String.Join(", ", columns.Split(","c).Select(Function(c) If(c.Trim().Contains(" "), c, c.Trim() & " VARCHAR(40) DEFAULT ''"))) & ")", "kcomdb1")
        For Each v In values
            ' The insert names every column by the first word of its entry, so each values string
            ' must give all columns in order; with no values the table stays empty.
            Exec("INSERT INTO " & table & " (" & String.Join(", ", columns.Split(","c).Select(Function(c) c.Trim().Split(" "c)(0))) & ") VALUES (" & v & ")", "kcomdb1")
        Next
    End Sub

    ''' <summary>Clicks a button of the screen; returns the texts of the message boxes it showed.</summary>
    Private Function Click(button As DevComponents.DotNetBar.ButtonX) As List(Of String)
        ' A message box would block the click, so Answer closes each one and hands back their
        ' texts in the order shown.
        Return Answer(Sub() button.PerformClick())
    End Function

    <Fact>
    Public Sub Hospital_info_writes_the_setup_keys_of_a_long_term_hospital()
        Source("hsp_base", "gi_ji_giho, gi_san_giho, gi_hname, gi_master, gi_sano, gi_tel, gi_fax, gi_post, gi_addr, gi_jkname, gi_licen, gi_chname, gi_jkjuno",
               "'10900001', '109-00-01', '일공구요양병원', '김원장', '1090001', '02-109-0001', '02-109-0002', '10900', '서울 일공구로 1', '박대표', '109', '최진료', '700101'")
        ' The job overwrites setup keys under 00 and 01, so the rows are kept here, and the
        ' Finally block deletes both sections and writes the kept rows back.
        Dim saved = My_SELECT(myCon, "SELECT * FROM setup WHERE su_kwamok IN ('00', '01')", "milavia")
        Try
            Assert.Equal({"병원정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv1))
            Assert.Equal({"00|001|일공구요양병원", "00|003|Y", "00|111|Y,20071231", "01|001|10900001", "01|002|1090001", "01|006|김원장",
                          "01|013|병원", "01|015|박대표", "01|026|Y", "01|031|M"},
                         Rows("SELECT su_kwamok, su_no, su_value FROM setup WHERE (su_kwamok, su_no) IN (('00','001'),('00','003'),('00','111'),('01','001'),('01','002'),('01','006'),('01','013'),('01','015'),('01','026'),('01','031')) ORDER BY 1, 2"))
        Finally
            Exec("DELETE FROM setup WHERE su_kwamok IN ('00', '01')", "milavia")
            For Each r As DataRow In saved.Rows
                setupTableInsert(r("su_kwamok"), r("su_no"), r("su_value") & "")
            Next
        End Try
    End Sub

    ' Doctors: a 의사 and a 한의사 (type 한의, subject below 80), with their licences K10...
    Private Sub Doctors()
        Source("hsp_doctor", "dr_code INT, dr_jongname, dr_indate, dr_outdate, dr_name, dr_licen, dr_gwacode, dr_licen2",
               "10, '의사', '21090101', '99991231', '일공의', 'K1001', '01', 'S1001'",
               "91, '한의사', '', '20990630', '구일한', 'K1091', '10', ''")
        ' Callers rely on this assert, so a failed doctor job stops the test before later jobs
        ' look doctors up.
        Assert.Equal({"의사정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv2))
    End Sub

    Private Shared Sub DeleteDoctors()
        Exec("DELETE FROM doctor WHERE doctor_etc10 LIKE 'K10%'", "milavia")
    End Sub

    <Fact>
    Public Sub Doctors_go_into_doctor_with_their_business_and_kind()
        Try
            Doctors()
            ' A blank start day gives 19950101 and an end of 99991231 leaves doctor_jungji blank;
            ' type 한의사 gets business 02, kind 3 and subject 85 from 10, while 의사 gets business 01,
            ' kind 1 and keeps subject 01.
            Assert.Equal({"10|21090101|01||일공의|K1001|01|의사|1|S1001", "91|19950101|02|20990630|구일한|K1091|85|한의사|3|"},
                         Rows("SELECT doctor_code, doctor_ymd, doctor_saup, doctor_jungji, doctor_name, doctor_meonheo, doctor_kwamok, doctor_jong, doctor_kind, doctor_etc4 FROM doctor WHERE doctor_etc10 LIKE 'K10%' ORDER BY 1"))
            ' The job drives barSub to 100 when it finishes.
            Assert.Equal(100, main.barSub.Value)
        Finally
            DeleteDoctors()
        End Try
    End Sub

    <Fact>
    Public Sub Rooms_replace_bs_and_add_a_ward_per_first_digit()
        ' From '9102호' bs_sil keeps only the digits, 9102, while bs_etc3 holds the name as given;
        ' the bed count '4' becomes 04.
        Source("bs_byungsil", "bs_name, bs_bed", "'9101', '4'", "'9102호', '2'")
        Try
            Assert.Equal({"병실변환이 완료되었습니다.!!"}, Click(screen.cmdConv3))
            ' Both rooms start with 9, so both go to ward 900, named 9병동, and bsbase gets a single
            ' row for it.
            Assert.Equal({"900|9101|04|9병동|9101", "900|9102|02|9병동|9102호"},
                         Rows("SELECT bs_dong, bs_sil, bs_bed, bs_etc2, bs_etc3 FROM bs WHERE bs_etc3 LIKE '910%' ORDER BY bs_etc3"))
            Assert.Equal({"900|9병동"}, Rows("SELECT bsb_station, bsb_stationname FROM bsbase WHERE bsb_station = '900'"))
        Finally
            Exec("DELETE FROM bs WHERE bs_etc3 LIKE '910%'", "milavia")
            Exec("DELETE FROM bsbase WHERE bsb_station = '900'", "milavia")
        End Try
    End Sub

    <Fact>
    Public Sub Business_codes_go_into_jh_by_their_class()
        ' Class 1 becomes type 04, 3 becomes 05 and 4 becomes 08; the test expects no jh row for
        ' class 6 nor for the class-3 code K1004.
        Source("bs_society", "socgb, soccd, socname", "'1', 'K1001', '일공자보'", "'3', 'K100003', '일공조합'", "'3', 'K1004', '짧은조합'", "'4', 'K1005', '일공산재'", "'6', 'K1006', '기타'")
        Try
            Assert.Equal({"변환이 완료되었습니다.!!"}, Click(screen.cmdConv4))
            Assert.Equal({"K100003|일공조합|05", "K1001|일공자보|04", "K1005|일공산재|08"},
                         Rows("SELECT jh_saupkiho, jh_saupmyung, jh_yuhyung FROM jh WHERE jh_saupkiho LIKE 'K10%' ORDER BY 1"))
        Finally
            Exec("DELETE FROM jh WHERE jh_saupkiho LIKE 'K10%'", "milavia")
        End Try
    End Sub

    ''' <summary>Clicks a button and answers the file dialog it opens with path, through the
    ''' dialog's Open button (closing the dialog form is a cancel under Mono).</summary>
    Private Function ClickWithFile(button As DevComponents.DotNetBar.ButtonX, path As String) As List(Of String)
        ' The file name is set before the click, so the dialog opens holding it and its Open
        ' button accepts that path.
        screen.fdlgConv.FileName = path
        Dim shown As List(Of String) = Nothing
        ' Two timers run on the UI thread during the click: WithFileOpened's presses Open on the
        ' file dialog and Answer's closes the message boxes; shown is filled inside the lambda and
        ' read after both have stopped.
        WithFileOpened(Sub() shown = Click(button))
        Return shown
    End Function

    ' The sheet of resident numbers (chart, number, name under a header row) is staged in
    ' test.otherchart; the patient job then takes the full number from there.
    <Fact>
    Public Sub Patients_take_the_resident_number_of_the_uploaded_sheet()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "screen10-injuk.xlsx")
        ' The header row is skipped by the upload; the second chart's number is empty.
        WriteXlsx(path, "yyyy-mm-dd", {New Object() {"차트", "주민번호", "성명"}, New Object() {"10900001", "851203-1091234", "일공일"}, New Object() {"10900009", "", "빈번호"}})
        Source("bs_basicpat", "ChartNO1 INT, ChartNO2 INT, socialid, himname, himtelno, himzipcode, himstreet, himaddrnew, himbigo, himhpno, himemail",
               "10, 900001, '8512031', '일공일', '02-109-0001', '109-01', '1동', '서울 일공로', '메모', '010-109-0001', 'a@109'",
               "10, 900002, '0502154', '일공이', '', '', '', '', '', '', ''")
        ' Two visit dates for one chart; wj_fymd takes the earlier, 21090107.
        Source("bs_medicalcom", "chartno1 INT, chartno2 INT, comdate", "10, 900001, '21090305'", "10, 900001, '21090107'")
        ' wj_lymd comes from this table; the chart with no visit rows gets 19950101 in both.
        Source("bs_lastdate", "chartno1 INT, chartno2 INT, treatdate", "10, 900001, '21090420'")
        Source("bs_insurance", "chartno1 INT, chartno2 INT, orderdate, insname, socmk, familyship, bondnumber, Insurangb",
               "10, 900001, '21090107', '일공부', 'K100003', '2', '10901', '0'",
               "10, 900001, '2109', '', '', '', '0', '2'")
        Source("bs_carins", "chartno1 INT, chartno2 INT, orderdate, inscocode, accidentno, urgentno", "10, 900001, '21090201', 'K1001', 'A109', 'U109'")
        Source("bs_industryins", "chartno1 INT, chartno2 INT, orderdate, corpcode, CorpName", "10, 900001, '', '', '일공공장'")
        Try
            Assert.Equal({"인적사항파일 업로드가 완료되었습니다.!!"}, ClickWithFile(screen.cmdConv5, path))
            ' Only the chart with a number is staged, without its dash: 851203-1091234 becomes
            ' 8512031091234, read back through Decryptsql.
            Assert.Equal({"10900001|일공일|8512031091234"}, Rows("SELECT oc_chart, oc_suname, " & Decryptsql("oc_jumin") & " FROM otherchart WHERE oc_chart LIKE '109%'", "test"))
            Assert.Equal({"인적사항변환이 완료되었습니다.!!!"}, Click(screen.cmdConv6))
            ' 10900001 gets the full staged number, while 10900002 has only socialid's seven
            ' digits, padded with zeros to 13; the seventh digit sets the century of the birthday
            ' and the sex (1 gives 1985 and M, 4 gives 2005 and F), and wj_juso is himaddrnew then
            ' himstreet.
            Assert.Equal({"10900001|일공일|8512031091234|19851203|M|21090107|21090420|서울 일공로 1동|메모|010-109-0001",
                          "10900002|일공이|0502154000000|20050215|F|19950101|19950101|||"},
                         Rows("SELECT wj_chart, wj_suname, " & Decryptsql("wj_jumin") & ", wj_birthday, wj_sex, wj_fymd, wj_lymd, wj_juso, wj_chamgo, wj_hptel FROM wj WHERE wj_chart LIKE '109%' ORDER BY 1"))
            ' 보험 rows by type (a short date gives 20010101, a blank one the first visit, a blank
            ' relation 5), 자보 07, 산재 08 with code 101, and a default 06 row for a patient with none.
            Assert.Equal({"10900001|20010101|05||일공일||5", "10900001|21090107|04|K100003|일공부|10901|2", "10900001|21090107|08|101|일공일||1", "10900001|21090201|07|K1001|일공일||1",
                          "10900002|19950101|06|1|일공이||1"},
                         Rows("SELECT bh_chart, bh_chymd, bh_yuhyung, bh_saupkiho, bh_piboname, bh_jungno, bh_kwange FROM bh WHERE bh_chart LIKE '109%' ORDER BY 1, 2, 3"))
        Finally
            ' Cleans rows in two databases: the staged sheet in test, then bh and wj in milavia.
            Exec("DELETE FROM otherchart WHERE oc_chart LIKE '109%'", "test")
            Exec("DELETE FROM bh WHERE bh_chart LIKE '109%'", "milavia")
            Exec("DELETE FROM wj WHERE wj_chart LIKE '109%'", "milavia")
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub Outside_labs_go_into_dp_by_request_kind()
        ' reqgb 0 becomes dp_gubun 04 and 1 becomes 01; the test expects no row for reqgb 9.
        Source("bs_req_hosp", "cnt INT, reqgb, hkind, hgiho, hname", "91, '0', '2', 'K1091', '일공검사'", "92, '1', '', 'K1092', '일공의뢰'", "93, '9', '', 'K1093', '모름'")
        Try
            Assert.Equal({"위탁검사요양기관 변환이 완료되었습니다.!!!"}, Click(screen.cmdConv8))
            Assert.Equal({"04|91|K1091|일공검사|2518253737", "01|92|K1092|일공의뢰|00"},
                         Rows("SELECT dp_gubun, dp_code, dp_yoyangkiho, dp_myung, dp_chamgo FROM dp WHERE dp_yoyangkiho LIKE 'K10%' ORDER BY dp_code"))
        Finally
            Exec("DELETE FROM dp WHERE dp_yoyangkiho LIKE 'K10%'", "milavia")
        End Try
    End Sub

    <Fact>
    Public Sub Usages_go_into_br_under_13_and_04()
        ' Flags are 'V' or empty: K1 marks cd_m and cd_e, K2 marks cd_ac and cd_hs, and the test
        ' expects br_toyak 1010 and 1001 from them.
        Source("bs_cdstate", "cdcode, cdname, cdseq, cduses, cd_m, cd_l, cd_n, cd_s, cd_ac, cd_e, cd_hs, cd_bl, cd_be",
               "'K1', '일공 식후', '1', '', 'V', '', '', '', '', 'V', '', '', ''", "'K2', '일공 식전', '2', '', '', '', '', '', 'V', '', 'V', '', ''")
        Try
            Assert.Equal({"용법변환이 완료되었습니다.!!!"}, Click(screen.cmdConv11))
            ' Each usage is written twice, its code behind the prefixes 04 and 13.
            Assert.Equal({"04K1|일공 식후|2|1010", "04K2|일공 식전|1|1001", "13K1|일공 식후|2|1010", "13K2|일공 식전|1|1001"},
                         Rows("SELECT br_code, br_myung, br_username, br_toyak FROM br WHERE br_code LIKE '__K%' ORDER BY 1"))
        Finally
            Exec("DELETE FROM br WHERE br_code LIKE '__K%'", "milavia")
        End Try
    End Sub

    <Fact>
    Public Sub Basic_tests_go_into_kc()
        ' comdate carries dashes, which kc_ymd drops (2109-03-05 becomes 21090305); with no time
        ' given kc_kctime is 0000.
        Source("bs_helth", "chartno1 INT, chartno2 INT, comdate, Height, Weight, Higbp, Rowbp, Pulse, Bglucos, Aglucos",
               "10, 900001, '2109-03-05', '170', '65', '120', '80', '72', '95', '140'")
        ' The job writes item names into setup 00/042 to 048, so those rows are saved first and
        ' put back in Finally.
        Dim saved = My_SELECT(myCon, "SELECT * FROM setup WHERE su_kwamok = '00' AND su_no BETWEEN '042' AND '048'", "milavia")
        Try
            Assert.Equal({"기초검사 변환이 완료되었습니다.!!"}, Click(screen.cmdConv15))
            Assert.Equal({"10900001|21090305|0000|170|65|120|80|72|95|140"},
                         Rows("SELECT kc_chart, kc_ymd, kc_kctime, kc_1, kc_2, kc_3, kc_4, kc_5, kc_6, kc_7 FROM kc WHERE kc_chart LIKE '109%'"))
            ' The names are the source column names in capitals: Height gives HEIGHT and Aglucos
            ' gives AGLUCOS.
            Assert.Equal({"042|HEIGHT", "048|AGLUCOS"}, Rows("SELECT su_no, su_value FROM setup WHERE su_kwamok = '00' AND su_no IN ('042', '048') ORDER BY 1"))
        Finally
            Exec("DELETE FROM kc WHERE kc_chart LIKE '109%'", "milavia")
            Exec("DELETE FROM setup WHERE su_kwamok = '00' AND su_no BETWEEN '042' AND '048'", "milavia")
            For Each r As DataRow In saved.Rows
                setupTableInsert(r("su_kwamok"), r("su_no"), r("su_value") & "")
            Next
        End Try
    End Sub

    <Fact>
    Public Sub Nurse_memos_go_into_cc_and_their_groups_into_groupbase()
        Source("rec_nursesmemo", "code, nmemo", "'K101', '일공 관찰'")
        ' Detail rows carry the group code K10A and a sequence; cc_code is NT followed by the
        ' sequence, so 1091 gives NT1091, under cc_gubun 07.
        Source("rec_nursesmemo_detail", "detail_code, detail_seq INT, detail_memo", "'K10A', 1091, '일공 체위변경'", "'K10A', 1092, '일공 구강간호'", "'', 1093, ''")
        Try
            Assert.Equal({"간호묶음 변환이 완료되었습니다.!!"}, Click(screen.cmdConv16))
            Assert.Equal({"07|NT1091|K10A|일공 체위변경", "07|NT1092|K10A|일공 구강간호"},
                         Rows("SELECT cc_gubun, cc_code, cc_bunryu, cc_myung FROM cc WHERE cc_bunryu = 'K10A' ORDER BY 2"))
            ' The memo itself becomes a cc row that keeps its code in cc_etc1, and the group gets
            ' one groupbase row whose name is its code.
            Assert.Equal({"07|일공 관찰|K101"}, Rows("SELECT cc_gubun, cc_myung, cc_etc1 FROM cc WHERE cc_etc1 = 'K101'"))
            Assert.Equal({"07|K10A|K10A"}, Rows("SELECT gb_section, gb_group, gb_groupname FROM groupbase WHERE gb_group = 'K10A'"))
        Finally
            Exec("DELETE FROM cc WHERE cc_bunryu = 'K10A' OR cc_etc1 = 'K101'", "milavia")
            Exec("DELETE FROM groupbase WHERE gb_group = 'K10A'", "milavia")
        End Try
    End Sub

    ' Fee codes of kcomdb1: an oral drug K10A1 with one dated price, an exam K10B1 without one,
    ' a 00 group (never converted) and a category with no item code.
    Private Sub Fees()
        ' codegb gives ys_yakgu (3 or 1), and maincd followed by unioncd gives ys_etc15 (K10A1 and
        ' 645101091 give K10A1645101091); the test expects imbec 1 to start ys_etc3 with 1 and 0
        ' to leave it all zeros.
        Source("bs_prescribe", "maincd, unioncd, gubuncd, trustgb, codegb, unit, maincd1, corpname, trustjin, ordate, hanname, engname, groupcnt, eyoecd, imbec",
               "'K10A1', '645101091', '05', '', '3', '', '', '', '', '21090101', '일공정', '', '1', '', '1'",
               "'K10B1', 'K10B1X', '14', '', '1', '', '', '', '', '21090101', '', '일공검사', '2', '', '0'",
               "'K10C1', 'K10C1', '00', '', '1', '', '', '', '', '21090101', '묶음', '', '', '', ''",
               "'K10D1', 'K10D1', '27', '', '1', '', '', '', '', '21090101', '없음', '', '', '', ''")
        ' Only K10A1 has a dated price: unitprc 120 becomes its jk_bodanga, while K10B1, with
        ' none, gets 0.
        Source("bs_prescribeday", "maincd, unioncd, adate, unitprc DOUBLE, jinprc DOUBLE, addprc DOUBLE, genprc DOUBLE", "'K10A1', '645101091', '21090101', 120, 0, 0, 0")
    End Sub

    ''' <summary>
    ''' All three fee tables are cleared by code prefix, as every fee code in these tests starts
    ''' with K10.
    ''' </summary>
    Private Shared Sub DeleteFees()
        Exec("DELETE FROM jk WHERE jk_code LIKE 'K10%'", "milavia")
        Exec("DELETE FROM yj WHERE ys_code LIKE 'K10%'", "milavia")
        Exec("DELETE FROM ys WHERE ys_code LIKE 'K10%'", "milavia")
    End Sub

    <Fact>
    Public Sub Drug_prices_write_ys_jk_and_yj()
        Fees()
        Try
            Assert.Equal({"약수가코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv9))
            Assert.Equal({"K10A1|0310|3|01|3|10000000000000|K10A1645101091", "K10B1|0510|1||1|00000000000000|K10B1K10B1X"},
                         Rows("SELECT ys_code, ys_hmcode, ys_yakgu, ys_bucode, ys_ilto, ys_etc3, ys_etc15 FROM ys WHERE ys_code LIKE 'K10%' ORDER BY 1"))
            Assert.Equal({"K10A1|21090101|645101091|일공정|120", "K10B1|21090101|K10B1X|일공검사|0"},
                         Rows("SELECT jk_code, jk_ymd, jk_ycode, jk_kormyung, jk_bodanga FROM jk WHERE jk_code LIKE 'K10%' ORDER BY 1"))
            ' yj gets one row for each converted code, none for K10C1 or K10D1.
            Assert.Equal({"K10A1", "K10B1"}, Rows("SELECT ys_code FROM yj WHERE ys_code LIKE 'K10%' ORDER BY 1"))
        Finally
            DeleteFees()
        End Try
    End Sub

    ' Two fees under one main code: the older one gets a code of its own (main code, _2) and does
    ' not replace the newer one.
    <Fact>
    Public Sub Second_fee_of_a_main_code_gets_a_code_of_its_own()
        ' Same maincd, different unioncd and ordate; the row with the later ordate keeps the plain
        ' code.
        Source("bs_prescribe", "maincd, unioncd, gubuncd, trustgb, codegb, unit, maincd1, corpname, trustjin, ordate, hanname, engname, groupcnt, eyoecd, imbec",
               "'K10E1', 'K10E1A', '05', '', '3', '', '', '', '', '21090201', '일공새', '', '1', '', ''",
               "'K10E1', 'K10E1B', '05', '', '3', '', '', '', '', '21090101', '일공옛', '', '1', '', ''")
        ' No prices at all: the table is made but left empty.
        Source("bs_prescribeday", "maincd, unioncd, adate, unitprc DOUBLE, jinprc DOUBLE, addprc DOUBLE, genprc DOUBLE")
        Try
            Assert.Equal({"약수가코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv9))
            Assert.Equal({"K10E1|K10E1K10E1A", "K10E1_2|K10E1K10E1B"}, Rows("SELECT ys_code, ys_etc15 FROM ys WHERE ys_code LIKE 'K10%' ORDER BY 1"))
        Finally
            DeleteFees()
        End Try
    End Sub

    ' Bundle 109 (a number, so GR109): an added order line, then drug K10A1, whose fee is converted
    ' on the way; a condition becomes CON-1091.
    <Fact>
    Public Sub Bundles_write_mc_mce_and_mcc()
        Fees()
        ' A numeric BundCD is prefixed with GR; PresQty 2 and PresCnt 3 become mce_ilto and
        ' mce_haesu of the drug line.
        Source("bs_bundlepres", "BundCD, PresCD, BundName, PresQty, BundCH INT, Scruse, BundCD1, BundCD2, PresCnt, BundGubun", "'109', 'K10A1', '일공묶음', '2', 1, '', '', '', '3', '03'")
        Source("bs_bundleaddorder", "BundCD, BundName, ordercnt INT, ordername, BundCD1, BundCD2, BundGubun", "'109', '일공묶음', 1, '일공 지시', '', '', '03'")
        ' condition is quoted with backticks because it is a reserved word in MariaDB; Source
        ' keeps the quotes in both the create and the insert.
        Source("bs_condition", "cnt INT, `condition`, shortname", "1091, '일공 상태', ''")
        Try
            Assert.Equal({"묶음코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv10))
            Assert.Equal({"CON-1091|98|일공 상태", "GR109|01|일공묶음"}, Rows("SELECT mc_code, mc_hmcode, mc_myung FROM mc WHERE mc_code IN ('GR109', 'CON-1091') ORDER BY 1"))
            ' The added order line comes first (mce_dup 1) with its text in mce_chamgo; the drug
            ' follows as 2.
            Assert.Equal({"1||||일공 지시", "2|K10A1|2|3|"}, Rows("SELECT mce_dup, mce_yscode, mce_ilto, mce_haesu, mce_chamgo FROM mce WHERE mce_code = 'GR109' ORDER BY 1"))
            Assert.Equal({"A|1|일공 상태"}, Rows("SELECT cc_gubun, cc_dup, cc_myung FROM mcc WHERE cc_mccode = 'CON-1091'"))
            ' Fees made both K10A1 and K10B1, yet only the fee the bundle uses is written to ys.
            Assert.Equal({"K10A1|0310"}, Rows("SELECT ys_code, ys_hmcode FROM ys WHERE ys_code LIKE 'K10%'"))
        Finally
            Exec("DELETE FROM mc WHERE mc_code IN ('GR109', 'CON-1091')", "milavia")
            Exec("DELETE FROM mce WHERE mce_code = 'GR109'", "milavia")
            Exec("DELETE FROM mcc WHERE cc_mccode = 'CON-1091'", "milavia")
            DeleteFees()
        End Try
    End Sub

    ' A stay of chart 10900001 admitted 2109-03-01 by doctor K1001 to room 901, discharged
    ' 2109-03-10, with one period in mdh_ipchung.
    Private Sub Stay(Optional adrg As String = "1", Optional inDay As String = "21090301", Optional outDay As String = "21090310")
        ' ip_outday is dashed while ip_inday is not: Format(Val("21090310"), "0000-00-00") gives
        ' 2109-03-10; both times carry a colon.
        Source("mdh_ipwon", "ip_chno1 INT, ip_chno2 INT, ip_inday, ip_chnoseq INT, ip_gubun, ip_adrggub, ip_maingwa, ip_intimes, ip_outday, ip_outtimes, ip_hosil, ip_pathdo, ip_pathip, ip_bigo",
               "10, 900001, '" & inDay & "', 1, '0', '" & adrg & "', 'K1001', '09:30', '" & Format(Val(outDay), "0000-00-00") & "', '11:00', '901', '1', '2', '입원 메모'")
        ' ipc_bon becomes ch_bonkumak, and the period runs from inDay to outDay.
        Source("mdh_ipchung", "ipc_chno1 INT, ipc_chno2 INT, ipc_chnoseq INT, ipc_lincnt INT, ipc_chym, ipc_instart, ipc_inend, ipc_tnstart, ipc_tnend, ipc_chweek, ipc_bon",
               "10, 900001, 1, 1, '', '" & inDay & "', '" & outDay & "', '', '', '', '1000'")
    End Sub

    ''' <summary>
    ''' ich's columns start with ch_ rather than ich_, so for it the statement reads DELETE FROM ich
    ''' WHERE ch_chart LIKE '109%'.
    ''' </summary>
    Private Shared Sub DeleteStay()
        For Each t In {"bsh", "ich", "it"}
            Exec("DELETE FROM " & t & " WHERE " & If(t = "ich", "ch", t) & "_chart LIKE '109%'", "milavia")
        Next
    End Sub

    <Fact>
    Public Sub Admissions_write_it_ich_and_bsh()
        Stay()
        Source("mdh_treatment", "Hosptialgb, ChartNO1 INT, ChartNO2 INT, treatDate, Insurangb, treatGb, TreatResult, `Condition`, ClaimMemo, Gwa, jintime, hcchk",
               "'1', 10, 900001, '21090301', '0', '04', '', '', '', 'K1001', '0930', '0'")
        Try
            ' Doctor K1001 must be converted before the admissions; it maps to doctor code 10,
            ' seen in it_jinchal and bsh_jinchal.
            Doctors()
            Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(screen.cmdConv7))
            ' Times lose their colon (09:30 gives 0930), the dashed discharge day comes back as
            ' 21090310, and the test expects ch_etc4 1 for adrg 1.
            Assert.Equal({"10900001|21090301|0930|01|10|2|2|21090310|1100|900090100|1|2|입원 메모|1"},
                         Rows("SELECT it_chart, it_ibymd, it_ibtime, it_saup, it_jinchal, it_chojae, it_gubun, it_teymd, it_tetime, it_bscode, it_doload, it_ibload, it_chamgo, it_etc2 FROM it WHERE it_chart LIKE '109%'"))
            Assert.Equal({"10900001|21090301|04|21090301|21090310|01|2|1000|1"},
                         Rows("SELECT ch_chart, ch_ibymd, ch_yuhyung, ch_startymd, ch_endymd, ch_kwamok, ch_gubun, ch_bonkumak, ch_etc4 FROM ich WHERE ch_chart LIKE '109%'"))
            Assert.Equal({"10900001|21090301|21090301|900090100|10"}, Rows("SELECT bsh_chart, bsh_ibymd, bsh_ymd, bsh_bscode, bsh_jinchal FROM bsh WHERE bsh_chart LIKE '109%'"))
        Finally
            DeleteStay()
            DeleteDoctors()
        End Try
    End Sub

    ' Two patients through the patient job (no insurance rows, so each gets a default 06 row).
    Private Sub Patients()
        ' Only the first seven digits of each resident number are given.
        Source("bs_basicpat", "ChartNO1 INT, ChartNO2 INT, socialid, himname, himtelno, himzipcode, himstreet, himaddrnew, himbigo, himhpno, himemail",
               "10, 900001, '4001011', '일공입원', '', '', '', '', '', '', ''", "10, 900002, '5002022', '일공외래', '', '', '', '', '', '', ''")
        Assert.Equal({"인적사항변환이 완료되었습니다.!!!"}, Click(screen.cmdConv6))
    End Sub

    ' The 진료 tab's inputs: period, 전체 외래/입원; the other boxes as the designer sets them
    ' (요양병원, 기존자료삭제).
    Private Sub Period(fromDay As Date, toDay As Date)
        ' Tab 1 is selected first; the jobs take the period from dtpSymd and dtpEymd.
        screen.tabConv.SelectedTabIndex = 1
        screen.dtpSymd.Value = fromDay
        screen.dtpEymd.Value = toDay
    End Sub

    ''' <summary>
    ''' Each name takes a year-month suffix in jinryo01: jr with 210903 is jr210903.
    ''' </summary>
    Private Shared ReadOnly MonthTables As String() = {"jr", "jc", "jn", "js", "jy", "kb"}

    ''' <summary>
    ''' My_EXECUTE is used rather than Exec, so a month table missing from jinryo01 does not stop
    ''' the cleanup of the rest; milavia's tables, the stay, the doctors and the fees are cleared
    ''' after.
    ''' </summary>
    Private Shared Sub DeleteTreatments(ParamArray months As String())
        For Each ym In months
            For Each t In MonthTables
                My_EXECUTE(myCon, "DELETE FROM " & t & ym & " WHERE " & t & "_chart LIKE '109%'", "jinryo01")
            Next
        Next
        For Each stmt In {"DELETE FROM dd WHERE dd_chart LIKE '109%'", "DELETE FROM ns WHERE ns_chart LIKE '109%'", "DELETE FROM vs WHERE vs_chart LIKE '109%'",
                         "DELETE FROM progressnote WHERE prog_chart LIKE '109%'", "DELETE FROM ltcdrglist WHERE ldl_chart LIKE '109%'",
                         "DELETE FROM bh WHERE bh_chart LIKE '109%'", "DELETE FROM wj WHERE wj_chart LIKE '109%'"}
            My_EXECUTE(myCon, stmt, "milavia")
        Next
        DeleteStay()
        DeleteDoctors()
        DeleteFees()
    End Sub

    ' One month (2109-03) of a long-term hospital: an inpatient day of the stay (nurse notes, vital
    ' signs, blood sugar) and an outpatient visit of a 의료보호 patient (diagnosis, claim memo,
    ' NHIC notes, a prescription, a doctor order, a prescription handed out, a progress note).
    <Fact>
    Public Sub Treatments_write_the_month_tables_notes_and_history()
        Stay()
        Fees()
        Source("mdh_treatment", "Hosptialgb, ChartNO1 INT, ChartNO2 INT, treatDate, Insurangb, treatGb, TreatResult, `Condition`, ClaimMemo, Gwa, jintime, hcchk",
               "'1', 10, 900001, '21090302', '0', '04', '', '', '', 'K1001', '0900', '0'",
               "'2', 10, 900002, '21090305', '2', '02', '', '두통 호소', '일공 청구', 'K1001', '1015', '0'")
        ' discd J00.1 gives js_skcode J001, without the dot, and disname 01감기 splits into
        ' js_kwamok 01 and js_etc4 감기.
        Source("mdh_disease", "treatdate, chartno1 INT, chartno2 INT, insurangb, sequnccnt INT, discd, discd2, disname, SpecialMark",
               "'21090305', 10, 900002, '2', 1, 'J00.1', '', '01감기', ''")
        ' The test expects M2 to give jc code MT018 with the first four characters of col10
        ' (B003), and M4 to give MT019 with the last four of col05 (K109).
        Source("nhic_msg", "treatdate, chartno1 INT, chartno2 INT, msgtype, col05, col10",
               "'21090305', 10, 900002, 'M2', '', 'B0031234'", "'21090305', 10, 900002, 'M4', '2109030510K109', ''")
        Source("mdh_prescribe", "treatdate, chartno1 INT, chartno2 INT, insurangb, sequnccnt INT, maincd, unioncd, presqty, prescnt, presday, uses",
               "'21090305', 10, 900002, '2', 1, 'K10A1', '645101091', '1', '3', '5', 'K1'",
               "'21090305', 10, 900002, '2', 2, 'K10B1', 'K10B1X', '', '', '', ''")
        ' The results of unioncd 645101091 for 210903 end up in jy_chamgo of both K10A1 lines.
        Source("mdh_imbec", "chgmonth, chartno1 INT, chartno2 INT, unioncd, day1, rst1, day2, rst2, day3, rst3", "'210903', 10, 900002, '645101091', '21090301', '7', '21090302', '3', '', ''")
        Source("REC_DOCORDER", "treatdate, chno1 INT, chno2 INT, codecnt INT, ordername", "'21090305', 10, 900002, 1, '일공 지시'")
        Source("mdh_balgup", "treatdate, chartno1 INT, chartno2 INT, insurangb, JoMemo, balno INT, useday", "'21090305', 10, 900002, '2', '일공 조제', 1091, '7'")
        Source("mdh_prescribeout", "treatdate, chartno1 INT, chartno2 INT, insurangb, sequnccnt INT, maincd, unioncd, presqty, prescnt, presday, uses",
               "'21090305', 10, 900002, '2', 1, 'K10A1', '645101091', '1', '2', '7', 'K1'")
        ' The second note has no text, and only the first becomes an ns row; its time loses the
        ' colon.
        Source("REC_NURSES", "treatdate, chno1 INT, chno2 INT, time, actions, sign, signid", "'21090302', 10, 900001, '08:00', '일공 관찰함', '김간호', 'n109'", "'21090302', 10, 900001, '09:00', '', '김간호', 'n109'")
        Source("ip_vital", "chkdate, chno1 INT, chno2 INT, chkdatetime, hyulb, hyula, t, p, r, weight, sign", "'21090302', 10, 900001, '2109030209:00', '120', '80', '36.5', '72', '18', '60', '김간호'")
        ' Vitals and blood sugar become separate vs rows, timed by the last four characters of
        ' chkdatetime: 0900 and 0730.
        Source("ip_hyuldang", "chkdate, chno1 INT, chno2 INT, chkdatetime, sugar, sign", "'21090302', 10, 900001, '2109030207:30', '110', '김간호'")
        Try
            ' Doctors, patients and admissions run before the treatment job, whose jr rows carry
            ' the names the patient job wrote.
            Doctors()
            Patients()
            Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(screen.cmdConv7))
            Period(#3/1/2109#, #3/31/2109#)
            Assert.Equal({"진료자료 변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
            ' The inpatient (Hosptialgb 1) gets jr_weibgu 1 and jr_yewe *, the outpatient 2;
            ' insurangb 0 gives type 04 and 2 gives 05.
            Assert.Equal({"1|10900001|21090302|04|10|1|*|01|일공입원", "2|10900002|21090305|05|10|3||01|일공외래"},
                         Rows("SELECT jr_weibgu, jr_chart, jr_ymd, jr_yuhyung, jr_jinchal, jr_chojae, jr_yewe, jr_kwamok, jr_suname FROM jr210903 WHERE jr_chart LIKE '109%' ORDER BY 2", "jinryo01"))
            Assert.Equal({"10900001|04", "10900002|05"}, Rows("SELECT jn_chart, jn_yuhyung FROM jn210903 WHERE jn_chart LIKE '109%' ORDER BY 1", "jinryo01"))
            Assert.Equal({"10900002|1|J001|01|감기"}, Rows("SELECT js_chart, js_dup, js_skcode, js_kwamok, js_etc4 FROM js210903 WHERE js_chart LIKE '109%'", "jinryo01"))
            ' jc lines are numbered in order: the claim memo as MX999, the two NHIC notes, then
            ' the dispensing memo.
            Assert.Equal({"1|1|MX999|일공 청구", "2|1|MT018|B003", "3|1|MT019|K109", "4|2||일공 조제"},
                         Rows("SELECT jc_dup, jc_chgubun, jc_spcode, jc_chamgo FROM jc210903 WHERE jc_chart LIKE '109%' ORDER BY 1", "jinryo01"))
            ' Prescriptions (K10B1 converted from bs_prescribe on the way), the doctor order, then
            ' the prescription handed out under issue 1091.
            Assert.Equal({"1|K10A1|일공정|03|10|1|3|5|13K1|0|07/21090301/3.0/21090302//", "2|K10B1|일공검사|05|10|1|1|1||0|",
                          "3||일공 지시|||0|0|0||0|", "4|K10A1|일공정|03|10|1|2|7|13K1|1091|07/21090301/3.0/21090302//"},
                         Rows("SELECT jy_dup, jy_yscode, jy_myung, jy_hcode, jy_mcode, jy_ilto, jy_haesu, jy_chongto, jy_yongbup, jy_gyobu, jy_chamgo FROM jy210903 WHERE jy_chart LIKE '109%' ORDER BY 1", "jinryo01"))
            Assert.Equal({"10900002|1091|7|7"}, Rows("SELECT kb_chart, kb_gyobu, kb_gigan, kb_chongto FROM kb210903 WHERE kb_chart LIKE '109%'", "jinryo01"))
            Assert.Equal({"10900002|21090305|1015|두통 호소"}, Rows("SELECT prog_chart, prog_ymd, prog_time, prog_progress FROM progressnote WHERE prog_chart LIKE '109%'"))
            ' ns_ibymd is the admission day of the stay, 21090301, though the note is of 21090302.
            Assert.Equal({"10900001|21090301|21090302|1|0800|김간호|일공 관찰함"}, Rows("SELECT ns_chart, ns_ibymd, ns_ymd, ns_dup, ns_time, ns_nurse, ns_neyong2 FROM ns WHERE ns_chart LIKE '109%'"))
            Assert.Equal({"0730|||110", "0900|120|80|"}, Rows("SELECT vs_time, vs_hulap1, vs_hulap2, vs_blood FROM vs WHERE vs_chart LIKE '109%' ORDER BY 1"))
            ' dd is only checked to hold rows for these charts.
            Assert.NotEmpty(Rows("SELECT dd_chart FROM dd WHERE dd_chart LIKE '109%'"))
            Assert.Equal(100, main.barMain.Value)
        Finally
            DeleteTreatments("210903")
        End Try
    End Sub

    ''' <summary>Column names prefix + a, b, ... z, aa, ab (as many as n), as the sheets name their items.</summary>
    Private Shared Function Items(prefix As String, n As Integer, Optional suffix As String = "") As String
        ' Up to 26 items get a to z through ChrW(96 + i); beyond that "a" and ChrW(70 + i), so 27
        ' gives aa and 28 ab; Items("i_1", 4, "1") gives i_1a1, i_1b1, i_1c1, i_1d1.
        Return String.Join(", ", Enumerable.Range(1, n).Select(Function(i) prefix & If(i <= 26, ChrW(96 + i), "a" & ChrW(70 + i)) & suffix))
    End Function

    ' The assessment sheet of 20191101 (mdh_pyungga) and a pneumonia check (mdh_pyungjg, type 1)
    ' of the stay, whose period is an ADRG one (ch_etc4 3).
    <Fact>
    Public Sub Assessments_write_ltcdrglist()
        Stay("2")
        ' Items("f_1", 28) reaches f_1ab, which the insert below fills.
        Dim sheet = "chyymm, chartno1 INT, chartno2 INT, insurangb, a_1, a_3, a_4, a_5, a_6, a_7, a_8, a_9a, a_9b, " & Items("a_10", 4) & ", a_11, a_12a, " &
                    String.Join(", ", Enumerable.Range(1, 8).Select(Function(i) "a_12b" & i)) & ", a_13, " & Items("a_14", 7) & ", b_1, b_2, c_1, c_2, c_3, c_4, " & Items("c_5", 14) &
                    ", c_6a, c_6b1, c_6b2, c_7a, c_7b1, c_7b2, c_7c, c_7d1, c_7d2, " & String.Join(", ", Enumerable.Range(1, 11).Select(Function(i) "d_" & i)) & ", e_1, e_2, " & Items("e_3", 8) &
                    ", e_3g1, e_4, " & Items("f_1", 28) & ", f_1a1a, f_1a1b1, f_1a1b2, f_1a2a, f_1a2b1, f_1a2b2, " & Items("f_2", 8) & ", " & Items("g_1", 7) &
                    ", g_1a1, g_1a2, g_2a, g_2b1, g_2b2, g_2b3, g_2c, g_3a, g_3b, g_4, h_1, h_21a, h_21b1, h_21b2, h_22, h_23a, h_23b1, h_23b2, h_3a, h_3b, h_4a, h_4b, " &
                    Items("i_1", 4, "1") & ", " & Items("i_1", 4, "2") & ", i_2a, i_2b, i_3, " & Items("i_4", 5) & ", " & Items("i_5", 7) & ", i_5d1, i_5d2, i_5e1, i_5e2, j_1, j_2, j_3, j_4, " &
                    Items("k_1", 12) & ", k_1e1, k_1e2, k_1j1, k_1j2, k_2, jk_name"
        ' The table is made empty, with VARCHAR(8) DEFAULT '' for the untyped columns, and one row
        ' is inserted by name below, so the columns left out hold ''.
        Source("mdh_pyungga", String.Join(", ", sheet.Split(","c).Select(Function(c) If(c.Trim().Contains(" "), c, c.Trim() & " VARCHAR(8) DEFAULT ''"))))
        Exec("INSERT INTO mdh_pyungga (chyymm, chartno1, chartno2, insurangb, a_1, a_3, a_4, a_5, a_6, a_9a, a_10a, f_1ab, c_7b1, k_2, jk_name) " &
             "VALUES ('210903', 10, 900001, '0', '일공입원', '21090301', '21090301', '1', '21090305', '130', '2', '1', '1.25', '3', '박평가')", "kcomdb1")
        ' chktype 1 gives ldl_index 1; tp1 to tp6 and jinDate are joined by "/", a blank answer
        ' leaving an empty place.
        Source("mdh_pyungjg", "chyymm, chartno1 INT, chartno2 INT, chartNOSeq INT, chktype, Insurangb, jinDate, tp1, tp2, tp3, tp4, tp5, tp6, wdoc, wdocid",
               "'210903', 10, 900001, 1, '1', '9', '21090306', 'Y', 'N', 'Y', '', 'N', 'Y', '박평가', 'p109'")
        Try
            Doctors()
            Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(screen.cmdConv7))
            Period(#3/1/2109#, #3/31/2109#)
            ' cmdLDRG needs the admissions already converted, so cmdConv7 runs first.
            Assert.Equal({"환자평가표 변환 작업이 완료되었습니다.!!"}, Click(screen.cmdLDRG))
            ' The sheet (index 0) keeps its name and items; the check (index 1) its answers as a line.
            Assert.Equal({"0|090|10900001|04|21090301|21090301|일공입원|1|21090305|130|2|1|1.25|3|박평가|900090100|",
                          "1|090|10900001|04|21090301|21090301|||21090306|0|0|0|0|0|박평가|900090100|Y/N/Y//N/Y/21090306"},
                         Rows("SELECT ldl_index, ldl_version, ldl_chart, ldl_yuhyung, ldl_ibymd, ldl_startymd, ldl_suname, ldl_gubun, ldl_ymd, ldl_bphigh, ldl_a10_a, ldl_f1_ab, ldl_c7_b1, ldl_k2, ldl_tester, ldl_byungsil, ldl_linetext FROM ltcdrglist WHERE ldl_chart LIKE '109%' ORDER BY 1"))
            Assert.Equal(100, main.barMain.Value)
        Finally
            My_EXECUTE(myCon, "DELETE FROM ltcdrglist WHERE ldl_chart LIKE '109%'", "milavia")
            DeleteStay()
            DeleteDoctors()
        End Try
    End Sub

    ' 경과기록: only the visits with a note (Condition) get a jr row and a progress note.
    <Fact>
    Public Sub Progress_notes_write_progressnote_and_jr()
        ' The second visit's Condition is only spaces, which counts as no note.
        Source("mdh_treatment", "Hosptialgb, ChartNO1 INT, ChartNO2 INT, treatDate, Insurangb, treatGb, TreatResult, `Condition`, ClaimMemo, Gwa, jintime, hcchk",
               "'2', 10, 900002, '21090310', '0', '01', '', '일공 경과', '', 'K1001', '1430', '0'",
               "'2', 10, 900002, '21090311', '0', '01', '', '  ', '', 'K1001', '1430', '0'")
        Try
            Doctors()
            Patients()
            Period(#3/1/2109#, #3/31/2109#)
            Assert.Equal({"경과기록 변환 작업이 완료되었습니다.!!"}, Click(screen.cmdProgress))
            Assert.Equal({"A|2|10900002|04|10|21090310|1|1430|일공 경과"},
                         Rows("SELECT prog_gubun, prog_weibgu, prog_chart, prog_yuhyung, prog_jinchal, prog_ymd, prog_dup, prog_time, prog_progress FROM progressnote WHERE prog_chart LIKE '109%'"))
            ' jr_suname comes from the patient job.
            Assert.Equal({"10900002|21090310|일공외래"}, Rows("SELECT jr_chart, jr_ymd, jr_suname FROM jr210903 WHERE jr_chart LIKE '109%'", "jinryo01"))
            Assert.Equal(100, main.barMain.Value)
        Finally
            DeleteTreatments("210903")
        End Try
    End Sub

    ' Before 201911 the older sheet, mdh_pyung, gives a row without a version; a null score is stored as 0.
    <Fact>
    Public Sub Assessments_before_201911_take_the_older_sheet()
        Stay("1", "20191001", "20191020")
        Dim sheet = "chyymm, chartno1 INT, chartno2 INT, insurangb, a_1, a_3, a_4, a_5, a_6, a_7, a_8, a_9a, a_9b, b_1, b_2, c_1, c_2, c_3, c_4, " & Items("c_5", 14) &
                    ", c_6a, c_6b1, c_6b2, " & String.Join(", ", Enumerable.Range(1, 11).Select(Function(i) "d_" & i)) & ", d_12a, d_12b, d_12c, e_1, e_2, " & Items("e_3", 8) & ", " &
                    Items("f_1", 21) & ", f_1v1, f_1v, f_1a1a, f_1a1b1, f_1a1b2, f_1a2a, f_1a2b1, f_1a2b2, " & Items("f_2", 8) & ", " & Items("g_1", 5) & ", " & Items("g_2", 3) &
                    ", g_3a, g_3b, g_4, h_1, h_21a, h_21b1, h_21b2, h_22, h_3a, h_3b, h_4a, h_4b, " & Items("i_1", 4, "1") & ", " & Items("i_1", 4, "2") & ", i_2a, i_2b, i_3, " &
                    Items("i_4", 5) & ", i_4b1, i_4b2, " & Items("i_5", 7) & ", i_5d1, i_5d2, i_5e1, i_5e2, j_1, " & Items("k_1", 12) & ", jk_name"
        ' Here untyped columns default to '0'; d_1 is given NULL explicitly, so that default does
        ' not apply to it.
        Source("mdh_pyung", String.Join(", ", sheet.Split(","c).Select(Function(c) If(c.Trim().Contains(" "), c, c.Trim() & " VARCHAR(8) DEFAULT '0'"))))
        Exec("INSERT INTO mdh_pyung (chyymm, chartno1, chartno2, insurangb, a_1, a_3, a_4, a_5, a_6, a_9a, d_1, d_12a, f_1v1, jk_name) " &
             "VALUES ('201910', 10, 900001, '0', '일공입원', '20191001', '20191001', '2', '20191002', '125', NULL, '4', '1', '박평가')", "kcomdb1")
        Try
            Doctors()
            Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(screen.cmdConv7))
            Period(#10/1/2019#, #10/31/2019#)
            Assert.Equal({"환자평가표 변환 작업이 완료되었습니다.!!"}, Click(screen.cmdLDRG))
            ' The older sheet leaves ldl_version blank, where the newer one gives 090.
            Assert.Equal({"0||10900001|04|20191001|20191001|일공입원|2|20191002|125|0|4|1|박평가"},
                         Rows("SELECT ldl_index, ldl_version, ldl_chart, ldl_yuhyung, ldl_ibymd, ldl_startymd, ldl_suname, ldl_gubun, ldl_ymd, ldl_bphigh, ldl_d1, ldl_d12_a, ldl_f1_v, ldl_tester FROM ltcdrglist WHERE ldl_chart LIKE '109%'"))
        Finally
            My_EXECUTE(myCon, "DELETE FROM ltcdrglist WHERE ldl_chart LIKE '109%'", "milavia")
            DeleteStay()
            DeleteDoctors()
        End Try
    End Sub

    ' The rules the jobs rest on: the period, 외래/입원, 진료기록만, the screen's checks of its
    ' inputs, an empty source.
    <Fact>
    Public Sub Treatments_outside_the_period_or_of_the_other_kind_are_left_out()
        ' One visit before the period, one after it, one outpatient inside it and one inpatient
        ' (Hosptialgb 1) inside it.
        Source("mdh_treatment", "Hosptialgb, ChartNO1 INT, ChartNO2 INT, treatDate, Insurangb, treatGb, TreatResult, `Condition`, ClaimMemo, Gwa, jintime, hcchk",
               "'2', 10, 900002, '21090228', '0', '01', '', '', '', 'K1001', '', '0'", "'2', 10, 900002, '21090401', '0', '01', '', '', '', 'K1001', '', '0'",
               "'2', 10, 900002, '21090315', '0', '01', '', '', '', 'K1001', '', '0'", "'1', 10, 900001, '21090316', '0', '01', '', '', '', 'K1001', '', '0'")
        Try
            Doctors()
            Patients()
            Period(#3/1/2109#, #3/31/2109#)
            ' optWe keeps outpatients only, so of the four only the one inside the period remains.
            screen.optWe.Checked = True
            Assert.Equal({"진료자료 변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
            Assert.Equal({"2|10900002|21090315"}, Rows("SELECT jr_weibgu, jr_chart, jr_ymd FROM jr210903 WHERE jr_chart LIKE '109%'", "jinryo01"))
        Finally
            DeleteTreatments("210903")
        End Try
    End Sub

    ' 진료기록만 변환 leaves the long-term care lists out; without it the treatment job builds them.
    <Fact>
    Public Sub Only_treatments_leave_the_assessment_lists_out()
        Stay("2")
        ' chktype 3 with answers Y, Y, N and three blanks, on a stay with adrg 2.
        Source("mdh_pyungjg", "chyymm, chartno1 INT, chartno2 INT, chartNOSeq INT, chktype, Insurangb, jinDate, tp1, tp2, tp3, tp4, tp5, tp6, wdoc, wdocid",
               "'210903', 10, 900001, 1, '3', '0', '21090307', 'Y', 'Y', 'N', '', '', '', '박평가', 'p109'")
        Try
            Doctors()
            Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(screen.cmdConv7))
            Period(#3/1/2109#, #3/31/2109#)
            screen.chkOnlyJinryo.Checked = True
            ' The messages are not checked here; only which rows exist.
            Click(screen.cmdJinryoConv)
            Assert.Empty(Rows("SELECT ldl_chart FROM ltcdrglist WHERE ldl_chart LIKE '109%'"))
            screen.chkOnlyJinryo.Checked = False
            Click(screen.cmdJinryoConv)
            ' chktype 3 gives index 3, and the line holds Y/Y/N and the day, with no places for
            ' the blank answers.
            Assert.Equal({"3|Y/Y/N/21090307"}, Rows("SELECT ldl_index, ldl_linetext FROM ltcdrglist WHERE ldl_chart LIKE '109%'"))
        Finally
            DeleteTreatments("210903")
        End Try
    End Sub

    <Fact>
    Public Sub A_period_that_ends_before_it_starts_is_refused()
        ' A start after the end: all three jobs refuse with the same message and leave the tab
        ' enabled.
        Period(#4/1/2109#, #3/1/2109#)
        Assert.Equal({"시작일자가 종료일자 보다 큽니다.!!"}, Click(screen.cmdJinryoConv))
        Assert.Equal({"시작일자가 종료일자 보다 큽니다.!!"}, Click(screen.cmdLDRG))
        Assert.Equal({"시작일자가 종료일자 보다 큽니다.!!"}, Click(screen.cmdProgress))
        Assert.True(screen.tabConv.Enabled)
    End Sub

    <Fact>
    Public Sub Treatments_need_a_business()
        Period(#3/1/2109#, #3/31/2109#)
        ' With cmbSaup empty the job asks for a business instead of running.
        screen.cmbSaup.Text = ""
        Assert.Equal({"사업자를 선택하세요.!!"}, Click(screen.cmdJinryoConv))
    End Sub

    <Fact>
    Public Sub An_unreachable_server_is_named_and_nothing_runs()
        ' Host,port form: port 1 on localhost, where no server answers, so the job shows the
        ' connection message and leaves the tab enabled.
        screen.txtServer.Text = "localhost,1"
        Assert.Equal({"Sql Server에 연결할 수 없습니다."}, Click(screen.cmdConv2))
        Assert.True(screen.tabConv.Enabled)
    End Sub

    <Fact>
    Public Sub Empty_sources_say_so()
        ' Each source is made with its columns but no rows, and each job reports its own empty
        ' message.
        Source("hsp_doctor", "dr_code INT, dr_jongname, dr_indate, dr_outdate, dr_name, dr_licen, dr_gwacode, dr_licen2")
        Source("bs_basicpat", "ChartNO1 INT, ChartNO2 INT, socialid, himname")
        Source("mdh_ipwon", "ip_chno1 INT, ip_chno2 INT, ip_inday")
        Source("bs_byungsil", "bs_name, bs_bed")
        Assert.Equal({"의사정보 자료가 없습니다.!!"}, Click(screen.cmdConv2))
        Assert.Equal({"변환할 인적사항이 없습니다.!!"}, Click(screen.cmdConv6))
        Assert.Equal({"변환할 입퇴원이 없습니다.!!"}, Click(screen.cmdConv7))
        Assert.Equal({"병실 자료가 없습니다.!!"}, Click(screen.cmdConv3))
        Assert.True(screen.tabConv.Enabled)
    End Sub

End Class
