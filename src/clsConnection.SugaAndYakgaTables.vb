' Creates or upgrades one table each, with the database and table names given by the caller. Each
' routine loads a schema DataTable with TableSchema_SetDataTable and branches on whether it has
' any rows. When it has none, the routine sends a full CREATE TABLE through DB_EXECUTE. Otherwise
' some routines send ALTER TABLE statements, each guarded by FieldExist or FieldTypeExist, and the
' others stop there. The only shared state read is WSREC.DBEtc; the value "4" adds Aria engine
' options to every CREATE.
Partial Public Class clsConnection
#Region "SugaCreate(Conment)"
    ''' <summary>
    ''' When the table has rows in its schema, two separate upgrades can run in order: first the
    ''' su_jumsu type change, then the batch that adds the hcode-to-spcode columns.
    ''' </summary>
    Private Sub SugaCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""
        ' The snapshot is read once, before any statement runs. The later checks in this method
        ' therefore see the schema as it was on entry, not as changed by an earlier ALTER in the
        ' same call.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' Zero rows is taken to mean the table is absent, so the full current layout is created. A
        ' table that exists but yields no schema rows would fall into this branch too, and IF NOT
        ' EXISTS then turns the CREATE into a no-op.
        If dt.Rows.Count = 0 Then
            ' The name is qualified as DbName.tbName, so the CREATE targets DbName whatever
            ' database the connection currently has selected.
            SQL = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
            SQL = SQL & " su_code VARCHAR(8) NOT NULL, "
            SQL = SQL & " su_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " su_bunryu VARCHAR(100) DEFAULT '', "
            SQL = SQL & " su_kormyung VARCHAR(255) DEFAULT '', "
            SQL = SQL & " su_engmyung VARCHAR(255) DEFAULT '', "
            SQL = SQL & " su_gasan VARCHAR(1) DEFAULT '', "
            SQL = SQL & " su_susul VARCHAR(1) DEFAULT '', "
            SQL = SQL & " su_ldanga DOUBLE DEFAULT 0, "
            SQL = SQL & " su_danga DOUBLE DEFAULT 0, "
            SQL = SQL & " su_jumsu DOUBLE DEFAULT 0, "
            SQL = SQL & " su_sanmyung VARCHAR(255) DEFAULT '', "
            SQL = SQL & " su_jang VARCHAR(50) DEFAULT '', "
            SQL = SQL & " su_gu VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " su_jungji VARCHAR(8) DEFAULT '', "
            ' From su_hcode onward the columns are NOT NULL with no DEFAULT, so any INSERT into
            ' this table must supply every one of them.
            SQL = SQL & " su_hcode VARCHAR(2) NOT NULL, "
            SQL = SQL & " su_mcode VARCHAR(2) NOT NULL, "
            SQL = SQL & " su_multiple VARCHAR(1) NOT NULL, "
            SQL = SQL & " su_gonghyu VARCHAR(1) NOT NULL, "
            SQL = SQL & " su_simya VARCHAR(1) NOT NULL, "
            SQL = SQL & " su_nai VARCHAR(1) NOT NULL, "
            SQL = SQL & " su_noin VARCHAR(1) NOT NULL, "
            SQL = SQL & " su_ilban VARCHAR(1) NOT NULL, "
            SQL = SQL & " su_hyungbu VARCHAR(1) NOT NULL, "
            SQL = SQL & " su_sunghyung VARCHAR(1) NOT NULL, "
            SQL = SQL & " su_neuro VARCHAR(1) NOT NULL, "
            SQL = SQL & " su_ldrg VARCHAR(1) NOT NULL, "
            SQL = SQL & " su_wdrg VARCHAR(1) NOT NULL, "
            SQL = SQL & " su_er VARCHAR(1) NOT NULL, "
            SQL = SQL & " su_drg VARCHAR(1) NOT NULL, "
            SQL = SQL & " su_notjabo VARCHAR(1) NOT NULL, "
            SQL = SQL & " su_quality VARCHAR(1) NOT NULL, "
            SQL = SQL & " su_xray VARCHAR(1) NOT NULL, "
            SQL = SQL & " su_spcode VARCHAR(4) NOT NULL, "
            ' The primary key is the pair (su_code, su_ymd), so one code may hold one row per
            ' su_ymd value. For example, code A with ymd values 20200101 and 20210101 gives two
            ' distinct rows.
            SQL = SQL & " PRIMARY KEY ( su_code, su_ymd)) "
            ' This suffix comes after the closing parenthesis and is appended only when DBEtc is
            ' exactly "4". Any other value leaves the server's default engine in place.
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)
        Else
            ' If FieldTypeExist reports that su_jumsu is not DOUBLE, it is redefined as DOUBLE
            ' DEFAULT 0. MODIFY keeps the column's position and converts existing values in place.
            If FieldTypeExist(dt, "su_jumsu", "DOUBLE") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " MODIFY su_jumsu DOUBLE DEFAULT 0 "

                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' Only su_hcode is tested, and it stands for the whole batch of 19 columns added
            ' below. If some of those columns already existed without su_hcode, the single ALTER
            ' would hit a duplicate column name and add none of them.
            If FieldExist(dt, "su_hcode") = False Then
                ' This ALTER uses the bare table name, so it resolves against the connection's
                ' current database rather than DbName. The earlier MODIFY, by contrast, qualifies
                ' the name.
                SQL = " ALTER TABLE " & tbName & " "
                ' The ADD clauses carry no AFTER, so they append at the end in this order. That
                ' matches the order of the same columns in the CREATE above, so upgraded and new
                ' tables end up with the same layout.
                SQL = SQL & " ADD su_hcode VARCHAR(2) NOT NULL, "
                SQL = SQL & " ADD su_mcode VARCHAR(2) NOT NULL, "
                SQL = SQL & " ADD su_multiple VARCHAR(1) NOT NULL, "
                SQL = SQL & " ADD su_gonghyu VARCHAR(1) NOT NULL, "
                SQL = SQL & " ADD su_simya VARCHAR(1) NOT NULL, "
                SQL = SQL & " ADD su_nai VARCHAR(1) NOT NULL, "
                SQL = SQL & " ADD su_noin VARCHAR(1) NOT NULL, "
                SQL = SQL & " ADD su_ilban VARCHAR(1) NOT NULL, "
                SQL = SQL & " ADD su_hyungbu VARCHAR(1) NOT NULL, "
                SQL = SQL & " ADD su_sunghyung VARCHAR(1) NOT NULL, "
                SQL = SQL & " ADD su_neuro VARCHAR(1) NOT NULL, "
                SQL = SQL & " ADD su_ldrg VARCHAR(1) NOT NULL, "
                SQL = SQL & " ADD su_wdrg VARCHAR(1) NOT NULL, "
                SQL = SQL & " ADD su_er VARCHAR(1) NOT NULL, "
                SQL = SQL & " ADD su_drg VARCHAR(1) NOT NULL, "
                SQL = SQL & " ADD su_notjabo VARCHAR(1) NOT NULL, "
                SQL = SQL & " ADD su_quality VARCHAR(1) NOT NULL, "
                SQL = SQL & " ADD su_xray VARCHAR(1) NOT NULL, "
                SQL = SQL & " ADD su_spcode VARCHAR(4) NOT NULL "

                DB_EXECUTE(myCon, SQL, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the table only when it is absent; an existing table is never altered.
    ''' </summary>
    Private Sub PGsCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " pgs_left VARCHAR(3) NOT NULL, "
            SQL = SQL & " pgs_top VARCHAR(3) NOT NULL, "
            SQL = SQL & " pgs_gubun VARCHAR(1) DEFAULT '', "
            SQL = SQL & " pgs_yscode VARCHAR(8) DEFAULT '', "
            SQL = SQL & " pgs_kgscode VARCHAR(8) DEFAULT '', "
            SQL = SQL & " pgs_kgsmyung VARCHAR(80) DEFAULT '', "
            ' The key is the pair of three-character strings (pgs_left, pgs_top), so each left/top
            ' combination can hold only one row.
            SQL = SQL & " PRIMARY KEY ( pgs_left, pgs_top )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates a two-column table keyed on a two-character mgs_code when it is absent. Nothing is
    ''' done if the table already exists.
    ''' </summary>
    Private Sub MGsCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " mgs_code VARCHAR(2) NOT NULL, "
            SQL = SQL & " mgs_myung VARCHAR(60) DEFAULT '', "
            SQL = SQL & " PRIMARY KEY ( mgs_code )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table only when it is absent; an existing table is never altered.
    ''' </summary>
    Private Sub KGsCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " gs_code VARCHAR(8) NOT NULL, "
            SQL = SQL & " gs_dup INTEGER NOT NULL, "
            SQL = SQL & " gs_subcode VARCHAR(8) DEFAULT '', "
            SQL = SQL & " gs_midcode VARCHAR(3) DEFAULT '', "
            SQL = SQL & " gs_myung VARCHAR(80) DEFAULT '', "
            SQL = SQL & " gs_submyung VARCHAR(80) DEFAULT '', "
            SQL = SQL & " gs_link INTEGER DEFAULT 0, "
            ' gs_jungsang is TEXT and has no DEFAULT clause, unlike the VARCHAR columns around it.
            SQL = SQL & " gs_jungsang TEXT, "
            SQL = SQL & " gs_malehigh VARCHAR(80) DEFAULT '', "
            SQL = SQL & " gs_malelow VARCHAR(80) DEFAULT '', "
            SQL = SQL & " gs_femalehigh VARCHAR(80) DEFAULT '', "
            SQL = SQL & " gs_femalelow VARCHAR(80) DEFAULT '', "
            SQL = SQL & " gs_childhigh VARCHAR(80) DEFAULT '', "
            SQL = SQL & " gs_childlow VARCHAR(80) DEFAULT '', "
            SQL = SQL & " gs_equipno INTEGER DEFAULT 0, "
            SQL = SQL & " gs_danwi VARCHAR(20) DEFAULT '', "
            SQL = SQL & " gs_sampletype VARCHAR(8) DEFAULT '', "
            SQL = SQL & " gs_labs VARCHAR(20) DEFAULT '', "
            SQL = SQL & " gs_bartype VARCHAR(20) DEFAULT '', "
            SQL = SQL & " gs_statcode VARCHAR(20) DEFAULT '', "
            SQL = SQL & " gs_chamgo VARCHAR(120) DEFAULT '', "
            SQL = SQL & " gs_username VARCHAR(20) DEFAULT '', "
            SQL = SQL & " gs_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " gs_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " gs_etc3 VARCHAR(255) DEFAULT '', "
            ' gs_dup is an INTEGER in the key, so one gs_code can have several rows that differ
            ' only by gs_dup. For example, code X can have rows with gs_dup 1 and gs_dup 2.
            SQL = SQL & " PRIMARY KEY ( gs_code, gs_dup )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' The branches here are in the reverse order of SugaCreate: the upgrade path for an existing
    ''' table comes first and the create path comes last.
    ''' </summary>
    Private Sub YakgaCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            If FieldExist(dt, "ya_rarity") = False Then
                ' This first batch is keyed on ya_rarity and qualifies the table with DbName. The
                ' second batch below uses the bare name, which resolves against the current
                ' database.
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD ya_rarity VARCHAR(60) DEFAULT '', "
                SQL = SQL & " ADD ya_not VARCHAR(60) DEFAULT '', "
                SQL = SQL & " ADD ya_etc4 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ya_etc5 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ya_etc6 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' ya_equalcode stands for the second batch of seven columns. Both checks read the same
            ' entry snapshot and test different column names, so a table missing both batches gets
            ' both ALTERs in one call.
            If FieldExist(dt, "ya_equalcode") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD ya_equalcode VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD ya_cfixed VARCHAR(10) DEFAULT '', "
                SQL = SQL & " ADD ya_bigo TEXT, "
                SQL = SQL & " ADD ya_etc7 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ya_etc8 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ya_etc9 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ya_etc10 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            ' Unlike most creates in this file, this CREATE has neither IF NOT EXISTS nor the
            ' DbName prefix. It is reached only when the schema snapshot is empty, and it targets
            ' the connection's current database.
            SQL = " CREATE TABLE " & tbName & " ( "
            SQL = SQL & " ya_code VARCHAR(9) NOT NULL, "
            SQL = SQL & " ya_ymd VARCHAR(10) NOT NULL, "
            SQL = SQL & " ya_delgu VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ya_danga DOUBLE DEFAULT 0, "
            SQL = SQL & " ya_tejang DOUBLE DEFAULT 0, "
            SQL = SQL & " ya_toyeo VARCHAR(4) DEFAULT '', "
            SQL = SQL & " ya_myung VARCHAR(100) DEFAULT '', "
            SQL = SQL & " ya_fixed VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ya_danwi VARCHAR(20) DEFAULT '', "
            SQL = SQL & " ya_site VARCHAR(100) DEFAULT '', "
            SQL = SQL & " ya_bunryu VARCHAR(3) DEFAULT '', "
            SQL = SQL & " ya_sungbun VARCHAR(9) DEFAULT '', "
            SQL = SQL & " ya_junmun VARCHAR(4) DEFAULT '', "
            SQL = SQL & " ya_tejanggu VARCHAR(20) DEFAULT '', "
            SQL = SQL & " ya_dongdeung VARCHAR(20) DEFAULT '', "
            SQL = SQL & " ya_daeche VARCHAR(20) DEFAULT '', "
            SQL = SQL & " ya_yewe1 VARCHAR(4) DEFAULT '', "
            SQL = SQL & " ya_yewe2 VARCHAR(4) DEFAULT '', "
            SQL = SQL & " ya_yewe3 VARCHAR(4) DEFAULT '', "
            SQL = SQL & " ya_jojegu VARCHAR(20) DEFAULT '', "
            SQL = SQL & " ya_bigub VARCHAR(50) DEFAULT '', "
            SQL = SQL & " ya_dur VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ya_age VARCHAR(3) DEFAULT '', "
            SQL = SQL & " ya_agedanwi VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ya_cymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ya_etc1 VARCHAR(60) DEFAULT '', "
            SQL = SQL & " ya_etc2 VARCHAR(60) DEFAULT '', "
            SQL = SQL & " ya_etc3 VARCHAR(60) DEFAULT '', "
            ' The columns from ya_rarity to ya_etc10 are listed in the same order as the two ALTER
            ' batches above would append them. This keeps new and upgraded tables
            ' column-compatible.
            SQL = SQL & " ya_rarity VARCHAR(60) DEFAULT '', "
            SQL = SQL & " ya_not VARCHAR(60) DEFAULT '', "
            SQL = SQL & " ya_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ya_etc5 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ya_etc6 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ya_equalcode VARCHAR(20) DEFAULT '', "
            SQL = SQL & " ya_cfixed VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ya_bigo TEXT, "
            SQL = SQL & " ya_etc7 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ya_etc8 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ya_etc9 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ya_etc10 VARCHAR(255) DEFAULT '', "
            ' The key is (ya_code, ya_ymd). ya_ymd is VARCHAR(10), whereas the other date-like
            ' keys in this file are 8 characters.
            SQL = SQL & " PRIMARY KEY ( ya_code, ya_ymd )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' When the table exists, up to three ALTERs run in order. When it is absent, a single CREATE
    ''' already contains every column those ALTERs add.
    ''' </summary>
    Private Sub YsCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            ' This first upgrade batch is keyed on ys_acctdept and appends six columns at the end
            ' of the table.
            If FieldExist(dt, "ys_acctdept") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD ys_acctdept VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD ys_acctmyung VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ys_etc7 TEXT, "
                SQL = SQL & " ADD ys_etc8 VARCHAR(255) DEFAULT'', "
                SQL = SQL & " ADD ys_etc9 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ys_etc10 VARCHAR(255) DEFAULT '' "

                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' This second batch is keyed on ys_productcode. It must run before the ys_notbatch
            ' step, because that step positions its column after ys_special, which this batch
            ' adds.
            If FieldExist(dt, "ys_productcode") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD ys_productcode VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD ys_special VARCHAR(1) DEFAULT '0', "
                SQL = SQL & " ADD ys_etc11 VARCHAR(255) DEFAULT'', "
                SQL = SQL & " ADD ys_etc12 VARCHAR(255) DEFAULT'', "
                SQL = SQL & " ADD ys_etc13 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ys_etc14 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD ys_etc15 VARCHAR(255) DEFAULT '' "

                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' The AFTER ys_special clause places ys_notbatch directly behind ys_special, which is
            ' where the CREATE below lists it. Upgraded and new tables therefore share the same
            ' order even though this column is added last.
            If FieldExist(dt, "ys_notbatch") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD ys_notbatch VARCHAR(1) DEFAULT '0' AFTER ys_special "

                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            ' The bare table name and the absence of IF NOT EXISTS mean this statement targets the
            ' current database and depends on the empty-schema check above.
            SQL = " CREATE TABLE " & tbName & " ( "
            SQL = SQL & " ys_code VARCHAR(8) NOT NULL, "
            SQL = SQL & " ys_hmcode VARCHAR(4) DEFAULT '', "
            SQL = SQL & " ys_yakgu VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ys_sutakgu VARCHAR(2) DEFAULT '', "
            SQL = SQL & " ys_yoyangno VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ys_bunryu VARCHAR(30) DEFAULT '', "
            SQL = SQL & " ys_danwi VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ys_dcode VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ys_haesu VARCHAR(3) DEFAULT '', "
            SQL = SQL & " ys_ilto VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ys_day VARCHAR(3) DEFAULT '', "
            SQL = SQL & " ys_bucode VARCHAR(2) DEFAULT '', "
            SQL = SQL & " ys_skcode VARCHAR(6) DEFAULT '', "
            SQL = SQL & " ys_jungji VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ys_yewe VARCHAR(2) DEFAULT '', "
            SQL = SQL & " ys_gmcode VARCHAR(5) DEFAULT '', "
            SQL = SQL & " ys_amp VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ys_daycheck VARCHAR(2) DEFAULT '', "
            SQL = SQL & " ys_haesucheck VARCHAR(2) DEFAULT '', "
            SQL = SQL & " ys_yongbup VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ys_jobang VARCHAR(50) DEFAULT '', "
            SQL = SQL & " ys_chamgo VARCHAR(50) DEFAULT '', "
            SQL = SQL & " ys_sungbun VARCHAR(9) DEFAULT '', "
            SQL = SQL & " ys_username VARCHAR(20) DEFAULT '', "
            SQL = SQL & " ys_minwg VARCHAR(3) DEFAULT '', "
            SQL = SQL & " ys_maxwg VARCHAR(3) DEFAULT '', "
            SQL = SQL & " ys_addwg VARCHAR(3) DEFAULT '', "
            SQL = SQL & " ys_minilto VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ys_addilto VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ys_wechk  VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ys_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ys_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ys_etc3  VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ys_jinchal VARCHAR(2) DEFAULT '', "
            ' ys_maxilto is the only FLOAT column in this table; the similar dose and limit fields
            ' around it are stored as VARCHAR strings.
            SQL = SQL & " ys_maxilto FLOAT DEFAULT 0, "
            SQL = SQL & " ys_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ys_etc5 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ys_etc6  VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ys_acctdept VARCHAR(20) DEFAULT '', "
            SQL = SQL & " ys_acctmyung VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ys_etc7 TEXT, "
            SQL = SQL & " ys_etc8 VARCHAR(255) DEFAULT'', "
            SQL = SQL & " ys_etc9 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ys_etc10 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ys_productcode VARCHAR(20) DEFAULT '', "
            SQL = SQL & " ys_special VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " ys_notbatch VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " ys_etc11 VARCHAR(255) DEFAULT'', "
            SQL = SQL & " ys_etc12 VARCHAR(255) DEFAULT'', "
            SQL = SQL & " ys_etc13 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ys_etc14 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ys_etc15 VARCHAR(255) DEFAULT '', "
            ' ys_code alone is the primary key, so each code has exactly one row here, with no
            ' date dimension as in the su and ya tables.
            SQL = SQL & " PRIMARY KEY ( ys_code ), "
            ' This secondary index is literally named "name" and begins with ys_code, the same
            ' leading column as the primary key. It covers eight columns in the order listed.
            SQL = SQL & " INDEX name ( ys_code, ys_hmcode, ys_yakgu, ys_dcode, ys_bucode, ys_skcode, ys_jungji, ys_gmcode )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' This is the only Public routine in this region; the others can be called only from inside
    ''' clsConnection. The upgrade path adds jk_multiple and seven etc columns as one batch keyed on
    ''' jk_multiple.
    ''' </summary>
    Public Sub JkCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' A non-empty schema skips the CREATE entirely, so changes to the CREATE's column list
        ' reach existing tables only through an ALTER block here.
        If dt.Rows.Count <> 0 Then
            If FieldExist(dt, "jk_multiple") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD jk_multiple VARCHAR(1) DEFAULT '0', "
                SQL = SQL & " ADD jk_etc4 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jk_etc5 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jk_etc6 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jk_etc7 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jk_etc8 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jk_etc9 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jk_etc10 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            SQL = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
            SQL = SQL & " jk_code VARCHAR(8) NOT NULL, "
            SQL = SQL & " jk_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " jk_ycode VARCHAR(9) DEFAULT '', "
            SQL = SQL & " jk_kormyung VARCHAR(255) DEFAULT '', "
            SQL = SQL & " jk_engmyung VARCHAR(255) DEFAULT '', "
            ' Amounts such as jk_tejang and the jk_*danga prices are VARCHAR(10) with DEFAULT '0'.
            ' Readers get strings that must be converted before doing arithmetic.
            SQL = SQL & " jk_tejang VARCHAR(10) DEFAULT '0', "
            SQL = SQL & " jk_bogu VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " jk_bogasan VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " jk_jbgu VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " jk_jbgasan VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " jk_sjgu VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " jk_sjgasan VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " jk_gHcheck VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jk_smcheck VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jk_naicheck VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jk_xraycheck VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jk_macheck VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jk_ycodecheck VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jk_bodanga VARCHAR(10) DEFAULT '0', "
            SQL = SQL & " jk_bokdanga VARCHAR(10) DEFAULT '0', "
            SQL = SQL & " jk_bosdanga VARCHAR(10) DEFAULT '0', "
            SQL = SQL & " jk_jbdanga VARCHAR(10) DEFAULT '0', "
            SQL = SQL & " jk_jbkdanga VARCHAR(10) DEFAULT '0', "
            SQL = SQL & " jk_jbsdanga VARCHAR(10) DEFAULT '0', "
            SQL = SQL & " jk_ildanga VARCHAR(10) DEFAULT '0', "
            SQL = SQL & " jk_noincheck VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jk_extend VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jk_daeche VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jk_username VARCHAR(20) DEFAULT '', "
            SQL = SQL & " jk_addPct VARCHAR(3) DEFAULT '0', "
            SQL = SQL & " jk_minusPct VARCHAR(3) DEFAULT '0', "
            SQL = SQL & " jk_dur VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jk_age VARCHAR(3) DEFAULT '', "
            SQL = SQL & " jk_agedanwi VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jk_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " jk_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " jk_etc3 VARCHAR(255) DEFAULT '', "
            ' jk_multiple through jk_etc10 sit at the end, in the same order the ALTER above
            ' appends them. This keeps upgraded and new tables aligned.
            SQL = SQL & " jk_multiple VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " jk_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " jk_etc5 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " jk_etc6 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " jk_etc7 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " jk_etc8 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " jk_etc9 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " jk_etc10 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " PRIMARY KEY ( jk_code, jk_ymd ), "
            ' The extra index jkemrindex repeats the primary-key columns as its prefix and then
            ' adds jk_ycode, jk_kormyung and jk_bogasan.
            SQL = SQL & " INDEX jkemrindex ( jk_code, jk_ymd, jk_ycode, jk_kormyung, jk_bogasan))  "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' The table mixes ys_ and jk_ column names under a ys_code primary key. The upgrade path can
    ''' widen jk_kormyung and insert jk_bogu.
    ''' </summary>
    Private Sub YjCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            ' If FieldTypeExist does not report jk_kormyung as VARCHAR(200), the column is
            ' redefined to that width with an empty-string default.
            If FieldTypeExist(dt, "jk_kormyung", "VARCHAR(200)") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " MODIFY jk_kormyung VARCHAR(200) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            If FieldExist(dt, "jk_bogu") = False Then
                SQL = " ALTER TABLE " & tbName
                ' AFTER ys_yewe places jk_bogu where the CREATE below lists it. This ALTER assumes
                ' ys_yewe exists and fails if it does not.
                SQL = SQL & " ADD COLUMN jk_bogu VARCHAR(1) DEFAULT '' AFTER ys_yewe "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            ' The create path already has jk_kormyung at VARCHAR(200) and includes jk_bogu, so
            ' neither ALTER above is needed on a freshly created table.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " ys_code VARCHAR(8) NOT NULL, "
            SQL = SQL & " jk_ycode VARCHAR(9) DEFAULT '', "
            SQL = SQL & " jk_kormyung VARCHAR(200) DEFAULT '', "
            SQL = SQL & " ys_hcode VARCHAR(2) DEFAULT '', "
            SQL = SQL & " ys_mcode VARCHAR(2) DEFAULT '', "
            SQL = SQL & " jk_bodanga VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jk_tejang VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ys_yewe VARCHAR(2) DEFAULT '', "

            SQL = SQL & " jk_bogu VARCHAR(1) DEFAULT '', "

            SQL = SQL & " jk_bogasan VARCHAR(1) DEFAULT '', "

            SQL = SQL & " jk_ymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ys_jungji VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ys_bunryu VARCHAR(15) DEFAULT '', "
            SQL = SQL & " ys_yakgu VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ys_wechk VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ys_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ys_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ys_jinchal VARCHAR(2) DEFAULT '', "
            SQL = SQL & " ys_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ys_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " PRIMARY KEY ( ys_code ), "
            ' This index is also named "name". The name is scoped per table in MySQL, so it does
            ' not clash with the index of the same name that YsCreate defines.
            SQL = SQL & " INDEX name ( ys_code, jk_ycode, ys_hcode, ys_mcode, ys_bunryu ))  "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table only when it is absent; an existing table is never altered.
    ''' </summary>
    Private Sub YsRepCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " yr_code VARCHAR(9) NOT NULL, "
            SQL = SQL & " yr_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " yr_rcode VARCHAR(9) NOT NULL, "
            SQL = SQL & " yr_name VARCHAR(255) DEFAULT '', "
            SQL = SQL & " yr_rname VARCHAR(255) DEFAULT '', "
            SQL = SQL & " yr_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " yr_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " yr_etc3 VARCHAR(255) DEFAULT '', "
            ' The key is (yr_code, yr_ymd), so each code and date pair maps to a single yr_rcode
            ' row.
            SQL = SQL & " PRIMARY KEY ( yr_code, yr_ymd )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub
#End Region
End Class
