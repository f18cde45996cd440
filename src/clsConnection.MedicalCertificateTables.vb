' Brings seven record tables to a known schema on a MySQL-family server, with one private method
' per table, each taking an open connection, a database name and a table name. Every method
' follows the same path. It reads the table's column schema through TableSchema_SetDataTable. When
' that schema comes back empty, it issues a CREATE TABLE built by string concatenation. Otherwise
' it runs ALTER TABLE steps only where FieldExist or FieldTypeExist report a column absent or of
' another type. All statements go through DB_EXECUTE, and the shared WSREC.DBEtc setting decides
' whether new tables get an explicit Aria engine clause.
Option Strict Off
Option Explicit On

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the request table, or on an existing table adds request_enctype and widens
    ''' request_sujumin; any column renamed here also has to change wherever other code reads or
    ''' writes this table.
    ''' </summary>
    Private Sub RequestCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""
        Dim dt As New DataTable
        ' The schema lookup decides the branch below, so dt holds whatever this call returns for
        ' DbName and tbName.
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        ' An empty schema result takes the CREATE path; any rows at all mean only the upgrade
        ' checks run, so a table lacking columns other than the ones checked there is left as it
        ' is.
        If dt.Rows.Count = 0 Then
            ' DbName and tbName are spliced in unquoted, so both must be plain identifiers; IF NOT
            ' EXISTS makes the statement a no-op when the table exists but the lookup returned no
            ' rows, and in that case no upgrade runs on this call either.
            SQL = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & "("
            ' request_num is the only NOT NULL column; every other VARCHAR defaults to '' except
            ' request_enctype, which defaults to 'Y'.
            SQL = SQL & " request_num VARCHAR(10) NOT NULL, "
            SQL = SQL & " request_chartnum VARCHAR(8) DEFAULT '', "
            SQL = SQL & " request_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " request_sujumin VARCHAR(48) DEFAULT '', "
            SQL = SQL & " request_sutel VARCHAR(15) DEFAULT '', "
            SQL = SQL & " request_supost VARCHAR(6) DEFAULT '', "
            SQL = SQL & " request_subunji VARCHAR(100) DEFAULT '', "
            SQL = SQL & " request_fromymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " request_toymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " request_kwamok VARCHAR(2) DEFAULT '', "
            ' TEXT columns get no DEFAULT clause, so rows inserted without them hold NULL rather
            ' than ''.
            SQL = SQL & " request_byongname TEXT, "
            SQL = SQL & " request_views TEXT, "
            SQL = SQL & " request_balhang VARCHAR(8) DEFAULT '', "
            SQL = SQL & " request_meonheo VARCHAR(10) DEFAULT '', "
            SQL = SQL & " request_doctorname VARCHAR(10) DEFAULT '', "
            SQL = SQL & " request_jinchal VARCHAR(2) DEFAULT '', "
            SQL = SQL & " request_user VARCHAR(10) DEFAULT '', "
            SQL = SQL & " request_code1 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " request_code2 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " request_code3 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " request_code4 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " request_code5 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " request_code6 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " request_code7 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " request_code8 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " request_code9 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " request_code10 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " request_check VARCHAR(1) DEFAULT '', "
            ' New tables start with request_enctype 'Y' for every insert that omits it; the
            ' absence of this same column is what the Else branch uses to recognise a table that
            ' predates it.
            SQL = SQL & " request_enctype VARCHAR(1) DEFAULT 'Y', "
            SQL = SQL & " PRIMARY KEY(request_num), "
            ' Both keys lead with request_num: the primary key makes it unique, and the secondary
            ' index named "name" covers lookups by number plus chart number.
            SQL = SQL & " INDEX name(request_num,request_chartnum)) "
            ' The engine clause must follow the closing parenthesis of the column list; when
            ' WSREC.DBEtc is anything other than "4" no ENGINE is given and the server's default
            ' engine applies. Aria with Transactional=0 is MariaDB syntax that turns off Aria's
            ' crash-safe logging for the table.
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)
        Else
            ' Only the presence of request_enctype is checked, so the sujumin change below is tied
            ' to it: a table that already has request_enctype is never modified here, whatever its
            ' request_sujumin type.
            If FieldExist(dt, "request_enctype") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD request_enctype VARCHAR(1) DEFAULT 'Y', "
                ' ADD and MODIFY run as one ALTER statement, and existing rows receive 'Y' in the
                ' new column from its default. Under strict SQL mode, NOT NULL requires
                ' request_sujumin to hold no NULLs already; VARCHAR(48) matches the width used at
                ' creation.
                SQL = SQL & " MODIFY request_sujumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates or upgrades the born table with the same pattern, widening born_motherjumin on
    ''' upgrade.
    ''' </summary>
    Private Sub BornCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""
        Dim dt As New DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " born_num VARCHAR(10) NOT NULL, "
            SQL = SQL & " born_chartnum VARCHAR(8) DEFAULT '', "
            SQL = SQL & " born_saupkiho VARCHAR(2) DEFAULT '', "
            SQL = SQL & " born_mothername VARCHAR(50) DEFAULT '', "
            SQL = SQL & " born_motherjumin VARCHAR(48) DEFAULT '', "
            SQL = SQL & " born_motherborn VARCHAR(8) DEFAULT '', "
            SQL = SQL & " born_motherpost VARCHAR(6) DEFAULT '', "
            SQL = SQL & " born_motherjikup VARCHAR(20) DEFAULT '', "
            SQL = SQL & " born_fathername VARCHAR(50) DEFAULT '', "
            SQL = SQL & " born_fatherborn VARCHAR(8) DEFAULT '', "
            SQL = SQL & " born_fatherjikup VARCHAR(20) DEFAULT '', "
            SQL = SQL & " born_jangsopost VARCHAR(6) DEFAULT '', "
            SQL = SQL & " born_jangso VARCHAR(10) DEFAULT '', "
            SQL = SQL & " born_kitajangso VARCHAR(50) DEFAULT '', "
            SQL = SQL & " born_jangsomyung VARCHAR(20) DEFAULT '', "
            SQL = SQL & " born_ymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " born_hm VARCHAR(4) DEFAULT '', "
            SQL = SQL & " born_gender VARCHAR(2) DEFAULT '', "
            SQL = SQL & " born_babyname VARCHAR(10) DEFAULT '', "
            SQL = SQL & " born_gigan VARCHAR(2) DEFAULT '', "
            SQL = SQL & " born_health VARCHAR(40) DEFAULT '', "
            SQL = SQL & " born_weight VARCHAR(6) DEFAULT '', "
            SQL = SQL & " born_height VARCHAR(6) DEFAULT '', "
            SQL = SQL & " born_embryonumber VARCHAR(2) DEFAULT '', "
            SQL = SQL & " born_sunwi VARCHAR(2) DEFAULT '', "
            ' born_bornnumber is the one column in this table with neither NOT NULL nor a DEFAULT,
            ' so it holds NULL, not '', when an insert omits it.
            SQL = SQL & " born_bornnumber VARCHAR(2), "
            SQL = SQL & " born_bornmale VARCHAR(2) DEFAULT '', "
            SQL = SQL & " born_bornfemale VARCHAR(2) DEFAULT '', "
            SQL = SQL & " born_stillbirth VARCHAR(2) DEFAULT '', "
            SQL = SQL & " born_deadmale VARCHAR(2) DEFAULT '', "
            SQL = SQL & " born_deadfemale VARCHAR(2) DEFAULT '', "
            SQL = SQL & " born_bulsang VARCHAR(2) DEFAULT '', "
            SQL = SQL & " born_totalbaby VARCHAR(2) DEFAULT '', "
            SQL = SQL & " born_survivor VARCHAR(2) DEFAULT '', "
            SQL = SQL & " born_death VARCHAR(2) DEFAULT '', "
            SQL = SQL & " born_sasan VARCHAR(2) DEFAULT '', "
            SQL = SQL & " born_balhang VARCHAR(8) DEFAULT '', "
            SQL = SQL & " born_meonheo VARCHAR(10) DEFAULT '', "
            SQL = SQL & " born_doctorname VARCHAR(10) DEFAULT '', "
            SQL = SQL & " born_yuhyung VARCHAR(2) DEFAULT '', "
            SQL = SQL & " born_user VARCHAR(10) DEFAULT '', "
            SQL = SQL & " born_enctype VARCHAR(1) DEFAULT 'Y', "
            SQL = SQL & " PRIMARY KEY(born_num), "
            ' The trailing "))" closes both the index column list and the table's column list, so
            ' the optional engine clause lands after the table definition.
            SQL = SQL & " INDEX name(born_num,born_chartnum)) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)
        Else
            ' As in RequestCreate, a single statement gives existing rows 'Y' and makes
            ' born_motherjumin VARCHAR(48) NOT NULL; it runs only when born_enctype is missing.
            If FieldExist(dt, "born_enctype") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD born_enctype VARCHAR(1) DEFAULT 'Y', "
                SQL = SQL & " MODIFY born_motherjumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates or upgrades the jnsamang table with the same pattern, widening jnsamang_jumin on
    ''' upgrade.
    ''' </summary>
    Private Sub SamangCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""
        Dim dt As New DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " jnsamang_num VARCHAR(10) NOT NULL, "
            SQL = SQL & " jnsamang_chartnum VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnsamang_saupkiho VARCHAR(2) DEFAULT '', "
            SQL = SQL & " jnsamang_name VARCHAR(50) DEFAULT '', "
            SQL = SQL & " jnsamang_jumin VARCHAR(48) DEFAULT '', "
            SQL = SQL & " jnsamang_realborn VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnsamang_post VARCHAR(6) DEFAULT '', "
            SQL = SQL & " jnsamang_subunji VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jnsamang_jikup VARCHAR(20) DEFAULT '', "
            SQL = SQL & " jnsamang_tel VARCHAR(20) DEFAULT '', "
            SQL = SQL & " jnsamang_bonjukpost VARCHAR(6) DEFAULT '', "
            SQL = SQL & " jnsamang_bonjukjuso VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jnsamang_balymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnsamang_balhm VARCHAR(4) DEFAULT '', "
            SQL = SQL & " jnsamang_samangymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnsamang_samanghm VARCHAR(4) DEFAULT '', "
            SQL = SQL & " jnsamang_jangsopost VARCHAR(6) DEFAULT '', "
            SQL = SQL & " jnsamang_jangsobunji VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jnsamang_jangsomyung VARCHAR(20) DEFAULT '', "
            SQL = SQL & " jnsamang_kitajangso VARCHAR(20) DEFAULT '', "
            SQL = SQL & " jnsamang_samanggubun VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jnsamang_weingubun VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jnsamang_jikupsain VARCHAR(50) DEFAULT '', "
            SQL = SQL & " jnsamang_junggansain VARCHAR(50) DEFAULT '', "
            SQL = SQL & " jnsamang_sunhangsain VARCHAR(50) DEFAULT '', "
            SQL = SQL & " jnsamang_gigan VARCHAR(4) DEFAULT '', "
            SQL = SQL & " jnsamang_sinchesahang VARCHAR(50) DEFAULT '', "
            SQL = SQL & " jnsamang_susulso VARCHAR(100) DEFAULT '', "
            SQL = SQL & " jnsamang_susulymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnsamang_heabuso VARCHAR(100) DEFAULT '', "
            SQL = SQL & " jnsamang_sagoymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnsamang_sagohm VARCHAR(4) DEFAULT '', "
            SQL = SQL & " jnsamang_sagogubun VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jnsamang_jasal VARCHAR(50) DEFAULT '', "
            SQL = SQL & " jnsamang_kitasago VARCHAR(50) DEFAULT '', "
            SQL = SQL & " jnsamang_sagojangsopost VARCHAR(6) DEFAULT '', "
            SQL = SQL & " jnsamang_sagojangsobunji VARCHAR(80) DEFAULT '', "
            ' At VARCHAR(1), a longer value is truncated with a warning or rejected under strict
            ' SQL mode.
            SQL = SQL & " jnsamang_sagojangsomyung VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jnsamang_kitasagojangso VARCHAR(50) DEFAULT '', "
            SQL = SQL & " jnsamang_sagosanghang VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jnsamang_balhang VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnsamang_jinchal VARCHAR(2) DEFAULT '', "
            SQL = SQL & " jnsamang_meonheo VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jnsamang_doctorname VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jnsamang_yuhyung VARCHAR(2) DEFAULT '', "
            SQL = SQL & " jnsamang_username VARCHAR(20) DEFAULT '', "
            SQL = SQL & " jnsamang_enctype VARCHAR(1) DEFAULT 'Y', "
            SQL = SQL & " PRIMARY KEY ( jnsamang_num ), "
            ' The secondary index here takes three columns, adding jnsamang_saupkiho after number
            ' and chart number, so it serves lookups filtered on those columns in that order.
            SQL = SQL & " INDEX name ( jnsamang_num, jnsamang_chartnum, jnsamang_saupkiho )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)
        Else
            If FieldExist(dt, "jnsamang_enctype") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD jnsamang_enctype VARCHAR(1) DEFAULT 'Y', "
                SQL = SQL & " MODIFY jnsamang_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates or upgrades the jnbyongsa table the same way, widening jnbyongsa_sujumin on upgrade.
    ''' </summary>
    Private Sub ByongsaCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""
        Dim dt As New DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " jnbyongsa_num VARCHAR(10) NOT NULL, "
            SQL = SQL & " jnbyongsa_chartnum VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnbyongsa_ymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnbyongsa_saupkiho VARCHAR(2) DEFAULT '', "
            SQL = SQL & " jnbyongsa_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " jnbyongsa_sujumin VARCHAR(48) DEFAULT '', "
            SQL = SQL & " jnbyongsa_sutel VARCHAR(15) DEFAULT '', "
            SQL = SQL & " jnbyongsa_supost VARCHAR(6) DEFAULT '', "
            SQL = SQL & " jnbyongsa_subunji VARCHAR(100) DEFAULT '', "
            SQL = SQL & " jnbyongsa_sujikup VARCHAR(20) DEFAULT '', "
            SQL = SQL & " jnbyongsa_byongname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " jnbyongsa_balymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnbyongsa_jangso VARCHAR(50) DEFAULT '', "
            SQL = SQL & " jnbyongsa_chojin VARCHAR(8) DEFAULT '', "
            ' jnbyongsa_cause and jnbyongsa_chiryo are capped at 240 characters while several
            ' related fields use TEXT; longer inserts are truncated or rejected depending on SQL
            ' mode.
            SQL = SQL & " jnbyongsa_cause VARCHAR(240) DEFAULT '', "
            SQL = SQL & " jnbyongsa_views TEXT, "
            SQL = SQL & " jnbyongsa_chiryo VARCHAR(240) DEFAULT '', "
            SQL = SQL & " jnbyongsa_exercise TEXT, "
            SQL = SQL & " jnbyongsa_gigan VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jnbyongsa_kita VARCHAR(50) DEFAULT '', "
            SQL = SQL & " jnbyongsa_affterviews TEXT, "
            SQL = SQL & " jnbyongsa_affterchiryo TEXT, "
            SQL = SQL & " jnbyongsa_checklist VARCHAR(50) DEFAULT '', "
            SQL = SQL & " jnbyongsa_balhang VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnbyongsa_meonheo VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jnbyongsa_doctorname VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jnbyongsa_yuhyung VARCHAR(2) DEFAULT '', "
            SQL = SQL & " jnbyongsa_username VARCHAR(20) DEFAULT '', "
            SQL = SQL & " jnbyongsa_enctype VARCHAR(1) DEFAULT 'Y', "
            SQL = SQL & " PRIMARY KEY ( jnbyongsa_num ), "
            SQL = SQL & " INDEX name ( jnbyongsa_num, jnbyongsa_chartnum )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)
        Else
            ' The upgrade is again keyed only to the enctype column, and it also widens
            ' jnbyongsa_sujumin to VARCHAR(48) NOT NULL in the same statement.
            If FieldExist(dt, "jnbyongsa_enctype") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD jnbyongsa_enctype VARCHAR(1) DEFAULT 'Y', "
                SQL = SQL & " MODIFY jnbyongsa_sujumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates or upgrades the jnwhakin table; unlike the other methods, its primary key is
    ''' composite over jnwhakin_gubun1 and jnwhakin_num, and its upgrade path has three separate
    ''' steps run in order against the schema read once at entry.
    ''' </summary>
    Private Sub JnWhakinCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""
        Dim dt As New DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " jnwhakin_num VARCHAR(10) NOT NULL, "
            SQL = SQL & " jnwhakin_chartnum VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnwhakin_ymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnwhakin_saupkiho VARCHAR(2) DEFAULT '', "
            SQL = SQL & " jnwhakin_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " jnwhakin_sujumin VARCHAR(48) DEFAULT '', "
            SQL = SQL & " jnwhakin_sutel VARCHAR(15) DEFAULT '', "
            SQL = SQL & " jnwhakin_supost VARCHAR(6) DEFAULT '', "
            SQL = SQL & " jnwhakin_subunji VARCHAR(100) DEFAULT '', "
            SQL = SQL & " jnwhakin_check VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jnwhakin_byongname TEXT, "
            SQL = SQL & " jnwhakin_chiryo TEXT, "
            SQL = SQL & " jnwhakin_fromib VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnwhakin_toib VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnwhakin_fromtong VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnwhakin_totong VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnwhakin_bigo VARCHAR(240) DEFAULT '', "
            SQL = SQL & " jnwhakin_gubun VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jnwhakin_balhang VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jnwhakin_meonheo VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jnwhakin_doctorname VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jnwhakin_username VARCHAR(20) DEFAULT '', "
            SQL = SQL & " jnwhakin_yuhyung VARCHAR(2) DEFAULT '', "
            SQL = SQL & " jnwhakin_skcode1 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jnwhakin_skcode2 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jnwhakin_skcode3 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jnwhakin_skcode4 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jnwhakin_skcode5 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jnwhakin_skcode6 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jnwhakin_skcode7 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jnwhakin_skcode8 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jnwhakin_skcode9 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jnwhakin_skcode10 VARCHAR(10) DEFAULT '', "
            ' Created as VARCHAR(4) with default '0'; being part of the primary key makes it
            ' implicitly NOT NULL, so an insert that omits it stores '0'.
            SQL = SQL & " jnwhakin_gubun1 VARCHAR(4) DEFAULT '0', "
            SQL = SQL & " jnwhakin_enctype VARCHAR(1) DEFAULT 'Y', "
            ' With jnwhakin_gubun1 first in the key, the same jnwhakin_num may appear once per
            ' jnwhakin_gubun1 value, e.g. number '0000000001' can exist under both '0' and '1'.
            SQL = SQL & " PRIMARY KEY ( jnwhakin_gubun1, jnwhakin_num ), "
            SQL = SQL & " INDEX name ( jnwhakin_num, jnwhakin_chartnum )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)

        Else
            ' Step one adds the key column to tables that predate it, and this ALTER qualifies the
            ' table with DbName. Existing rows all get '0', which keeps (gubun1, num) unique as
            ' long as num was unique before.
            If FieldExist(dt, "jnwhakin_gubun1") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD jnwhakin_gubun1 VARCHAR(4) DEFAULT '0' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' Step two: dt still reflects the schema read at entry, not the ADD just executed, so
            ' a table that lacked jnwhakin_gubun1 reaches this check in the same call; a table
            ' created above with VARCHAR(4) reaches it on a later call.
            If FieldTypeExist(dt, "jnwhakin_gubun1", "VARCHAR(2)") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                ' Dropping and re-adding the primary key inside one ALTER means the table is never
                ' left without a key between the two, and the re-added key fixes column order as
                ' (jnwhakin_gubun1, jnwhakin_num).
                SQL = SQL & " DROP PRIMARY KEY, "
                ' Narrowing to VARCHAR(2) keeps the '0' default valid; any stored value longer
                ' than two characters would not fit and, under strict SQL mode, makes the whole
                ' statement fail.
                SQL = SQL & " MODIFY jnwhakin_gubun1 VARCHAR(2) NOT NULL DEFAULT '0', "
                SQL = SQL & " ADD PRIMARY KEY ( jnwhakin_gubun1, jnwhakin_num ) "
                DB_EXECUTE(myCon, SQL, DbName)

            End If
            ' Step three, independent of the first two: it adds the enctype column with 'Y' for
            ' existing rows and widens jnwhakin_sujumin, as in the other tables.
            If FieldExist(dt, "jnwhakin_enctype") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD jnwhakin_enctype VARCHAR(1) DEFAULT 'Y', "
                SQL = SQL & " MODIFY jnwhakin_sujumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates or upgrades the jang table; its chart column is jang_chart rather than the _chartnum
    ''' used in the other tables, and the column widened on upgrade is jang_jumin.
    ''' </summary>
    Private Sub JangCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""
        Dim dt As New DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " jang_num VARCHAR(10) NOT NULL, "
            SQL = SQL & " jang_chart VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jang_yuhyung VARCHAR(2) DEFAULT '', "
            SQL = SQL & " jang_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " jang_jumin VARCHAR(48) DEFAULT '', "
            SQL = SQL & " jang_tel VARCHAR(15) DEFAULT '', "
            SQL = SQL & " jang_post VARCHAR(6) DEFAULT '', "
            SQL = SQL & " jang_juso VARCHAR(100) DEFAULT '', "
            SQL = SQL & " jang_suymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jang_choymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jang_jangymd VARCHAR(8) DEFAULT '', "
            ' jang_neyong1 to jang_neyong5 are TEXT without a DEFAULT and so hold NULL when
            ' omitted; the left/right columns below are capped at five characters.
            SQL = SQL & " jang_neyong1 TEXT, "
            SQL = SQL & " jang_neyong2 TEXT, "
            SQL = SQL & " jang_neyong3 TEXT, "
            SQL = SQL & " jang_jleft VARCHAR(5) DEFAULT '', "
            SQL = SQL & " jang_jright VARCHAR(5) DEFAULT '', "
            SQL = SQL & " jang_gleft VARCHAR(5) DEFAULT '', "
            SQL = SQL & " jang_gright VARCHAR(5) DEFAULT '', "
            SQL = SQL & " jang_left VARCHAR(5) DEFAULT '', "
            SQL = SQL & " jang_right VARCHAR(5) DEFAULT '', "
            SQL = SQL & " jang_eleft VARCHAR(5) DEFAULT '', "
            SQL = SQL & " jang_eright VARCHAR(5) DEFAULT '', "
            SQL = SQL & " jang_asa VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jang_iso VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jang_effect VARCHAR(255) DEFAULT '', "
            SQL = SQL & " jang_neyong4 TEXT, "
            SQL = SQL & " jang_sum VARCHAR(255) DEFAULT '', "
            SQL = SQL & " jang_neyong5 TEXT, "
            SQL = SQL & " jang_jinchal VARCHAR(2) DEFAULT '', "
            SQL = SQL & " jang_balhang VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jang_meonheo VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jang_doctorname VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jang_username VARCHAR(20) DEFAULT '', "
            SQL = SQL & " jang_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " jang_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " jang_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " jang_enctype VARCHAR(1) DEFAULT 'Y', "
            SQL = SQL & " PRIMARY KEY ( jang_num ), "
            ' INDEX NAME gives the index the same name "name" used in the other tables; MySQL
            ' index names are case-insensitive and only need to be unique within one table.
            SQL = SQL & " INDEX NAME ( jang_num, jang_chart )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)

        Else
            ' The upgrade is keyed only on jang_enctype, adding it with 'Y' for existing rows and
            ' making jang_jumin VARCHAR(48) NOT NULL in one statement.
            If FieldExist(dt, "jang_enctype") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD jang_enctype VARCHAR(1) DEFAULT 'Y', "
                SQL = SQL & " MODIFY jang_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates or upgrades the Susul table; its columns mirror jnwhakin's except that it has no
    ''' gubun1 column and keeps a single-column primary key.
    ''' </summary>
    Private Sub SusulCreate(myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim SQL As String = ""
        Dim dt As New DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " Susul_num VARCHAR(10) NOT NULL, "
            SQL = SQL & " Susul_chartnum VARCHAR(8) DEFAULT '', "
            SQL = SQL & " Susul_ymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " Susul_saupkiho VARCHAR(2) DEFAULT '', "
            SQL = SQL & " Susul_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " Susul_sujumin VARCHAR(48) DEFAULT '', "
            SQL = SQL & " Susul_sutel VARCHAR(15) DEFAULT '', "
            SQL = SQL & " Susul_supost VARCHAR(6) DEFAULT '', "
            SQL = SQL & " Susul_subunji VARCHAR(100) DEFAULT '', "
            SQL = SQL & " Susul_check VARCHAR(1) DEFAULT '', "
            ' susul_byongname is lower-case unlike its neighbours; MySQL column names are
            ' case-insensitive, so it still names one column and either casing works in queries.
            SQL = SQL & " susul_byongname TEXT, "
            SQL = SQL & " Susul_chiryo TEXT, "
            SQL = SQL & " Susul_fromib VARCHAR(8) DEFAULT '', "
            SQL = SQL & " Susul_toib VARCHAR(8) DEFAULT '', "
            SQL = SQL & " Susul_fromtong VARCHAR(8) DEFAULT '', "
            SQL = SQL & " Susul_totong VARCHAR(8) DEFAULT '', "
            SQL = SQL & " Susul_bigo VARCHAR(240) DEFAULT '', "
            SQL = SQL & " Susul_gubun VARCHAR(1) DEFAULT '', "
            SQL = SQL & " Susul_balhang VARCHAR(8) DEFAULT '', "
            SQL = SQL & " Susul_meonheo VARCHAR(10) DEFAULT '', "
            SQL = SQL & " Susul_doctorname VARCHAR(10) DEFAULT '', "
            SQL = SQL & " Susul_username VARCHAR(20) DEFAULT '', "
            SQL = SQL & " Susul_yuhyung VARCHAR(2) DEFAULT '', "
            SQL = SQL & " Susul_skcode1 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " Susul_skcode2 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " Susul_skcode3 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " Susul_skcode4 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " Susul_skcode5 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " Susul_skcode6 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " Susul_skcode7 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " Susul_skcode8 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " Susul_skcode9 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " Susul_skcode10 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " Susul_enctype VARCHAR(1) DEFAULT 'Y', "
            SQL = SQL & " PRIMARY KEY ( Susul_num ), "
            SQL = SQL & " INDEX name ( Susul_num, Susul_chartnum )) "
            If WSREC.DBEtc = "4" Then
                SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)

        Else
            ' Upgrade keyed only on Susul_enctype, as in the other tables; the new column gets 'Y'
            ' in existing rows and Susul_sujumin becomes VARCHAR(48) NOT NULL in the same
            ' statement.
            If FieldExist(dt, "Susul_enctype") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD Susul_enctype VARCHAR(1) DEFAULT 'Y', "
                SQL = SQL & " MODIFY Susul_sujumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        End If
    End Sub

End Class
