' Each method brings one caller-named table to a fixed layout by reading its schema once through
' TableSchema_SetDataTable. If the table is missing it issues CREATE TABLE IF NOT EXISTS;
' otherwise, for some tables, it issues ALTER TABLE statements that add columns, change column
' types or add an index where the schema snapshot lacks them. Every statement goes through
' DB_EXECUTE on the caller's open MySqlConnection, and every CREATE appends Aria engine options
' when WSREC.DBEtc equals "4". The methods share nothing but that connection and setting, so they
' can run in any order. Repeated calls converge: once a table matches what the checks look for, a
' call executes nothing.
Partial Public Class clsConnection

    ''' <summary>
    ''' Keeps a table whose rows are identified by the six columns section, gubun, index, group,
    ''' lgroup and mgroup. An existing table is upgraded in three independent steps, all judged
    ''' against the one schema snapshot taken at the start. A table missing several features
    ''' therefore receives every applicable ALTER in the same call.
    ''' </summary>
    Private Sub GROUPBASECreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        ' An empty DataTable is the only sign that the table does not exist; any rows mean it
        ' exists, and only the upgrade branch runs.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            'Create Table
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' DbName and tbName are spliced into the statement unquoted, so they must be plain
            ' identifiers. IF NOT EXISTS keeps the statement harmless if the table appeared after
            ' the schema was read.
            Sql &= " gb_section VARCHAR(10) NOT NULL, "
            Sql &= " gb_gubun VARCHAR(2) NOT NULL, "
            Sql &= " gb_index VARCHAR(1) NOT NULL, "
            Sql &= " gb_group VARCHAR(10) NOT NULL, "
            Sql &= " gb_lgroup VARCHAR(10) NOT NULL, "
            Sql &= " gb_mgroup VARCHAR(10) NOT NULL, "
            Sql &= " gb_groupname VARCHAR(255) NOT NULL, "
            Sql &= " gb_lgroupname VARCHAR(255) NOT NULL, "
            Sql &= " gb_mgroupname VARCHAR(255) NOT NULL, "
            Sql &= " gb_username VARCHAR(20) NOT NULL, "
            Sql &= " gb_etc1 VARCHAR(255) NOT NULL, "
            Sql &= " gb_etc2 VARCHAR(255) NOT NULL, "
            Sql &= " gb_etc3 VARCHAR(255) NOT NULL, "
            ' The key spans all six code columns, so the same group, lgroup and mgroup codes may
            ' repeat under different section, gubun or index values. For example, rows with
            ' gb_section 'A' and 'B' and otherwise equal codes coexist.
            Sql &= " PRIMARY KEY ( gb_section, gb_gubun, gb_index, gb_group, gb_lgroup, gb_mgroup ), "
            ' emrgbindex lists the same columns in the same order as the primary key. The upgrade
            ' branch looks for it by this name, so renaming it here would make every later call on
            ' an existing table try to add it again.
            Sql &= " INDEX emrgbindex ( gb_section, gb_gubun, gb_index, gb_group, gb_lgroup, gb_mgroup )) "
            ' Table options follow the closing parenthesis of the column list, which is why that
            ' list ends with '))'. For any other DBEtc value the server's default engine is used.
            If WSREC.DBEtc = "4" Then Sql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        Else
            ' A missing gb_section marks the oldest layout. The column goes in FIRST with NOT NULL
            ' DEFAULT '00', so every existing row gets '00' and can take part in the new key. The
            ' primary key is dropped and re-added in the same statement because a key cannot be
            ' extended in place.
            If FieldExist(dt, "gb_section") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql &= " DROP PRIMARY KEY, "
                Sql &= " ADD gb_section VARCHAR(2) NOT NULL DEFAULT '00' FIRST, "
                ' The three name columns are restated as VARCHAR(255) NOT NULL in the same pass,
                ' so tables from that layout end up with the widths CREATE gives.
                Sql &= " MODIFY gb_groupname VARCHAR(255) NOT NULL, "
                Sql &= " MODIFY gb_lgroupname VARCHAR(255) NOT NULL, "
                Sql &= " MODIFY gb_mgroupname VARCHAR(255) NOT NULL, "
                Sql &= " ADD PRIMARY KEY ( gb_section, gb_gubun, gb_index, gb_group, gb_lgroup, gb_mgroup ) "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
            ' This step does not reread the schema, so it sees the type from before any ALTER
            ' above. A gb_gubun still at VARCHAR(2), as CREATE above defines it, is widened to
            ' VARCHAR(10) by the next call that finds the table.
            If Not FieldTypeExist(dt, "gb_gubun", "VARCHAR(10)") Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql &= " MODIFY gb_gubun VARCHAR(10) NOT NULL "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
            ' Adds emrgbindex when it is absent, rebuilding the primary key in the same ALTER so
            ' the table ends with both the key and the identically ordered index. When this step
            ' and the gb_section step both fire in one call, the key is rebuilt twice.
            If Not IndexExist(dt, "emrgbindex") Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql &= " DROP PRIMARY KEY, "
                Sql &= " ADD INDEX emrgbindex ( gb_section, gb_gubun, gb_index, gb_group, gb_lgroup, gb_mgroup ), "
                Sql &= " ADD PRIMARY KEY ( gb_section, gb_gubun, gb_index, gb_group, gb_lgroup, gb_mgroup ) "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps a table keyed by mc_code plus mc_jinchal, so one code can hold one row per jinchal
    ''' value. Non-key columns default to '' or '0', so an insert that omits them stores those
    ''' strings rather than NULL.
    ''' </summary>
    Private Sub McCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            'Create Table
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql &= " mc_code VARCHAR(8) NOT NULL , "
            Sql &= " mc_jinchal VARCHAR(2) NOT NULL  , "
            Sql &= " mc_hmcode VARCHAR(6) DEFAULT '', "
            Sql &= " mc_jungji VARCHAR(8) DEFAULT '', "
            Sql &= " mc_myung VARCHAR(255) DEFAULT '', "
            Sql &= " mc_username VARCHAR(20) DEFAULT '', "
            Sql &= " mc_chk VARCHAR(1) DEFAULT '', "
            Sql &= " mc_bu VARCHAR(2) DEFAULT '', "
            Sql &= " mc_etc1 VARCHAR(255) DEFAULT '', "
            Sql &= " mc_etc2 VARCHAR(255) DEFAULT '', "
            Sql &= " mc_etc3 VARCHAR(255) DEFAULT '', "
            ' From mc_grpcheck onward, the columns form the block that the upgrade branch adds as
            ' a unit: three level code and name pairs, then etc4 through etc10.
            Sql &= " mc_grpcheck VARCHAR(1) DEFAULT '0', "
            Sql &= " mc_lgroup VARCHAR(10) DEFAULT '', "
            Sql &= " mc_lgroupname VARCHAR(100) DEFAULT '', "
            Sql &= " mc_mgroup VARCHAR(10) DEFAULT '', "
            Sql &= " mc_mgroupname VARCHAR(100) DEFAULT '', "
            Sql &= " mc_sgroup VARCHAR(10) DEFAULT '', "
            Sql &= " mc_sgroupname VARCHAR(100) DEFAULT '', "
            Sql &= " mc_etc4 VARCHAR(255) DEFAULT '', "
            Sql &= " mc_etc5 VARCHAR(255) DEFAULT '', "
            Sql &= " mc_etc6 VARCHAR(255) DEFAULT '', "
            Sql &= " mc_etc7 VARCHAR(255) DEFAULT '', "
            Sql &= " mc_etc8 VARCHAR(255) DEFAULT '', "
            Sql &= " mc_etc9 VARCHAR(255) DEFAULT '', "
            Sql &= " mc_etc10 VARCHAR(255) DEFAULT '', "
            Sql &= " PRIMARY KEY ( mc_code, mc_jinchal ))  "
            If WSREC.DBEtc = "4" Then Sql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        Else
            ' mc_grpcheck stands in for all fourteen columns added below. Its absence triggers one
            ' ALTER that adds them together, with existing rows taking '0' for mc_grpcheck and ''
            ' for the rest. None of the other thirteen is checked on its own.
            If FieldExist(dt, "mc_grpcheck") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql &= " ADD mc_grpcheck VARCHAR(1) DEFAULT '0', "
                Sql &= " ADD mc_lgroup VARCHAR(10) DEFAULT '', "
                Sql &= " ADD mc_lgroupname VARCHAR(100) DEFAULT '', "
                Sql &= " ADD mc_mgroup VARCHAR(10) DEFAULT '', "
                Sql &= " ADD mc_mgroupname VARCHAR(100) DEFAULT '', "
                Sql &= " ADD mc_sgroup VARCHAR(10) DEFAULT '', "
                Sql &= " ADD mc_sgroupname VARCHAR(100) DEFAULT '', "
                Sql &= " ADD mc_etc4 VARCHAR(255) DEFAULT '', "
                Sql &= " ADD mc_etc5 VARCHAR(255) DEFAULT '', "
                Sql &= " ADD mc_etc6 VARCHAR(255) DEFAULT '', "
                Sql &= " ADD mc_etc7 VARCHAR(255) DEFAULT '', "
                Sql &= " ADD mc_etc8 VARCHAR(255) DEFAULT '', "
                Sql &= " ADD mc_etc9 VARCHAR(255) DEFAULT '', "
                Sql &= " ADD mc_etc10 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The key combines mce_code, mce_index, mce_yscode and the integer mce_dup. The same yscode
    ''' can therefore appear more than once under one code and index, for example with mce_dup 0 and
    ''' 1.
    ''' </summary>
    Private Sub MceCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            'Create Table
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql &= " mce_code  VARCHAR(8)  NOT NULL, "
            Sql &= " mce_index VARCHAR(1) NOT NULL, "
            Sql &= " mce_yscode VARCHAR(8) NOT NULL, "
            Sql &= " mce_dup int NOT NULL, "
            Sql &= " mce_yewe VARCHAR(2) DEFAULT '', "
            Sql &= " mce_gupyeo VARCHAR(1) DEFAULT '', "
            ' mce_ilto, mce_chongto and mce_haesu are text columns holding the string '0' by
            ' default, not numbers. Sorting or arithmetic on them in SQL works on characters
            ' unless they are cast.
            Sql &= " mce_ilto VARCHAR(8) DEFAULT '0',  "
            Sql &= " mce_chongto VARCHAR(3) DEFAULT '0', "
            Sql &= " mce_haesu VARCHAR(3) DEFAULT '0', "
            Sql &= " mce_yongbup VARCHAR(100) DEFAULT '', "
            Sql &= " mce_username VARCHAR(20) DEFAULT '', "
            Sql &= " mce_etc1 VARCHAR(255) DEFAULT '', "
            Sql &= " mce_etc2 VARCHAR(255) DEFAULT '', "
            Sql &= " mce_etc3 VARCHAR(255) DEFAULT '', "
            Sql &= " mce_chamgo VARCHAR(255) DEFAULT '', "
            Sql &= " mce_etc4 VARCHAR(255) DEFAULT '', "
            Sql &= " mce_etc5 VARCHAR(255) DEFAULT '', "
            Sql &= " mce_etc6 VARCHAR(255) DEFAULT '', "
            Sql &= " PRIMARY KEY ( mce_code, mce_index, mce_yscode, mce_dup ))  "
            If WSREC.DBEtc = "4" Then Sql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        Else
            ' Only mce_haesu is checked on an existing table. The MODIFY repeats DEFAULT '0'
            ' because MODIFY replaces the whole column definition, and an omitted default would be
            ' lost.
            If Not FieldTypeExist(dt, "mce_haesu", "VARCHAR(3)") Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql &= " MODIFY mce_haesu  VARCHAR(3) DEFAULT '0' "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keyed by cc_mccode, cc_gubun and the integer cc_dup, so several cc_myung entries can sit
    ''' under one code and gubun, told apart by cc_dup. An existing table is left exactly as found.
    ''' </summary>
    Private Sub MccCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            'Create Table
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql &= " cc_mccode VARCHAR(8)  NOT NULL, "
            Sql &= " cc_gubun VARCHAR(1) NOT NULL, "
            Sql &= " cc_dup INTEGER  NOT NULL, "
            Sql &= " cc_myung VARCHAR(255) DEFAULT '', "
            Sql &= " PRIMARY KEY ( cc_mccode, cc_gubun, cc_dup ))  "
            If WSREC.DBEtc = "4" Then Sql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Keyed by pt_post plus pt_no. PtIndex leads with pt_myung, so lookups by name, or by name
    ''' then post, can use an index. An existing table is not altered.
    ''' </summary>
    Public Sub PtCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            'Create Table
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql &= " pt_post VARCHAR(6) NOT NULL, "
            Sql &= " pt_no VARCHAR(3) NOT NULL, "
            Sql &= " pt_myung VARCHAR(255) DEFAULT '',  "
            Sql &= " pt_yakching VARCHAR(255) DEFAULT '',  "
            Sql &= " pt_sunwi CHAR(1) DEFAULT '',  "
            Sql &= " pt_username VARCHAR(20) DEFAULT '',  "
            Sql &= " pt_ri VARCHAR(255) DEFAULT '',  "
            Sql &= " pt_doseo VARCHAR(255) DEFAULT '',  "
            Sql &= " pt_apt VARCHAR(255) DEFAULT '',  "
            Sql &= " PRIMARY KEY ( pt_post, pt_no ), "
            Sql &= " INDEX PtIndex ( pt_myung, pt_post ))  "
            If WSREC.DBEtc = "4" Then Sql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub
    ''' <summary>
    ''' A single-column key on kt_code. On an existing table only kt_username is checked, and it is
    ''' brought to the VARCHAR(50) width that CREATE uses.
    ''' </summary>
    Public Sub KtCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            'Create Table
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql &= " kt_code  VARCHAR(4) NOT NULL, "
            Sql &= " kt_myung VARCHAR(100) DEFAULT '', "
            Sql &= " kt_kita VARCHAR(4) DEFAULT '', "
            Sql &= " kt_username VARCHAR(50) DEFAULT '', "
            Sql &= " PRIMARY KEY (kt_code))  "
            If WSREC.DBEtc = "4" Then Sql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        Else
            ' Example: a table holding kt_username as VARCHAR(20) fails this check and is widened
            ' to VARCHAR(50) with its '' default restated; one already at VARCHAR(50) is skipped.
            If Not FieldTypeExist(dt, "kt_username", "VARCHAR(50)") Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql &= " MODIFY kt_username VARCHAR(50) DEFAULT '' "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keyed by sk_code plus sk_ymd, so one code can hold several rows that differ by sk_ymd.
    ''' skIndex1 and skIndex2 lead with sk_kormyung and sk_engmyung and carry both key columns, so a
    ''' name search can return code and date from the index.
    ''' </summary>
    Private Sub SkCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            'Create Table
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql &= " sk_code VARCHAR(6) NOT NULL, "
            Sql &= " sk_ymd VARCHAR(8) NOT NULL, "
            Sql &= " sk_kormyung VARCHAR(255) DEFAULT '', "
            Sql &= " sk_engmyung VARCHAR(255) DEFAULT '', "
            Sql &= " sk_chcode VARCHAR(6) DEFAULT '', "
            Sql &= " sk_kwamok VARCHAR(2) DEFAULT '', "
            Sql &= " sk_mansung VARCHAR(1) DEFAULT '', "
            Sql &= " sk_specialcode VARCHAR(4) DEFAULT '', "
            Sql &= " sk_jungji VARCHAR(8) DEFAULT '', "
            Sql &= " sk_username VARCHAR(20) DEFAULT '', "
            Sql &= " sk_imperfect VARCHAR(1) DEFAULT '0', "
            Sql &= " sk_sex VARCHAR(1) DEFAULT '', "
            Sql &= " sk_etc1 VARCHAR(255) DEFAULT '', "
            Sql &= " sk_etc2 VARCHAR(255) DEFAULT '', "
            Sql &= " sk_etc3 VARCHAR(255) DEFAULT '', "
            Sql &= " sk_agemax VARCHAR(3) DEFAULT '', "
            Sql &= " sk_agemin VARCHAR(3) DEFAULT '', "
            Sql &= " sk_notmain VARCHAR(1) DEFAULT '0', "
            Sql &= " sk_etc4 VARCHAR(255) DEFAULT '', "
            Sql &= " sk_etc5 VARCHAR(255) DEFAULT '', "
            Sql &= " sk_etc6 VARCHAR(255) DEFAULT '', "
            Sql &= " PRIMARY KEY (sk_code, sk_ymd ), "
            Sql &= " INDEX skIndex1 ( sk_kormyung, sk_code, sk_ymd ), "
            Sql &= " INDEX skIndex2 ( sk_engmyung, sk_code, sk_ymd )) "
            If WSREC.DBEtc = "4" Then Sql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        Else
            ' Three upgrade steps follow, all judged on the starting snapshot. sk_agemax stands in
            ' for itself and for sk_agemin, which are added together with '' defaults.
            If FieldExist(dt, "sk_agemax") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql &= " ADD sk_agemax VARCHAR(3) DEFAULT '', "
                Sql &= " ADD sk_agemin VARCHAR(3) DEFAULT '' "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
            ' sk_kormyung is accepted at either VARCHAR(200) or VARCHAR(255). Any other type, for
            ' example VARCHAR(50), sets both name columns to VARCHAR(200). sk_engmyung has no
            ' check of its own: if sk_kormyung is VARCHAR(50) and sk_engmyung is VARCHAR(255),
            ' sk_engmyung also becomes VARCHAR(200).
            If Not FieldTypeExist(dt, "sk_kormyung", "VARCHAR(200)") AndAlso Not FieldTypeExist(dt, "sk_kormyung", "VARCHAR(255)") Then
                Sql = " ALTER TABLE " & tbName & " "
                Sql &= " MODIFY sk_kormyung VARCHAR(200) DEFAULT '', "
                Sql &= " MODIFY sk_engmyung VARCHAR(200) DEFAULT '' "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
            ' sk_notmain stands in for the four columns added with it. Existing rows get '0' for
            ' sk_notmain and '' for sk_etc4 through sk_etc6.
            If FieldExist(dt, "sk_notmain") = False Then
                Sql = " ALTER TABLE " & tbName & " "
                Sql &= " ADD sk_notmain VARCHAR(1) DEFAULT '0', "
                Sql &= " ADD sk_etc4 VARCHAR(255) DEFAULT '', "
                Sql &= " ADD sk_etc5 VARCHAR(255) DEFAULT '', "
                Sql &= " ADD sk_etc6 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same sk_ column names as SkCreate's table but keys on sk_code plus sk_jinchal
    ''' rather than a date, with name columns at VARCHAR(50). Its two indexes follow the same
    ''' name-first pattern. An existing table is not altered.
    ''' </summary>
    Private Sub SkQueryCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            'Create Table
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql &= " sk_code VARCHAR(6) NOT NULL, "
            Sql &= " sk_jinchal VARCHAR(2) NOT NULL, "
            Sql &= " sk_kormyung VARCHAR(50) DEFAULT '', "
            Sql &= " sk_engmyung VARCHAR(50) DEFAULT '', "
            Sql &= " sk_chcode VARCHAR(6) DEFAULT '', "
            Sql &= " sk_kwamok VARCHAR(2) DEFAULT '',  "
            Sql &= " sk_username VARCHAR(20) DEFAULT '', "
            Sql &= " PRIMARY KEY ( sk_code, sk_jinchal ), "
            Sql &= " INDEX skIndex1 ( sk_kormyung, sk_code, sk_jinchal ), "
            Sql &= " INDEX skIndex2 ( sk_engmyung, sk_code, sk_jinchal )) "
            If WSREC.DBEtc = "4" Then Sql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Keyed by skn_code, skn_ymd and the integer skn_ilyun, so one code and date can carry several
    ''' name rows, for example with skn_ilyun 1 and 2. An existing table is not altered.
    ''' </summary>
    Private Sub SkNamesCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            'Create Table
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql &= " skn_code VARCHAR(6) NOT NULL, "
            Sql &= " skn_ymd VARCHAR(8) NOT NULL, "
            Sql &= " skn_ilyun INTEGER NOT NULL, "
            Sql &= " skn_kormyung VARCHAR(255) DEFAULT '', "
            Sql &= " skn_engmyung VARCHAR(255) DEFAULT '', "
            Sql &= " skn_etc1 VARCHAR(255) DEFAULT '', "
            Sql &= " skn_etc2 VARCHAR(255) DEFAULT '', "
            Sql &= " skn_etc3 VARCHAR(255) DEFAULT '', "
            Sql &= " PRIMARY KEY ( skn_code, skn_ymd, skn_ilyun ))  "
            If WSREC.DBEtc = "4" Then Sql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Keyed by so_code plus so_gubun, so one code can hold one row per gubun value. An existing
    ''' table is left as found.
    ''' </summary>
    Private Sub SoCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql &= " so_code  VARCHAR(11) NOT NULL , "
            Sql &= " so_gubun VARCHAR(1) NOT NULL  , "
            Sql &= " so_name VARCHAR(100) DEFAULT '', "
            Sql &= " so_myung VARCHAR(255) DEFAULT '', "
            Sql &= " so_username VARCHAR(20) DEFAULT '', "
            Sql &= " so_etc1 VARCHAR(255) DEFAULT '', "
            Sql &= " so_etc2 VARCHAR(255) DEFAULT '', "
            Sql &= " so_etc3 VARCHAR(255) DEFAULT '', "
            Sql &= " PRIMARY KEY ( so_code, so_gubun ))  "
            If WSREC.DBEtc = "4" Then Sql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Keyed by ye_mcode plus ye_chasu. ye_sterm and ye_eterm are DOUBLE with default 0, so a row
    ''' inserted without them reads 0 for both. There is no upgrade branch.
    ''' </summary>
    Private Sub YeCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            'Create Table
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql &= " ye_mcode VARCHAR(2) NOT NULL , "
            Sql &= " ye_chasu VARCHAR(1) NOT NULL  , "
            Sql &= " ye_sterm DOUBLE DEFAULT 0, "
            Sql &= " ye_eterm DOUBLE DEFAULT 0, "
            Sql &= " ye_danwi VARCHAR(10) DEFAULT '', "
            Sql &= " ye_chamgo VARCHAR(100) DEFAULT '', "
            Sql &= " ye_username VARCHAR(20) DEFAULT '', "
            Sql &= " PRIMARY KEY ( ye_mcode, ye_chasu ))   "
            If WSREC.DBEtc = "4" Then Sql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub
    ''' <summary>
    ''' The four-column key on yb_chart, yb_ymd, yb_mcode and yb_chasu allows one row per mcode and
    ''' chasu pair for each chart and date. An existing table is not altered.
    ''' </summary>
    Private Sub YbCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql &= " yb_chart VARCHAR(8) NOT NULL, "
            Sql &= " yb_ymd  VARCHAR(8) NOT NULL, "
            Sql &= " yb_mcode VARCHAR(8) NOT NULL, "
            Sql &= " yb_chasu VARCHAR(1) NOT NULL, "
            Sql &= " yb_yscode VARCHAR(8) DEFAULT '', "
            Sql &= " yb_ysmyung VARCHAR(100) DEFAULT '', "
            Sql &= " yb_username VARCHAR(20) DEFAULT '', "
            Sql &= " PRIMARY KEY ( yb_chart, yb_ymd, yb_mcode, yb_chasu ))   "
            If WSREC.DBEtc = "4" Then Sql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' A single-column key on sm_code. sm_ibdanga, sm_bodanga and sm_ildanga are DOUBLE.
    ''' sm_kibonjego, sm_maxsu, sm_minsu, sm_lastibsu and sm_lastibdanga are text defaulting to '0',
    ''' so numeric comparisons on them in SQL need a cast.
    ''' </summary>
    Private Sub SmCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql &= " sm_code VARCHAR(8) NOT NULL  , "
            Sql &= " sm_myung VARCHAR(100) DEFAULT '', "
            Sql &= " sm_size VARCHAR(20) DEFAULT '', "
            Sql &= " sm_kibonjego VARCHAR(5) DEFAULT '0', "
            Sql &= " sm_maxdanwi VARCHAR(15) DEFAULT '', "
            Sql &= " sm_maxsu VARCHAR(8) DEFAULT '0', "
            Sql &= " sm_kibondanwi VARCHAR(15) DEFAULT '', "
            Sql &= " sm_mindanwi VARCHAR(15) DEFAULT '', "
            Sql &= " sm_minsu VARCHAR(8) DEFAULT '0' , "
            Sql &= " sm_ibdanga DOUBLE DEFAULT 0, "
            Sql &= " sm_bodanga DOUBLE DEFAULT 0, "
            Sql &= " sm_ildanga DOUBLE DEFAULT 0, "
            Sql &= " sm_yongdo VARCHAR(20) DEFAULT '', "
            Sql &= " sm_sungbun VARCHAR(20) DEFAULT '', "
            Sql &= " sm_gmcode VARCHAR(5) DEFAULT '', "
            Sql &= " sm_stymd  VARCHAR(8) DEFAULT '', "
            Sql &= " sm_ltymd VARCHAR(8) DEFAULT '', "
            Sql &= " sm_lastib VARCHAR(5) DEFAULT '', "
            Sql &= " sm_lastibsu VARCHAR(5) DEFAULT '0', "
            Sql &= " sm_lastibdanga VARCHAR(8) DEFAULT '0', "
            Sql &= " sm_lastibdanwi VARCHAR(15) DEFAULT '', "
            Sql &= " sm_memo VARCHAR(255) DEFAULT '', "
            Sql &= " sm_username VARCHAR(20) DEFAULT '', "
            ' The etc columns of this table are VARCHAR(60), narrower than the VARCHAR(255) etc
            ' columns elsewhere in this class.
            Sql &= " sm_etc1 VARCHAR(60) DEFAULT '',  "
            Sql &= " sm_etc2 VARCHAR(60) DEFAULT '', "
            Sql &= " sm_etc3 VARCHAR(60) DEFAULT '', "
            Sql &= " sm_etc4 VARCHAR(60) DEFAULT '', "
            Sql &= " sm_etc5 VARCHAR(60) DEFAULT '',  "
            Sql &= " PRIMARY KEY ( sm_code ))  "
            If WSREC.DBEtc = "4" Then Sql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Keyed by jn_code plus jn_gubun. jn_myung is TEXT with no DEFAULT clause, so an insert that
    ''' omits it stores NULL rather than '', and its length is not capped at 255 characters like the
    ''' VARCHAR name columns.
    ''' </summary>
    Private Sub KJnCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql &= " jn_code VARCHAR(10) NOT NULL, "
            Sql &= " jn_gubun VARCHAR(2) NOT NULL, "
            Sql &= " jn_myung TEXT, "
            Sql &= " jn_username VARCHAR(20) DEFAULT '', "
            Sql &= " PRIMARY KEY ( jn_code, jn_gubun )) "
            If WSREC.DBEtc = "4" Then Sql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub

End Class
