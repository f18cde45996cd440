' Builds the MySQL tables for the la, bw, ew, lv, ls, gd and xr column families on demand, with
' one private Sub per table that takes an open connection, a database name and a table name. Each
' Sub reads the table's schema with TableSchema_SetDataTable, treats zero rows as "table absent",
' and then sends a single CREATE TABLE through DB_EXECUTE. Only LaCreate and GdCreate have an else
' branch: they use FieldExist and IndexExist on that same schema snapshot to add late columns and
' indexes to tables that already exist. The shared WSREC.DBEtc setting decides whether every
' CREATE also gets Aria engine options.
Option Explicit On
Imports System.Data
Imports MySql.Data.MySqlClient
Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the la table when it is absent; if it exists without la_dc, one ALTER adds the later
    ''' column block and rebuilds emrlaindex1.
    ''' </summary>
    Private Sub LaCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQ As String = ""
        Dim dTb As DataTable

        ' The schema rows drive both branches: zero rows means create, and otherwise the same
        ' DataTable is passed to FieldExist for the upgrade test.
        dTb = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dTb.Rows.Count = 0 Then
            ' DbName and tbName are joined into the SQL without quoting or backticks, so both must
            ' be plain identifiers the server accepts as they are; IF NOT EXISTS keeps the
            ' statement harmless if the table exists even though the schema lookup returned no
            ' rows.
            SQ = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' la_auto is filled by the server and is the primary key, so callers do not supply it
            ' on insert.
            SQ = SQ & " la_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQ = SQ & " la_gdauto BIGINT DEFAULT 0, "
            SQ = SQ & " la_chauto BIGINT DEFAULT 0, "
            SQ = SQ & " la_jyauto BIGINT DEFAULT 0, "
            ' la_key and la_dup are NOT NULL with no default, so every insert must provide both;
            ' together with la_dc they make up emrlaindex1.
            SQ = SQ & " la_key VARCHAR(40) NOT NULL, "
            SQ = SQ & " la_dup INTEGER NOT NULL, "
            SQ = SQ & " la_barno VARCHAR(15) DEFAULT '', "
            SQ = SQ & " la_yscode VARCHAR(8) DEFAULT '', "
            SQ = SQ & " la_subcode VARCHAR(8) DEFAULT '',  "
            SQ = SQ & " la_submyung  VARCHAR(255) DEFAULT '', "
            SQ = SQ & " la_chk VARCHAR(1) DEFAULT '0', "
            SQ = SQ & " la_beginymd VARCHAR(8) DEFAULT '', "
            SQ = SQ & " la_finishymd VARCHAR(8) DEFAULT '', "
            ' The TEXT and, further down, MEDIUMBLOB columns carry no DEFAULT, so rows inserted
            ' without them hold NULL there instead of an empty string.
            SQ = SQ & " la_values TEXT, "
            SQ = SQ & " la_jungsang TEXT, "
            SQ = SQ & " la_chamgo VARCHAR(255) DEFAULT '', "
            SQ = SQ & " la_abnormal VARCHAR(1) DEFAULT '0', "
            SQ = SQ & " la_danwi VARCHAR(20) DEFAULT '', "
            SQ = SQ & " la_equipno INTEGER DEFAULT 0, "
            SQ = SQ & " la_equipcomputer VARCHAR(30) DEFAULT '', "
            SQ = SQ & " la_equiplink INTEGER DEFAULT 0, "
            SQ = SQ & " la_midcode VARCHAR(3) DEFAULT '', "
            SQ = SQ & " la_sampletype VARCHAR(8) DEFAULT '', "
            SQ = SQ & " la_labs VARCHAR(20) DEFAULT '', "
            SQ = SQ & " la_linkno VARCHAR(15) DEFAULT 0, "
            SQ = SQ & " la_bartype VARCHAR(20) DEFAULT '', "
            SQ = SQ & " la_username VARCHAR(20) DEFAULT '', "
            SQ = SQ & " la_etc1 VARCHAR(80) DEFAULT '', "
            SQ = SQ & " la_etc2 VARCHAR(80) DEFAULT '', "
            SQ = SQ & " la_etc3 VARCHAR(80) DEFAULT '', "
            SQ = SQ & " la_etc4 VARCHAR(80) DEFAULT '', "
            SQ = SQ & " la_etc5 VARCHAR(80) DEFAULT '', "
            ' la_dc is NOT NULL with default '0', so rows that never set it still match lookups on
            ' emrlaindex1 that filter on la_dc = '0'.
            SQ = SQ & " la_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SQ = SQ & " la_indate VARCHAR(20) DEFAULT '', "
            SQ = SQ & " la_acdate VARCHAR(20) DEFAULT '', "
            SQ = SQ & " la_opdate VARCHAR(20) DEFAULT '', "
            SQ = SQ & " la_acuser VARCHAR(20) DEFAULT '', "
            SQ = SQ & " la_opuser VARCHAR(20) DEFAULT '', "
            SQ = SQ & " la_acsign MEDIUMBLOB, "
            SQ = SQ & " la_opsign MEDIUMBLOB, "
            SQ = SQ & " la_accert TEXT, "
            SQ = SQ & " la_opcert TEXT, "
            SQ = SQ & " la_etc6 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " la_etc7 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " la_etc8 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " la_etc9 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " la_etc10 VARCHAR(255) DEFAULT '', "
            ' laIndex starts with la_subcode and la_dup, so it helps only queries that filter on
            ' la_subcode first; emrlaindex serves lookups by the three BIGINT link columns.
            SQ = SQ & " PRIMARY KEY ( la_auto ), "
            SQ = SQ & " INDEX laIndex ( la_subcode, la_dup, la_beginymd, la_finishymd, la_abnormal ), "
            SQ = SQ & " INDEX emrlaindex ( la_gdauto, la_chauto, la_jyauto ), "
            SQ = SQ & " INDEX emrlaindex1 ( la_key, la_dup, la_dc )) "
            ' When DBEtc is "4" the table options go after the closing parenthesis of the column
            ' list; for any other value the server's default engine is used.
            If WSREC.DBEtc = "4" Then
                SQ = SQ & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQ, DbName)
        Else
            ' The whole later column block is gated on la_dc alone, so a table that already has
            ' la_dc is assumed to have la_indate through la_etc10 as well and is not touched.
            If FieldExist(dTb, "la_dc") = False Then
                SQ = " ALTER TABLE " & DbName & "." & tbName & " "
                SQ = SQ & " ADD la_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                SQ = SQ & " ADD la_indate VARCHAR(20) DEFAULT '', "
                SQ = SQ & " ADD la_acdate VARCHAR(20) DEFAULT '', "
                SQ = SQ & " ADD la_opdate VARCHAR(20) DEFAULT '', "
                SQ = SQ & " ADD la_acuser VARCHAR(20) DEFAULT '', "
                SQ = SQ & " ADD la_opuser VARCHAR(20) DEFAULT '', "
                SQ = SQ & " ADD la_acsign MEDIUMBLOB, "
                SQ = SQ & " ADD la_opsign MEDIUMBLOB, "
                SQ = SQ & " ADD la_accert TEXT, "
                SQ = SQ & " ADD la_opcert TEXT, "
                SQ = SQ & " ADD la_etc6 VARCHAR(255) DEFAULT '', "
                SQ = SQ & " ADD la_etc7 VARCHAR(255) DEFAULT '', "
                SQ = SQ & " ADD la_etc8 VARCHAR(255) DEFAULT '', "
                SQ = SQ & " ADD la_etc9 VARCHAR(255) DEFAULT '', "
                SQ = SQ & " ADD la_etc10 VARCHAR(255) DEFAULT '', "
                ' The rebuilt emrlaindex1 names la_dc, which exists only once this statement's ADD
                ' clauses apply, so the drop and re-add happen inside the same ALTER; the
                ' statement also needs the old emrlaindex1 to be present for the DROP to succeed.
                SQ = SQ & " DROP INDEX emrlaindex1, "
                SQ = SQ & " ADD INDEX emrlaindex1 ( la_key, la_dup, la_dc ) "
                DB_EXECUTE(myCon, SQ, DbName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates the bw table once and never alters it; an existing table is left as it is, whatever
    ''' columns it has.
    ''' </summary>
    Private Sub BlWaitCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQ As String = ""
        Dim dTb As DataTable

        dTb = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dTb.Rows.Count = 0 Then
            SQ = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQ = SQ & " bw_ymd VARCHAR(8) NOT NULL, "
            SQ = SQ & " bw_barno VARCHAR(15) NOT NULL, "
            SQ = SQ & " bw_gdauto BIGINT DEFAULT 0, "
            SQ = SQ & " bw_chk VARCHAR(1) DEFAULT '0', "
            SQ = SQ & " bw_end VARCHAR(1) DEFAULT '0', "
            SQ = SQ & " bw_bartype VARCHAR(20) DEFAULT '', "
            SQ = SQ & " bw_sampletype VARCHAR(255) DEFAULT '', "
            SQ = SQ & " bw_midcode VARCHAR(255) DEFAULT '', "
            SQ = SQ & " bw_labs VARCHAR(255) DEFAULT '', "
            SQ = SQ & " bw_suname VARCHAR(50) DEFAULT '', "
            SQ = SQ & " bw_sex VARCHAR(1) DEFAULT '', "
            SQ = SQ & " bw_nai VARCHAR(3) DEFAULT '', "
            SQ = SQ & " bw_jumin VARCHAR(48) DEFAULT '', "
            SQ = SQ & " bw_key VARCHAR(40) DEFAULT '', "
            SQ = SQ & " bw_beginymd VARCHAR(8) DEFAULT '', "
            SQ = SQ & " bw_begintime VARCHAR(6) DEFAULT '', "
            SQ = SQ & " bw_finishymd VARCHAR(8) DEFAULT '', "
            SQ = SQ & " bw_finishtime VARCHAR(6) DEFAULT '', "
            SQ = SQ & " bw_username VARCHAR(20) DEFAULT '', "
            SQ = SQ & " bw_etc1 VARCHAR(80) DEFAULT '', "
            SQ = SQ & " bw_etc2 VARCHAR(80) DEFAULT '', "
            SQ = SQ & " bw_etc3 VARCHAR(80) DEFAULT '', "
            ' The composite key allows each bw_barno only once per bw_ymd, so a second insert of
            ' the same pair on the same date is rejected by the server instead of making a
            ' duplicate.
            SQ = SQ & " PRIMARY KEY ( bw_ymd, bw_barno ), "
            SQ = SQ & " INDEX emrbwindex ( bw_gdauto ), "
            ' emrbwindex1 leads with bw_key, bw_chk and bw_end, so it fits queries that filter on
            ' bw_key plus those two flags before narrowing by bw_beginymd or name.
            SQ = SQ & " INDEX emrbwindex1 ( bw_key, bw_chk, bw_end, bw_beginymd, bw_suname, bw_jumin )) "
            If WSREC.DBEtc = "4" Then
                SQ = SQ & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQ, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the ew table once with no upgrade path; the structure follows the bw table but adds
    ''' an equipment number and send times.
    ''' </summary>
    Private Sub EqWaitCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQ As String = ""
        Dim dTb As DataTable

        dTb = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dTb.Rows.Count = 0 Then
            SQ = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQ = SQ & " ew_ymd VARCHAR(8) NOT NULL, "
            SQ = SQ & " ew_equipno INTEGER NOT NULL, "
            SQ = SQ & " ew_barno VARCHAR(15) NOT NULL, "
            SQ = SQ & " ew_gdauto BIGINT DEFAULT 0, "
            SQ = SQ & " ew_sampletype VARCHAR(8) DEFAULT '', "
            SQ = SQ & " ew_midcode VARCHAR(3) DEFAULT '', "
            SQ = SQ & " ew_key VARCHAR(40) DEFAULT '', "
            SQ = SQ & " ew_linkno VARCHAR(15) DEFAULT 0, "
            SQ = SQ & " ew_sendymd VARCHAR(8) DEFAULT '', "
            SQ = SQ & " ew_sendtime VARCHAR(6) DEFAULT '', "
            SQ = SQ & " ew_beginymd VARCHAR(8) DEFAULT '', "
            SQ = SQ & " ew_begintime VARCHAR(6) DEFAULT '', "
            SQ = SQ & " ew_finishymd VARCHAR(8) DEFAULT '', "
            SQ = SQ & " ew_finishtime VARCHAR(6) DEFAULT '', "
            SQ = SQ & " ew_chk VARCHAR(1) DEFAULT '0', "
            SQ = SQ & " ew_end VARCHAR(1) DEFAULT '0', "
            SQ = SQ & " ew_suname VARCHAR(50) DEFAULT '', "
            SQ = SQ & " ew_sex VARCHAR(1) DEFAULT '', "
            SQ = SQ & " ew_nai VARCHAR(3) DEFAULT '', "
            SQ = SQ & " ew_rack VARCHAR(5) DEFAULT '', "
            SQ = SQ & " ew_pos VARCHAR(5) DEFAULT '', "
            SQ = SQ & " ew_return TEXT, "
            SQ = SQ & " ew_etc1 VARCHAR(80) DEFAULT '', "
            SQ = SQ & " ew_etc2 VARCHAR(80) DEFAULT '', "
            SQ = SQ & " ew_etc3 VARCHAR(80) DEFAULT '', "
            ' Because ew_equipno is part of the key, the same ew_barno on the same ew_ymd can hold
            ' one row per equipment number, for example barno X on equipment 1 and 2 gives two
            ' rows, while a repeat on equipment 1 is rejected.
            SQ = SQ & " PRIMARY KEY ( ew_ymd, ew_equipno, ew_barno ), "
            SQ = SQ & " INDEX emrewindex ( ew_gdauto ), "
            ' emrewindex1 adds ew_linkno and ew_sendymd after the key and flag columns, so it can
            ' answer lookups by key, state and link number without reading the table rows.
            SQ = SQ & " INDEX emrewindex1 ( ew_key, ew_chk, ew_end, ew_linkno, ew_sendymd, ew_suname )) "
            If WSREC.DBEtc = "4" Then
                SQ = SQ & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQ, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Creates the lv table once with no secondary index and no upgrade path, so all lookups here
    ''' rely on the composite primary key.
    ''' </summary>
    Private Sub lvCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQ As String = ""
        Dim dTb As DataTable

        dTb = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dTb.Rows.Count = 0 Then
            SQ = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQ = SQ & " lv_ymd VARCHAR(8) NOT NULL, "
            SQ = SQ & " lv_equipno INTEGER NOT NULL, "
            SQ = SQ & " lv_barno VARCHAR(15) NOT NULL, "
            SQ = SQ & " lv_dup INTEGER NOT NULL, "
            SQ = SQ & " lv_sampletype VARCHAR(8) DEFAULT '', "
            SQ = SQ & " lv_midcode VARCHAR(3) DEFAULT '', "
            SQ = SQ & " lv_linkno VARCHAR(15) DEFAULT '', "
            SQ = SQ & " lv_link INTEGER DEFAULT 0, "
            SQ = SQ & " lv_time VARCHAR(6) DEFAULT '', "
            SQ = SQ & " lv_yscode VARCHAR(8) DEFAULT '', "
            SQ = SQ & " lv_gsdup INTEGER DEFAULT 0, "
            SQ = SQ & " lv_submyung VARCHAR(80) DEFAULT '', "
            SQ = SQ & " lv_value VARCHAR(80) DEFAULT '', "
            SQ = SQ & " lv_etc1 VARCHAR(80) DEFAULT '', "
            SQ = SQ & " lv_etc2 VARCHAR(80) DEFAULT '', "
            ' lv_dup extends the ew-style key, so one barno on one equipment per day can hold many
            ' rows numbered by lv_dup; queries that skip lv_ymd cannot use this key's leading
            ' column.
            SQ = SQ & " PRIMARY KEY ( lv_ymd, lv_equipno, lv_barno, lv_dup ))  "
            If WSREC.DBEtc = "4" Then
                SQ = SQ & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQ, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Creates the ls table once; its columns follow the la layout plus ls_laauto, ls_gubun,
    ''' ls_time and the two delete fields, and it has no else branch, so an existing ls table is
    ''' never changed.
    ''' </summary>
    Private Sub LsCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQ As String = ""
        Dim dTb As DataTable

        dTb = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dTb.Rows.Count = 0 Then
            SQ = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' ls_auto has its own auto-increment sequence, separate from la_auto; a value kept
            ' from la_auto has to be stored in ls_laauto.
            SQ = SQ & " ls_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQ = SQ & " ls_laauto BIGINT DEFAULT 0, "
            SQ = SQ & " ls_key VARCHAR(40) DEFAULT '', "
            SQ = SQ & " ls_dup INTEGER DEFAULT 0, "
            SQ = SQ & " ls_gubun VARCHAR(1) DEFAULT '', "
            SQ = SQ & " ls_time VARCHAR(14) DEFAULT '', "
            SQ = SQ & " ls_barno VARCHAR(15) DEFAULT '0', "
            SQ = SQ & " ls_yscode VARCHAR(8) DEFAULT '', "
            SQ = SQ & " ls_subcode VARCHAR(8) DEFAULT '',  "
            SQ = SQ & " ls_submyung  VARCHAR(80) DEFAULT '', "
            SQ = SQ & " ls_chk VARCHAR(1) DEFAULT '0', "
            SQ = SQ & " ls_beginymd VARCHAR(8) DEFAULT '', "
            SQ = SQ & " ls_finishymd VARCHAR(8) DEFAULT '', "
            SQ = SQ & " ls_values TEXT, "
            SQ = SQ & " ls_jungsang TEXT, "
            SQ = SQ & " ls_chamgo VARCHAR(255) DEFAULT '', "
            SQ = SQ & " ls_abnormal VARCHAR(1) DEFAULT '0', "
            SQ = SQ & " ls_danwi VARCHAR(20) DEFAULT '', "
            SQ = SQ & " ls_equipno INTEGER DEFAULT 0, "
            SQ = SQ & " ls_equipcomputer VARCHAR(30) DEFAULT '', "
            SQ = SQ & " ls_equiplink INTEGER DEFAULT 0, "
            SQ = SQ & " ls_midcode VARCHAR(3) DEFAULT '', "
            SQ = SQ & " ls_sampletype VARCHAR(8) DEFAULT '', "
            SQ = SQ & " ls_labs VARCHAR(20) DEFAULT '', "
            SQ = SQ & " ls_linkno VARCHAR(15) DEFAULT 0, "
            SQ = SQ & " ls_bartype VARCHAR(20) DEFAULT '', "
            SQ = SQ & " ls_username VARCHAR(20) DEFAULT '', "
            SQ = SQ & " ls_etc1 VARCHAR(80) DEFAULT '', "
            SQ = SQ & " ls_etc2 VARCHAR(80) DEFAULT '', "
            SQ = SQ & " ls_etc3 VARCHAR(80) DEFAULT '', "
            SQ = SQ & " ls_etc4 VARCHAR(80) DEFAULT '', "
            SQ = SQ & " ls_etc5 VARCHAR(80) DEFAULT '', "
            SQ = SQ & " ls_deletetime VARCHAR(14) DEFAULT '', "
            SQ = SQ & " ls_deleteuser VARCHAR(10) DEFAULT '',  "
            SQ = SQ & " PRIMARY KEY ( ls_auto), "
            ' lsIndex copies the la table's laIndex column order, and emrlsindex leads with
            ' ls_laauto, so lookups by that BIGINT column, optionally with ls_key and ls_dup, can
            ' use it.
            SQ = SQ & " INDEX lsIndex ( ls_subcode, ls_dup, ls_beginymd, ls_finishymd, ls_abnormal ), "
            SQ = SQ & " INDEX emrlsindex ( ls_laauto, ls_key, ls_dup ))  "
            If WSREC.DBEtc = "4" Then
                SQ = SQ & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQ, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Creates the gd table or, if it exists, runs up to eight separate ALTER statements, each
    ''' guarded by a FieldExist or IndexExist test on the snapshot read before any of them run.
    ''' </summary>
    Private Sub GdCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQ As String = ""
        Dim dTb As DataTable

        dTb = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dTb.Rows.Count = 0 Then
            SQ = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQ = SQ & " gd_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQ = SQ & " gd_jrauto BIGINT DEFAULT 0, "
            ' These NOT NULL columns have no default, so an insert that leaves out any of gd_saup
            ' through gd_sebugubun fails; the same nine columns, with gd_dc, form emrgdindex1.
            SQ = SQ & " gd_saup VARCHAR(2) NOT NULL, "
            SQ = SQ & " gd_weibgu VARCHAR(1) NOT NULL, "
            SQ = SQ & " gd_chart VARCHAR(8) NOT NULL, "
            SQ = SQ & " gd_yuhyung VARCHAR(2) NOT NULL, "
            SQ = SQ & " gd_jinchal VARCHAR(2) NOT NULL, "
            SQ = SQ & " gd_ymd VARCHAR(8) NOT NULL, "
            SQ = SQ & " gd_time VARCHAR(8) NOT NULL, "
            SQ = SQ & " gd_gubun VARCHAR(2) NOT NULL, "
            SQ = SQ & " gd_sebugubun VARCHAR(2) NOT NULL, "
            SQ = SQ & " gd_chk VARCHAR(1) DEFAULT '', "
            SQ = SQ & " gd_jupymd VARCHAR(8) DEFAULT '', "
            SQ = SQ & " gd_juptime VARCHAR(6) DEFAULT '', "
            SQ = SQ & " gd_jupchk VARCHAR(1) DEFAULT '', "
            SQ = SQ & " gd_cymd VARCHAR(8) DEFAULT '', "
            SQ = SQ & " gd_ctime VARCHAR(6) DEFAULT '', "
            SQ = SQ & " gd_suname VARCHAR(50) DEFAULT '', "
            SQ = SQ & " gd_jumin VARCHAR(48) DEFAULT '', "
            SQ = SQ & " gd_birthday VARCHAR(8) DEFAULT '', "
            SQ = SQ & " gd_sex VARCHAR(2) DEFAULT '', "
            SQ = SQ & " gd_nai VARCHAR(10) DEFAULT '', "
            SQ = SQ & " gd_bscode VARCHAR(9) DEFAULT '', "
            SQ = SQ & " gd_erchk VARCHAR(1) DEFAULT '', "
            SQ = SQ & " gd_spchk VARCHAR(1) DEFAULT '', "
            SQ = SQ & " gd_snchk VARCHAR(1) DEFAULT '', "
            SQ = SQ & " gd_techk VARCHAR(1) DEFAULT '', "
            SQ = SQ & " gd_okchk VARCHAR(1) DEFAULT '', "
            SQ = SQ & " gd_chamgo VARCHAR(255) DEFAULT '', "
            SQ = SQ & " gd_jinryochk VARCHAR(1) DEFAULT '', "
            SQ = SQ & " gd_username VARCHAR(20) DEFAULT '', "
            SQ = SQ & " gd_jusername VARCHAR(20) DEFAULT '', "
            SQ = SQ & " gd_cusername VARCHAR(20) DEFAULT '', "
            SQ = SQ & " gd_etc1 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " gd_etc2 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " gd_etc3 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " gd_etc4 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " gd_etc5 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " gd_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SQ = SQ & " gd_progress TEXT, "
            SQ = SQ & " gd_progressrtf TEXT, "
            SQ = SQ & " gd_indate VARCHAR(20) DEFAULT '', "
            SQ = SQ & " gd_acdate VARCHAR(20) DEFAULT '', "
            SQ = SQ & " gd_opdate VARCHAR(20) DEFAULT '', "
            SQ = SQ & " gd_acuser VARCHAR(20) DEFAULT '', "
            SQ = SQ & " gd_opuser VARCHAR(20) DEFAULT '', "
            SQ = SQ & " gd_acsign MEDIUMBLOB, "
            SQ = SQ & " gd_opsign MEDIUMBLOB, "
            SQ = SQ & " gd_accert TEXT, "
            SQ = SQ & " gd_opcert TEXT, "
            SQ = SQ & " gd_etc6 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " gd_etc7 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " gd_etc8 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " gd_etc9 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " gd_etc10 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " gd_dursend VARCHAR(1) DEFAULT '0', "
            SQ = SQ & " gd_etc11 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " gd_etc12 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " gd_etc13 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " gd_etc14 VARCHAR(255) DEFAULT '', "
            SQ = SQ & " gd_etc15 VARCHAR(255) DEFAULT '', "
            ' The three newest columns are NOT NULL with fixed defaults, so when the ALTER at the
            ' end adds them to an existing table, its rows are filled with '0', '0000' and '000'.
            SQ = SQ & " gd_joje CHAR(1) NOT NULL DEFAULT '0', "
            SQ = SQ & " gd_yakgubun VARCHAR(4) NOT NULL DEFAULT '0000', "
            SQ = SQ & " gd_ordergubun VARCHAR(3) NOT NULL DEFAULT '000', "
            SQ = SQ & " PRIMARY KEY ( gd_auto ), "
            SQ = SQ & " INDEX emrgdindex ( gd_jrauto ), "
            SQ = SQ & " INDEX emrgdindex0 ( gd_ymd, gd_gubun, gd_jinryochk, gd_dc ), "
            ' emrgdindex1 ends with gd_dc, so it can also serve lookups on the full leading column
            ' set that filter on the gd_dc flag.
            SQ = SQ & " INDEX emrgdindex1 ( gd_saup, gd_weibgu, gd_chart, gd_yuhyung, gd_jinchal, gd_ymd, gd_gubun, gd_sebugubun, gd_dc ), "
            SQ = SQ & " INDEX gdchartIndex ( gd_chart, gd_ymd ), "
            SQ = SQ & " INDEX gdInwonIndex ( gd_ymd, gd_chk, gd_dc, gd_weibgu ), "
            SQ = SQ & " INDEX gdmemoindex ( gd_chart, gd_chamgo, gd_dc )) "
            If WSREC.DBEtc = "4" Then
                SQ = SQ & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQ, DbName)
        Else
            ' As in LaCreate, a missing gd_dc stands for the whole first upgrade block, so the
            ' columns from gd_progress to gd_etc10 are added only together with gd_dc.
            If FieldExist(dTb, "gd_dc") = False Then
                SQ = " ALTER TABLE " & DbName & "." & tbName & " "
                ' emrgdindex1 is dropped first and rebuilt at the end of this same ALTER, because
                ' its new form contains gd_dc, which this statement also creates.
                SQ = SQ & " DROP INDEX emrgdindex1, "
                SQ = SQ & " ADD gd_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                SQ = SQ & " ADD gd_progress TEXT, "
                SQ = SQ & " ADD gd_progressrtf TEXT, "
                SQ = SQ & " ADD gd_indate VARCHAR(20) DEFAULT '', "
                SQ = SQ & " ADD gd_acdate VARCHAR(20) DEFAULT '', "
                SQ = SQ & " ADD gd_opdate VARCHAR(20) DEFAULT '', "
                SQ = SQ & " ADD gd_acuser VARCHAR(20) DEFAULT '', "
                SQ = SQ & " ADD gd_opuser VARCHAR(20) DEFAULT '', "
                SQ = SQ & " ADD gd_acsign MEDIUMBLOB, "
                SQ = SQ & " ADD gd_opsign MEDIUMBLOB, "
                SQ = SQ & " ADD gd_accert TEXT, "
                SQ = SQ & " ADD gd_opcert TEXT, "
                SQ = SQ & " ADD gd_etc6 VARCHAR(255) DEFAULT '', "
                SQ = SQ & " ADD gd_etc7 VARCHAR(255) DEFAULT '', "
                SQ = SQ & " ADD gd_etc8 VARCHAR(255) DEFAULT '', "
                SQ = SQ & " ADD gd_etc9 VARCHAR(255) DEFAULT '', "
                SQ = SQ & " ADD gd_etc10 VARCHAR(255) DEFAULT '', "
                SQ = SQ & " ADD INDEX emrgdindex1 ( gd_saup, gd_weibgu, gd_chart, gd_yuhyung, gd_jinchal, gd_ymd, gd_gubun, gd_sebugubun, gd_dc ) "
                DB_EXECUTE(myCon, SQ, DbName)
            End If
            ' This check must come after the gd_dc block: emrgdindex0 names gd_dc, so on an old
            ' table without that column it can only succeed once the earlier ALTER has added it.
            If IndexExist(dTb, "emrgdindex0") = False Then
                SQ = " ALTER TABLE " & DbName & "." & tbName & " "
                SQ = SQ & " ADD INDEX emrgdindex0 ( gd_ymd, gd_gubun, gd_jinryochk, gd_dc ) "
                DB_EXECUTE(myCon, SQ, DbName)
            End If
            ' The gd_dursend block is gated on gd_dursend alone; a table that has it is assumed to
            ' have gd_etc11 through gd_etc15 too.
            If FieldExist(dTb, "gd_dursend") = False Then
                SQ = " ALTER TABLE " & tbName & " "
                SQ = SQ & " ADD gd_dursend VARCHAR(1) DEFAULT '0', "
                SQ = SQ & " ADD gd_etc11 VARCHAR(255) DEFAULT '', "
                SQ = SQ & " ADD gd_etc12 VARCHAR(255) DEFAULT '', "
                SQ = SQ & " ADD gd_etc13 VARCHAR(255) DEFAULT '', "
                SQ = SQ & " ADD gd_etc14 VARCHAR(255) DEFAULT '', "
                SQ = SQ & " ADD gd_etc15 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SQ, DbName)
            End If
            ' gdjuminindex is only ever removed here, never created, so any table that still has
            ' it loses it the next time this Sub runs.
            If IndexExist(dTb, "gdjuminindex") Then
                SQ = " ALTER TABLE " & DbName & "." & tbName & " "
                SQ = SQ & " DROP INDEX gdjuminindex "
                DB_EXECUTE(myCon, SQ, DbName)
            End If

            ' Each of these index checks uses the snapshot taken before any ALTER, which works
            ' because none of the earlier statements touch gdchartIndex, gdInwonIndex or
            ' gdmemoindex; gdInwonIndex and gdmemoindex also name gd_dc, so they rely on the gd_dc
            ' step having run first.
            If IndexExist(dTb, "gdchartIndex") = False Then
                SQ = " ALTER TABLE " & DbName & "." & tbName & " "
                SQ = SQ & " ADD INDEX gdchartIndex ( gd_chart, gd_ymd ) "
                DB_EXECUTE(myCon, SQ, DbName)
            End If

            If IndexExist(dTb, "gdInwonIndex") = False Then
                SQ = " ALTER TABLE " & DbName & "." & tbName & " "
                SQ = SQ & " ADD INDEX gdInwonIndex ( gd_ymd, gd_chk, gd_dc, gd_weibgu ) "
                DB_EXECUTE(myCon, SQ, DbName)
            End If

            If IndexExist(dTb, "gdmemoindex") = False Then
                SQ = " ALTER TABLE " & DbName & "." & tbName & " "
                SQ = SQ & " ADD INDEX gdmemoindex ( gd_chart, gd_chamgo, gd_dc ) "
                DB_EXECUTE(myCon, SQ, DbName)
            End If

            ' Worked case: a table with none of the later columns or indexes and still holding
            ' gdjuminindex gets all eight ALTERs in this order, and a second run finds everything
            ' present and sends none.
            If FieldExist(dTb, "gd_joje") = False Then
                SQ = " ALTER TABLE " & DbName & "." & tbName & " "
                SQ = SQ & " ADD gd_joje CHAR(1) NOT NULL DEFAULT '0', "
                SQ = SQ & " ADD gd_yakgubun VARCHAR(4) NOT NULL DEFAULT '0000', "
                SQ = SQ & " ADD gd_ordergubun VARCHAR(3) NOT NULL DEFAULT '000' "
                DB_EXECUTE(myCon, SQ, DbName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the xr table once with no upgrade path; there is no auto-increment column, so the
    ''' six text columns together are the row's only identity.
    ''' </summary>
    Private Sub XRCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SQ As String = ""

        Dim dTb As DataTable

        dTb = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dTb.Rows.Count = 0 Then
            SQ = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQ = SQ & " xr_saup VARCHAR(2) NOT NULL, "
            SQ = SQ & " xr_weibgu VARCHAR(1) NOT NULL, "
            SQ = SQ & " xr_chart VARCHAR(8) NOT NULL, "
            SQ = SQ & " xr_yuhyung VARCHAR(2) NOT NULL, "
            SQ = SQ & " xr_jinchal VARCHAR(2) NOT NULL, "
            SQ = SQ & " xr_ymd VARCHAR(8) NOT NULL, "
            SQ = SQ & " xr_num DOUBLE DEFAULT 0, "
            ' At most one xr_num can be stored for each combination of the six key columns, so
            ' writing a second value for the same key has to update the existing row.
            SQ = SQ & " PRIMARY KEY ( xr_saup, xr_weibgu, xr_chart, xr_yuhyung, xr_jinchal, xr_ymd ), "
            ' XRIndex repeats the whole primary key and appends xr_num, so reading xr_num for a
            ' key can be answered from this index alone without touching the row data.
            SQ = SQ & " INDEX XRIndex (xr_saup, xr_weibgu, xr_chart, xr_yuhyung, xr_jinchal, xr_ymd, xr_num )) "
            If WSREC.DBEtc = "4" Then
                SQ = SQ & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQ, DbName)
        End If
    End Sub

End Class
