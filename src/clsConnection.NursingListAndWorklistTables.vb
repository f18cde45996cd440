' Ensures that a set of MySQL/MariaDB tables exists under a caller-chosen database and table name:
' patient assessment lists, an index/code reference table, per-day chart entries, money entries,
' monthly doctor counts, per-visit drug lines, and worklist, report and queue tables. Each routine
' first reads the table's schema. An empty schema result means it builds and runs a CREATE TABLE,
' adding MariaDB Aria engine options when WSREC.DBEtc is "4". Several routines also check that
' schema snapshot for a marker column and run an ALTER TABLE to bring an older table up to date.
' No routine depends on another, so they can run in any order.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient


Imports System.Data


Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports DevComponents.Editors.DateTimeAdv
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports pelnodexModCommon.clsCommon
Imports pelnodexModComRecord
Imports pelnodexCalculateStructure
Imports GrapeCity.Spreadsheet

Imports pelnodexVarSetup.clsVarSetup


Partial Public Class clsConnection

#Region "SYPListCreate"

    ''' <summary>
    ''' Creates the syp table when it is absent, or upgrades an existing one that lacks syp_enctype.
    ''' The same create-or-upgrade shape is repeated for the pne, sep and pi tables.
    ''' </summary>
    Private Sub SYPListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""
        Dim dt As DataTable

        ' The schema rows are read once, and both branches below use this snapshot. An empty
        ' result is taken to mean that the table does not exist yet.
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            ' IF NOT EXISTS makes the statement a no-op rather than an error if the table appears
            ' between the schema check and this call.
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery = SqlQuery & " syp_ymd VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " syp_chart VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " syp_yuhyung VARCHAR(2) NOT NULL, "
            SqlQuery = SqlQuery & " syp_ibymd VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " syp_startymd VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " syp_suname VARCHAR(50) DEFAULT '', "
            SqlQuery = SqlQuery & " syp_sex VARCHAR(1) DEFAULT '', "
            SqlQuery = SqlQuery & " syp_nai VARCHAR(3) DEFAULT '', "
            SqlQuery = SqlQuery & " syp_jumin VARCHAR(48) DEFAULT '', "
            SqlQuery = SqlQuery & " syp_byungsil VARCHAR(15) DEFAULT '', "
            ' The answer columns form seven groups of three integers (q1in1 to q7in3), followed by
            ' the single columns q8 and q9. Each defaults to 0, so a row inserted without answers
            ' reads as all zeros.
            SqlQuery = SqlQuery & " syp_q1in1 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q1in2 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q1in3 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q2in1 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q2in2 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q2in3 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q3in1 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q3in2 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q3in3 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q4in1 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q4in2 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q4in3 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q5in1 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q5in2 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q5in3 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q6in1 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q6in2 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q6in3 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q7in1 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q7in2 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q7in3 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q8 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_q9 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_doctor INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " syp_tester VARCHAR(20) DEFAULT '', "
            SqlQuery = SqlQuery & " syp_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " syp_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " syp_etc3 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " syp_etc4 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " syp_etc5 VARCHAR(255) DEFAULT '', "
            ' New rows get 'Y' unless the inserter supplies another value.
            SqlQuery = SqlQuery & " syp_enctype VARCHAR(1) DEFAULT 'Y', "
            ' Because the key is composite, each combination of ymd, chart, yuhyung, ibymd and
            ' startymd holds exactly one row. For example, a second insert of (ymd, chart,
            ' yuhyung, ibymd, startymd) equal to an existing row is rejected as a duplicate key.
            SqlQuery = SqlQuery & " PRIMARY KEY ( syp_ymd, syp_chart, syp_yuhyung, syp_ibymd, syp_startymd ))  "
            ' The engine clause goes after the closing parenthesis as a table option. This gives a
            ' non-transactional Aria table on MariaDB; any other DBEtc value leaves the server's
            ' default engine.
            If WSREC.DBEtc = "4" Then
                SqlQuery = SqlQuery & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' The table name is concatenated straight into the SQL text, so DbName and tbName must
            ' already be valid identifiers.
            DB_EXECUTE(myCon, SqlQuery, DbName)
        Else
            'syp_enctype
            If FieldExist(dt, "syp_enctype") = False Then
                ' A single ALTER adds the marker column and tightens syp_jumin to NOT NULL at 48
                ' characters. Rows already in the table receive the column default 'Y' for
                ' syp_enctype. The check runs only while syp_enctype is missing, so the upgrade is
                ' applied at most once.
                SqlQuery = " ALTER TABLE " & tbName & " "
                SqlQuery = SqlQuery & " ADD syp_enctype VARCHAR(1) DEFAULT 'Y', "
                SqlQuery = SqlQuery & " MODIFY syp_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
        End If
    End Sub

