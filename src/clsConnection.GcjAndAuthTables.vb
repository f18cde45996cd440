' Creates, and for some tables upgrades, MySQL or MariaDB tables. Each Sub handles one table and
' takes an open connection, a database name and a table name. Every method first calls
' TableSchema_SetDataTable and treats an empty result as a missing table, and only then sends a
' CREATE TABLE IF NOT EXISTS statement. Methods with an upgrade path instead test FieldExist for a
' sentinel column and run ALTER TABLE when it is absent, so a rerun on an up-to-date table does
' nothing. All statements go through DB_EXECUTE, and the shared setting WSREC.DBEtc decides the
' engine clause.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports cspVarSetup.clsVarSetup
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the table only when the schema lookup returns no rows. An existing table is left as
    ''' it is, with no column checks, so columns added to this list later would not reach databases
    ''' that already hold the table.
    ''' </summary>
    Private Sub DpCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""

        ' The schema result doubles as an existence test: zero column rows means the table is
        ' absent. IF NOT EXISTS in the statement is a second guard, so the statement is harmless
        ' if run against a table the lookup missed.
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " dp_gubun VARCHAR(2) NOT NULL, "
            SQL &= " dp_code VARCHAR(2) NOT NULL, "
            SQL &= " dp_yoyangkiho VARCHAR(8)  DEFAULT '', "
            SQL &= " dp_myung VARCHAR(100) DEFAULT '', "
            SQL &= " dp_chamgo VARCHAR(255) DEFAULT '', "
            SQL &= " dp_autoseek VARCHAR(1) DEFAULT '0', "       '//실검진 추가 2014.05.09
            SQL &= " dp_homepage VARCHAR(255) DEFAULT '', "
            SQL &= " dp_id VARCHAR(30) DEFAULT '', "
            SQL &= " dp_password VARCHAR(30) DEFAULT '', "
            SQL &= " dp_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " dp_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " dp_etc3 VARCHAR(255) DEFAULT '', "
            ' The composite key makes each (dp_gubun, dp_code) pair unique. The closing
            ' parenthesis here ends the column list, so any table options must be appended after
            ' it.
            SQL &= " PRIMARY KEY( dp_gubun, dp_code ))  "

            ' Table options follow the column list in MySQL syntax, which is why the engine clause
            ' is concatenated last. Only when DBEtc is "4" does the table get the Aria engine with
            ' page row format and Transactional=0. With any other value no ENGINE clause is sent
            ' and the server default engine applies.
            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Single-column table keyed by echart_chart, so each chart value can be stored at most once.
    ''' Like DpCreate, it has no upgrade branch.
    ''' </summary>
    Private Sub EChartCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " echart_chart VARCHAR(8) NOT NULL, "
            SQL &= " PRIMARY KEY ( echart_chart)) "

            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Has two paths. An existing table lacking gsm_symd is migrated in place through four separate
    ''' ALTER statements. A missing table is created directly in the final layout. Both paths must
    ''' end with the same columns and the key (gsm_code, gsm_gubun, gsm_symd).
    ''' </summary>
    Private Sub GsmCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            ' Only gsm_symd is tested. Its absence is taken to mean that gsm_eymd, gsm_jungji and
            ' gsm_indanga are absent too, since all four are added in this one statement.
            If Not FieldExist(dt, "gsm_symd") Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Existing rows receive the defaults: for example, every old row becomes valid
                ' from '19950101' to '99991231' with an empty gsm_jungji. AFTER places each new
                ' column where the CREATE branch lists it.
                SQL &= " ADD gsm_symd VARCHAR(8) DEFAULT '19950101' NOT NULL AFTER gsm_code, "
                SQL &= " ADD gsm_eymd VARCHAR(8) DEFAULT '99991231' NOT NULL AFTER gsm_symd, "
                SQL &= " ADD gsm_jungji VARCHAR(8) DEFAULT '' AFTER gsm_eymd, "
                ' Placing gsm_indanga after gsm_danga requires gsm_danga to exist in the old
                ' table, or the whole ALTER fails.
                SQL &= " ADD gsm_indanga DOUBLE DEFAULT 0 AFTER gsm_danga "
                DB_EXECUTE(myCon, SQL, DbName)

                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Resets gsm_myung to VARCHAR(40) with an empty default, matching the CREATE
                ' branch.
                SQL &= " MODIFY gsm_myung VARCHAR(40) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)

                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The key is dropped and then re-added in a separate statement. The new key names
                ' gsm_symd, so both statements must run after the column has been added above.
                SQL &= " DROP PRIMARY KEY "
                DB_EXECUTE(myCon, SQL, DbName)

                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Every migrated row shares the same gsm_symd default, so this three-part key can
                ' only be created if the (gsm_code, gsm_gubun) pairs are already unique.
                SQL &= " ADD CONSTRAINT PRIMARY KEY (gsm_code, gsm_gubun, gsm_symd) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            ' New tables get the final layout directly. gsm_gubun is NOT NULL because it is part
            ' of the primary key, as every key column must be.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " gsm_code VARCHAR(8) NOT NULL, "
            SQL &= " gsm_symd VARCHAR(8) DEFAULT '19950101' NOT NULL, "
            SQL &= " gsm_eymd VARCHAR(8) DEFAULT '99991231' NOT NULL, "
            SQL &= " gsm_jungji VARCHAR(8) DEFAULT '', "
            SQL &= " gsm_myung VARCHAR(40) DEFAULT '', "
            SQL &= " gsm_su INTEGER DEFAULT 0, "
            SQL &= " gsm_danga DOUBLE DEFAULT 0, "
            SQL &= " gsm_indanga DOUBLE DEFAULT 0, "
            SQL &= " gsm_chamgo VARCHAR(255) DEFAULT '', "
            SQL &= " gsm_username VARCHAR(20) DEFAULT '', "
            SQL &= " gsm_gubun VARCHAR(10) NOT NULL, "
            SQL &= " PRIMARY KEY ( gsm_code, gsm_gubun, gsm_symd )) "

            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Upgrades an existing table through two independent checks. Both read the one schema snapshot
    ''' taken at the start, so a table missing both groups receives both ALTERs in one call. A
    ''' missing table is instead created with every column at once.
    ''' </summary>
    Private Sub GcjCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim dt As DataTable
        Dim SQL As String = ""

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            If Not FieldExist(dt, "gcj_sunapgubun") Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' gcj_sunapgubun is placed right after gcj_ingubun, which must therefore already
                ' exist.
                SQL &= " ADD gcj_sunapgubun VARCHAR(3) DEFAULT '' AFTER gcj_ingubun "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            '//TOE LOG용 임시수정
            If Not FieldExist(dt, "gcj_indanga") Then
                ' The presence of gcj_indanga stands for the whole group of fifteen columns added
                ' in this one statement. gcj_indanga and gcj_codegubun go after gcj_danga and
                ' gcj_myung. From gcj_etc4 on, each AFTER names the column added just before it,
                ' so the clauses, applied in order, form a chain starting after gcj_etc3.
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL &= " ADD `gcj_indanga` DOUBLE DEFAULT 0 AFTER `gcj_danga`, "
                SQL &= " ADD `gcj_codegubun` VARCHAR(10) DEFAULT '' AFTER `gcj_myung`, "

                SQL &= " ADD `gcj_etc4` VARCHAR(255) DEFAULT '' AFTER `gcj_etc3`, "
                SQL &= " ADD `gcj_etc5` VARCHAR(255) DEFAULT '' AFTER `gcj_etc4`, "
                ' Defaults match the CREATE branch, so existing rows get gcj_dc '0' and empty
                ' strings in the other added text columns.
                SQL &= " ADD `gcj_dc` CHAR(1) DEFAULT '0' AFTER `gcj_etc5`, "
                SQL &= " ADD `gcj_indate` VARCHAR(20) DEFAULT '' AFTER `gcj_dc`, "
                SQL &= " ADD `gcj_update` VARCHAR(20) DEFAULT '' AFTER `gcj_indate`, "
                SQL &= " ADD `gcj_dcdate` VARCHAR(20) DEFAULT '' AFTER `gcj_update`, "
                SQL &= " ADD `gcj_inuser` VARCHAR(20) DEFAULT '' AFTER `gcj_dcdate`, "
                SQL &= " ADD `gcj_upuser` VARCHAR(20) DEFAULT '' AFTER `gcj_inuser`, "
                SQL &= " ADD `gcj_dcuser` VARCHAR(20) DEFAULT '' AFTER `gcj_upuser`, "
                SQL &= " ADD `gcj_boho1` VARCHAR(20) DEFAULT '' AFTER `gcj_dcuser`, "
                SQL &= " ADD `gcj_bohotel1` VARCHAR(20) DEFAULT '' AFTER `gcj_boho1`, "
                SQL &= " ADD `gcj_boho2` VARCHAR(20) DEFAULT '' AFTER `gcj_bohotel1`, "
                SQL &= " ADD `gcj_bohotel2` VARCHAR(20) DEFAULT '' AFTER `gcj_boho2` "

                DB_EXECUTE(myCon, SQL, DbName)
            End If

            '//TOE LOG용 임시수정
        Else
            ' Fresh tables get the full column set in one statement. This list has to stay in step
            ' with the ALTER branch above, which is the only route by which existing tables gain
            ' the same columns.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ("
            SQL &= " gcj_chart VARCHAR(8) NOT NULL, "
            SQL &= " gcj_ibymd VARCHAR(8) NOT NULL, "
            SQL &= " gcj_gubun  CHAR(1) NOT NULL, "
            SQL &= " gcj_ymd VARCHAR(8) NOT NULL, "
            SQL &= " gcj_num VARCHAR(5) NOT NULL, "
            SQL &= " gcj_dup INTEGER NOT NULL, "
            SQL &= " gcj_code VARCHAR(8) DEFAULT '', "
            SQL &= " gcj_myung VARCHAR(40) DEFAULT '', "
            SQL &= " gcj_codegubun VARCHAR(10) DEFAULT '', "
            SQL &= " gcj_su INTEGER DEFAULT 0, "
            SQL &= " gcj_danga DOUBLE DEFAULT 0, "
            SQL &= " gcj_indanga DOUBLE DEFAULT 0, "
            SQL &= " gcj_kumak DOUBLE DEFAULT 0, "
            SQL &= " gcj_kwange VARCHAR(2) DEFAULT '', "
            SQL &= " gcj_bohoja VARCHAR(20) DEFAULT '',  "
            SQL &= " gcj_suname VARCHAR(50) DEFAULT '', "
            SQL &= " gcj_username VARCHAR(20) DEFAULT '', "
            SQL &= " gcj_ingubun CHAR(2) DEFAULT '', "
            SQL &= " gcj_sunapgubun VARCHAR(3) DEFAULT '', "    '//실제 수납금액의 합으로 산출된 현재 수납구분... 2014.05.09
            SQL &= " gcj_etc1 VARCHAR(60) DEFAULT '', "
            SQL &= " gcj_etc2 VARCHAR(60) DEFAULT '', "
            SQL &= " gcj_etc3 VARCHAR(60) DEFAULT '', "
            SQL &= " gcj_etc4 VARCHAR(255) DEFAULT '', "
            SQL &= " gcj_etc5 VARCHAR(255) DEFAULT '', "
            SQL &= " gcj_dc CHAR(1) DEFAULT '0', "
            SQL &= " gcj_indate VARCHAR(20) DEFAULT '', "
            SQL &= " gcj_update VARCHAR(20) DEFAULT '', "
            SQL &= " gcj_dcdate VARCHAR(20) DEFAULT '', "
            SQL &= " gcj_inuser VARCHAR(20) DEFAULT '', "
            SQL &= " gcj_upuser VARCHAR(20) DEFAULT '', "
            SQL &= " gcj_dcuser VARCHAR(20) DEFAULT '', "
            SQL &= " gcj_boho1 VARCHAR(20) DEFAULT '', "
            SQL &= " gcj_bohotel1 VARCHAR(20) DEFAULT '', "
            SQL &= " gcj_boho2 VARCHAR(20) DEFAULT '', "
            SQL &= " gcj_bohotel2 VARCHAR(20) DEFAULT '', "
            ' Six-part key: two rows that match on chart, ibymd, gubun and ymd must differ in
            ' gcj_dup or gcj_num. Both of those are therefore NOT NULL.
            SQL &= " PRIMARY KEY ( gcj_chart, gcj_ibymd, gcj_gubun, gcj_ymd, gcj_dup, gcj_num ))  "

            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Create-only table keyed by (gcjm_ymd, gcjm_gubun, gcjm_num). It carries the same chart,
    ''' ibymd, gubun, ymd and num fields as the gcj table, but its key does not include the chart.
    ''' </summary>
    Private Sub GcjmCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ("
            SQL &= " gcjm_ymd VARCHAR(8) NOT NULL, "
            SQL &= " gcjm_gubun CHAR(1) NOT NULL, "
            SQL &= " gcjm_num VARCHAR(5) NOT NULL, "
            SQL &= " gcjm_chart VARCHAR(8) NOT NULL, "
            SQL &= " gcjm_ibymd VARCHAR(8) NOT NULL, "
            SQL &= " gcjm_suname VARCHAR(50) DEFAULT '', "
            SQL &= " gcjm_sex CHAR(1) DEFAULT '', "
            SQL &= " gcjm_nai VARCHAR(3) DEFAULT '', "
            SQL &= " gcjm_birthday VARCHAR(8) DEFAULT '', "
            SQL &= " gcjm_bscode VARCHAR(9) DEFAULT '', "
            ' gcjm_chamgo is TEXT with no DEFAULT clause, unlike the VARCHAR columns, so rows
            ' inserted without it store NULL.
            SQL &= " gcjm_chamgo TEXT , "
            SQL &= " gcjm_dc CHAR(1) DEFAULT '0', "
            SQL &= " gcjm_indate VARCHAR(20) DEFAULT '', "
            SQL &= " gcjm_update VARCHAR(20) DEFAULT '', "
            SQL &= " gcjm_dcdate VARCHAR(20) DEFAULT '', "
            SQL &= " gcjm_inuser VARCHAR(20) DEFAULT '', "
            SQL &= " gcjm_upuser VARCHAR(20) DEFAULT '', "
            SQL &= " gcjm_dcuser VARCHAR(20) DEFAULT '', "
            SQL &= " gcjm_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " gcjm_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " gcjm_etc3 VARCHAR(255) DEFAULT '', "
            SQL &= " gcjm_etc4 VARCHAR(255) DEFAULT '', "
            SQL &= " gcjm_etc5 VARCHAR(255) DEFAULT '', "
            SQL &= " PRIMARY KEY ( gcjm_ymd, gcjm_gubun, gcjm_num ))  "

            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub


    ''' <summary>
    ''' Create-only table. The four-column key allows one row per combination of chart, ibymd, ymd
    ''' and the single-character po_itgubun.
    ''' </summary>
    Private Sub PoCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " po_chart VARCHAR(8) NOT NULL, "
            SQL &= " po_ibymd VARCHAR(8) NOT NULL, "
            SQL &= " po_ymd VARCHAR(8) NOT NULL, "
            SQL &= " po_itgubun VARCHAR(1) NOT NULL, "
            SQL &= " po_susulymd VARCHAR(8) DEFAULT '', "
            SQL &= " po_remark TEXT, "
            SQL &= " po_operation VARCHAR(255) DEFAULT '', "
            SQL &= " po_username VARCHAR(20) DEFAULT '', "
            SQL &= " po_upuser VARCHAR(20) DEFAULT '', "
            SQL &= " po_indate VARCHAR(20) DEFAULT '', "
            SQL &= " po_update VARCHAR(20) DEFAULT '', "
            SQL &= " po_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " po_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " po_etc3 VARCHAR(255) DEFAULT '', "
            SQL &= " PRIMARY KEY (po_chart, po_ibymd, po_ymd, po_itgubun ))  "

            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Either migrates a table that predates sjc_index or creates the current layout. Both paths
    ''' end with the key (sjc_index, sjc_chart).
    ''' </summary>
    Private Sub SJcCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            If Not FieldExist(dt, "sjc_index") Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Dropping the old key, adding the columns and adding the new key happen in one
                ' ALTER statement. sjc_index therefore exists by the time the new key names it,
                ' and no second statement is needed.
                SQL &= " DROP PRIMARY KEY, "
                ' FIRST puts sjc_index ahead of every other column, and its '0' default is given
                ' to every existing row. After migration all old rows sit under index '0', so the
                ' new key holds only if their sjc_chart values are unique.
                SQL &= " ADD sjc_index VARCHAR(1) DEFAULT '0' NOT NULL FIRST, "
                ' sjc_rtf and the etc columns carry no AFTER clause, so they are appended at the
                ' end of the existing column list.
                SQL &= " ADD sjc_rtf TEXT, "
                SQL &= " ADD sjc_etc1 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD sjc_etc2 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD sjc_etc3 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD PRIMARY KEY ( sjc_index, sjc_chart ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " sjc_index VARCHAR(1) DEFAULT '0' NOT NULL, "
            SQL &= " sjc_chart VARCHAR(8) NOT NULL, "
            SQL &= " sjc_jc TEXT, "
            SQL &= " sjc_rtf TEXT, "
            SQL &= " sjc_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " sjc_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " sjc_etc3 VARCHAR(255) DEFAULT '', "
            SQL &= " PRIMARY KEY ( sjc_index, sjc_chart )) "

            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Brings an existing table forward through three ordered steps keyed on auth_index, auth_print
    ''' and auth_etc1. All three tests read the schema snapshot taken once at the start. An old
    ''' table missing all three columns therefore passes through every step in a single call.
    ''' </summary>
    Public Sub AuthCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            If Not FieldExist(dt, "auth_index") Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Step one drops the old key and rebuilds it with auth_index first, and every
                ' existing row receives auth_index '1'. The new authindex also names auth_auth,
                ' which this ALTER does not add, so that column must already exist.
                SQL &= " DROP PRIMARY KEY, "
                SQL &= " ADD auth_index VARCHAR(1) NOT NULL DEFAULT '1' FIRST, "
                SQL &= " MODIFY auth_user VARCHAR(20) NOT NULL, "
                SQL &= " MODIFY auth_pro VARCHAR(255) NOT NULL, "
                ' The four flags are added NOT NULL without a default here. Step two later
                ' redefines them with DEFAULT '0'.
                SQL &= " ADD auth_select VARCHAR(1) NOT NULL, "
                SQL &= " ADD auth_insert VARCHAR(1) NOT NULL, "
                SQL &= " ADD auth_update VARCHAR(1) NOT NULL, "
                SQL &= " ADD auth_delete VARCHAR(1) NOT NULL, "
                SQL &= " ADD PRIMARY KEY ( auth_index, auth_user, auth_pro ), "
                SQL &= " ADD INDEX authindex ( auth_index, auth_user, auth_pro, auth_auth, auth_select, auth_insert, auth_update, auth_delete ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            If Not FieldExist(dt, "auth_print") Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' authindex is dropped and recreated because an index's column list cannot be
                ' extended in place. The drop requires authindex to exist, which step one provides
                ' for tables it migrated.
                SQL &= " DROP INDEX authindex, "
                SQL &= " MODIFY auth_auth VARCHAR(3) NOT NULL DEFAULT '', "
                SQL &= " MODIFY auth_select VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL &= " MODIFY auth_insert VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL &= " MODIFY auth_update VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL &= " MODIFY auth_delete VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL &= " ADD auth_print VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL &= " ADD INDEX authindex ( auth_index, auth_user, auth_pro, auth_auth, auth_select, auth_insert, auth_update, auth_delete, auth_print) "
                DB_EXECUTE(myCon, SQL, DbName)

                ' Once the flag columns exist, rows with auth_index '1' and auth_auth 'yes' have
                ' all five flags set to '0'. Rows with any other auth_auth value keep what the
                ' ALTER gave them.
                SQL = " UPDATE " & DbName & "." & tbName & " SET "
                SQL &= " auth_select = '0', "
                SQL &= " auth_insert = '0', "
                SQL &= " auth_update = '0', "
                SQL &= " auth_delete = '0', "
                SQL &= " auth_print = '0' "
                SQL &= " WHERE auth_index = '1' "
                SQL &= " AND auth_auth = 'yes' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            If Not FieldExist(dt, "auth_etc1") Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The etc columns are added NOT NULL with no DEFAULT, matching the CREATE branch.
                SQL &= " ADD auth_etc1 VARCHAR(255) NOT NULL, "
                SQL &= " ADD auth_etc2 VARCHAR(255) NOT NULL, "
                SQL &= " ADD auth_etc3 VARCHAR(255) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)

                ' Rows with auth_index '1' and auth_auth 'yes' are then rewritten to auth_auth '1'
                ' with all flags '0'. On a table that also went through step two in this call,
                ' those rows already had their flags cleared there, so this pass changes only the
                ' auth_auth value itself.
                SQL = " UPDATE " & DbName & "." & tbName & " SET "
                SQL &= " auth_auth = '1', "
                SQL &= " auth_select = '0', "
                SQL &= " auth_insert = '0', "
                SQL &= " auth_update = '0', "
                SQL &= " auth_delete = '0', "
                SQL &= " auth_print = '0' "
                SQL &= " WHERE auth_index = '1' "
                SQL &= " AND auth_auth = 'yes' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            ' New tables get the final layout: key (auth_index, auth_user, auth_pro), plus
            ' authindex covering the key, auth_auth and the five flag columns.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " auth_index VARCHAR(1) NOT NULL DEFAULT '1', "
            SQL &= " auth_user VARCHAR(20) NOT NULL, "
            SQL &= " auth_pro VARCHAR(255) NOT NULL, "
            SQL &= " auth_auth VARCHAR(3) NOT NULL DEFAULT '0', "
            SQL &= " auth_select VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " auth_insert VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " auth_update VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " auth_delete VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " auth_print VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " auth_etc1 VARCHAR(255) NOT NULL, "
            SQL &= " auth_etc2 VARCHAR(255) NOT NULL, "
            SQL &= " auth_etc3 VARCHAR(255) NOT NULL, "
            SQL &= " PRIMARY KEY ( auth_index, auth_user, auth_pro ), "
            SQL &= " INDEX authindex ( auth_index, auth_user, auth_pro, auth_auth, auth_select, auth_insert, auth_update, auth_delete, auth_print )) "

            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' pw_auth
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    ''' <remarks></remarks>
    Public Sub AuthLogCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String
        ' The upgrade branch tests only auth_inuser. It places that column after auth_print, which
        ' must therefore exist.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            If Not FieldExist(dt, "auth_inuser") Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL &= " ADD auth_inuser VARCHAR(20) NOT NULL AFTER auth_print "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            SQL = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            SQL &= " auth_date VARCHAR(20) NOT NULL, "
            SQL &= " auth_user VARCHAR(20) NOT NULL, "
            SQL &= " auth_pro VARCHAR(15) NOT NULL, "
            SQL &= " auth_proseq INTEGER NOT NULL, "
            SQL &= " auth_promyung VARCHAR(255) NOT NULL, "
            SQL &= " auth_gubun VARCHAR(1) NOT NULL DEFAULT 'A', "
            SQL &= " auth_auth VARCHAR(3) NOT NULL DEFAULT '0', "
            SQL &= " auth_select VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " auth_insert VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " auth_update VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " auth_delete VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " auth_print VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " auth_inuser VARCHAR(20) NOT NULL,  "
            SQL &= " auth_etc1 VARCHAR(255) NOT NULL, "
            SQL &= " auth_etc2 VARCHAR(255) NOT NULL, "
            SQL &= " auth_etc3 VARCHAR(255) NOT NULL, "
            ' A row is identified by auth_date, auth_user, auth_pro and auth_promyung, so the same
            ' user and program pair can be stored once per auth_date value. auth_proseq and
            ' auth_gubun are stored but are not part of the key.
            SQL &= " PRIMARY KEY ( auth_date, auth_user, auth_pro, auth_promyung ), "
            SQL &= " INDEX authindex ( auth_date, auth_user, auth_pro, auth_promyung, auth_auth, auth_select, auth_insert, auth_update, auth_delete, auth_print )) "

            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Create-only table keyed by auth_procode and auth_proSeq instead of a single auth_pro. Here
    ''' auth_inuser is VARCHAR(255) with an empty default.
    ''' </summary>
    Private Sub AuthNewCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " auth_index VARCHAR(1) NOT NULL DEFAULT '1', "
            SQL &= " auth_user VARCHAR(20) NOT NULL, "
            SQL &= " auth_procode VARCHAR(15) NOT NULL, "
            SQL &= " auth_promyung VARCHAR(255) NOT NULL, "
            ' INT(4) sets only a display width, not a range. The key below spells the column
            ' auth_proseq, which MySQL matches because column names are case-insensitive.
            SQL &= " auth_proSeq INT(4) NOT NULL, "
            SQL &= " auth_auth VARCHAR(3) NOT NULL DEFAULT '', "
            SQL &= " auth_select VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " auth_insert VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " auth_update VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " auth_delete VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " auth_print VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " auth_inuser VARCHAR(255) NOT NULL DEFAULT '', "
            SQL &= " auth_etc1 VARCHAR(255) NOT NULL, "
            SQL &= " auth_etc2 VARCHAR(255) NOT NULL, "
            SQL &= " auth_etc3 VARCHAR(255) NOT NULL, "
            ' The primary key puts auth_proseq before auth_promyung, while authindex lists them
            ' the other way round, so the two indexes differ from their fourth column on.
            SQL &= " PRIMARY KEY ( auth_index, auth_user, auth_procode, auth_proseq, auth_promyung ), "
            SQL &= " INDEX authindex ( auth_index, auth_user, auth_procode, auth_promyung, auth_proseq, auth_auth, auth_select, auth_insert, auth_update, auth_delete, auth_print )) "

            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Create-only table with a three-part key, so there is one kor_myung per (kor_jinchal,
    ''' kor_gubun, kor_code), with kor_code at most six characters.
    ''' </summary>
    Private Sub KORCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " kor_jinchal VARCHAR(2) NOT NULL , "
            SQL &= " kor_gubun VARCHAR(1) NOT NULL , "
            SQL &= " kor_code VARCHAR(6) NOT NULL , "
            SQL &= " kor_myung VARCHAR(255) DEFAULT '', "
            SQL &= " kor_username VARCHAR(20) DEFAULT '', "
            SQL &= " kor_etc1 VARCHAR(60) DEFAULT '', "
            SQL &= " kor_etc2 VARCHAR(60) DEFAULT '', "
            SQL &= " PRIMARY KEY ( kor_jinchal, kor_gubun, kor_code )) "

            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Create-only table keyed on br_code alone. br_etc2 is TEXT, while the other etc columns are
    ''' VARCHAR(255).
    ''' </summary>
    Private Sub BrCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " br_code VARCHAR(8) NOT NULL, "
            SQL &= " br_myung VARCHAR(255) DEFAULT '', "
            SQL &= " br_username VARCHAR(20) DEFAULT '', "
            SQL &= " br_mcode VARCHAR(2) DEFAULT '', "
            SQL &= " br_toyak VARCHAR(30) DEFAULT '', "
            SQL &= " br_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " br_etc2 TEXT, "
            SQL &= " br_etc3 VARCHAR(255) DEFAULT '', "
            SQL &= " PRIMARY KEY ( br_code )) "

            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Create-only table that keeps one row per ij_code and ij_ymd, so the same code can appear
    ''' once for each ij_ymd value.
    ''' </summary>
    Private Sub JaeryoCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SQL As String = ""
        Dim dt As DataTable

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " ij_code VARCHAR(9) NOT NULL, "
            SQL &= " ij_ymd VARCHAR(8) NOT NULL, "
            SQL &= " ij_myung VARCHAR(255) DEFAULT '', "
            SQL &= " ij_size VARCHAR(60) DEFAULT '', "
            SQL &= " ij_danwi VARCHAR(60) DEFAULT '', "
            ' ij_danga is stored as text with default '0', so any arithmetic on it needs the
            ' string converted first.
            SQL &= " ij_danga VARCHAR(10) DEFAULT '0', "
            SQL &= " ij_site VARCHAR(100) DEFAULT '', "
            SQL &= " ij_jaejil VARCHAR(100) DEFAULT '', "
            SQL &= " ij_suibsite VARCHAR(100) DEFAULT '', "
            SQL &= " ij_gupyeo VARCHAR(1) DEFAULT '', "
            SQL &= " PRIMARY KEY (ij_code, ij_ymd), "
            ' The secondary index is named name. It repeats the two key columns before
            ' ij_suibsite, so a lookup by code and date can also read ij_suibsite from the index.
            SQL &= " INDEX name ( ij_code, ij_ymd, ij_suibsite )) "

            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub
End Class
