' Screen 6 (frmOtherType6, 동의보감): its jobs run from the screen's buttons on a source that the
' tests make in BogamDB and BogamSum (SQL Server databases, served by the TDS stand-in from the
' MariaDB databases of the same names), and write into the target database milavia.
' Values of this part start with 6906; only those rows are removed afterwards.
Public Class Screen6Tests
    Implements IDisposable

    ''' <summary>
    ''' The source tables are emptied before each test and dropped after it. Each test inserts only
    ''' its own rows, so no row survives from one test to the next.
    ''' </summary>
    Private ReadOnly sourceTables As String() = {"bogamdb.hospital", "bogamdb.insuasso", "bogamdb.insucomp", "bogamdb.custmast", "bogamdb.custsub", "bogamsum.patreturn"}
    ' The setup keys that the hospital job writes (and the patient job reads).
    Private Const SetupKeys As String = "(su_kwamok = '00' AND su_no IN ('003', '111', '171')) OR (su_kwamok = '01' AND su_no IN ('001', '003', '005', '006', '007', '008', '009', '011', '012', '013', '014', '015', '016', '024', '026', '031', '032', '043'))"
    ''' <summary>
    ''' Copy of the setup rows under SetupKeys as they were before the test, written back in
    ''' Dispose.
    ''' </summary>
    Private setupSaved As DataTable

    ''' <summary>
    ''' No class fixture is used: each test's instance connects, creates the source databases and
    ''' tables if they are missing, and empties them. The target tables are made sure to exist
    ''' first, so that Dispose's deletes and the setup snapshot never hit a missing table.
    ''' </summary>
    Public Sub New()
        Connect()
        ComNameSeek()
        Run("CREATE DATABASE IF NOT EXISTS BogamDB", "CREATE DATABASE IF NOT EXISTS BogamSum",
            "CREATE TABLE IF NOT EXISTS BogamDB.hospital (hsp_hospno VARCHAR(10), hsp_corpname VARCHAR(40), hsp_name VARCHAR(40), hsp_corpno VARCHAR(12), hsp_tel VARCHAR(20), hsp_fax VARCHAR(20), hsp_drname VARCHAR(20), hsp_post VARCHAR(7), hsp_addr VARCHAR(80), hsp_licenseno VARCHAR(10))",
            "CREATE TABLE IF NOT EXISTS BogamDB.insuasso (ia_code VARCHAR(11), ia_name VARCHAR(40), ia_part CHAR(1))",
            "CREATE TABLE IF NOT EXISTS BogamDB.insucomp (inc_code INT, inc_name VARCHAR(40), inc_edicode VARCHAR(10))",
            "CREATE TABLE IF NOT EXISTS BogamDB.custmast (cm_custid INT, cm_chartid VARCHAR(10), cm_custname VARCHAR(20), cm_lifeno VARCHAR(13), cm_ddd VARCHAR(4), cm_tel VARCHAR(10), cm_hp VARCHAR(13), cm_firstdate VARCHAR(8), cm_lastdate VARCHAR(8), cm_insuasso VARCHAR(11), cm_insuname VARCHAR(20), cm_insulifeno VARCHAR(14), cm_insure VARCHAR(2), cm_insukind VARCHAR(2), cm_insuid VARCHAR(20), cm_relate VARCHAR(2), cm_welfare VARCHAR(8))",
            "CREATE TABLE IF NOT EXISTS BogamDB.custsub (cs_custid INT, cs_addr VARCHAR(80), cs_email VARCHAR(40), cs_memo VARCHAR(80), cs_accno VARCHAR(20), cs_suretyno VARCHAR(20))",
            "CREATE TABLE IF NOT EXISTS BogamSum.PatReturn (plk_chartid VARCHAR(10), plk_lifeno VARCHAR(13))")
        ' Earlier runs may have left rows, because Dispose drops the tables only after a test
        ' finishes.
        For Each t As String In sourceTables
            Run("DELETE FROM " & t)
        Next
        ' These are the target tables the jobs write and Dispose cleans; each must exist before
        ' the snapshot and the deletes.
        For Each t As String In {"setup", "jh", "wj", "bh", "piinformation"}
            TableExist(myCon, "", WSREC.DBDir, t, True)
        Next
        ' Taken before any job runs, so Dispose can restore what the hospital job overwrites.
        setupSaved = My_SELECT(myCon, "SELECT * FROM setup WHERE " & SetupKeys, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' The source tables are dropped; the next constructor recreates them with CREATE TABLE IF NOT
    ''' EXISTS. In the target, only rows whose key starts with 6906 are deleted, so rows of other
    ''' parts stay.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each t As String In sourceTables
            Run("DROP TABLE IF EXISTS " & t)
        Next
        ' piinformation has no plain chart column here, so its rows are found by the decrypted
        ' resident number.
        Run("DELETE FROM milavia.jh WHERE jh_saupkiho LIKE '6906%'",
            "DELETE FROM milavia.wj WHERE wj_chart LIKE '6906%'",
            "DELETE FROM milavia.bh WHERE bh_chart LIKE '6906%'",
            "DELETE FROM milavia.piinformation WHERE " & Decryptsql("pi_jumin") & " LIKE '6906%'")
        ' The setup keys get their former values back.
        Run("DELETE FROM milavia.setup WHERE " & SetupKeys)
        ' All rows under SetupKeys were deleted just before, so keys that did not exist before the
        ' test stay absent. For example, a '01'/'001' key first written by the test is removed and
        ' not added back.
        For Each r As DataRow In setupSaved.Rows
            Using cmd As New MySqlCommand("INSERT INTO milavia.setup (su_kwamok, su_no, su_value, su_image) VALUES (@k, @n, @v, @i)", myCon)
                cmd.Parameters.AddWithValue("@k", r("su_kwamok"))
                cmd.Parameters.AddWithValue("@n", r("su_no"))
                cmd.Parameters.AddWithValue("@v", r("su_value"))
                cmd.Parameters.AddWithValue("@i", r("su_image"))
                cmd.ExecuteNonQuery()
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Runs each statement in order, straight on myCon without naming a database, so every table in
    ''' these statements carries its database name. The first failing statement throws and the rest
    ''' are not run.
    ''' </summary>
    Private Sub Run(ParamArray sqls As String())
        For Each sql As String In sqls
            Call New MySqlCommand(sql, myCon).ExecuteNonQuery()
        Next
    End Sub

    ''' <summary>
    ''' Reads from WSREC.DBDir, the target the jobs write to. Each value is turned into text with
    ''' &amp; before the values are joined with "|".
    ''' </summary>
    Private Function Rows(sql As String) As String()
        Return My_SELECT(myCon, sql, WSREC.DBDir).Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) v & ""))).ToArray()
    End Function

    ' Opens the screen as the main window's subFormLoad does, in the shown main window.
    Private Function Open(main As frmOtherConversion) As frmOtherType6
        ' The main window is shown before the screen is placed in it, as in the other screens'
        ' tests.
        main.Show()
        Dim screen As New frmOtherType6
        OpenInMainWindow(main, screen)
        Return screen
    End Function

    <Fact>
    Public Sub Hospital_info_writes_the_setup_keys_of_the_chosen_institution_type()
        ' One hospital row; the checks below find its number, names, phone, fax, post code,
        ' address, owner and licence number under the setup keys.
        Run("INSERT INTO BogamDB.hospital VALUES ('69060001', '육공재단', '육공한방병원', '6906000001', '02-690-6000', '02-690-6001', '김원장', '06906', '서울시 육공로 6', '6906')")
        ' The forms are disposed before Reopen, and the rows are read only after it.
        Using main As New frmOtherConversion
            Dim screen = Open(main)
            screen.optHanbang.Checked = True
            ' The hanbang kind is chosen before the click, which is what gives 00|003 "Y,Y,Y" and
            ' 01|013 "병원" below.
            Assert.Equal({"병원정보 변환이 완료되었습니다.!!"}, Answer(Sub() screen.cmdConv1.PerformClick()))
        End Using
        Reopen()
        Assert.Equal({"00|003|Y,Y,Y", "00|111|", "00|171|Y",
                      "01|001|69060001", "01|003|육공재단", "01|005|육공재단", "01|006|육공한방병원", "01|007|6906000001", "01|008|02-690-6000",
                      "01|009|02-690-6001", "01|011|06906", "01|012|서울시 육공로 6", "01|013|병원", "01|014|2", "01|015|김원장", "01|016|6906",
                      "01|024|김원장", "01|026|", "01|031|M", "01|032|Y", "01|043|Y"},
                     Rows("SELECT su_kwamok, su_no, su_value FROM setup WHERE " & SetupKeys & " ORDER BY su_kwamok, su_no"))
    End Sub

    <Fact>
    Public Sub Insurer_codes_merge_associations_and_companies_into_jh()
        ' Part 1 with eight characters becomes 04, and part 6 with seven characters becomes 05.
        ' The part 6 code of six characters and the part 9 code produce no row, and the company
        ' gets 07.
        Run("INSERT INTO BogamDB.insuasso VALUES ('69060011', '육공조합', '1'), ('6906012', '육공보호', '6'), ('690613', '짧은보호', '6'), ('69060014', '기타조합', '9')",
            "INSERT INTO BogamDB.insucomp VALUES (69060015, '육공보험', 'E6906')")
        Using main As New frmOtherConversion
            Dim screen = Open(main)
            ' The message of this job names no subject, unlike the others.
            Assert.Equal({"변환이 완료되었습니다.!!"}, Answer(Sub() screen.cmdConv4.PerformClick()))
            Assert.Equal(100, main.barSub.Value)
            ' The tabs are enabled again when the job ends.
            Assert.True(screen.tabConv.Enabled)
        End Using
        Reopen()
        ' Part 1 is 04, part 6 is 05 with seven-character codes only, other parts are left out; companies are 07.
        Assert.Equal({"69060011|육공조합|04", "69060015|육공보험|07", "6906012|육공보호|05"},
                     Rows("SELECT jh_saupkiho, jh_saupmyung, jh_yuhyung FROM jh WHERE jh_saupkiho LIKE '6906%' ORDER BY jh_saupkiho"))
    End Sub

    <Fact>
    Public Sub Patients_become_wj_bh_and_piinformation_rows()
        ' Setup 01|001 and 01|005 are set by upsert, because the patient job reads them; they come
        ' back as pi_yoyangkiho and pi_hospital below.
        Run("INSERT INTO milavia.setup (su_kwamok, su_no, su_value) VALUES ('01', '001', '69069999'), ('01', '005', '육공병원') ON DUPLICATE KEY UPDATE su_value = VALUES(su_value)",
            "INSERT INTO BogamDB.custmast VALUES " &
            "(1, '69060021', '김육공', '6906011', '02', '6906021', '010-6906-0021', '20150307', '20240105', '69060011', '', '', '1', '', '12345', '0', ''), " &
            "(2, '69060022', '이육공', '6906022123456', '', '', '', '0', '0', '6906012', '박보호', '720101-1234567', '2', '', '0', '5', '20240101'), " &
            "(3, 'X69', '문자차트', '6906031', '', '', '', '', '', '', '', '', '4', '', '', '', '')",
            "INSERT INTO BogamDB.custsub VALUES (1, '서울시 육공로 21', 'kim@6906', '메모 21', '', ''), (3, '', '', '', '', '')",
            "INSERT INTO BogamSum.PatReturn VALUES ('69060021', '6906011234567')")
        ' The custmast rows cover a full patient, a patient with dates of '0', insurance type 2
        ' and relation 5, and a chart 'X69' that is not a number.
        Using main As New frmOtherConversion
            Dim screen = Open(main)
            Assert.Equal({"인적사항변환이 완료되었습니다.!!!"}, Answer(Sub() screen.cmdConv11.PerformClick()))
            ' The label keeps the text of the last patient written, the second of three; the
            ' third, with a non-numeric chart, is skipped without updating it.
            Assert.Equal("인적사항변환(2/3) => 차트번호:69060022  수진자명:이육공", main.lblInfoSub.Text)
            Assert.Equal(100, main.barSub.Value)
        End Using
        ' The second patient has no PatReturn row: only the first seven characters of its 13-digit
        ' number are kept, followed by six zeros.
        Reopen()
        ' The full resident number comes from BogamSum.PatReturn when its first seven characters agree;
        ' a chart that is not a number is skipped; a first date of 0 falls back to 19950101.
        Assert.Equal({"69060021|김육공|6906011234567|026906021|서울시 육공로 21|20150307|20240105|69060021|메모 21|kim@6906|010-6906-0021|85",
                      "69060022|이육공|6906022000000|||19950101|19950101|69060022||||85"},
                     Rows("SELECT wj_chart, wj_suname, " & Decryptsql("wj_jumin") & ", wj_tel, wj_juso, wj_fymd, wj_lymd, wj_xray, wj_chamgo, wj_memo, wj_hptel, wj_kwamok FROM wj WHERE wj_chart LIKE '6906%' ORDER BY wj_chart"))
        ' Type 1 is 04 and 2 is 05 (its id 0 left blank); relation 5 is 3, and a name equal to the patient's is 1.
        Assert.Equal({"69060021|20150307|04|69060011|1|김육공||12345|",
                      "69060022|19950101|05|6906012|3|박보호|7201011234567||20240101"},
                     Rows("SELECT bh_chart, bh_chymd, bh_yuhyung, bh_saupkiho, bh_kwange, bh_piboname, " & Decryptsql("bh_pibojumin") & ", bh_jungno, bh_okymd FROM bh JOIN wj ON wj_auto = bh_wjauto WHERE bh_chart LIKE '6906%' ORDER BY bh_chart"))
        ' Both piinformation rows carry the institution number and name planted into setup at the
        ' start of the test, with relationship 본인.
        Assert.Equal({"01|69069999|6906011234567|20150307|김육공|본인|육공병원", "01|69069999|6906022000000|19950101|이육공|본인|육공병원"},
                     Rows("SELECT pi_saup, pi_yoyangkiho, " & Decryptsql("pi_jumin") & ", pi_ymd, pi_suname, pi_relationship, pi_hospital FROM piinformation WHERE " & Decryptsql("pi_jumin") & " LIKE '6906%' ORDER BY pi_suname"))
    End Sub

    <Fact>
    Public Sub Converting_patients_again_replaces_their_rows_by_key()
        ' A minimal patient: chart, name, short resident number, first date and insurance type 1.
        Run("INSERT INTO BogamDB.custmast (cm_custid, cm_chartid, cm_custname, cm_lifeno, cm_firstdate, cm_insure) VALUES (1, '69060031', '최육공', '6906031', '20200101', '1')")
        Using main As New frmOtherConversion
            Dim screen = Open(main)
            ' The same job runs twice on the same screen, and the source name changes in between.
            Answer(Sub() screen.cmdConv11.PerformClick())
            Run("UPDATE BogamDB.custmast SET cm_custname = '최육공2'")
            Answer(Sub() screen.cmdConv11.PerformClick())
        End Using
        Reopen()
        ' Still one wj row, now with the second name, so the second run replaced the row of the
        ' same chart instead of adding one.
        Assert.Equal({"69060031|최육공2|1"}, Rows("SELECT wj_chart, wj_suname, COUNT(*) FROM wj WHERE wj_chart LIKE '6906%' GROUP BY wj_chart, wj_suname"))
        Assert.Equal({"69060031|1"}, Rows("SELECT bh_chart, COUNT(*) FROM bh WHERE bh_chart LIKE '6906%' GROUP BY bh_chart"))
    End Sub

    <Fact>
    Public Sub A_source_that_cannot_be_opened_stops_before_any_job()
        ' A source row exists, so an empty jh below can only come from the failed connection.
        Run("INSERT INTO BogamDB.insuasso VALUES ('69060041', '육공조합', '1')")
        Using main As New frmOtherConversion
            Dim screen = Open(main)
            ' No database of this name exists.
            screen.txtDatabase.Text = "BogamDB6906none"
            Assert.Equal({"데이터베이스연결을 확인하세요.!!"}, Answer(Sub() screen.cmdConv4.PerformClick()))
            Assert.True(screen.tabConv.Enabled)
        End Using
        Reopen()
        Assert.Empty(Rows("SELECT jh_saupkiho FROM jh WHERE jh_saupkiho LIKE '6906%'"))
    End Sub

    <Fact>
    Public Sub An_empty_source_is_reported_and_writes_nothing()
        ' The constructor left every source table empty, so each job reports that it has no data.
        Using main As New frmOtherConversion
            Dim screen = Open(main)
            Assert.Equal({"사업장기호 자료가 없습니다.!!"}, Answer(Sub() screen.cmdConv4.PerformClick()))
            Assert.Equal({"변환할 인적사항이 없습니다.!!"}, Answer(Sub() screen.cmdConv11.PerformClick()))
            Assert.True(screen.tabConv.Enabled)
        End Using
        Reopen()
        Assert.Empty(Rows("SELECT jh_saupkiho FROM jh WHERE jh_saupkiho LIKE '6906%'"))
        Assert.Empty(Rows("SELECT wj_chart FROM wj WHERE wj_chart LIKE '6906%'"))
    End Sub

End Class