#End Region

#Region "PNEListCreate"

    ''' <summary>
    ''' Creates or upgrades the pne table. Unlike syp, rows are identified by an auto-increment
    ''' number, and each row carries an audit trail for insert, update and dc actions.
    ''' </summary>
    Private Sub PNEListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""
        Dim dt As DataTable

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' The server assigns pne_auto, for example 1, 2, 3 on successive inserts, so inserters
            ' leave it out.
            SqlQuery = SqlQuery & " pne_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SqlQuery = SqlQuery & " pne_ymd VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " pne_chart VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " pne_yuhyung VARCHAR(2) NOT NULL, "
            SqlQuery = SqlQuery & " pne_ibymd VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " pne_startymd VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " pne_suname VARCHAR(50) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_sex VARCHAR(1) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_nai VARCHAR(3) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_jumin VARCHAR(48) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_byungsil VARCHAR(15) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_q1 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " pne_q2 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " pne_q3 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " pne_q4 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " pne_q5 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " pne_q6 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " pne_doctor INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " pne_tester VARCHAR(20) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_etc3 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_etc4 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_etc5 VARCHAR(255) DEFAULT '', "
            ' pne_dc is NOT NULL with a default of '0', and it is part of the secondary index, so
            ' lookups can filter on it together with the date and chart fields.
            SqlQuery = SqlQuery & " pne_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlQuery = SqlQuery & " pne_indate VARCHAR(20) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_update VARCHAR(20) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_dcdate VARCHAR(20) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_inuser VARCHAR(20) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_upuser VARCHAR(20) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_dcuser VARCHAR(20) DEFAULT '', "
            ' The in/up/dc columns form three parallel sets: a date string, a user, a MEDIUMBLOB
            ' sign and a TEXT cert for each action. The BLOB and TEXT columns have no default and
            ' start as NULL.
            SqlQuery = SqlQuery & " pne_insign MEDIUMBLOB, "
            SqlQuery = SqlQuery & " pne_upsign MEDIUMBLOB, "
            SqlQuery = SqlQuery & " pne_dcsign MEDIUMBLOB, "
            SqlQuery = SqlQuery & " pne_incert TEXT, "
            SqlQuery = SqlQuery & " pne_upcert TEXT, "
            SqlQuery = SqlQuery & " pne_dccert TEXT, "
            SqlQuery = SqlQuery & " pne_etc6 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_etc7 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_etc8 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_etc9 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_etc10 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " pne_enctype VARCHAR(1) DEFAULT 'Y', "
            SqlQuery = SqlQuery & " PRIMARY KEY ( pne_auto ), "
            ' The index is not unique. Two rows with identical ymd, chart, yuhyung, ibymd,
            ' startymd and dc are both accepted and differ only in pne_auto.
            SqlQuery = SqlQuery & " INDEX emrpneindex ( pne_ymd, pne_chart, pne_yuhyung, pne_ibymd, pne_startymd, pne_dc )) "
            If WSREC.DBEtc = "4" Then
                SqlQuery = SqlQuery & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlQuery, DbName)
        Else
            'pne_enctype
            If FieldExist(dt, "pne_enctype") = False Then
                ' This is the same one-time upgrade as for syp. It adds pne_enctype with default
                ' 'Y' for existing rows and sets pne_jumin to NOT NULL VARCHAR(48).
                SqlQuery = " ALTER TABLE " & tbName & " "
                SqlQuery = SqlQuery & " ADD pne_enctype VARCHAR(1) DEFAULT 'Y', "
                SqlQuery = SqlQuery & " MODIFY pne_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
        End If
    End Sub

#End Region

