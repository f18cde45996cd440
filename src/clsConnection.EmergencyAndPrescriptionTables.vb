' Creates or upgrades the MySQL-family tables behind several record types, one private routine per
' table layout, each taking an open connection, a database name and a table name. Every routine
' first reads the table's schema through TableSchema_SetDataTable. When that lookup returns no
' rows, it builds one CREATE TABLE statement holding the full current column list and runs it with
' DB_EXECUTE. Otherwise some routines probe for a marker column with FieldExist and add a batch of
' missing columns with ALTER TABLE. The shared setting WSREC.DBEtc decides, for every CREATE here,
' whether Aria engine options are appended.
Imports MySql.Data.MySqlClient
Partial Public Class clsConnection
    ''' <summary>
    ''' Sets up the report table. It either creates it with an auto-increment key or, when it
    ''' already exists, adds only the bre_rtf column if that is absent.
    ''' </summary>
    Private Sub BReportCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sSQL As String = ""
        ' The schema is read once, before any DDL runs, so every later FieldExist check in this
        ' routine sees the table as it was on entry.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        ' An empty schema result is taken to mean the table does not exist yet. Any non-empty
        ' result goes to the upgrade branch instead.
        If dt.Rows.Count = 0 Then
            ' The name is qualified with DbName so the CREATE targets that database directly. IF
            ' NOT EXISTS makes the statement do nothing if a table of that name is already there.
            sSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' The NOT NULL columns up to bre_dup carry no default, so every insert must supply
            ' them. Columns from bre_yscode onward default to an empty string.
            sSQL &= " bre_auto BIGINT NOT NULL AUTO_INCREMENT, "
            sSQL &= " bre_gdauto BIGINT NOT NULL, "
            sSQL &= " bre_jrauto BIGINT NOT NULL, "
            sSQL &= " bre_jyauto BIGINT NOT NULL, "
            sSQL &= " bre_num VARCHAR(10) NOT NULL, "
            sSQL &= " bre_saup VARCHAR(2) NOT NULL, "
            sSQL &= " bre_weibgu VARCHAR(1) NOT NULL, "
            sSQL &= " bre_chart VARCHAR(8) NOT NULL, "
            sSQL &= " bre_yuhyung VARCHAR(2) NOT NULL, "
            sSQL &= " bre_jinchal VARCHAR(2) NOT NULL, "
            sSQL &= " bre_ymd VARCHAR(8) NOT NULL, "
            sSQL &= " bre_gubun VARCHAR(2) NOT NULL, "
            sSQL &= " bre_sebugubun VARCHAR(2) NOT NULL, "
            sSQL &= " bre_dup INTEGER NOT NULL, "
            sSQL &= " bre_yscode VARCHAR(8) DEFAULT '', "
            sSQL &= " bre_myung VARCHAR(60) DEFAULT '', "
            sSQL &= " bre_suname VARCHAR(50) DEFAULT '', "
            sSQL &= " bre_jumin VARCHAR(48) DEFAULT '', "
            sSQL &= " bre_tel VARCHAR(20) DEFAULT '', "
            sSQL &= " bre_post VARCHAR(6) DEFAULT '', "
            sSQL &= " bre_juso VARCHAR(100) DEFAULT '', "
            sSQL &= " bre_result TEXT, "
            sSQL &= " bre_balhangymd VARCHAR(8) DEFAULT '', "
            sSQL &= " bre_pandokjinchal VARCHAR(2) DEFAULT '', "
            sSQL &= " bre_meonheo VARCHAR(10) DEFAULT '', "
            sSQL &= " bre_docname VARCHAR(10) DEFAULT '', "
            sSQL &= " bre_username VARCHAR(20) DEFAULT '', "
            sSQL &= " bre_etc1 VARCHAR(255) DEFAULT '', "
            sSQL &= " bre_etc2 VARCHAR(255) DEFAULT '', "
            sSQL &= " bre_etc3 VARCHAR(255) DEFAULT '', "
            sSQL &= " bre_etc4 VARCHAR(255) DEFAULT '', "
            sSQL &= " bre_etc5 VARCHAR(255) DEFAULT '', "
            ' NOT NULL with a default of '0' means a row inserted without this column stores '0',
            ' not an empty string.
            sSQL &= " bre_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            sSQL &= " bre_indate VARCHAR(20) DEFAULT '', "
            sSQL &= " bre_opdate VARCHAR(20) DEFAULT '', "
            sSQL &= " bre_opuser VARCHAR(20) DEFAULT '', "
            ' These columns hold a binary MEDIUMBLOB and TEXT values, and they have no default.
            ' They stay NULL unless written.
            sSQL &= " bre_opsign MEDIUMBLOB, "
            sSQL &= " bre_opcert TEXT, "
            sSQL &= " bre_rtf TEXT, "
            ' The surrogate key bre_auto is generated by the server. Nothing in this schema stops
            ' two rows from sharing the same business columns.
            sSQL &= " PRIMARY KEY( bre_auto ), "
            ' This composite index serves lookups that filter on bre_gdauto, or on its leading
            ' columns in this order. A filter on bre_jyauto alone cannot use it as a prefix.
            sSQL &= " INDEX emrbreindex ( bre_gdauto, bre_jrauto, bre_jyauto ), "
            ' The second index lists ten columns in a fixed order. A query benefits only when it
            ' constrains a leading run of them, starting with bre_saup. The two closing
            ' parentheses end both the index list and the column list.
            sSQL &= " INDEX emrbreindex1 ( bre_saup, bre_weibgu, bre_chart, bre_yuhyung, bre_jinchal, bre_ymd, bre_gubun, bre_sebugubun, bre_dup, bre_dc )) "
            ' The engine clause is added after the closing parenthesis, so the statement ends in
            ' table options. For any other DBEtc value no engine is named and the server default
            ' applies.
            If WSREC.DBEtc = "4" Then sSQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, sSQL, DbName)
        Else
            ' An existing table that already has bre_rtf gets no statement at all. In that case
            ' the whole routine runs only the schema read.
            If FieldExist(dt, "bre_rtf") = False Then
                sSQL = " ALTER TABLE " & tbName & " "
                sSQL &= " ADD bre_rtf TEXT "
                Call DB_EXECUTE(myCon, sSQL, DbName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets up the table of dated status rows. It creates the full layout or brings an older table
    ''' up to date through three ALTER batches, each guarded by its own marker column and run in a
    ''' fixed order.
    ''' </summary>
    Private Sub EMCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sSQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        ' The upgrade branch below depends on dt being the pre-upgrade schema. Re-reading it
        ' between ALTERs would change which batches fire.
        If dt.Rows.Count = 0 Then
            sSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' One row per em_ymd and em_time pair, enforced by the composite primary key at the
            ' end. A second insert with the same pair is rejected by the server.
            sSQL &= " em_ymd VARCHAR(8) NOT NULL, "
            sSQL &= " em_time VARCHAR(6) NOT NULL, "
            sSQL &= " em_id VARCHAR(8) DEFAULT '', "
            ' Most status columns come in pairs, a base column and a _b twin of the same width.
            ' The upgrade batches below add these twins next to their base column.
            sSQL &= " em_embs VARCHAR(3) DEFAULT '', "
            sSQL &= " em_embs_b VARCHAR(3) DEFAULT '', "
            sSQL &= " em_emsoabs CHAR(3) DEFAULT '', "
            sSQL &= " em_emsoabs_b CHAR(3) DEFAULT '', "
            sSQL &= " em_emumapbs CHAR(3) DEFAULT '', "
            sSQL &= " em_emumapbs_b CHAR(3) DEFAULT '', "
            sSQL &= " em_emilbanbs  CHAR(3) DEFAULT '', "
            sSQL &= " em_emilbanbs_b  CHAR(3) DEFAULT '', "
            sSQL &= " em_opbs VARCHAR(3) DEFAULT '', "
            sSQL &= " em_opbs_b VARCHAR(3) DEFAULT '', "
            sSQL &= " em_tronlybs  CHAR(3) DEFAULT '', "
            sSQL &= " em_tronlybs_b  CHAR(3) DEFAULT '', "
            sSQL &= " em_tronlyop  CHAR(3) DEFAULT '',  "
            sSQL &= " em_tronlyop_b  CHAR(3) DEFAULT '',  "
            sSQL &= " em_psybs  CHAR(3) DEFAULT '', "
            sSQL &= " em_psybs_b  CHAR(3) DEFAULT '', "
            sSQL &= " em_umapbs  CHAR(3) DEFAULT '', "
            sSQL &= " em_umapbs_b  CHAR(3) DEFAULT '', "
            sSQL &= " em_bunman  CHAR(3) DEFAULT '', "
            sSQL &= " em_bunman_b  CHAR(3) DEFAULT '', "
            sSQL &= " em_sinicu VARCHAR(3) DEFAULT '',"
            sSQL &= " em_sinicu_b VARCHAR(3) DEFAULT '',"
            sSQL &= " em_soaicu VARCHAR(3) DEFAULT '', "
            sSQL &= " em_soaicu_b VARCHAR(3) DEFAULT '', "
            sSQL &= " em_soaonlyicu  CHAR(3) DEFAULT '',  "
            sSQL &= " em_soaonlyicu_b  CHAR(3) DEFAULT '',  "
            sSQL &= " em_babyicu VARCHAR(3) DEFAULT '', "
            sSQL &= " em_babyicu_b VARCHAR(3) DEFAULT '', "
            sSQL &= " em_hyicu VARCHAR(3) DEFAULT '', "
            sSQL &= " em_hyicu_b VARCHAR(3) DEFAULT '', "
            sSQL &= " em_ilbanicu VARCHAR(3) DEFAULT '', "
            sSQL &= " em_ilbanicu_b VARCHAR(3) DEFAULT '', "
            sSQL &= " em_medicu VARCHAR(3) DEFAULT '', "
            sSQL &= " em_medicu_b VARCHAR(3) DEFAULT '', "
            sSQL &= " em_gsicu VARCHAR(3) DEFAULT '', "
            sSQL &= " em_gsicu_b VARCHAR(3) DEFAULT '', "
            sSQL &= " em_nsicu VARCHAR(3) DEFAULT '', "
            sSQL &= " em_nsicu_b VARCHAR(3) DEFAULT '', "
            sSQL &= " em_icu1 VARCHAR(3) DEFAULT '', "
            sSQL &= " em_icu1_b VARCHAR(3) DEFAULT '', "
            sSQL &= " em_icu2 VARCHAR(3) DEFAULT '', "
            sSQL &= " em_icu2_b VARCHAR(3) DEFAULT '', "
            sSQL &= " em_icu3 VARCHAR(3) DEFAULT '', "
            sSQL &= " em_icu3_b VARCHAR(3) DEFAULT '', "
            sSQL &= " em_icu4 VARCHAR(3) DEFAULT '',  "
            sSQL &= " em_icu4_b VARCHAR(3) DEFAULT '',  "
            sSQL &= " em_icu5  CHAR(3) DEFAULT '', "
            sSQL &= " em_icu5_b  CHAR(3) DEFAULT '', "
            sSQL &= " em_name VARCHAR(50) DEFAULT '', "
            sSQL &= " em_ct VARCHAR(1) DEFAULT '', "
            sSQL &= " em_ct_b VARCHAR(1) DEFAULT '', "
            sSQL &= " em_mri VARCHAR(1) DEFAULT '', "
            sSQL &= " em_mri_b VARCHAR(1) DEFAULT '', "
            sSQL &= " em_angio VARCHAR(1) DEFAULT '', "
            sSQL &= " em_angio_b VARCHAR(1) DEFAULT '', "
            sSQL &= " em_hohup VARCHAR(1) DEFAULT '', "
            sSQL &= " em_hohup_b VARCHAR(1) DEFAULT '', "
            sSQL &= " em_hohupsoa  CHAR(3) DEFAULT '', "
            sSQL &= " em_hohupsoa_b  CHAR(3) DEFAULT '', "
            sSQL &= " em_incubator  CHAR(3) DEFAULT '', "
            sSQL &= " em_incubator_b  CHAR(3) DEFAULT '', "
            sSQL &= " em_crrt  CHAR(3) DEFAULT '', "
            sSQL &= " em_crrt_b  CHAR(3) DEFAULT '', "
            sSQL &= " em_ecmo  CHAR(3) DEFAULT '', "
            sSQL &= " em_ecmo_b  CHAR(3) DEFAULT '', "
            sSQL &= " em_hospinfo17 CHAR(3) DEFAULT '', "
            sSQL &= " em_hospinfo17_b CHAR(3) DEFAULT '', "
            sSQL &= " em_hospinfo18 CHAR(3) DEFAULT '', "
            sSQL &= " em_hospinfo18_b CHAR(3) DEFAULT '', "
            sSQL &= " em_hospinfo19 CHAR(3) DEFAULT '', "
            sSQL &= " em_hospinfo19_b CHAR(3) DEFAULT '', "
            sSQL &= " em_hospinfo20 CHAR(3) DEFAULT '', "
            sSQL &= " em_hospinfo20_b CHAR(3) DEFAULT '', "
            sSQL &= " em_bs VARCHAR(10) DEFAULT '', "
            sSQL &= " em_bs_b VARCHAR(10) DEFAULT '', "
            sSQL &= " em_soaonlybs  CHAR(3) DEFAULT '', "
            sSQL &= " em_soaonlybs_b  CHAR(3) DEFAULT '', "
            sSQL &= " em_etc1 VARCHAR(255) DEFAULT '', "
            sSQL &= " em_etc2 VARCHAR(255) DEFAULT '', "
            sSQL &= " em_etc3 VARCHAR(255) DEFAULT '', "
            ' The key covers only the two leading NOT NULL columns. Every other column may be
            ' empty and is defaulted to '' when omitted.
            sSQL &= " PRIMARY KEY ( em_ymd, em_time )) "
            If WSREC.DBEtc = "4" Then sSQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, sSQL, DbName)
        Else
            ' This batch must run before the em_emsoabs batch. That batch places em_soaonlyicu
            ' AFTER em_soaicu, which exists only once this step has added it.
            If FieldExist(dt, "em_soaicu") = False Then
                sSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' AFTER em_sinicu keeps the new column next to its neighbour in the column order.
                ' The column's values are unaffected by where it is placed.
                sSQL &= " ADD em_soaicu VARCHAR(3) DEFAULT '' AFTER em_sinicu "
                DB_EXECUTE(myCon, sSQL, DbName)
            End If

            ' The whole batch is keyed on em_emsoabs alone. A table that has that column is
            ' assumed to have every column in the batch, and one lacking it is assumed to lack all
            ' of them. A single ALTER that names an already-present column fails as a whole.
            If FieldExist(dt, "em_emsoabs") = False Then
                sSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Several AFTER clauses in this statement name columns added earlier in the same
                ' statement, such as em_emumapbs AFTER em_emsoabs. The ADD clauses therefore must
                ' keep this order.
                sSQL &= " ADD em_emsoabs  CHAR(3) DEFAULT '' AFTER em_embs, "
                sSQL &= " ADD em_emumapbs  CHAR(3) DEFAULT '' AFTER em_emsoabs, "
                sSQL &= " ADD em_emilbanbs  CHAR(3) DEFAULT '' AFTER em_emumapbs, "
                sSQL &= " ADD em_medicu  CHAR(3) DEFAULT '' AFTER em_ilbanicu, "
                sSQL &= " ADD em_gsicu  CHAR(3) DEFAULT '' AFTER em_medicu, "
                sSQL &= " ADD em_nsicu  CHAR(3) DEFAULT '' AFTER em_gsicu, "
                sSQL &= " ADD em_soaonlyicu  CHAR(3) DEFAULT '' AFTER em_soaicu, "
                sSQL &= " ADD em_icu1  CHAR(3) DEFAULT '' AFTER em_nsicu, "
                sSQL &= " ADD em_icu2  CHAR(3) DEFAULT '' AFTER em_icu1, "
                sSQL &= " ADD em_icu3  CHAR(3) DEFAULT '' AFTER em_icu2, "
                sSQL &= " ADD em_icu4  CHAR(3) DEFAULT '' AFTER em_icu3, "
                sSQL &= " ADD em_icu5  CHAR(3) DEFAULT '' AFTER em_icu4, "
                sSQL &= " ADD em_eronlybs  CHAR(3) DEFAULT '' AFTER em_emilbanbs, "
                sSQL &= " ADD em_soaonlybs  CHAR(3) DEFAULT '' AFTER em_bs, "
                sSQL &= " ADD em_tronlybs  CHAR(3) DEFAULT '' AFTER em_opbs, "
                sSQL &= " ADD em_tronlyop  CHAR(3) DEFAULT '' AFTER em_tronlybs, "
                sSQL &= " ADD em_psybs  CHAR(3) DEFAULT '' AFTER em_tronlyop, "
                sSQL &= " ADD em_umapbs  CHAR(3) DEFAULT '' AFTER em_psybs, "
                sSQL &= " ADD em_bunman  CHAR(3) DEFAULT '' AFTER em_umapbs, "
                sSQL &= " ADD em_hohupsoa  CHAR(3) DEFAULT '' AFTER em_hohup, "
                sSQL &= " ADD em_incubator  CHAR(3) DEFAULT '' AFTER em_hohupsoa, "
                sSQL &= " ADD em_crrt  CHAR(3) DEFAULT '' AFTER em_incubator, "
                sSQL &= " ADD em_ecmo  CHAR(3) DEFAULT '' AFTER em_crrt, "
                sSQL &= " ADD em_hospinfo17 CHAR(3) DEFAULT '' AFTER em_ecmo, "
                sSQL &= " ADD em_hospinfo18  CHAR(3) DEFAULT '' AFTER em_hospinfo17, "
                sSQL &= " ADD em_hospinfo19  CHAR(3) DEFAULT '' AFTER em_hospinfo18,  "

                ' The _b twins are placed after their base columns, some of which were added only
                ' a few clauses above. That is why this group follows the base-column group.
                sSQL &= " ADD em_embs_b VARCHAR(3) DEFAULT '' AFTER em_embs, "
                sSQL &= " ADD em_emsoabs_b CHAR(3) DEFAULT '' AFTER em_emsoabs, "
                sSQL &= " ADD em_emumapbs_b CHAR(3) DEFAULT '' AFTER em_emumapbs, "
                sSQL &= " ADD em_emilbanbs_b  CHAR(3) DEFAULT '' AFTER em_emilbanbs, "
                sSQL &= " ADD em_opbs_b VARCHAR(3) DEFAULT '' AFTER em_opbs, "
                sSQL &= " ADD em_tronlybs_b  CHAR(3) DEFAULT '' AFTER em_tronlybs, "
                sSQL &= " ADD em_tronlyop_b  CHAR(3) DEFAULT '' AFTER em_tronlyop,  "
                sSQL &= " ADD em_psybs_b  CHAR(3) DEFAULT '' AFTER em_psybs, "
                sSQL &= " ADD em_umapbs_b  CHAR(3) DEFAULT '' AFTER em_umapbs, "
                sSQL &= " ADD em_bunman_b  CHAR(3) DEFAULT '' AFTER em_bunman, "
                sSQL &= " ADD em_sinicu_b VARCHAR(3) DEFAULT '' AFTER em_sinicu, "
                sSQL &= " ADD em_soaicu_b VARCHAR(3) DEFAULT '' AFTER em_soaicu, "
                sSQL &= " ADD em_soaonlyicu_b  CHAR(3) DEFAULT '' AFTER em_soaonlyicu,  "
                sSQL &= " ADD em_babyicu_b VARCHAR(3) DEFAULT '' AFTER em_babyicu, "
                sSQL &= " ADD em_hyicu_b VARCHAR(3) DEFAULT '' AFTER em_hyicu, "
                sSQL &= " ADD em_ilbanicu_b VARCHAR(3) DEFAULT '' AFTER em_ilbanicu, "
                sSQL &= " ADD em_medicu_b VARCHAR(3) DEFAULT '' AFTER em_medicu, "
                sSQL &= " ADD em_gsicu_b VARCHAR(3) DEFAULT '' AFTER em_gsicu, "
                sSQL &= " ADD em_nsicu_b VARCHAR(3) DEFAULT '' AFTER em_nsicu, "
                sSQL &= " ADD em_icu1_b VARCHAR(3) DEFAULT '' AFTER em_icu1, "
                sSQL &= " ADD em_icu2_b VARCHAR(3) DEFAULT '' AFTER em_icu2, "
                sSQL &= " ADD em_icu3_b VARCHAR(3) DEFAULT '' AFTER em_icu3, "
                sSQL &= " ADD em_icu4_b VARCHAR(3) DEFAULT '' AFTER  em_icu4,  "
                sSQL &= " ADD em_icu5_b  CHAR(3) DEFAULT '' AFTER em_icu5, "
                sSQL &= " ADD em_ct_b VARCHAR(1) DEFAULT '' AFTER em_ct, "
                sSQL &= " ADD em_mri_b VARCHAR(1) DEFAULT '' AFTER em_mri, "
                sSQL &= " ADD em_angio_b VARCHAR(1) DEFAULT '' AFTER em_angio, "
                sSQL &= " ADD em_hohup_b VARCHAR(1) DEFAULT '' AFTER em_hohup, "
                sSQL &= " ADD em_hohupsoa_b  CHAR(3) DEFAULT '' AFTER em_hohupsoa, "
                sSQL &= " ADD em_incubator_b  CHAR(3) DEFAULT '' AFTER em_incubator, "
                sSQL &= " ADD em_crrt_b  CHAR(3) DEFAULT '' AFTER em_crrt, "
                sSQL &= " ADD em_ecmo_b  CHAR(3) DEFAULT '' AFTER em_ecmo, "
                sSQL &= " ADD em_hospinfo17_b CHAR(3) DEFAULT '' AFTER em_hospinfo17, "
                sSQL &= " ADD em_hospinfo18_b CHAR(3) DEFAULT '' AFTER em_hospinfo18, "
                sSQL &= " ADD em_hospinfo19_b CHAR(3) DEFAULT '' AFTER em_hospinfo19, "
                sSQL &= " ADD em_bs_b VARCHAR(10) DEFAULT '' AFTER em_bs, "
                ' The last clause has no trailing comma. A comma here would leave the ALTER
                ' statement ending in a dangling separator.
                sSQL &= " ADD em_soaonlybs_b  CHAR(3) DEFAULT '' AFTER em_soaonlybs "

                ' All the column additions above go to the server as one ALTER statement through a
                ' single DB_EXECUTE call.
                Call DB_EXECUTE(myCon, sSQL, DbName)
            End If

            ' Runs after the previous batch because its AFTER clauses name em_hospinfo19_b, which
            ' that batch adds to older tables.
            If FieldExist(dt, "em_hospinfo20") = False Then
                sSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Both ADD clauses anchor on em_hospinfo19_b. With the clauses applied in order,
                ' each new column is placed directly after that anchor as it comes up.
                sSQL &= " ADD em_hospinfo20 VARCHAR(3) DEFAULT '' AFTER em_hospinfo19_b, "
                sSQL &= " ADD em_hospinfo20_b VARCHAR(3) DEFAULT '' AFTER em_hospinfo19_b "
                Call DB_EXECUTE(myCon, sSQL, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the table of in and out entries when it is absent. An existing table is left
    ''' unchanged, since there is no upgrade branch.
    ''' </summary>
    Private Sub EMBSCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sSQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            sSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSQL &= " embs_inymd VARCHAR(8) NOT NULL, "
            sSQL &= " embs_intime VARCHAR(6) NOT NULL, "
            sSQL &= " embs_inout VARCHAR(1) DEFAULT '', "
            sSQL &= " embs_chart VARCHAR(8) DEFAULT '', "
            sSQL &= " embs_outymd VARCHAR(8) DEFAULT '', "
            sSQL &= " embs_outtime VARCHAR(6) DEFAULT '', "
            sSQL &= " embs_bed VARCHAR(3) DEFAULT '', "
            sSQL &= " embs_name VARCHAR(50) DEFAULT '', "
            sSQL &= " embs_age VARCHAR(3) DEFAULT '', "
            sSQL &= " embs_sex VARCHAR(3) DEFAULT '', "
            sSQL &= " embs_jumin VARCHAR(48) DEFAULT '', "
            sSQL &= " embs_remark VARCHAR(255) DEFAULT '', "
            sSQL &= " embs_etc1 VARCHAR(255) DEFAULT '', "
            sSQL &= " embs_etc2 VARCHAR(255) DEFAULT '', "
            sSQL &= " embs_etc3 VARCHAR(255) DEFAULT '', "
            sSQL &= " embs_user VARCHAR(10) DEFAULT '', "
            ' The key is the pair of in-date and in-time. Two entries recorded with the same pair
            ' cannot both be stored.
            sSQL &= " PRIMARY KEY ( embs_inymd, embs_intime )) "
            If WSREC.DBEtc = "4" Then sSQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, sSQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the settings-style table when it is absent and never alters an existing one.
    ''' </summary>
    Private Sub EMSaupCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sSQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            sSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' emsaup_ftpjuso has no NOT NULL and no default, so it stays NULL when omitted. The
            ' other optional columns default to ''.
            sSQL &= " emsaup_ftpjuso VARCHAR(30), "
            sSQL &= " emsaup_username VARCHAR(20) NOT NULL, "
            sSQL &= " emsaup_password VARCHAR(20) DEFAULT '', "
            sSQL &= " emsaup_time VARCHAR(2) DEFAULT '', "
            sSQL &= " emsaup_an VARCHAR(1) DEFAULT '', "
            sSQL &= " emsaup_ct VARCHAR(1) DEFAULT '', "
            sSQL &= " emsaup_mri VARCHAR(1) DEFAULT '', "
            sSQL &= " emsaup_angio VARCHAR(20) DEFAULT '', "
            sSQL &= " emsaup_hohup VARCHAR(1) DEFAULT '', "
            sSQL &= " emsaup_etc1 VARCHAR(100) DEFAULT '', "
            sSQL &= " emsaup_etc2 VARCHAR(100) DEFAULT '', "
            sSQL &= " emsaup_etc3 VARCHAR(100) DEFAULT '', "
            sSQL &= " emsaup_etc4 VARCHAR(100) DEFAULT '', "
            sSQL &= " emsaup_etc5 VARCHAR(100) DEFAULT '', "
            ' No primary key or index is declared. Nothing in the schema stops duplicate rows, and
            ' lookups scan the whole table.
            sSQL &= " emsaup_etc6 VARCHAR(100) DEFAULT '' ) "
            If WSREC.DBEtc = "4" Then sSQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            Call DB_EXECUTE(myCon, sSQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the line-item table when it is absent. An existing table is left as is.
    ''' </summary>
    Private Sub SYSCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sSQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            sSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSQL &= " sys_saup VARCHAR(2) NOT NULL, "
            sSQL &= " sys_weibgu VARCHAR(1) NOT NULL, "
            sSQL &= " sys_jinchal VARCHAR(2) NOT NULL, "
            sSQL &= " sys_ymd VARCHAR(8) NOT NULL, "
            sSQL &= " sys_chart VARCHAR(8) NOT NULL, "
            sSQL &= " sys_yuhyung VARCHAR(2) NOT NULL, "
            sSQL &= " sys_yscode VARCHAR(8) NOT NULL, "
            ' sys_dup is part of the key. It lets two rows that agree on the other seven key
            ' columns coexist, as long as their sys_dup values differ.
            sSQL &= " sys_dup INTEGER NOT NULL, "
            sSQL &= " sys_myung VARCHAR(60) DEFAULT '', "
            sSQL &= " sys_gmcode VARCHAR(1) DEFAULT '', "
            ' The numeric columns are DOUBLE with a default of 0. An insert that omits them stores
            ' 0, not NULL.
            sSQL &= " sys_ilto DOUBLE DEFAULT 0, "
            sSQL &= " sys_chongto DOUBLE DEFAULT 0, "
            sSQL &= " sys_hcode VARCHAR(2) DEFAULT '', "
            sSQL &= " sys_yongbup VARCHAR(100) DEFAULT '', "
            sSQL &= " sys_chamgo VARCHAR(255) DEFAULT '', "
            sSQL &= " sys_etc1 VARCHAR(100) DEFAULT '', "
            sSQL &= " sys_etc2 VARCHAR(100) DEFAULT '', "
            sSQL &= " sys_etc3 VARCHAR(100) DEFAULT '', "
            ' The eight-column key means an insert repeating all eight values is rejected.
            ' Changing only sys_dup, for example from 1 to 2, makes it a distinct row.
            sSQL &= " PRIMARY KEY ( sys_saup, sys_weibgu, sys_jinchal, sys_ymd, sys_chart, sys_yuhyung, sys_yscode, sys_dup )) "
            If WSREC.DBEtc = "4" Then sSQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            Call DB_EXECUTE(myCon, sSQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the line-item table that carries a rech_prn column. On an existing table it adds the
    ''' rech_etc4 to rech_etc8 columns when rech_etc4 is missing.
    ''' </summary>
    Private Sub RECHCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sSQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            sSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSQL &= " rech_saup VARCHAR(2) NOT NULL, "
            sSQL &= " rech_weibgu VARCHAR(1) NOT NULL, "
            sSQL &= " rech_jinchal VARCHAR(2) NOT NULL, "
            sSQL &= " rech_ymd VARCHAR(8) NOT NULL, "
            sSQL &= " rech_chart VARCHAR(8) NOT NULL, "
            sSQL &= " rech_yuhyung VARCHAR(2) NOT NULL, "
            ' rech_prn is NOT NULL but is not part of the primary key. Two rows that differ only
            ' in rech_prn still collide on the key.
            sSQL &= " rech_prn VARCHAR(1) NOT NULL,  "
            sSQL &= " rech_yscode VARCHAR(8) NOT NULL, "
            sSQL &= " rech_dup INTEGER NOT NULL, "
            sSQL &= " rech_bscode VARCHAR(9) DEFAULT '', "
            sSQL &= " rech_myung VARCHAR(60) DEFAULT '', "
            sSQL &= " rech_chk VARCHAR(1) DEFAULT '', "
            sSQL &= " rech_ilto DOUBLE DEFAULT 0, "
            sSQL &= " rech_chongto DOUBLE DEFAULT 0, "
            sSQL &= " rech_hcode VARCHAR(2) DEFAULT '', "
            sSQL &= " rech_yongbup VARCHAR(100) DEFAULT '', "
            sSQL &= " rech_chamgo VARCHAR(255) DEFAULT '', "
            sSQL &= " rech_etc1 VARCHAR(100) DEFAULT '', "
            sSQL &= " rech_etc2 VARCHAR(100) DEFAULT '', "
            sSQL &= " rech_etc3 VARCHAR(100) DEFAULT '', "
            sSQL &= " rech_etc4 VARCHAR(255) DEFAULT '', "
            sSQL &= " rech_etc5 VARCHAR(255) DEFAULT '', "
            sSQL &= " rech_etc6 VARCHAR(255) DEFAULT '', "
            sSQL &= " rech_etc7 VARCHAR(255) DEFAULT '', "
            sSQL &= " rech_etc8 VARCHAR(255) DEFAULT '', "
            ' This key has the same eight-column shape as the sys_ key, with rech_dup separating
            ' otherwise identical rows.
            sSQL &= " PRIMARY KEY ( rech_saup, rech_weibgu, rech_jinchal, rech_ymd, rech_chart, rech_yuhyung, rech_yscode, rech_dup )) "
            If WSREC.DBEtc = "4" Then sSQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            Call DB_EXECUTE(myCon, sSQL, DbName)
        Else

            ' rech_etc4 stands for all five added columns. A table that has it gets no ALTER, and
            ' one lacking it receives all five in a single statement.
            If FieldExist(dt, "rech_etc4") = False Then
                ' The table name is followed directly by the next fragment, so that fragment's
                ' leading space is what separates the name from ADD.
                sSQL = " ALTER TABLE " & tbName
                sSQL &= " ADD COLUMN rech_etc4 VARCHAR(255) DEFAULT '', "
                sSQL &= " ADD COLUMN rech_etc5 VARCHAR(255) DEFAULT '', "
                sSQL &= " ADD COLUMN rech_etc6 VARCHAR(255) DEFAULT '', "
                sSQL &= " ADD COLUMN rech_etc7 VARCHAR(255) DEFAULT '', "
                ' Each new column defaults to '', so existing rows read back an empty string in
                ' these columns after the ALTER.
                sSQL &= " ADD COLUMN rech_etc8 VARCHAR(255) DEFAULT '' "
                Call DB_EXECUTE(myCon, sSQL, DbName)
            End If
        End If

    End Sub


End Class
