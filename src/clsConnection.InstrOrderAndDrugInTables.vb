' Makes sure six MySQL/MariaDB tables exist with the expected columns and indexes: those with
' column prefixes io, iol, ps, di, dil and epl. Each method reads the table's current schema once
' into a DataTable. If the result has rows, the table is taken to exist, and the method patches in
' whatever columns or indexes FieldExist or IndexExist report as missing. If the result is empty,
' it issues one CREATE TABLE statement. Every statement is built by string concatenation and run
' through DB_EXECUTE with the database name. The only outside setting read is WSREC.DBEtc, which
' chooses the storage-engine options on creation.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports GrapeCity.Spreadsheet
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the io table, or brings an existing one up to date. The three upgrade checks are
    ''' independent, so a table missing several features gets one ALTER per missing feature, run in
    ''' the order written.
    ''' </summary>
    Private Sub InstrOrderCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""

        ' The schema is read only once, before any ALTER runs. Later checks in this method test
        ' this snapshot, not the table as changed by earlier ALTERs, so each check must only look
        ' for columns or indexes that no earlier step in the same call adds.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' A non-empty schema result is treated as an existing table. An empty one falls through to
        ' CREATE TABLE.
        If dt.Rows.Count <> 0 Then
            ' io_count is placed right after io_dup. Existing rows receive its default of 0.
            If FieldExist(dt, "io_count") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD io_count INTEGER DEFAULT 0 AFTER io_dup "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
            ' Only io_progress is tested, but both text columns are added in one statement. Both
            ' use AFTER io_ordersrtf, and MySQL applies ADD clauses in order. io_progressrtf lands
            ' after io_ordersrtf first, then io_progress is inserted ahead of it. The result is
            ' io_ordersrtf, io_progress, io_progressrtf, matching the CREATE TABLE order below.
            If FieldExist(dt, "io_progress") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD io_progressrtf TEXT AFTER io_ordersrtf, "
                SqlQuery += " ADD io_progress TEXT AFTER io_ordersrtf "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
            ' Adding io_center means rebuilding emrioindex1 under the same name so the index
            ' includes the new column. The DROP and re-ADD sit in the same statement as the column
            ' additions, because the new index definition refers to io_center, which does not
            ' exist until this statement runs. The drop assumes emrioindex1 is present. As with
            ' the progress columns, adding io_centername first and then io_center, both AFTER
            ' io_ymd, gives the order io_ymd, io_center, io_centername.
            If FieldExist(dt, "io_center") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " DROP INDEX emrioindex1, "
                SqlQuery += " ADD io_centername VARCHAR(100) NOT NULL AFTER io_ymd, "
                SqlQuery += " ADD io_center VARCHAR(10) NOT NULL AFTER io_ymd, "
                SqlQuery += " ADD INDEX emrioindex1 ( io_saup, io_weibgu, io_chart, io_yuhyung, io_jinchal, io_ymd, io_center, io_bcode, io_dup, io_dc )"
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
        Else
            ' Every fragment starts and ends with a space so that tokens stay apart once
            ' concatenated. Every column line ends with a comma, and only the last index line
            ' closes the column list with "))". A column added in the middle must keep its
            ' trailing comma, or the statement will not parse. IF NOT EXISTS makes the statement
            ' do nothing if the table is already there despite an empty schema result.
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' An AUTO_INCREMENT column has to be indexed. The PRIMARY KEY on io_auto below meets
            ' that requirement.
            SqlQuery += " io_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            SqlQuery += " io_saup VARCHAR(2) DEFAULT '', "
            SqlQuery += " io_weibgu VARCHAR(1) DEFAULT '', "
            SqlQuery += " io_chart VARCHAR(8) DEFAULT '', "
            SqlQuery += " io_yuhyung VARCHAR(2) DEFAULT '', "
            SqlQuery += " io_jinchal VARCHAR(2) DEFAULT '', "
            SqlQuery += " io_ymd VARCHAR(8) DEFAULT '', "
            ' io_center and io_centername are NOT NULL with no DEFAULT. An INSERT that leaves them
            ' out therefore depends on the server's SQL mode.
            SqlQuery += " io_center VARCHAR(10) NOT NULL, "
            SqlQuery += " io_centername VARCHAR(100) NOT NULL, "
            SqlQuery += " io_bcode VARCHAR(2) DEFAULT '', "
            SqlQuery += " io_dup INTEGER DEFAULT 0, "
            SqlQuery += " io_count INTEGER DEFAULT 0, "
            SqlQuery += " io_lymd VARCHAR(8) DEFAULT '', "
            SqlQuery += " io_chk VARCHAR(1) DEFAULT '0', "
            SqlQuery += " io_suname VARCHAR(50) DEFAULT '', "
            SqlQuery += " io_sex VARCHAR(1) DEFAULT '', "
            SqlQuery += " io_age VARCHAR(3) DEFAULT '', "
            SqlQuery += " io_bscode VARCHAR(20) DEFAULT '', "
            SqlQuery += " io_orders TEXT, "
            SqlQuery += " io_ordersrtf TEXT, "
            SqlQuery += " io_progress TEXT, "
            SqlQuery += " io_progressrtf TEXT, "
            ' io_dc is NOT NULL with default '0' and is the last column of emrioindex1.
            SqlQuery += " io_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlQuery += " io_indate VARCHAR(20) DEFAULT '', "
            SqlQuery += " io_update VARCHAR(20) DEFAULT '', "
            SqlQuery += " io_dcdate VARCHAR(20) DEFAULT '', "
            SqlQuery += " io_inuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " io_upuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " io_dcuser VARCHAR(20) DEFAULT '', "
            ' The in, up and dc groups each have a date, a user, a MEDIUMBLOB sign column and a
            ' TEXT cert column. The same pattern repeats in every table in this file, followed by
            ' five spare VARCHAR(255) etc columns.
            SqlQuery += " io_insign MEDIUMBLOB, "
            SqlQuery += " io_upsign MEDIUMBLOB, "
            SqlQuery += " io_dcsign MEDIUMBLOB, "
            SqlQuery += " io_incert TEXT, "
            SqlQuery += " io_upcert TEXT, "
            SqlQuery += " io_dccert TEXT, "
            SqlQuery += " io_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery += " io_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery += " io_etc3 VARCHAR(255) DEFAULT '', "
            SqlQuery += " io_etc4 VARCHAR(255) DEFAULT '', "
            SqlQuery += " io_etc5 VARCHAR(255) DEFAULT '', "
            SqlQuery += " PRIMARY KEY ( io_auto ), "
            ' This column list must stay identical to the one rebuilt in the io_center upgrade
            ' above. Otherwise new and upgraded tables would end up with different emrioindex1
            ' definitions.
            SqlQuery += " INDEX emrioindex1 ( io_saup, io_weibgu, io_chart, io_yuhyung, io_jinchal, io_ymd, io_center, io_bcode, io_dup, io_dc )) "
            ' When DBEtc is "4", MariaDB Aria table options are appended after the closing
            ' parenthesis of the column list, where table options belong. Otherwise the server's
            ' default engine is used.
            If WSREC.DBEtc = "4" Then SqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates or upgrades the iol table. It follows the same snapshot-then-branch pattern, with
    ''' one column upgrade and one index upgrade.
    ''' </summary>
    Private Sub InstrOrderListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            ' Adds the two center columns and rebuilds emriolindex1 to include iol_center, all in
            ' one statement, because the index refers to the new column. Placing iol_centername
            ' first and then iol_center, both AFTER iol_lymd, yields iol_lymd, iol_center,
            ' iol_centername.
            If FieldExist(dt, "iol_center") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " DROP INDEX emriolindex1, "
                SqlQuery += " ADD iol_centername VARCHAR(100) NOT NULL AFTER iol_lymd, "
                SqlQuery += " ADD iol_center VARCHAR(10) NOT NULL AFTER iol_lymd, "
                SqlQuery += " ADD INDEX emriolindex1 ( iol_auto, iol_dup, iol_ymd, iol_center, iol_chk, iol_baseetc, iol_dc ) "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
            ' emriolindex2 is checked separately. A table that already has the center columns but
            ' lacks this index still receives it.
            If IndexExist(dt, "emriolindex2") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD INDEX emriolindex2 ( iol_ioauto, iol_center, iol_ymd, iol_chk, iol_base, iol_baseetc, iol_dc ) "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
        Else
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery += " iol_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            ' iol_ioauto is DOUBLE like io_auto and defaults to 0. It is the leading column of
            ' emriolindex2, so lookups filtered on it can use that index.
            SqlQuery += " iol_ioauto DOUBLE DEFAULT 0, "
            SqlQuery += " iol_dup INTEGER DEFAULT 0, "
            SqlQuery += " iol_ymd VARCHAR(8) DEFAULT '', "
            SqlQuery += " iol_lymd VARCHAR(8) DEFAULT '', "
            SqlQuery += " iol_center VARCHAR(10) NOT NULL, "
            SqlQuery += " iol_centername VARCHAR(100) NOT NULL, "
            SqlQuery += " iol_chk VARCHAR(1) DEFAULT '0', "
            SqlQuery += " iol_base VARCHAR(20) DEFAULT '', "
            SqlQuery += " iol_basename VARCHAR(255) DEFAULT '', "
            SqlQuery += " iol_baseetc VARCHAR(20) DEFAULT '', "
            SqlQuery += " iol_etcname VARCHAR(255) DEFAULT '', "
            SqlQuery += " iol_ilto DOUBLE DEFAULT 0, "
            SqlQuery += " iol_chamgo VARCHAR(255) DEFAULT '', "
            SqlQuery += " iol_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlQuery += " iol_indate VARCHAR(20) DEFAULT '', "
            SqlQuery += " iol_update VARCHAR(20) DEFAULT '', "
            SqlQuery += " iol_dcdate VARCHAR(20) DEFAULT '', "
            SqlQuery += " iol_inuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " iol_upuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " iol_dcuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " iol_insign MEDIUMBLOB, "
            SqlQuery += " iol_upsign MEDIUMBLOB, "
            SqlQuery += " iol_dcsign MEDIUMBLOB, "
            SqlQuery += " iol_incert TEXT, "
            SqlQuery += " iol_upcert TEXT, "
            SqlQuery += " iol_dccert TEXT, "
            SqlQuery += " iol_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery += " iol_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery += " iol_etc3 VARCHAR(255) DEFAULT '', "
            SqlQuery += " iol_etc4 VARCHAR(255) DEFAULT '', "
            SqlQuery += " iol_etc5 VARCHAR(255) DEFAULT '', "
            SqlQuery += " PRIMARY KEY ( iol_auto ), "
            ' Both index definitions must match the ALTER statements above so that new and
            ' upgraded tables agree.
            SqlQuery += " INDEX emriolindex1 ( iol_auto, iol_dup, iol_ymd, iol_center, iol_chk, iol_baseetc, iol_dc ), "
            SqlQuery += " INDEX emriolindex2 ( iol_ioauto, iol_center, iol_ymd, iol_chk, iol_base, iol_baseetc, iol_dc )) "
            If WSREC.DBEtc = "4" Then SqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates or upgrades the ps table. It has the most upgrade steps: one grouped column
    ''' addition, the center change and three index additions. Each is tested against the snapshot
    ''' read at the start.
    ''' </summary>
    Private Sub PtScheduleCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            ' One check on ps_added adds five columns: ps_added plus the ad date, user, sign and
            ' cert columns. Each is placed next to its up counterpart. Existing rows get ps_added
            ' = '1' from its default and empty strings in the VARCHAR columns.
            If FieldExist(dt, "ps_added") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD ps_added VARCHAR(1) DEFAULT '1' AFTER ps_etime, "
                SqlQuery += " ADD ps_addate VARCHAR(20) DEFAULT '' AFTER ps_update, "
                SqlQuery += " ADD ps_aduser VARCHAR(20) DEFAULT '' AFTER ps_upuser, "
                SqlQuery += " ADD ps_adsign MEDIUMBLOB AFTER ps_upsign, "
                SqlQuery += " ADD ps_adcert TEXT AFTER ps_upcert "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
            ' emrpsindex2 is added whenever it is missing, whether or not the other upgrades ran.
            If IndexExist(dt, "emrpsindex2") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD INDEX emrpsindex2 ( ps_chart, ps_ymd, ps_jyauto, ps_yscode, ps_dc ) "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
            ' As in the other tables, emrpsindex1 is dropped and re-added in the same statement
            ' that adds ps_center, because the new definition includes that column. Adding
            ' ps_centername and then ps_center after ps_ymd leaves ps_center first.
            If FieldExist(dt, "ps_center") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " DROP INDEX emrpsindex1, "
                SqlQuery += " ADD ps_centername VARCHAR(100) NOT NULL AFTER ps_ymd, "
                SqlQuery += " ADD ps_center VARCHAR(10) NOT NULL AFTER ps_ymd, "
                SqlQuery += " ADD INDEX emrpsindex1 ( ps_ioauto, ps_iolauto, ps_saup, ps_weibgu, ps_chart, ps_yuhyung, ps_jinchal, ps_ymd, ps_center, ps_bcode, ps_baseetc, ps_dup, ps_operator, ps_dc ) "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
            ' emrpsindex3 and emrpsindex5 are each added on their own when IndexExist reports them
            ' missing from the snapshot.
            If IndexExist(dt, "emrpsindex3") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD INDEX emrpsindex3 ( ps_ymd, ps_weibgu, ps_operator, ps_jyauto, ps_dc ) "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
            If IndexExist(dt, "emrpsindex5") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD INDEX emrpsindex5 ( ps_operator, ps_chart, ps_ymd, ps_dc ) "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
        Else
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery += " ps_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            SqlQuery += " ps_ioauto DOUBLE DEFAULT 0, "
            SqlQuery += " ps_iolauto DOUBLE DEFAULT 0, "
            SqlQuery += " ps_saup VARCHAR(2) DEFAULT '', "
            SqlQuery += " ps_weibgu VARCHAR(1) DEFAULT '', "
            SqlQuery += " ps_chart VARCHAR(8) DEFAULT '', "
            SqlQuery += " ps_yuhyung VARCHAR(2) DEFAULT '', "
            SqlQuery += " ps_jinchal VARCHAR(2) DEFAULT '', "
            SqlQuery += " ps_ymd VARCHAR(8) DEFAULT '', "
            SqlQuery += " ps_center VARCHAR(10) NOT NULL, "
            SqlQuery += " ps_centername VARCHAR(100) NOT NULL, "
            SqlQuery += " ps_bcode VARCHAR(2) DEFAULT '', "
            SqlQuery += " ps_baseetc VARCHAR(20) DEFAULT '', "
            SqlQuery += " ps_dup INTEGER DEFAULT 0, "
            SqlQuery += " ps_etcname VARCHAR(255) DEFAULT '', "
            SqlQuery += " ps_base VARCHAR(20) DEFAULT '', "
            SqlQuery += " ps_basename VARCHAR(255) DEFAULT '', "
            SqlQuery += " ps_operator VARCHAR(20) DEFAULT '', "
            SqlQuery += " ps_opername VARCHAR(50) DEFAULT '', "
            SqlQuery += " ps_stime VARCHAR(4) DEFAULT '', "
            SqlQuery += " ps_etime VARCHAR(4) DEFAULT '', "
            ' New rows get ps_added = '1' unless the insert sets another value. This is the same
            ' value the upgrade above gives existing rows.
            SqlQuery += " ps_added VARCHAR(1) DEFAULT '1', "
            SqlQuery += " ps_chk VARCHAR(1) DEFAULT '0', "
            SqlQuery += " ps_suname VARCHAR(50) DEFAULT '', "
            SqlQuery += " ps_sex VARCHAR(1) DEFAULT '', "
            SqlQuery += " ps_age VARCHAR(3) DEFAULT '', "
            SqlQuery += " ps_bscode VARCHAR(20) DEFAULT '', "
            SqlQuery += " ps_jyauto DOUBLE DEFAULT 0, "
            SqlQuery += " ps_yscode VARCHAR(8) DEFAULT '', "
            SqlQuery += " ps_ysmyung VARCHAR(255) DEFAULT '', "
            ' ps_ilto is DOUBLE with default 0, like iol_ilto in the iol table.
            SqlQuery += " ps_ilto DOUBLE DEFAULT 0, "
            SqlQuery += " ps_chamgo VARCHAR(255) DEFAULT '', "
            SqlQuery += " ps_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlQuery += " ps_indate VARCHAR(20) DEFAULT '', "
            SqlQuery += " ps_update VARCHAR(20) DEFAULT '', "
            SqlQuery += " ps_addate VARCHAR(20) DEFAULT '', "
            SqlQuery += " ps_dcdate VARCHAR(20) DEFAULT '', "
            SqlQuery += " ps_inuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " ps_upuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " ps_aduser VARCHAR(20) DEFAULT '', "
            SqlQuery += " ps_dcuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " ps_insign MEDIUMBLOB, "
            SqlQuery += " ps_upsign MEDIUMBLOB, "
            SqlQuery += " ps_adsign MEDIUMBLOB, "
            SqlQuery += " ps_dcsign MEDIUMBLOB, "
            SqlQuery += " ps_incert TEXT, "
            SqlQuery += " ps_upcert TEXT, "
            SqlQuery += " ps_adcert TEXT, "
            SqlQuery += " ps_dccert TEXT, "
            SqlQuery += " ps_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ps_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ps_etc3 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ps_etc4 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ps_etc5 VARCHAR(255) DEFAULT '', "
            SqlQuery += " PRIMARY KEY ( ps_auto ), "
            ' These index definitions must stay in step with the ALTER statements above. A change
            ' here needs the same change there, or the two paths produce different indexes.
            SqlQuery += " INDEX emrpsindex1 ( ps_ioauto, ps_iolauto, ps_saup, ps_weibgu, ps_chart, ps_yuhyung, ps_jinchal, ps_ymd, ps_center, ps_bcode, ps_baseetc, ps_dup, ps_operator, ps_dc ), "
            SqlQuery += " INDEX emrpsindex2 ( ps_chart, ps_ymd, ps_jyauto, ps_yscode, ps_dc ), "
            SqlQuery += " INDEX emrpsindex3 ( ps_ymd, ps_weibgu, ps_operator, ps_jyauto, ps_dc )) "
            ' Same engine choice as the other tables: Aria options only when DBEtc is "4".
            If WSREC.DBEtc = "4" Then SqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the di table, or adds di_gubun to an existing one. Its only upgrade is that single
    ''' column.
    ''' </summary>
    Private Sub DrugInCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            ' di_gubun is CHAR(1) and placed after di_ymd. Existing rows get an empty string.
            If FieldExist(dt, "di_gubun") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD di_gubun CHAR(1) DEFAULT '' AFTER di_ymd "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
        Else
            ' emrdiindex1 ends with di_dc. Every table here has a NOT NULL dc column with default
            ' '0' as its last index column, except epl, whose index ends with epl_gyobu.
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery += " di_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            SqlQuery += " di_saup VARCHAR(2) DEFAULT '', "
            SqlQuery += " di_yoyangkiho VARCHAR(20) DEFAULT '', "
            SqlQuery += " di_quarter VARCHAR(10) DEFAULT '', "
            SqlQuery += " di_ymd VARCHAR(8) DEFAULT '', "
            SqlQuery += " di_gubun CHAR(1) DEFAULT '', "
            SqlQuery += " di_hospital VARCHAR(255) DEFAULT '', "
            SqlQuery += " di_operator VARCHAR(20) DEFAULT '', "
            SqlQuery += " di_opername VARCHAR(50) DEFAULT '', "
            SqlQuery += " di_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlQuery += " di_indate VARCHAR(20) DEFAULT '', "
            SqlQuery += " di_update VARCHAR(20) DEFAULT '', "
            SqlQuery += " di_dcdate VARCHAR(20) DEFAULT '', "
            SqlQuery += " di_inuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " di_upuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " di_dcuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " di_insign MEDIUMBLOB, "
            SqlQuery += " di_upsign MEDIUMBLOB, "
            SqlQuery += " di_dcsign MEDIUMBLOB, "
            SqlQuery += " di_incert TEXT, "
            SqlQuery += " di_upcert TEXT, "
            SqlQuery += " di_dccert TEXT, "
            SqlQuery += " di_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery += " di_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery += " di_etc3 VARCHAR(255) DEFAULT '', "
            SqlQuery += " di_etc4 VARCHAR(255) DEFAULT '', "
            SqlQuery += " di_etc5 VARCHAR(255) DEFAULT '', "
            SqlQuery += " PRIMARY KEY ( di_auto ), "
            SqlQuery += " INDEX emrdiindex1 ( di_saup, di_yoyangkiho, di_quarter, di_ymd, di_dc )) "
            If WSREC.DBEtc = "4" Then SqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the dil table, or adds dil_gubun to an existing one. It mirrors DrugInCreate with
    ''' the dil prefix.
    ''' </summary>
    Private Sub DrugInListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            ' dil_gubun goes after dil_ymd, the same position di_gubun takes in the di table.
            If FieldExist(dt, "dil_gubun") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD dil_gubun CHAR(1) DEFAULT '' AFTER dil_ymd "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
        Else
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery += " dil_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            ' dil_diauto is NOT NULL with default 0 and leads emrdilindex1. Rows inserted without
            ' it get 0.
            SqlQuery += " dil_diauto DOUBLE NOT NULL DEFAULT 0, "
            SqlQuery += " dil_dup INTEGER NOT NULL DEFAULT 0, "
            SqlQuery += " dil_saup VARCHAR(2) DEFAULT '', "
            SqlQuery += " dil_yoyangkiho VARCHAR(20) DEFAULT '', "
            SqlQuery += " dil_quarter VARCHAR(10) DEFAULT '', "
            SqlQuery += " dil_ymd VARCHAR(8) DEFAULT '', "
            SqlQuery += " dil_gubun CHAR(1) DEFAULT '', "
            SqlQuery += " dil_hospital VARCHAR(255) DEFAULT '', "
            SqlQuery += " dil_yscode VARCHAR(10) DEFAULT '', "
            SqlQuery += " dil_ycode VARCHAR(10) DEFAULT '', "
            SqlQuery += " dil_ysmyung VARCHAR(255) DEFAULT '', "
            ' dil_danga, dil_kumak, dil_mdanga and dil_adanga are DOUBLE, while dil_amount is
            ' INTEGER. All default to 0.
            SqlQuery += " dil_danga DOUBLE DEFAULT 0, "
            SqlQuery += " dil_amount INTEGER DEFAULT 0, "
            SqlQuery += " dil_kumak DOUBLE DEFAULT 0, "
            SqlQuery += " dil_mdanga DOUBLE DEFAULT 0, "
            SqlQuery += " dil_adanga DOUBLE DEFAULT 0, "
            SqlQuery += " dil_site VARCHAR(20) DEFAULT '', "
            SqlQuery += " dil_siteno VARCHAR(20) DEFAULT '', "
            SqlQuery += " dil_sitename VARCHAR(255) DEFAULT '', "
            SqlQuery += " dil_operator VARCHAR(20) DEFAULT '', "
            SqlQuery += " dil_opername VARCHAR(50) DEFAULT '', "
            SqlQuery += " dil_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlQuery += " dil_indate VARCHAR(20) DEFAULT '', "
            SqlQuery += " dil_update VARCHAR(20) DEFAULT '', "
            SqlQuery += " dil_dcdate VARCHAR(20) DEFAULT '', "
            SqlQuery += " dil_inuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " dil_upuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " dil_dcuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " dil_insign MEDIUMBLOB, "
            SqlQuery += " dil_upsign MEDIUMBLOB, "
            SqlQuery += " dil_dcsign MEDIUMBLOB, "
            SqlQuery += " dil_incert TEXT, "
            SqlQuery += " dil_upcert TEXT, "
            SqlQuery += " dil_dccert TEXT, "
            SqlQuery += " dil_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery += " dil_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery += " dil_etc3 VARCHAR(255) DEFAULT '', "
            SqlQuery += " dil_etc4 VARCHAR(255) DEFAULT '', "
            SqlQuery += " dil_etc5 VARCHAR(255) DEFAULT '', "
            SqlQuery += " PRIMARY KEY ( dil_auto ), "
            SqlQuery += " INDEX emrdilindex1 ( dil_diauto, dil_saup, dil_yoyangkiho, dil_quarter, dil_ymd, dil_dc )) "
            If WSREC.DBEtc = "4" Then SqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the epl table only. There is no upgrade branch, so an existing table is left exactly
    ''' as it is. New columns added to the CREATE statement below will not reach tables that already
    ''' exist.
    ''' </summary>
    Private Sub ElectronicPresListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' The condition is inverted compared with the other methods. Only an empty schema result
        ' leads to any SQL being run.
        If dt.Rows.Count = 0 Then
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery += " epl_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            SqlQuery += " epl_saup VARCHAR(2) DEFAULT '', "
            SqlQuery += " epl_weibgu VARCHAR(1) DEFAULT '', "
            SqlQuery += " epl_chart VARCHAR(8) DEFAULT '', "
            SqlQuery += " epl_yuhyung VARCHAR(2) DEFAULT '', "
            SqlQuery += " epl_jinchal VARCHAR(2) DEFAULT '', "
            SqlQuery += " epl_ymd VARCHAR(8) DEFAULT '', "
            ' epl_gyobu is INTEGER with default 0 and is the last column of the table's only
            ' secondary index.
            SqlQuery += " epl_gyobu INTEGER DEFAULT 0, "
            SqlQuery += " epl_no VARCHAR(50) DEFAULT '', "
            SqlQuery += " epl_message TEXT, "
            SqlQuery += " epl_time VARCHAR(6) DEFAULT '', "
            SqlQuery += " epl_suname VARCHAR(50) DEFAULT '', "
            SqlQuery += " epl_jumin VARCHAR(48) DEFAULT '', "
            SqlQuery += " epl_saupno VARCHAR(20) DEFAULT '', "
            SqlQuery += " epl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlQuery += " epl_indate VARCHAR(20) DEFAULT '', "
            SqlQuery += " epl_update VARCHAR(20) DEFAULT '', "
            SqlQuery += " epl_dcdate VARCHAR(20) DEFAULT '', "
            SqlQuery += " epl_inuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " epl_upuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " epl_dcuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " epl_insign MEDIUMBLOB, "
            SqlQuery += " epl_upsign MEDIUMBLOB, "
            SqlQuery += " epl_dcsign MEDIUMBLOB, "
            SqlQuery += " epl_incert TEXT, "
            SqlQuery += " epl_upcert TEXT, "
            SqlQuery += " epl_dccert TEXT, "
            SqlQuery += " epl_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery += " epl_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery += " epl_etc3 VARCHAR(255) DEFAULT '', "
            SqlQuery += " epl_etc4 VARCHAR(255) DEFAULT '', "
            SqlQuery += " epl_etc5 VARCHAR(255) DEFAULT '', "
            SqlQuery += " PRIMARY KEY ( epl_auto ), "
            ' Unlike the other tables, this index leaves out the dc column.
            SqlQuery += " INDEX emrepsindex1 ( epl_saup, epl_weibgu, epl_chart, epl_yuhyung, epl_jinchal, epl_ymd, epl_gyobu )) "
            ' The engine options follow the same DBEtc rule as the other five tables.
            If WSREC.DBEtc = "4" Then SqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

End Class