#Region "SEPListCreate"

    ''' <summary>
    ''' Creates or upgrades the sep table. Its layout matches pne except for the answer columns,
    ''' which are sep_q1 and sep_q21 to sep_q24.
    ''' </summary>
    Private Sub SEPListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""
        Dim dt As DataTable

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery = SqlQuery & " sep_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SqlQuery = SqlQuery & " sep_ymd VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " sep_chart VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " sep_yuhyung VARCHAR(2) NOT NULL, "
            SqlQuery = SqlQuery & " sep_ibymd VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " sep_startymd VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " sep_suname VARCHAR(50) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_sex VARCHAR(1) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_nai VARCHAR(3) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_jumin VARCHAR(48) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_byungsil VARCHAR(15) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_q1 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " sep_q21 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " sep_q22 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " sep_q23 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " sep_q24 INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " sep_doctor INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " sep_tester VARCHAR(20) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_etc3 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_etc4 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_etc5 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlQuery = SqlQuery & " sep_indate VARCHAR(20) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_update VARCHAR(20) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_dcdate VARCHAR(20) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_inuser VARCHAR(20) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_upuser VARCHAR(20) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_dcuser VARCHAR(20) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_insign MEDIUMBLOB, "
            SqlQuery = SqlQuery & " sep_upsign MEDIUMBLOB, "
            SqlQuery = SqlQuery & " sep_dcsign MEDIUMBLOB, "
            SqlQuery = SqlQuery & " sep_incert TEXT, "
            SqlQuery = SqlQuery & " sep_upcert TEXT, "
            SqlQuery = SqlQuery & " sep_dccert TEXT, "
            SqlQuery = SqlQuery & " sep_etc6 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_etc7 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_etc8 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_etc9 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_etc10 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " sep_enctype VARCHAR(1) DEFAULT 'Y', "
            SqlQuery = SqlQuery & " PRIMARY KEY ( sep_auto ), "
            ' The index is non-unique over the natural fields plus sep_dc, so several rows may
            ' share these values and are told apart only by sep_auto.
            SqlQuery = SqlQuery & " INDEX emrsepindex ( sep_ymd, sep_chart, sep_yuhyung, sep_ibymd, sep_startymd, sep_dc ))  "
            If WSREC.DBEtc = "4" Then
                SqlQuery = SqlQuery & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlQuery, DbName)
        Else
            'sep_enctype
            If FieldExist(dt, "sep_enctype") = False Then
                ' This is a one-time upgrade triggered only by a missing sep_enctype. Existing
                ' rows get 'Y', and sep_jumin becomes NOT NULL VARCHAR(48).
                SqlQuery = " ALTER TABLE " & tbName & " "
                SqlQuery = SqlQuery & " ADD sep_enctype VARCHAR(1) DEFAULT 'Y', "
                SqlQuery = SqlQuery & " MODIFY sep_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
        End If
    End Sub

#End Region

#Region "ADRGCreate"

    ''' <summary>
    ''' Creates the adrg table only when it is absent. There is no upgrade branch, so an existing
    ''' table is left exactly as it is.
    ''' </summary>
    Private Sub ADRGCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' adrg_index is one character and is part of the key, so the same adrg_code can appear
            ' once for each index value.
            SqlQuery = SqlQuery & " adrg_index VARCHAR(1) NOT NULL, "
            SqlQuery = SqlQuery & " adrg_code VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " adrg_myung VARCHAR(100) NOT NULL, "
            SqlQuery = SqlQuery & " adrg_ldrgcode VARCHAR(8) DEFAULT '', "
            ' The adl step, min and max columns are integers that default to 0 when not supplied.
            SqlQuery = SqlQuery & " adrg_adlstep INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " adrg_adlmin INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " adrg_adlmax INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " adrg_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " adrg_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " adrg_etc3 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " adrg_etc4 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " adrg_etc5 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " PRIMARY KEY ( adrg_index, adrg_code ))  "
            If WSREC.DBEtc = "4" Then
                SqlQuery = SqlQuery & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

#End Region

#Region "I/O"

