' Keeps six MySQL table layouts current on one connection, each routine owning one table named by
' DbName and tbName. Each routine first reads the table's schema rows with
' TableSchema_SetDataTable and treats zero rows as "table missing". In that case it builds and
' runs a single CREATE TABLE IF NOT EXISTS. If the table exists, PhamCreate, PhamSubCreate and
' snBatchCreate run guarded ALTER TABLE steps, each issued only when FieldExist, FieldTypeExist or
' IndexExist reports the item absent; the other three routines do nothing. All statements go
' through DB_EXECUTE, and WSREC.DBEtc = "4" makes new tables use the Aria engine.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports FarPoint.Win.Spread
Imports System.Data.OracleClient
Imports FarPoint.Win
Imports FarPoint.CalcEngine

Partial Public Class clsConnection

    ''' <summary>
    ''' Brings the pham table to its current layout. The schema snapshot dt is read once, before any
    ''' change, so every check below sees the table as it was when the call began, not as earlier
    ''' ALTERs in the same call left it. A second call issues nothing once the checks report each
    ''' column, type and index present.
    ''' </summary>
    Private Sub PhamCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlErr As String = ""
        ' A non-empty result means the table exists and takes the upgrade branch; zero rows sends
        ' control to the CREATE branch instead.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = 0
        'pham
        If dt.Rows.Count <> 0 Then
            ' AFTER pham_auto needs pham_auto to exist; in the create layout it is the first
            ' column. The new column is NOT NULL with no DEFAULT, so MySQL fills existing rows
            ' with the implicit VARCHAR default, an empty string.
            If FieldExist(dt, "pham_jojeymd") = False Then
                SqlErr = " ALTER TABLE " & DbName & "." & tbName & ""
                SqlErr = SqlErr & " ADD pham_jojeymd VARCHAR(8) NOT NULL AFTER pham_auto "
                Call DB_EXECUTE(myCon, SqlErr, DbName)
            End If
            ' FieldTypeExist is asked for DOUBLE; any other reported type, for example an integer
            ' column, triggers MODIFY. MODIFY keeps the column name and converts the stored values
            ' in place, so a count of 3 stays 3 and the column can then hold values such as 2.5.
            If FieldTypeExist(dt, "pham_phamcnt", "DOUBLE") = False Then
                SqlErr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlErr = SqlErr & " MODIFY pham_phamcnt DOUBLE DEFAULT 0 "
                Call DB_EXECUTE(myCon, SqlErr, DbName)
            End If
            ' The index orders pham_symd before pham_eymd. By MySQL's leftmost-prefix rule it
            ' serves lookups on pham_symd alone or on both columns, but not on pham_eymd alone.
            ' The CREATE branch declares the same index, so both paths end with matching keys.
            If IndexExist(dt, "phamIndex1") = False Then
                SqlErr = " ALTER TABLE " & DbName & "." & tbName & ""
                SqlErr = SqlErr & " ADD INDEX phamIndex1 (pham_symd, pham_eymd )  "
                Call DB_EXECUTE(myCon, SqlErr, DbName)
            End If
        Else
            ' This fresh layout already contains every column, type and index that the upgrade
            ' branch adds, so a new table never needs those ALTERs. Dates are held as text, 8
            ' characters for day values. pham_personcnt is TINYINT and holds only -128 to 127; the
            ' (4) is a display width and does not change that range.
            SqlErr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlErr = SqlErr & " pham_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SqlErr = SqlErr & " pham_jojeymd VARCHAR(8) NOT NULL DEFAULT '', "
            SqlErr = SqlErr & " pham_num VARCHAR(13) DEFAULT '', "
            SqlErr = SqlErr & " pham_jogun VARCHAR(255) NOT NULL DEFAULT '', "
            SqlErr = SqlErr & " pham_symd VARCHAR(8) NOT NULL DEFAULT '', "
            SqlErr = SqlErr & " pham_eymd VARCHAR(8) NOT NULL DEFAULT '', "
            SqlErr = SqlErr & " pham_personcnt TINYINT(4) NOT NULL DEFAULT 0, "
            SqlErr = SqlErr & " pham_phamcnt DOUBLE DEFAULT 0, "
            SqlErr = SqlErr & " pham_gubun CHAR(1) NOT NULL DEFAULT '', "
            SqlErr = SqlErr & " pham_indate VARCHAR(20) NOT NULL DEFAULT '', "
            SqlErr = SqlErr & " pham_dcdate VARCHAR(20) DEFAULT '', "
            SqlErr = SqlErr & " pham_inuser VARCHAR(20) DEFAULT '', "
            SqlErr = SqlErr & " pham_dcuser VARCHAR(20) DEFAULT '', "
            SqlErr = SqlErr & " pham_insign MEDIUMBLOB , "
            SqlErr = SqlErr & " pham_dcsign MEDIUMBLOB , "
            SqlErr = SqlErr & " pham_jegonum VARCHAR(5) DEFAULT '', "
            SqlErr = SqlErr & " pham_jegotrandte VARCHAR(14) DEFAULT '', "
            SqlErr = SqlErr & " pham_jegodcnum VARCHAR(5) DEFAULT '', "
            SqlErr = SqlErr & " pham_jegodctrandte VARCHAR(14) DEFAULT '', "
            SqlErr = SqlErr & " PRIMARY KEY ( pham_auto ), "
            SqlErr = SqlErr & " INDEX phamIndex1 (pham_symd, pham_eymd ))"
            ' The engine options are appended after the closing parenthesis of the column list,
            ' where MySQL expects table options. Aria, Row_Format=Page and Transactional are
            ' MariaDB options. With any other DBEtc value the server's default engine is used.
            If WSREC.DBEtc = "4" Then
                SqlErr = SqlErr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, SqlErr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Upgrades or creates the pl_ table. The steps run in a fixed order against one schema
    ''' snapshot, and two of them depend on each other: the pl_dcgubun step also adds pl_chetc6, and
    ''' the later pl_chetc7 step renames pl_chetc6. On a table that lacks both pl_dcgubun and
    ''' pl_chetc7, both steps run in the same call, leaving only pl_chetc7.
    ''' </summary>
    Private Sub PhamSubCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, tbName As String)
        Dim SqlErr As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = 0
        'pluskum
        If dt.Rows.Count <> 0 Then
            ' This one statement adds two columns. pl_dcgubun goes right after pl_Jegogubun, and
            ' pl_chetc6 has no AFTER, so it goes to the end. A CHAR column declared DEFAULT 0
            ' stores the character '0'.
            If FieldExist(dt, "pl_dcgubun") = False Then
                SqlErr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlErr = SqlErr & " ADD pl_dcgubun CHAR(1) DEFAULT 0 AFTER pl_Jegogubun, "
                SqlErr = SqlErr & " ADD pl_chetc6 VARCHAR(10) DEFAULT ''  "
                Call DB_EXECUTE(myCon, SqlErr, DbName)
            End If
            ' The index columns run from pl_saup to pl_dc in a fixed order. It serves filters that
            ' fix the leading columns in that order, so reordering them changes which queries can
            ' use it.
            If IndexExist(dt, "phamsubIndex") = False Then
                SqlErr = " ALTER TABLE " & DbName & "." & tbName & ""
                SqlErr = SqlErr & " ADD INDEX phamsubIndex ( pl_saup, pl_weibgu, pl_chart, pl_yuhyung, pl_jinchal, pl_ymd, pl_dc )  "
                Call DB_EXECUTE(myCon, SqlErr, DbName)
            End If
            ' The last column of this index, pl_dcgubun, must exist when the statement runs. For
            ' tables that lacked it, the earlier step has already added it in this same call,
            ' because the snapshot still reports the index missing and the steps run top to
            ' bottom.
            If IndexExist(dt, "phamsubIndex1") = False Then
                SqlErr = " ALTER TABLE " & DbName & "." & tbName & ""
                SqlErr = SqlErr & " ADD INDEX phamsubIndex1 ( pl_gdauto, pl_chart, pl_ymd, pl_chauto, pl_dc, pl_dcgubun )  "
                Call DB_EXECUTE(myCon, SqlErr, DbName)
            End If
            ' Placed right after pl_dc, the same spot it takes in a freshly created table.
            If FieldExist(dt, "pl_chk") = False Then
                SqlErr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlErr = SqlErr & " ADD pl_chk CHAR(1) DEFAULT '' AFTER pl_dc "
                Call DB_EXECUTE(myCon, SqlErr, DbName)
            End If
            ' CHANGE renames pl_chetc6 and redefines it in one statement, keeping its stored
            ' values. It needs pl_chetc6 to exist at that moment. The pl_dcgubun step above
            ' supplies it for tables that lacked pl_dcgubun.
            If FieldExist(dt, "pl_chetc7") = False Then
                SqlErr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlErr = SqlErr & " CHANGE pl_chetc6  pl_chetc7 VARCHAR(10) DEFAULT ' ' "
                Call DB_EXECUTE(myCon, SqlErr, DbName)
            End If
            ' Positioned after pl_dcdate to follow the create layout. Existing rows receive the
            ' DEFAULT given here.
            If FieldExist(dt, "pl_dcjojeymd") = False Then
                SqlErr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlErr = SqlErr & " ADD pl_dcjojeymd  VARCHAR(8) DEFAULT ' ' AFTER pl_dcdate "
                Call DB_EXECUTE(myCon, SqlErr, DbName)
            End If
            ' No AFTER clause, so the column is appended at the end of the table.
            If FieldExist(dt, "pl_del") = False Then
                SqlErr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlErr = SqlErr & " ADD pl_del  CHAR(1) DEFAULT ' '"
                Call DB_EXECUTE(myCon, SqlErr, DbName)
            End If
            ' The table name here has no DbName prefix, so MySQL resolves it in the connection's
            ' current database. INT(1) only sets a display width, so the column accepts any INT
            ' value. NOT NULL DEFAULT 0 fills existing rows with 0.
            If FieldExist(dt, "pl_outage") = False Then
                SqlErr = " ALTER TABLE " & tbName
                SqlErr = SqlErr & " ADD pl_outage INT(1) NOT NULL DEFAULT 0"
                Call DB_EXECUTE(myCon, SqlErr, DbName)
            End If
        Else
            ' In the new layout, pl_phamauto, pl_gdauto, pl_chauto, pl_ymd, pl_weibgu, pl_chart
            ' and pl_yuhyung are NOT NULL with no default. Under strict SQL mode, an insert that
            ' omits any of them fails. pl_haesu is FLOAT and keeps about seven significant digits,
            ' while pl_ilto and pl_somo are DOUBLE.
            SqlErr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlErr = SqlErr & " pl_auto BIGINT NOT NULL AUTO_INCREMENT,  "
            SqlErr = SqlErr & " pl_phamauto BIGINT(20) NOT NULL, "
            SqlErr = SqlErr & " pl_gdauto BIGINT(20) NOT NULL, "
            SqlErr = SqlErr & " pl_chauto BIGINT(20) NOT NULL, "
            SqlErr = SqlErr & " pl_saup VARCHAR(2) DEFAULT '', "
            SqlErr = SqlErr & " pl_ymd VARCHAR(8) NOT NULL, "
            SqlErr = SqlErr & " pl_weibgu VARCHAR(1) NOT NULL, "
            SqlErr = SqlErr & " pl_chart VARCHAR(8) NOT NULL, "
            SqlErr = SqlErr & " pl_suname VARCHAR(50) DEFAULT '', "
            SqlErr = SqlErr & " pl_yuhyung VARCHAR(2) NOT NULL, "
            SqlErr = SqlErr & " pl_jinchal VARCHAR(2) DEFAULT '', "
            SqlErr = SqlErr & " pl_bscode VARCHAR(9) DEFAULT '', "
            SqlErr = SqlErr & " pl_yscode VARCHAR(8) DEFAULT '', "
            SqlErr = SqlErr & " pl_ysmyung VARCHAR(255) DEFAULT '', "
            SqlErr = SqlErr & " pl_ilto DOUBLE DEFAULT 0, "
            SqlErr = SqlErr & " pl_haesu FLOAT DEFAULT 0, "
            SqlErr = SqlErr & " pl_chongto INTEGER DEFAULT 0, "
            SqlErr = SqlErr & " pl_danga INTEGER DEFAULT 0, "
            SqlErr = SqlErr & " pl_yongbup VARCHAR(100) DEFAULT '', "
            SqlErr = SqlErr & " pl_hcode VARCHAR(2) DEFAULT '', "
            SqlErr = SqlErr & " pl_dc CHAR(1) DEFAULT '0', "
            SqlErr = SqlErr & " pl_chk CHAR(1) DEFAULT '', "
            SqlErr = SqlErr & " pl_tewon CHAR(1) DEFAULT '', "
            SqlErr = SqlErr & " pl_amp CHAR(1) DEFAULT '', "
            SqlErr = SqlErr & " pl_somo DOUBLE DEFAULT 0, "
            SqlErr = SqlErr & " pl_geasan VARCHAR(100) DEFAULT '', "
            SqlErr = SqlErr & " pl_gubun CHAR(1) DEFAULT 0, "
            SqlErr = SqlErr & " pl_Jegogubun CHAR(1) DEFAULT 0, "
            SqlErr = SqlErr & " pl_dcgubun CHAR(1) DEFAULT 0, "
            SqlErr = SqlErr & " pl_dcuser VARCHAR(20) DEFAULT '', "
            SqlErr = SqlErr & " pl_dcsayucode VARCHAR(2) DEFAULT '', "
            SqlErr = SqlErr & " pl_dcsayu VARCHAR(100) DEFAULT '', "
            SqlErr = SqlErr & " pl_dcdate VARCHAR(14) DEFAULT '', "
            SqlErr = SqlErr & " pl_dcjojeymd VARCHAR(8) DEFAULT '', "
            SqlErr = SqlErr & " pl_dcsign MEDIUMBLOB , "
            SqlErr = SqlErr & " pl_dccert TEXT , "
            SqlErr = SqlErr & " pl_gmcode VARCHAR(4) DEFAULT '', "
            SqlErr = SqlErr & " pl_gmmyung VARCHAR(60) DEFAULT '', "
            SqlErr = SqlErr & " pl_jegonum VARCHAR(5) DEFAULT '', "
            SqlErr = SqlErr & " pl_jegotrandte VARCHAR(14) DEFAULT '', "
            SqlErr = SqlErr & " pl_jegodcnum VARCHAR(8) DEFAULT '', "
            SqlErr = SqlErr & " pl_jegodctrandte VARCHAR(14) DEFAULT '', "
            SqlErr = SqlErr & " pl_chetc7 VARCHAR(10) DEFAULT '', "
            SqlErr = SqlErr & " pl_del CHAR(1) DEFAULT '', "
            SqlErr = SqlErr & " pl_outage INT(1) NOT NULL DEFAULT 0, "
            SqlErr = SqlErr & " PRIMARY KEY ( pl_auto ), "
            SqlErr = SqlErr & " INDEX phamsubIndex ( pl_saup, pl_weibgu, pl_chart, pl_yuhyung, pl_jinchal, pl_ymd, pl_dc ), "
            SqlErr = SqlErr & " INDEX phamsubIndex1 ( pl_gdauto, pl_chart, pl_ymd, pl_chauto, pl_dc, pl_dcgubun )) "
            ' Same Aria switch as the pham table. The options follow the final closing parenthesis
            ' of the index list.
            If WSREC.DBEtc = "4" Then
                SqlErr = SqlErr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, SqlErr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the pg_ table only when it is absent; there is no upgrade branch. A column later
    ''' added to this layout would therefore reach only newly created tables, never ones that
    ''' already exist.
    ''' </summary>
    Private Sub PatientGroupCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlErr As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = 0
        ' An existing table, with any set of columns, is left untouched.
        If dt.Rows.Count = 0 Then
            SqlErr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlErr = SqlErr & " pg_itauto DOUBLE NOT NULL, "
            SqlErr = SqlErr & " pg_chart VARCHAR(8) NOT NULL, "
            SqlErr = SqlErr & " pg_ibymd VARCHAR(8) NOT NULL, "
            SqlErr = SqlErr & " pg_psygubun VARCHAR(10) NOT NULL, "
            SqlErr = SqlErr & " pg_ymd VARCHAR(8) NOT NULL, "
            SqlErr = SqlErr & " pg_group VARCHAR(10) NOT NULL, "
            SqlErr = SqlErr & " pg_groupname VARCHAR(255) NOT NULL, "
            SqlErr = SqlErr & " pg_suname VARCHAR(50) NOT NULL, "
            SqlErr = SqlErr & " pg_sex VARCHAR(1) NOT NULL, "
            SqlErr = SqlErr & " pg_age INTEGER DEFAULT 0, "
            SqlErr = SqlErr & " pg_bscode VARCHAR(12) DEFAULT '', "
            SqlErr = SqlErr & " pg_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlErr = SqlErr & " pg_indate VARCHAR(20) NOT NULL, "
            SqlErr = SqlErr & " pg_update VARCHAR(20) NOT NULL, "
            SqlErr = SqlErr & " pg_dcdate VARCHAR(20) NOT NULL, "
            SqlErr = SqlErr & " pg_inuser VARCHAR(20) NOT NULL, "
            SqlErr = SqlErr & " pg_upuser VARCHAR(20) NOT NULL, "
            SqlErr = SqlErr & " pg_dcuser VARCHAR(20) NOT NULL, "
            ' Almost every column, including the five etc columns, is NOT NULL with no default.
            ' Inserts must name them, or rely on the implicit values that non-strict SQL mode
            ' supplies.
            SqlErr = SqlErr & " pg_etc1 VARCHAR(255) NOT NULL, "
            SqlErr = SqlErr & " pg_etc2 VARCHAR(255) NOT NULL, "
            SqlErr = SqlErr & " pg_etc3 VARCHAR(255) NOT NULL, "
            SqlErr = SqlErr & " pg_etc4 VARCHAR(255) NOT NULL, "
            SqlErr = SqlErr & " pg_etc5 VARCHAR(255) NOT NULL, "
            ' The five-column primary key allows one row per combination of pg_itauto, pg_chart,
            ' pg_ibymd, pg_psygubun and pg_ymd, so a second insert with the same five values fails
            ' with a duplicate-key error. pg_itauto is DOUBLE, so key matches depend on exact
            ' floating-point equality.
            SqlErr = SqlErr & " PRIMARY KEY ( pg_itauto, pg_chart, pg_ibymd, pg_psygubun, pg_ymd ), "
            ' This index repeats the five key columns as its prefix, then adds pg_group and pg_dc.
            ' Filters on those two can be narrowed inside the index once the key prefix is fixed.
            SqlErr = SqlErr & " INDEX emrpgindex ( pg_itauto, pg_chart, pg_ibymd, pg_psygubun, pg_ymd, pg_group, pg_dc )) "
            If WSREC.DBEtc = "4" Then
                SqlErr = SqlErr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' COMMENT is another table option. It follows the ENGINE options when they are
            ' present, or the closing parenthesis when they are not.
            SqlErr = SqlErr & " COMMENT = '정신과기록지 환자그룹' "
            Call DB_EXECUTE(myCon, SqlErr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates a table keyed by HisKey, up to 17 characters, only when the table is absent, with no
    ''' upgrade path. Every column is NOT NULL with no default, so under strict SQL mode an insert
    ''' must supply all of them. Dates are text: 8 characters for BirthDate and 14 for the other
    ''' date columns.
    ''' </summary>
    Private Sub hisTabCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, tbName As String)
        Dim SqlErr As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = 0
        If dt.Rows.Count = 0 Then
            SqlErr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlErr = SqlErr & " HisKey VARCHAR(17) NOT NULL, "
            SqlErr = SqlErr & " HisClass VARCHAR(3) NOT NULL, "
            SqlErr = SqlErr & " PatID VARCHAR(64) NOT NULL, "
            SqlErr = SqlErr & " PatKName VARCHAR(64) NOT NULL, "
            SqlErr = SqlErr & " PatEName VARCHAR(64) NOT NULL, "
            SqlErr = SqlErr & " AccessNO VARCHAR(16) NOT NULL, "
            SqlErr = SqlErr & " BirthDate VARCHAR(8) NOT NULL,   "
            SqlErr = SqlErr & " PatSex VARCHAR(1) NOT NULL, "
            SqlErr = SqlErr & " PatKind VARCHAR(1) NOT NULL, "
            SqlErr = SqlErr & " Modality VARCHAR(16) NOT NULL, "
            SqlErr = SqlErr & " ModalityCode VARCHAR(16) NOT NULL, "
            SqlErr = SqlErr & " ExamCode VARCHAR(16) NOT NULL, "
            SqlErr = SqlErr & " ExamDescription VARCHAR(200) NOT NULL, "
            SqlErr = SqlErr & " StationAE VARCHAR(16) NOT NULL, "
            SqlErr = SqlErr & " ReqPhysicianID VARCHAR(32) NOT NULL, "
            SqlErr = SqlErr & " ReqPhysicianName VARCHAR(32) NOT NULL, "
            SqlErr = SqlErr & " PhysicianID VARCHAR(32) NOT NULL, "
            SqlErr = SqlErr & " PhysicianName VARCHAR(32) NOT NULL, "
            SqlErr = SqlErr & " Department VARCHAR(16) NOT NULL, "
            SqlErr = SqlErr & " Ward VARCHAR(16) NOT NULL, "
            SqlErr = SqlErr & " InsertDate VARCHAR(14) NOT NULL, "
            SqlErr = SqlErr & " OrderDate VARCHAR(14) NOT NULL, "
            SqlErr = SqlErr & " StudyDate VARCHAR(14) NOT NULL, "
            SqlErr = SqlErr & " AdmitDate VARCHAR(14) NOT NULL, "
            SqlErr = SqlErr & " DisChargeDate VARCHAR(14) NOT NULL, "
            SqlErr = SqlErr & " DiseaseName VARCHAR(200) NOT NULL, "
            SqlErr = SqlErr & " DiseaseCode VARCHAR(16) NOT NULL, "
            SqlErr = SqlErr & " DoctorComment VARCHAR(200) NOT NULL, "
            SqlErr = SqlErr & " ReasonInspect VARCHAR(200) NOT NULL, "
            SqlErr = SqlErr & " ProcedureDesc VARCHAR(64) NOT NULL, "
            SqlErr = SqlErr & " ReadingDate VARCHAR(14) NOT NULL, "
            ' The two status columns hold one character each. ReadingFlag is TINYINT, with a range
            ' of -128 to 127.
            SqlErr = SqlErr & " HisStatusFlag VARCHAR(1) NOT NULL, "
            SqlErr = SqlErr & " HisPollingFlag VARCHAR(1) NOT NULL, "
            SqlErr = SqlErr & " ReadingFlag TINYINT NOT NULL, "
            ' HisKey alone is the primary key, so a second row with the same HisKey is rejected as
            ' a duplicate.
            SqlErr = SqlErr & " PRIMARY KEY ( HisKey )) "
            If WSREC.DBEtc = "4" Then
                SqlErr = SqlErr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, SqlErr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same create-only pattern as hisTabCreate for a second table keyed by HisKey. The
    ''' two tables share many column names and sizes (PatID 64, AccessNO 16, 14-character dates), so
    ''' those columns line up one to one between them.
    ''' </summary>
    Private Sub hisReadingTabCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, tbName As String)
        Dim SqlErr As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = 0
        If dt.Rows.Count = 0 Then
            SqlErr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlErr = SqlErr & " HisKey VARCHAR(17) NOT NULL, "
            SqlErr = SqlErr & " PatID VARCHAR(64) NOT NULL, "
            SqlErr = SqlErr & " AccessNO VARCHAR(16) NOT NULL, "
            SqlErr = SqlErr & " PatKName VARCHAR(64) NOT NULL, "
            SqlErr = SqlErr & " PatEName VARCHAR(64) NOT NULL, "
            SqlErr = SqlErr & " BirthDate VARCHAR(8) NOT NULL,   "
            SqlErr = SqlErr & " PatSex VARCHAR(1) NOT NULL, "
            SqlErr = SqlErr & " PatKind VARCHAR(1) NOT NULL, "
            SqlErr = SqlErr & " Modality VARCHAR(16) NOT NULL, "
            SqlErr = SqlErr & " ModalityCode VARCHAR(16) NOT NULL, "
            SqlErr = SqlErr & " ExamCode VARCHAR(16) NOT NULL, "
            SqlErr = SqlErr & " ExamDescription VARCHAR(200) NOT NULL, "
            SqlErr = SqlErr & " ReqPhysicianID VARCHAR(32) NOT NULL, "
            SqlErr = SqlErr & " ReqPhysicianName VARCHAR(32) NOT NULL, "
            SqlErr = SqlErr & " PhysicianID VARCHAR(32) NOT NULL, "
            SqlErr = SqlErr & " PhysicianName VARCHAR(32) NOT NULL, "
            SqlErr = SqlErr & " Department VARCHAR(16) NOT NULL, "
            SqlErr = SqlErr & " Ward VARCHAR(16) NOT NULL, "
            SqlErr = SqlErr & " InsertDate VARCHAR(14) NOT NULL, "
            SqlErr = SqlErr & " OrderDate VARCHAR(14) NOT NULL, "
            SqlErr = SqlErr & " StudyDate VARCHAR(14) NOT NULL, "
            SqlErr = SqlErr & " AdmitDate VARCHAR(14) NOT NULL, "
            SqlErr = SqlErr & " DisChargeDate VARCHAR(14) NOT NULL, "
            SqlErr = SqlErr & " ResultSatus VARCHAR(8) NOT NULL, "
            SqlErr = SqlErr & " ReadingDate VARCHAR(14) NOT NULL, "
            SqlErr = SqlErr & " ReadingDrID VARCHAR(32) NOT NULL, "
            SqlErr = SqlErr & " ReadingDrName VARCHAR(64) NOT NULL, "
            SqlErr = SqlErr & " ConfirmDate VARCHAR(14) NOT NULL, "
            ' The four Reading columns are the only ones here that accept NULL. Each TEXT column
            ' holds up to 65,535 bytes.
            SqlErr = SqlErr & " Reading1 TEXT, "
            SqlErr = SqlErr & " Reading2 TEXT, "
            SqlErr = SqlErr & " Reading3 TEXT, "
            SqlErr = SqlErr & " Reading4 TEXT, "
            SqlErr = SqlErr & " ReadStatus VARCHAR(1) NOT NULL, "
            SqlErr = SqlErr & " ReadStatusPolling VARCHAR(1) NOT NULL, "
            ' Uniqueness is by HisKey alone, as in hisTabCreate, so the same key can appear once
            ' in each table.
            SqlErr = SqlErr & " PRIMARY KEY ( HisKey )) "
            If WSREC.DBEtc = "4" Then
                SqlErr = SqlErr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, SqlErr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Upgrades or creates the snb_ table. The four upgrade steps must keep their order:
    ''' snb_lastymd is placed after snb_exceptionkumak, which the first step adds when it is
    ''' missing, and that step in turn needs snb_baseetcdaykumak. Because the schema snapshot is
    ''' read once, a table missing both snb_exceptionkumak and snb_lastymd gets both in one call.
    ''' </summary>
    Private Sub snBatchCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlErr As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = 0
        If dt.Rows.Count <> 0 Then

            ' NOT NULL with no DEFAULT, so existing rows get 0, the implicit DOUBLE default.
            If FieldExist(dt, "snb_exceptionkumak") = False Then
                SqlErr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlErr = SqlErr & " ADD snb_exceptionkumak DOUBLE NOT NULL AFTER snb_baseetcdaykumak "
                Call DB_EXECUTE(myCon, SqlErr, DbName)
            End If

            ' Placed after snb_initial, as in the create layout. Existing rows start as '0'.
            If FieldExist(dt, "snb_calculated") = False Then
                SqlErr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlErr = SqlErr & " ADD snb_calculated VARCHAR(1) NOT NULL DEFAULT '0' AFTER snb_initial "
                Call DB_EXECUTE(myCon, SqlErr, DbName)
            End If

            ' Placed after snb_ibymd with default '0', matching the create layout.
            If FieldExist(dt, "snb_jabo") = False Then
                SqlErr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlErr = SqlErr & " ADD snb_jabo VARCHAR(1) NOT NULL DEFAULT '0' AFTER snb_ibymd "
                Call DB_EXECUTE(myCon, SqlErr, DbName)
            End If

            ' Only snb_lastymd is checked, but both columns are added in one statement. MySQL
            ' applies the ADD clauses left to right, so snb_carelast can be placed after the
            ' snb_lastymd just added. Existing rows get empty strings in both columns.
            If FieldExist(dt, "snb_lastymd") = False Then
                SqlErr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlErr = SqlErr & " ADD snb_lastymd VARCHAR(8) NOT NULL AFTER snb_exceptionkumak, "
                SqlErr = SqlErr & " ADD snb_carelast VARCHAR(8) NOT NULL AFTER snb_lastymd "
                Call DB_EXECUTE(myCon, SqlErr, DbName)
            End If

        Else
            ' The fresh layout lists every column the upgrade steps add, in the same relative
            ' positions. New and upgraded tables therefore end with the same column order. Nearly
            ' all columns are NOT NULL, and the DOUBLE amount columns have no default, so inserts
            ' must supply them under strict SQL mode.
            SqlErr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlErr = SqlErr & " snb_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SqlErr = SqlErr & " snb_itauto BIGINT NOT NULL, "
            SqlErr = SqlErr & " snb_initial VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlErr = SqlErr & " snb_calculated VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlErr = SqlErr & " snb_check VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlErr = SqlErr & " snb_carecheck VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlErr = SqlErr & " snb_index VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlErr = SqlErr & " snb_saup VARCHAR(2) NOT NULL, "
            SqlErr = SqlErr & " snb_weibgu VARCHAR(2) NOT NULL, "
            SqlErr = SqlErr & " snb_chart VARCHAR(8) NOT NULL, "
            SqlErr = SqlErr & " snb_yuhyung VARCHAR(2) NOT NULL, "
            SqlErr = SqlErr & " snb_jinchal VARCHAR(2) NOT NULL, "
            SqlErr = SqlErr & " snb_ymd VARCHAR(8) NOT NULL, "
            SqlErr = SqlErr & " snb_ibymd VARCHAR(8) NOT NULL, "
            SqlErr = SqlErr & " snb_jabo VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlErr = SqlErr & " snb_ym VARCHAR(6) NOT NULL, "
            SqlErr = SqlErr & " snb_fymd VARCHAR(8) NOT NULL, "
            SqlErr = SqlErr & " snb_lymd VARCHAR(8) NOT NULL, "
            SqlErr = SqlErr & " snb_suname VARCHAR(50) NOT NULL, "
            SqlErr = SqlErr & " snb_sex VARCHAR(1) NOT NULL, "
            ' snb_age is text of up to three characters with default '0', not a number. Ordering
            ' or range checks on it compare strings.
            SqlErr = SqlErr & " snb_age VARCHAR(3) NOT NULL DEFAULT '0', "
            SqlErr = SqlErr & " snb_bscode VARCHAR(13) NOT NULL, "
            SqlErr = SqlErr & " snb_gonghyu VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlErr = SqlErr & " snb_kwamok VARCHAR(30) NOT NULL, "
            SqlErr = SqlErr & " snb_drgcode VARCHAR(6) NOT NULL, "
            SqlErr = SqlErr & " snb_jongbl VARCHAR(1) NOT NULL, "
            SqlErr = SqlErr & " snb_ilsu INT NOT NULL, "
            SqlErr = SqlErr & " snb_chongkumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_chungkumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_bonkumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_bigupkumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_jangkumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_jiwonkumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_pregkumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_pregbigup DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_daebulkumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_sangkumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_all100 DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_chong DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_bchung DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_achong DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_bchong DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_drugmargin DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_schong DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_bbonkumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_duty VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlErr = SqlErr & " snb_chamgo TEXT, "
            SqlErr = SqlErr & " snb_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlErr = SqlErr & " snb_inuser VARCHAR(20) NOT NULL, "
            SqlErr = SqlErr & " snb_dcuser VARCHAR(20) NOT NULL, "
            SqlErr = SqlErr & " snb_indate VARCHAR(20) NOT NULL, "
            SqlErr = SqlErr & " snb_dcdate VARCHAR(20) NOT NULL, "
            SqlErr = SqlErr & " snb_kind VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlErr = SqlErr & " snb_engagekumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_addkumak DOUBLE NOT NULL, "
            ' These defaults are strings: snb_calmethod starts as '2', and snb_calday and
            ' snb_snday start as the two-character '00'. Code comparing against them therefore
            ' works with text such as '00', not the number 0.
            SqlErr = SqlErr & " snb_calmethod VARCHAR(1) NOT NULL DEFAULT '2', "
            SqlErr = SqlErr & " snb_calday VARCHAR(2) NOT NULL DEFAULT '00', "
            SqlErr = SqlErr & " snb_snday VARCHAR(2) NOT NULL DEFAULT '00', "
            SqlErr = SqlErr & " snb_notcalculate VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlErr = SqlErr & " snb_addbigup VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlErr = SqlErr & " snb_carekumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_daiperkumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_etckumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_snkumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_restkumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_caretotal DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_carerest DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_daiperrest DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_etcrest DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_guardianname VARCHAR(50) NOT NULL, "
            SqlErr = SqlErr & " snb_guardiantel VARCHAR(30) NOT NULL, "
            SqlErr = SqlErr & " snb_guardianname2 VARCHAR(50) NOT NULL, "
            SqlErr = SqlErr & " snb_guardiantel2 VARCHAR(30) NOT NULL, "
            SqlErr = SqlErr & " snb_dcper INTEGER NOT NULL, "
            SqlErr = SqlErr & " snb_dcbigupper INTEGER NOT NULL, "
            SqlErr = SqlErr & " snb_dckumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_dccareper INTEGER NOT NULL, "
            SqlErr = SqlErr & " snb_dcdaiperper INTEGER NOT NULL, "
            SqlErr = SqlErr & " snb_dcetcper INTEGER NOT NULL, "
            SqlErr = SqlErr & " snb_dccarekumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_dcdaiperkumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_dcetckumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_baseengagekumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_baseengagedaykumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_basecarekumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_basecaredaykumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_basedaiperkumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_basedaiperdaykumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_baseetckumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_baseetcdaykumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_exceptionkumak DOUBLE NOT NULL, "
            SqlErr = SqlErr & " snb_lastymd VARCHAR(8) NOT NULL, "
            SqlErr = SqlErr & " snb_carelast VARCHAR(8) NOT NULL, "
            SqlErr = SqlErr & " snb_etc1 VARCHAR(255) NOT NULL, "
            SqlErr = SqlErr & " snb_etc2 VARCHAR(255) NOT NULL, "
            SqlErr = SqlErr & " snb_etc3 VARCHAR(255) NOT NULL, "
            SqlErr = SqlErr & " snb_etc4 VARCHAR(255) NOT NULL, "
            SqlErr = SqlErr & " snb_etc5 VARCHAR(255) NOT NULL, "
            SqlErr = SqlErr & " PRIMARY KEY ( snb_auto  ), "
            ' siIndex leads with snb_snday, then snb_calday. By the leftmost-prefix rule, a query
            ' can use the index only when it fixes snb_snday. Each of the other eleven columns
            ' helps only once the columns before it are also fixed.
            SqlErr = SqlErr & " INDEX siIndex ( snb_snday, snb_calday, snb_saup, snb_weibgu, snb_chart, snb_yuhyung, snb_jinchal, snb_ymd, snb_ibymd, snb_fymd, snb_lymd, snb_dc )) "
            ' Same Aria switch as the other tables; without it the server's default engine
            ' applies.
            If WSREC.DBEtc = "4" Then
                SqlErr = SqlErr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, SqlErr, DbName)

        End If
    End Sub

End Class
