' Screen 7 (frmOtherType7, 병컴): each button run from the screen, opened as the main window opens it,
' on Access files that the test writes into its own data folder (SQLite files named .mdb, through the
' OleDb stand-in and the program's own mbLoad/mbExecute) and one Excel file. Source chart numbers
' start with 79 (kept in wj_xray), codes with S7 or 79, so the rows are this screen's own.
Imports System.IO

Public Class Screen7Tests
    Implements IDisposable

    ''' <summary>
    ''' A fresh folder per test instance, so the .mdb files of one test are never seen by another.
    ''' </summary>
    Private ReadOnly dataDir As String = Path.Combine(Path.GetTempPath(), "screen7_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly main As frmOtherConversion
    Private ReadOnly screen As frmOtherType7

    ''' <summary>
    ''' Cleanup also runs at the start, removing rows that a test stopped halfway left in the shared
    ''' databases.
    ''' </summary>
    Public Sub New()
        Connect()
        Directory.CreateDirectory(dataDir)
        main = New frmOtherConversion
        screen = New frmOtherType7
        OpenInMainWindow(main, screen)
        main.Show()
        screen.txtDataDir.Text = dataDir
        Cleanup()
    End Sub

    ''' <summary>
    ''' Rows are removed before the windows are released, and the data folder is deleted with
    ''' everything in it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Cleanup()
        Release(main)
        Directory.Delete(dataDir, True)
    End Sub

    ' Removes the rows these tests make (source charts 79..., codes S7/79...).
    Private Sub Cleanup()
        ' Only July and August 1997 are cleaned, the two months the treatment tests use; each
        ' table's chart column is its name followed by "_chart".
        For Each ym As String In {"199707", "199708"}
            For Each t As String In {"jr", "jc", "jn", "js", "jy", "kb"}
                My_EXECUTE(myCon, "DELETE FROM " & t & ym & " WHERE " & t & "_chart LIKE '79%'", "jinryo01")
            Next
        Next
        ' The order matters: kc and bh are found through wj_xray and must go before wj, and jk and
        ' yj are found through ys_etc15 and must go before ys. Deleting wj or ys first would leave
        ' their rows behind.
        For Each sql As String In {
            "DELETE FROM dd WHERE dd_chart LIKE '79%'",
            "DELETE FROM sjc WHERE sjc_jc LIKE '79%'",
            "DELETE kc FROM kc JOIN wj ON kc_chart = wj_chart WHERE wj_xray LIKE '79%'",
            "DELETE bh FROM bh JOIN wj ON bh_chart = wj_chart WHERE wj_xray LIKE '79%'",
            "DELETE FROM bh WHERE bh_chart LIKE '79%'",
            "DELETE FROM wj WHERE wj_xray LIKE '79%'",
            "DELETE FROM piinformation WHERE pi_suname LIKE '칠%'",
            "DELETE FROM jk WHERE jk_code IN (SELECT ys_code FROM ys WHERE ys_etc15 LIKE '79%' OR ys_etc15 LIKE 'S7%')",
            "DELETE FROM yj WHERE ys_code IN (SELECT ys_code FROM ys WHERE ys_etc15 LIKE '79%' OR ys_etc15 LIKE 'S7%')",
            "DELETE FROM ys WHERE ys_etc15 LIKE '79%' OR ys_etc15 LIKE 'S7%'",
            "DELETE FROM mc WHERE mc_code IN ('79A', 'cc79S', 'S7OLD')",
            "DELETE FROM mcc WHERE cc_mccode IN ('79A', 'cc79S')",
            "DELETE FROM mce WHERE mce_code = '79A'",
            "DELETE FROM doctor WHERE doctor_etc10 LIKE 's7%'",
            "DELETE FROM jh WHERE jh_saupkiho LIKE '79%'",
            "DELETE FROM dp WHERE dp_yoyangkiho LIKE '793%'"}
            ' All of these run on the target that WSREC.DBDir names.
            My_EXECUTE(myCon, sql, WSREC.DBDir)
        Next
        ' byungcomInjuk lives in test, where the patient copy job writes the Excel rows.
        My_EXECUTE(myCon, "DELETE FROM byungcomInjuk WHERE 필드1 LIKE '79%'", "test")
    End Sub

    ' Writes an Access file of the data folder: an empty file (the stand-in's SQLite), then the
    ' statements through the program's own mbLoad/mbExecute.
    Private Sub Mdb(relative As String, ParamArray statements As String())
        ' The file is written with the platform's separator, while mbLoad below gets the backslash
        ' path the screen builds.
        Dim file As String = Path.Combine(dataDir, relative.Replace("\"c, Path.DirectorySeparatorChar))
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' Every call starts the file over as empty, so a second Mdb call for the same file loses
        ' the tables of the first. Visits and Charts rely on this to replace each file whole.
        IO.File.WriteAllBytes(file, New Byte() {})
        Dim con As Object = Nothing
        modOtherDatabaseConnect.mbLoad(con, dataDir & "\" & relative)
        For Each sql As String In statements
            modOtherDatabaseConnect.mbExecute(con, sql)
        Next
        con.Close()
    End Sub

    ''' <summary>
    ''' Returns the whole DataTable; without db it reads WSREC.DBDir.
    ''' </summary>
    Private Function Rows(sql As String, Optional db As String = Nothing) As DataTable
        Return My_SELECT(myCon, sql, If(db, WSREC.DBDir))
    End Function

    Private Function Click(button As Button) As List(Of String)
        Return Dialogs.Answer(Sub() button.PerformClick())
    End Function

    <Fact>
    Public Sub HospitalInfo_writes_the_settings_into_setup()
        Mdb("환경\환경설정.mdb",
            "CREATE TABLE 환경설정 ( 설정명칭 TEXT, 설정값 TEXT )",
            "INSERT INTO 환경설정 VALUES ('요양기관번호', '79100001'), ('병원명', '칠구의원'), ('의사성명0', '칠의사'), ('전화번호', '02-790-7900'), ('출력매수', '2')")
        screen.optMedical.Checked = True
        Assert.Equal({"병원정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv1))
        Dim setup = Rows("SELECT su_kwamok, su_no, su_value FROM setup WHERE su_kwamok IN ('00', '01')")
        ' Returns su_value of the first row with that key; a key the job did not write throws at
        ' (0).
        Dim value = Function(k As String, n As String) setup.Select("su_kwamok = '" & k & "' AND su_no = '" & n & "'")(0)("su_value")
        Assert.Equal("79100001", value("01", "001"))
        Assert.Equal("칠구의원", value("00", "001"))
        Assert.Equal("칠구의원", value("01", "005"))
        Assert.Equal("칠의사", value("01", "024"))
        Assert.Equal("02-790-7900", value("01", "008"))
        Assert.Equal("M", value("01", "031"))
    End Sub

    <Fact>
    Public Sub Doctors_are_numbered_in_row_order_into_doctor()
        Mdb("환경\공용환경.mdb",
            "CREATE TABLE 관리설정 ( 아이디 TEXT, 성명 TEXT, 근무시작 TEXT, 면허번호 TEXT, 진료과목 TEXT, 면허종별 TEXT, 인증번호 TEXT )",
            "INSERT INTO 관리설정 VALUES ('s7one', '칠원장', '2001-03-02', '79001', '01', '1', '12-34'), ('s7two', '칠부원장', '2005-01-10', '79002', '23', '1', '')")
        Assert.Equal({"의사정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv2))
        Dim doctor = Rows("SELECT doctor_code, doctor_ymd, doctor_name, doctor_meonheo, doctor_kwamok, doctor_etc2 FROM doctor WHERE doctor_etc10 LIKE 's7%' ORDER BY doctor_code")
        Assert.Equal(2, doctor.Rows.Count)
        ' The start date loses its dashes (2001-03-02 to 20010302), and the certificate number
        ' '12-34' becomes '1234'.
        Assert.Equal({"01", "20010302", "칠원장", "79001", "01", "1234"}, doctor.Rows(0).ItemArray.Select(Function(v) CStr(v)))
        Assert.Equal("02", doctor.Rows(1)("doctor_code"))
        Assert.Equal(100, main.barSub.Value)
    End Sub

    <Fact>
    Public Sub Insurers_go_into_jh_and_bad_medical_aid_codes_are_skipped()
        Mdb("기초자료\조합자료.mdb",
            "CREATE TABLE 조합자료 ( 조합코드 TEXT, 조합명칭 TEXT, 조합분류 TEXT )",
            "INSERT INTO 조합자료 VALUES ('7910-0001', '칠구공단', '1'), ('7920001', '칠구구청', '3'), ('79301', '짧은구청', '3'), ('79400001', '칠구산재', '9'), ('', '빈코드', '1')")
        Assert.Equal({"사업장기호 변환이 완료되었습니다.!!!"}, Click(screen.cmdConv3))
        Dim jh = Rows("SELECT jh_saupkiho, jh_saupmyung, jh_yuhyung FROM jh WHERE jh_saupmyung IN ('칠구공단', '칠구구청', '짧은구청', '칠구산재', '빈코드') ORDER BY jh_saupkiho")
        ' jh_yuhyung is trimmed before comparing.
        Assert.Equal({"79100001|칠구공단|04", "7920001|칠구구청|05", "79400001|칠구산재|06"},
                     jh.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1) & "|" & Trim(r(2))))
    End Sub

    <Fact>
    Public Sub Labs_replace_the_converted_dp_rows()
        Mdb("환경\공용환경.mdb",
            "CREATE TABLE 검사기관설정 ( 위탁순위 TEXT, 위탁기관 TEXT )",
            "INSERT INTO 검사기관설정 VALUES ('1', '79300011'), ('3', '79300033'), ('4', '')")
        TableExist(myCon, "", WSREC.DBDir, "dp", True)
        ' A converted dp row that the job must remove: code 05 is gone from the result.
        My_EXECUTE(myCon, "INSERT INTO dp (dp_gubun, dp_code, dp_yoyangkiho) VALUES ('01', '05', '79300055')", WSREC.DBDir)
        Assert.Equal({"위탁검사요양기관 변환이 완료되었습니다.!!!"}, Click(screen.cmdConv7))
        Dim dp = Rows("SELECT dp_code, dp_yoyangkiho FROM dp WHERE dp_gubun = '01' AND dp_code <> '00' ORDER BY dp_code")
        ' The rank becomes the two-digit dp_code (1 to 01, 3 to 03); the empty lab of rank 4 gives
        ' no row.
        Assert.Equal({"01|79300011", "03|79300033"}, dp.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1)))
    End Sub

    ' The Excel export of the patients (60 columns, a header row): chart, name, resident number, ...
    Private Sub Excel(ParamArray patients As String()())
        ' The header row names the columns 필드1 to 필드60; each patient's missing cells are filled
        ' with "x", so every row has 60 cells.
        Dim sheet As New List(Of Object())
        sheet.Add(Enumerable.Range(1, 60).Select(Function(i) CObj("필드" & i)).ToArray())
        For Each p As String() In patients
            sheet.Add(Enumerable.Range(0, 60).Select(Function(i) CObj(If(i < p.Length, p(i), "x"))).ToArray())
        Next
        screen.txtExcel.Text = Path.Combine(dataDir, "injuk.xlsx")
        ' Dates in the sheet use the yyyy-mm-dd format.
        WriteXlsx(screen.txtExcel.Text, "yyyy-mm-dd", sheet.ToArray())
    End Sub

    <Fact>
    Public Sub Patient_copy_loads_the_Excel_rows_into_test_byungcomInjuk()
        Excel({"790001", "칠하나", "800512-1234567"}, {"790002", "칠두리", "751130-2345678"})
        ' The message has two lines joined by CRLF.
        Assert.Equal({"인적사항 복사가 완료되었습니다.!!!" & vbCrLf & "인적사항 변환을 시도하세요!"}, Click(screen.cmdConv4))
        ' 필드60 holds "x", which shows that every one of the 60 columns was copied.
        Dim copied = Rows("SELECT 필드1, 필드2, 필드3, 필드60 FROM byungcomInjuk WHERE 필드1 LIKE '79%' ORDER BY 필드1", "test")
        Assert.Equal({"790001|칠하나|800512-1234567|x", "790002|칠두리|751130-2345678|x"},
                     copied.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
    End Sub

    ' A row that cannot be copied (a sheet of 59 columns, or a byungcomInjuk of another layout left
    ' in test) is not reported as copied.
    <Fact>
    Public Sub Patient_copy_with_a_row_left_out_is_not_reported_as_done()
        ' A sheet of 59 columns.
        screen.txtExcel.Text = Path.Combine(dataDir, "injuk59.xlsx")
        WriteXlsx(screen.txtExcel.Text, "yyyy-mm-dd", {Enumerable.Range(1, 59).Select(Function(i) CObj("필드" & i)).ToArray(),
                                                       Enumerable.Range(1, 59).Select(Function(i) CObj("790001")).ToArray()})
        ' No message at all for the short sheet.
        Assert.Empty(Click(screen.cmdConv4))
        Excel({"790001", "칠하나", "800512-1234567"})
        Try
            My_EXECUTE(myCon, "DROP TABLE IF EXISTS byungcomInjuk", "test")
            ' A byungcomInjuk of only two columns, so the 60-column row cannot be inserted.
            My_EXECUTE(myCon, "CREATE TABLE byungcomInjuk ( 필드1 VARCHAR(20) NOT NULL, 필드3 VARCHAR(100) NOT NULL )", "test")
            Assert.Empty(Click(screen.cmdConv4))
        Finally
            ' The two-column table is dropped in every case, so it is not left in test for later
            ' tests.
            My_EXECUTE(myCon, "DROP TABLE IF EXISTS byungcomInjuk", "test")
        End Try
    End Sub

    ' 환자정보 and 보험정보 share their insurance columns, as the join reads them (b.조합구분, ...).
    Private Sub Patients(ParamArray statements As String())
        ' Each call writes 환자정보.mdb anew with both tables, then the test's own statements.
        Mdb("진료자료\환자정보.mdb",
            {"CREATE TABLE 환자정보 ( 챠트번호 TEXT, 수진자명 TEXT, 생년월일 TEXT, 주민구분 TEXT, 성별 TEXT, 전화번호 TEXT, 우편번호 TEXT, 주소1 TEXT, 주소2 TEXT, " &
             "최초접수일 TEXT, 최종내원일 TEXT, 메모1 TEXT, 메모2 TEXT, 조합구분 TEXT, 조합기호 TEXT, 조합명칭 TEXT, 관계 TEXT, 피보험자 TEXT, 증번호 TEXT, 보호종별 TEXT )",
             "CREATE TABLE 보험정보 ( 챠트번호 TEXT, 조합구분 TEXT, 조합기호 TEXT, 조합명칭 TEXT, 관계 TEXT, 피보험자 TEXT, 증번호 TEXT, 보호종별 TEXT )"}.Concat(statements).ToArray())
    End Sub

    <Fact>
    Public Sub Patients_go_into_wj_bh_and_piinformation()
        Excel({"790001", "칠하나", "800512-1234567"})
        Click(screen.cmdConv4)
        ' The third patient has no 보험정보 row, and no wj row comes of it; the result holds two
        ' patients.
        Patients("INSERT INTO 환자정보 (챠트번호, 수진자명, 생년월일, 주민구분, 성별, 전화번호, 우편번호, 주소1, 주소2, 최초접수일, 최종내원일, 메모1, 메모2) VALUES " &
                 "('790001', '칠하나', '1980-05-12', '1', '남', '010-1234-5678', '04524', '서울 중구', '1번지', '2003-02-01', '2023-04-05', '메모', ''), " &
                 "('790002', '칠두리', '1975-11-30', '2', '여', '02-555-0101', '', '부산 해운대구', '2번지', '2001-07-15', '2022-12-20', '', ''), " &
                 "('790003', '칠세나', '1990-01-01', '2', '여', '', '', '', '', '2005-03-03', '2005-03-03', '', '')",
                 "INSERT INTO 보험정보 VALUES ('790001', '1', '7910-00001', '칠구공단', '1', '칠하나', '12345678901', ''), ('790002', '3', '7920001', '칠구구청', '3', '칠서방', '987-654', '1')")
        ' Uses the Excel copy made just before, which gives the first patient's full resident
        ' number.
        Assert.Equal({"인적사항변환이 완료되었습니다.!!!"}, Click(screen.cmdConv5))
        Dim wj = Rows("SELECT wj_xray, wj_chart, wj_suname, " & Decryptsql("wj_jumin", "jumin") & ", wj_birthday, wj_sex, wj_post, wj_bunji, wj_fymd, wj_lymd FROM wj WHERE wj_xray LIKE '79%' ORDER BY wj_xray")
        Assert.Equal(2, wj.Rows.Count)
        ' 1980-05-12 becomes 19800512, and the copied number 800512-1234567 is kept without its
        ' dash.
        Assert.Equal({"790001", "칠하나", "8005121234567", "19800512", "M", "04524", "1번지", "20030201", "20230405"},
                     {"wj_xray", "wj_suname", "jumin", "wj_birthday", "wj_sex", "wj_post", "wj_bunji", "wj_fymd", "wj_lymd"}.Select(Function(c) CStr(wj.Rows(0)(c))))
        ' Not in the Excel copy: birth date and 주민구분.
        Assert.Equal("197511302", wj.Rows(1)("jumin"))
        ' 주소1 and 주소2 are joined with one space.
        Assert.Equal("부산 해운대구 2번지", wj.Rows(1)("wj_bunji"))
        Dim bh = Rows("SELECT bh_chart, bh_chymd, bh_yuhyung, bh_saupkiho, bh_kwange, bh_piboname, bh_jungno, bh_jongbl FROM bh JOIN wj ON bh_chart = wj_chart WHERE wj_xray LIKE '79%' ORDER BY wj_xray")
        ' '7910-00001' loses its dash (791000001), and relation '1' becomes '01'.
        Assert.Equal({wj.Rows(0)("wj_chart"), "20030201", "04", "791000001", "01", "칠하나", "12345678901", ""}, bh.Rows(0).ItemArray.Select(Function(v) CStr(v)))
        ' The certificate number '987-654' loses its dash, and 보호종별 '1' goes into bh_jongbl.
        Assert.Equal({wj.Rows(1)("wj_chart"), "20010715", "05", "7920001", "03", "칠서방", "987654", "1"}, bh.Rows(1).ItemArray.Select(Function(v) CStr(v)))
        Dim pi = Rows("SELECT pi_suname, pi_ymd, pi_relationship, " & Decryptsql("pi_jumin", "jumin") & " FROM piinformation WHERE pi_suname LIKE '칠%' ORDER BY pi_suname")
        ' Both piinformation rows are 본인, and their dates are the first visit dates.
        Assert.Equal({"칠두리|20010715|본인|197511302", "칠하나|20030201|본인|8005121234567"}, pi.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
    End Sub

    ' 처방자료 holds the codes (and the price of a code without 가격 rows), 가격 the dated prices.
    Private Sub Codes(ParamArray statements As String())
        ' Each call writes 처방자료.mdb anew with both tables, then the given statements.
        Mdb("기초자료\처방자료.mdb",
            {"CREATE TABLE 처방자료 ( 처방코드 TEXT, 청구코드 TEXT, 한글명칭 TEXT, 영문명칭 TEXT, 코드구분 TEXT, 급여구분 TEXT, 사용분류 TEXT, 항 TEXT, 목 TEXT, 행위가산 TEXT, " &
             "분류번호 TEXT, 단위 TEXT, 종속처방1 TEXT, 원내처방 TEXT, 용법 TEXT, 성분코드 TEXT, 적용일 TEXT, 재료가 REAL, 행위가 REAL, 일반가 REAL )",
             "CREATE TABLE 가격 ( 처방코드 TEXT, 적용일 TEXT, 청구코드 TEXT, 재료가 REAL, 행위가 REAL, 일반가 REAL, 급여구분 TEXT )"}.Concat(statements).ToArray())
    End Sub

    <Fact>
    Public Sub Fee_codes_go_into_ys_jk_and_yj()
        ' Three codes: 79001 (kind 1, with two dated prices), S7X01 (kind 2, with no 가격 row and a
        ' 행위가 of 500 from 2020-02-01) and zbc79, which gets no ys row.
        Codes("INSERT INTO 처방자료 VALUES ('79001', 'A79001', '칠구정', 'Seven', '1', '', '1', '04', '01', '', '', '정', '', '51', '', '', '', 0, 0, 0), " &
              "('S7X01', '', '칠구처치', '', '2', '', '1', '', '', '', '', '', '', '0', '', '', '2020-02-01', 0, 500, 0), " &
              "('zbc79', '', '묶음', '', '1', '', '1', '', '', '', '', '', '', '', '', '', '', 0, 0, 0)",
              "INSERT INTO 가격 VALUES ('79001', '2019-01-01', 'A79001', 100, 0, 0, '급여'), ('79001', '2021-01-01', '', 120, 0, 150, '삭제')")
        ' Two dated prices of claim code A79001.
        Mdb("기초자료\보상품목.mdb",
            "CREATE TABLE 보상품목 ( 청구코드 TEXT, 적용일 TEXT, 재료가 REAL )",
            "INSERT INTO 보상품목 VALUES ('A79001', '2018-06-01', 90), ('A79001', '2020-06-01', 95)")
        Assert.Equal({"약수가코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv8))
        Dim ys = Rows("SELECT ys_code, ys_hmcode, ys_yakgu, ys_bucode, ys_yewe, ys_etc15 FROM ys WHERE ys_etc15 IN ('79001', 'S7X01', 'zbc79') ORDER BY ys_code")
        ' The numeric code 79001 is padded to eight digits, S7X01 is kept as it is, and ys_etc15
        ' keeps the source code.
        Assert.Equal({"00079001|0410|1|02|52|79001", "S7X01|1570|2|||S7X01"}, ys.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
        Dim jk = Rows("SELECT jk_code, jk_ymd, jk_ycode, jk_bodanga, jk_ildanga, jk_bogasan, jk_bogu, jk_tejang FROM jk WHERE jk_code IN ('00079001', 'S7X01') ORDER BY jk_code, jk_ymd")
        ' 79001 gets one jk row per 가격 row. The first takes 100 as both prices and 90 in
        ' jk_tejang. The second has an empty claim code, so jk_ycode holds the source code; its
        ' prices are 120 and 150, with jk_bogu 5. S7X01 takes 500 from 처방자료 at 20200201.
        Assert.Equal({"00079001|20190101|A79001|100|100|1|0|90", "00079001|20210101|79001|120|150|1|5|0", "S7X01|20200201|S7X01|500|500|2|0|0"},
                     jk.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
        Dim yj = Rows("SELECT ys_code, jk_ymd, jk_bodanga, ys_hcode, ys_mcode FROM yj WHERE ys_code IN ('00079001', 'S7X01') ORDER BY ys_code")
        ' yj shows the newest price of each code: 120 from 20210101 for 00079001.
        Assert.Equal({"00079001|20210101|120|04|10", "S7X01|20200201|500|15|70"}, yj.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
    End Sub

    <Fact>
    Public Sub Bundles_replace_mc_mcc_and_mce()
        ' A code whose claim code A79002 shows up as mce_yscode of the bundle's order line.
        Codes("INSERT INTO 처방자료 (처방코드, 청구코드, 코드구분, 행위가산) VALUES ('79002', 'A79002', '1', '')")
        Mdb("기초자료\참고자료.mdb",
            "CREATE TABLE 묶음처방 ( 코드 TEXT, 내용 TEXT )",
            "CREATE TABLE 묶음처방내용 ( 묶음처방 TEXT, 순번 INTEGER, 증상 TEXT, 병명 TEXT, 처방코드 TEXT, 처방명칭 TEXT, 용량 TEXT, 일수 TEXT, 용법 TEXT )",
            "CREATE TABLE 증상 ( 코드 TEXT, 순번 INTEGER, 처방명칭 TEXT, 내용 TEXT )",
            "INSERT INTO 묶음처방 VALUES ('79A', '칠감기'), ('79B', '내용없음')",
            "INSERT INTO 묶음처방내용 VALUES ('79A', 1, '1', '', '', '기침', '', '', ''), ('79A', 2, '0', '1', 'J069', '급성상기도감염', '', '', ''), " &
            "('79A', 3, '0', '0', '79002', '칠구약', '2', '3', '식후')",
            "INSERT INTO 증상 VALUES ('79S', 1, '두통', '칠두통')")
        TableExist(myCon, "", WSREC.DBDir, "mc", True)
        ' An old mc row that the job must remove.
        My_EXECUTE(myCon, "INSERT INTO mc (mc_code, mc_myung) VALUES ('S7OLD', '이전')", WSREC.DBDir)
        Assert.Equal({"묶음코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv9))
        Dim mc = Rows("SELECT mc_code, mc_hmcode, mc_myung FROM mc WHERE mc_code IN ('S7OLD', '79A', '79B', 'cc79S') ORDER BY mc_code")
        ' The symptom code 79S goes into mc as cc79S, and 79B with no lines produces no row.
        Assert.Equal({"79A|99|칠감기", "cc79S|98|칠두통"}, mc.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
        Dim mcc = Rows("SELECT cc_mccode, cc_gubun, cc_dup, cc_myung FROM mcc WHERE cc_mccode IN ('79A', 'cc79S') ORDER BY cc_mccode")
        Assert.Equal({"79A|A|1|기침", "cc79S|A|1|두통"}, mcc.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
        Dim mce = Rows("SELECT mce_code, mce_index, mce_dup, mce_yscode, mce_ilto, mce_chongto, mce_yongbup FROM mce WHERE mce_code = '79A' ORDER BY mce_dup")
        ' The symptom line goes to mcc, not mce. The diagnosis becomes index B with J069 written
        ' as J06.9, and the order becomes index A with its claim code, dose 2, 3 days and usage.
        Assert.Equal({"79A|B|2|J06.9|||", "79A|A|3|A79002|2|3|식후"}, mce.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
    End Sub

    ' A patient converted before (wj_xray holds the source chart number).
    Private Sub Patient(xray As String, chart As String, name As String)
        ' Values are put into the statement as text, so a name containing a quote would break it.
        TableExist(myCon, "", WSREC.DBDir, "wj", True)
        My_EXECUTE(myCon, "INSERT INTO wj (wj_chart, wj_xray, wj_suname, wj_jumin) VALUES ('" & chart & "', '" & xray & "', '" & name & "', " & Encryptsql("8005121234567") & ")", WSREC.DBDir)
    End Sub

    <Fact>
    Public Sub Vital_signs_of_visits_since_2000_go_into_kc()
        Patient("790001", "79000001", "칠하나")
        Mdb("진료자료\진료색인.mdb",
            "CREATE TABLE 진료색인 ( 챠트번호 TEXT, 수진자명 TEXT, 진료일자 TEXT, 접수시간 TEXT, 접수취소 INTEGER, 조합구분 TEXT, 체온 REAL, 체중 REAL, 혈압1 REAL, 혈압2 REAL )",
            "INSERT INTO 진료색인 VALUES ('790001', '칠하나', '2003-05-06', '09:30', 0, '1', 36.5, 70, 120, 80), ('790001', '칠하나', '1999-12-31', '10:00', 0, '1', 36.6, 0, 0, 0), " &
            "('790001', '칠하나', '2003-05-07', '10:00', 1, '1', 37, 0, 0, 0), ('790001', '칠하나', '2003-05-08', '10:00', 0, '3', 0, 0, 0, 0)")
        Assert.Equal({"기초검사 변환이 완료되었습니다.!!"}, Click(screen.cmdConv10))
        Dim kc = Rows("SELECT kc_chart, kc_yuhyung, kc_ymd, kc_kctime, kc_1, kc_2, kc_3 FROM kc JOIN wj ON kc_chart = wj_chart WHERE wj_xray LIKE '79%'")
        ' 09:30 becomes 0930; kc_1 is the weight 70, kc_2 the temperature 36.5, and kc_3 joins the
        ' two pressures as 120/80.
        Assert.Equal({"79000001|04|20030506|0930|70|36.5|120/80"}, kc.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
    End Sub

    ' The history of patients not in wj is left out, not joined under one new chart.
    <Fact>
    Public Sub Histories_go_into_sjc_only_for_patients_in_wj()
        Patient("790001", "79000001", "칠하나")
        Mdb("진료자료\과거력.mdb", "CREATE TABLE 과거력 ( 챠트번호 TEXT, 순번 INTEGER, 내용 TEXT )",
            "INSERT INTO 과거력 VALUES ('790001', 1, '79 기침'), ('790002', 1, '79 두통'), ('790003', 1, '79 복통')")
        screen.cmdConv11.Enabled = True ' the button is made disabled; its handler still runs the job
        Assert.Equal({"주요증상 변환이 완료되었습니다.!!"}, Click(screen.cmdConv11))
        Dim sjc = Rows("SELECT sjc_chart, sjc_jc FROM sjc WHERE sjc_jc LIKE '79%'")
        Assert.Equal({"79000001|79 기침"}, sjc.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
    End Sub

    ' The visits of 진료색인.mdb (and the 병리검사.mdb that the job opens).
    Private Sub Visits(ParamArray values As String())
        ' Every call writes both files anew, so the visits of one call replace those of an earlier
        ' call.
        Mdb("진료자료\진료색인.mdb",
            "CREATE TABLE 진료색인 ( 챠트번호 TEXT, 수진자명 TEXT, 진료일자 TEXT, 진료시간 TEXT, 접수취소 INTEGER, 조합구분 TEXT, 보호구분 TEXT, 조합기호 TEXT, 증번호 TEXT, " &
            "피보험자 TEXT, 성별 TEXT, 보조필드 TEXT, 챠트초재진 TEXT, 원내환자구분 TEXT, 처방전발행 TEXT )",
            "INSERT INTO 진료색인 VALUES " & String.Join(", ", values))
        Mdb("진료자료\병리검사.mdb")
    End Sub

    ' One month's chart file (diagnoses, orders) and prescription file, yymm as the job names them.
    Private Sub Charts(yymm As String, diagnoses As String, orders As String, Optional prescriptions As String = Nothing)
        ' Columns shared by the chart file's 처방 and the prescription file's 처방; the latter adds
        ' 발행일자 and 연번호 in front.
        Const Order As String = "챠트번호 TEXT, 자동가산 INTEGER, 증상 TEXT, 순번 INTEGER, 처방코드 TEXT, 처방명칭 TEXT, 사용분류 TEXT, 항 TEXT, 청구코드 TEXT, 행위가산 TEXT, " &
                                "코드구분 TEXT, 일수 INTEGER, 일투 TEXT, 횟수 TEXT, 용법 TEXT, 용량 TEXT"
        Mdb("챠트자료\챠트" & yymm & ".mdb",
            "CREATE TABLE 진단명 ( 챠트번호 TEXT, 진단일자 TEXT, 순번 INTEGER, 병명코드 TEXT, 진단과목 TEXT, 특정기호 TEXT, 상병구분 TEXT )",
            "CREATE TABLE 처방 ( 진료일자 TEXT, " & Order & " )",
            "INSERT INTO 진단명 VALUES " & diagnoses,
            "INSERT INTO 처방 VALUES " & orders)
        ' Without prescriptions, "SELECT 1" takes the place of the INSERT, so the file gets its
        ' table and no rows.
        Mdb("챠트자료\처방전" & yymm & ".mdb",
            "CREATE TABLE 처방 ( 발행일자 TEXT, 연번호 TEXT, " & Order & " )",
            If(prescriptions Is Nothing, "SELECT 1", "INSERT INTO 처방 VALUES " & prescriptions))
    End Sub

    ' The fee code 79001 as the 약수가 button leaves it (ys_etc15 holds the source code).
    Private Sub FeeCode()
        TableExist(myCon, "", WSREC.DBDir, "ys", True)
        TableExist(myCon, "", WSREC.DBDir, "jk", True)
        ' A fee code with price 100 from 19900101, as the code job would have written it; ys_etc15
        ' links it back to source code 79001.
        My_EXECUTE(myCon, "INSERT INTO ys (ys_code, ys_hmcode, ys_yakgu, ys_etc15) VALUES ('00079001', '0410', '1', '79001')", WSREC.DBDir)
        My_EXECUTE(myCon, "INSERT INTO jk (jk_code, jk_ymd, jk_ycode, jk_kormyung, jk_bodanga) VALUES ('00079001', '19900101', 'A79001', '칠구정', '100')", WSREC.DBDir)
    End Sub

    ' The 진료자료 tab, its dates set.
    Private Sub Range(first As String, last As String)
        ' The pickers are on the second tab, which is selected first.
        screen.tabConv.SelectedTab = screen.SuperTabItem2
        screen.dtpSymd.Value = CDate(first)
        screen.dtpEymd.Value = CDate(last)
    End Sub

    <Fact>
    Public Sub Treatments_go_into_the_month_tables_and_history()
        Patient("790001", "79000001", "칠하나")
        ' Insurance of kind 04 dated before the visit.
        My_EXECUTE(myCon, "INSERT INTO bh (bh_chart, bh_chymd, bh_yuhyung, bh_saupkiho) VALUES ('79000001', '19970101', '04', '79100001')", WSREC.DBDir)
        FeeCode()
        Visits("('790001', '칠하나', '1997-07-20', '09:30:00', 0, '1', '', '79100001', '12345678901', '칠하나', '남', '1', '2', '0', '1')")
        Charts("9707", "('790001', '1997-07-20', 1, 'J06.9', '1', '', '1')",
               "('1997-07-20', '790001', 0, '1', 1, '', '기침 3일', '', '', '', '', '', 0, '', '', '', ''), " &
               "('1997-07-20', '790001', 0, '0', 2, '79001', '칠구정', '1', '04', 'A79001', '', '1', 3, '2', '3', '식후', '1'), " &
               "('1997-07-20', '790001', 1, '0', 3, '79001', '자동', '1', '04', 'A79001', '', '1', 3, '2', '3', '', '1')",
               "('1997-07-20', '2', '790001', 0, '0', 1, '79001', '칠구정', '1', '', 'A79001', '', '3', 3, '1', '3', '', '1')")
        Range("1997-07-01", "1997-07-31")
        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        Dim jr = Rows("SELECT jr_saup, jr_weibgu, jr_chart, jr_yuhyung, jr_ymd, jr_chojae, jr_time, jr_kwamok FROM jr199707 WHERE jr_chart LIKE '79%'", "jinryo01")
        ' 09:30:00 becomes 0930, and the patient's converted chart 79000001 replaces source chart
        ' 790001.
        Assert.Equal({"01|2|79000001|04|19970720|1|0930|01"}, jr.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
        Assert.Equal(1, Rows("SELECT * FROM jn199707 WHERE jn_chart = '79000001'", "jinryo01").Rows.Count)
        Dim js = Rows("SELECT js_dup, js_skcode, js_kwamok FROM js199707 WHERE js_chart = '79000001'", "jinryo01")
        ' The diagnosis J06.9 is stored without its dot.
        Assert.Equal({"1|J069|01"}, js.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
        Dim jc = Rows("SELECT jc_chgubun, jc_chamgo FROM jc199707 WHERE jc_chart = '79000001'", "jinryo01")
        Assert.Equal({"3|기침 3일"}, jc.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
        Dim jy = Rows("SELECT jy_dup, jy_yscode, jy_hcode, jy_mcode, jy_danga, jy_ilto, jy_chongto, jy_kumak FROM jy199707 WHERE jy_chart = '79000001' ORDER BY jy_dup", "jinryo01")
        ' jy_kumak equals price times jy_ilto times jy_chongto: 100 × 1 × 3 = 300 and 100 × 2 × 3
        ' = 600.
        Assert.Equal({"1|00079001|04|10|100|1|3|300", "2|00079001|04|10|100|2|3|600"},
                     jy.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
        Dim kb = Rows("SELECT kb_gyobu, kb_gigan, kb_chongto FROM kb199707 WHERE kb_chart = '79000001'", "jinryo01")
        ' The prescription's 연번호 '2' becomes kb_gyobu, with 3 days and a total of 3.
        Assert.Equal({"2|3|3"}, kb.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
        Assert.True(Rows("SELECT * FROM dd WHERE dd_chart = '79000001'").Rows.Count > 0, "no history rows")
        Assert.Equal(100, main.barMain.Value)
    End Sub

    ' An order and a prescription with no 일수 (Null) give 0 days; the visit is still converted.
    <Fact>
    Public Sub Orders_with_no_일수_take_0_days()
        Patient("790001", "79000001", "칠하나")
        FeeCode()
        Visits("('790001', '칠하나', '1997-07-20', '09:30:00', 0, '1', '', '79100001', '12345678901', '칠하나', '남', '1', '2', '0', '1')")
        Charts("9707", "('790001', '1997-07-20', 1, 'J06.9', '1', '', '1')",
               "('1997-07-20', '790001', 0, '0', 1, '79001', '칠구정', '1', '04', 'A79001', '', '1', NULL, '2', '3', '', '1')",
               "('1997-07-20', '2', '790001', 0, '0', 1, '79001', '칠구정', '1', '', 'A79001', '', '3', NULL, '1', '3', '', '1')")
        Range("1997-07-01", "1997-07-31")
        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        Dim jy = Rows("SELECT jy_dup, jy_chongto, jy_kumak FROM jy199707 WHERE jy_chart = '79000001' ORDER BY jy_dup", "jinryo01")
        ' With 0 days, both jy_chongto and jy_kumak are 0, and the rows are still written.
        Assert.Equal({"1|0|0", "2|0|0"}, jy.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
    End Sub

    ' An order of a usage group not listed (30) with a blank 행위가산 is left out; the visit's other
    ' lines are still converted.
    <Fact>
    Public Sub An_unlisted_usage_group_with_a_blank_행위가산_leaves_the_other_orders()
        Patient("790001", "79000001", "칠하나")
        FeeCode()
        Visits("('790001', '칠하나', '1997-07-20', '09:30:00', 0, '1', '', '79100001', '12345678901', '칠하나', '남', '1', '2', '0', '0')")
        Charts("9707", "('790001', '1997-07-20', 1, 'J06.9', '1', '', '1')",
               "('1997-07-20', '790001', 0, '0', 1, 'S7X', '기타', '30', '04', 'S7X', '', '1', 1, '1', '1', '', '1'), " &
               "('1997-07-20', '790001', 0, '0', 2, '79001', '칠구정', '1', '04', 'A79001', '', '1', 3, '2', '3', '식후', '1')")
        Range("1997-07-01", "1997-07-31")
        Click(screen.cmdJinryoConv)
        Dim jy = Rows("SELECT jy_dup, jy_yscode FROM jy199707 WHERE jy_chart = '79000001' ORDER BY jy_dup", "jinryo01")
        ' Only the drug is left, and it is numbered dup 1 although its 순번 is 2.
        Assert.Equal({"1|00079001"}, jy.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
    End Sub

    ' A visit of a patient not converted yet gets the chart after the highest one and keeps its 수진자명
    ' (a converted patient's name comes from wj_suname, quotes made backquotes), apostrophe and all, in jr and jn.
    <Fact>
    Public Sub A_patient_name_with_an_apostrophe_keeps_its_visit_row()
        ' The highest chart in wj is 79999998, so the new patient gets 79999999.
        Patient("790009", "79999998", "칠")
        Visits("('790002', '칠''하나', '1997-07-20', '09:30:00', 0, '1', '', '79100001', '12345678901', '칠하나', '남', '1', '2', '0', '0')")
        ' The chart files hold only rows of chart 'x', so the visit gets no orders or diagnoses.
        Charts("9707", "('x', '', 0, '', '', '', '')", "('', 'x', 0, '', 0, '', '', '', '', '', '', '', 0, '', '', '', '')")
        Range("1997-07-01", "1997-07-31")
        Click(screen.cmdJinryoConv)
        Dim jr = Rows("SELECT jr_chart, jr_ymd, jr_suname FROM jr199707 WHERE jr_chart LIKE '79%'", "jinryo01")
        Assert.Equal({"79999999|19970720|칠'하나"}, jr.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
        ' The SQL doubles the apostrophe to match the name 칠'하나.
        Assert.Equal(1, Rows("SELECT * FROM jn199707 WHERE jn_chart = '79999999' AND jn_suname = '칠''하나'", "jinryo01").Rows.Count)
    End Sub

    ' Rules the jobs rest on.

    <Fact>
    Public Sub Treatments_outside_the_date_range_are_left_out()
        Patient("790001", "79000001", "칠하나")
        ' Visits of the same patient that differ only in the date.
        Dim visit = Function(ymd As String) "('790001', '칠하나', '" & ymd & "', '10:00', 0, '1', '', '', '', '', '여', '', '', '', '0')"
        Visits(visit("1997-07-10"), visit("1997-07-20"), visit("1997-08-05"), visit("1997-08-20"))
        For Each yymm As String In {"9707", "9708"}
            ' Both months get chart files, so that only the range decides which visits stay.
            Charts(yymm, "('x', '', 0, '', '', '', '')", "('', 'x', 0, '', 0, '', '', '', '', '', '', '', 0, '', '', '', '')")
        Next
        ' The range crosses a month boundary: 1997-07-20 and 1997-08-05 fall inside it, 1997-07-10
        ' and 1997-08-20 outside.
        Range("1997-07-15", "1997-08-10")
        Click(screen.cmdJinryoConv)
        Dim converted = Rows("SELECT jr_ymd FROM jr199707 WHERE jr_chart = '79000001' UNION ALL SELECT jr_ymd FROM jr199708 WHERE jr_chart = '79000001' ORDER BY 1", "jinryo01")
        Assert.Equal({"19970720", "19970805"}, converted.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
    End Sub

    <Fact>
    Public Sub A_start_date_after_the_end_date_is_refused()
        ' Start and end are swapped on purpose.
        Range("1997-08-01", "1997-07-01")
        Assert.Equal({"시작일자가 종료일자 보다 큽니다.!!"}, Click(screen.cmdJinryoConv))
    End Sub

    <Fact>
    Public Sub Empty_sources_say_so()
        ' 관리설정 has no rows, and 검사기관설정 has only a rank with an empty code.
        Mdb("환경\공용환경.mdb",
            "CREATE TABLE 관리설정 ( 아이디 TEXT, 성명 TEXT, 근무시작 TEXT, 면허번호 TEXT, 진료과목 TEXT, 면허종별 TEXT, 인증번호 TEXT )",
            "CREATE TABLE 검사기관설정 ( 위탁순위 TEXT, 위탁기관 TEXT )",
            "INSERT INTO 검사기관설정 VALUES ('1', '')")
        ' The only code is one that begins with "zbc", which the fee code job leaves out.
        Codes("INSERT INTO 처방자료 (처방코드) VALUES ('zbc79')")
        Mdb("기초자료\보상품목.mdb", "CREATE TABLE 보상품목 ( 청구코드 TEXT, 적용일 TEXT, 재료가 REAL )")
        Assert.Equal({"의사정보 자료가 없습니다.!!"}, Click(screen.cmdConv2))
        Assert.Equal({"위탁검사 요양기관이 없습니다.!!"}, Click(screen.cmdConv7))
        Assert.Equal({"변환할 약수가가 없습니다.!!" & vbCrLf & "기초자료 복사작업을 수행하세요.!!"}, Click(screen.cmdConv8))
        ' The tabs are enabled again after each of these jobs ends.
        Assert.True(screen.tabConv.Enabled)
    End Sub

    <Fact>
    Public Sub A_missing_Excel_file_is_named()
        screen.txtExcel.Text = Path.Combine(dataDir, "none.xlsx")
        Dim shown = Click(screen.cmdConv4)
        ' The message begins with the full path typed into txtExcel.
        Assert.Equal({screen.txtExcel.Text & "이(가) 없습니다.!!"}, shown)
    End Sub

End Class
