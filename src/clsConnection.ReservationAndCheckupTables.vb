' Each Sub brings one MySQL/MariaDB table in DbName to the expected layout. It reads the table's
' schema into a DataTable with TableSchema_SetDataTable and treats zero rows as a missing table,
' which it creates. Otherwise it tests for a marker column (in MeCreate, also an index) and, if
' that is absent, runs an ALTER TABLE that adds the newer columns. Every statement is built by
' concatenating DbName and tbName into SQL text and is run through DB_EXECUTE on the caller's
' connection. When WSREC.DBEtc equals "4", Aria table options are appended to each CREATE. Because
' each upgrade is gated on what already exists, calling a Sub again on an up-to-date table issues
' no DDL.
Imports cspVarSetup
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the table, or adds eleven later columns to an existing one, using sd_duty as the
    ''' sign that the whole batch is already present.
    ''' </summary>
    Public Sub sdCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim Query As String = ""

        ' The schema rows decide the branch below: a non-empty result means the table exists and
        ' may need upgrading, and an empty one means it must be created.
        Dim dt As New DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        '수납 수정내역

        If dt.Rows.Count <> 0 Then
            ' Only sd_duty is tested, so the eleven columns are added together in one statement or
            ' not at all; a table that already has some of them but lacks sd_duty would get an
            ' ALTER naming columns it already has.
            If FieldExist(dt, "sd_duty") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                ' NOT NULL with a DEFAULT lets the server fill every existing row with '0' or 0
                ' while adding the column, so old rows satisfy the constraint without a separate
                ' update.
                Query = Query & " ADD sd_duty VARCHAR(1) NOT NULL DEFAULT '0', "
                Query = Query & " ADD sd_kumak1 DOUBLE NOT NULL DEFAULT 0, "
                Query = Query & " ADD sd_kumak2 DOUBLE NOT NULL DEFAULT 0, "
                Query = Query & " ADD sd_kumak3 DOUBLE NOT NULL DEFAULT 0, "
                Query = Query & " ADD sd_etc4 VARCHAR(255) NOT NULL DEFAULT '', "
                Query = Query & " ADD sd_etc5 VARCHAR(255) NOT NULL DEFAULT '', "
                Query = Query & " ADD sd_etc6 VARCHAR(255) NOT NULL DEFAULT '', "
                Query = Query & " ADD sd_etc7 VARCHAR(255) NOT NULL DEFAULT '', "
                Query = Query & " ADD sd_etc8 VARCHAR(255) NOT NULL DEFAULT '', "
                Query = Query & " ADD sd_etc9 VARCHAR(255) NOT NULL DEFAULT '', "
                ' The last ADD has no trailing comma because it ends the ALTER statement; a column
                ' added after it needs a comma appended to this line.
                Query = Query & " ADD sd_etc10 VARCHAR(255) NOT NULL DEFAULT '' "

                ' Runs against the same connection the schema was read from, so the upgrade sees
                ' the same database the check did.
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
        Else
            ' IF NOT EXISTS makes the CREATE harmless if the table appears between the schema read
            ' and this statement, since the server then skips it instead of raising an error.
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " sd_saup VARCHAR(2) NOT NULL , "
            Query = Query & " sd_weibgu VARCHAR(1) NOT NULL, "
            Query = Query & " sd_chart VARCHAR(8) NOT NULL, "
            Query = Query & " sd_yuhyung VARCHAR(2) NOT NULL, "
            Query = Query & " sd_jinchal VARCHAR(2) NOT NULL, "
            Query = Query & " sd_ymd VARCHAR(8) NOT NULL, "
            Query = Query & " sd_time VARCHAR(8) NOT NULL DEFAULT '', "
            Query = Query & " sd_sunapchk VARCHAR(1) NOT NULL DEFAULT '', "
            Query = Query & " sd_sunapkumak DOUBLE NOT NULL DEFAULT 0, "
            Query = Query & " sd_boninkumak DOUBLE NOT NULL DEFAULT 0, "
            Query = Query & " sd_username VARCHAR(20) NOT NULL DEFAULT '', "
            Query = Query & " sd_chongkumak DOUBLE NOT NULL DEFAULT 0, "
            Query = Query & " sd_chungkumak DOUBLE NOT NULL DEFAULT 0, "
            Query = Query & " sd_bigupkumak DOUBLE NOT NULL DEFAULT 0, "
            Query = Query & " sd_suname VARCHAR(50) NOT NULL DEFAULT '', "
            Query = Query & " sd_jumin VARCHAR(48) NOT NULL DEFAULT '', "
            Query = Query & " sd_kwamok VARCHAR(2) NOT NULL DEFAULT '', "
            Query = Query & " sd_etc1 VARCHAR(255) NOT NULL DEFAULT '', "
            Query = Query & " sd_etc2 VARCHAR(255) NOT NULL DEFAULT '', "
            Query = Query & " sd_etc3 VARCHAR(255) NOT NULL DEFAULT '', "
            ' These columns repeat the upgrade list above, so a new table and an upgraded one end
            ' up with the same column set; a column added to one branch must be added to the other
            ' too.
            Query = Query & " sd_duty VARCHAR(1) NOT NULL DEFAULT '0', "
            Query = Query & " sd_kumak1 DOUBLE NOT NULL DEFAULT 0, "
            Query = Query & " sd_kumak2 DOUBLE NOT NULL DEFAULT 0, "
            Query = Query & " sd_kumak3 DOUBLE NOT NULL DEFAULT 0, "
            Query = Query & " sd_etc4 VARCHAR(255) NOT NULL DEFAULT '', "
            Query = Query & " sd_etc5 VARCHAR(255) NOT NULL DEFAULT '', "
            Query = Query & " sd_etc6 VARCHAR(255) NOT NULL DEFAULT '', "
            Query = Query & " sd_etc7 VARCHAR(255) NOT NULL DEFAULT '', "
            Query = Query & " sd_etc8 VARCHAR(255) NOT NULL DEFAULT '', "
            Query = Query & " sd_etc9 VARCHAR(255) NOT NULL DEFAULT '', "
            Query = Query & " sd_etc10 VARCHAR(255) NOT NULL DEFAULT '', "
            ' The six-column composite key allows at most one row for each combination of these
            ' values, and inserting a duplicate combination is rejected by the server.
            Query = Query & " PRIMARY KEY ( sd_saup, sd_weibgu, sd_chart, sd_yuhyung, sd_jinchal, sd_ymd )) "
            ' Table options go after the closing parenthesis of the column list. For example, with
            ' DBEtc "4" the statement ends "...sd_ymd )) ENGINE=Aria, Row_Format=Page,
            ' Transactional=0", and with any other value it ends at "))" and the server's default
            ' engine is used.
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table or applies two independent upgrades, each checked and executed on its own
    ''' so a table missing only one column gets only that one added.
    ''' </summary>
    Public Sub BCCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""

        Dim dt As New DataTable
        ' The schema is read once, and both FieldExist checks below use this same snapshot; this
        ' works because the two ALTERs add different columns and neither depends on the other.
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        '건진 베이스 수신 내역 

        If dt.Rows.Count <> 0 Then
            If FieldExist(dt, "bc_indate") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                ' There is no NOT NULL, so the column is nullable; existing rows receive the
                ' default '' when the column is added.
                Query = Query & " ADD bc_indate VARCHAR(25) DEFAULT '' "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If

            ' Because this check is separate from the one above, a table that already has
            ' bc_indate but not bc_notmove still gets bc_notmove.
            If FieldExist(dt, "bc_notmove") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " ADD bc_notmove VARCHAR(3) DEFAULT '' "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
        Else
            Query = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
            Query = Query & " bc_ymd VARCHAR(8) NOT NULL, "
            Query = Query & " bc_saup VARCHAR(2) NOT NULL, "
            Query = Query & " bc_weibgu VARCHAR(4) NOT NULL, "
            Query = Query & " bc_yuhyung VARCHAR(8) NOT NULL, "
            Query = Query & " bc_startymd VARCHAR(8) NOT NULL, "
            Query = Query & " bc_endymd VARCHAR(8) NOT NULL, "
            Query = Query & " bc_startchart VARCHAR(8) NOT NULL, "
            Query = Query & " bc_endchart VARCHAR(8) NOT NULL, "
            Query = Query & " bc_jikjang INTEGER DEFAULT 0, "
            Query = Query & " bc_gukmin INTEGER DEFAULT 0, "
            Query = Query & " bc_boho INTEGER DEFAULT 0, "
            Query = Query & " bc_ilban INTEGER DEFAULT 0, "
            Query = Query & " bc_jabo INTEGER DEFAULT 0, "
            Query = Query & " bc_sanjae INTEGER DEFAULT 0, "
            Query = Query & " bc_100 INTEGER DEFAULT 0, "
            Query = Query & " bc_chongsu INTEGER DEFAULT 0, "
            Query = Query & " bc_chamgo VARCHAR(255) DEFAULT '', "
            Query = Query & " bc_username VARCHAR(20) DEFAULT '', "
            ' These two columns also appear in the upgrade branch, so new and upgraded tables
            ' carry the same columns.
            Query = Query & " bc_indate VARCHAR(25) DEFAULT '', "
            Query = Query & " bc_notmove VARCHAR(3) DEFAULT '', "
            ' The eight-column key makes each combination of date, codes and the start/end date
            ' and chart ranges unique.
            Query = Query & " PRIMARY KEY( bc_ymd, bc_saup, bc_weibgu, bc_yuhyung, bc_startymd, bc_endymd, bc_startchart, bc_endchart )) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table or converts an older one from a composite primary key to an auto-increment
    ''' key, keeping the old key columns reachable through the gumindex secondary index.
    ''' </summary>
    Private Sub GumHisCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""

        Dim dt As New DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        '접수 내역 

        If dt.Rows.Count <> 0 Then
            ' gum_auto is the marker for the entire conversion, so the key change and the five
            ' added columns happen together in a single statement.
            If FieldExist(dt, "gum_auto") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The old primary key is dropped in the same ALTER that adds the new one, so the
                ' table gets its new key in one step and is never left without a primary key
                ' between statements.
                Query = Query & " DROP PRIMARY KEY, "
                ' FIRST places the new column at the start of the row. AUTO_INCREMENT numbers
                ' existing rows as the column is added, and MySQL/MariaDB require an
                ' AUTO_INCREMENT column to be part of a key, which the ADD PRIMARY KEY in this
                ' statement provides.
                Query = Query & " ADD gum_auto DOUBLE NOT NULL AUTO_INCREMENT FIRST, "
                Query = Query & " ADD gum_sdate VARCHAR(25) DEFAULT '', "
                Query = Query & " ADD gum_edate VARCHAR(25) DEFAULT '', "
                Query = Query & " ADD gum_username VARCHAR(20) DEFAULT '', "
                Query = Query & " ADD gum_etc4 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD gum_etc5 VARCHAR(255) DEFAULT '', "
                ' With the surrogate key, rows that share the old key values are no longer
                ' rejected as duplicates; uniqueness now rests only on gum_auto.
                Query = Query & " ADD PRIMARY KEY ( gum_auto ), "
                ' This index covers the columns that once formed the primary key, so lookups on
                ' them can still use an index after the key is replaced.
                Query = Query & " ADD INDEX gumindex ( gum_ym, gum_sde, gum_saup, gum_weibgu, gum_gubun, gum_chasu, gum_chunggu ) "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
        Else
            ' This is the layout the upgrade branch converges to: an auto-increment key plus the
            ' secondary index.
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " gum_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            Query = Query & " gum_week VARCHAR(6) NOT NULL, "
            Query = Query & " gum_ym VARCHAR(6) NOT NULL, "
            Query = Query & " gum_sde VARCHAR(1) NOT NULL, "
            Query = Query & " gum_weibgu VARCHAR(1) NOT NULL, "
            Query = Query & " gum_gubun VARCHAR(1) NOT NULL, "
            Query = Query & " gum_chasu VARCHAR(1) NOT NULL, "
            Query = Query & " gum_chunggu VARCHAR(1) DEFAULT '', "
            Query = Query & " gum_saup VARCHAR(2) DEFAULT '', "
            Query = Query & " gum_yuhyung VARCHAR(2) DEFAULT '', "
            Query = Query & " gum_symd VARCHAR(8) DEFAULT '', "
            Query = Query & " gum_eymd VARCHAR(8) DEFAULT '', "
            Query = Query & " gum_schart VARCHAR(8) DEFAULT '', "
            Query = Query & " gum_echart VARCHAR(8) DEFAULT '', "
            Query = Query & " gum_cnt INTEGER DEFAULT 0, "
            Query = Query & " gum_ccnt INTEGER DEFAULT 0, "
            Query = Query & " gum_rcnt INTEGER DEFAULT 0, "
            Query = Query & " gum_ecnt INTEGER DEFAULT 0, "
            Query = Query & " gum_juminchk VARCHAR(1) DEFAULT '', "
            Query = Query & " gum_simchk VARCHAR(1) DEFAULT '', "
            Query = Query & " gum_delchk VARCHAR(1) DEFAULT '', "
            Query = Query & " gum_skchk VARCHAR(1) DEFAULT '', "
            Query = Query & " gum_ymd VARCHAR(8) DEFAULT '', "
            Query = Query & " gum_etc1 VARCHAR(255) DEFAULT '', "
            Query = Query & " gum_etc2 VARCHAR(255) DEFAULT '', "

            '20210125
            Query = Query & " gum_sdate VARCHAR(25) DEFAULT '', "
            ' These timing and user columns match the ones added by the upgrade branch. On an
            ' upgraded table, however, they sit after all existing columns rather than in this
            ' position, because that ALTER gives no AFTER clause for them.
            Query = Query & " gum_edate VARCHAR(25) DEFAULT '', "
            Query = Query & " gum_username VARCHAR(20) DEFAULT '', "

            Query = Query & " gum_etc3 VARCHAR(255) DEFAULT '', "
            Query = Query & " gum_etc4 VARCHAR(255) DEFAULT '', "
            Query = Query & " gum_etc5 VARCHAR(255) DEFAULT '', "

            ' The auto-increment column is the primary key, which satisfies the rule that an
            ' AUTO_INCREMENT column must be indexed.
            Query = Query & " PRIMARY KEY ( gum_auto ), "
            Query = Query & " INDEX gumindex ( gum_ym, gum_sde, gum_weibgu, gum_gubun, gum_chasu, gum_chunggu, gum_saup )) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table or converts an older one to an auto-increment key, adding a set of status,
    ''' user, certificate-text and spare columns in the same statement.
    ''' </summary>
    Public Sub YkCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim Query As String = ""

        Dim dt As New DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            ' yk_auto marks the whole conversion; if it is present, none of the other columns in
            ' this ALTER are checked individually.
            If FieldExist(dt, "yk_auto") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                ' As in GumHisCreate, the key is dropped and re-added in the same statement so the
                ' new AUTO_INCREMENT column is keyed the moment it exists.
                Query = Query & " DROP PRIMARY KEY,"
                Query = Query & " ADD yk_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                ' AFTER yk_auto puts yk_gubun in second position, matching its place in the CREATE
                ' branch. It is NOT NULL with no DEFAULT, so existing rows get whatever implicit
                ' value the server assigns for CHAR.
                Query = Query & " ADD yk_gubun CHAR(1) NOT NULL AFTER yk_auto, "
                Query = Query & " ADD yk_dc CHAR(1) DEFAULT '0', "
                Query = Query & " ADD yk_canceldate VARCHAR(20) DEFAULT '', "
                Query = Query & " ADD yk_dcdate VARCHAR(20) DEFAULT '', "
                Query = Query & " ADD yk_canceluser VARCHAR(20) DEFAULT '', "
                Query = Query & " ADD yk_dcuser VARCHAR(20) DEFAULT '', "
                ' TEXT columns here have no NOT NULL and no DEFAULT, so they are nullable and
                ' existing rows get NULL rather than ''.
                Query = Query & " ADD yk_incert TEXT, "
                Query = Query & " ADD yk_cancelcert TEXT, "
                Query = Query & " ADD yk_dccert TEXT, "
                Query = Query & " ADD yk_etc4 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD yk_etc5 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD yk_etc6 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD yk_etc7 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD yk_etc8 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD yk_etc9 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD yk_etc10 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD PRIMARY KEY ( yk_auto ), "
                ' The index covers the chart, type, date and time columns, so lookups on them stay
                ' indexed after the auto-increment column becomes the primary key.
                Query = Query & " ADD INDEX ykindex ( yk_chart, yk_yuhyung, yk_ykymd, yk_yktime ) "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If

        Else
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' BIGINT is also the type of endo_ykauto in ENDOCreate, so values from this column fit
            ' there unchanged.
            Query = Query & " yk_auto BIGINT NOT NULL AUTO_INCREMENT,"
            Query = Query & " yk_gubun CHAR(1) NOT NULL, "
            Query = Query & " yk_chart VARCHAR(8) NOT NULL, "
            Query = Query & " yk_yuhyung VARCHAR(2) NOT NULL, "
            Query = Query & " yk_ykymd VARCHAR(8) NOT NULL, "
            Query = Query & " yk_yktime VARCHAR(8) NOT NULL, "
            Query = Query & " yk_suname VARCHAR(50) DEFAULT '', "
            Query = Query & " yk_jumin VARCHAR(48) DEFAULT '', "
            Query = Query & " yk_dymd VARCHAR(8) DEFAULT '', "
            Query = Query & " yk_dtime VARCHAR(8) DEFAULT '', "
            Query = Query & " yk_jinchal VARCHAR(2) DEFAULT '', "
            Query = Query & " yk_ykname VARCHAR(10) DEFAULT '', "
            Query = Query & " yk_sayucode VARCHAR(2) DEFAULT '', "
            Query = Query & " yk_sayu VARCHAR(50) DEFAULT '', "
            Query = Query & " yk_check VARCHAR(1) DEFAULT '', "
            Query = Query & " yk_username VARCHAR(20) DEFAULT '', "
            Query = Query & " yk_sayugubun VARCHAR(1) DEFAULT '', "
            Query = Query & " yk_etc1 VARCHAR(100) DEFAULT '', "
            Query = Query & " yk_etc2 VARCHAR(100) DEFAULT '', "
            Query = Query & " yk_etc3 VARCHAR(100) DEFAULT '', "
            Query = Query & " yk_dc CHAR(1) DEFAULT '0', "
            Query = Query & " yk_canceldate VARCHAR(20) DEFAULT '', "
            Query = Query & " yk_dcdate VARCHAR(20) DEFAULT '', "
            Query = Query & " yk_canceluser VARCHAR(20) DEFAULT '', "
            Query = Query & " yk_dcuser VARCHAR(20) DEFAULT '', "
            Query = Query & " yk_incert TEXT, "
            Query = Query & " yk_cancelcert TEXT, "
            Query = Query & " yk_dccert TEXT, "
            Query = Query & " yk_etc4 VARCHAR(255) DEFAULT '', "
            Query = Query & " yk_etc5 VARCHAR(255) DEFAULT '', "
            Query = Query & " yk_etc6 VARCHAR(255) DEFAULT '', "
            Query = Query & " yk_etc7 VARCHAR(255) DEFAULT '', "
            Query = Query & " yk_etc8 VARCHAR(255) DEFAULT '', "
            Query = Query & " yk_etc9 VARCHAR(255) DEFAULT '', "
            Query = Query & " yk_etc10 VARCHAR(255) DEFAULT '', "
            Query = Query & " PRIMARY KEY ( yk_auto ),"
            ' The index column order matches the upgrade branch, so an upgraded table and a new
            ' one have the same ykindex definition.
            Query = Query & " INDEX ykindex ( yk_chart, yk_yuhyung, yk_ykymd, yk_yktime )) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table or converts an older one to an auto-increment key, following the same
    ''' pattern as YkCreate but with its own columns.
    ''' </summary>
    Private Sub ENDOCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim Query As String = ""

        Dim dt As New DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            If FieldExist(dt, "endo_auto") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " DROP PRIMARY KEY,"
                ' FIRST makes endo_auto the leading column. The following AFTER endo_auto works
                ' because MySQL/MariaDB apply the ADD clauses in order within one ALTER, so the
                ' column just added can serve as an anchor.
                Query = Query & " ADD endo_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                ' NOT NULL with no DEFAULT means existing rows get the server's implicit value for
                ' BIGINT when the column is added.
                Query = Query & " ADD endo_ykauto BIGINT NOT NULL AFTER endo_auto, "
                Query = Query & " ADD endo_canceldate VARCHAR(20) DEFAULT '', "
                Query = Query & " ADD endo_dcdate VARCHAR(20) DEFAULT '', "
                Query = Query & " ADD endo_canceluser VARCHAR(20) DEFAULT '', "
                Query = Query & " ADD endo_dcuser VARCHAR(20) DEFAULT '', "
                Query = Query & " ADD endo_incert TEXT, "
                Query = Query & " ADD endo_cancelcert TEXT, "
                Query = Query & " ADD endo_dccert TEXT, "
                Query = Query & " ADD endo_etc3 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD endo_etc4 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD endo_etc5 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD endo_etc6 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD endo_etc7 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD endo_etc8 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD endo_etc9 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD endo_etc10 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD PRIMARY KEY ( endo_auto ), "
                ' The upgrade names this index enodindex, while the CREATE branch names it
                ' endoindex. Code that drops or tests the index by name will see one or the other,
                ' depending on whether the table was upgraded or created new.
                Query = Query & " ADD INDEX enodindex ( endo_chart, endo_yuhyung, endo_ykymd, endo_yktime ) "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If

        Else
            ' The CREATE branch defines the same columns the upgrade adds, plus the base columns,
            ' so both paths end with the same column set.
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " endo_auto BIGINT NOT NULL AUTO_INCREMENT, "
            Query = Query & " endo_ykauto BIGINT NOT NULL, "
            Query = Query & " endo_chart VARCHAR(8) NOT NULL, "
            Query = Query & " endo_yuhyung VARCHAR(2) NOT NULL, "
            Query = Query & " endo_ykymd VARCHAR(8) NOT NULL, "
            Query = Query & " endo_yktime VARCHAR(8) NOT NULL, "
            Query = Query & " endo_suname VARCHAR(50) DEFAULT '', "
            Query = Query & " endo_jumin VARCHAR(48) DEFAULT '', "
            Query = Query & " endo_dymd VARCHAR(8) DEFAULT '', "
            Query = Query & " endo_dtime VARCHAR(8) DEFAULT '', "
            Query = Query & " endo_jinchal VARCHAR(2) DEFAULT '', "
            Query = Query & " endo_ykname VARCHAR(10) DEFAULT '', "
            Query = Query & " endo_sayu VARCHAR(50) DEFAULT '', "
            Query = Query & " endo_check VARCHAR(1) DEFAULT '', "
            Query = Query & " endo_weibgu VARCHAR(1) DEFAULT '', "
            Query = Query & " endo_username VARCHAR(20) DEFAULT '', "
            Query = Query & " endo_etc1 VARCHAR(60) DEFAULT '', "
            Query = Query & " endo_etc2 VARCHAR(60) DEFAULT '', "
            Query = Query & " endo_canceldate VARCHAR(20) DEFAULT '', "
            Query = Query & " endo_dcdate VARCHAR(20) DEFAULT '', "
            Query = Query & " endo_canceluser VARCHAR(20) DEFAULT '', "
            Query = Query & " endo_dcuser VARCHAR(20) DEFAULT '', "
            Query = Query & " endo_incert TEXT, "
            Query = Query & " endo_cancelcert TEXT, "
            Query = Query & " endo_dccert TEXT, "
            Query = Query & " endo_etc3 VARCHAR(255) DEFAULT '', "
            Query = Query & " endo_etc4 VARCHAR(255) DEFAULT '', "
            Query = Query & " endo_etc5 VARCHAR(255) DEFAULT '', "
            Query = Query & " endo_etc6 VARCHAR(255) DEFAULT '', "
            Query = Query & " endo_etc7 VARCHAR(255) DEFAULT '', "
            Query = Query & " endo_etc8 VARCHAR(255) DEFAULT '', "
            Query = Query & " endo_etc9 VARCHAR(255) DEFAULT '', "
            Query = Query & " endo_etc10 VARCHAR(255) DEFAULT '', "
            Query = Query & " PRIMARY KEY ( endo_auto ), "
            ' Same four columns as the upgrade's index, under the name endoindex.
            Query = Query & " INDEX endoindex  ( endo_chart, endo_yuhyung, endo_ykymd, endo_yktime )) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table or adds seventeen later columns in one statement, using jd_indate as the
    ''' marker for the whole batch.
    ''' </summary>
    Public Sub JdCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""

        Dim dt As New DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        '접수 내역
        If dt.Rows.Count <> 0 Then
            ' The marker is jd_indate, not the first column in the list, so a table that has
            ' jd_med but not jd_indate would still get the full ALTER.
            If FieldExist(dt, "jd_indate") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Flag columns default to '0' rather than '', so existing rows read as '0' after
                ' the upgrade.
                Query = Query & " ADD jd_med VARCHAR(1) DEFAULT '0', "
                Query = Query & " ADD jd_inj VARCHAR(1) DEFAULT '0', "
                Query = Query & " ADD jd_lab VARCHAR(1) DEFAULT '0', "
                Query = Query & " ADD jd_pt VARCHAR(1) DEFAULT '0', "
                Query = Query & " ADD jd_xray VARCHAR(1) DEFAULT '0', "
                Query = Query & " ADD jd_indate VARCHAR(20) DEFAULT '', "
                Query = Query & " ADD jd_update VARCHAR(20) DEFAULT '', "
                Query = Query & " ADD jd_dcdate VARCHAR(20) DEFAULT '', "
                Query = Query & " ADD jd_upuser VARCHAR(20) DEFAULT '', "
                Query = Query & " ADD jd_dcuser VARCHAR(20) DEFAULT '', "
                Query = Query & " ADD jd_etc4 VARCHAR(25) DEFAULT '', "
                Query = Query & " ADD jd_etc5 VARCHAR(25) DEFAULT '', "
                Query = Query & " ADD jd_etc6 VARCHAR(25) DEFAULT '', "
                Query = Query & " ADD jd_etc7 VARCHAR(25) DEFAULT '', "
                Query = Query & " ADD jd_etc8 VARCHAR(25) DEFAULT '', "
                Query = Query & " ADD jd_etc9 VARCHAR(25) DEFAULT '', "
                ' This final ADD has no trailing comma because it ends the statement.
                Query = Query & " ADD jd_etc10 VARCHAR(25) DEFAULT '' "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
        Else
            ' Only the four leading columns are NOT NULL, because they form the primary key.
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " jd_ymd VARCHAR(8) NOT NULL, "
            Query = Query & " jd_time VARCHAR(8) NOT NULL, "
            Query = Query & " jd_chart VARCHAR(8) NOT NULL, "
            Query = Query & " jd_jinchal VARCHAR(2) NOT NULL, "
            Query = Query & " jd_saup VARCHAR(2) DEFAULT '', "
            Query = Query & " jd_check VARCHAR(1) DEFAULT '', "
            Query = Query & " jd_suname VARCHAR(50) DEFAULT '', "
            Query = Query & " jd_jumin VARCHAR(48) DEFAULT '', "
            Query = Query & " jd_sex VARCHAR(1) DEFAULT '', "
            Query = Query & " jd_nai VARCHAR(6) DEFAULT '', "
            Query = Query & " jd_boryu VARCHAR(1) DEFAULT '', "
            Query = Query & " jd_yuhyung VARCHAR(2) DEFAULT '', "
            Query = Query & " jd_chymd VARCHAR(8) DEFAULT '', "
            Query = Query & " jd_sayu VARCHAR(50) DEFAULT '', "
            Query = Query & " jd_username VARCHAR(20) DEFAULT '', "
            Query = Query & " jd_er VARCHAR(1) DEFAULT '', "
            Query = Query & " jd_chojae VARCHAR(2) DEFAULT '', "
            Query = Query & " jd_gongsang VARCHAR(1) DEFAULT '', "
            Query = Query & " jd_yewe VARCHAR(2) DEFAULT '', "
            Query = Query & " jd_etc1 VARCHAR(100) DEFAULT '', "
            Query = Query & " jd_etc2 VARCHAR(100) DEFAULT '', "
            Query = Query & " jd_etc3 VARCHAR(100) DEFAULT '', "
            Query = Query & " jd_med VARCHAR(1) DEFAULT '0', "
            Query = Query & " jd_inj VARCHAR(1) DEFAULT '0', "
            Query = Query & " jd_lab VARCHAR(1) DEFAULT '0', "
            Query = Query & " jd_pt VARCHAR(1) DEFAULT '0', "
            Query = Query & " jd_xray VARCHAR(1) DEFAULT '0', "
            Query = Query & " jd_indate VARCHAR(20) DEFAULT '', "
            Query = Query & " jd_update VARCHAR(20) DEFAULT '', "
            Query = Query & " jd_dcdate VARCHAR(20) DEFAULT '', "
            Query = Query & " jd_upuser VARCHAR(20) DEFAULT '', "
            Query = Query & " jd_dcuser VARCHAR(20) DEFAULT '', "
            Query = Query & " jd_etc4 VARCHAR(25) DEFAULT '', "
            Query = Query & " jd_etc5 VARCHAR(25) DEFAULT '', "
            Query = Query & " jd_etc6 VARCHAR(25) DEFAULT '', "
            Query = Query & " jd_etc7 VARCHAR(25) DEFAULT '', "
            Query = Query & " jd_etc8 VARCHAR(25) DEFAULT '', "
            Query = Query & " jd_etc9 VARCHAR(25) DEFAULT '', "
            Query = Query & " jd_etc10 VARCHAR(25) DEFAULT '', "
            ' The key leads with jd_ymd, so searches by date use it directly. Searches that start
            ' from jd_chart need the separate JdIndex below.
            Query = Query & " PRIMARY KEY ( jd_ymd, jd_time, jd_chart, jd_jinchal ), "
            ' With jd_chart first, this index serves lookups by chart, optionally narrowed by date
            ' and time, which the date-first primary key can't serve efficiently.
            Query = Query & " INDEX JdIndex ( jd_chart, jd_ymd, jd_time ))  "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Has no upgrade branch: an existing table, whatever its columns, is left unchanged, and only
    ''' a missing table is created.
    ''' </summary>
    Public Sub KcCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim Query As String = ""
        Dim dt As New DataTable
        ' The condition is inverted relative to the other Subs, because only the empty-schema case
        ' needs any action.
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        '과거패키지
        If dt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " kc_chart VARCHAR(8) NOT NULL, "
            Query = Query & " kc_yuhyung VARCHAR(2) DEFAULT '', "
            Query = Query & " kc_ymd VARCHAR(8) NOT NULL, "
            Query = Query & " kc_kctime VARCHAR(8) NOT NULL, "
            Query = Query & " kc_1 VARCHAR(10) DEFAULT '', "
            Query = Query & " kc_2 VARCHAR(10) DEFAULT '', "
            Query = Query & " kc_3 VARCHAR(10) DEFAULT '', "
            Query = Query & " kc_4 VARCHAR(10) DEFAULT '', "
            Query = Query & " kc_5 VARCHAR(10) DEFAULT '', "
            Query = Query & " kc_6 VARCHAR(10) DEFAULT '', "
            Query = Query & " kc_7 VARCHAR(10) DEFAULT '', "
            Query = Query & " kc_8 VARCHAR(10) DEFAULT '', "
            Query = Query & " kc_9 VARCHAR(10) DEFAULT '', "
            Query = Query & " kc_10 VARCHAR(10) DEFAULT '', "
            Query = Query & " kc_username VARCHAR(20) DEFAULT '', "
            ' The key is the chart plus date and time, so one chart can have many rows as long as
            ' each has a distinct date and time.
            Query = Query & " PRIMARY KEY ( kc_chart, kc_ymd, kc_kctime )) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table, or upgrades an older one. The first step is keyed on the meindex1 index
    ''' through IndexExist, the second on the me_gubun column.
    ''' </summary>
    Public Sub MeCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim Query As String = ""
        Dim dt As New DataTable
        ' The snapshot is taken once, before either ALTER runs, and both checks below read it.
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            ' This step must run before the me_gubun step. That step drops meindex1, and for a
            ' table that lacked the index the drop can only succeed because this ALTER has just
            ' created it.
            If IndexExist(dt, "meindex1") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                ' This is the earlier two-column form of the index; the next step replaces it
                ' whenever me_gubun is still missing.
                Query = Query & " ADD INDEX meindex1 ( me_susin, me_chk ) "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If

            ' For a table lacking both the index and me_gubun, both steps run: the index is first
            ' added with two columns, then dropped and rebuilt with three.
            If FieldExist(dt, "me_gubun") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                ' An index definition can't be altered in place, so it is dropped and re-added
                ' under the same name in the same statement, with me_gubun as a third column.
                Query = Query & " DROP INDEX meindex1, "
                ' The ADD of me_gubun comes before the ADD INDEX in this statement, because the
                ' index refers to that column.
                Query = Query & " ADD me_gubun VARCHAR(2) DEFAULT '' AFTER me_ymd, "
                Query = Query & " ADD INDEX meindex1 ( me_susin, me_chk, me_gubun) "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
        Else
            '--건강검진 메모
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' Four NOT NULL columns make up the primary key, so each combination of date, sender,
            ' receiver and time is unique.
            Query = Query & " me_ymd VARCHAR(8) NOT NULL, "
            Query = Query & " me_gubun VARCHAR(2) DEFAULT '', "
            Query = Query & " me_songsin VARCHAR(30) NOT NULL, "
            Query = Query & " me_susin VARCHAR(30) NOT NULL, "
            Query = Query & " me_time VARCHAR(20) NOT NULL, "
            Query = Query & " me_neyong TEXT, "
            Query = Query & " me_chk VARCHAR(1) DEFAULT '', "
            Query = Query & " PRIMARY KEY ( me_ymd, me_songsin, me_susin, me_time ), "
            ' The index is created here directly in its three-column form, so a new table never
            ' goes through either upgrade step.
            Query = Query & " INDEX meindex1 ( me_susin, me_chk, me_gubun)) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

End Class
