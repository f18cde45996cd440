' Ensures that the tables used by this part of the program exist on a MySQL or MariaDB server,
' with one private method per table and all of them taking a connection, a database name and a
' table name. Each method first reads the table's column schema through TableSchema_SetDataTable.
' An empty result means the table is absent, so the method builds a CREATE TABLE IF NOT EXISTS
' statement by string concatenation and runs it through DB_EXECUTE, adding an Aria engine clause
' when WSREC.DBEtc equals "4". Several methods also upgrade an existing table: FieldExist checks
' that same schema snapshot for a marker column, and ALTER TABLE statements add whatever is
' missing.
Option Strict OFF
Option Explicit On

Imports MySql
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.Rendering
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class clsConnection


    ''' <summary>
    ''' Creates the table keyed on the pair yc_jinchal and yc_code, so each code can hold one colour
    ''' string per yc_jinchal value; an existing table is left as it is whatever its columns, since
    ''' this method has no upgrade branch.
    ''' </summary>
    Private Sub YsColorCreate(myCon As MySqlConnection, DbName As String, tbName As String)  '약속칼라
        Dim strSql As String = ""
        ' These schema rows are the only existence test, and a row count of zero is read as a
        ' missing table; the IF NOT EXISTS clause means the CREATE changes nothing if the table
        ' turns out to exist anyway.
        Dim result As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If result.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql = strSql & " yc_jinchal VARCHAR(2) NOT NULL, "
            strSql = strSql & " yc_code VARCHAR(8) NOT NULL, "
            strSql = strSql & " yc_color VARCHAR(20) DEFAULT '', "
            strSql = strSql & " PRIMARY KEY ( yc_jinchal, yc_code ))  "
            ' Table options must follow the closing parenthesis of the column list, which is why
            ' this clause is appended after the PRIMARY KEY line; Aria with Transactional=0 and
            ' page row format is a MariaDB engine, so it is used only when DBEtc is "4", and every
            ' other value leaves the server's default engine.
            If WSREC.DBEtc = "4" Then
                strSql = strSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' The database and table names are joined into the SQL text unquoted, so both must be
            ' plain identifiers without spaces or reserved words.
            DB_EXECUTE(myCon, strSql, DbName)
        End If

    End Sub


    ''' <summary>
    ''' Creates a table whose rows are identified by a date string, an integer ir_ilyun and an
    ''' integer ir_dup, so the same ir_ymd and ir_ilyun pair can repeat with different ir_dup
    ''' values; like the other create-only methods, it never alters an existing table.
    ''' </summary>
    Private Sub InRollCreate(myCon As MySqlConnection, DbName As String, tbName As String)  '검사 Table
        Dim strSql As String = ""
        Dim result As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If result.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql = strSql & " ir_ymd VARCHAR(8) NOT NULL, "
            strSql = strSql & " ir_ilyun INTEGER NOT NULL, "
            strSql = strSql & " ir_dup INTEGER NOT NULL, "
            strSql = strSql & " ir_saup VARCHAR(2) DEFAULT '', "
            strSql = strSql & " ir_weibgu VARCHAR(1) DEFAULT '', "
            strSql = strSql & " ir_chart VARCHAR(8) DEFAULT '', "
            strSql = strSql & " ir_yuhyung VARCHAR(2) DEFAULT '', "
            strSql = strSql & " ir_jinchal VARCHAR(2) DEFAULT '', "
            strSql = strSql & " PRIMARY KEY ( ir_ymd, ir_ilyun, ir_dup ), "
            ' The secondary index covers five columns in this order, so a query filtering on
            ' ir_saup alone, or on ir_saup plus ir_weibgu, can use it. Under the leftmost-prefix
            ' rule of B-tree indexes, a query filtering only on ir_chart cannot.
            strSql = strSql & " INDEX irindex (ir_saup, ir_weibgu, ir_chart, ir_yuhyung, ir_jinchal ))  "
            If WSREC.DBEtc = "4" Then
                strSql = strSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the or_ table or brings an older copy up to date; the ELSE branch runs two
    ''' independent upgrades against the schema snapshot read once at the start, so a table missing
    ''' both or_dc and or_eymd goes through both in order.
    ''' </summary>
    Private Sub OdrCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        Dim result As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If result.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' or_auto is the only key that identifies a row; emrodrindex below is not UNIQUE, so
            ' duplicate combinations of the business columns are accepted.
            strSql = strSql & " or_auto BIGINT NOT NULL AUTO_INCREMENT, "
            strSql = strSql & " or_saup VARCHAR(2) NOT NULL, "
            strSql = strSql & " or_chart VARCHAR(8) NOT NULL, "
            strSql = strSql & " or_ibymd VARCHAR(8) NOT NULL, "
            strSql = strSql & " or_ymd VARCHAR(8) NOT NULL, "
            strSql = strSql & " or_eymd VARCHAR(8) NOT NULL, "
            strSql = strSql & " or_gubun VARCHAR(1) NOT NULL, "
            strSql = strSql & " or_dup INTEGER NOT NULL, "
            strSql = strSql & " or_code VARCHAR(8) DEFAULT '', "
            strSql = strSql & " or_myung VARCHAR(100) DEFAULT '', "
            strSql = strSql & " or_ilto DOUBLE DEFAULT 0, "
            strSql = strSql & " or_haesu INTEGER DEFAULT 0, "
            strSql = strSql & " or_chongto INTEGER DEFAULT 0, "
            strSql = strSql & " or_yongbup VARCHAR(100) DEFAULT '', "
            strSql = strSql & " or_chamgo VARCHAR(60) DEFAULT '', "
            strSql = strSql & " or_hcode VARCHAR(2) DEFAULT '', "
            strSql = strSql & " or_mcode VARCHAR(2) DEFAULT '', "
            strSql = strSql & " or_username VARCHAR(20) DEFAULT '', "
            ' or_dc is NOT NULL with default '0', so an insert that omits it stores '0'; it is
            ' also the last column of emrodrindex on a freshly created table.
            strSql = strSql & " or_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            strSql = strSql & " or_indate VARCHAR(20) DEFAULT '', "
            strSql = strSql & " or_update VARCHAR(20) DEFAULT '', "
            strSql = strSql & " or_dcdate VARCHAR(20) DEFAULT '', "
            strSql = strSql & " or_upuser VARCHAR(20) DEFAULT '', "
            strSql = strSql & " or_dcuser VARCHAR(20) DEFAULT '', "
            ' The three MEDIUMBLOB and three TEXT columns have no DEFAULT clause, so an insert
            ' that omits them stores NULL.
            strSql = strSql & " or_insign MEDIUMBLOB, "
            strSql = strSql & " or_upsign MEDIUMBLOB, "
            strSql = strSql & " or_dcsign MEDIUMBLOB, "
            strSql = strSql & " or_incert TEXT, "
            strSql = strSql & " or_upcert TEXT, "
            strSql = strSql & " or_dccert TEXT, "
            strSql = strSql & " or_etc1 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " or_etc2 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " or_etc3 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " or_etc4 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " or_etc5 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " PRIMARY KEY ( or_auto ), "
            ' On a freshly created table this index holds or_ibymd and or_dc but not or_eymd,
            ' while the upgrade path ends with the column list built in the or_eymd step, so
            ' emrodrindex can differ between databases.
            strSql = strSql & " INDEX emrodrindex ( or_saup, or_chart, or_ibymd, or_ymd, or_gubun, or_dup, or_dc )) "
            If WSREC.DBEtc = "4" Then
                strSql = strSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        Else
            ' A missing or_dc is taken to mean that none of the columns in this statement exist
            ' yet; they are all added together, so a table that already has or_dc is treated as
            ' having the rest.
            If FieldExist(result, "or_dc") = False Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Dropping the old primary key, adding or_auto and adding the new primary key must
                ' happen in one ALTER, because MySQL rejects an AUTO_INCREMENT column that is not
                ' part of a key. FIRST places or_auto as the first column, and existing rows
                ' receive sequential values; for example, a table with 3 rows gets or_auto 1, 2
                ' and 3.
                strSql = strSql & " DROP PRIMARY KEY, "
                strSql = strSql & " ADD or_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                strSql = strSql & " ADD or_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                strSql = strSql & " ADD or_indate VARCHAR(20) DEFAULT '', "
                strSql = strSql & " ADD or_update VARCHAR(20) DEFAULT '', "
                strSql = strSql & " ADD or_dcdate VARCHAR(20) DEFAULT '', "
                strSql = strSql & " ADD or_upuser VARCHAR(20) DEFAULT '', "
                strSql = strSql & " ADD or_dcuser VARCHAR(20) DEFAULT '', "
                strSql = strSql & " ADD or_insign MEDIUMBLOB, "
                strSql = strSql & " ADD or_upsign MEDIUMBLOB, "
                strSql = strSql & " ADD or_dcsign MEDIUMBLOB, "
                strSql = strSql & " ADD or_incert TEXT, "
                strSql = strSql & " ADD or_upcert TEXT, "
                strSql = strSql & " ADD or_dccert TEXT, "
                strSql = strSql & " ADD or_etc1 VARCHAR(255) DEFAULT '', "
                strSql = strSql & " ADD or_etc2 VARCHAR(255) DEFAULT '', "
                strSql = strSql & " ADD or_etc3 VARCHAR(255) DEFAULT '', "
                strSql = strSql & " ADD or_etc4 VARCHAR(255) DEFAULT '', "
                strSql = strSql & " ADD or_etc5 VARCHAR(255) DEFAULT '', "
                strSql = strSql & " ADD PRIMARY KEY ( or_auto ) "
                DB_EXECUTE(myCon, strSql, DbName)
                ' The index is added in its own statement, so an older table that already has
                ' emrodrindex still receives the columns above.
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                strSql = strSql & " ADD INDEX emrodrindex ( or_saup, or_chart, or_ibymd, or_ymd, or_gubun, or_dup, or_dc ) "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            ' Rebuilds emrodrindex so that it includes or_eymd. The index is dropped first because
            ' the same index name cannot be added twice, and the DROP needs emrodrindex to exist;
            ' when the or_dc block has just run, it has added it. Existing rows receive '99991231'
            ' in or_eymd, placed right after or_ymd. For example, a table lacking both columns
            ' runs three ALTERs and ends with the index (or_saup, or_chart, or_ymd, or_eymd,
            ' or_gubun, or_dup).
            If FieldExist(result, "or_eymd") = False Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                strSql = strSql & " DROP INDEX emrodrindex, "
                strSql = strSql & " ADD or_eymd VARCHAR(8) DEFAULT '99991231' AFTER or_ymd, "
                strSql = strSql & " ADD INDEX emrodrindex ( or_saup, or_chart, or_ymd, or_eymd, or_gubun, or_dup ) "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the bar_ table keyed on bar_barno, a string of up to 15 characters; there is no
    ''' upgrade branch, so column changes made here reach only newly created tables.
    ''' </summary>
    Private Sub BarListCreate(myCon As MySqlConnection, DbName As String, tbName As String)  '검사 Table
        Dim strSql As String = ""
        Dim result As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If result.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql = strSql & " bar_barno VARCHAR(15) NOT NULL, "
            strSql = strSql & " bar_ymd VARCHAR(8) DEFAULT '', "
            strSql = strSql & " bar_gdauto BIGINT DEFAULT 0, "
            strSql = strSql & " bar_bartype VARCHAR(20) DEFAULT '', "
            strSql = strSql & " bar_sampletype VARCHAR(100) DEFAULT '', "
            strSql = strSql & " bar_samplemyung VARCHAR(255) DEFAULT '', "
            strSql = strSql & " bar_midcode VARCHAR(255) DEFAULT '', "
            strSql = strSql & " bar_barcode VARCHAR(255) DEFAULT '', "
            strSql = strSql & " bar_key VARCHAR(40) DEFAULT '', "
            strSql = strSql & " bar_labs VARCHAR(255) DEFAULT '', "
            strSql = strSql & " bar_etc1 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " bar_etc2 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " PRIMARY KEY ( bar_barno ), "
            ' bar_gdauto has its own index for lookups by that number, and emrbarindex1 serves
            ' searches by bar_key, optionally narrowed by bar_ymd; neither index is UNIQUE, so
            ' both allow duplicates.
            strSql = strSql & " INDEX emrbarindex ( bar_gdauto ), "
            strSql = strSql & " INDEX emrbarindex1 ( bar_key, bar_ymd )) "
            If WSREC.DBEtc = "4" Then
                strSql = strSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the bi_ table with one row per bi_barno. The flag columns bi_used, bi_conformed and
    ''' bi_disused hold single characters that default to '0'. The date-like fields are VARCHAR(14)
    ''' strings rather than date types, so ordering and comparison on them are textual.
    ''' </summary>
    Private Sub BloodInCreate(myCon As MySqlConnection, DbName As String, tbName As String)  '혈액칩 입고
        Dim strSql As String = ""
        Dim result As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If result.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql = strSql & " bi_barno VARCHAR(20) NOT NULL, "
            strSql = strSql & " bi_used VARCHAR(1) DEFAULT '0', "
            strSql = strSql & " bi_conformed VARCHAR(1) DEFAULT '0', "
            strSql = strSql & " bi_type VARCHAR(10) DEFAULT '', "
            strSql = strSql & " bi_abotype VARCHAR(10) DEFAULT '', "
            strSql = strSql & " bi_rhotype VARCHAR(1) DEFAULT '', "
            strSql = strSql & " bi_unit VARCHAR(20) DEFAULT '', "
            strSql = strSql & " bi_danwi VARCHAR(20) DEFAULT '', "
            strSql = strSql & " bi_inymd VARCHAR(14) DEFAULT '', "
            strSql = strSql & " bi_validymd VARCHAR(14) DEFAULT '', "
            strSql = strSql & " bi_outymd VARCHAR(14) DEFAULT '', "
            strSql = strSql & " bi_testymd VARCHAR(14) DEFAULT '', "
            strSql = strSql & " bi_disused VARCHAR(1) DEFAULT '0', "
            strSql = strSql & " bi_disusedcause VARCHAR(255) DEFAULT '', "
            strSql = strSql & " bi_tester VARCHAR(20) DEFAULT '', "
            strSql = strSql & " bi_etc1 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " bi_etc2 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " bi_etc3 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " PRIMARY KEY ( bi_barno ))  "
            If WSREC.DBEtc = "4" Then
                strSql = strSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the bo_ table or, for an existing one lacking bo_dc, adds the block of columns from
    ''' bo_dc to bo_etc10. ADD without FIRST or AFTER appends each column at the end in the order
    ''' given, which matches the end of the CREATE list, so both paths end with the same column
    ''' layout.
    ''' </summary>
    Private Sub BloodOutCreate(myCon As MySqlConnection, DbName As String, tbName As String)  '혈액칩 불출
        Dim strSql As String = ""
        Dim result As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If result.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' bo_auto numbers every row; bo_jrauto and bo_jyauto default to 0, so a row inserted
            ' without them carries 0 rather than NULL.
            strSql = strSql & " bo_auto BIGINT NOT NULL AUTO_INCREMENT, "
            strSql = strSql & " bo_jrauto BIGINT DEFAULT 0, "
            strSql = strSql & " bo_jyauto BIGINT DEFAULT 0, "
            strSql = strSql & " bo_key VARCHAR(40) DEFAULT '', "
            strSql = strSql & " bo_dup INTEGER DEFAULT 0, "
            strSql = strSql & " bo_chk VARCHAR(1) DEFAULT '0', "
            strSql = strSql & " bo_yscode VARCHAR(8) DEFAULT '', "
            strSql = strSql & " bo_myung VARCHAR(60) DEFAULT '', "
            strSql = strSql & " bo_outymd VARCHAR(14) DEFAULT '', "
            strSql = strSql & " bo_barno VARCHAR(20) DEFAULT '', "
            strSql = strSql & " bo_suname VARCHAR(50) DEFAULT '', "
            strSql = strSql & " bo_sex VARCHAR(1) DEFAULT '', "
            strSql = strSql & " bo_nai VARCHAR(3) DEFAULT '', "
            strSql = strSql & " bo_jumin VARCHAR(48) DEFAULT '', "
            strSql = strSql & " bo_byungsil VARCHAR(16) DEFAULT '', "
            strSql = strSql & " bo_abotype VARCHAR(10) DEFAULT '', "
            strSql = strSql & " bo_rhotype VARCHAR(1) DEFAULT '', "
            strSql = strSql & " bo_tester VARCHAR(20) DEFAULT '', "
            strSql = strSql & " bo_accepter VARCHAR(20) DEFAULT '', "
            strSql = strSql & " bo_etc1 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " bo_etc2 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " bo_etc3 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " bo_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            strSql = strSql & " bo_oilto DOUBLE DEFAULT 0, "
            strSql = strSql & " bo_opdate VARCHAR(20) DEFAULT '', "
            strSql = strSql & " bo_opuser VARCHAR(20) DEFAULT '', "
            strSql = strSql & " bo_acuser VARCHAR(20) DEFAULT '', "
            strSql = strSql & " bo_opsign MEDIUMBLOB, "
            strSql = strSql & " bo_acsign MEDIUMBLOB, "
            strSql = strSql & " bo_opcert TEXT, "
            strSql = strSql & " bo_accert TEXT, "
            strSql = strSql & " bo_etc4 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " bo_etc5 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " bo_etc6 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " bo_etc7 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " bo_etc8 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " bo_etc9 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " bo_etc10 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " PRIMARY KEY ( bo_auto ), "
            strSql = strSql & " INDEX emrboindex ( bo_jrauto, bo_jyauto ), "
            ' emrboindex1 ends with bo_dc, so a lookup by bo_key and bo_dup can also filter on
            ' bo_dc from the index alone.
            strSql = strSql & " INDEX emrboindex1 ( bo_key, bo_dup, bo_dc )) "
            If WSREC.DBEtc = "4" Then
                strSql = strSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        Else
            If FieldExist(result, "bo_dc") = False Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' emrboindex1 is dropped and re-added in this statement because its new definition
                ' includes bo_dc, which does not exist until this ALTER adds it; MySQL applies the
                ' whole ALTER at once, so the DROP frees the name for the ADD INDEX at the end.
                strSql = strSql & " DROP INDEX emrboindex1, "
                strSql = strSql & " ADD bo_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                strSql = strSql & " ADD bo_oilto DOUBLE DEFAULT 0, "
                strSql = strSql & " ADD bo_opdate VARCHAR(20) DEFAULT '', "
                strSql = strSql & " ADD bo_opuser VARCHAR(20) DEFAULT '', "
                strSql = strSql & " ADD bo_acuser VARCHAR(20) DEFAULT '', "
                strSql = strSql & " ADD bo_opsign MEDIUMBLOB, "
                strSql = strSql & " ADD bo_acsign MEDIUMBLOB, "
                strSql = strSql & " ADD bo_opcert TEXT, "
                strSql = strSql & " ADD bo_accert TEXT, "
                strSql = strSql & " ADD bo_etc4 VARCHAR(255) DEFAULT '', "
                strSql = strSql & " ADD bo_etc5 VARCHAR(255) DEFAULT '', "
                strSql = strSql & " ADD bo_etc6 VARCHAR(255) DEFAULT '', "
                strSql = strSql & " ADD bo_etc7 VARCHAR(255) DEFAULT '', "
                strSql = strSql & " ADD bo_etc8 VARCHAR(255) DEFAULT '', "
                strSql = strSql & " ADD bo_etc9 VARCHAR(255) DEFAULT '', "
                strSql = strSql & " ADD bo_etc10 VARCHAR(255) DEFAULT '', "
                strSql = strSql & " ADD INDEX emrboindex1 ( bo_key, bo_dup, bo_dc ) "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Creates the bb_ table keyed on bb_index plus bb_code, so a given bb_code can appear once
    ''' under each single-character bb_index.
    ''' </summary>
    Private Sub BloodBaseCreate(myCon As MySqlConnection, DbName As String, tbName As String)  '혈액칩 기본값
        Dim strSql As String = ""
        Dim result As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If result.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql = strSql & " bb_index VARCHAR(1) NOT NULL, "
            strSql = strSql & " bb_code VARCHAR(20) NOT NULL, "
            strSql = strSql & " bb_myung VARCHAR(80) DEFAULT '', "
            strSql = strSql & " bb_type VARCHAR(10) DEFAULT '', "
            strSql = strSql & " bb_unit VARCHAR(10) DEFAULT '', "
            strSql = strSql & " bb_danwi VARCHAR(20) DEFAULT '', "
            strSql = strSql & " bb_etc1 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " bb_etc2 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " bb_etc3 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " PRIMARY KEY ( bb_index, bb_code ))  "
            If WSREC.DBEtc = "4" Then
                strSql = strSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates a small table keyed on bo_kiho, with every other column defaulting to an empty
    ''' string.
    ''' </summary>
    Private Sub BoCreate(myCon As MySqlConnection, DbName As String, tbName As String)  '병원
        Dim strSql As String = ""
        Dim result As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If result.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql = strSql & " bo_kiho VARCHAR(10) NOT NULL, "
            strSql = strSql & " bo_myung VARCHAR(100) DEFAULT '', "
            strSql = strSql & " bo_juso VARCHAR(200) DEFAULT '', "
            strSql = strSql & " bo_etc1 VARCHAR(30) DEFAULT '', "
            strSql = strSql & " bo_etc2 VARCHAR(30) DEFAULT '', "
            strSql = strSql & " PRIMARY KEY ( bo_kiho ))  "
            If WSREC.DBEtc = "4" Then
                strSql = strSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates a table keyed on bo_kiho plus bo_chart, so one bo_kiho can hold many bo_chart rows;
    ''' apart from the two key columns, every column defaults to an empty string.
    ''' </summary>
    Private Sub rBoCreate(myCon As MySqlConnection, DbName As String, tbName As String)  '병원
        Dim strSql As String = ""
        Dim result As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If result.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql = strSql & " bo_kiho VARCHAR(10) NOT NULL, "
            strSql = strSql & " bo_chart VARCHAR(8) NOT NULL , "
            strSql = strSql & " bo_myung VARCHAR(100) DEFAULT '', "
            strSql = strSql & " bo_jongbl VARCHAR(1) DEFAULT '', "
            strSql = strSql & " bo_suname VARCHAR(50) DEFAULT '', "
            strSql = strSql & " bo_sex char(2) DEFAULT '', "
            strSql = strSql & " bo_nai VARCHAR(5) DEFAULT '', "
            strSql = strSql & " bo_juso VARCHAR(100) DEFAULT '', "
            strSql = strSql & " bo_ibymd char(8) DEFAULT '', "
            strSql = strSql & " bo_teymd char(8) DEFAULT '',  "
            strSql = strSql & " bo_etc1 VARCHAR(100) DEFAULT '', "
            strSql = strSql & " bo_etc2 VARCHAR(100) DEFAULT '', "
            strSql = strSql & " bo_etc3 VARCHAR(100) DEFAULT '', "
            strSql = strSql & " PRIMARY KEY ( bo_kiho, bo_chart )) "
            If WSREC.DBEtc = "4" Then
                strSql = strSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Same columns and key as rBoCreate, but without DEFAULT clauses, so any column omitted on
    ''' insert is stored as NULL instead of '', and code reading such a row receives DBNull for it.
    ''' </summary>
    Private Sub rrBoCreate(myCon As MySqlConnection, DbName As String, tbName As String)  '병원
        Dim strSql As String = ""
        Dim result As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If result.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql = strSql & " bo_kiho VARCHAR(10) NOT NULL, "
            strSql = strSql & " bo_chart VARCHAR(8) NOT NULL, "
            strSql = strSql & " bo_myung VARCHAR(100), "
            strSql = strSql & " bo_jongbl VARCHAR(1), "
            strSql = strSql & " bo_suname VARCHAR(50), "
            strSql = strSql & " bo_sex char(2), "
            strSql = strSql & " bo_nai VARCHAR(5), "
            strSql = strSql & " bo_juso VARCHAR(100), "
            strSql = strSql & " bo_ibymd char(8), "
            strSql = strSql & " bo_teymd char(8),  "
            strSql = strSql & " bo_etc1 VARCHAR(100), "
            strSql = strSql & " bo_etc2 VARCHAR(100), "
            strSql = strSql & " bo_etc3 VARCHAR(100), "
            strSql = strSql & " PRIMARY KEY ( bo_kiho, bo_chart )) "
            If WSREC.DBEtc = "4" Then
                strSql = strSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If

    End Sub


    ''' <summary>
    ''' Creates the em_ table keyed on em_mccode plus em_dup, so each em_mccode holds a list of rows
    ''' numbered by em_dup.
    ''' </summary>
    Private Sub ExamMcCreate(myCon As MySqlConnection, DbName As String, tbName As String)  '검진 Master 
        Dim strSql As String = ""
        Dim result As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If result.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql = strSql & " em_mccode VARCHAR(10) NOT NULL, "
            strSql = strSql & " em_dup INTEGER NOT NULL, "
            strSql = strSql & " em_mcmyung VARCHAR(60) DEFAULT '', "
            strSql = strSql & " em_gubun VARCHAR(2) DEFAULT '', "
            strSql = strSql & " em_examcode VARCHAR(10) DEFAULT '', "
            strSql = strSql & " em_yscode VARCHAR(8) DEFAULT '', "
            strSql = strSql & " em_ysmyung VARCHAR(80) DEFAULT '', "
            strSql = strSql & " em_ilto DOUBLE DEFAULT 0, "
            strSql = strSql & " em_haesu INTEGER DEFAULT 0, "
            strSql = strSql & " em_chongto INTEGER DEFAULT 0, "
            strSql = strSql & " em_examtype VARCHAR(10) DEFAULT '', "
            strSql = strSql & " em_yongbup VARCHAR(100) DEFAULT '', "
            strSql = strSql & " em_chamgo VARCHAR(255) DEFAULT '', "
            strSql = strSql & " em_username VARCHAR(20) DEFAULT '', "
            strSql = strSql & " em_etc1 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " em_etc2 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " em_etc3 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " em_etc4 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " em_etc5 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " em_etc6 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " em_etc7 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " em_etc8 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " em_etc9 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " em_etc10 VARCHAR(255) DEFAULT '', "
            strSql = strSql & " PRIMARY KEY ( em_mccode, em_dup ))  "
            If WSREC.DBEtc = "4" Then
                strSql = strSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        Else
            ' em_etc6 serves as the marker for all five columns em_etc6 through em_etc10, which
            ' are added together. This statement names the table without the DbName prefix, so it
            ' acts on the table of that name in whichever database unqualified names resolve to on
            ' this connection.
            If FieldExist(result, "em_etc6") = False Then
                strSql = " ALTER TABLE " & tbName
                strSql = strSql & " ADD COLUMN em_etc6 VARCHAR(255) DEFAULT '', "
                strSql = strSql & " ADD COLUMN em_etc7 VARCHAR(255) DEFAULT '', "
                strSql = strSql & " ADD COLUMN em_etc8 VARCHAR(255) DEFAULT '', "
                strSql = strSql & " ADD COLUMN em_etc9 VARCHAR(255) DEFAULT '', "
                strSql = strSql & " ADD COLUMN em_etc10 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the ep_ table keyed on ep_examno, or upgrades an existing one in two independent
    ''' steps checked against the same schema snapshot; a table missing both marker columns receives
    ''' both ALTERs, in order.
    ''' </summary>
    Private Sub ExamPatCreate(myCon As MySqlConnection, DbName As String, tbName As String)  '검진명단
        Dim strSql As String = ""
        Dim result As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If result.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql = strSql & " ep_examno VARCHAR(8) NOT NULL, "
            strSql = strSql & " ep_name VARCHAR(50) DEFAULT '', "
            strSql = strSql & " ep_jumin VARCHAR(48) DEFAULT '', "
            strSql = strSql & " ep_tel VARCHAR(20) DEFAULT '', "
            strSql = strSql & " ep_post VARCHAR(6) DEFAULT '', "
            strSql = strSql & " ep_juso VARCHAR(80) DEFAULT '', "
            strSql = strSql & " ep_bunji VARCHAR(80) DEFAULT '', "
            strSql = strSql & " ep_saupkiho VARCHAR(11) DEFAULT '', "
            strSql = strSql & " ep_saupmyung VARCHAR(60) DEFAULT '', "
            strSql = strSql & " ep_hphone VARCHAR(20) DEFAULT '', "
            strSql = strSql & " ep_email VARCHAR(30) DEFAULT '', "
            strSql = strSql & " ep_examcode VARCHAR(10) DEFAULT '', "
            strSql = strSql & " ep_fymd VARCHAR(8) DEFAULT '', "
            strSql = strSql & " ep_lymd VARCHAR(8) DEFAULT '', "
            strSql = strSql & " ep_chamgo TEXT, "
            strSql = strSql & " ep_username VARCHAR(20) DEFAULT '', "
            strSql = strSql & " ep_etc1 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " ep_etc2 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " ep_etc3 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " ep_etc4 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " ep_etc5 VARCHAR(80) DEFAULT '', "
            ' ep_enctype defaults to 'Y' on both the create and the upgrade path, so rows that
            ' existed before the upgrade also read 'Y'.
            strSql = strSql & " ep_enctype VARCHAR(1) DEFAULT 'Y', "    '주민번호 암호화 유무
            strSql = strSql & " ep_birthday VARCHAR(8) DEFAULT '', "   '생년월일
            strSql = strSql & " ep_sex VARCHAR(1) DEFAULT '', "   '성별
            strSql = strSql & " PRIMARY KEY ( ep_examno ))  "
            If WSREC.DBEtc = "4" Then
                strSql = strSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        Else
            If FieldExist(result, "ep_enctype") = False Then
                strSql = " ALTER TABLE " & tbName & " "
                strSql = strSql & " ADD ep_enctype VARCHAR(1) DEFAULT 'Y', "
                ' The same statement redefines ep_jumin as VARCHAR(48) NOT NULL, so under strict
                ' SQL mode the existing ep_jumin values must be non-null and at most 48 characters
                ' for this ALTER to succeed.
                strSql = strSql & " MODIFY ep_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            ' ep_birthday is the marker for both ep_birthday and ep_sex, which are added together,
            ' so ep_sex is added only when ep_birthday is also missing.
            If FieldExist(result, "ep_birthday") = False Then
                strSql = " ALTER TABLE " & tbName & " "
                strSql = strSql & " ADD ep_birthday VARCHAR(8) DEFAULT '', "
                strSql = strSql & " ADD ep_sex VARCHAR(1) DEFAULT '' "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the el_ table keyed on el_ymd plus el_examno, so each el_examno can have one row per
    ''' date string; the upgrade steps below follow the same pattern as ExamPatCreate.
    ''' </summary>
    Private Sub ExamListCreate(myCon As MySqlConnection, DbName As String, tbName As String)  '검진명단
        Dim strSql As String = ""
        Dim result As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If result.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql = strSql & " el_ymd VARCHAR(8) NOT NULL, "
            strSql = strSql & " el_examno VARCHAR(8) NOT NULL, "
            strSql = strSql & " el_chk VARCHAR(1) DEFAULT '', "
            strSql = strSql & " el_end VARCHAR(1) DEFAULT '', "
            strSql = strSql & " el_time VARCHAR(6) DEFAULT '', "
            strSql = strSql & " el_name VARCHAR(50) DEFAULT '', "
            strSql = strSql & " el_jumin VARCHAR(48) DEFAULT '', "
            strSql = strSql & " el_sex VARCHAR(1) DEFAULT '', "
            strSql = strSql & " el_nai VARCHAR(3) DEFAULT '', "
            strSql = strSql & " el_examcode VARCHAR(10) DEFAULT '', "
            strSql = strSql & " el_endymd VARCHAR(8) DEFAULT '', "
            strSql = strSql & " el_chamgo TEXT, "
            strSql = strSql & " el_username VARCHAR(20) DEFAULT '', "
            strSql = strSql & " el_etc1 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " el_etc2 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " el_etc3 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " el_etc4 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " el_etc5 VARCHAR(80) DEFAULT '', "
            strSql = strSql & " el_enctype VARCHAR(1) DEFAULT 'Y', "    '주민번호 암호화 유무
            strSql = strSql & " el_birthday VARCHAR(8) DEFAULT '', "   '생년월일
            strSql = strSql & " PRIMARY KEY ( el_ymd, el_examno ))  "
            If WSREC.DBEtc = "4" Then
                strSql = strSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        Else
            If FieldExist(result, "el_enctype") = False Then
                strSql = " ALTER TABLE " & tbName & " "
                strSql = strSql & " ADD el_enctype VARCHAR(1) DEFAULT 'Y', "
                ' As with ep_jumin, under strict SQL mode the existing el_jumin values must be
                ' non-null and at most 48 characters for this MODIFY to succeed.
                strSql = strSql & " MODIFY el_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            ' Only el_birthday is added at this step, with an empty default, so rows already in
            ' the table read '' there.
            If FieldExist(result, "el_birthday") = False Then
                strSql = " ALTER TABLE " & tbName & " "
                strSql = strSql & " ADD el_birthday VARCHAR(8) DEFAULT '' "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
        End If

    End Sub

End Class
