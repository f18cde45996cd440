' Builds and runs MySQL DDL that creates or upgrades a set of tables, one Sub per table, each
' taking an open MySqlConnection, a database name and a table name. Every Sub first reads the
' table's column schema through TableSchema_SetDataTable and treats a result with zero rows as a
' missing table, which it creates with CREATE TABLE IF NOT EXISTS through DB_EXECUTE. Only
' ConsultCreate, JSDCreate and ComputerCreate also act on an existing table, adding or changing
' columns when a marker column is absent; the other Subs leave an existing table as it is. Every
' CREATE statement gets Aria engine options appended when WSREC.DBEtc equals "4".
Option Strict Off
Option Explicit On
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Windows.Forms
Imports cspVarSetup

Partial Public Class clsConnection

    ''' <summary>
    ''' Either creates the table with its full column set, or upgrades an older layout that lacks
    ''' the status, audit, signature and certificate columns. The upgrade replaces the old primary
    ''' key with an auto-increment surrogate key, then runs a follow-up UPDATE to back-fill con_end.
    ''' DbName and tbName are concatenated into the SQL unquoted, so both must be valid plain
    ''' identifiers.
    ''' </summary>
    Private Sub ConsultCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        ' The schema snapshot is taken once, before any ALTER runs. Every existence check in this
        ' Sub reads that same snapshot.
        Dim thisSchemaTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If thisSchemaTable.Rows.Count <> 0 Then
            ' con_dc acts as the marker for the whole upgrade batch. If it is present, the table
            ' is assumed to have all of the columns added below, and nothing runs. Only con_dc is
            ' tested, so a table that has con_dc but lacks another column from this batch is not
            ' touched.
            If FieldExist(thisSchemaTable, "con_dc") = False Then
                ' All column additions and the key change go into one ALTER statement. MySQL
                ' requires an AUTO_INCREMENT column to be indexed, so the old primary key has to
                ' be dropped and con_auto has to become the new key in the same statement as the
                ' column is added.
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " DROP PRIMARY KEY,"
                ' FIRST puts con_auto as the leftmost column. This matches the column order of the
                ' CREATE branch below, where con_auto is declared first.
                SQL = SQL & " ADD con_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                SQL = SQL & " ADD con_status VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL = SQL & " ADD con_end VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL = SQL & " ADD con_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL = SQL & " ADD con_indate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD con_update VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD con_dcdate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD con_upuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD con_dcuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD con_insign MEDIUMBLOB, "
                SQL = SQL & " ADD con_upsign MEDIUMBLOB, "
                SQL = SQL & " ADD con_dcsign MEDIUMBLOB, "
                SQL = SQL & " ADD con_incert TEXT, "
                SQL = SQL & " ADD con_upcert TEXT, "
                SQL = SQL & " ADD con_dccert TEXT, "
                SQL = SQL & " ADD con_etc4 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD con_etc5 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD con_etc6 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD con_etc7 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD con_etc8 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD con_etc9 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD con_etc10 VARCHAR(255) DEFAULT '', "
                ' Makes the new surrogate con_auto the sole primary key. As a result, rows that
                ' shared the old key values can now coexist, each identified by its own con_auto.
                SQL = SQL & " ADD PRIMARY KEY ( con_auto ), "
                ' Only emrconindex2 is added here, because it covers the newly added con_status,
                ' con_end and con_dc columns. The older emrconindex from the CREATE branch is
                ' expected to exist already on an upgraded table.
                SQL = SQL & " ADD INDEX emrconindex2 ( con_saup, con_weibgu, con_chart, con_toyuhyung, con_ibymd, con_ymd, con_tojinchal, con_fromjinchal, con_status, con_end, con_dc ) "
                Call DB_EXECUTE(myCon, SQL, DbName)

                ' This must run after the ALTER, because it reads and writes con_end and con_dc,
                ' which the ALTER has just created. Every existing row starts with con_end and
                ' con_dc at their default '0'.
                SQL = " UPDATE " & DbName & "." & tbName & " SET "
                SQL = SQL & " con_end = '1' "
                ' The comparison is a string comparison of eight-character dates. A row with
                ' con_endymd '20240115' sorts below '20991231', so it gets con_end = '1'. A row
                ' with exactly '20991231' is not less, so it keeps con_end = '0'. The con_dc test
                ' adds no filter on a freshly upgraded table, because con_dc was just defaulted to
                ' '0' for every row.
                SQL = SQL & " WHERE con_endymd < '20991231' "
                SQL = SQL & " AND con_dc <> '1' "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            ' Runs when the schema snapshot is empty. IF NOT EXISTS keeps the statement harmless
            ' if the table is in fact present but the snapshot came back empty.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " con_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL = SQL & " con_saup VARCHAR(2) NOT NULL, "
            SQL = SQL & " con_weibgu VARCHAR(1) NOT NULL, "
            SQL = SQL & " con_chart VARCHAR(8) NOT NULL, "
            SQL = SQL & " con_toyuhyung VARCHAR(2) NOT NULL, "
            SQL = SQL & " con_ibymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " con_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " con_tojinchal VARCHAR(2) NOT NULL, "
            SQL = SQL & " con_fromjinchal VARCHAR(2) NOT NULL, "
            SQL = SQL & " con_fromyuhyung VARCHAR(2) DEFAULT '', "
            SQL = SQL & " con_endymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " con_gubun VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " con_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " con_sex VARCHAR(2) DEFAULT '', "
            SQL = SQL & " con_nai VARCHAR(10) DEFAULT '', "
            SQL = SQL & " con_bscode VARCHAR(9) DEFAULT '', "
            SQL = SQL & " con_kwamok VARCHAR(2) DEFAULT '', "
            SQL = SQL & " con_request TEXT, "
            SQL = SQL & " con_consult TEXT, "
            SQL = SQL & " con_username VARCHAR(20) DEFAULT '', "
            SQL = SQL & " con_etc1 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " con_etc2 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " con_etc3 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " con_status VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " con_end VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " con_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " con_indate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " con_update VARCHAR(20) DEFAULT '', "
            SQL = SQL & " con_dcdate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " con_upuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " con_dcuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " con_insign MEDIUMBLOB, "
            SQL = SQL & " con_upsign MEDIUMBLOB, "
            SQL = SQL & " con_dcsign MEDIUMBLOB, "
            SQL = SQL & " con_incert TEXT, "
            SQL = SQL & " con_upcert TEXT, "
            SQL = SQL & " con_dccert TEXT, "
            SQL = SQL & " con_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " con_etc5 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " con_etc6 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " con_etc7 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " con_etc8 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " con_etc9 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " con_etc10 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " PRIMARY KEY ( con_auto ), "
            ' emrconindex leads with con_chart and con_ibymd, while emrconindex2 leads with
            ' con_saup and con_weibgu. The two indexes therefore serve lookups keyed by different
            ' leading columns.
            SQL = SQL & " INDEX emrconindex ( con_chart ,con_ibymd, con_saup, con_ymd, con_endymd, con_fromjinchal, con_fromyuhyung, con_tojinchal, con_toyuhyung, con_gubun, con_bscode ), "
            SQL = SQL & " INDEX emrconindex2 ( con_saup, con_weibgu, con_chart, con_toyuhyung, con_ibymd, con_ymd, con_tojinchal, con_fromjinchal, con_status, con_end, con_dc )) "
            ' The engine clause is appended after the closing parenthesis of the column list,
            ' which is where MySQL expects table options. When WSREC.DBEtc is any other value, the
            ' server's default engine is used.
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub
    ''' <summary>
    ''' This is the one Public Sub in this file; the others are Private. It adds jsd_kwamok and
    ''' normalises jsd_chk on an existing table, or creates the table when the snapshot is empty.
    ''' The two upgrade checks are independent, so either ALTER, both, or neither may run on a given
    ''' call.
    ''' </summary>
    Public Sub JSDCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim thisSchemaTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If thisSchemaTable.Rows.Count <> 0 Then
            ' Adds jsd_kwamok at the end of the column list when it is absent. On a table already
            ' created by the CREATE branch, this column is present and the step is skipped.
            If FieldExist(thisSchemaTable, "jsd_kwamok") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD jsd_kwamok VARCHAR(2) DEFAULT '' "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' FieldTypeExist is asked whether jsd_chk already has type VARCHAR(2). If it does not,
            ' jsd_chk is redefined in place.
            If FieldTypeExist(thisSchemaTable, "jsd_chk", "VARCHAR(2)") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' CHANGE repeats the column name as both the old and new name, so only its
                ' definition is rewritten. The column keeps its place in the composite primary key
                ' declared in the CREATE branch.
                SQL = SQL & " change jsd_chk jsd_chk varchar(2) DEFAULT '' "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " jsd_saup VARCHAR(2) NOT NULL, "
            SQL = SQL & " jsd_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " jsd_gubun VARCHAR(1) NOT NULL, "
            SQL = SQL & " jsd_chk VARCHAR(2) NOT NULL, "
            SQL = SQL & " jsd_time VARCHAR(8) NOT NULL, "
            SQL = SQL & " jsd_chart VARCHAR(8) NOT NULL, "
            SQL = SQL & " jsd_yuhyung VARCHAR(2) DEFAULT '', "
            SQL = SQL & " jsd_jongbl VARCHAR(2) DEFAULT '', "
            SQL = SQL & " jsd_jinchal VARCHAR(2) DEFAULT '', "
            SQL = SQL & " jsd_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " jsd_jumin VARCHAR(48) DEFAULT '', "
            SQL = SQL & " jsd_sex VARCHAR(2) DEFAULT '', "
            SQL = SQL & " jsd_nai VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jsd_etc1 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " jsd_etc2 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " jsd_etc3 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " jsd_kwamok VARCHAR(2) DEFAULT '', "
            ' The six-column key means that one row exists per combination of jsd_saup, jsd_ymd,
            ' jsd_gubun, jsd_chk, jsd_time and jsd_chart. An insert that repeats all six values is
            ' rejected as a duplicate.
            SQL = SQL & " PRIMARY KEY ( jsd_saup, jsd_ymd, jsd_gubun, jsd_chk, jsd_time, jsd_chart )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub
    ''' <summary>
    ''' Create-only: when the schema snapshot has any rows, this Sub issues no SQL at all. Later
    ''' column changes to this table are therefore not applied here.
    ''' </summary>
    Private Sub MIXCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim thisSchemaTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If thisSchemaTable.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " mix_code VARCHAR(8) NOT NULL, "
            SQL = SQL & " mix_jcode VARCHAR(8) NOT NULL, "
            SQL = SQL & " mix_myung VARCHAR(60) DEFAULT '', "
            SQL = SQL & " mix_jmyung VARCHAR(60) DEFAULT '', "
            SQL = SQL & " mix_yongbup VARCHAR(3) DEFAULT '', "
            SQL = SQL & " mix_user VARCHAR(20) DEFAULT '', "
            SQL = SQL & " mix_etc1 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " mix_etc2 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " mix_etc3 VARCHAR(100) DEFAULT '', "
            ' The pair (mix_code, mix_jcode) is unique. The same mix_code may appear with many
            ' different mix_jcode values, one row each.
            SQL = SQL & " PRIMARY KEY ( mix_code, mix_jcode )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub
    ''' <summary>
    ''' Create-only, like MIXCreate. An existing table is left unchanged whatever its columns are.
    ''' </summary>
    Private Sub FDCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim thisSchemaTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If thisSchemaTable.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' fd_auto is the sole primary key and is assigned by the server. Inserts may omit it,
            ' and each new row gets the next value.
            SQL = SQL & " fd_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL = SQL & " fd_jrauto BIGINT DEFAULT 0, "
            SQL = SQL & " fd_jyauto BIGINT DEFAULT 0, "
            SQL = SQL & " fd_saup VARCHAR(2) DEFAULT '', "
            SQL = SQL & " fd_ymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " fd_chart VARCHAR(8) DEFAULT '', "
            SQL = SQL & " fd_yscode VARCHAR(8) DEFAULT '', "
            SQL = SQL & " fd_dup INTEGER DEFAULT 0, "
            SQL = SQL & " fd_Bchk VARCHAR(1) DEFAULT '', "
            SQL = SQL & " fd_Lchk VARCHAR(1) DEFAULT '', "
            SQL = SQL & " fd_Dchk VARCHAR(1) DEFAULT '', "
            SQL = SQL & " fd_Kchk VARCHAR(1) DEFAULT '', "
            SQL = SQL & " fd_bscode VARCHAR(9) DEFAULT '', "
            SQL = SQL & " fd_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " fd_sex VARCHAR(2) DEFAULT '', "
            SQL = SQL & " fd_age VARCHAR(5) DEFAULT '', "
            SQL = SQL & " fd_brcode VARCHAR(5) DEFAULT '', "
            SQL = SQL & " fd_yongbup VARCHAR(100) DEFAULT '', "
            SQL = SQL & " fd_user VARCHAR(20) DEFAULT '', "
            SQL = SQL & " fd_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " fd_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " fd_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " PRIMARY KEY( fd_auto ), "
            ' The two indexes give separate lookup paths: emrfdindex by the fd_jrauto and
            ' fd_jyauto reference numbers (both default 0 when not supplied), and emrfdindex1 by
            ' fd_saup, fd_ymd, fd_chart, fd_yscode and fd_dup.
            SQL = SQL & " INDEX emrfdindex ( fd_jrauto, fd_jyauto ), "
            SQL = SQL & " INDEX emrfdindex1 ( fd_saup, fd_ymd, fd_chart, fd_yscode, fd_dup )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub
    ''' <summary>
    ''' Create-only. An existing table is left as it is.
    ''' </summary>
    Private Sub SOTCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim thisSchemaTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If thisSchemaTable.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " sot_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " sot_chart VARCHAR(8) NOT NULL, "
            SQL = SQL & " sot_num VARCHAR(3) NOT NULL, "
            SQL = SQL & " sot_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " sot_jumin VARCHAR(48) DEFAULT '', "
            SQL = SQL & " sot_prejindan TEXT, "
            SQL = SQL & " sot_postjindan TEXT, "
            SQL = SQL & " sot_title TEXT, "
            SQL = SQL & " sot_neyong TEXT, "
            SQL = SQL & " sot_user VARCHAR(20) DEFAULT '', "
            SQL = SQL & " sot_etc1 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " sot_etc2 VARCHAR(100) DEFAULT '', "
            ' sot_num is the third key column, so one sot_chart on one sot_ymd can hold several
            ' rows, provided each has a different sot_num.
            SQL = SQL & " PRIMARY KEY ( sot_ymd, sot_chart, sot_num )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub
    ''' <summary>
    ''' Create-only. An existing table is left as it is, even if its columns differ from the list
    ''' below.
    ''' </summary>
    Private Sub OTCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim thisSchemaTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If thisSchemaTable.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " ot_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " ot_chart VARCHAR(8) NOT NULL, "
            SQL = SQL & " ot_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " ot_jumin VARCHAR(48) DEFAULT '', "
            SQL = SQL & " ot_bscode VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ot_yuhyung VARCHAR(2) DEFAULT '', "
            SQL = SQL & " ot_jinchal VARCHAR(2) DEFAULT '', "
            SQL = SQL & " ot_kwamok VARCHAR(2) DEFAULT '', "
            SQL = SQL & " ot_surgeon1 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ot_meonheo1 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ot_surgeon2 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ot_meonheo2 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ot_surgeon3 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ot_meonheo3 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ot_asis1 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ot_asis2 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ot_asis3 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ot_nurse1 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ot_nurse2 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ot_susulsil VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ot_time VARCHAR(6) DEFAULT '', "
            SQL = SQL & " ot_height VARCHAR(3) DEFAULT '', "
            SQL = SQL & " ot_weight VARCHAR(5) DEFAULT '', "
            SQL = SQL & " ot_etc1 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " or_etc2 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " ot_user VARCHAR(20) DEFAULT '', "
            ' The key allows only one row per (ot_ymd, ot_chart) pair. A second row for the same
            ' chart on the same date collides with the first.
            SQL = SQL & " PRIMARY KEY( ot_ymd, ot_chart )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub
    ''' <summary>
    ''' Creates the table when the snapshot is empty. Otherwise it applies up to three staged column
    ''' additions, each gated on its own marker column, so a table at any earlier stage is brought
    ''' up to the full set shown in the CREATE branch.
    ''' </summary>
    Private Sub ComputerCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim thisSchemaTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If thisSchemaTable.Rows.Count <> 0 Then
            ' computer_ip marks the first stage. When it is missing, all five columns of that
            ' stage are added together in one statement.
            If FieldExist(thisSchemaTable, "computer_ip") = False Then
                ' Unlike the CREATE branch, the ALTER statements in this Sub name the table
                ' computer literally instead of using DbName and tbName.
                SQL = " ALTER TABLE computer "
                SQL = SQL & " ADD computer_ip VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD computer_port VARCHAR(10) DEFAULT '', "
                SQL = SQL & " ADD computer_etc1 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD computer_etc2 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD computer_etc3 VARCHAR(255) DEFAULT '' "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' The stages are checked against the same pre-ALTER snapshot. A very old table
            ' therefore gets all three ALTERs in sequence during a single call.
            If FieldExist(thisSchemaTable, "computer_winversion") = False Then
                SQL = " ALTER TABLE computer "
                SQL = SQL & " ADD computer_winversion VARCHAR(10) DEFAULT '', "
                SQL = SQL & " ADD computer_framework VARCHAR(100) DEFAULT '' "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' The third stage adds the build and version-name columns. When computer_buildversion
            ' already exists, both columns of this stage are assumed present.
            If FieldExist(thisSchemaTable, "computer_buildversion") = False Then
                SQL = " ALTER TABLE computer "
                SQL = SQL & " ADD computer_buildversion VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD computer_versionname VARCHAR(200) DEFAULT '' "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            ' The CREATE branch already includes every column that the three stages add, so a
            ' newly created table skips all of the ALTERs on later calls.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " computer_name VARCHAR(30) NOT NULL, "
            SQL = SQL & " computer_uname VARCHAR(30) DEFAULT '', "
            SQL = SQL & " computer_bigo VARCHAR(100) DEFAULT '', "
            SQL = SQL & " computer_ip VARCHAR(20) DEFAULT '', "
            SQL = SQL & " computer_port VARCHAR(10) DEFAULT '', "
            SQL = SQL & " computer_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " computer_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " computer_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " computer_winversion VARCHAR(10) DEFAULT '', "
            SQL = SQL & " computer_framework VARCHAR(100) DEFAULT '', "
            SQL = SQL & " computer_buildversion VARCHAR(20) DEFAULT '', "
            SQL = SQL & " computer_versionname VARCHAR(200) DEFAULT '', "
            ' computer_name alone is the key, so each name can appear in only one row.
            SQL = SQL & " PRIMARY KEY ( computer_name )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub


    ''' <summary>
    ''' Create-only. An existing table is left as it is.
    ''' </summary>
    Private Sub imcCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim thisSchemaTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If thisSchemaTable.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " imc_code  VARCHAR(5) NOT NULL, "
            SQL = SQL & " imc_dup int NOT NULL, "
            SQL = SQL & " imc_jinchal VARCHAR(2) DEFAULT '', "
            SQL = SQL & " imc_myung VARCHAR(255) DEFAULT '', "
            SQL = SQL & " imc_kwamok VARCHAR(2) DEFAULT '', "
            SQL = SQL & " imc_path VARCHAR(255) DEFAULT '', "
            ' imc_dup is an integer that, together with imc_code, forms the key. The same imc_code
            ' can therefore hold several rows numbered by imc_dup.
            SQL = SQL & " PRIMARY KEY ( imc_code, imc_dup )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub
    ''' <summary>
    ''' Create-only. An existing table is left as it is.
    ''' </summary>
    Private Sub CPrtCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim thisSchemaTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If thisSchemaTable.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " cprt_prtgubun VARCHAR(1) NOT NULL, "
            SQL = SQL & " cprt_left VARCHAR(3) NOT NULL, "
            SQL = SQL & " cprt_top VARCHAR(3) NOT NULL, "
            SQL = SQL & " cprt_code VARCHAR(3) DEFAULT '', "
            SQL = SQL & " cprt_font VARCHAR(3) DEFAULT '', "
            SQL = SQL & " cprt_bold VARCHAR(1) DEFAULT '', "
            SQL = SQL & " cprt_allskip VARCHAR(3) DEFAULT '', "
            SQL = SQL & " cprt_etc VARCHAR(3) DEFAULT '', "
            ' The key is (cprt_prtgubun, cprt_left, cprt_top), so each cprt_prtgubun can hold at
            ' most one row per left/top pair.
            SQL = SQL & " PRIMARY KEY ( cprt_prtgubun, cprt_left, cprt_top )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub
    ''' <summary>
    ''' Create-only, with a two-column table keyed by kpoint_code.
    ''' </summary>
    Private Sub KPointCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim thisSchemaTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If thisSchemaTable.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " kpoint_code VARCHAR(2) NOT NULL, "
            SQL = SQL & " kpoint_myung VARCHAR(255) DEFAULT '', "
            SQL = SQL & " PRIMARY KEY ( kpoint_code )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub
    ''' <summary>
    ''' Create-only. An existing table is left as it is.
    ''' </summary>
    Private Sub CerCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim thisSchemaTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If thisSchemaTable.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " cer_code VARCHAR(4) NOT NULL, "
            SQL = SQL & " cer_myung VARCHAR(255) DEFAULT '', "
            SQL = SQL & " cer_etc1 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " cer_etc2 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " PRIMARY KEY ( cer_code )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub
    ''' <summary>
    ''' Create-only. An existing table is left as it is.
    ''' </summary>
    Private Sub SungCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim thisSchemaTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If thisSchemaTable.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " sung_code VARCHAR(10) NOT NULL, "
            SQL = SQL & " sung_dup INTEGER NOT NULL, "
            SQL = SQL & " sung_myung VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sung_yang VARCHAR(20) DEFAULT '', "
            SQL = SQL & " sung_danwi VARCHAR(30) DEFAULT '', "
            SQL = SQL & " sung_etc1 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " sung_etc2 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " sung_etc3 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " sung_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sung_etc5 VARCHAR(255) DEFAULT '', "
            ' sung_code plus the integer sung_dup forms the key, so several rows can share a
            ' sung_code as long as their sung_dup values differ.
            SQL = SQL & " PRIMARY KEY ( sung_code, sung_dup ))  "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub
    ''' <summary>
    ''' Create-only. An existing table is left as it is.
    ''' </summary>
    Private Sub SBSCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim thisSchemaTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If thisSchemaTable.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " sbs_saup VARCHAR(2) NOT NULL, "
            SQL = SQL & " sbs_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " sbs_weibgu VARCHAR(2) NOT NULL, "
            SQL = SQL & " sbs_yuhyung VARCHAR(2) NOT NULL, "
            SQL = SQL & " sbs_saupkiho VARCHAR(11) NOT NULL, "
            SQL = SQL & " sbs_chart VARCHAR(8) NOT NULL, "
            SQL = SQL & " sbs_gubun VARCHAR(1) NOT NULL, "
            SQL = SQL & " sbs_symd VARCHAR(8) NOT NULL, "
            SQL = SQL & " sbs_stime VARCHAR(8) NOT NULL, "
            SQL = SQL & " sbs_startymd  VARCHAR(8) DEFAULT '', "
            SQL = SQL & " sbs_endymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " sbs_kumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sbs_damdang VARCHAR(2) DEFAULT '', "
            SQL = SQL & " sbs_bank VARCHAR(2) DEFAULT '', "
            SQL = SQL & " sbs_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " sbs_username VARCHAR(20) DEFAULT '', "
            SQL = SQL & " sbs_etc1 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " sbs_etc2 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " sbs_etc3 VARCHAR(100) DEFAULT '', "
            ' The nine-column key makes a row unique only across all nine values together. Two
            ' rows that differ only in sbs_stime are both accepted.
            SQL = SQL & " PRIMARY KEY ( sbs_saup, sbs_ymd, sbs_weibgu, sbs_yuhyung, sbs_saupkiho, sbs_chart, sbs_gubun, sbs_symd, sbs_stime )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub
    ''' <summary>
    ''' Create-only, keyed by the two-character bank_code.
    ''' </summary>
    Private Sub BankCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim thisSchemaTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If thisSchemaTable.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " bank_code VARCHAR(2) NOT NULL, "
            SQL = SQL & " bank_name VARCHAR(50) DEFAULT '', "
            SQL = SQL & " bank_num VARCHAR(30) DEFAULT '', "
            SQL = SQL & " bank_master VARCHAR(10) DEFAULT '', "
            SQL = SQL & " bank_etc1 VARCHAR(60) DEFAULT '', "
            SQL = SQL & " bank_etc2 VARCHAR(60) DEFAULT '', "
            SQL = SQL & " PRIMARY KEY ( bank_code )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub
    ''' <summary>
    ''' Create-only. An existing table is left as it is.
    ''' </summary>
    Private Sub SbdCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim thisSchemaTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If thisSchemaTable.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " sbd_saupkiho VARCHAR(11) NOT NULL, "
            SQL = SQL & " sbd_code VARCHAR(2) NOT NULL, "
            SQL = SQL & " sbd_name VARCHAR(50) DEFAULT '', "
            SQL = SQL & " sbd_tel VARCHAR(20) DEFAULT '', "
            SQL = SQL & " sbd_ctel VARCHAR(20) DEFAULT '', "
            SQL = SQL & " sbd_etc1 VARCHAR(60) DEFAULT '', "
            SQL = SQL & " sbd_etc2 VARCHAR(60) DEFAULT '', "
            ' The pair (sbd_saupkiho, sbd_code) is unique, so each sbd_saupkiho can hold many
            ' sbd_code entries.
            SQL = SQL & " PRIMARY KEY ( sbd_saupkiho, sbd_code )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub
    ''' <summary>
    ''' Create-only. An existing table is left as it is.
    ''' </summary>
    Private Sub SeCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim thisSchemaTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If thisSchemaTable.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " se_code VARCHAR(3) NOT NULL, "
            SQL = SQL & " se_name VARCHAR(12) DEFAULT '', "
            SQL = SQL & " se_email VARCHAR(255) DEFAULT '', "
            ' se_code alone is the key, so each three-character code has exactly one row.
            SQL = SQL & " PRIMARY KEY ( se_code )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub
End Class
