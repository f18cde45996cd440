' Makes sure an order table and four other tables exist in a MySQL database with the expected
' columns and indexes. Missing tables are created, and some older layouts get extra columns. Each
' routine reads the table's schema once through TableSchema_SetDataTable. If no rows come back, it
' creates the table; otherwise it checks that same result with FieldExist or IndexExist before
' sending ALTER statements through DB_EXECUTE. The schema result is never re-read inside a
' routine, so every upgrade stage is judged against the layout as it was on entry. Aria engine
' table options are added only when WSREC.DBEtc is "4".
Imports MySql.Data.MySqlClient
Partial Public Class clsConnection

    ''' <summary>
    ''' The only public routine here; the others are private to the class.
    ''' </summary>
    Public Sub AddOrderCreate(myCon As MySqlConnection, DbName As String, tbName As String) '오더등록
        Dim Sql As String = ""
        ' Schema read taken once; every later FieldExist check in this routine reads this table,
        ' not the live database table.
        Dim myDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' Zero schema rows lead to a full create; any rows mean an existing table that may need
        ' the upgrade branch.
        If myDt.Rows.Count = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' Surrogate key numbered by the server, so inserts need not supply it; lookups by
            ' chart and date go through emradkey instead.
            Sql = Sql & " ad_auto BIGINT NOT NULL AUTO_INCREMENT, "
            ' Two-character slot that defaults to '00'; in upgraded tables it is later filled from
            ' two-character ad_bscode values.
            Sql = Sql & " ad_index VARCHAR(2) NOT NULL DEFAULT '00', "
            Sql = Sql & " ad_chart VARCHAR(8) NOT NULL, "
            Sql = Sql & " ad_ymd VARCHAR(8) NOT NULL, "
            Sql = Sql & " ad_bscode VARCHAR(9) NOT NULL, "
            Sql = Sql & " ad_jinchal VARCHAR(2) DEFAULT '', "
            Sql = Sql & " ad_chk VARCHAR(1) DEFAULT '', "
            Sql = Sql & " ad_time VARCHAR(4) DEFAULT '', "
            Sql = Sql & " ad_suname VARCHAR(50) DEFAULT '', "
            Sql = Sql & " ad_username VARCHAR(20) DEFAULT '', "
            Sql = Sql & " ad_message TEXT, "
            ' Flag column defaulting to '0'; the upgrade branch also checks for it to decide
            ' whether the whole batch of added columns is already present.
            Sql = Sql & " ad_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            ' ad_indate through ad_etc5 are NOT NULL with no default, so inserts must supply each
            ' of them.
            Sql = Sql & " ad_indate VARCHAR(20) NOT NULL, "
            Sql = Sql & " ad_dcdate VARCHAR(20) NOT NULL, "
            Sql = Sql & " ad_dcuser VARCHAR(20) NOT NULL, "
            Sql = Sql & " ad_etc1 VARCHAR(255) NOT NULL, "
            Sql = Sql & " ad_etc2 VARCHAR(255) NOT NULL, "
            Sql = Sql & " ad_etc3 VARCHAR(255) NOT NULL, "
            Sql = Sql & " ad_etc4 VARCHAR(255) NOT NULL, "
            Sql = Sql & " ad_etc5 VARCHAR(255) NOT NULL, "
            Sql = Sql & " PRIMARY KEY ( ad_auto ), "
            ' Leftmost-prefix index: filters on ad_index, on ad_index plus ad_chart, or on all
            ' three columns can use it, but a filter on ad_chart alone cannot.
            Sql = Sql & " INDEX emradkey ( ad_index, ad_chart, ad_ymd )) "
            ' Added after the closing parenthesis as table options, selecting the Aria engine with
            ' page row format and no transactional logging; any other DBEtc value keeps the
            ' server's default engine.
            If WSREC.DBEtc = "4" Then Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        Else
            'AddOrderCreate-1
            If Not FieldExist(myDt, "ad_dc") Then
                ' The existing table must already have a primary key, since this statement drops
                ' it before ad_auto becomes the new one.
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql = Sql & " DROP PRIMARY KEY, "
                ' Both columns use FIRST, so adding ad_index and then ad_auto gives the order
                ' ad_auto, ad_index, then the old columns, matching the first two columns of the
                ' create path.
                Sql = Sql & " ADD ad_index VARCHAR(2) NOT NULL DEFAULT '00' FIRST, "
                ' MySQL requires an AUTO_INCREMENT column to belong to a key, which is why ADD
                ' PRIMARY KEY ( ad_auto ) is in this same statement; existing rows get sequential
                ' numbers as the column is added.
                Sql = Sql & " ADD ad_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                Sql = Sql & " ADD ad_message TEXT, "
                Sql = Sql & " ADD ad_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                Sql = Sql & " ADD ad_indate VARCHAR(20) NOT NULL, "
                Sql = Sql & " ADD ad_dcdate VARCHAR(20) NOT NULL, "
                Sql = Sql & " ADD ad_dcuser VARCHAR(20) NOT NULL, "
                Sql = Sql & " ADD ad_etc1 VARCHAR(255) NOT NULL, "
                Sql = Sql & " ADD ad_etc2 VARCHAR(255) NOT NULL, "
                Sql = Sql & " ADD ad_etc3 VARCHAR(255) NOT NULL, "
                Sql = Sql & " ADD ad_etc4 VARCHAR(255) NOT NULL, "
                Sql = Sql & " ADD ad_etc5 VARCHAR(255) NOT NULL, "
                Sql = Sql & " ADD PRIMARY KEY ( ad_auto ), "
                ' The index uses ad_chart and ad_ymd, so the older table must already have those
                ' columns.
                Sql = Sql & " ADD INDEX emradkey ( ad_index, ad_chart, ad_ymd ) "
                ' Runs only when ad_dc was absent at entry, so a table that has ad_dc gets neither
                ' this ALTER nor the UPDATE below.
                DB_EXECUTE(myCon, Sql, DbName)

                'AddOrderCreate-2
                Sql = " UPDATE addorder SET "
                ' Fills ad_index for rows whose ad_bscode is exactly two characters. For example,
                ' ad_bscode '03' gives ad_index '03', while a nine-character code keeps the
                ' default '00'. This statement names the table addorder directly, not tbName.
                Sql = Sql & " ad_index = ad_bscode "
                Sql = Sql & " WHERE LENGTH(ad_bscode) = 2 "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Create-only: an existing table is left as it is, whatever its columns, so this routine never
    ''' alters a table.
    ''' </summary>
    Private Sub ReJyCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Sql As String = ""
        Dim myDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count = 0 Then 'ReJyCreate-1
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql = Sql & " jy_saup VARCHAR(2) NOT NULL, "
            Sql = Sql & " jy_weibgu VARCHAR(1) NOT NULL, "
            Sql = Sql & " jy_chart VARCHAR(8) NOT NULL, "
            Sql = Sql & " jy_yuhyung VARCHAR(2) NOT NULL, "
            Sql = Sql & " jy_jinchal VARCHAR(2) NOT NULL, "
            Sql = Sql & " jy_dd VARCHAR(2) NOT NULL, "
            ' jy_dup is the last primary-key column, so rows that share the other six key values
            ' must differ here or the insert is rejected as a duplicate.
            Sql = Sql & " jy_dup INTEGER NOT NULL, "
            Sql = Sql & " jy_yscode VARCHAR(8) DEFAULT '', "
            Sql = Sql & " jy_myung VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_yongbup VARCHAR(100) DEFAULT '', "
            Sql = Sql & " jy_ilto DOUBLE, "
            Sql = Sql & " jy_haesu DOUBLE, "
            Sql = Sql & " jy_chongto DOUBLE, "
            Sql = Sql & " jy_extendcode VARCHAR(23) DEFAULT '', "

            Sql = Sql & " jy_hcode VARCHAR(2) DEFAULT '', "
            Sql = Sql & " jy_mcode VARCHAR(2) DEFAULT '', "
            Sql = Sql & " jy_dup1 INTEGER, "

            ' Seven-column natural key with no surrogate column, so this combination is each row's
            ' identity.
            Sql = Sql & " PRIMARY KEY ( jy_saup, jy_weibgu, jy_chart, jy_yuhyung, jy_jinchal, jy_dd, jy_dup ), "
            ' Secondary index for lookups by chart and jy_dd, which can be narrowed further by
            ' jy_hcode and jy_mcode.
            Sql = Sql & " INDEX JyIndex ( jy_chart, jy_dd, jy_hcode, jy_mcode )) "
            If WSREC.DBEtc = "4" Then Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Same layout as ReJyCreate but without jy_dd, so the primary key has six columns and JyIndex
    ''' three; also create-only.
    ''' </summary>
    Private Sub ReJy1Create(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Sql As String = ""
        Dim myDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count = 0 Then 'ReJy1Create-1
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql = Sql & " jy_saup VARCHAR(2) NOT NULL, "
            Sql = Sql & " jy_weibgu VARCHAR(1) NOT NULL, "
            Sql = Sql & " jy_chart VARCHAR(8) NOT NULL, "
            Sql = Sql & " jy_yuhyung VARCHAR(2) NOT NULL, "
            Sql = Sql & " jy_jinchal VARCHAR(2) NOT NULL, "
            Sql = Sql & " jy_dup INTEGER NOT NULL, "
            Sql = Sql & " jy_yscode VARCHAR(8) DEFAULT '', "
            Sql = Sql & " jy_myung VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_yongbup VARCHAR(100) DEFAULT '', "
            Sql = Sql & " jy_ilto DOUBLE, "
            Sql = Sql & " jy_haesu DOUBLE, "
            Sql = Sql & " jy_chongto DOUBLE, "
            Sql = Sql & " jy_extendcode VARCHAR(23) DEFAULT '', "

            Sql = Sql & " jy_hcode VARCHAR(2) DEFAULT '', "
            Sql = Sql & " jy_mcode VARCHAR(2) DEFAULT '', "
            Sql = Sql & " jy_dup1 INTEGER, "

            ' With jy_dd gone from the key, two rows that differ only in a jy_dd-style value must
            ' be told apart by jy_dup.
            Sql = Sql & " PRIMARY KEY ( jy_saup, jy_weibgu, jy_chart, jy_yuhyung, jy_jinchal, jy_dup ), "
            Sql = Sql & " INDEX JyIndex ( jy_chart, jy_hcode, jy_mcode )) "
            If WSREC.DBEtc = "4" Then Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Create-only, with a single free-text jc_chamgo per key combination.
    ''' </summary>
    Private Sub ReJcCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Sql As String = ""
        Dim myDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql = Sql & " jc_saup VARCHAR(2) NOT NULL, "
            Sql = Sql & " jc_weibgu VARCHAR(1) NOT NULL, "
            Sql = Sql & " jc_chart VARCHAR(8) NOT NULL, "
            Sql = Sql & " jc_yuhyung VARCHAR(2) NOT NULL , "
            Sql = Sql & " jc_jinchal VARCHAR(2) NOT NULL, "
            Sql = Sql & " jc_ymd VARCHAR(8) NOT NULL, "
            Sql = Sql & " jc_dup INTEGER NOT NULL, "
            Sql = Sql & " jc_chamgo TEXT, "
            ' jc_ymd is part of the key, so one chart and code set can hold one note per date for
            ' each jc_dup value.
            Sql = Sql & " PRIMARY KEY ( jc_saup, jc_weibgu, jc_chart, jc_yuhyung, jc_jinchal,  jc_ymd , jc_dup )) "
            If WSREC.DBEtc = "4" Then Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' For a missing table, builds the wide table in one statement. For an existing table, runs up
    ''' to four independent upgrade stages, each keyed to its own column or index in the entry
    ''' schema.
    ''' </summary>
    Private Sub hJyCreate(myCon As MySqlConnection, DbName As String, tbName As String) '진료코드
        Dim Sql As String = ""
        Dim myDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' jy_auto is the only primary-key column, so jy_dup and the descriptive columns may
            ' repeat across rows.
            Sql = Sql & " jy_auto BIGINT NOT NULL AUTO_INCREMENT, "
            Sql = Sql & " jy_jrauto BIGINT DEFAULT 0, "
            Sql = Sql & " jy_saup VARCHAR(2) NOT NULL, "
            Sql = Sql & " jy_weibgu VARCHAR(1) NOT NULL, "
            Sql = Sql & " jy_chart VARCHAR(8) NOT NULL, "
            Sql = Sql & " jy_yuhyung VARCHAR(2) NOT NULL, "
            Sql = Sql & " jy_jinchal VARCHAR(2) NOT NULL, "
            Sql = Sql & " jy_dd VARCHAR(2) NOT NULL, "
            Sql = Sql & " jy_ymd VARCHAR(8) NOT NULL, "
            Sql = Sql & " jy_dup INTEGER NOT NULL, "
            Sql = Sql & " jy_mcauto BIGINT DEFAULT 0, "
            Sql = Sql & " jy_yscode VARCHAR(8) DEFAULT '', "
            Sql = Sql & " jy_basis VARCHAR(1) DEFAULT '', "
            Sql = Sql & " jy_secode VARCHAR(8) DEFAULT '', "
            Sql = Sql & " jy_myung VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_gu VARCHAR(1) DEFAULT '', "

            Sql = Sql & " jy_wecode VARCHAR(2) DEFAULT '', "
            Sql = Sql & " jy_hcode VARCHAR(2) DEFAULT '', "
            Sql = Sql & " jy_mcode VARCHAR(2) DEFAULT '', "
            Sql = Sql & " jy_danga DOUBLE DEFAULT 0, "
            Sql = Sql & " jy_jumsu DOUBLE DEFAULT 0, "
            Sql = Sql & " jy_ilto DOUBLE DEFAULT 0, "
            Sql = Sql & " jy_haesu INTEGER DEFAULT 0, "
            Sql = Sql & " jy_chongto INTEGER DEFAULT 0, "
            Sql = Sql & " jy_htoyak DOUBLE DEFAULT 0, "
            Sql = Sql & " jy_yongbup VARCHAR(100) DEFAULT '', "
            Sql = Sql & " jy_chim VARCHAR(1) DEFAULT '', "
            Sql = Sql & " jy_hyul1 VARCHAR(9) DEFAULT '', "
            Sql = Sql & " jy_hyul2 VARCHAR(9) DEFAULT '', "
            Sql = Sql & " jy_hyul3 VARCHAR(9) DEFAULT '', "
            Sql = Sql & " jy_simya VARCHAR(1) DEFAULT '', "

            Sql = Sql & " jy_extendcode VARCHAR(150) DEFAULT '', "

            Sql = Sql & " jy_gyobu INTEGER DEFAULT 0, "
            Sql = Sql & " jy_kumak DOUBLE DEFAULT 0, "
            Sql = Sql & " jy_gumymd VARCHAR(8) DEFAULT '', "
            Sql = Sql & " jy_changeymd VARCHAR(8) DEFAULT '', "
            Sql = Sql & " jy_gschk VARCHAR(1) DEFAULT '', "

            Sql = Sql & " jy_username VARCHAR(20) DEFAULT '', "
            Sql = Sql & " jy_giwang VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " jy_dpgubun VARCHAR(2) DEFAULT '', "

            Sql = Sql & " jy_dpcode VARCHAR(2) DEFAULT '', "
            Sql = Sql & " jy_sutakkiho VARCHAR(8) DEFAULT '', "
            Sql = Sql & " jy_send VARCHAR(1) DEFAULT '', "
            Sql = Sql & " jy_bcode VARCHAR(2) DEFAULT '', "

            Sql = Sql & " jy_jcode VARCHAR(2) DEFAULT '', "
            Sql = Sql & " jy_chamgo VARCHAR(255) DEFAULT '', "

            Sql = Sql & " jy_bs VARCHAR(1) DEFAULT '0', "

            Sql = Sql & " jy_rilto DOUBLE DEFAULT 0, "
            Sql = Sql & " jy_milto DOUBLE DEFAULT 0, "
            Sql = Sql & " jy_lilto DOUBLE DEFAULT 0, "
            Sql = Sql & " jy_dilto DOUBLE DEFAULT 0, "
            Sql = Sql & " jy_bilto DOUBLE DEFAULT 0, "
            Sql = Sql & " jy_ybchasu VARCHAR(10) DEFAULT '', "

            Sql = Sql & " jy_etc1 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_etc2 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_etc3 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_etc4 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_etc5 VARCHAR(255) DEFAULT '', "

            ' The columns from jy_dc through jy_etc15 match the batch added by the jy_dc upgrade
            ' stage, so created and upgraded tables end up with the same set.
            Sql = Sql & " jy_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            Sql = Sql & " jy_orderday VARCHAR(20) DEFAULT '', "
            Sql = Sql & " jy_orderchongto INTEGER DEFAULT 0, "
            Sql = Sql & " jy_tewonyak VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " jy_obasis VARCHAR(1) DEFAULT '', "
            Sql = Sql & " jy_osecode VARCHAR(8) DEFAULT '', "
            Sql = Sql & " jy_ogu VARCHAR(1) DEFAULT '', "
            Sql = Sql & " jy_owecode VARCHAR(2) DEFAULT '', "
            Sql = Sql & " jy_oilto DOUBLE DEFAULT 0, "
            Sql = Sql & " jy_ohaesu INTEGER DEFAULT 0, "
            Sql = Sql & " jy_ochongto INTEGER DEFAULT 0, "
            Sql = Sql & " jy_oyongbup VARCHAR(100) DEFAULT '', "
            Sql = Sql & " jy_ochim VARCHAR(1) DEFAULT '', "
            Sql = Sql & " jy_ohyul1 VARCHAR(9) DEFAULT '', "
            Sql = Sql & " jy_ohyul2 VARCHAR(9) DEFAULT '', "
            Sql = Sql & " jy_ohyul3 VARCHAR(9) DEFAULT '', "
            Sql = Sql & " jy_osimya VARCHAR(1) DEFAULT '', "
            Sql = Sql & " jy_ogonghyu VARCHAR(1) DEFAULT '', "
            Sql = Sql & " jy_ostat VARCHAR(1) DEFAULT '', "
            Sql = Sql & " jy_ogschk VARCHAR(1) DEFAULT '', "
            Sql = Sql & " jy_oextendcode VARCHAR(150) DEFAULT '', "
            Sql = Sql & " jy_ochamgo VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_ogiwang VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " jy_odpgubun VARCHAR(2) DEFAULT '', "
            Sql = Sql & " jy_odpcode VARCHAR(2) DEFAULT '', "
            Sql = Sql & " jy_osend VARCHAR(1) DEFAULT '', "
            '대기작업
            Sql = Sql & " jy_docdate VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_dcdate VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_pudate VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_actdate VARCHAR(20) DEFAULT '', "

            Sql = Sql & " jy_docuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " jy_upuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " jy_dcuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " jy_puuser VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_actuser VARCHAR(255) DEFAULT '', "
            '서명
            Sql = Sql & " jy_insign MEDIUMBLOB, "
            Sql = Sql & " jy_docsign MEDIUMBLOB, "
            Sql = Sql & " jy_upsign MEDIUMBLOB, "
            Sql = Sql & " jy_dcsign MEDIUMBLOB, "
            Sql = Sql & " jy_pusign MEDIUMBLOB, "
            Sql = Sql & " jy_actsign MEDIUMBLOB, "
            '인증서
            Sql = Sql & " jy_incert TEXT, "
            Sql = Sql & " jy_doccert TEXT, "
            Sql = Sql & " jy_upcert TEXT, "
            Sql = Sql & " jy_dccert TEXT, "
            Sql = Sql & " jy_pucert TEXT, "
            Sql = Sql & " jy_actcert TEXT, "

            Sql = Sql & " jy_etc6 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_etc7 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_etc8 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_etc9 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_etc10 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_etc11 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_etc12 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_etc13 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_etc14 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_etc15 VARCHAR(255) DEFAULT '', "
            ' These seven columns match the jy_ordernumber upgrade stage below.
            Sql = Sql & " jy_ordernumber VARCHAR(30) DEFAULT '', "
            Sql = Sql & " jy_durnumber VARCHAR(20) DEFAULT '', "
            Sql = Sql & " jy_etc16 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_etc17 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_etc18 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_etc19 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " jy_etc20 VARCHAR(255) DEFAULT '', "
            ' NOT NULL with default 0, the same definition the jy_daycnt stage adds, so upgraded
            ' rows also start at 0.
            Sql = Sql & " jy_daycnt int(11) NOT NULL DEFAULT 0, "
            Sql = Sql & " PRIMARY KEY ( jy_auto ), "
            ' Begins with jy_chart, jy_ymd and jy_dd, so it serves searches by chart, then date,
            ' then jy_dd; later columns help only when every earlier one is fixed by equality.
            Sql = Sql & " INDEX emrjyindex  ( jy_chart, jy_ymd, jy_dd, jy_jrauto, jy_saup, jy_weibgu, jy_yuhyung, jy_jinchal, jy_auto, jy_dup, jy_yscode, jy_dc ), "
            ' Begins with jy_yscode, for lookups by that code across charts and dates.
            Sql = Sql & " INDEX emrjyindex1 ( jy_yscode, jy_chart, jy_ymd, jy_dd, jy_jrauto, jy_hcode, jy_mcode, jy_gu, jy_wecode ), "
            ' Pairs jy_jrauto with jy_milto; because of the leftmost-prefix rule, lookups on
            ' jy_jrauto alone can use it too.
            Sql = Sql & " INDEX emrjyindex3 ( jy_jrauto, jy_milto )) "
            If WSREC.DBEtc = "4" Then Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Sql, DbName)
        Else

            'hJyCreate-1
            If Not FieldExist(myDt, "jy_dc") Then
                ' Stage keyed to jy_dc: when that column is absent, every column from jy_dc
                ' through jy_etc15 is expected to be absent too, and all of them are added in this
                ' one statement.
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                '20220721 DROP INDEX emrjyindex1  인덱스 삭제 추가
                Sql = Sql & " DROP INDEX emrjyindex1, "
                Sql = Sql & " ADD jy_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                Sql = Sql & " ADD jy_orderday VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD jy_orderchongto INTEGER DEFAULT 0, "
                Sql = Sql & " ADD jy_tewonyak VARCHAR(1) DEFAULT '0', "
                Sql = Sql & " ADD jy_obasis VARCHAR(1) DEFAULT '', "
                Sql = Sql & " ADD jy_osecode VARCHAR(8) DEFAULT '', "
                Sql = Sql & " ADD jy_ogu VARCHAR(1) DEFAULT '', "
                Sql = Sql & " ADD jy_owecode VARCHAR(2) DEFAULT '', "
                Sql = Sql & " ADD jy_oilto DOUBLE DEFAULT 0, "
                Sql = Sql & " ADD jy_ohaesu INTEGER DEFAULT 0, "
                Sql = Sql & " ADD jy_ochongto INTEGER DEFAULT 0, "
                Sql = Sql & " ADD jy_oyongbup VARCHAR(100) DEFAULT '', "
                Sql = Sql & " ADD jy_ochim VARCHAR(1) DEFAULT '', "
                Sql = Sql & " ADD jy_ohyul1 VARCHAR(9) DEFAULT '', "
                Sql = Sql & " ADD jy_ohyul2 VARCHAR(9) DEFAULT '', "
                Sql = Sql & " ADD jy_ohyul3 VARCHAR(9) DEFAULT '', "
                Sql = Sql & " ADD jy_osimya VARCHAR(1) DEFAULT '', "
                Sql = Sql & " ADD jy_ogonghyu VARCHAR(1) DEFAULT '', "
                Sql = Sql & " ADD jy_ostat VARCHAR(1) DEFAULT '', "
                Sql = Sql & " ADD jy_ogschk VARCHAR(1) DEFAULT '', "
                Sql = Sql & " ADD jy_oextendcode VARCHAR(150) DEFAULT '', "
                Sql = Sql & " ADD jy_ochamgo VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_ogiwang VARCHAR(1) DEFAULT '0', "
                Sql = Sql & " ADD jy_odpgubun VARCHAR(2) DEFAULT '', "
                Sql = Sql & " ADD jy_odpcode VARCHAR(2) DEFAULT '', "
                Sql = Sql & " ADD jy_osend VARCHAR(1) DEFAULT '', "
                '대기작업
                Sql = Sql & " ADD jy_docdate VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_dcdate VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_pudate VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_actdate VARCHAR(20) DEFAULT '', "

                Sql = Sql & " ADD jy_docuser VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD jy_upuser VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD jy_dcuser VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD jy_puuser VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_actuser VARCHAR(255) DEFAULT '', "
                '서명
                Sql = Sql & " ADD jy_insign MEDIUMBLOB, "
                Sql = Sql & " ADD jy_docsign MEDIUMBLOB, "
                Sql = Sql & " ADD jy_upsign MEDIUMBLOB, "
                Sql = Sql & " ADD jy_dcsign MEDIUMBLOB, "
                Sql = Sql & " ADD jy_pusign MEDIUMBLOB, "
                Sql = Sql & " ADD jy_actsign MEDIUMBLOB, "
                '인증서
                Sql = Sql & " ADD jy_incert TEXT, "
                Sql = Sql & " ADD jy_doccert TEXT, "
                Sql = Sql & " ADD jy_upcert TEXT, "
                Sql = Sql & " ADD jy_dccert TEXT, "
                Sql = Sql & " ADD jy_pucert TEXT, "
                Sql = Sql & " ADD jy_actcert TEXT, "

                Sql = Sql & " ADD jy_etc6 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_etc7 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_etc8 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_etc9 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_etc10 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_etc11 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_etc12 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_etc13 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_etc14 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_etc15 VARCHAR(255) DEFAULT '', "
                '20220721 INDEX emrjyindex1 ( 추가
                Sql = Sql & " ADD INDEX emrjyindex1 ( jy_yscode, jy_chart, jy_ymd, jy_dd, jy_jrauto, jy_hcode, jy_mcode, jy_gu, jy_wecode )"
                DB_EXECUTE(myCon, Sql, DbName)
            End If
            ' Checked against the entry schema and independent of the jy_dc stage, whose list
            ' lacks these seven columns, so a table missing both gets two ALTERs in turn.
            If Not FieldExist(myDt, "jy_ordernumber") Then
                Sql = " ALTER TABLE " & tbName & " "
                Sql = Sql & " ADD jy_ordernumber VARCHAR(30) DEFAULT '', "
                Sql = Sql & " ADD jy_durnumber VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD jy_etc16 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_etc17 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_etc18 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_etc19 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD jy_etc20 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, Sql, DbName)
            End If

            'hJyCreate-3
            If Not FieldExist(myDt, "jy_daycnt") Then
                Sql = " ALTER TABLE " & tbName & " "
                ' Adding a NOT NULL column with DEFAULT 0 fills every existing row with 0.
                Sql = Sql & " ADD COLUMN jy_daycnt int(11) NOT NULL DEFAULT 0 "
                DB_EXECUTE(myCon, Sql, DbName)
            End If

            'hJyCreate-2
            If Not IndexExist(myDt, "emrjyindex3") Then
                ' IndexExist reads the entry schema, so a table created under the older layout
                ' gets emrjyindex3 here even after the earlier stages have run.
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql = Sql & " ADD INDEX emrjyindex3 ( jy_jrauto, jy_milto ) "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
        End If
    End Sub

End Class
