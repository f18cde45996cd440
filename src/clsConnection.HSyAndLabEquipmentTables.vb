' Keeps a group of MySQL tables at the column layout the rest of the program expects. Each private
' sub reads the table's column list with TableSchema_SetDataTable and treats an empty result as a
' missing table, which leads to a full CREATE TABLE IF NOT EXISTS. A non-empty result can lead to
' ALTER TABLE batches, each guarded by a FieldExist check on one marker column. Every statement is
' built as one string and run through DB_EXECUTE on the caller's connection and database name.
' When WSREC.DBEtc is "4", each CREATE gets Aria storage-engine options appended. The SQL declares
' no foreign keys, so none of the subs needs another to have run first.
Option Strict Off
Option Explicit On

Imports CPS = pelnodexCalculateStructure.clsCalculateStructure
Imports MySql.Data.MySqlClient
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports System.Data.OracleClient
Imports pelnodexModComRecord.modComRecord
Imports pelnodexModCommon.modCommon
Imports pelnodexVarSetup.clsVarSetup

Partial Public Class clsConnection

#Region "Define Variables"
#End Region

#Region "HSyCreate sub -> 종합검진실시"
    ''' <summary>
    ''' Brings the sy_ table to its current layout, either by creating it whole or by upgrading an
    ''' existing copy with up to two ALTER statements. The CREATE list and the upgrade batch must
    ''' name the same added columns, or new and upgraded installs will differ.
    ''' </summary>
    Private Sub HSyCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim WSSQL As String = ""
        ' The schema is read once here and dt is not refreshed after any statement below, so every
        ' FieldExist check in this sub sees the columns as they were on entry.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        ' A non-empty schema means the table exists, so only the upgrade steps apply. Zero rows is
        ' handled as a missing table.
        If dt.Rows.Count <> 0 Then
            If FieldExist(dt, "sy_docccert") Then
                ' Renames sy_docccert to sy_doccert and sets its type to TEXT. It runs only while
                ' the old name is present, so a later call finds nothing to rename.
                WSSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                WSSQL += " CHANGE sy_docccert sy_doccert TEXT "
                Call DB_EXECUTE(myCon, WSSQL, DbName)
            End If
            ' sy_insign is the marker for the whole batch below. If it exists, every column in the
            ' batch is taken as present and nothing is sent.
            If FieldExist(dt, "sy_insign") = False Then
                WSSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The key is dropped and re-added in this one statement, alongside the new
                ' columns. Re-adding it on (sy_jyauto, sy_gubun, sy_time) fails if existing rows
                ' share a combination of those three values.
                WSSQL += " DROP PRIMARY KEY,"
                ' sy_dc is NOT NULL with default '0', so every existing row gets '0' when the
                ' column is added, and the new index over sy_dc holds a value for each row.
                WSSQL += " ADD sy_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                WSSQL += " ADD sy_obasis VARCHAR(1) DEFAULT '', "
                WSSQL += " ADD sy_osecode VARCHAR(8) DEFAULT '', "
                WSSQL += " ADD sy_ogu VARCHAR(1) DEFAULT '', "
                WSSQL += " ADD sy_owecode VARCHAR(2) DEFAULT '', "
                WSSQL += " ADD sy_oilto DOUBLE DEFAULT 0, "
                WSSQL += " ADD sy_ohaesu INTEGER DEFAULT 0, "
                WSSQL += " ADD sy_ochongto INTEGER DEFAULT 0, "
                WSSQL += " ADD sy_oyongbup VARCHAR(100) DEFAULT '', "
                WSSQL += " ADD sy_ochim VARCHAR(1) DEFAULT '', "
                WSSQL += " ADD sy_ohyul1 VARCHAR(9) DEFAULT '', "
                WSSQL += " ADD sy_ohyul2 VARCHAR(9) DEFAULT '', "
                WSSQL += " ADD sy_ohyul3 VARCHAR(9) DEFAULT '', "
                WSSQL += " ADD sy_osimya VARCHAR(1) DEFAULT '', "
                WSSQL += " ADD sy_ogonghyu VARCHAR(1) DEFAULT '', "
                WSSQL += " ADD sy_ostat VARCHAR(1) DEFAULT '', "
                WSSQL += " ADD sy_ogschk VARCHAR(1) DEFAULT '', "
                WSSQL += " ADD sy_oextendcode VARCHAR(150) DEFAULT '', "
                WSSQL += " ADD sy_ochamgo VARCHAR(255) DEFAULT '', "
                WSSQL += " ADD sy_ogiwang VARCHAR(1) DEFAULT '0', "
                WSSQL += " ADD sy_odpgubun VARCHAR(2) DEFAULT '', "
                WSSQL += " ADD sy_odpcode VARCHAR(2) DEFAULT '', "
                WSSQL += " ADD sy_osend VARCHAR(1) DEFAULT '', "
                WSSQL += " ADD sy_docdate VARCHAR(20) DEFAULT '', "
                WSSQL += " ADD sy_dcdate VARCHAR(20) DEFAULT '', "
                WSSQL += " ADD sy_docuser VARCHAR(20) DEFAULT '', "
                WSSQL += " ADD sy_dcuser VARCHAR(20) DEFAULT '', "
                ' The four MEDIUMBLOB and four TEXT columns carry no DEFAULT, so existing rows
                ' hold NULL in them after the upgrade.
                WSSQL += " ADD sy_insign MEDIUMBLOB, "
                WSSQL += " ADD sy_docsign MEDIUMBLOB, "
                WSSQL += " ADD sy_upsign MEDIUMBLOB, "
                WSSQL += " ADD sy_dcsign MEDIUMBLOB, "
                WSSQL += " ADD sy_incert TEXT, "
                WSSQL += " ADD sy_doccert TEXT, "
                WSSQL += " ADD sy_upcert TEXT, "
                WSSQL += " ADD sy_dccert TEXT, "
                WSSQL += " ADD sy_etc6 VARCHAR(255) DEFAULT '', "
                WSSQL += " ADD sy_etc7 VARCHAR(255) DEFAULT '', "
                WSSQL += " ADD sy_etc8 VARCHAR(255) DEFAULT '', "
                WSSQL += " ADD sy_etc9 VARCHAR(255) DEFAULT '', "
                WSSQL += " ADD sy_etc10 VARCHAR(255) DEFAULT '', "
                ' This is the same key as the CREATE branch below, so upgraded and newly created
                ' tables end with an identical primary key.
                WSSQL += " ADD PRIMARY KEY ( sy_jyauto, sy_gubun, sy_time ), "
                ' Because the index includes sy_dc, it can only be added in the statement that
                ' adds that column or after it. Its leading columns serve lookups that filter on
                ' sy_saup, sy_weibgu, sy_chart and so on, from the left in this order.
                WSSQL += " ADD INDEX emrsyindex1 ( sy_saup, sy_weibgu, sy_chart, sy_yuhyung, sy_jinchal, sy_ymd, sy_gubun, sy_time, sy_dup, sy_dc ) "
                Call DB_EXECUTE(myCon, WSSQL, DbName)
            End If
        Else
            ' This is the full layout for a new table. The columns up to sy_etc5 appear only here,
            ' so an existing table is assumed to already have them.
            WSSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            WSSQL += " sy_jyauto BIGINT NOT NULL, "
            WSSQL += " sy_saup VARCHAR(2) NOT NULL, "
            WSSQL += " sy_weibgu VARCHAR(1) NOT NULL, "
            WSSQL += " sy_chart VARCHAR(8) NOT NULL, "
            WSSQL += " sy_yuhyung  VARCHAR(2) NOT NULL, "
            WSSQL += " sy_jinchal VARCHAR(2) NOT NULL, "
            WSSQL += " sy_dd VARCHAR(2) NOT NULL, "
            WSSQL += " sy_ymd VARCHAR(8) NOT NULL, "
            WSSQL += " sy_gubun VARCHAR(1) NOT NULL, "
            WSSQL += " sy_time VARCHAR(14) NOT NULL, "
            WSSQL += " sy_dup INTEGER NOT NULL, "
            WSSQL += " sy_yscode VARCHAR(8) DEFAULT '', "
            WSSQL += " sy_basis VARCHAR(1) DEFAULT '', "
            WSSQL += " sy_secode VARCHAR(8) DEFAULT '', "
            WSSQL += " sy_myung VARCHAR(255) DEFAULT '', "
            WSSQL += " sy_gu VARCHAR(1) DEFAULT '', "
            WSSQL += " sy_wecode VARCHAR(2) DEFAULT '', "
            WSSQL += " sy_hcode VARCHAR(2) DEFAULT '', "
            WSSQL += " sy_mcode VARCHAR(2) DEFAULT '', "
            WSSQL += " sy_danga DOUBLE DEFAULT 0, "
            WSSQL += " sy_jumsu DOUBLE DEFAULT 0, "
            WSSQL += " sy_ilto DOUBLE DEFAULT 0, "
            WSSQL += " sy_haesu INTEGER DEFAULT 0, "
            WSSQL += " sy_chongto INTEGER DEFAULT 0, "
            WSSQL += " sy_htoyak DOUBLE DEFAULT 0, "
            WSSQL += " sy_yongbup VARCHAR(100) DEFAULT '', "
            WSSQL += " sy_chim VARCHAR(1) DEFAULT '', "
            WSSQL += " sy_hyul1 VARCHAR(9) DEFAULT '', "
            WSSQL += " sy_hyul2 VARCHAR(9) DEFAULT '', "
            WSSQL += " sy_hyul3 VARCHAR(9) DEFAULT '', "
            WSSQL += " sy_simya VARCHAR(1) DEFAULT '', "
            WSSQL += " sy_extendcode VARCHAR(23) DEFAULT '', "
            WSSQL += " sy_gyobu INTEGER DEFAULT 0, "
            WSSQL += " sy_kumak DOUBLE DEFAULT 0, "
            WSSQL += " sy_gumymd VARCHAR(8) DEFAULT '', "
            WSSQL += " sy_changeymd VARCHAR(8) DEFAULT '', "
            WSSQL += " sy_gschk VARCHAR(1) DEFAULT '', "
            WSSQL += " sy_username VARCHAR(20) DEFAULT '', "
            WSSQL += " sy_deletetime VARCHAR(14) DEFAULT '', "
            WSSQL += " sy_deleteuser VARCHAR(10) DEFAULT '', "
            WSSQL += " sy_etc1 VARCHAR(255) DEFAULT '', "
            WSSQL += " sy_etc2 VARCHAR(255) DEFAULT '', "
            WSSQL += " sy_etc3 VARCHAR(255) DEFAULT '', "
            WSSQL += " sy_giwang VARCHAR(1) DEFAULT '0', "
            WSSQL += " sy_dpgubun VARCHAR(2) DEFAULT '', "
            WSSQL += " sy_sutakgu VARCHAR(2) DEFAULT '', "
            WSSQL += " sy_sutakkiho VARCHAR(8) DEFAULT '', "
            WSSQL += " sy_send VARCHAR(1) DEFAULT '', "
            WSSQL += " sy_bcode VARCHAR(2) DEFAULT '', "
            WSSQL += " sy_jcode VARCHAR(2) DEFAULT '', "
            WSSQL += " sy_chamgo VARCHAR(255) DEFAULT '', "
            WSSQL += " sy_bs VARCHAR(1) DEFAULT '0', "
            WSSQL += " sy_rilto DOUBLE DEFAULT 0, "
            WSSQL += " sy_milto DOUBLE DEFAULT 0, "
            WSSQL += " sy_lilto DOUBLE DEFAULT 0, "
            WSSQL += " sy_dilto DOUBLE DEFAULT 0, "
            WSSQL += " sy_bilto DOUBLE DEFAULT 0, "
            WSSQL += " sy_ybchasu VARCHAR(10) DEFAULT '', "
            WSSQL += " sy_etc4 VARCHAR(255) DEFAULT '', "
            WSSQL += " sy_etc5 VARCHAR(255) DEFAULT '', "
            ' From sy_dc to sy_etc10 the list mirrors the upgrade batch above column for column. A
            ' change to one side needs the same change on the other.
            WSSQL += " sy_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            WSSQL += " sy_obasis VARCHAR(1) DEFAULT '', "
            WSSQL += " sy_osecode VARCHAR(8) DEFAULT '', "
            WSSQL += " sy_ogu VARCHAR(1) DEFAULT '', "
            WSSQL += " sy_owecode VARCHAR(2) DEFAULT '', "
            WSSQL += " sy_oilto DOUBLE DEFAULT 0, "
            WSSQL += " sy_ohaesu INTEGER DEFAULT 0, "
            WSSQL += " sy_ochongto INTEGER DEFAULT 0, "
            WSSQL += " sy_oyongbup VARCHAR(100) DEFAULT '', "
            WSSQL += " sy_ochim VARCHAR(1) DEFAULT '', "
            WSSQL += " sy_ohyul1 VARCHAR(9) DEFAULT '', "
            WSSQL += " sy_ohyul2 VARCHAR(9) DEFAULT '', "
            WSSQL += " sy_ohyul3 VARCHAR(9) DEFAULT '', "
            WSSQL += " sy_osimya VARCHAR(1) DEFAULT '', "
            WSSQL += " sy_ogonghyu VARCHAR(1) DEFAULT '', "
            WSSQL += " sy_ostat VARCHAR(1) DEFAULT '', "
            WSSQL += " sy_ogschk VARCHAR(1) DEFAULT '', "
            WSSQL += " sy_oextendcode VARCHAR(150) DEFAULT '', "
            WSSQL += " sy_ochamgo VARCHAR(255) DEFAULT '', "
            WSSQL += " sy_ogiwang VARCHAR(1) DEFAULT '0', "
            WSSQL += " sy_odpgubun VARCHAR(2) DEFAULT '', "
            WSSQL += " sy_odpcode VARCHAR(2) DEFAULT '', "
            WSSQL += " sy_osend VARCHAR(1) DEFAULT '', "
            WSSQL += " sy_docdate VARCHAR(20) DEFAULT '', "
            WSSQL += " sy_dcdate VARCHAR(20) DEFAULT '', "
            WSSQL += " sy_docuser VARCHAR(20) DEFAULT '', "
            WSSQL += " sy_dcuser VARCHAR(20) DEFAULT '', "
            WSSQL += " sy_insign MEDIUMBLOB, "
            WSSQL += " sy_docsign MEDIUMBLOB, "
            WSSQL += " sy_upsign MEDIUMBLOB, "
            WSSQL += " sy_dcsign MEDIUMBLOB, "
            WSSQL += " sy_incert TEXT, "
            WSSQL += " sy_doccert TEXT, "
            WSSQL += " sy_upcert TEXT, "
            WSSQL += " sy_dccert TEXT, "
            WSSQL += " sy_etc6 VARCHAR(255) DEFAULT '', "
            WSSQL += " sy_etc7 VARCHAR(255) DEFAULT '', "
            WSSQL += " sy_etc8 VARCHAR(255) DEFAULT '', "
            WSSQL += " sy_etc9 VARCHAR(255) DEFAULT '', "
            WSSQL += " sy_etc10 VARCHAR(255) DEFAULT '', "
            ' All three key columns are NOT NULL. Two rows may share sy_jyauto as long as sy_gubun
            ' or sy_time differs.
            WSSQL += " PRIMARY KEY ( sy_jyauto, sy_gubun, sy_time ), "
            WSSQL += " INDEX emrsyindex1 ( sy_saup, sy_weibgu, sy_chart, sy_yuhyung, sy_jinchal, sy_ymd, sy_gubun, sy_time, sy_dup, sy_dc )) "
            ' The closing parenthesis is already appended, so these words land as table options
            ' after the column list. With any other DBEtc value, the server's default engine is
            ' used.
            If WSREC.DBEtc = "4" Then
                ' Selects the Aria engine with page row format and with Aria's transactional
                ' (crash-safe) mode turned off.
                WSSQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' IF NOT EXISTS makes this statement do nothing, rather than fail, if the table exists
            ' even though the schema query returned no rows.
            Call DB_EXECUTE(myCon, WSSQL, DbName)
        End If

    End Sub
#End Region

#Region "SetupCreate sub -> 검사설정"
    ''' <summary>
    ''' Creates the su_ table only when it is missing. An existing table is never altered here, so
    ''' columns added to this list later reach only new installs.
    ''' </summary>
    Private Sub SetupCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim WSSQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            WSSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            WSSQL += " su_kwamok VARCHAR(2) NOT NULL, "
            WSSQL += " su_no VARCHAR(3) NOT NULL, "
            WSSQL += " su_value VARCHAR(80) DEFAULT '', "
            ' MEDIUMBLOB has no default, so a row inserted without an image holds NULL here.
            WSSQL += " su_image MEDIUMBLOB, "
            ' The key (su_kwamok, su_no) allows one row for each su_no within each su_kwamok
            ' value.
            WSSQL += " PRIMARY KEY ( su_kwamok, su_no )) "
            If WSREC.DBEtc = "4" Then
                WSSQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, WSSQL, DbName)
        End If

    End Sub
#End Region

#Region "DurCreate sub -> 병용금기"
    ''' <summary>
    ''' Follows the same create-only pattern as SetupCreate: the dur_ table is built when missing
    ''' and otherwise left as it is.
    ''' </summary>
    Private Sub DurCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim WSSQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            WSSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            WSSQL += " dur_sungbun VARCHAR(9) NOT NULL, "
            WSSQL += " dur_taboo VARCHAR(9) NOT NULL, "
            WSSQL += " dur_ymd VARCHAR(8) NOT NULL, "
            WSSQL += " dur_gubun VARCHAR(1) DEFAULT '', "
            WSSQL += " dur_sungname VARCHAR(60) DEFAULT '', "
            WSSQL += " dur_tabooname VARCHAR(60) DEFAULT '', "
            WSSQL += " dur_gu VARCHAR(1) DEFAULT '', "
            WSSQL += " dur_etc1 VARCHAR(60) DEFAULT '', "
            WSSQL += " dur_etc2 VARCHAR(60) DEFAULT '', "
            WSSQL += " dur_etc3 VARCHAR(60) DEFAULT '', "
            ' Because dur_ymd is in the key, the same dur_sungbun and dur_taboo pair can be stored
            ' once for each distinct dur_ymd value.
            WSSQL += " PRIMARY KEY ( dur_sungbun, dur_taboo, dur_ymd ))   "
            If WSREC.DBEtc = "4" Then
                WSSQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, WSSQL, DbName)
        End If

    End Sub
#End Region

#Region "MidcodeCreate sub -> 중분류"
    ''' <summary>
    ''' Create-only: the mid_ table is built once and never upgraded by this sub.
    ''' </summary>
    Private Sub MidcodeCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim WSSQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            WSSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            WSSQL += " mid_hcode VARCHAR(2) NOT NULL, "
            WSSQL += " mid_code VARCHAR(3) NOT NULL, "
            WSSQL += " mid_ilyun VARCHAR(5) NOT NULL, "
            WSSQL += " mid_myung VARCHAR(60) DEFAULT '', "
            WSSQL += " mid_enable VARCHAR(1) DEFAULT '', "
            WSSQL += " mid_username VARCHAR(20) DEFAULT '', "
            ' Because mid_ilyun is a key column, one (mid_hcode, mid_code) pair can hold several
            ' rows told apart by mid_ilyun.
            WSSQL += " PRIMARY KEY ( mid_hcode, mid_code, mid_ilyun ))   "
            If WSREC.DBEtc = "4" Then
                WSSQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, WSSQL, DbName)
        End If

    End Sub
