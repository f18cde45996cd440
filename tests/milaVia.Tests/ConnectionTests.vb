' clsConnection.TableCreate on MariaDB: the conversions create their tables through it (the library makes
' the class by its ProgId, as these tests do). Every table is made in the database conn_test, which the
' fixture creates and drops.
Public Class ConnectionDb
    Implements IDisposable

    ''' <summary>
    ''' Every table of these tests is made here, kept apart from the main database WSREC.DBDir.
    ''' </summary>
    Public Const Db As String = "conn_test"
    Public ReadOnly Cls As Object

    Public Sub New()
        Connect()
        ' Dropped first so tables left by an earlier run that stopped before Dispose do not count,
        ' then made again empty.
        My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & Db, WSREC.DBDir)
        My_EXECUTE(myCon, "CREATE DATABASE " & Db, WSREC.DBDir)
        ' Made through its ProgId by CreateObject, as the library does, so every call on Cls is
        ' late-bound.
        Cls = CreateObject("clsConnection_NET.clsConnection")
    End Sub

    Public Sub Create(area As String, name As String)
        ' The database argument is always conn_test, whichever database myCon is on.
        Cls.TableCreate(WSREC, myCon, Db, name, area)
    End Sub

    ''' <summary>The table's columns and their types; empty when the table does not exist.</summary>
    Public Function Columns(table As String) As Dictionary(Of String, String)
        ' COLUMN_TYPE is the full type text, such as "varchar(48)" or "double", which the tests
        ' compare as is; a missing table simply gives no rows.
        Dim dt = My_SELECT(myCon, "SELECT COLUMN_NAME, COLUMN_TYPE FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = '" & Db & "' AND TABLE_NAME = '" & table & "'", Db)
        Return dt.Rows.Cast(Of DataRow).ToDictionary(Function(r) CStr(r(0)), Function(r) CStr(r(1)))
    End Function

    Public Function TableCount() As Integer
        ' Counts every table in conn_test; the unknown-name test compares it before and after a
        ' call.
        Return CInt(My_SELECT(myCon, "SELECT COUNT(*) FROM information_schema.TABLES WHERE TABLE_SCHEMA = '" & Db & "'", Db).Rows(0)(0))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit creates this fixture once for ConnectionTests and disposes it after the class's
        ' last test, so tables made by one test stay in conn_test for the tests that follow.
        My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & Db, WSREC.DBDir)
    End Sub

End Class

