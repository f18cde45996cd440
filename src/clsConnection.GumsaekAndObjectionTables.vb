' Keeps a set of MySQL or MariaDB tables in the shape the program expects, one private method per
' table, each taking an open connection, a database name and a table name. Most methods first read
' the table's column list through TableSchema_SetDataTable and treat an empty result as a missing
' table. For an existing table they run ALTER statements for columns that FieldExist or
' FieldTypeExist report as absent or mistyped. For a missing table they run one CREATE TABLE IF
' NOT EXISTS. Every statement goes through DB_EXECUTE, and when the shared setting WSREC.DBEtc is
' "4" each CREATE also asks for the Aria engine.
Imports System.Data
Imports MySql.Data.MySqlClient
Imports FarPoint.Win.Spread.CellType
Partial Public Class clsConnection
    ''' <summary>
    ''' Upgrades or creates the gt_ table, whose primary key is week, section, saup, weibgu, sutak
    ''' and saupkiho. The existing-table branch applies up to five independent ALTERs, one per
    ''' missing marker column. The CREATE branch builds the final shape in one step. Database and
    ''' table names are spliced into the SQL text as they are, so they must already be usable as
    ''' unquoted identifiers.
    ''' </summary>
    Private Sub GtCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim qry As String = ""
        ' The schema is read once, before any ALTER runs, so every check below tests the table as
        ' it was on entry. That is sound only because no block adds a column that a later block
        ' tests for.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        ' A non-empty schema result means the table exists and may need upgrading. Zero rows falls
        ' through to the CREATE branch.
        If dt.Rows.Count <> 0 Then
            ' Only gt_disjinhaesu is tested, and its absence adds both disjin columns in one
            ' statement. Its presence is taken to mean both columns are there.
            If FieldExist(dt, "gt_disjinhaesu") = False Then
                qry = " ALTER TABLE " & DbName & "." & tbName & " "
                qry = qry & " ADD gt_disjinhaesu INTEGER DEFAULT 0, "
                qry = qry & " ADD gt_disjinchong DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, qry, DbName)
            End If
            ' A table that already has gt_achongkumak is left untouched here. A table without it
            ' gets a DOUBLE column defaulting to 0, so existing rows read 0.
            If FieldExist(dt, "gt_achongkumak") = False Then
                qry = " ALTER TABLE " & DbName & "." & tbName & " "
                qry = qry & " ADD gt_achongkumak DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, qry, DbName)
            End If
            ' This block also adds gt_bhbonkumak, so that column is added only when gt_section is
            ' missing. Dropping and re-adding the key in the same ALTER as the new column lets the
            ' rebuilt key include gt_section.
            If FieldExist(dt, "gt_section") = False Then
                qry = " ALTER TABLE " & DbName & "." & tbName & " "
                qry = qry & " DROP PRIMARY KEY,"
                ' NOT NULL with DEFAULT '0' fills every existing row with '0', which a key column
                ' requires. AFTER gt_week places the column next to gt_week, as in the CREATE
                ' branch.
                qry = qry & " ADD gt_section VARCHAR(2) NOT NULL DEFAULT '0' AFTER gt_week, "
                qry = qry & " ADD gt_bhbonkumak DOUBLE DEFAULT 0, "
                ' Example: two rows that share week, saup, weibgu, sutak and saupkiho are now
                ' distinct if one has section '0' and the other section '1'. Before this change
                ' they could not coexist under such a key.
                qry = qry & " ADD PRIMARY KEY ( gt_week, gt_section, gt_saup, gt_weibgu, gt_sutak, gt_saupkiho ) "
                DB_EXECUTE(myCon, qry, DbName)
            End If
            ' The four p-amount columns are added together, and only gt_pchongkumak is tested for
            ' them.
            If FieldExist(dt, "gt_pchongkumak") = False Then
                qry = " ALTER TABLE " & DbName & "." & tbName & " "
                qry = qry & " ADD gt_pchongkumak DOUBLE DEFAULT 0, "
                qry = qry & " ADD gt_pbonkumak DOUBLE DEFAULT 0, "
                qry = qry & " ADD gt_pchungkumak DOUBLE DEFAULT 0, "
                qry = qry & " ADD gt_pbchungkumak DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, qry, DbName)
            End If
            If FieldExist(dt, "gt_version") = False Then
                qry = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The default here matches the CREATE branch, so upgraded and newly created tables
                ' give rows without an explicit version the same value.
                qry = qry & " ADD gt_version VARCHAR(10) DEFAULT '086' "
                DB_EXECUTE(myCon, qry, DbName)
            End If
        Else
            ' This column list holds every column the ALTER blocks add, with the same types and
            ' defaults. A table created here therefore passes all five checks on the next run, and
            ' nothing is executed again. Any new column must be added both here and as a guarded
            ' ALTER above, or older tables will lack it.
            qry = "  CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            qry = qry & " gt_week VARCHAR (1) NOT NULL, "
            qry = qry & " gt_section VARCHAR(2) NOT NULL DEFAULT '0', "
            qry = qry & " gt_saup VARCHAR (2) NOT NULL, "
            qry = qry & " gt_weibgu VARCHAR(1) NOT NULL, "
            qry = qry & " gt_sutak VARCHAR(2) NOT NULL, "
            qry = qry & " gt_saupkiho VARCHAR(11) NOT NULL, "
            qry = qry & " gt_noontoyak INTEGER DEFAULT 0, "
            qry = qry & " gt_noonilsu INTEGER DEFAULT 0, "
            qry = qry & " gt_nooncnt INTEGER DEFAULT 0, "
            qry = qry & " gt_noonchong DOUBLE DEFAULT 0, "
            qry = qry & " gt_noonbon DOUBLE DEFAULT 0, "
            qry = qry & " gt_noonchung DOUBLE DEFAULT 0, "
            qry = qry & " gt_noonkikum DOUBLE DEFAULT 0, "
            qry = qry & " gt_yultoyak INTEGER DEFAULT 0, "
            qry = qry & " gt_yulilsu INTEGER DEFAULT 0, "
            qry = qry & " gt_yulcnt INTEGER DEFAULT 0, "
            qry = qry & " gt_yulchong DOUBLE DEFAULT 0, "
            qry = qry & " gt_yulbon DOUBLE DEFAULT 0, "
            qry = qry & " gt_yulchung DOUBLE DEFAULT 0, "
            qry = qry & " gt_yulkikum DOUBLE DEFAULT 0, "
            qry = qry & " gt_aektoyak INTEGER DEFAULT 0, "
            qry = qry & " gt_aekilsu INTEGER DEFAULT 0, "
            qry = qry & " gt_aekcnt INTEGER DEFAULT 0, "
            qry = qry & " gt_aekchong DOUBLE DEFAULT 0, "
            qry = qry & " gt_aekbon DOUBLE DEFAULT 0, "
            qry = qry & " gt_aekchung DOUBLE DEFAULT 0, "
            qry = qry & " gt_aekkikum DOUBLE DEFAULT 0, "
            qry = qry & " gt_oldtoyak INTEGER DEFAULT 0, "
            qry = qry & " gt_oldilsu INTEGER DEFAULT 0, "
            qry = qry & " gt_oldcnt INTEGER DEFAULT 0, "
            qry = qry & " gt_oldchong DOUBLE DEFAULT 0, "
            qry = qry & " gt_oldbon DOUBLE DEFAULT 0, "
            qry = qry & " gt_oldchung DOUBLE DEFAULT 0, "
            qry = qry & " gt_oldkikum DOUBLE DEFAULT 0, "
            qry = qry & " gt_sang DOUBLE DEFAULT 0, "
            qry = qry & " gt_doctorcnt DOUBLE DEFAULT 0, "
            qry = qry & " gt_sililsu DOUBLE DEFAULT 0, "
            qry = qry & " gt_chongilsu DOUBLE DEFAULT 0, "
            qry = qry & " gt_dayhaesu  DOUBLE DEFAULT 0, "
            qry = qry & " gt_chajisu DOUBLE DEFAULT 0, "
            qry = qry & " gt_chachung DOUBLE DEFAULT 0, "
            qry = qry & " gt_jinhaesu INTEGER DEFAULT 0, "
            qry = qry & " gt_jinchong DOUBLE DEFAULT 0, "
            qry = qry & " gt_chunggu VARCHAR(1) DEFAULT '', "
            qry = qry & " gt_recordcnt INTEGER DEFAULT 0, "
            qry = qry & " gt_santoyak INTEGER DEFAULT 0, "
            qry = qry & " gt_sanilsu INTEGER DEFAULT 0, "
            qry = qry & " gt_sancnt INTEGER DEFAULT 0, "
            qry = qry & " gt_sanchong DOUBLE DEFAULT 0, "
            qry = qry & " gt_sanbon DOUBLE DEFAULT 0, "
            qry = qry & " gt_sanchung DOUBLE DEFAULT 0, "
            qry = qry & " gt_sankikum DOUBLE DEFAULT 0, "
            qry = qry & " gt_chongkumak DOUBLE DEFAULT 0, "
            qry = qry & " gt_bchung DOUBLE DEFAULT 0, "
            qry = qry & " gt_bchong DOUBLE DEFAULT 0, "
            qry = qry & " gt_achong DOUBLE DEFAULT 0, "
            qry = qry & " gt_jiwon DOUBLE DEFAULT 0, "
            qry = qry & " gt_disjinhaesu INTEGER DEFAULT 0, "
            qry = qry & " gt_disjinchong DOUBLE DEFAULT 0, "
            qry = qry & " gt_achongkumak DOUBLE DEFAULT 0, "
            qry = qry & " gt_bhbonkumak DOUBLE DEFAULT 0, "
            qry = qry & " gt_pchongkumak DOUBLE DEFAULT 0, "
            qry = qry & " gt_pbonkumak DOUBLE DEFAULT 0, "
            qry = qry & " gt_pchungkumak DOUBLE DEFAULT 0, "
            qry = qry & " gt_pbchungkumak DOUBLE DEFAULT 0, "
            qry = qry & " gt_version VARCHAR(10) DEFAULT '086', "
            qry = qry & " PRIMARY KEY ( gt_week, gt_section, gt_saup, gt_weibgu, gt_sutak, gt_saupkiho )) "
            ' WSREC.DBEtc is read at call time. When it is "4" the table is created with MariaDB's
            ' Aria engine as non-transactional page rows. Otherwise no engine clause is sent and
            ' the server's default applies.
            If WSREC.DBEtc = "4" Then
                qry = qry & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, qry, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Upgrades or creates the ge_ table, keyed on twelve columns from week through dup. For an
    ''' existing table it may run two ALTERs in a fixed order: the section migration, then the
    ''' ge_ackgubun width change. The CREATE branch already has both, so a fresh table needs
    ''' neither.
    ''' </summary>
    Private Sub GeCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim qry As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            ' This follows the same pattern as gt_section: the key is dropped and rebuilt around
            ' the new column in one statement, and existing rows take section '0'.
            If FieldExist(dt, "ge_section") = False Then
                qry = " ALTER TABLE " & DbName & "." & tbName & " "
                qry = qry & " DROP PRIMARY KEY,"
                qry = qry & " ADD ge_section VARCHAR(2) NOT NULL DEFAULT '0' AFTER ge_week, "
                ' The rebuilt key lists the same twelve columns in the same order as the CREATE
                ' branch, so upgraded and new tables enforce identical uniqueness.
                qry = qry & " ADD PRIMARY KEY ( ge_week, ge_section, ge_saup, ge_weibgu, ge_chart, ge_yuhyung, ge_ackgubun, ge_inymd, ge_gidup, ge_ymd, ge_gyobu, ge_dup ) "
                DB_EXECUTE(myCon, qry, DbName)
            End If
            ' FieldTypeExist checks the column's declared type against "VARCHAR(3)" in the schema
            ' snapshot taken before the section ALTER. That ALTER does not touch ge_ackgubun, so
            ' the snapshot is still accurate here.
            If FieldTypeExist(dt, "ge_ackgubun", "VARCHAR(3)") = False Then
                qry = " ALTER TABLE " & tbName & " "
                ' CHANGE gives the old and new column name as the same, so only the definition
                ' changes. Since ge_ackgubun is a key column, widening it keeps all existing key
                ' values.
                qry = qry & " CHANGE ge_ackgubun ge_ackgubun VARCHAR(3) DEFAULT '' "
                DB_EXECUTE(myCon, qry, DbName)
            End If
        Else
            ' Every primary-key column is NOT NULL without a default, except ge_section. Inserts
            ' must therefore supply all the other eleven key values.
            qry = "  CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            qry = qry & " ge_week VARCHAR(1) NOT NULL, "
            qry = qry & " ge_section VARCHAR(2) NOT NULL DEFAULT '0', "
            qry = qry & " ge_saup VARCHAR(2) NOT NULL, "
            qry = qry & " ge_weibgu VARCHAR(1) NOT NULL, "
            qry = qry & " ge_chart VARCHAR(8)NOT NULL, "
            qry = qry & " ge_yuhyung VARCHAR(2) NOT NULL, "
            qry = qry & " ge_ackgubun VARCHAR(3) NOT NULL, "
            qry = qry & " ge_inymd VARCHAR(8) NOT NULL, "
            qry = qry & " ge_gidup INTEGER NOT NULL, "
            qry = qry & " ge_ymd VARCHAR(8) NOT NULL, "
            qry = qry & " ge_gyobu VARCHAR(5) NOT NULL, "
            qry = qry & " ge_dup INTEGER NOT NULL, "
            qry = qry & " ge_yscode  VARCHAR(8) DEFAULT '', "
            qry = qry & " ge_ilsu INTEGER DEFAULT 0, "
            qry = qry & " ge_jojehaesu INTEGER DEFAULT 0, "
            qry = qry & " ge_ycode VARCHAR(9) DEFAULT '', "
            qry = qry & " ge_yewe VARCHAR(2) DEFAULT '', "
            qry = qry & " ge_ysmyung VARCHAR(50) DEFAULT '', "
            qry = qry & " ge_yakgu VARCHAR(1) DEFAULT '', "
            qry = qry & " ge_ilto DOUBLE DEFAULT 0, "
            qry = qry & " ge_haesu INTEGER DEFAULT 0, "
            qry = qry & " ge_chongto INTEGER DEFAULT 0, "
            qry = qry & " ge_yulaek VARCHAR(1) DEFAULT '', "
            qry = qry & " ge_sutak VARCHAR(2) DEFAULT '', "
            qry = qry & " ge_etc1 VARCHAR(255) DEFAULT '', "
            qry = qry & " ge_etc2 VARCHAR(255) DEFAULT '', "
            qry = qry & " ge_etc3 VARCHAR(255) DEFAULT '', "
            qry = qry & " ge_etc4 VARCHAR(255) DEFAULT '', "
            qry = qry & " ge_etc5 VARCHAR(255) DEFAULT '', "
            qry = qry & " PRIMARY KEY ( ge_week, ge_section, ge_saup, ge_weibgu, ge_chart, ge_yuhyung, ge_ackgubun, ge_inymd, ge_gidup, ge_ymd, ge_gyobu, ge_dup ))  "
            If WSREC.DBEtc = "4" Then
                qry = qry & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, qry, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Brings the prescription-header table up to date. A missing table is created; an existing one
    ''' gets only the three changes checked below.
    ''' </summary>
    Private Sub GiCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        ' Three guarded changes follow, each keyed on its own column or type. They all test the
        ' snapshot read on the next line.
        Dim qry As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            ' Adding gi_enctype and redefining gi_jumin happen in one statement. So gi_jumin is
            ' redefined only while gi_enctype is missing; once gi_enctype exists, gi_jumin is
            ' never touched again.
            If FieldExist(dt, "gi_enctype") = False Then
                qry = " ALTER TABLE " & tbName & " "
                qry = qry & " ADD gi_enctype VARCHAR(1) DEFAULT 'Y', "
                ' MODIFY restates the whole definition: 48 characters, NOT NULL, and no default
                ' clause.
                qry = qry & " MODIFY gi_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, qry, DbName)
            End If
            ' As in GeCreate, the key is dropped and rebuilt in the same statement that adds the
            ' section column. Existing rows get section '0', so their keys stay unique.
            If FieldExist(dt, "gi_section") = False Then
                qry = " ALTER TABLE " & DbName & "." & tbName & " "
                qry = qry & " DROP PRIMARY KEY,"
                qry = qry & " ADD gi_section VARCHAR(2) NOT NULL DEFAULT '0' AFTER gi_week, "
                qry = qry & " ADD PRIMARY KEY ( gi_week, gi_section, gi_saup, gi_weibgu, gi_chart, gi_yuhyung, gi_ackgubun, gi_inymd, gi_dup ) "
                DB_EXECUTE(myCon, qry, DbName)
            End If
            ' This matches the ge_ackgubun change in GeCreate. Any gi_ackgubun that FieldTypeExist
            ' does not match as VARCHAR(3) is redefined with an empty-string default.
            If FieldTypeExist(dt, "gi_ackgubun", "VARCHAR(3)") = False Then
                qry = " ALTER TABLE " & tbName & " "
                qry = qry & " CHANGE gi_ackgubun  gi_ackgubun VARCHAR(3) DEFAULT '' "
                DB_EXECUTE(myCon, qry, DbName)
            End If
        Else
            ' The CREATE branch carries gi_enctype, gi_section and a 48-character gi_jumin from
            ' the start. On a later run the guarded ALTERs above find their columns and, if
            ' FieldTypeExist matches gi_ackgubun as VARCHAR(3), none of the three is executed.
            qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            qry = qry & " gi_week VARCHAR(1) NOT NULL, "
            qry = qry & " gi_section VARCHAR(2) NOT NULL DEFAULT '0', "
            qry = qry & " gi_saup VARCHAR(2) NOT NULL, "
            qry = qry & " gi_weibgu VARCHAR(1) NOT NULL, "
            qry = qry & " gi_chart VARCHAR(8) NOT NULL, "
            qry = qry & " gi_yuhyung VARCHAR(2) NOT NULL, "
            qry = qry & " gi_ackgubun VARCHAR(3) NOT NULL, "
            qry = qry & " gi_inymd VARCHAR(8) NOT NULL, "
            qry = qry & " gi_dup INTEGER NOT NULL, "

            qry = qry & " gi_jy VARCHAR(1) DEFAULT '', "
            qry = qry & " gi_yulaek VARCHAR(1) DEFAULT '', "
            qry = qry & " gi_sutak VARCHAR(2) DEFAULT '', "
            qry = qry & " gi_saupkiho VARCHAR(11) DEFAULT '', "
            qry = qry & " gi_jungno VARCHAR(13) DEFAULT '', "
            qry = qry & " gi_piboname VARCHAR(50) DEFAULT '', "
            qry = qry & " gi_suname VARCHAR(50) DEFAULT '',  "
            qry = qry & " gi_jumin VARCHAR(48) DEFAULT '', "
            qry = qry & " gi_machino VARCHAR(6) DEFAULT '', "
            qry = qry & " gi_ilsu INTEGER DEFAULT 0, "
            qry = qry & " gi_kigan INTEGER DEFAULT 0, "
            qry = qry & " gi_naewonil VARCHAR(31) DEFAULT '', "
            qry = qry & " gi_1hap DOUBLE DEFAULT 0, "
            qry = qry & " gi_2hap DOUBLE DEFAULT 0, "
            qry = qry & " gi_gasanyul INTEGER DEFAULT 0, "
            qry = qry & " gi_gasankum DOUBLE DEFAULT 0, "
            qry = qry & " gi_chong DOUBLE DEFAULT 0, "
            qry = qry & " gi_bon DOUBLE DEFAULT 0, "
            qry = qry & " gi_chung DOUBLE DEFAULT 0, "
            qry = qry & " gi_gongsangchk VARCHAR(1) DEFAULT '', "
            qry = qry & " gi_chohaesu INTEGER DEFAULT 0, "
            qry = qry & " gi_chosimhaesu INTEGER DEFAULT 0, "
            qry = qry & " gi_jaehaesu INTEGER DEFAULT 0, "
            qry = qry & " gi_jaesimhaesu INTEGER DEFAULT 0, "
            qry = qry & " gi_balhanghaesu INTEGER DEFAULT 0, "
            qry = qry & " gi_ctchong DOUBLE DEFAULT 0, "
            qry = qry & " gi_mrichong DOUBLE DEFAULT 0, "
            qry = qry & " gi_jongbl VARCHAR(2) DEFAULT '', "
            qry = qry & " gi_jangkikum DOUBLE DEFAULT 0, "
            qry = qry & " gi_daebulkum DOUBLE DEFAULT 0, "
            qry = qry & " gi_machiname VARCHAR(12) DEFAULT '', "
            qry = qry & " gi_machijumin VARCHAR(13) DEFAULT '', "
            qry = qry & " gi_ibymd VARCHAR(8) DEFAULT '', "
            qry = qry & " gi_chymd VARCHAR(8) DEFAULT '', "
            qry = qry & " gi_teymd VARCHAR(8) DEFAULT '', "
            qry = qry & " gi_chojintime VARCHAR(4) DEFAULT '', "
            qry = qry & " gi_tetime VARCHAR(4) DEFAULT '', "
            qry = qry & " gi_gongjechk VARCHAR(1) DEFAULT '', "
            qry = qry & " gi_gongjeno VARCHAR(50) DEFAULT '', "
            qry = qry & " gi_ilyun VARCHAR(5) DEFAULT '', "
            qry = qry & " gi_beforeilyun VARCHAR(5) DEFAULT '', "
            qry = qry & " gi_chunggu VARCHAR(1) DEFAULT '', "
            qry = qry & " gi_simsachasu VARCHAR(50) DEFAULT '', "
            qry = qry & " gi_jupsuno VARCHAR(8) DEFAULT '', "
            qry = qry & " gi_nextilyun VARCHAR(20) DEFAULT '', "
            qry = qry & " gi_sayu VARCHAR(10) DEFAULT '', "
            qry = qry & " gi_style VARCHAR(1) DEFAULT '', "
            qry = qry & " gi_jinchalhaesu INTEGER DEFAULT 0, "
            qry = qry & " gi_jinchongkum DOUBLE DEFAULT 0, "
            qry = qry & " gi_chachungkum DOUBLE DEFAULT 0, "
            qry = qry & " gi_okchk VARCHAR(1) DEFAULT '', "
            ' gi_username is the only non-key column here without a DEFAULT, so rows inserted
            ' without it hold NULL rather than an empty string.
            qry = qry & " gi_username VARCHAR(20), "
            qry = qry & " gi_chongkumak DOUBLE DEFAULT 0, "
            qry = qry & " gi_bchung DOUBLE DEFAULT 0, "
            qry = qry & " gi_bchong DOUBLE DEFAULT 0, "
            qry = qry & " gi_achong DOUBLE DEFAULT 0, "
            qry = qry & " gi_etc1 VARCHAR(255) DEFAULT '', "
            qry = qry & " gi_etc2 VARCHAR(255) DEFAULT '', "
            qry = qry & " gi_etc3 VARCHAR(255) DEFAULT '', "
            qry = qry & " gi_etc4 VARCHAR(255) DEFAULT '', "
            qry = qry & " gi_etc5 VARCHAR(255) DEFAULT '', "
            qry = qry & " gi_etc6 VARCHAR(255) DEFAULT '', "
            qry = qry & " gi_etc7 VARCHAR(255) DEFAULT '', "
            qry = qry & " gi_etc8 VARCHAR(255) DEFAULT '', "
            qry = qry & " gi_etc9 VARCHAR(255) DEFAULT '', "
            qry = qry & " gi_etc10 VARCHAR(255) DEFAULT '', "
            qry = qry & " gi_jiwon DOUBLE DEFAULT 0, "
            qry = qry & " gi_dischosimhaesu INTEGER DEFAULT 0, "
            qry = qry & " gi_disjaesimhaesu INTEGER DEFAULT 0, "
            qry = qry & " gi_disjinchalhaesu INTEGER DEFAULT 0, "
            qry = qry & " gi_disjinchongkum DOUBLE DEFAULT 0, "
            qry = qry & " gi_schong DOUBLE DEFAULT 0, "
            qry = qry & " gi_drugmargin DOUBLE DEFAULT 0, "
            qry = qry & " gi_achongkumak DOUBLE DEFAULT 0, "
            qry = qry & " gi_bhbonkumak DOUBLE DEFAULT 0, "
            qry = qry & " gi_acceptno VARCHAR(30) DEFAULT '', "
            qry = qry & " gi_vouchno VARCHAR(17) DEFAULT '', "
            qry = qry & " gi_jabokiho VARCHAR(20) DEFAULT '', "
            qry = qry & " gi_pchongkumak DOUBLE DEFAULT 0, "
            qry = qry & " gi_pbonkumak DOUBLE DEFAULT 0, "
            qry = qry & " gi_pchungkumak DOUBLE DEFAULT 0, "
            qry = qry & " gi_pbchungkumak DOUBLE DEFAULT 0, "
            qry = qry & " gi_wfibymd VARCHAR(8) DEFAULT '', "
            qry = qry & " gi_etc11 VARCHAR(255) DEFAULT '', "
            qry = qry & " gi_etc12 VARCHAR(255) DEFAULT '', "
            qry = qry & " gi_etc13 VARCHAR(255) DEFAULT '', "
            qry = qry & " gi_etc14 VARCHAR(255) DEFAULT '', "
            qry = qry & " gi_etc15 VARCHAR(255) DEFAULT '', "
            qry = qry & " gi_enctype VARCHAR(1) DEFAULT 'Y', "
            ' gi_section is part of this key; the existing-table branch above adds it when missing.
            qry = qry & " PRIMARY KEY ( gi_week, gi_section, gi_saup, gi_weibgu, gi_chart, gi_yuhyung, gi_ackgubun, gi_inymd, gi_dup ))  "
            If WSREC.DBEtc = "4" Then
                qry = qry & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, qry, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Upgrades the gy_ table when it exists, then always sends a CREATE TABLE IF NOT EXISTS. The
    ''' primary key has twelve columns and includes gy_jinchal as well as the date and sequence
    ''' fields.
    ''' </summary>
    Private Sub GyCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim qry As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        ' Unlike the methods above, there is no Else. The CREATE below runs whether or not this
        ' branch ran.
        If dt.Rows.Count <> 0 Then
            ' Existing rows receive section '0' under the rebuilt key, the same migration as for
            ' the ge_ and gi_ tables.
            If FieldExist(dt, "gy_section") = False Then
                qry = " ALTER TABLE " & DbName & "." & tbName & " "
                qry = qry & " DROP PRIMARY KEY,"
                qry = qry & " ADD gy_section VARCHAR(2) NOT NULL DEFAULT '0' AFTER gy_week, "
                qry = qry & " ADD PRIMARY KEY ( gy_week, gy_section, gy_saup, gy_weibgu, gy_chart, gy_yuhyung, gy_ackgubun, gy_inymd, gy_gidup,gy_ymd, gy_jinchal, gy_dup ) "
                DB_EXECUTE(myCon, qry, DbName)
            End If
            ' The width check is the same as for the ge_ and gi_ tables. It runs after the section
            ' ALTER on the same snapshot, and the two changes do not touch the same column.
            If FieldTypeExist(dt, "gy_ackgubun", "VARCHAR(3)") = False Then
                qry = " ALTER TABLE " & tbName & " "
                qry = qry & " CHANGE gy_ackgubun gy_ackgubun VARCHAR(3) DEFAULT '' "
                DB_EXECUTE(myCon, qry, DbName)
            End If
        End If
        ' When the table already existed, IF NOT EXISTS makes this statement change nothing, so
        ' the ALTERs above stay in effect. When the schema came back empty, this is the only
        ' statement run.
        qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        qry = qry & " gy_week VARCHAR(1) NOT NULL, "
        qry = qry & " gy_section VARCHAR(2) NOT NULL DEFAULT '0', "
        qry = qry & " gy_saup VARCHAR(2) NOT NULL, "
        qry = qry & " gy_weibgu VARCHAR(1) NOT NULL, "
        qry = qry & " gy_chart VARCHAR(8) NOT NULL, "
        qry = qry & " gy_yuhyung VARCHAR(2) NOT NULL, "
        qry = qry & " gy_ackgubun VARCHAR(3) NOT NULL, "
        qry = qry & " gy_inymd VARCHAR(8) NOT NULL, "
        qry = qry & " gy_gidup INTEGER NOT NULL, "
        qry = qry & " gy_ymd VARCHAR(8) NOT NULL, "
        qry = qry & " gy_jinchal VARCHAR(2) NOT NULL, "
        qry = qry & " gy_dup INTEGER NOT NULL, "

        qry = qry & " gy_yscode VARCHAR(8) DEFAULT '',  "
        qry = qry & " gy_ycode VARCHAR(9) DEFAULT '', "
        qry = qry & " gy_ilto DOUBLE DEFAULT 0, "
        qry = qry & " gy_chongto INTEGER DEFAULT 0, "
        qry = qry & " gy_htoyak DOUBLE DEFAULT 0, "
        qry = qry & " gy_haesu INTEGER DEFAULT 0, "
        qry = qry & " gy_yewe VARCHAR(2) DEFAULT '', "
        qry = qry & " gy_yulaek VARCHAR(1) DEFAULT '', "
        qry = qry & " gy_sutak VARCHAR(2) DEFAULT '',  "
        qry = qry & " gy_ysmyung VARCHAR(50) DEFAULT '', "
        qry = qry & " gy_yongbup VARCHAR(100) DEFAULT '', "
        qry = qry & " gy_etc1 VARCHAR(255) DEFAULT '', "
        qry = qry & " gy_etc2 VARCHAR(255) DEFAULT '', "
        qry = qry & " gy_etc3 VARCHAR(255) DEFAULT '', "
        qry = qry & " gy_etc4 VARCHAR(255) DEFAULT '', "
        qry = qry & " gy_etc5 VARCHAR(255) DEFAULT '', "
        qry = qry & " gy_etc6 VARCHAR(255) DEFAULT '', "
        qry = qry & " gy_etc7 VARCHAR(255) DEFAULT '', "
        qry = qry & " gy_etc8 VARCHAR(255) DEFAULT '', "
        ' This is the same twelve-column key as the section ALTER above, written identically,
        ' including the missing space before gy_ymd, which SQL ignores.
        qry = qry & " PRIMARY KEY ( gy_week, gy_section, gy_saup, gy_weibgu, gy_chart, gy_yuhyung, gy_ackgubun, gy_inymd, gy_gidup,gy_ymd, gy_jinchal, gy_dup ))  "
        If WSREC.DBEtc = "4" Then
            qry = qry & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If
        DB_EXECUTE(myCon, qry, DbName)

    End Sub
    ''' <summary>
    ''' Only creates the op_ table. An existing table, whatever its columns, is left unchanged,
    ''' because there is no ALTER path.
    ''' </summary>
    Private Sub OpCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim qry As String = ""


        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        ' The test is the reverse of the other methods: only an empty schema result leads to any
        ' SQL.
        If dt.Rows.Count = 0 Then
            qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            qry = qry & " op_num VARCHAR(8) NOT NULL,  "
            qry = qry & " op_jupnum VARCHAR(8) NOT NULL, "
            qry = qry & " op_mcnum VARCHAR(5) NOT NULL, "
            qry = qry & " op_schasu VARCHAR(8) NOT NULL, "
            qry = qry & " op_tymd VARCHAR(8) NOT NULL, "
            qry = qry & " op_milyun VARCHAR(5) NOT NULL, "
            qry = qry & " op_gyobu VARCHAR(13) NOT NULL, "
            qry = qry & " op_julnum VARCHAR(3) NOT NULL, "
            qry = qry & " op_yoyangno VARCHAR(8) DEFAULT '', "
            qry = qry & " op_jinpart VARCHAR(60) DEFAULT '', "
            qry = qry & " op_suname VARCHAR(50) DEFAULT '',  "
            qry = qry & " op_weibgu VARCHAR(2) DEFAULT '', "
            qry = qry & " op_kumak1 DOUBLE DEFAULT 0, "
            qry = qry & " op_kumak2 DOUBLE DEFAULT 0, "
            ' op_sayu is TEXT with no default, so rows inserted without it hold NULL.
            qry = qry & " op_sayu TEXT, "
            qry = qry & " op_chumbu VARCHAR(2) DEFAULT '', "
            qry = qry & " op_balymd VARCHAR(8) DEFAULT '', "
            qry = qry & " op_user VARCHAR(10) DEFAULT '',  "
            qry = qry & " op_bunryu VARCHAR(1) DEFAULT '', "
            qry = qry & " op_saup VARCHAR(2) DEFAULT '', "
            qry = qry & " op_etc1 VARCHAR(60) DEFAULT '', "
            qry = qry & " op_etc2 VARCHAR(60) DEFAULT '', "
            qry = qry & " op_etc3 VARCHAR(60) DEFAULT '', "
            ' The eight-column key includes op_gyobu. A row is identified by number, receipt,
            ' institution, review round, date, period, gyobu and line number together.
            qry = qry & " PRIMARY KEY ( op_num, op_jupnum, op_mcnum, op_schasu, op_tymd, op_milyun, op_gyobu, op_julnum )) "
            If WSREC.DBEtc = "4" Then
                qry = qry & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, qry, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Manages a table with the same op_ column prefix as OpCreate but a different layout. It has
    ''' no op_gyobu column, so its key has seven columns. For an existing table it adds only the
    ''' op_saup group of columns.
    ''' </summary>
    Private Sub ReSimsaCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim qry As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            ' op_saup is the marker for four columns added together. A table that has op_saup is
            ' assumed to have op_etc1 through op_etc3 as well.
            If FieldExist(dt, "op_saup") = False Then
                ' No space is appended after the table name here. The separating space comes from
                ' the leading space of the next fragment.
                qry = " ALTER TABLE " & tbName
                qry = qry & " ADD COLUMN op_saup CHAR(2) DEFAULT '', "
                qry = qry & " ADD COLUMN op_etc1 VARCHAR(60) DEFAULT '', "
                qry = qry & " ADD COLUMN op_etc2 VARCHAR(60) DEFAULT '', "
                qry = qry & " ADD COLUMN op_etc3 VARCHAR(60) DEFAULT '' "
                DB_EXECUTE(myCon, qry, DbName)
            End If
        Else
            ' The column list holds op_saup and the three etc columns with the same definitions
            ' the ALTER above adds. A table created here is therefore skipped by that ALTER on
            ' later runs.
            qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            qry = qry & " op_num VARCHAR(8) NOT NULL, "
            qry = qry & " op_jupnum VARCHAR(8) NOT NULL , "
            qry = qry & " op_mcnum VARCHAR(5) NOT NULL, "
            qry = qry & " op_schasu VARCHAR(8) NOT NULL, "
            qry = qry & " op_tymd VARCHAR(8) NOT NULL, "
            qry = qry & " op_milyun VARCHAR(5) NOT NULL, "
            qry = qry & " op_julnum VARCHAR(3) NOT NULL, "
            qry = qry & " op_yoyangno VARCHAR(8) DEFAULT '', "
            qry = qry & " op_jinpart VARCHAR(60) DEFAULT '', "
            qry = qry & " op_suname VARCHAR(50) DEFAULT '',  "
            qry = qry & " op_weibgu VARCHAR(2) DEFAULT '', "
            ' The two amount columns have no default, so unlike OpCreate's op_ table they hold
            ' NULL when an insert omits them.
            qry = qry & " op_kumak1 DOUBLE, "
            qry = qry & " op_kumak2 DOUBLE ,  "
            qry = qry & " op_sayu TEXT, "
            qry = qry & " op_chumbu VARCHAR(2) DEFAULT '', "
            qry = qry & " op_balymd VARCHAR(8) DEFAULT '', "
            qry = qry & " op_user VARCHAR(10) DEFAULT '', "
            qry = qry & " op_bunryu VARCHAR(1) DEFAULT '', "
            qry = qry & " op_saup CHAR(2) DEFAULT '', "
            qry = qry & " op_etc1 VARCHAR(60) DEFAULT '', "
            qry = qry & " op_etc2 VARCHAR(60) DEFAULT '', "
            qry = qry & " op_etc3 VARCHAR(60) DEFAULT '', "
            ' Example: two rows that differ only in op_julnum are distinct, while two that match
            ' in all seven listed columns collide, whatever op_yoyangno or the amounts hold.
            qry = qry & " PRIMARY KEY ( op_num, op_jupnum, op_mcnum, op_schasu, op_tymd, op_milyun, op_julnum )) "
            If WSREC.DBEtc = "4" Then
                qry = qry & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, qry, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Only creates the f0101_ table. An existing table gets no upgrade, because only an empty
    ''' schema result leads to the CREATE.
    ''' </summary>
    Private Sub F0101Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim qry As String = ""
        Dim dt As DataTable

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            qry = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            qry = qry & " f0101_snum VARCHAR(4) NOT NULL, "
            qry = qry & " f0101_jupymd VARCHAR(8) NOT NULL, "
            qry = qry & " f0101_singubun VARCHAR(1) NOT NULL, "
            ' f0101_version is NOT NULL with no default, so every insert must supply it, even
            ' though it is not part of the key.
            qry = qry & " f0101_version VARCHAR(3) NOT NULL, "
            qry = qry & " f0101_yoyangnum VARCHAR(8) NOT NULL, "
            qry = qry & " f0101_jiwoncode VARCHAR(2) DEFAULT '', "
            qry = qry & " f0101_chamgo TEXT, "
            ' The key leaves out f0101_version and f0101_jiwoncode. Two rows with the same snum,
            ' jupymd, singubun and yoyangnum collide even if their versions differ.
            qry = qry & " PRIMARY KEY ( f0101_snum, f0101_jupymd, f0101_singubun, f0101_yoyangnum )) "
            ' Engine selection is the same as for every other table here. With WSREC.DBEtc at "4"
            ' the table is non-transactional Aria, so its writes cannot be rolled back with other
            ' tables' writes.
            If WSREC.DBEtc = "4" Then
                qry = qry & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, qry, DbName)
        End If
    End Sub

End Class