#End Region

#Region "SkMidCreate sub -> 신검진 중분류"
    ''' <summary>
    ''' Create-only, like the other code tables.
    ''' </summary>
    Private Sub SkMidCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim WSSQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            WSSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            WSSQL += " smd_hcode VARCHAR(2) NOT NULL, "
            WSSQL += " smd_mcode VARCHAR(3) NOT NULL, "
            WSSQL += " smd_kormyung VARCHAR(100) DEFAULT '', "
            WSSQL += " smd_engmyung VARCHAR(100) DEFAULT '', "
            WSSQL += " smd_sskcode VARCHAR(6) DEFAULT '', "
            WSSQL += " smd_eskcode VARCHAR(6) DEFAULT '', "
            WSSQL += " smd_enable VARCHAR(1) DEFAULT '', "
            WSSQL += " smd_username VARCHAR(20) DEFAULT '', "
            ' The key is just (smd_hcode, smd_mcode), so, unlike the mid_ table, each pair has
            ' exactly one row.
            WSSQL += " PRIMARY KEY ( smd_hcode, smd_mcode ))   "
            If WSREC.DBEtc = "4" Then
                WSSQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, WSSQL, DbName)
        End If

    End Sub
#End Region

#Region "EquipmentCreate sub -> 장비정의 <-> equipment"
    ''' <summary>
    ''' Creates the equipment table, or adds columns to an existing one in two independent batches,
    ''' each guarded by its own marker column.
    ''' </summary>
    Private Sub EquipmentCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim WSSQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            ' eq_used marks the first batch (eq_used and eq_etc3 to eq_etc5). The second batch is
            ' checked separately, so a table missing both markers gets both ALTERs, in this order,
            ' within one call.
            If FieldExist(dt, "eq_used") = False Then
                WSSQL = " ALTER TABLE equipment "
                WSSQL += " ADD eq_used VARCHAR(1) DEFAULT '0', "
                WSSQL += " ADD eq_etc3 VARCHAR(255) DEFAULT '', "
                WSSQL += " ADD eq_etc4 VARCHAR(255) DEFAULT '', "
                WSSQL += " ADD eq_etc5 VARCHAR(255) DEFAULT '' "
                Call DB_EXECUTE(myCon, WSSQL, DbName)
            End If
            ' eq_updir marks the second batch. A table holding only eq_no through eq_etc2 fails
            ' both checks, so it gains eq_used to eq_etc5 first and then eq_updir to eq_etc10,
            ' ending with the same column order as the CREATE list below.
            If FieldExist(dt, "eq_updir") = False Then
                WSSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                WSSQL += " ADD eq_updir VARCHAR(255) DEFAULT '', "
                WSSQL += " ADD eq_downdir VARCHAR(255) DEFAULT '', "
                WSSQL += " ADD eq_etc6 VARCHAR(255) DEFAULT '', "
                WSSQL += " ADD eq_etc7 VARCHAR(255) DEFAULT '', "
                WSSQL += " ADD eq_etc8 VARCHAR(255) DEFAULT '', "
                WSSQL += " ADD eq_etc9 VARCHAR(255) DEFAULT '', "
                WSSQL += " ADD eq_etc10 VARCHAR(255) DEFAULT '' "
                Call DB_EXECUTE(myCon, WSSQL, DbName)
            End If
            Return
        Else

            ' A new table gets every column at once, including those the two ALTER batches add. On
            ' later calls both marker columns exist, so no upgrade step runs for it.
            WSSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            WSSQL += " eq_no INTEGER NOT NULL, "
            WSSQL += " eq_name VARCHAR(60) DEFAULT '', "
            WSSQL += " eq_computer VARCHAR(30) DEFAULT '', "
            WSSQL += " eq_port VARCHAR(4) DEFAULT '', "
            WSSQL += " eq_speed INTEGER DEFAULT 0, "
            WSSQL += " eq_parity VARCHAR(1) DEFAULT '', "
            WSSQL += " eq_databit INTEGER DEFAULT 0, "
            WSSQL += " eq_stopbit INTEGER DEFAULT 0, "
            WSSQL += " eq_endcode VARCHAR(12) DEFAULT '', "
            WSSQL += " eq_testsize INTEGER DEFAULT 0, "
            WSSQL += " eq_rtsenable VARCHAR(1) DEFAULT '0', "
            WSSQL += " eq_returnmode VARCHAR(1) DEFAULT '0', "
            WSSQL += " eq_crlf VARCHAR(3) DEFAULT '', "
            WSSQL += " eq_chamgo VARCHAR(60) DEFAULT '', "
            WSSQL += " eq_hostsend VARCHAR(1) DEFAULT '0', "
            WSSQL += " eq_onebyone VARCHAR(1) DEFAULT '0', "
            WSSQL += " eq_column VARCHAR(3) DEFAULT '0', "
            WSSQL += " eq_sendchar VARCHAR(255) DEFAULT '', "
            WSSQL += " eq_ordersend VARCHAR(1) DEFAULT '0', "
            WSSQL += " eq_spchar VARCHAR(2) DEFAULT '', "
            WSSQL += " eq_barcode VARCHAR(1) DEFAULT '0', "
            WSSQL += " eq_format VARCHAR(1) DEFAULT '0', "
            WSSQL += " eq_barjust VARCHAR(1) DEFAULT '', "
            WSSQL += " eq_barlen INTEGER DEFAULT 0, "
            WSSQL += " eq_checksum VARCHAR(1) DEFAULT '0', "
            WSSQL += " eq_checkfomula VARCHAR(40) DEFAULT '', "
            WSSQL += " eq_intffomula VARCHAR(40) DEFAULT '', "
            WSSQL += " eq_username VARCHAR(20) DEFAULT '', "
            WSSQL += " eq_etc1 VARCHAR(80) DEFAULT '', "
            WSSQL += " eq_etc2 VARCHAR(80) DEFAULT '', "
            WSSQL += " eq_used VARCHAR(1) DEFAULT '', "
            WSSQL += " eq_etc3 VARCHAR(255) DEFAULT '', "
            WSSQL += " eq_etc4 VARCHAR(255) DEFAULT '', "
            WSSQL += " eq_etc5 VARCHAR(255) DEFAULT '', "
            WSSQL += " eq_updir VARCHAR(255) DEFAULT '', "
            WSSQL += " eq_downdir VARCHAR(255) DEFAULT '', "
            WSSQL += " eq_etc6 VARCHAR(255) DEFAULT '', "
            WSSQL += " eq_etc7 VARCHAR(255) DEFAULT '', "
            WSSQL += " eq_etc8 VARCHAR(255) DEFAULT '', "
            WSSQL += " eq_etc9 VARCHAR(255) DEFAULT '', "
            WSSQL += " eq_etc10 VARCHAR(255) DEFAULT '', "
            ' eq_no alone is the primary key, so each number names exactly one row. The ev_, er_,
            ' eif_ and ef_ tables carry an equipment number as their first key column, but no
            ' foreign key ties them to this table.
            WSSQL += " PRIMARY KEY ( eq_no ))   "
            If WSREC.DBEtc = "4" Then
                WSSQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, WSSQL, DbName)
        End If

    End Sub
#End Region

#Region "LabbaseCreate sub -> 검사기준 <-> labbase"
    ''' <summary>
    ''' Creates the lb_ table, or on an existing table renames lb_gsdup to lb_subcode and rebuilds
    ''' the key around the renamed column.
    ''' </summary>
    Private Sub LabbaseCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim WSSQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            ' The old column name is the trigger. Once the rename succeeds, this check is false
            ' and the statement is not sent again.
            If FieldExist(dt, "lb_gsdup") = True Then
                WSSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Dropping the key, renaming the column and adding the five-column key all happen
                ' in this one statement, so the key is rebuilt with lb_subcode in its fourth
                ' position.
                WSSQL += " DROP PRIMARY KEY, "
                ' CHANGE also redefines the column as VARCHAR(8) NOT NULL. Existing values must
                ' therefore be non-null and fit in 8 characters; longer ones are rejected or cut,
                ' depending on the server's SQL mode.
                WSSQL += " CHANGE lb_gsdup lb_subcode VARCHAR(8) NOT NULL, "
                WSSQL += " ADD PRIMARY KEY ( lb_index, lb_gubun, lb_code, lb_subcode, lb_dup ) "
                Call DB_EXECUTE(myCon, WSSQL, DbName)
            End If
        Else
            ' The new-table layout already uses lb_subcode, which matches what the rename branch
            ' produces.
            WSSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            WSSQL += " lb_index VARCHAR(1) NOT NULL, "
            WSSQL += " lb_gubun VARCHAR(1) NOT NULL, "
            WSSQL += " lb_code VARCHAR(20) NOT NULL, "
            WSSQL += " lb_subcode VARCHAR(8) NOT NULL, "
            WSSQL += " lb_dup INTEGER NOT NULL, "
            WSSQL += " lb_myung VARCHAR(80) DEFAULT '', "
            WSSQL += " lb_chamgo VARCHAR(80) DEFAULT '', "
            WSSQL += " lb_enable VARCHAR(1) DEFAULT '0', "
            WSSQL += " lb_etc1 VARCHAR(80) DEFAULT '', "
            WSSQL += " lb_etc2 VARCHAR(80) DEFAULT '', "
            WSSQL += " lb_etc3 VARCHAR(80) DEFAULT '', "
            ' lb_dup is the last key column, so the same lb_index, lb_gubun, lb_code and
            ' lb_subcode combination can repeat under different lb_dup numbers.
            WSSQL += " PRIMARY KEY ( lb_index, lb_gubun, lb_code, lb_subcode, lb_dup ))  "
            If WSREC.DBEtc = "4" Then
                WSSQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, WSSQL, DbName)
        End If

    End Sub
#End Region

#Region "EqValueCreate sub -> 검사항목장비 <-> EqValue"
    ''' <summary>
    ''' Creates the ev_ table, or adds five columns to an existing one, using ev_check as the marker
    ''' for that batch.
    ''' </summary>
    Private Sub EqValueCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim WSSQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            If FieldExist(dt, "ev_check") = False Then
                WSSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Existing rows receive '0' in the two flag columns and an empty string in the
                ' other three, the same defaults the CREATE list uses.
                WSSQL += " ADD ev_check VARCHAR(1) DEFAULT '0', "
                WSSQL += " ADD ev_fcheck VARCHAR(1) DEFAULT '0', "
                WSSQL += " ADD ev_formula VARCHAR(255) DEFAULT '', "
                WSSQL += " ADD ev_etc4 VARCHAR(255) DEFAULT '', "
                WSSQL += " ADD ev_etc5 VARCHAR(255) DEFAULT '' "
                Call DB_EXECUTE(myCon, WSSQL, DbName)
            End If
            Return
        Else

            ' The new-table list ends with the same five columns the upgrade batch adds, in the
            ' same order.
            WSSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' Only ev_equipno and ev_link are NOT NULL, and every other column has a default, so
            ' an insert can supply just the key.
            WSSQL += " ev_equipno INTEGER NOT NULL, "
            WSSQL += " ev_link INTEGER NOT NULL, "
            WSSQL += " ev_code VARCHAR(8) DEFAULT '', "
            WSSQL += " ev_subcode VARCHAR(8) DEFAULT '', "
            WSSQL += " ev_dup INTEGER DEFAULT 0, "
            WSSQL += " ev_submyung VARCHAR(80) DEFAULT '', "
            WSSQL += " ev_format VARCHAR(1) DEFAULT '0', "
            WSSQL += " ev_digit INTEGER DEFAULT 0, "
            WSSQL += " ev_sampletype VARCHAR(8) DEFAULT '', "
            WSSQL += " ev_limitvalue VARCHAR(20) DEFAULT '', "
            WSSQL += " ev_posvalue VARCHAR(20) DEFAULT '', "
            WSSQL += " ev_negvalue VARCHAR(20) DEFAULT '', "
            WSSQL += " ev_etc1 VARCHAR(255) DEFAULT '', "
            WSSQL += " ev_etc2 VARCHAR(255) DEFAULT '', "
            WSSQL += " ev_etc3 VARCHAR(255) DEFAULT '', "
            WSSQL += " ev_check VARCHAR(1) DEFAULT '0', "
            WSSQL += " ev_fcheck VARCHAR(1) DEFAULT '0', "
            WSSQL += " ev_formula VARCHAR(255) DEFAULT '', "
            WSSQL += " ev_etc4 VARCHAR(255) DEFAULT '', "
            WSSQL += " ev_etc5 VARCHAR(255) DEFAULT '', "
            ' The key (ev_equipno, ev_link) gives one row for each link number within each
            ' equipment number. ev_code, ev_subcode and ev_dup are not key columns and may repeat.
            WSSQL += " PRIMARY KEY ( ev_equipno, ev_link ))  "
            If WSREC.DBEtc = "4" Then
                WSSQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, WSSQL, DbName)
        End If

    End Sub
#End Region

#Region "EqReturnCreate sub -> 결과맵핑 <-> EqReturn"
    ''' <summary>
    ''' Create-only: the er_ table is built when missing and is never altered here.
    ''' </summary>
    Private Sub EqReturnCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim WSSQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            WSSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            WSSQL += " er_equipno INTEGER NOT NULL, "
            WSSQL += " er_line INTEGER NOT NULL, "
            WSSQL += " er_ilyun INTEGER NOT NULL, "
            WSSQL += " er_gubun VARCHAR(1) DEFAULT '', "
            ' The four col/pos/len triples all default to 0, so a row inserted with only its key
            ' has every one of them at 0.
            WSSQL += " er_mcol INTEGER DEFAULT 0, "
            WSSQL += " er_mpos INTEGER DEFAULT 0, "
            WSSQL += " er_mlen INTEGER DEFAULT 0, "
            WSSQL += " er_ncol INTEGER DEFAULT 0, "
            WSSQL += " er_npos INTEGER DEFAULT 0, "
            WSSQL += " er_nlen INTEGER DEFAULT 0, "
            WSSQL += " er_rcol INTEGER DEFAULT 0, "
            WSSQL += " er_rpos INTEGER DEFAULT 0, "
            WSSQL += " er_rlen INTEGER DEFAULT 0, "
            WSSQL += " er_ucol INTEGER DEFAULT 0, "
            WSSQL += " er_upos INTEGER DEFAULT 0, "
            WSSQL += " er_ulen INTEGER DEFAULT 0, "
            WSSQL += " er_etc1 VARCHAR(80) DEFAULT '', "
            WSSQL += " er_etc2 VARCHAR(80) DEFAULT '', "
            ' The key (er_equipno, er_line, er_ilyun) lets each line of one equipment number hold
            ' several rows, told apart by er_ilyun.
            WSSQL += " PRIMARY KEY ( er_equipno, er_line, er_ilyun ))  "
            If WSREC.DBEtc = "4" Then
                WSSQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, WSSQL, DbName)
        End If

    End Sub