Public Class ConnectionTests
    Implements IClassFixture(Of ConnectionDb)

    ''' <summary>
    ''' All tests share one conn_test, so a table made by one test is still there for the next;
    ''' tests that need an older layout drop the table first.
    ''' </summary>
    Private ReadOnly db As ConnectionDb

    Public Sub New(fixture As ConnectionDb)
        db = fixture
    End Sub

    ' One table layout from each piece of clsConnection (blank area: routed by the whole name).
    <Theory>
    <InlineData("clsConnection.F0805ToH0603Tables.vb", "", "f0805")>
    <InlineData("clsConnection.HanbangCodeTables.vb", "", "hys")>
    <InlineData("clsConnection.HanbangBundleAndPacsTables.vb", "", "hmc")>
    <InlineData("clsConnection.EmergencyAndPrescriptionTables.vb", "", "emsaup")>
    <InlineData("clsConnection.ConsultAndMiscTables.vb", "", "computer")>
    <InlineData("clsConnection.GcjAndAuthTables.vb", "", "dp")>
    <InlineData("clsConnection.SugaAndYakgaTables.vb", "", "ys")>
    <InlineData("clsConnection.DoctorAndMemberTables.vb", "", "doctor")>
    <InlineData("clsConnection.BundleAndDiseaseCodeTables.vb", "", "groupbase")>
    <InlineData("clsConnection.PatientAndInsuranceTables.vb", "", "wj")>
    <InlineData("clsConnection.AdmissionTables.vb", "", "it")>
    <InlineData("clsConnection.AdmissionLogTables.vb", "", "itlog")>
    <InlineData("clsConnection.SunapTables.vb", "", "snjip")>
    <InlineData("clsConnection.StCreate.vb", "sunap", "st202401")>
    <InlineData("clsConnection.CashReceiptAndCheckupTables.vb", "", "cash")>
    <InlineData("clsConnection.AutoReceptionAndSilsonTables.vb", "", "ma")>
    <InlineData("clsConnection.MedicalCertificateTables.vb", "", "jang")>
    <InlineData("clsConnection.ChOrderTables.vb", "", "bang")>
    <InlineData("clsConnection.LabAndVisitTables.vb", "", "gd01")>
    <InlineData("clsConnection.ReservationAndCheckupTables.vb", "", "kc")>
    <InlineData("clsConnection.WardRoomAndGumsaekTables.vb", "", "bs")>
    <InlineData("clsConnection.GumsaekAndObjectionTables.vb", "", "op")>
    <InlineData("clsConnection.F0102ToF0208Tables.vb", "", "f0102")>
    <InlineData("clsConnection.F0209ToF0405Tables.vb", "", "f0209")>
    <InlineData("clsConnection.F0406ToF0505Tables.vb", "", "f0406")>
    <InlineData("clsConnection.F0506ToF0611Tables.vb", "", "f0601")>
    <InlineData("clsConnection.F0612ToF0804Tables.vb", "", "f0612")>
    <InlineData("clsConnection.H0701ToC1002AndJegoTables.vb", "", "ca")>
    <InlineData("clsConnection.HistoryAndJnJrJcTables.vb", "jego", "kj202401")>
    <InlineData("clsConnection.JinryoJsJyTables.vb", "jinryo", "jy202401")>
    <InlineData("clsConnection.JinryoJiKbSyTables.vb", "jinryo", "ji202401")>
    <InlineData("clsConnection.HSyAndLabEquipmentTables.vb", "", "setup")>
    <InlineData("clsConnection.BloodAndExamTables.vb", "", "rrbo")>
    <InlineData("clsConnection.NursingListAndWorklistTables.vb", "", "pnelist")>
    <InlineData("clsConnection.PaySubmitAndProgressNoteTables.vb", "", "cc")>
    <InlineData("clsConnection.NursingTprAndPlanTables.vb", "", "ntp")>
    <InlineData("clsConnection.NursingHistoryAndSsTables.vb", "", "ss")>
    <InlineData("clsConnection.KardexMdAndMessageTables.vb", "", "nmessage2")>
    <InlineData("clsConnection.LtcDRGAndBatchCodeTables.vb", "", "ltcdrglist")>
    <InlineData("clsConnection.BesikListAndDurTables.vb", "", "nmsgdis")>
    <InlineData("clsConnection.EmrAttrAndItemTables.vb", "", "medindate")>
    <InlineData("clsConnection.InjectionRoomAndDocTables.vb", "", "vkdlist")>
    <InlineData("clsConnection.CheckupSmsAndDocTables.vb", "", "hniplist")>
    <InlineData("clsConnection.DurListAndLoginTables.vb", "", "piinformation")>
    <InlineData("clsConnection.PtProgressIOSheetAndDrgTables.vb", "", "counsel")>
    <InlineData("clsConnection.OutLabAndN0101ToN1102Tables.vb", "", "outlablist")>
    <InlineData("clsConnection.EmrCertAndSilverTables.vb", "", "progset")>
    <InlineData("clsConnection.PhamAndSnBatchTables.vb", "", "patientgroup")>
    <InlineData("clsConnection.SnBatchListAndBaseTables.vb", "", "snbaseinfo")>
    <InlineData("clsConnection.SasanAndLaInterfaceTables.vb", "", "dementiaresultlist")>
    <InlineData("clsConnection.ElectronicCertificateTables.vb", "", "nedisorder")>
    <InlineData("clsConnection.EmrListAndLabInfTables.vb", "", "lastnumber")>
    <InlineData("clsConnection.NimsHcsAndSmartCheckTables.vb", "", "hielist")>
    <InlineData("clsConnection.DbHelpersAndZettaPacsTables.vb", "dur", "durmedi01")>
    <InlineData("clsConnection.HCheopTables.vb", "", "hcheop")>
    <InlineData("clsConnection.NursingRecordTables.vb", "", "nslogs")>
    <InlineData("clsConnection.HJyAndAddOrderTables.vb", "", "addorder")>
    <InlineData("clsConnection.EmrFormAndCardTables.vb", "", "mrform")>
    <InlineData("clsConnection.PsyTherapyAndHJegoTables.vb", "", "psygrouptherapy")>
    <InlineData("clsConnection.I010ToI040AndAdlTables.vb", "", "adllist")>
    <InlineData("clsConnection.InstrOrderAndDrugInTables.vb", "", "drugin")>
    <InlineData("clsConnection.NMessage4InAndMiscTables.vb", "", "ascontract")>
    Public Sub TableCreate_builds_the_table(piece As String, area As String, name As String)
        ' piece only names the clsConnection source in the failure message; a table counts as
        ' created when information_schema lists at least one of its columns.
        db.Create(area, name)
        Assert.True(db.Columns(name).Count > 0, name & " (" & piece & ") was not created")
    End Sub

    ' A data area routes by prefix; the area is trimmed and compared without case, the name is lowered.
    <Theory>
    <InlineData("jinryo", "JR202402", "jr202402", "jr_auto", True)>
    <InlineData(" Chung ", "cjn202402", "cjn202402", "jn_jumin", True)>
    <InlineData("sunap", "snlog202402", "snlog202402", "sn_gubun", True)>
    <InlineData("sunap", "sn202402", "sn202402", "sn_gubun", False)>
    <InlineData("hjinryo", "jy202402", "jy202402", "jy_basis", True)>
    <InlineData("jinryo", "jy202403", "jy202403", "jy_basis", False)>
    <InlineData("history", "any202402", "any202402", "dd_code", True)>
    <InlineData("hsupport", "hch202402", "hch202402", "ch_yscode", True)>
    <InlineData("pham", "phamsub202402", "phamsub202402", "pl_phamauto", True)>
    Public Sub TableCreate_routes_by_area_and_prefix(area As String, name As String, table As String, column As String, has As Boolean)
        ' name is what is passed and table is what should appear: JR202402 is lowered to jr202402,
        ' and " Chung " still finds its area after trimming.
        db.Create(area, name)
        Dim cols = db.Columns(table)
        Assert.True(cols.Count > 0, table & " was not created")
        ' The False rows show layouts that differ by prefix: under sunap, sn202402 lacks the
        ' sn_gubun that snlog202402 has, and under jinryo, jy202403 lacks the jy_basis that
        ' hjinryo gives.
        Assert.Equal(has, cols.ContainsKey(column))
    End Sub

    <Theory>
    <InlineData("", "nosuchtable")>
    <InlineData("nosucharea", "jr202404")>
    <InlineData("jinryo", "zz202404")>
    <InlineData("ldrg", "silver_patient_info2")>
    Public Sub TableCreate_with_an_unknown_name_creates_nothing(area As String, name As String)
        ' An unknown name, an unknown area, an unknown prefix in a known area, or a name the area
        ' does not know must leave the table count unchanged.
        Dim before = db.TableCount()
        db.Create(area, name)
        Assert.Equal(before, db.TableCount())
    End Sub

    <Fact>
    Public Sub Second_call_widens_su_jumsu_to_DOUBLE_and_keeps_the_rows()
        ' An older hsuga with su_jumsu as INT and one row of 12; no other test here makes hsuga,
        ' so nothing is dropped first.
        My_EXECUTE(myCon, "CREATE TABLE hsuga (su_code VARCHAR(8) NOT NULL, su_ymd VARCHAR(8) NOT NULL, su_jumsu INT DEFAULT 0, PRIMARY KEY (su_code, su_ymd))", ConnectionDb.Db)
        My_EXECUTE(myCon, "INSERT INTO hsuga VALUES ('AA100', '20240101', 12)", ConnectionDb.Db)
        db.Create("", "hsuga")
        ' information_schema reports the widened column as "double", and the row survives, 12
        ' reading back as 12.0.
        Assert.Equal("double", db.Columns("hsuga")("su_jumsu"))
        Assert.Equal(12.0, CDbl(My_SELECT(myCon, "SELECT su_jumsu FROM hsuga WHERE su_code = 'AA100'", ConnectionDb.Db).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub Second_call_adds_the_missing_columns_and_index_of_bh()
        ' An older bh without bh_acceptno or bh_enctype and with bh_pibojumin only 13 wide.
        My_EXECUTE(myCon, "CREATE TABLE bh (bh_auto BIGINT NOT NULL AUTO_INCREMENT, bh_wjauto BIGINT DEFAULT 0, bh_chart VARCHAR(8) NOT NULL, bh_pibojumin VARCHAR(13) DEFAULT '', bh_upchemyung VARCHAR(30) DEFAULT '', bh_sungkiho VARCHAR(20) DEFAULT '', PRIMARY KEY (bh_auto))", ConnectionDb.Db)
        db.Create("", "bh")
        Dim cols = db.Columns("bh")
        Assert.True(cols.ContainsKey("bh_acceptno") AndAlso cols.ContainsKey("bh_enctype"))
        Assert.Equal("varchar(48)", cols("bh_pibojumin"))
        ' SHOW INDEX gives one row per indexed column, so one row means bhautoIndex was added on a
        ' single column.
        Assert.Equal(1, My_SELECT(myCon, "SHOW INDEX FROM bh WHERE Key_name = 'bhautoIndex'", ConnectionDb.Db).Rows.Count)
    End Sub

    <Fact>
    Public Sub Second_call_adds_the_emrwjindex_of_an_older_wj()
        ' The theory above may already have made a current wj in the shared database, so it is
        ' dropped to leave only the older layout.
        My_EXECUTE(myCon, "DROP TABLE IF EXISTS wj", ConnectionDb.Db)
        My_EXECUTE(myCon, "CREATE TABLE wj (wj_auto BIGINT NOT NULL AUTO_INCREMENT, wj_chart VARCHAR(8) NOT NULL, wj_suname VARCHAR(50) DEFAULT '', wj_jumin VARCHAR(13) DEFAULT '', wj_bunji VARCHAR(50) DEFAULT '', wj_um CHAR(1) DEFAULT '', wj_memo TEXT, wj_birthday VARCHAR(8) DEFAULT '', PRIMARY KEY (wj_auto))", ConnectionDb.Db)
        db.Create("", "wj")
        ' Five rows from SHOW INDEX: emrwjindex was added spanning five columns of the older wj.
        Assert.Equal(5, My_SELECT(myCon, "SHOW INDEX FROM wj WHERE Key_name = 'emrwjindex'", ConnectionDb.Db).Rows.Count)
    End Sub

    <Fact>
    Public Sub Second_call_moves_the_notes_of_mc_chamgo_into_mc_bigo_of_hmc()
        ' Dropped for the same reason as wj: the theory's hmc would otherwise already have the
        ' current columns.
        My_EXECUTE(myCon, "DROP TABLE IF EXISTS hmc", ConnectionDb.Db)
        My_EXECUTE(myCon, "CREATE TABLE hmc (mc_code VARCHAR(8) NOT NULL, mc_jinchal VARCHAR(2) DEFAULT '', mc_myung VARCHAR(60) DEFAULT '', mc_etc1 VARCHAR(255) DEFAULT '', mc_etc2 VARCHAR(255) DEFAULT '', mc_etc3 VARCHAR(255) DEFAULT '', mc_chamgo VARCHAR(255) DEFAULT '', PRIMARY KEY (mc_code))", ConnectionDb.Db)
        My_EXECUTE(myCon, "INSERT INTO hmc (mc_code, mc_chamgo) VALUES ('H100', 'old note')", ConnectionDb.Db)
        db.Create("", "hmc")
        Dim cols = db.Columns("hmc")
        Assert.True(cols.ContainsKey("mc_lgroup") AndAlso Not cols.ContainsKey("mc_chamgo"))
        ' mc_chamgo is gone yet "old note" is read back from mc_bigo, so the value had to be
        ' copied before the column was removed.
        Assert.Equal("old note", CStr(My_SELECT(myCon, "SELECT mc_bigo FROM hmc WHERE mc_code = 'H100'", ConnectionDb.Db).Rows(0)(0)))
    End Sub

    ' Schema part 2: a new table that already carries its enctype column is never widened by the
    ' upgrade, so its resident-number column must hold the encrypted form (HEX of AES, 32 characters).
    ' others: its NOT NULL columns without a default (", a, b"), given blanks.
    <Theory>
    <InlineData("engjindan", "Eng_num", "Eng_sujumin")>
    <InlineData("gnrojindan", "gnro_num", "gnro_sujumin")>
    <InlineData("urclient", "ur_num", "ur_hostjumin")>
    <InlineData("ilsuorder", "num", "sujumin")>
    <InlineData("ibwhakin", "ibwhakin_num", "ibwhakin_sujumin")>
    <InlineData("hilban", "hilban_num", "hilban_sujumin")>
    <InlineData("request", "request_num", "request_sujumin")>
    <InlineData("sanghei", "sanghei_num", "sanghei_sujumin", ", sanghei_version, sanghei_ibymd, sanghei_teymd")>
    <InlineData("jangsu", "js_num", "js_jangjumin", ", js_chartnum")>
    Public Sub New_table_keeps_an_encrypted_resident_number_whole(table As String, key As String, column As String, Optional others As String = "")
        ' Each table is made by TableCreate here; the first check fails the row outright when no
        ' column ending in enctype came with it.
        db.Create("", table)
        Assert.True(db.Columns(table).Keys.Any(Function(c) c.ToLower().EndsWith("enctype")), table & " has no enctype column")
        ' One blank per extra column: others is counted by its commas, so ", sanghei_version,
        ' sanghei_ibymd, sanghei_teymd" gives three and ", '', '', ''".
        Dim blanks = String.Concat(Enumerable.Repeat(", ''", others.Count(Function(c) c = ","c)))
        My_EXECUTE(myCon, "INSERT INTO " & table & " (" & key & ", " & column & others & ") VALUES ('1', HEX(AES_ENCRYPT('8001011234567', 'k'))" & blanks & ")", ConnectionDb.Db)
        ' The number comes back only if the whole hex text was kept; a cut value decrypts to NULL,
        ' which IFNULL turns into "", so the test fails on the equality, not on a null.
        Assert.Equal("8001011234567", CStr(My_SELECT(myCon, "SELECT IFNULL(CAST(AES_DECRYPT(UNHEX(" & column & "), 'k') AS CHAR), '') FROM " & table & " WHERE " & key & " = '1'", ConnectionDb.Db).Rows(0)(0)))
    End Sub

    ' An older civilasslist without cal_form receives the column on the next call.
    <Fact>
    Public Sub Second_call_adds_cal_form_to_an_older_civilasslist()
        ' Created without a drop, since no other test here makes civilasslist.
        My_EXECUTE(myCon, "CREATE TABLE civilasslist (cal_site VARCHAR(1) NOT NULL, cal_ymd VARCHAR(8) NOT NULL, cal_number VARCHAR(30) NOT NULL, PRIMARY KEY (cal_site, cal_ymd, cal_number))", ConnectionDb.Db)
        db.Create("", "civilasslist")
        Assert.True(db.Columns("civilasslist").ContainsKey("cal_form"))
    End Sub

    ' Connection with connector 3 opens the class's own connection on the given database,
    ' also after a failed call on the same instance.
    <Fact>
    Public Sub Connection_with_connector_3_opens_the_database()
        ' A fresh instance, separate from the fixture's Cls, so its own Con is what is checked and
        ' closed.
        Dim cls As Object = CreateObject("clsConnection_NET.clsConnection")
        Try
            ' A missing database must give False, not an exception, and leave the instance able to
            ' connect on the next call.
            Assert.False(cls.Connection("3", "127.0.0.1", "no_such_database", tappPath:=AppDir))
            Assert.True(cls.Connection("3", "127.0.0.1", ConnectionDb.Db, tappPath:=AppDir))
            ' Con's Database shows the class's connection is on conn_test, not on the main
            ' database.
            Assert.Equal(ConnectionDb.Db, CStr(cls.Con.Database))
        Finally
            ' Con may be Nothing when no call opened it, hence the check before closing.
            If cls.Con IsNot Nothing Then cls.Con.Close()
        End Try
    End Sub

    ' The screens write doctor_skwamok "00"; a fresh doctor table must keep both characters.
    <Fact>
    Public Sub Fresh_doctor_table_keeps_a_two_character_doctor_skwamok()
        ' Dropped so the table comes from a fresh TableCreate, not from one an earlier test left
        ' in conn_test.
        My_EXECUTE(myCon, "DROP TABLE IF EXISTS doctor", ConnectionDb.Db)
        db.Create("", "doctor")
        ' REPLACE INTO works whether or not a D1 row for that date already exists.
        My_EXECUTE(myCon, "REPLACE INTO doctor (doctor_code, doctor_ymd, doctor_skwamok) VALUES ('D1', '20240101', '00')", ConnectionDb.Db)
        ' Reading "00" back whole shows the fresh table made doctor_skwamok at least two
        ' characters wide.
        Assert.Equal("00", CStr(My_SELECT(myCon, "SELECT doctor_skwamok FROM doctor WHERE doctor_code = 'D1'", ConnectionDb.Db).Rows(0)(0)))
    End Sub

End Class
