' Creates or upgrades a set of MySQL tables as part of the shared clsConnection class. Each
' routine reads the table's column schema once through TableSchema_SetDataTable. An empty result
' is treated as a missing table and leads to one full CREATE TABLE. Otherwise a chain of ALTER
' TABLE steps runs, each guarded by FieldExist or IndexExist on a column or index that the step
' itself introduces, so a step runs once and is skipped on later calls. The snapshot is not
' refreshed between steps, so they must keep their order, because later steps refer to columns
' added by earlier ones in the same call. All statements go through DB_EXECUTE, and Aria engine
' options are added only when a table is created while WSREC.DBEtc is "4".
Option Explicit On

Imports MySql.Data.MySqlClient
Imports System.Data.OracleClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Brings the DUR list table up to its current layout: it adds any missing upgrade steps to an
    ''' existing table, or creates the table with every column and index already in place.
    ''' </summary>
    Private Sub DURListCreate(ByVal myCon As MySqlConnection,
                               ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        ' Schema snapshot taken once; every FieldExist and IndexExist check below reads this same
        ' object, even after earlier ALTERs in this call have changed the table.
        Dim myTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' A nonzero row count is taken to mean the table already exists, so only the upgrade path
        ' runs. A count of zero sends control to the full CREATE TABLE.
        If myTable.Rows.Count <> 0 Then
            ' First upgrade step. Its presence is judged by dl_tewonday alone, so if that column
            ' exists the whole block is skipped, including the other six columns and the index
            ' swap.
            If FieldExist(myTable, "dl_tewonday") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                ' The old index is dropped in the same statement that adds the new columns. A
                ' multi-clause ALTER is applied or rejected as a whole, so this step needs
                ' emrhdindex1 to exist for any of its columns to be added.
                SQL = SQL & " DROP INDEX emrhdindex1, "
                SQL = SQL & " ADD dl_tewonday VARCHAR(1) NOT NULL DEFAULT '0' AFTER dl_ymd, "
                SQL = SQL & " ADD dl_pmchk VARCHAR(1) NOT NULL DEFAULT '0' AFTER dl_dreason, "
                SQL = SQL & " ADD dl_pmno VARCHAR(2) DEFAULT '' AFTER dl_pmchk, "
                SQL = SQL & " ADD dl_pmdate VARCHAR(20) DEFAULT '' AFTER dl_dcdate, "
                SQL = SQL & " ADD dl_pmuser VARCHAR(20) DEFAULT '' AFTER dl_dcuser, "
                SQL = SQL & " ADD dl_pmsign MEDIUMBLOB AFTER dl_dcsign, "
                SQL = SQL & " ADD dl_pmcert TEXT AFTER dl_dccert, "
                ' The new index names dl_tewonday, which MySQL accepts because it was added
                ' earlier in this same statement.
                SQL = SQL & " ADD INDEX emrdlindex1 ( dl_saup, dl_weibgu, dl_chart, dl_yuhyung, dl_jinchal, dl_ymd, dl_tewonday, dl_gyobu, dl_dc ) "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' Second step. It widens dl_pmno and places new columns after it. On a table that
            ' started without dl_pmno, this works only because the first step has already executed
            ' in this call, even though the snapshot still lacks the column.
            If FieldExist(myTable, "dl_pmname") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                ' Widens dl_pmno from the 2 characters given in step one to 20, matching the
                ' CREATE TABLE layout.
                SQL = SQL & " MODIFY dl_pmno VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD dl_pmname VARCHAR(50) NOT NULL DEFAULT '' AFTER dl_pmno, "
                SQL = SQL & " ADD dl_pmmeonheo VARCHAR(10) DEFAULT '' AFTER dl_pmname, "
                SQL = SQL & " ADD dl_pmymd VARCHAR(8) NOT NULL DEFAULT '' AFTER dl_pmmeonheo, "
                SQL = SQL & " ADD dl_pmtime VARCHAR(6) NOT NULL DEFAULT '' AFTER dl_pmymd "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' Third step. It chains after dl_pmtime from step two and after the dl_pm* date, user,
            ' sign and cert columns from step one, so it depends on both having run.
            If FieldExist(myTable, "dl_pmreasoncd") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD dl_pmreasoncd VARCHAR(50) NOT NULL DEFAULT '' AFTER dl_pmtime, "
                SQL = SQL & " ADD dl_pmreason TEXT AFTER dl_pmreasoncd, "
                SQL = SQL & " ADD dl_cadate VARCHAR(20) DEFAULT '' AFTER dl_pmdate, "
                SQL = SQL & " ADD dl_causer VARCHAR(20) DEFAULT '' AFTER dl_pmuser, "
                SQL = SQL & " ADD dl_casign MEDIUMBLOB AFTER dl_pmsign, "
                SQL = SQL & " ADD dl_cacert TEXT AFTER dl_pmcert "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            If FieldExist(myTable, "dl_inout") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                ' Adding a NOT NULL column with a default fills every existing row with '0'.
                SQL = SQL & " ADD dl_inout VARCHAR(1) NOT NULL DEFAULT '0' AFTER dl_ymd "
                Call DB_EXECUTE(myCon, SQL, DbName)

                ' One-time backfill that runs only in the same call that adds dl_inout. Rows whose
                ' dl_type is '01', '05', '06' or '08' become '1'; every other row keeps '0'. For
                ' example, a row with dl_type '02' stays '0'.
                SQL = " UPDATE durlist SET "
                SQL = SQL & " dl_inout = '1' "
                SQL = SQL & " WHERE dl_type IN ( '01', '05', '06', '08' )"
                Call DB_EXECUTE(myCon, SQL, DbName)

            End If

            ' Fourth step. It chains after dl_pmreason, which step three adds.
            If FieldExist(myTable, "dl_orgprscpresdt") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD dl_orgprscpresdt VARCHAR(20) DEFAULT '' AFTER dl_pmreason, "
                SQL = SQL & " ADD dl_orgmprscgrantno VARCHAR(20) DEFAULT '' AFTER dl_orgprscpresdt, "
                SQL = SQL & " ADD dl_orgmrgno VARCHAR(20) DEFAULT '' AFTER dl_orgmprscgrantno "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' The secondary index is checked on its own, so it is added to old tables whether or
            ' not any column step ran in this call.
            If IndexExist(myTable, "emrdlindex2") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " " & vbTab & vbTab & vbTab
                SQL = SQL & " ADD INDEX  emrdlindex2 ( dl_saup, dl_ymd )  "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

        Else
            ' Fresh tables get the final layout directly. Every guarded column and both indexes
            ' already exist, so a later call finds each FieldExist and IndexExist true and issues
            ' no ALTER.
            SQL = " CREATE TABLE " & tbName & " ( "
            ' dl_auto is the AUTO_INCREMENT column and the sole primary key column, which
            ' satisfies MySQL's rule that an auto-increment column must lead a key.
            SQL = SQL & " dl_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            SQL = SQL & " dl_jrauto DOUBLE NOT NULL, "
            SQL = SQL & " dl_saup VARCHAR(2) NOT NULL, "
            SQL = SQL & " dl_weibgu VARCHAR(1) NOT NULL, "
            SQL = SQL & " dl_chart VARCHAR(8) NOT NULL, "
            SQL = SQL & " dl_yuhyung VARCHAR(2) NOT NULL, "
            SQL = SQL & " dl_jinchal VARCHAR(2) NOT NULL, "
            SQL = SQL & " dl_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " dl_inout VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " dl_tewonday VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " dl_gyobu INTEGER NOT NULL, "
            SQL = SQL & " dl_admintype VARCHAR(1) DEFAULT '', "
            SQL = SQL & " dl_jumin VARCHAR(13) NOT NULL, "
            SQL = SQL & " dl_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " dl_tel VARCHAR(20) DEFAULT '', "
            SQL = SQL & " dl_pregnant VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " dl_yoyangkiho VARCHAR(8) DEFAULT '', "
            SQL = SQL & " dl_hospital VARCHAR(100) DEFAULT '', "
            SQL = SQL & " dl_time VARCHAR(6) DEFAULT '', "
            SQL = SQL & " dl_docname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " dl_doctype VARCHAR(10) DEFAULT '', "
            SQL = SQL & " dl_meonheo VARCHAR(10) DEFAULT '', "
            SQL = SQL & " dl_vcode VARCHAR(10) DEFAULT '', "
            SQL = SQL & " dl_kwamok VARCHAR(2) DEFAULT '', "
            SQL = SQL & " dl_skcode VARCHAR(6) DEFAULT '', "
            SQL = SQL & " dl_type VARCHAR(2) DEFAULT '', "
            SQL = SQL & " dl_jojechamgo TEXT, "
            SQL = SQL & " dl_ilsu INTEGER DEFAULT 0, "
            SQL = SQL & " dl_swcode VARCHAR(10) DEFAULT '', "
            SQL = SQL & " dl_swlicense VARCHAR(50) DEFAULT '', "
            SQL = SQL & " dl_prscyn VARCHAR(1) DEFAULT '', "
            SQL = SQL & " dl_medcount INTEGER DEFAULT 0, "
            SQL = SQL & " dl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " dl_dreasoncd VARCHAR(10) DEFAULT '', "
            SQL = SQL & " dl_dreason TEXT, "
            SQL = SQL & " dl_pmchk VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " dl_pmno VARCHAR(20) DEFAULT '', "
            SQL = SQL & " dl_pmname VARCHAR(50) NOT NULL DEFAULT '', "
            SQL = SQL & " dl_pmmeonheo VARCHAR(10) DEFAULT '', "
            SQL = SQL & " dl_pmymd VARCHAR(8) NOT NULL DEFAULT '', "
            SQL = SQL & " dl_pmtime VARCHAR(6) NOT NULL DEFAULT '', "
            SQL = SQL & " dl_pmreasoncd VARCHAR(50) NOT NULL DEFAULT '', "
            SQL = SQL & " dl_pmreason TEXT, "
            SQL = SQL & " dl_orgprscpresdt VARCHAR(20) DEFAULT '', "
            SQL = SQL & " dl_orgmprscgrantno VARCHAR(20) DEFAULT '', "
            SQL = SQL & " dl_orgmrgno VARCHAR(20) NOT NULL DEFAULT '', "
            SQL = SQL & " dl_indate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " dl_update VARCHAR(20) DEFAULT '', "
            SQL = SQL & " dl_dcdate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " dl_pmdate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " dl_cadate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " dl_inuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " dl_upuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " dl_dcuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " dl_pmuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " dl_causer VARCHAR(20) DEFAULT '', "
            SQL = SQL & " dl_insign MEDIUMBLOB, "
            SQL = SQL & " dl_upsign MEDIUMBLOB, "
            SQL = SQL & " dl_dcsign MEDIUMBLOB, "
            SQL = SQL & " dl_pmsign MEDIUMBLOB, "
            SQL = SQL & " dl_casign MEDIUMBLOB, "
            SQL = SQL & " dl_incert TEXT, "
            SQL = SQL & " dl_upcert TEXT, "
            SQL = SQL & " dl_dccert TEXT, "
            SQL = SQL & " dl_pmcert TEXT, "
            SQL = SQL & " dl_cacert TEXT, "
            SQL = SQL & " dl_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " dl_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " dl_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " dl_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " dl_etc5 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " PRIMARY KEY ( dl_auto ), "
            ' Same definitions as the upgrade path adds, so old and new tables end with identical
            ' index names and columns.
            SQL = SQL & " INDEX emrdlindex1 ( dl_saup, dl_weibgu, dl_chart, dl_yuhyung, dl_jinchal, dl_ymd, dl_tewonday, dl_gyobu, dl_dc ),  "
            SQL = SQL & " INDEX emrdlindex2 ( dl_saup, dl_ymd ) )"

            ' These engine options go after the closing parenthesis of the column list, where
            ' MySQL expects table options. They apply only at creation, so an upgraded table keeps
            ' whatever engine it already had.
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Same create-or-upgrade pattern for the per-drug reason rows that belong to DUR list entries,
    ''' guarded by two column checks and one index check.
    ''' </summary>
    Private Sub DURReasonListCreate(ByVal myCon As MySqlConnection,
                                    ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        Dim myTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If myTable.Rows.Count <> 0 Then
            ' Guarded by drl_cspcode alone and placed after drl_creason, which existing tables are
            ' expected to already have.
            If FieldExist(myTable, "drl_cspcode") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD drl_cspcode VARCHAR(10) DEFAULT '' AFTER drl_creason "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            If FieldExist(myTable, "drl_ordernumber") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                ' As in the DUR list, the old index is dropped in the same statement that adds the
                ' replacement. The statement therefore needs emrhdlindex1 to be present, or none
                ' of its clauses apply.
                SQL = SQL & " DROP INDEX emrhdlindex1, "
                ' These NOT NULL columns have no default. When MySQL adds such a VARCHAR column to
                ' existing rows, it fills them with an empty string.
                SQL = SQL & " ADD drl_ordernumber VARCHAR(30) NOT NULL AFTER drl_seq, "
                SQL = SQL & " ADD drl_bigup VARCHAR(1) NOT NULL AFTER drl_chongto, "
                SQL = SQL & " ADD drl_inout VARCHAR(1) NOT NULL AFTER drl_bigup, "
                ' The replacement index includes drl_ordernumber, which was added earlier in this
                ' same statement.
                SQL = SQL & " ADD INDEX emrdrlindex1 ( drl_saup, drl_weibgu, drl_chart, drl_yuhyung, drl_jinchal, drl_ymd, drl_index, drl_seq, drl_ordernumber, drl_yscode, drl_dc ) "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' Independent index check, so emrdrlindex2 can be added to an old table even when no
            ' column step ran.
            If IndexExist(myTable, "emrdrlindex2") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " " & vbTab & vbTab & vbTab
                SQL = SQL & " ADD INDEX  emrdrlindex2 ( drl_chart, drl_ymd, drl_ordernumber, drl_type, drl_level, drl_dc ) "

                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            ' Creates the table with every column that the upgrade steps would otherwise add, so
            ' later calls skip all ALTERs.
            SQL = " CREATE TABLE " & tbName & " ( "
            SQL = SQL & " drl_dlauto DOUBLE NOT NULL, "
            ' drl_auto is AUTO_INCREMENT but sits second in the composite primary key below. This
            ' is why the engine-dependent extra index that follows is needed.
            SQL = SQL & " drl_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            SQL = SQL & " drl_jyauto DOUBLE NOT NULL, "
            SQL = SQL & " drl_saup VARCHAR(2) NOT NULL, "
            SQL = SQL & " drl_weibgu VARCHAR(1) NOT NULL, "
            SQL = SQL & " drl_chart VARCHAR(8) NOT NULL, "
            SQL = SQL & " drl_yuhyung VARCHAR(2) NOT NULL, "
            SQL = SQL & " drl_jinchal VARCHAR(2) NOT NULL, "
            SQL = SQL & " drl_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " drl_index INTEGER NOT NULL, "
            SQL = SQL & " drl_seq INTEGER NOT NULL, "
            SQL = SQL & " drl_ordernumber VARCHAR(30) NOT NULL, "
            SQL = SQL & " drl_yscode VARCHAR(9) NOT NULL, "
            SQL = SQL & " drl_ycode VARCHAR(9) NOT NULL, "
            SQL = SQL & " drl_ysmyung VARCHAR(255) DEFAULT '', "
            SQL = SQL & " drl_sungbun VARCHAR(9) NOT NULL, "
            SQL = SQL & " drl_sungname VARCHAR(255) DEFAULT '', "
            SQL = SQL & " drl_htoyak DOUBLE DEFAULT 0, "
            SQL = SQL & " drl_haesu INTEGER DEFAULT 0, "
            SQL = SQL & " drl_chongto INTEGER DEFAULT 0, "
            SQL = SQL & " drl_bigup VARCHAR(1) NOT NULL, "
            SQL = SQL & " drl_inout VARCHAR(1) NOT NULL, "
            SQL = SQL & " drl_type VARCHAR(2) DEFAULT '', "
            SQL = SQL & " drl_examtype VARCHAR(1) DEFAULT '', "
            SQL = SQL & " drl_level VARCHAR(1) DEFAULT '', "
            SQL = SQL & " drl_message TEXT, "
            SQL = SQL & " drl_notice TEXT, "
            SQL = SQL & " drl_reasoncd VARCHAR(10) DEFAULT '', " '대상점검사유코드
            SQL = SQL & " drl_reason TEXT, " '대상점검사유
            SQL = SQL & " drl_creasoncd VARCHAR(10) DEFAULT '', " '예외사유코드
            SQL = SQL & " drl_creason TEXT, " '예외사유
            SQL = SQL & " drl_cspcode VARCHAR(10) DEFAULT '', "                     '예외가능 점검표코드
            SQL = SQL & " drl_dymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " drl_dtime VARCHAR(6) DEFAULT '', "
            SQL = SQL & " drl_dgyobu VARCHAR(20) DEFAULT '', "
            SQL = SQL & " drl_dyoyangkiho VARCHAR(8) DEFAULT '', "
            SQL = SQL & " drl_dhospital VARCHAR(100) DEFAULT '', "
            SQL = SQL & " drl_dhostel VARCHAR(20) DEFAULT '', "
            SQL = SQL & " drl_ddocname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " drl_dmeonheo VARCHAR(10) DEFAULT '', "
            SQL = SQL & " drl_pymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " drl_ptime VARCHAR(6) DEFAULT '', "
            SQL = SQL & " drl_pyoyangkiho VARCHAR(8) DEFAULT '', "
            SQL = SQL & " drl_phospital VARCHAR(100) DEFAULT '', "
            SQL = SQL & " drl_phostel VARCHAR(20) DEFAULT '', "
            SQL = SQL & " drl_pdocname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " drl_pmeonheo VARCHAR(10) DEFAULT '', "
            SQL = SQL & " drl_dyscode VARCHAR(9) NOT NULL, "
            SQL = SQL & " drl_dycode VARCHAR(9) NOT NULL, "
            SQL = SQL & " drl_dysmyung VARCHAR(255) DEFAULT '', "
            SQL = SQL & " drl_dsungbun VARCHAR(9) NOT NULL, "
            SQL = SQL & " drl_dsungname VARCHAR(255) DEFAULT '', "
            SQL = SQL & " drl_dhtoyak DOUBLE DEFAULT 0, "
            SQL = SQL & " drl_dhaesu INTEGER DEFAULT 0, "
            SQL = SQL & " drl_dchongto INTEGER DEFAULT 0, "
            SQL = SQL & " drl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " drl_indate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " drl_update VARCHAR(20) DEFAULT '', "
            SQL = SQL & " drl_dcdate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " drl_inuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " drl_upuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " drl_dcuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " drl_insign MEDIUMBLOB, "
            SQL = SQL & " drl_upsign MEDIUMBLOB, "
            SQL = SQL & " drl_dcsign MEDIUMBLOB, "
            SQL = SQL & " drl_incert TEXT, "
            SQL = SQL & " drl_upcert TEXT, "
            SQL = SQL & " drl_dccert TEXT, "
            SQL = SQL & " drl_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " drl_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " drl_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " drl_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " drl_etc5 VARCHAR(255) DEFAULT '', "
            ' Composite key: for example, rows (dlauto 5, auto 1) and (dlauto 6, auto 1) are
            ' distinct keys. Only drl_auto is generated; drl_dlauto must be supplied by the
            ' caller.
            SQL = SQL & " PRIMARY KEY ( drl_dlauto, drl_auto ), "
            ' Other engines need drl_auto to lead an index of its own.
            If WSREC.DBEtc <> "4" Then
                SQL = SQL & " INDEX emrdrlindex3 ( drl_auto ), "
            End If
            SQL = SQL & " INDEX emrdrlindex1 ( drl_saup, drl_weibgu, drl_chart, drl_yuhyung, drl_jinchal, drl_ymd, drl_index, drl_seq, drl_ordernumber, drl_yscode, drl_dc ), "
            ' Same index definitions as the upgrade path, so old and new tables match.
            SQL = SQL & " INDEX emrdrlindex2 ( drl_chart, drl_ymd, drl_ordernumber, drl_type, drl_level, drl_dc ) ) "

            ' Aria options are added after the column list closes, and only when the table is
            ' first created.
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Create-or-upgrade for a list keyed by category code, drug code and date, with one upgrade
    ''' step that adds an end-date column.
    ''' </summary>
    Private Sub TalmeroListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String = ""
        Dim myTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If myTable.Rows.Count <> 0 Then
            If FieldExist(myTable, "ml_eymd") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Existing rows receive '99991231'. As an 8-digit string, it sorts after any other
                ' 8-digit yyyymmdd value in string comparisons.
                SQL = SQL & " ADD ml_eymd VARCHAR(8) NOT NULL DEFAULT '99991231' AFTER ml_sungbunname "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

        Else
            ' IF NOT EXISTS makes the statement a no-op if the table exists after all, for example
            ' when the schema read returned no rows for it.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " ml_index VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " ml_ycode VARCHAR(9) NOT NULL, "
            SQL = SQL & " ml_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " ml_name VARCHAR(255) NOT NULL, "
            SQL = SQL & " ml_bunryu VARCHAR(3) NOT NULL, "
            SQL = SQL & " ml_bunryuname VARCHAR(255) NOT NULL, "
            SQL = SQL & " ml_sungbun VARCHAR(9) NOT NULL, "
            SQL = SQL & " ml_sungbunname VARCHAR(255) NOT NULL, "
            SQL = SQL & " ml_eymd VARCHAR(8) NOT NULL DEFAULT '99991231', "
            SQL = SQL & " ml_etc1 VARCHAR(255) NOT NULL, "
            SQL = SQL & " ml_etc2 VARCHAR(255) NOT NULL, "
            SQL = SQL & " ml_etc3 VARCHAR(255) NOT NULL, "
            SQL = SQL & " ml_etc4 VARCHAR(255) NOT NULL, "
            SQL = SQL & " ml_etc5 VARCHAR(255) NOT NULL, "
            ' A row is unique per category, drug code and start date, so the same drug may appear
            ' once under each ml_index value and date.
            SQL = SQL & " PRIMARY KEY ( ml_index, ml_ycode, ml_ymd )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' The table comment documents ml_index category codes 0 through 3. It comes after the
            ' optional engine options, and MySQL accepts table options in either order.
            SQL = SQL & " COMMENT = 'ml_index 0-향정신성 1-수술일자기재수술, 2-완화의료특정항목, 3-치매결과기재약품' "
            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Create-or-upgrade for the login log, with two guarded steps that extend the permission flags
    ''' and then rekey the table.
    ''' </summary>
    Private Sub LogInLogCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String = ""
        Dim myTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If myTable.Rows.Count <> 0 Then
            If FieldExist(myTable, "ll_aselect") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' ll_computerip is NOT NULL with no default, so existing log rows get an empty
                ' string when the column is added.
                SQL = SQL & " ADD ll_computerip VARCHAR(30) NOT NULL AFTER ll_computer, "
                SQL = SQL & " ADD ll_aselect VARCHAR(1) NOT NULL DEFAULT '0' AFTER ll_all, "
                SQL = SQL & " ADD ll_aprint VARCHAR(1) NOT NULL DEFAULT '0' AFTER ll_aupdate, "
                ' Existing flag columns are redefined to NOT NULL with default '0', matching the
                ' CREATE TABLE layout.
                SQL = SQL & " MODIFY ll_all VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL = SQL & " MODIFY ll_ainsert VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL = SQL & " MODIFY ll_adelete VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL = SQL & " MODIFY ll_aupdate VARCHAR(1) NOT NULL DEFAULT '0' "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' Second step, guarded by ll_auto. It chains ll_endDate after ll_program, which
            ' existing tables are expected to have.
            If FieldExist(myTable, "ll_auto") = False Then
                '로그 테이블 키변경
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The old key is dropped, the auto-increment column is added first, and the new
                ' key leads with it, all in one statement. MySQL requires an auto-increment column
                ' to be in a key by the end of the ALTER, and MySQL numbers existing rows when
                ' such a column is added.
                SQL = SQL & " DROP PRIMARY KEY, "
                SQL = SQL & " ADD ll_auto DOUBLE NOT NULL AUTO_INCREMENT  FIRST, "
                SQL = SQL & " ADD ll_endDate VARCHAR(20) DEFAULT '' AFTER ll_program, "
                SQL = SQL & " ADD PRIMARY KEY( ll_auto, ll_date, ll_user) "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

        Else

            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' On fresh tables ll_auto leads the primary key, so each login row gets its own key
            ' even when the same user logs in twice at the same ll_date.
            SQL = SQL & " ll_auto BIGINT NOT NULL AUTO_INCREMENT,  "
            SQL = SQL & " ll_date VARCHAR(20) NOT NULL, "
            SQL = SQL & " ll_user VARCHAR(20) NOT NULL, "
            SQL = SQL & " ll_username VARCHAR(50) NOT NULL, "
            SQL = SQL & " ll_password VARCHAR(50) NOT NULL, "
            SQL = SQL & " ll_computer VARCHAR(100) NOT NULL, "
            SQL = SQL & " ll_computerip VARCHAR(30) NOT NULL, "
            SQL = SQL & " ll_program VARCHAR(255) NOT NULL, "
            SQL = SQL & " ll_endDate VARCHAR(20) DEFAULT '', "
            ' The six single-character flags default to '0', and inserts set them per permission.
            SQL = SQL & " ll_all VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " ll_aselect VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " ll_ainsert VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " ll_adelete VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " ll_aupdate VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " ll_aprint VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " ll_etc1 VARCHAR(255) NOT NULL, "
            SQL = SQL & " ll_etc2 VARCHAR(255) NOT NULL, "
            SQL = SQL & " ll_etc3 VARCHAR(255) NOT NULL, "
            SQL = SQL & " ll_etc4 VARCHAR(255) NOT NULL, "
            SQL = SQL & " ll_etc5 VARCHAR(255) NOT NULL, "
            ' Same key as the upgrade path builds, so upgraded and fresh tables are keyed alike.
            SQL = SQL & " PRIMARY KEY ( ll_auto, ll_date, ll_user )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            SQL = SQL & " COMMENT = '로그인 로그' "
            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Public, unlike the other routines here, so code outside clsConnection can create or upgrade
    ''' this consent table directly.
    ''' </summary>
    Public Sub PIInformationCreate(ByVal myCon As MySqlConnection,
                            ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        Dim myTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If myTable.Rows.Count <> 0 Then
            If FieldExist(myTable, "pi_yoyangkiho") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The primary key is rebuilt to include pi_yoyangkiho. Existing rows get an empty
                ' pi_yoyangkiho, because the column is NOT NULL with no default.
                SQL = SQL & " DROP PRIMARY KEY,"
                SQL = SQL & " ADD pi_yoyangkiho VARCHAR(10) NOT NULL AFTER pi_saup, "
                SQL = SQL & " ADD PRIMARY KEY ( pi_saup, pi_yoyangkiho, pi_jumin ) "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
            If FieldExist(myTable, "pi_chk1") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' No AFTER clause, so these four columns are appended at the end of the table.
                SQL = SQL & " ADD pi_chk1 CHAR(1) DEFAULT '', "
                SQL = SQL & " ADD pi_chk2 CHAR(1) DEFAULT '', "
                SQL = SQL & " ADD pi_form MEDIUMBLOB, "
                SQL = SQL & " ADD pi_xml TEXT "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' The index uses pi_yoyangkiho and pi_chk1, which the two earlier steps add, so this
            ' check must stay after them.
            If IndexExist(myTable, "piindex") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD INDEX piindex ( pi_yoyangkiho, pi_jumin, pi_chk1 ) "
                Call DB_EXECUTE(myCon, SQL, DbName)

            End If

            ' Adding pi_enctype with default 'Y' fills every existing row with 'Y'. pi_jumin is
            ' widened to 48 characters in the same statement.
            If FieldExist(myTable, "pi_enctype") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD pi_enctype VARCHAR(1) DEFAULT 'Y', "
                SQL = SQL & " MODIFY pi_jumin VARCHAR(48) NOT NULL "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " pi_saup VARCHAR(2) NOT NULL, "
            SQL = SQL & " pi_yoyangkiho VARCHAR(10) NOT NULL, "
            SQL = SQL & " pi_jumin VARCHAR(48) NOT NULL, "
            SQL = SQL & " pi_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " pi_suname VARCHAR(50) NOT NULL, "
            SQL = SQL & " pi_relationship VARCHAR(20) NOT NULL, "
            SQL = SQL & " pi_username VARCHAR(50) NOT NULL, "
            SQL = SQL & " pi_indate VARCHAR(20) NOT NULL, "
            SQL = SQL & " pi_sign MEDIUMBLOB, "
            SQL = SQL & " pi_hospital VARCHAR(255) NOT NULL, "
            SQL = SQL & " pi_etc1 VARCHAR(255) NOT NULL, "
            SQL = SQL & " pi_etc2 VARCHAR(255) NOT NULL, "
            SQL = SQL & " pi_etc3 VARCHAR(255) NOT NULL, "
            SQL = SQL & " pi_etc4 VARCHAR(255) NOT NULL, "
            SQL = SQL & " pi_etc5 VARCHAR(255) NOT NULL, "
            SQL = SQL & " pi_chk1 CHAR(1) DEFAULT '', "
            SQL = SQL & " pi_chk2 CHAR(1) DEFAULT '', "
            SQL = SQL & " pi_form MEDIUMBLOB, "
            SQL = SQL & " pi_xml TEXT, "
            SQL = SQL & " pi_enctype VARCHAR(1) DEFAULT 'Y', "
            SQL = SQL & " PRIMARY KEY ( pi_saup, pi_yoyangkiho, pi_jumin ), "
            ' MAX_ROWS is a table option after the column list. The optional engine options and
            ' the comment are appended after it.
            SQL = SQL & " INDEX piindex ( pi_yoyangkiho, pi_jumin, pi_chk1 )) MAX_ROWS=999999999 "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            SQL = SQL & " COMMENT = '개인정보수집동의' "

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the signature table only when it is absent. No upgrade path exists, so a table that
    ''' already exists is left exactly as it is.
    ''' </summary>
    Private Sub EMRSignCreate(ByVal myCon As MySqlConnection,
                            ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String = ""
        Dim myTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If myTable.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' es_auto alone is the primary key. It is generated on insert, so callers supply the
            ' remaining NOT NULL columns.
            SQL = SQL & " es_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            SQL = SQL & " es_date VARCHAR(20) NOT NULL, "      '로그인날짜 2017-07-01 15:00:00
            SQL = SQL & " es_program VARCHAR(30) NOT NULL, "   '프로그램명
            SQL = SQL & " es_user VARCHAR(20) NOT NULL, "      '사용자id
            SQL = SQL & " es_computer VARCHAR(50) NOT NULL, "  '컴퓨터네임
            SQL = SQL & " es_usernmae VARCHAR(50) NOT NULL, "  '사용자이름
            SQL = SQL & " es_sign MEDIUMBLOB, "                '사인
            SQL = SQL & " es_cert TEXT, "                      '전자서명
            SQL = SQL & " es_etc1 VARCHAR(255) NOT NULL, "
            SQL = SQL & " es_etc2 VARCHAR(255) NOT NULL, "
            SQL = SQL & " es_etc3 VARCHAR(255) NOT NULL, "
            SQL = SQL & " es_etc4 VARCHAR(255) NOT NULL, "
            SQL = SQL & " es_etc5 VARCHAR(255) NOT NULL, "
            SQL = SQL & " PRIMARY KEY ( es_auto ), "
            ' Secondary index for lookups by date, then program, user and computer. A query must
            ' constrain es_date to use this index from its leading column.
            SQL = SQL & " INDEX emrsignindex ( es_date, es_program, es_user, es_computer )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' The table comment names the pattern emrsignyyyy. It is appended after any engine
            ' options, and MySQL accepts either order.
            SQL = SQL & " COMMENT = 'EMR사인저장테이블(emrsignyyyy)' "

            Call DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

End Class