#End Region

#Region "EqIntfCreate sub -> 인터페이스 <-> EqIntf"
    ''' <summary>
    ''' Create-only: the eif_ table is built when missing.
    ''' </summary>
    Private Sub EqIntfCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim WSSQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            WSSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            WSSQL += " eif_equipno INTEGER NOT NULL, "
            WSSQL += " eif_intfcode VARCHAR(2) NOT NULL, "
            WSSQL += " eif_ilyun INTEGER NOT NULL, "
            WSSQL += " eif_gubun VARCHAR(2) DEFAULT '', "
            ' eif_indata and eif_outdata are TEXT without defaults, so they hold NULL unless
            ' written.
            WSSQL += " eif_indata TEXT, "
            WSSQL += " eif_outdata TEXT, "
            WSSQL += " eif_checksum VARCHAR(1) DEFAULT '0', "
            WSSQL += " eif_etc1 VARCHAR(100) DEFAULT '', "
            WSSQL += " eif_etc2 VARCHAR(100) DEFAULT '', "
            ' The key (eif_equipno, eif_intfcode, eif_ilyun) allows several rows per interface
            ' code of one equipment number, told apart by eif_ilyun.
            WSSQL += " PRIMARY KEY ( eif_equipno, eif_intfcode, eif_ilyun ))  "
            If WSREC.DBEtc = "4" Then
                WSSQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, WSSQL, DbName)
        End If

    End Sub
#End Region

#Region "EqFormulaCreate sub -> 수식테이블 <-> EqFormula"
    ''' <summary>
    ''' Create-only: the ef_ table is built when missing and is not upgraded.
    ''' </summary>
    Private Sub EqFormulaCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim WSSQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            WSSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            WSSQL += " ef_equipno INTEGER NOT NULL, "
            WSSQL += " ef_link INTEGER NOT NULL, "
            WSSQL += " ef_index VARCHAR(1) NOT NULL, "
            WSSQL += " ef_sublink INTEGER NOT NULL, "
            WSSQL += " ef_linkname VARCHAR(100) DEFAULT '', "
            WSSQL += " ef_sublinkname VARCHAR(100) DEFAULT '', "
            WSSQL += " ef_etc1 VARCHAR(255) DEFAULT '', "
            WSSQL += " ef_etc2 VARCHAR(255) DEFAULT '', "
            WSSQL += " ef_etc3 VARCHAR(255) DEFAULT '', "
            ' ef_index is NOT NULL but is not a key column, so each (ef_equipno, ef_link,
            ' ef_sublink) triple carries exactly one ef_index value.
            WSSQL += " PRIMARY KEY ( ef_equipno, ef_link, ef_sublink ))  "
            If WSREC.DBEtc = "4" Then
                WSSQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' As in the other subs, DB_EXECUTE receives DbName along with statement text whose
            ' table name is already qualified by it.
            Call DB_EXECUTE(myCon, WSSQL, DbName)
        End If

    End Sub
#End Region

End Class
