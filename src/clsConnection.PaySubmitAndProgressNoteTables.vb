' Creates and upgrades a set of MySQL/MariaDB tables in a named database. Each method reads the
' table's schema rows through TableSchema_SetDataTable and treats an empty result as a missing
' table. For a missing table it builds a CREATE TABLE statement by string concatenation and runs
' it through DB_EXECUTE. When the table already exists, some methods check the schema rows with
' FieldExist, FieldTypeExist, IndexExist, or a SHOW KEYS query, and issue ALTER TABLE statements
' to bring older layouts up to date; the rest leave an existing table untouched. WSREC.DBEtc is
' the one setting they share: when it equals "4", Aria engine options are appended to every CREATE
' statement.
Imports MySql.Data.Common
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the report table only when the schema lookup finds nothing; an existing table gets
    ''' no column or index upgrades. oid is the key with no AUTO_INCREMENT, so inserters must assign
    ''' unique oid values themselves.
    ''' </summary>
    Private Sub PACS_ReportCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""

        ' The schema rows are the only existence test, so creation is gated on a row count of
        ' zero; IF NOT EXISTS below still covers a table that appears between this lookup and the
        ' execute.
        Dim sDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If sDt.Rows.Count = 0 Then
            ' The database and table names are concatenated directly into the statement, so both
            ' have to be plain identifiers without spaces or quoting.
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql += " oid INTEGER NOT NULL, "
            strSql += " type VARCHAR(10) NOT NULL, "
            strSql += " pacsocsbridgekey VARCHAR(50) NOT NULL, "
            strSql += " queuerecordid INTEGER NOT NULL, "
            strSql += " studyinfoid INTEGER NOT NULL, "
            strSql += " finding TEXT, "
            strSql += " conclusion TEXT, "
            strSql += " recommandation TEXT, "
            strSql += " reporttext TEXT, "
            strSql += " readingdr VARCHAR(50) NOT NULL, "
            strSql += " readflag TINYINT NOT NULL, "
            strSql += " timedate DATETIME NOT NULL, "
            strSql += " status VARCHAR(10) NOT NULL, "
            ' The closing parenthesis of the column list ends here, so anything appended after it
            ' is a table option rather than a column definition.
            strSql += " PRIMARY KEY ( oid )) "
            ' When DBEtc is "4" the table is created with the Aria engine, page row format and
            ' Transactional=0; any other value adds no ENGINE clause and the server's default
            ' engine applies.
            If WSREC.DBEtc = "4" Then
                strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Keeps one row per combination of fs_saup, an 8-character fs_ymd value and a one-character
    ''' fs_gubun. Every non-key column has a default, so an insert needs only those three key
    ''' columns.
    ''' </summary>
    Private Sub FoodStaffCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""

        Dim sDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If sDt.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql += " fs_saup VARCHAR(2) NOT NULL, "
            strSql += " fs_ymd VARCHAR(8) NOT NULL, "
            strSql += " fs_gubun VARCHAR(1) NOT NULL, "
            ' FLOAT lets fs_inwon hold fractional values, unlike the INTEGER fs_grade next to it.
            strSql += " fs_inwon FLOAT DEFAULT 0, "
            strSql += " fs_grade INTEGER DEFAULT 0, "
            strSql += " fs_yes VARCHAR(1) DEFAULT '', "
            strSql += " fs_etc1 VARCHAR(255) DEFAULT '', "
            strSql += " fs_etc2 VARCHAR(255) DEFAULT '', "
            strSql += " fs_etc3 VARCHAR(255) DEFAULT '', "
            strSql += " fs_etc4 VARCHAR(255) DEFAULT '', "
            strSql += " fs_etc5 VARCHAR(255) DEFAULT '', "
            strSql += " PRIMARY KEY ( fs_saup, fs_ymd, fs_gubun )) "
            If WSREC.DBEtc = "4" Then
                strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' pi_no is a BIGINT key supplied by the caller, with no AUTO_INCREMENT. Every other column is
    ''' nullable with no default, so omitted columns become NULL rather than the empty strings most
    ''' other tables here default to.
    ''' </summary>
    Private Sub PhamIlyunCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""

        Dim sDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If sDt.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql += " pi_no BIGINT NOT NULL, "
            strSql += " pi_saup VARCHAR(2), "
            strSql += " pi_weibgu VARCHAR(1), "
            strSql += " pi_chart VARCHAR(8), "
            strSql += " pi_yuhyung VARCHAR(2), "
            strSql += " pi_jinchal VARCHAR(2), "
            strSql += " pi_ymd VARCHAR(8), "
            strSql += " pi_gubun VARCHAR(2), "
            strSql += " pi_sebugubun VARCHAR(2), "
            strSql += " PRIMARY KEY ( pi_no )) "
            If WSREC.DBEtc = "4" Then
                strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' The key pairs tts_time with tts_chart, so one chart can have several rows only when their
    ''' tts_time values differ.
    ''' </summary>
    Private Sub TtsOrderCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""

        Dim sDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If sDt.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql += " tts_time VARCHAR(14) NOT NULL, "
            strSql += " tts_chart VARCHAR(8) NOT NULL, "
            strSql += " tts_suname VARCHAR(50), "
            strSql += " tts_ymd VARCHAR(8), "
            strSql += " tts_jinchal VARCHAR(2), "
            strSql += " tts_jinchalmyung VARCHAR(8), "
            strSql += " tts_etc1 VARCHAR(255), "
            strSql += " tts_etc2 VARCHAR(255), "
            strSql += " tts_etc3 VARCHAR(255), "
            strSql += " tts_etc4 VARCHAR(255), "
            strSql += " PRIMARY KEY ( tts_time, tts_chart )) "
            If WSREC.DBEtc = "4" Then
                strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' The key is (m0501_saup, m0501_sinnum). The tables built by M0502Create and M0503Create start
    ''' their keys with the same pair of columns and add line-level columns after it.
    ''' </summary>
    Private Sub M0501Create(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""

        Dim sDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If sDt.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql += " m0501_saup VARCHAR(2) NOT NULL, "
            strSql += " m0501_sinnum VARCHAR(12) NOT NULL, "
            strSql += " m0501_snum VARCHAR(4) DEFAULT '', "
            strSql += " m0501_yoyangkiho VARCHAR(8) DEFAULT '', "
            strSql += " m0501_damdang VARCHAR(20) DEFAULT '', "
            strSql += " m0501_chonggunsu INTEGER DEFAULT 0, "
            strSql += " m0501_chamgo TEXT, "
            strSql += " PRIMARY KEY ( m0501_saup, m0501_sinnum )) "
            If WSREC.DBEtc = "4" Then
                strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Adding m0502_julnum to the key allows many numbered lines under one saup and sinnum pair.
    ''' Only the three key columns are required on insert, because every other column has a default.
    ''' </summary>
    Private Sub M0502Create(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        Dim sDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If sDt.Rows.Count = 0 Then
            strSql = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql += " m0502_saup VARCHAR(2) NOT NULL, "
            strSql += " m0502_sinnum VARCHAR(12) NOT NULL, "
            strSql += " m0502_julnum INTEGER NOT NULL, "
            strSql += " m0502_singubun VARCHAR(1) DEFAULT '', "
            strSql += " m0502_code VARCHAR(8) DEFAULT '', "
            strSql += " m0502_ycode VARCHAR(9) DEFAULT '', "
            strSql += " m0502_myung VARCHAR(140) DEFAULT '', "
            strSql += " m0502_size VARCHAR(140) DEFAULT '', "
            strSql += " m0502_danwi VARCHAR(70) DEFAULT '', "
            strSql += " m0502_saupnum VARCHAR(17) DEFAULT '', "
            strSql += " m0502_sangho VARCHAR(35) DEFAULT '', "
            strSql += " m0502_sungubun VARCHAR(1) DEFAULT '', "
            strSql += " m0502_ibymd VARCHAR(8) DEFAULT '', "
            strSql += " m0502_ibsu INTEGER DEFAULT 0, "
            strSql += " m0502_ibdanga FLOAT DEFAULT 0, "
            strSql += " m0502_gdanga FLOAT DEFAULT 0, "
            strSql += " PRIMARY KEY ( m0502_saup, m0502_sinnum, m0502_julnum ))  "
            If WSREC.DBEtc = "4" Then
                strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' This is the only method in the group with an upgrade path for its table. If m0503_enctype is
    ''' missing, one ALTER adds it and widens m0503_jumin to VARCHAR(48) NOT NULL; otherwise an
    ''' existing table is left as it is.
    ''' </summary>
    Private Sub M0503Create(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        Dim sDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If sDt.Rows.Count <> 0 Then
            ' m0503_enctype acts as the marker for this upgrade. Once the column exists the ALTER
            ' is skipped, so the MODIFY of m0503_jumin is not repeated here.
            If FieldExist(sDt, "m0503_enctype") = False Then
                ' The ALTER names only tbName, so the table is resolved within the database that
                ' DB_EXECUTE uses for DbName.
                strSql = " ALTER TABLE " & tbName & " "
                strSql += " ADD m0503_enctype VARCHAR(1) DEFAULT 'Y', "
                ' Widening to 48 characters keeps existing shorter values. The NOT NULL part
                ' requires that existing rows hold a value in m0503_jumin.
                strSql += " MODIFY m0503_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
        Else
            strSql = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql += " m0503_saup VARCHAR(2) NOT NULL, "
            strSql += " m0503_sinnum VARCHAR(12) NOT NULL, "
            strSql += " m0503_julnum VARCHAR(3) NOT NULL, "
            strSql += " m0503_chart VARCHAR(8) NOT NULL, "
            strSql += " m0503_useymd VARCHAR(8) NOT NULL, "
            strSql += " m0503_singubun VARCHAR(1) DEFAULT '', "
            ' A freshly created table allows NULL here with default '', while an upgraded table
            ' gets NOT NULL from the ALTER above, so the two paths do not produce identical column
            ' definitions.
            strSql += " m0503_jumin VARCHAR(48) DEFAULT '', "
            strSql += " m0503_suname VARCHAR(50) DEFAULT '', "
            ' The default is 'Y' on both paths. The ADD in the upgrade also fills existing rows
            ' with 'Y', so old and new rows read the same.
            strSql += " m0503_enctype VARCHAR(1) DEFAULT 'Y', "
            strSql += " PRIMARY KEY ( m0503_saup, m0503_sinnum, m0503_julnum, m0503_chart, m0503_useymd ))  "
            If WSREC.DBEtc = "4" Then
                strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table only when it is missing. psl_no is an AUTO_INCREMENT single-column key, so
    ''' inserts omit it and the server assigns the next number.
    ''' </summary>
    Private Sub PaySListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""

        Dim sDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If sDt.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql += " psl_no INTEGER NOT NULL AUTO_INCREMENT, "
            strSql += " psl_saup VARCHAR(2) DEFAULT '', "
            strSql += " psl_year VARCHAR(4) DEFAULT '', "
            strSql += " psl_chasu VARCHAR(1) DEFAULT '', "
            strSql += " psl_chasuilyun INTEGER DEFAULT 0, "
            strSql += " psl_addchasu VARCHAR(1) DEFAULT '', "
            strSql += " psl_saupno VARCHAR(10) NOT NULL, "
            strSql += " psl_yoyangkiho VARCHAR(8) NOT NULL, "
            strSql += " psl_sangho VARCHAR(50) NOT NULL, "
            strSql += " psl_daepyo VARCHAR(40) NOT NULL, "
            strSql += " psl_tel VARCHAR(20) NOT NULL, "
            strSql += " psl_ymd VARCHAR(8) NOT NULL, "
            strSql += " psl_buseo VARCHAR(50) DEFAULT '', "
            strSql += " psl_damdang VARCHAR(40) DEFAULT '', "
            strSql += " psl_damdangtel VARCHAR(20) DEFAULT '', "
            strSql += " psl_symd VARCHAR(8) DEFAULT '', "
            strSql += " psl_eymd VARCHAR(8) DEFAULT '', "
            strSql += " psl_fymd VARCHAR(8) DEFAULT '', "
            strSql += " psl_lymd VARCHAR(8) DEFAULT '', "
            strSql += " psl_gunsu INTEGER DEFAULT 0, "
            ' Money-like amounts are DOUBLE with default 0, so omitted amounts sum as zero rather
            ' than NULL.
            strSql += " psl_cash DOUBLE DEFAULT 0, "
            strSql += " psl_card DOUBLE DEFAULT 0, "
            strSql += " psl_cashyong DOUBLE DEFAULT 0, "
            strSql += " psl_sunap DOUBLE DEFAULT 0, "
            strSql += " psl_Jaryo VARCHAR(1) DEFAULT '', "
            strSql += " psl_Jiyeok VARCHAR(1) DEFAULT '', "
            strSql += " psl_etc1 VARCHAR(255) DEFAULT '', "
            strSql += " psl_etc2 VARCHAR(255) DEFAULT '', "
            strSql += " psl_etc3 VARCHAR(255) DEFAULT '', "
            strSql += " psl_etc4 VARCHAR(255) DEFAULT '', "
            strSql += " psl_etc5 VARCHAR(255) DEFAULT '', "
            strSql += " PRIMARY KEY ( psl_no ))  "
            If WSREC.DBEtc = "4" Then
                strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' An existing table goes through two upgrade checks in order. The first check adds ps_enctype
    ''' and widens ps_jumin. The second check widens ps_jumin for tables that already had ps_enctype
    ''' but an older column type.
    ''' </summary>
    Private Sub PaySubmitCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        Dim sDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If sDt.Rows.Count <> 0 Then
            If FieldExist(sDt, "ps_enctype") = False Then
                strSql = " ALTER TABLE " & tbName & " "
                strSql += " ADD ps_enctype VARCHAR(1) DEFAULT 'Y', "
                strSql += " MODIFY ps_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If

            ' sDt was read before the first ALTER. If FieldTypeExist still reports the old type
            ' after the enctype upgrade has run, this MODIFY runs again with the same definition.
            If FieldTypeExist(sDt, "ps_jumin", "VARCHAR(48)") = False Then
                strSql = " ALTER TABLE " & tbName & " "
                strSql += " MODIFY ps_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
        Else
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql += " ps_pslno INTEGER NOT NULL, "
            ' ps_no is AUTO_INCREMENT but is the second column of the composite key. Under Aria,
            ' with no other index on it, numbering restarts within each ps_pslno; for example,
            ' rows for ps_pslno 5 get 1, 2, 3 and the first row for ps_pslno 6 gets 1. With
            ' psnoindex on other engines, ps_no is one table-wide sequence.
            strSql += " ps_no INTEGER NOT NULL AUTO_INCREMENT, "
            strSql += " ps_ilyun INTEGER, "
            strSql += " ps_yoyangkiho VARCHAR(8) DEFAULT '', "
            strSql += " ps_chart VARCHAR(8) DEFAULT '', "
            strSql += " ps_suname VARCHAR(40) DEFAULT '', "
            strSql += " ps_jumin VARCHAR(48) NOT NULL, "
            strSql += " ps_ymd VARCHAR(8) NOT NULL, "
            strSql += " ps_jiyeok VARCHAR(1) DEFAULT '', "
            strSql += " ps_cash DOUBLE DEFAULT 0, "
            strSql += " ps_card DOUBLE DEFAULT 0, "
            strSql += " ps_cashyong DOUBLE DEFAULT 0, "
            strSql += " ps_sunap DOUBLE DEFAULT 0, "
            strSql += " ps_bigup  DOUBLE DEFAULT 0, "
            strSql += " ps_status VARCHAR(1) DEFAULT '', "
            strSql += " ps_etc1 VARCHAR(255) DEFAULT '', "
            strSql += " ps_etc2 VARCHAR(255) DEFAULT '', "
            strSql += " ps_etc3 VARCHAR(255) DEFAULT '', "
            strSql += " ps_etc4 VARCHAR(255) DEFAULT '', "
            strSql += " ps_etc5 VARCHAR(255) DEFAULT '', "
            strSql += " ps_enctype VARCHAR(1) DEFAULT 'Y', "
            strSql += " PRIMARY KEY ( ps_pslno, ps_no ) "
            ' Other engines need an index that starts with the AUTO_INCREMENT column.
            If WSREC.DBEtc <> "4" Then
                strSql += ", INDEX psnoindex ( ps_no ) "
            End If
            ' The closing parenthesis is appended on its own because the optional index above has
            ' to sit inside the column list.
            strSql += ")  "
            If WSREC.DBEtc = "4" Then
                strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same two-step upgrade as PaySubmitCreate, applied to pa_enctype and pa_jumin, with
    ''' the same ordering and the same schema snapshot.
    ''' </summary>
    Private Sub PayAddedCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        Dim sDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If sDt.Rows.Count <> 0 Then
            If FieldExist(sDt, "pa_enctype") = False Then
                strSql = " ALTER TABLE " & tbName & " "
                strSql += " ADD pa_enctype VARCHAR(1) DEFAULT 'Y', "
                strSql += " MODIFY pa_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            ' This runs even right after the enctype ALTER, because sDt still holds the schema
            ' rows from before that ALTER.
            If FieldTypeExist(sDt, "pa_jumin", "VARCHAR(48)") = False Then
                strSql = " ALTER TABLE " & tbName & " "
                strSql += " MODIFY pa_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
        Else
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' pa_no is declared DOUBLE with AUTO_INCREMENT and is the sole primary key, so inserts
            ' omit it.
            strSql += " pa_no DOUBLE NOT NULL AUTO_INCREMENT, "
            strSql += " pa_saup VARCHAR(2) DEFAULT '', "
            strSql += " pa_ymd VARCHAR(8) DEFAULT '', "
            strSql += " pa_chart VARCHAR(8) DEFAULT '', "
            strSql += " pa_suname VARCHAR(40) DEFAULT '', "
            strSql += " pa_jumin VARCHAR(48) NOT NULL, "
            strSql += " pa_jiyeok  VARCHAR(1) DEFAULT '', "
            strSql += " pa_cash DOUBLE DEFAULT 0, "
            strSql += " pa_card DOUBLE DEFAULT 0, "
            strSql += " pa_cashyong DOUBLE DEFAULT 0, "
            strSql += " pa_sunap DOUBLE DEFAULT 0, "
            strSql += " pa_bigup  DOUBLE DEFAULT 0, "
            strSql += " pa_status VARCHAR(1) DEFAULT '', "
            strSql += " pa_etc1 VARCHAR(255) DEFAULT '', "
            ' pa_etc2 and pa_etc3 are 20 characters where the other etc columns are 255, which
            ' bounds the size of each paindex entry built from them.
            strSql += " pa_etc2 VARCHAR(20) DEFAULT '', "
            strSql += " pa_etc3 VARCHAR(20) DEFAULT '', "
            strSql += " pa_etc4 VARCHAR(255) DEFAULT '', "
            strSql += " pa_etc5 VARCHAR(255) DEFAULT '', "
            strSql += " pa_enctype VARCHAR(1) DEFAULT 'Y', "
            strSql += " PRIMARY KEY ( pa_no ), "
            ' paindex leads with pa_etc2 and then pa_etc3. A query can use it when it filters on
            ' pa_etc2, optionally narrowed by pa_etc3, pa_ymd and pa_chart, but not when it
            ' filters on pa_ymd or pa_chart alone.
            strSql += " INDEX paindex ( pa_etc2, pa_etc3, pa_ymd, pa_chart)) "
            If WSREC.DBEtc = "4" Then
                strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table only when it is missing. The key (jin_gubun, jin_num, jin_ymd) lets the
    ''' same gubun and num pair repeat under different 14-character jin_ymd values.
    ''' </summary>
    Private Sub JindanlistCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        Dim sDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If sDt.Rows.Count = 0 Then
            strSql = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql += " jin_gubun VARCHAR(2) NOT NULL, "
            strSql += " jin_num VARCHAR(10) NOT NULL, "
            strSql += " jin_ymd VARCHAR(14) NOT NULL, "
            strSql += " jin_chartnum VARCHAR(10), "
            strSql += " jin_suname VARCHAR(50), "
            strSql += " jin_maesu DOUBLE DEFAULT 0, "
            strSql += " jin_doctor VARCHAR(10), "
            strSql += " jin_saupkiho VARCHAR(2), "
            strSql += " jin_username VARCHAR(20), "
            strSql += " jin_sayongname VARCHAR(20), "
            strSql += " jin_etc1 VARCHAR(50), "
            strSql += " jin_etc2 VARCHAR(50), "
            strSql += " jin_etc3 VARCHAR(50), "
            strSql += " jin_etc4 VARCHAR(50), "
            strSql += " jin_etc5 VARCHAR(50), "
            strSql += " PRIMARY KEY (jin_gubun, jin_num, jin_ymd)) "
            If WSREC.DBEtc = "4" Then
                strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' For an existing table, SHOW KEYS returns one row per column in the PRIMARY key. Exactly two
    ''' rows trigger replacing the key with hyj_code alone; a key of one column, or of three or
    ''' more, is left unchanged. Both statements name the hyakjae table directly rather than tbName.
    ''' </summary>
    Public Sub hyakjaeCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""

        Dim sDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If sDt.Rows.Count <> 0 Then
            strSql = " SHOW KEYS FROM hyakjae WHERE Key_name = 'PRIMARY'"
            Dim sDt1 As DataTable = DB_SELECT(myCon, strSql, DbName)
            If sDt1.Rows.Count = 2 Then
                ' Dropping and adding the key in one ALTER means the table never sits without a
                ' primary key between the two steps. The new key fails if hyj_code repeats; for
                ' example, two rows sharing a hyj_code with different second key values were valid
                ' under the old key and block this one.
                strSql = " ALTER TABLE hyakjae DROP PRIMARY KEY, ADD PRIMARY KEY(hyj_code) "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
        Else
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql += " hyj_code VARCHAR(8) NOT NULL, "
            strSql += " hyj_myung VARCHAR(30) NOT NULL DEFAULT '', "
            strSql += " hyj_autoin VARCHAR(1) NOT NULL DEFAULT '', "
            strSql += " hyj_sungbun VARCHAR(255) NOT NULL DEFAULT '', "
            strSql += " hyj_yongdo VARCHAR(255) NOT NULL DEFAULT '', "
            ' Unlike the VARCHAR columns, these NOT NULL TEXT columns have no DEFAULT. What
            ' happens to an insert that omits them depends on the server's SQL mode.
            strSql += " hyj_yakri TEXT NOT NULL , "
            strSql += " hyj_chamgo TEXT NOT NULL , "
            strSql += " hyj_etc1 VARCHAR(255) NOT NULL DEFAULT '', "
            strSql += " hyj_etc2 VARCHAR(255) NOT NULL DEFAULT '', "
            strSql += " hyj_etc3 VARCHAR(255) NOT NULL DEFAULT '', "
            strSql += " hyj_etc4 VARCHAR(255) NOT NULL DEFAULT '', "
            strSql += " hyj_etc5 VARCHAR(255) NOT NULL DEFAULT '', "
            strSql += " PRIMARY KEY (hyj_code)) "
            If WSREC.DBEtc = "4" Then
                strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table only when it is missing. cc_bunryu is required but is not part of the key,
    ''' so two rows cannot differ by cc_bunryu alone.
    ''' </summary>
    Public Sub ccCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""

        Dim sDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If sDt.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql += " cc_gubun VARCHAR(2) NOT NULL, "
            strSql += " cc_code VARCHAR(8) NOT NULL, "
            strSql += " cc_bunryu VARCHAR(8) NOT NULL, "
            strSql += " cc_myung TEXT, "
            strSql += " cc_jinchal VARCHAR(2) NOT NULL, "
            strSql += " cc_username VARCHAR(8), "
            strSql += " cc_etc1 VARCHAR(255), "
            strSql += " cc_etc2 VARCHAR(255), "
            strSql += " cc_etc3 VARCHAR(255), "
            strSql += " cc_etc4 VARCHAR(255), "
            strSql += " cc_etc5 VARCHAR(255), "
            strSql += " PRIMARY KEY ( cc_gubun, cc_code, cc_jinchal )) "
            If WSREC.DBEtc = "4" Then
                strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' For an existing table, prog_dc serves as the marker for one large ALTER that adds the dc
    ''' flag and the insert, update and dc audit columns, each with a date, a user, a signature blob
    ''' and a certificate text. The emrprogindex1 check then runs separately.
    ''' </summary>
    Public Sub ProgressNoteCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""

        Dim sDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If sDt.Rows.Count <> 0 Then
            If FieldExist(sDt, "prog_dc") = False Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The index name progindex is reused, so the old index has to be dropped in the
                ' same statement before it is re-added with prog_dc as its last column. The
                ' statement presumes that progindex exists: dropping a missing index fails the
                ' whole ALTER, which leaves prog_dc absent so the next call tries again.
                strSql += " DROP INDEX progindex, "
                ' Because the column is NOT NULL with default '0', every existing row gets '0'
                ' when the column is added.
                strSql += " ADD prog_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                strSql += " ADD prog_indate VARCHAR(20) DEFAULT '', "
                strSql += " ADD prog_update VARCHAR(255) DEFAULT '', "
                strSql += " ADD prog_dcdate VARCHAR(255) DEFAULT '', "
                strSql += " ADD prog_inuser VARCHAR(20) DEFAULT '', "
                strSql += " ADD prog_upuser VARCHAR(20) DEFAULT '', "
                strSql += " ADD prog_dcuser VARCHAR(20) DEFAULT '', "
                strSql += " ADD prog_insign MEDIUMBLOB, "
                strSql += " ADD prog_upsign MEDIUMBLOB, "
                strSql += " ADD prog_dcsign MEDIUMBLOB, "
                strSql += " ADD prog_incert TEXT, "
                strSql += " ADD prog_upcert TEXT, "
                strSql += " ADD prog_dccert TEXT, "
                strSql += " ADD prog_etc6 VARCHAR(255) DEFAULT '', "
                strSql += " ADD prog_etc7 VARCHAR(255) DEFAULT '', "
                strSql += " ADD prog_etc8 VARCHAR(255) DEFAULT '', "
                strSql += " ADD prog_etc9 VARCHAR(255) DEFAULT '', "
                strSql += " ADD prog_etc10 VARCHAR(255) DEFAULT '', "
                ' The re-added index references prog_dc, which is added earlier in this same
                ' statement.
                strSql += " ADD INDEX progindex ( prog_gubun, prog_saup, prog_weibgu, prog_chart, prog_yuhyung, prog_jinchal, prog_ymd, prog_dup, prog_dc ) "
                DB_EXECUTE(myCon, strSql, DbName)
            End If

            ' IndexExist reads the schema snapshot taken before the ALTER above. That ALTER never
            ' touches emrprogindex1, so the check is still valid after it.
            If IndexExist(sDt, "emrprogindex1") = False Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' This index leads with prog_gubun, prog_chart and prog_ymd. It serves lookups by
                ' chart and date that do not specify prog_saup, which sits second in progindex and
                ' would stop that index from being used past prog_gubun.
                strSql += " ADD INDEX emrprogindex1 ( prog_gubun, prog_chart, prog_ymd, prog_time, prog_weibgu, prog_yuhyung, prog_dup, prog_dc ) "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
        Else
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' prog_auto is the surrogate key. Neither index is UNIQUE, so several rows may share
            ' the same gubun, saup, chart, ymd and dup values.
            strSql += " prog_auto BIGINT NOT NULL AUTO_INCREMENT, "
            strSql += " prog_gubun CHAR(2) NOT NULL, "
            strSql += " prog_saup VARCHAR(2) NOT NULL, "
            strSql += " prog_weibgu VARCHAR(1) NOT NULL, "
            strSql += " prog_chart VARCHAR(8) NOT NULL, "
            strSql += " prog_yuhyung VARCHAR(2) NOT NULL, "
            strSql += " prog_jinchal VARCHAR(2) NOT NULL, "
            strSql += " prog_ymd VARCHAR(8) NOT NULL, "
            strSql += " prog_dup INTEGER NOT NULL, "
            strSql += " prog_time VARCHAR(6) DEFAULT '', "
            strSql += " prog_progress TEXT, "
            strSql += " prog_rtf TEXT, "
            strSql += " prog_username VARCHAR(20) DEFAULT '', "
            strSql += " prog_etc1 VARCHAR(255) DEFAULT '', "
            strSql += " prog_etc2 VARCHAR(255) DEFAULT '', "
            strSql += " prog_etc3 VARCHAR(255) DEFAULT '', "
            strSql += " prog_etc4 VARCHAR(255) DEFAULT '', "
            strSql += " prog_etc5 VARCHAR(255) DEFAULT '', "
            ' A fresh table carries the dc flag and audit columns from the start. Because of that,
            ' the prog_dc marker is present and the upgrade ALTER is skipped on later calls.
            strSql += " prog_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            strSql += " prog_indate VARCHAR(20) DEFAULT '', "
            strSql += " prog_update VARCHAR(255) DEFAULT '', "
            strSql += " prog_dcdate VARCHAR(255) DEFAULT '', "
            strSql += " prog_inuser VARCHAR(20) DEFAULT '', "
            strSql += " prog_upuser VARCHAR(20) DEFAULT '', "
            strSql += " prog_dcuser VARCHAR(20) DEFAULT '', "
            strSql += " prog_insign MEDIUMBLOB, "
            strSql += " prog_upsign MEDIUMBLOB, "
            strSql += " prog_dcsign MEDIUMBLOB, "
            strSql += " prog_incert TEXT, "
            strSql += " prog_upcert TEXT, "
            strSql += " prog_dccert TEXT, "
            strSql += " prog_etc6 VARCHAR(255) DEFAULT '', "
            strSql += " prog_etc7 VARCHAR(255) DEFAULT '', "
            strSql += " prog_etc8 VARCHAR(255) DEFAULT '', "
            strSql += " prog_etc9 VARCHAR(255) DEFAULT '', "
            strSql += " prog_etc10 VARCHAR(255) DEFAULT '', "
            ' Both indexes are defined at creation time, so a fresh table already matches an
            ' upgraded one and neither ALTER fires on the next call.
            strSql += " PRIMARY KEY ( prog_auto ), "
            strSql += " INDEX progindex ( prog_gubun, prog_saup, prog_weibgu, prog_chart, prog_yuhyung, prog_jinchal, prog_ymd, prog_dup, prog_dc ), "
            strSql += " INDEX emrprogindex1 ( prog_gubun, prog_chart, prog_ymd, prog_time, prog_weibgu, prog_yuhyung, prog_dup, prog_dc )) "
            If WSREC.DBEtc = "4" Then
                strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

End Class