#Region "IngChartCreate"

    ''' <summary>
    ''' Creates the ing table when absent. There is no upgrade path for an existing table.
    ''' </summary>
    Private Sub IngChartCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery = SqlQuery & " ing_saup VARCHAR(2) NOT NULL, "
            SqlQuery = SqlQuery & " ing_weibgu VARCHAR(1) NOT NULL, "
            SqlQuery = SqlQuery & " ing_chart VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " ing_yuhyung VARCHAR(2) NOT NULL, "
            SqlQuery = SqlQuery & " ing_jinchal VARCHAR(2) NOT NULL, "
            SqlQuery = SqlQuery & " ing_ymd VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " ing_ingtime VARCHAR(6) NOT NULL, "
            SqlQuery = SqlQuery & " ing_suname VARCHAR(50) NOT NULL, "
            SqlQuery = SqlQuery & " ing_comname VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " ing_usingname VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " ing_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " ing_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " ing_etc3 VARCHAR(255) DEFAULT '', "
            ' ing_ingtime is not in the key. This means one row per saup, weibgu, chart, yuhyung,
            ' jinchal and ymd: a second row for the same day with a different time conflicts with
            ' the first.
            SqlQuery = SqlQuery & " PRIMARY KEY ( ing_saup, ing_weibgu, ing_chart, ing_yuhyung, ing_jinchal, ing_ymd ))  "
            If WSREC.DBEtc = "4" Then
                SqlQuery = SqlQuery & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

#End Region

#Region "GBCreate"

    ''' <summary>
    ''' Creates the gb table, or applies up to two independent upgrades to an older layout. Both
    ''' upgrades are judged against the single schema snapshot taken here.
    ''' </summary>
    Private Sub GBCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' The surrogate key is a plain INT, unlike the BIGINT keys of pne and sep.
            SqlQuery = SqlQuery & " gb_auto INT NOT NULL AUTO_INCREMENT, "
            SqlQuery = SqlQuery & " gb_ymd VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " gb_num VARCHAR(5) NOT NULL, "
            SqlQuery = SqlQuery & " gb_gubun VARCHAR(2) NOT NULL, "
            SqlQuery = SqlQuery & " gb_time VARCHAR(4) DEFAULT '', "
            SqlQuery = SqlQuery & " gb_chart VARCHAR(8) DEFAULT '', "
            SqlQuery = SqlQuery & " gb_yuhyung VARCHAR(2) DEFAULT '', "
            SqlQuery = SqlQuery & " gb_jongbl VARCHAR(1) DEFAULT '', "
            SqlQuery = SqlQuery & " gb_suname VARCHAR(50) DEFAULT '', "
            SqlQuery = SqlQuery & " gb_sex VARCHAR(1) DEFAULT '', "
            SqlQuery = SqlQuery & " gb_bscode VARCHAR(3) DEFAULT '', "
            ' The amount columns are DOUBLE with no default, so an amount that is not supplied is
            ' stored as NULL rather than 0.
            SqlQuery = SqlQuery & " gb_inkumak DOUBLE, "
            SqlQuery = SqlQuery & " gb_inkumakcard DOUBLE, "
            SqlQuery = SqlQuery & " gb_inuser VARCHAR(10) DEFAULT '', "
            SqlQuery = SqlQuery & " gb_hbkumak DOUBLE, "
            SqlQuery = SqlQuery & " gb_hbuser VARCHAR(10) DEFAULT '', "
            SqlQuery = SqlQuery & " gb_memo TEXT, "
            SqlQuery = SqlQuery & " gb_etc1 VARCHAR(60) DEFAULT '', "
            SqlQuery = SqlQuery & " gb_etc2 VARCHAR(60) DEFAULT '', "
            SqlQuery = SqlQuery & " gb_etc3 VARCHAR(60) DEFAULT '', "
            SqlQuery = SqlQuery & " PRIMARY KEY ( gb_auto ), "
            ' The index is non-unique over gubun, ymd and num. It is created with the same name
            ' and column order in both the create path and the upgrade path.
            SqlQuery = SqlQuery & " INDEX gbindex( gb_gubun, gb_ymd, gb_num )) "
            If WSREC.DBEtc = "4" Then
                SqlQuery = SqlQuery & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlQuery, DbName)
        Else
            ' gb_time stands as the marker for all three columns added here. A table that already
            ' has gb_time is not checked for gb_inkumakcard or gb_memo.
            If FieldExist(dt, "gb_time") = False Then
                SqlQuery = " ALTER TABLE " & tbName
                ' The AFTER clauses place each new column next to its related column, reproducing
                ' the column order of a freshly created table.
                SqlQuery = SqlQuery & " ADD COLUMN gb_time VARCHAR(4) DEFAULT '' AFTER gb_gubun, "
                SqlQuery = SqlQuery & " ADD COLUMN gb_inkumakcard DOUBLE AFTER gb_inkumak, "
                SqlQuery = SqlQuery & " ADD COLUMN gb_memo TEXT AFTER gb_hbuser "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If

            ' This check is independent of the one above, so a very old table can receive both
            ' upgrades in the same call.
            If FieldExist(dt, "gb_auto") = False Then
                SqlQuery = " ALTER TABLE " & tbName
                ' All four changes go in one statement because MySQL requires an AUTO_INCREMENT
                ' column to be a key. The statement also needs an existing primary key to drop,
                ' since DROP PRIMARY KEY fails when there is none.
                SqlQuery = SqlQuery & " DROP PRIMARY KEY, "
                ' Adding an AUTO_INCREMENT column to a filled table numbers the existing rows 1,
                ' 2, 3 and so on. FIRST puts the column in the same position it has in the create
                ' path.
                SqlQuery = SqlQuery & " ADD COLUMN gb_auto INT NOT NULL AUTO_INCREMENT FIRST, "
                SqlQuery = SqlQuery & " ADD PRIMARY KEY (gb_auto), "
                SqlQuery = SqlQuery & " ADD INDEX gbindex(gb_gubun, gb_ymd, gb_num) "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
        End If
    End Sub

#End Region

#Region "DocIlsuCreate"

    ''' <summary>
    ''' Creates the di table when absent. There is no upgrade branch.
    ''' </summary>
    Private Sub DocIlsuCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery = SqlQuery & " di_saup VARCHAR(2) NOT NULL, "
            SqlQuery = SqlQuery & " di_ym VARCHAR(6) NOT NULL, "
            SqlQuery = SqlQuery & " di_week VARCHAR(1) NOT NULL, "
            SqlQuery = SqlQuery & " di_jinchal VARCHAR(2) NOT NULL, "
            SqlQuery = SqlQuery & " di_doctorno VARCHAR(10) NOT NULL, "
            SqlQuery = SqlQuery & " di_doctorname VARCHAR(20) DEFAULT '', "
            ' di_doctorjumin is only 13 characters wide, and this table has no enctype column,
            ' unlike the 48-character jumin columns elsewhere in this class.
            SqlQuery = SqlQuery & " di_doctorjumin VARCHAR(13) DEFAULT '', "
            SqlQuery = SqlQuery & " di_doctorsu INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " di_movesu INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " di_jinilsu INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " di_username VARCHAR(20) DEFAULT '', "
            SqlQuery = SqlQuery & " di_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " di_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery = SqlQuery & " di_etc3 VARCHAR(255) DEFAULT '', "
            ' The key yields one row per saup, month (di_ym), single-character week, jinchal and
            ' doctor number.
            SqlQuery = SqlQuery & " PRIMARY KEY ( di_saup, di_ym, di_week, di_jinchal, di_doctorno ))  "
            If WSREC.DBEtc = "4" Then
                SqlQuery = SqlQuery & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

#End Region

#Region "PhamInCreate"

    ''' <summary>
    ''' Creates the pi table when absent, or adds pi_enctype to an existing one.
    ''' </summary>
    Private Sub PhamInCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""
        Dim dt As DataTable

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery = SqlQuery & " pi_ymd VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " pi_saup VARCHAR(2) NOT NULL, "
            SqlQuery = SqlQuery & " pi_chart VARCHAR(8) NOT NULL, "
            SqlQuery = SqlQuery & " pi_yuhyung VARCHAR(2) NOT NULL, "
            SqlQuery = SqlQuery & " pi_jinchal VARCHAR(2) NOT NULL, "
            ' pi_dup is part of the key and has no default. Inserters must supply it so that
            ' several lines can share the same ymd, saup, chart, yuhyung and jinchal, for example
            ' with pi_dup 1 and 2.
            SqlQuery = SqlQuery & " pi_dup INTEGER NOT NULL, "
            SqlQuery = SqlQuery & " pi_yscode VARCHAR(8) DEFAULT '', "
            SqlQuery = SqlQuery & " pi_ysmyung VARCHAR(100) DEFAULT '', "
            ' pi_ilto, pi_danga and pi_kumak are FLOAT, while pi_chongto is an INTEGER. All four
            ' default to 0.
            SqlQuery = SqlQuery & " pi_ilto FLOAT DEFAULT 0, "
            SqlQuery = SqlQuery & " pi_chongto INTEGER DEFAULT 0, "
            SqlQuery = SqlQuery & " pi_danga FLOAT DEFAULT 0, "
            SqlQuery = SqlQuery & " pi_kumak FLOAT DEFAULT 0, "
            SqlQuery = SqlQuery & " pi_suname VARCHAR(50) DEFAULT '', "
            SqlQuery = SqlQuery & " pi_jumin VARCHAR(48) DEFAULT '', "
            SqlQuery = SqlQuery & " pi_sex VARCHAR(1) DEFAULT '', "
            SqlQuery = SqlQuery & " pi_nai VARCHAR(3) DEFAULT '', "
            SqlQuery = SqlQuery & " pi_ibymd VARCHAR(8) DEFAULT '', "
            SqlQuery = SqlQuery & " pi_byungdong VARCHAR(9) DEFAULT '', "
            SqlQuery = SqlQuery & " pi_jinchalmyung VARCHAR(30) DEFAULT '', "
            SqlQuery = SqlQuery & " pi_enctype VARCHAR(1) DEFAULT 'Y', "
            SqlQuery = SqlQuery & " PRIMARY KEY ( pi_ymd, pi_saup, pi_chart, pi_yuhyung, pi_jinchal, pi_dup )) "
            If WSREC.DBEtc = "4" Then
                SqlQuery = SqlQuery & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlQuery, DbName)
        Else
            'pi_enctype
            If FieldExist(dt, "pi_enctype") = False Then
                ' This is the same one-time upgrade as for the list tables. It adds pi_enctype
                ' with 'Y' for existing rows and sets pi_jumin to NOT NULL VARCHAR(48).
                SqlQuery = " ALTER TABLE " & tbName & " "
                SqlQuery = SqlQuery & " ADD pi_enctype VARCHAR(1) DEFAULT 'Y', "
                SqlQuery = SqlQuery & " MODIFY pi_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
        End If
    End Sub

#End Region

#Region "MwlCreate"

    ''' <summary>
    ''' Creates the worklist table when absent and never alters an existing one. The upper-case
    ''' column names differ from this class's prefixed naming style.
    ''' </summary>
    Private Sub MwlCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' MWL_KEY is the primary key but is not AUTO_INCREMENT, so every insert must supply a
            ' unique value.
            SqlQuery = SqlQuery & " MWL_KEY INTEGER NOT NULL, "
            ' TRIGGER_DTTM and REPLICA_DTTM hold 14-character strings. SCHEDULED_DTTM is a real
            ' DATETIME, and IMAGING_REQUEST_DTTM and PATIENT_BIRTH_DTTM are DATE, which store no
            ' time of day.
            SqlQuery = SqlQuery & " TRIGGER_DTTM VARCHAR(14), "
            SqlQuery = SqlQuery & " REPLICA_DTTM VARCHAR(14), "
            SqlQuery = SqlQuery & " CHARACTER_SET VARCHAR(32), "
            SqlQuery = SqlQuery & " SCHEDULED_AETITLE VARCHAR(16), "
            SqlQuery = SqlQuery & " SCHEDULED_DTTM DATETIME, "
            SqlQuery = SqlQuery & " SCHEDULED_MODALITY VARCHAR(8), "
            SqlQuery = SqlQuery & " SCHEDULED_STATION VARCHAR(32), "
            SqlQuery = SqlQuery & " SCHEDULED_LOCATION VARCHAR(32), "
            SqlQuery = SqlQuery & " SCHEDULED_PROC_ID VARCHAR(32), "
            SqlQuery = SqlQuery & " SCHEDULED_PROC_DESC VARCHAR(64), "
            SqlQuery = SqlQuery & " SCHEDULED_ACTION_CODES VARCHAR(255), "
            SqlQuery = SqlQuery & " SCHEDULED_PROC_STATUS VARCHAR(32), "
            SqlQuery = SqlQuery & " PREMEDICATION VARCHAR(32), "
            SqlQuery = SqlQuery & " CONTRAST_AGENT VARCHAR(32), "
            SqlQuery = SqlQuery & " REQUESTED_PROC_ID VARCHAR(32), "
            SqlQuery = SqlQuery & " REQUESTED_PROC_DESC VARCHAR(64), "
            SqlQuery = SqlQuery & " REQUESTED_PROC_CODES VARCHAR(255), "
            SqlQuery = SqlQuery & " REQUESTED_PROC_PRIORITY VARCHAR(32), "
            SqlQuery = SqlQuery & " REQUESTED_PROC_REASON VARCHAR(64), "
            SqlQuery = SqlQuery & " REQUESTED_PROC_COMMENTS VARCHAR(255), "
            SqlQuery = SqlQuery & " STUDY_INSTANCE_UID VARCHAR(64), "
            SqlQuery = SqlQuery & " PROC_PLACER_ORDER_NO VARCHAR(32), "
            SqlQuery = SqlQuery & " PROC_FILLER_ORDER_NO VARCHAR(32), "
            SqlQuery = SqlQuery & " ACCESSION_NO VARCHAR(32), "
            SqlQuery = SqlQuery & " PERFORM_DOCTOR VARCHAR(32), "
            SqlQuery = SqlQuery & " REQUEST_DOCTOR VARCHAR(32), "
            SqlQuery = SqlQuery & " REFER_DOCTOR VARCHAR(32), "
            SqlQuery = SqlQuery & " REQUEST_DEPARTMENT VARCHAR(32), "
            SqlQuery = SqlQuery & " IMAGING_REQUEST_REASON VARCHAR(64), "
            SqlQuery = SqlQuery & " IMAGING_REQUEST_COMMENTS VARCHAR(255), "
            SqlQuery = SqlQuery & " IMAGING_REQUEST_DTTM DATE, "
            SqlQuery = SqlQuery & " ISR_PLACER_ORDER_NO VARCHAR(32), "
            SqlQuery = SqlQuery & " ISR_FILLER_ORDER_NO VARCHAR(32), "
            SqlQuery = SqlQuery & " ADMISSION_ID VARCHAR(32), "
            SqlQuery = SqlQuery & " PATIENT_TRANSPORT VARCHAR(32), "
            SqlQuery = SqlQuery & " PATIENT_LOCATION VARCHAR(32), "
            SqlQuery = SqlQuery & " PATIENT_RESIDENCY VARCHAR(32), "
            SqlQuery = SqlQuery & " PATIENT_NAME VARCHAR(32), "
            SqlQuery = SqlQuery & " PATIENT_ID VARCHAR(32), "
            SqlQuery = SqlQuery & " PATIENT_BIRTH_DTTM DATE, "
            SqlQuery = SqlQuery & " PATIENT_SEX VARCHAR(1), "
            SqlQuery = SqlQuery & " PATIENT_WEIGHT VARCHAR(16), "
            SqlQuery = SqlQuery & " PATIENT_SIZE VARCHAR(16), "
            SqlQuery = SqlQuery & " PATIENT_STATE VARCHAR(32), "
            SqlQuery = SqlQuery & " CONFIDENTIALITY VARCHAR(32), "
            SqlQuery = SqlQuery & " PREGNANCY_STATUS VARCHAR(32), "
            SqlQuery = SqlQuery & " MEDICAL_ALERTS VARCHAR(32), "
            SqlQuery = SqlQuery & " CONTRAST_ALLERGIES VARCHAR(32), "
            SqlQuery = SqlQuery & " SPECIAL_NEEDS VARCHAR(32), "
            SqlQuery = SqlQuery & " SPECIALTY VARCHAR(32), "
            SqlQuery = SqlQuery & " DIAGNOSIS TEXT, "
            ' Apart from MWL_KEY, no column is NOT NULL, so any column an insert leaves out is
            ' NULL.
            SqlQuery = SqlQuery & " PRIMARY KEY ( MWL_KEY )) "
            If WSREC.DBEtc = "4" Then
                SqlQuery = SqlQuery & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

#End Region

#Region "ReportWlCreate"

    ''' <summary>
    ''' Creates the report table when absent. There is no upgrade branch.
    ''' </summary>
    Private Sub ReportWlCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery = SqlQuery & " TRIGGER_DTTM VARCHAR(14), "
            SqlQuery = SqlQuery & " REPLICA_DTTM VARCHAR(14), "
            ' EXAM_ID is the only NOT NULL column and the sole primary key, so the table holds at
            ' most one report row per exam.
            SqlQuery = SqlQuery & " EXAM_ID VARCHAR(32) NOT NULL, "
            SqlQuery = SqlQuery & " PATIENT_ID VARCHAR(32), "
            SqlQuery = SqlQuery & " REPORT_STAT VARCHAR(4), "
            SqlQuery = SqlQuery & " CREATOR_ID VARCHAR(32), "
            SqlQuery = SqlQuery & " CREATOR_NAME VARCHAR(32), "
            ' Each stage (create, dictate, transcribe, approve, revise) has an id, a name and a
            ' 14-character time string, all nullable.
            SqlQuery = SqlQuery & " CREATE_DTTM VARCHAR(14), "
            SqlQuery = SqlQuery & " DICTATOR_ID VARCHAR(32), "
            SqlQuery = SqlQuery & " DICTATOR_NAME VARCHAR(32), "
            SqlQuery = SqlQuery & " DICTATE_DTTM VARCHAR(14), "
            SqlQuery = SqlQuery & " TRANSCRIBER_ID VARCHAR(32), "
            SqlQuery = SqlQuery & " TRANSCRIBER_NAME VARCHAR(32), "
            SqlQuery = SqlQuery & " TRANSCRIBE_DTTM VARCHAR(14), "
            SqlQuery = SqlQuery & " APPROVER_ID VARCHAR(32), "
            SqlQuery = SqlQuery & " APPROVER_NAME VARCHAR(32), "
            SqlQuery = SqlQuery & " APPROVE_DTTM VARCHAR(14), "
            SqlQuery = SqlQuery & " REVISER_ID VARCHAR(32), "
            SqlQuery = SqlQuery & " REVISER_NAME VARCHAR(32), "
            SqlQuery = SqlQuery & " REVISE_DTTM VARCHAR(14), "
            SqlQuery = SqlQuery & " REPORT_TYPE VARCHAR(2), "
            SqlQuery = SqlQuery & " REPORT_TEXT TEXT, "
            SqlQuery = SqlQuery & " CONCLUSION TEXT, "
            SqlQuery = SqlQuery & " PRIMARY KEY ( EXAM_ID )) "
            If WSREC.DBEtc = "4" Then
                SqlQuery = SqlQuery & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

#End Region

#Region "QueueRecordCreate"

    ''' <summary>
    ''' Creates the queue table when absent. There is no upgrade branch.
    ''' </summary>
    Private Sub QueueRecordCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' oid is the primary key without AUTO_INCREMENT, so inserters must provide a unique
            ' oid.
            SqlQuery = SqlQuery & " oid INTEGER NOT NULL, "
            SqlQuery = SqlQuery & " classid INTEGER, "
            SqlQuery = SqlQuery & " birthdate DATETIME, "
            SqlQuery = SqlQuery & " bodypart VARCHAR(80), "
            SqlQuery = SqlQuery & " cardcode VARCHAR(20), "
            SqlQuery = SqlQuery & " lastname VARCHAR(25), "
            SqlQuery = SqlQuery & " firstname VARCHAR(20), "
            SqlQuery = SqlQuery & " middlename VARCHAR(20), "
            SqlQuery = SqlQuery & " diagnversion VARCHAR(10), "
            SqlQuery = SqlQuery & " diagncomment VARCHAR(250), "
            SqlQuery = SqlQuery & " diagncode VARCHAR(10), "
            SqlQuery = SqlQuery & " reqinstitution VARCHAR(30), "
            SqlQuery = SqlQuery & " reqphfirstname VARCHAR(20), "
            SqlQuery = SqlQuery & " reqphmiddlename VARCHAR(20), "
            SqlQuery = SqlQuery & " reqphphone VARCHAR(20), "
            SqlQuery = SqlQuery & " resdiagnversion VARCHAR(10), "
            SqlQuery = SqlQuery & " resdiagncode VARCHAR(10), "
            SqlQuery = SqlQuery & " resdiagncomment VARCHAR(250), "
            SqlQuery = SqlQuery & " physiciancode1 VARCHAR(8), "
            SqlQuery = SqlQuery & " physiciancode2 VARCHAR(8), "
            SqlQuery = SqlQuery & " room VARCHAR(20), "
            ' dose is REAL, while urgent and status are SMALLINT.
            SqlQuery = SqlQuery & " dose REAL, "
            SqlQuery = SqlQuery & " urgent SMALLINT, "
            SqlQuery = SqlQuery & " id INTEGER, "
            SqlQuery = SqlQuery & " patientstatus VARCHAR(1), "
            SqlQuery = SqlQuery & " wardinfo VARCHAR(20), "
            SqlQuery = SqlQuery & " modalityname VARCHAR(30), "
            SqlQuery = SqlQuery & " reqdepartment VARCHAR(60), "
            SqlQuery = SqlQuery & " reqphlastname VARCHAR(25), "
            SqlQuery = SqlQuery & " sex VARCHAR(1), "
            ' status and timedate are the only NOT NULL columns besides oid, and neither has a
            ' default, so inserts must set both.
            SqlQuery = SqlQuery & " status SMALLINT NOT NULL, "
            SqlQuery = SqlQuery & " studyid INTEGER, "
            SqlQuery = SqlQuery & " studyname VARCHAR(60), "
            SqlQuery = SqlQuery & " sugacode VARCHAR(20), "
            SqlQuery = SqlQuery & " timedate DATETIME NOT NULL, "
            ' The engine clause below follows the same rule as every other table in this class.
            SqlQuery = SqlQuery & " PRIMARY KEY ( oid )) "
            If WSREC.DBEtc = "4" Then
                SqlQuery = SqlQuery & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

#End Region

#End Region

End Class
