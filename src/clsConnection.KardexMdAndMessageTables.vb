' Each routine here makes sure one MySQL/MariaDB table matches the layout the program expects. It
' first reads the table's schema through TableSchema_SetDataTable and treats an empty result as
' "table absent". When the table exists, it patches it with ALTER TABLE statements, each guarded
' by FieldExist or IndexExist on a marker column or index so that a repeated call adds nothing
' twice. When the table is absent, it issues one CREATE TABLE IF NOT EXISTS carrying the full,
' current column list. Every statement runs through DB_EXECUTE with DbName, and the setting
' WSREC.DBEtc = "4" switches newly created tables to the Aria engine options.
Partial Public Class clsConnection
#Region "한방 AMD 자료센터 통합"

    Public Sub KardexCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        ' The row count of this schema table is the only test for existence. Zero rows sends
        ' control to the CREATE branch below, and any rows send it to the column patching.
        Dim tableInfo As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If tableInfo.Rows.Count <> 0 Then
            ' kar_rtf is the only column this upgrade path checks or adds. A table that already
            ' has it is left untouched, whatever else differs from the CREATE list below.
            If Not FieldExist(tableInfo, "kar_rtf") Then
                ' Unlike the CREATE branch, the table name here carries no DbName prefix, so MySQL
                ' resolves it against the connection's current default database.
                SQL = " ALTER TABLE " & tbName & " "
                SQL &= " ADD kar_rtf TEXT "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            ' IF NOT EXISTS means that if the schema lookup returned no rows for a table that does
            ' exist, this statement does nothing instead of failing.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' kar_auto is the surrogate key and is filled by the server. kar_itauto is NOT NULL
            ' with no default, so every insert must supply it.
            SQL &= " kar_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL &= " kar_itauto BIGINT NOT NULL, "
            SQL &= " kar_ibymd VARCHAR(8) DEFAULT '', "
            SQL &= " kar_ymd VARCHAR(8) NOT NULL, "
            SQL &= " kar_shift VARCHAR(1) NOT NULL, "
            SQL &= " kar_saup VARCHAR(2) DEFAULT '', "
            SQL &= " kar_chart VARCHAR(8) NOT NULL, "
            SQL &= " kar_yuhyung CHAR(2) NOT NULL, "
            SQL &= " kar_suname VARCHAR(50) NOT NULL, "
            SQL &= " kar_check CHAR(1) DEFAULT '', "
            SQL &= " kar_nai VARCHAR(3) DEFAULT '', "
            SQL &= " kar_sex VARCHAR(1) DEFAULT '', "
            ' The width of 48 matches the width the message tables' upgrade branches widen their
            ' jumin columns to alongside the enctype flag.
            SQL &= " kar_jumin VARCHAR(48) DEFAULT '', "
            SQL &= " kar_jinchal VARCHAR(2) DEFAULT '', "
            SQL &= " kar_bscode VARCHAR(13) DEFAULT '', "
            SQL &= " kar_hd INTEGER DEFAULT 0, "
            SQL &= " kar_opymd VARCHAR(8) NOT NULL, "
            SQL &= " kar_pod INTEGER DEFAULT 0, "
            SQL &= " kar_opname VARCHAR(255) NOT NULL, "
            SQL &= " kar_pasthistory TEXT, "
            SQL &= " kar_bigo TEXT, "
            '본원에 변경되는 칼럼
            SQL &= " kar_outnurse VARCHAR(255) DEFAULT '', "
            SQL &= " kar_outnursesign MEDIUMBLOB, "
            SQL &= " kar_innurse VARCHAR(255) DEFAULT '', "
            SQL &= " kar_innursesign MEDIUMBLOB, "
            SQL &= " kar_username VARCHAR(20) DEFAULT '', "
            SQL &= " kar_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " kar_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " kar_etc3 VARCHAR(255) DEFAULT '', "
            SQL &= " kar_etc4 VARCHAR(255) DEFAULT '', "
            SQL &= " kar_etc5 VARCHAR(255) DEFAULT '', "
            SQL &= " kar_rtf TEXT, "
            SQL &= " PRIMARY KEY ( kar_auto ), "
            ' This composite index follows MySQL's leftmost-prefix rule. It serves lookups that
            ' filter on kar_ymd first, or on kar_ymd plus kar_saup, but not lookups on kar_chart
            ' alone. The final "))" closes both the index and the column list, so any table
            ' options must follow.
            SQL &= " INDEX kardexindex ( kar_ymd, kar_saup, kar_chart, kar_yuhyung, kar_suname, kar_jumin ))"
            ' Table options are valid only after the closing parenthesis of the column list, which
            ' is why they are appended at this point. With any other DBEtc value, the server's
            ' default engine applies.
            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' The result of DB_EXECUTE is not inspected, so a failed CREATE leaves no trace in
            ' this method's flow.
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' This method is private, unlike its three siblings. Its upgrade branch can run up to three
    ''' ALTER statements, and its create branch produces the same end layout, including all three
    ''' emrmdindex indexes.
    ''' </summary>
    Private Sub HMdCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        Dim tableInfo As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If tableInfo.Rows.Count <> 0 Then
            '진료의사/담당의 사인 변경!!!
            If Not FieldExist(tableInfo, "md_dc") Then
                ' This ALTER qualifies the table with DbName, unlike the Kardex and message
                ' upgrades, so it does not depend on the connection's default database.
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The old primary key has to be dropped in the same statement that adds md_auto.
                ' MySQL allows only one AUTO_INCREMENT column, and that column must be a key. The
                ' new key is therefore declared further down in this same ALTER, so the table is
                ' never left with two primary keys or with an unkeyed auto column.
                SQL &= " DROP PRIMARY KEY,"
                ' FIRST places md_auto as column one. When a NOT NULL AUTO_INCREMENT column is
                ' added to an existing table, MySQL numbers the existing rows sequentially, so no
                ' row is left without a key.
                SQL &= " ADD md_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                ' Existing rows receive md_dc = '0' from the default, which lets them satisfy the
                ' NOT NULL constraint and take part in the new indexes right away.
                SQL &= " ADD md_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL &= " ADD md_sign1 MEDIUMBLOB, "
                SQL &= " ADD md_sign2 MEDIUMBLOB, "
                SQL &= " ADD md_sign3 MEDIUMBLOB, "
                SQL &= " ADD md_sign4 MEDIUMBLOB, "
                SQL &= " ADD md_sign5 MEDIUMBLOB, "
                SQL &= " ADD md_sign6 MEDIUMBLOB, "
                SQL &= " ADD md_cert1 TEXT, "
                SQL &= " ADD md_cert2 TEXT, "
                SQL &= " ADD md_cert3 TEXT, "
                SQL &= " ADD md_cert4 TEXT, "
                SQL &= " ADD md_cert5 TEXT, "
                SQL &= " ADD md_cert6 TEXT, "
                '추가
                SQL &= " ADD md_etc6 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD md_etc7 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD md_etc8 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD md_etc9 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD md_etc10 VARCHAR(255) DEFAULT '', "
                ' This re-establishes a primary key on md_auto in place of the key dropped above.
                ' The columns of the previous key are not shown, so any uniqueness they enforced
                ' over md_saup, md_chart and similar columns no longer holds after the upgrade.
                SQL &= " ADD PRIMARY KEY ( md_auto ), "
                ' emrmdindex relies on md_saup, md_chart, md_ibymd, md_ymd and md_dup already
                ' existing in the old table, plus md_dc, which this same statement adds.
                SQL &= " ADD INDEX emrmdindex ( md_saup, md_chart, md_ibymd, md_ymd, md_dup, md_dc ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' tableInfo is the snapshot taken before the md_dc ALTER. That ALTER creates only
            ' emrmdindex, so checking emrmdindex2 and emrmdindex3 against the stale snapshot still
            ' gives the right answer.
            If Not IndexExist(tableInfo, "emrmdindex2") Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Each index has its own statement, so an index that is already present does not
                ' block adding the other one.
                SQL &= " ADD INDEX emrmdindex2 ( md_chart, md_ibymd, md_ymd, md_jyauto, md_yscode, md_dc ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            If Not IndexExist(tableInfo, "emrmdindex3") Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' emrmdindex3 differs from emrmdindex2 by leading with md_saup and skipping
                ' md_ibymd and md_yscode. It serves lookups that start from md_saup.
                SQL &= " ADD INDEX emrmdindex3 ( md_saup, md_chart, md_ymd, md_jyauto, md_dc ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            ' The create branch writes out every column the upgrade path would add, so a fresh
            ' table and an upgraded one end up with the same column names. The only difference is
            ' column order, because md_auto is already first here.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " md_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL &= " md_saup VARCHAR(2) NOT NULL, "
            SQL &= " md_chart VARCHAR(8) NOT NULL, "
            SQL &= " md_ibymd VARCHAR(8) NOT NULL, "
            SQL &= " md_ymd VARCHAR(8) NOT NULL, "
            ' md_dup is NOT NULL with no default and is part of emrmdindex, so inserts must
            ' provide it.
            SQL &= " md_dup INTEGER NOT NULL, "
            SQL &= " md_teymd VARCHAR(8) DEFAULT '', "
            SQL &= " md_yuhyung VARCHAR(2) DEFAULT '', "
            SQL &= " md_bscode VARCHAR(9) DEFAULT '', "
            SQL &= " md_jinchal VARCHAR(2) DEFAULT '', "
            SQL &= " md_suname VARCHAR(50) DEFAULT '', "
            SQL &= " md_jumin VARCHAR(48) DEFAULT '', "
            SQL &= " md_nurse VARCHAR(10) DEFAULT '', "
            SQL &= " md_weymd VARCHAR(8) DEFAULT '', "
            SQL &= " md_ilto VARCHAR(8) DEFAULT '', "
            SQL &= " md_haesu INTEGER DEFAULT 0, "
            SQL &= " md_hcode VARCHAR(2) DEFAULT '', "
            SQL &= " md_mcode VARCHAR(2) DEFAULT '', "
            SQL &= " md_yongbup VARCHAR(100) DEFAULT '', "
            SQL &= " md_chamgo VARCHAR(255) DEFAULT '', "
            SQL &= " md_yscode VARCHAR(8) DEFAULT '',  "
            SQL &= " md_chk1 VARCHAR(1) DEFAULT '', "
            SQL &= " md_user1 VARCHAR(10) DEFAULT '', "
            SQL &= " md_time1 VARCHAR(8) DEFAULT '', "
            SQL &= " md_chk2 VARCHAR(1) DEFAULT '', "
            SQL &= " md_user2 VARCHAR(10) DEFAULT '', "
            SQL &= " md_time2 VARCHAR(8) DEFAULT '', "
            SQL &= " md_chk3  VARCHAR(1) DEFAULT '', "
            SQL &= " md_user3 VARCHAR(10) DEFAULT '', "
            SQL &= " md_time3 VARCHAR(8) DEFAULT '', "
            SQL &= " md_chk4 VARCHAR(1) DEFAULT '', "
            SQL &= " md_user4 VARCHAR(10) DEFAULT '', "
            SQL &= " md_time4 VARCHAR(8) DEFAULT '', "
            SQL &= " md_chk5 VARCHAR(1) DEFAULT '', "
            SQL &= " md_user5 VARCHAR(10) DEFAULT '', "
            SQL &= " md_time5 VARCHAR(8) DEFAULT '', "
            SQL &= " md_chk6 VARCHAR(1) DEFAULT '', "
            SQL &= " md_user6 VARCHAR(10) DEFAULT '', "
            SQL &= " md_time6 VARCHAR(6) DEFAULT '', "
            SQL &= " md_username VARCHAR(20) DEFAULT '', "
            ' md_jyauto defaults to 0 and appears in emrmdindex2 and emrmdindex3, so rows created
            ' without it all share the value 0 in those indexes.
            SQL &= " md_jyauto BIGINT DEFAULT 0, "
            SQL &= " md_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " md_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " md_etc3 VARCHAR(255) DEFAULT '', "
            SQL &= " md_etc4 VARCHAR(255) DEFAULT '', "
            SQL &= " md_etc5 VARCHAR(255) DEFAULT '', "
            '본원 변경된 칼럼   진료의사/담당의사 사인변경 시
            SQL &= " md_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " md_sign1 MEDIUMBLOB, "
            SQL &= " md_sign2 MEDIUMBLOB, "
            SQL &= " md_sign3 MEDIUMBLOB, "
            SQL &= " md_sign4 MEDIUMBLOB, "
            SQL &= " md_sign5 MEDIUMBLOB, "
            SQL &= " md_sign6 MEDIUMBLOB, "
            SQL &= " md_cert1 TEXT, "
            SQL &= " md_cert2 TEXT, "
            SQL &= " md_cert3 TEXT, "
            SQL &= " md_cert4 TEXT, "
            SQL &= " md_cert5 TEXT, "
            SQL &= " md_cert6 TEXT, "
            '추가
            SQL &= " md_etc6 VARCHAR(255) DEFAULT '', "
            SQL &= " md_etc7 VARCHAR(255) DEFAULT '', "
            SQL &= " md_etc8 VARCHAR(255) DEFAULT '', "
            SQL &= " md_etc9 VARCHAR(255) DEFAULT '', "
            SQL &= " md_etc10 VARCHAR(255) DEFAULT '', "
            ' The primary key is the auto column alone. Duplicate combinations of md_saup,
            ' md_chart, md_ymd or md_dup are therefore accepted.
            SQL &= " PRIMARY KEY ( md_auto ), "
            SQL &= " INDEX emrmdindex ( md_saup, md_chart, md_ibymd, md_ymd, md_dup, md_dc ), "
            SQL &= " INDEX emrmdindex2 ( md_chart, md_ibymd, md_ymd, md_jyauto, md_yscode, md_dc ), "
            ' These three inline index definitions carry the same names and columns as the ones
            ' the upgrade branch adds, so IndexExist sees the same indexes whichever path built
            ' the table.
            SQL &= " INDEX emrmdindex3 ( md_saup, md_chart, md_ymd, md_jyauto, md_dc )) "
            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    Public Sub nMessage2Create(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        Dim tableInfo As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If tableInfo.Rows.Count <> 0 Then
            ' msg2_enctype is the marker for this step. The same ALTER adds the flag and widens
            ' msg2_jumin, so both changes happen together or not at all.
            If Not FieldExist(tableInfo, "msg2_enctype") Then
                SQL = " ALTER TABLE " & tbName & " "
                ' When a column with a DEFAULT is added, MySQL fills existing rows with that
                ' default, so every row already stored is marked 'Y'.
                SQL &= " ADD msg2_enctype VARCHAR(1) DEFAULT 'Y', "
                ' MODIFY replaces the whole column definition. NOT NULL is restated here because
                ' leaving it out would make msg2_jumin nullable, and msg2_jumin is part of this
                ' table's primary key.
                SQL &= " MODIFY msg2_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' This check is independent of the enctype check above. It uses msg2_etc31 as the
            ' marker for all ten columns from etc31 to etc40, so a table that has etc31 but lacks
            ' a later one is not repaired.
            If Not FieldExist(tableInfo, "msg2_etc31") Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL &= " ADD msg2_etc31 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD msg2_etc32 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD msg2_etc33 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD msg2_etc34 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD msg2_etc35 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD msg2_etc36 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD msg2_etc37 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD msg2_etc38 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD msg2_etc39 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD msg2_etc40 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            ' This table has no auto column. Rows are identified only by the six-column primary
            ' key declared at the end.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " msg2_yoyangkiho VARCHAR(8) NOT NULL, "
            SQL &= " msg2_ymd VARCHAR(8) NOT NULL, "
            SQL &= " msg2_jumin VARCHAR(48) NOT NULL, "
            SQL &= " msg2_suname VARCHAR(50) NOT NULL, "
            SQL &= " msg2_saup VARCHAR(2) NOT NULL, "
            SQL &= " msg2_jinchal VARCHAR(2) NOT NULL, "
            SQL &= " msg2_yuhyung VARCHAR(2) DEFAULT '', "
            SQL &= " msg2_jongbl VARCHAR(1) DEFAULT '', "
            SQL &= " msg2_type VARCHAR(1) DEFAULT '', "
            SQL &= " msg2_chymd VARCHAR(8) DEFAULT '', "
            SQL &= " msg2_piboname VARCHAR(50) DEFAULT '', "
            SQL &= " msg2_saupkiho VARCHAR(11) DEFAULT '', "
            SQL &= " msg2_sisulkiho VARCHAR(11) DEFAULT '', "
            SQL &= " msg2_resymd VARCHAR(8) DEFAULT '', "
            SQL &= " msg2_specialcode VARCHAR(4) DEFAULT '', "
            SQL &= " msg2_dmdrest DOUBLE DEFAULT 0, "
            SQL &= " msg2_ykiho1 VARCHAR(8) DEFAULT '', "
            SQL &= " msg2_ykiho2 VARCHAR(8) DEFAULT '', "
            SQL &= " msg2_ykiho3 VARCHAR(8) DEFAULT '', "
            SQL &= " msg2_ykiho4 VARCHAR(8) DEFAULT '', "
            SQL &= " msg2_ymyung1 VARCHAR(50) DEFAULT '', "
            SQL &= " msg2_ymyung2 VARCHAR(50) DEFAULT '', "
            SQL &= " msg2_ymyung3 VARCHAR(50) DEFAULT '', "
            SQL &= " msg2_ymyung4 VARCHAR(50) DEFAULT '', "
            SQL &= " msg2_dprtyn VARCHAR(1) DEFAULT '', "
            SQL &= " msg2_obstymd VARCHAR(8) DEFAULT '', "
            SQL &= " msg2_requestyn VARCHAR(8) DEFAULT '', "
            SQL &= " msg2_clientinfo VARCHAR(50) DEFAULT '', "
            SQL &= " msg2_clientjumin VARCHAR(13) DEFAULT '', "
            SQL &= " msg2_date VARCHAR(14) DEFAULT '', "
            SQL &= " msg2_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc3 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc4 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc5 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_baby VARCHAR(1) DEFAULT '0', "
            SQL &= " msg2_motherjumin VARCHAR(13) DEFAULT '', "
            SQL &= " msg2_etc6 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc7 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc8 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc9 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc10 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_pregyn VARCHAR(1) DEFAULT '0', "
            SQL &= " msg2_pregrest DOUBLE DEFAULT 0, "
            SQL &= " msg2_etc11 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc12 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc13 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc14 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc15 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_resdate VARCHAR(8) DEFAULT '', "
            SQL &= " msg2_etc16 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc17 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc18 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc19 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc20 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc21 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc22 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc23 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc24 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc25 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc26 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc27 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc28 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc29 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc30 VARCHAR(255) DEFAULT '', "
            ' In a new table, msg2_enctype is created already in its final form, which the upgrade
            ' branch otherwise reaches in two separate steps.
            SQL &= " msg2_enctype VARCHAR(1) DEFAULT 'Y', "
            SQL &= " msg2_etc31 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc32 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc33 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc34 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc35 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc36 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc37 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc38 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc39 VARCHAR(255) DEFAULT '', "
            SQL &= " msg2_etc40 VARCHAR(255) DEFAULT '', "
            ' The six key columns together must be unique. An insert that repeats the same
            ' yoyangkiho, ymd, jumin, suname, saup and jinchal is rejected, and all six are NOT
            ' NULL, so none can be left empty by omission.
            SQL &= " PRIMARY KEY ( msg2_yoyangkiho, msg2_ymd, msg2_jumin, msg2_suname, msg2_saup, msg2_jinchal )) "
            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    Public Sub nMessage4Create(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        Dim tableInfo As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If tableInfo.Rows.Count <> 0 Then
            ' msg4_enctype is the only marker this upgrade checks. Apart from the flag and the
            ' wider jumin, no other column is compared with the CREATE list.
            If Not FieldExist(tableInfo, "msg4_enctype") Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL &= " ADD msg4_enctype VARCHAR(1) DEFAULT 'Y', "
                ' MODIFY makes msg4_jumin NOT NULL. In the CREATE branch the column has DEFAULT ''
                ' and no NOT NULL, so an upgraded table and a fresh one disagree on whether NULL
                ' is allowed. MySQL in strict mode refuses this MODIFY if any row already holds
                ' NULL.
                SQL &= " MODIFY msg4_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            ' Unlike msg2, this table is keyed by an auto column. Several rows with identical
            ' content are therefore allowed.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " msg4_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL &= " msg4_saup VARCHAR(2) NOT NULL, "
            SQL &= " msg4_weibgu VARCHAR(1) NOT NULL, "
            SQL &= " msg4_chart VARCHAR(8) NOT NULL, "
            SQL &= " msg4_yuhyung VARCHAR(2) NOT NULL, "
            SQL &= " msg4_jinchal VARCHAR(8) NOT NULL, "
            SQL &= " msg4_ymd VARCHAR(8) NOT NULL, "
            SQL &= " msg4_kwamok VARCHAR(4) DEFAULT '', "
            SQL &= " msg4_gubun VARCHAR(1) DEFAULT '0', "
            SQL &= " msg4_jumin VARCHAR(48) DEFAULT '', "
            SQL &= " msg4_suname VARCHAR(50) DEFAULT '', "
            SQL &= " msg4_jongbl VARCHAR(1) DEFAULT '', "
            ' The m2-prefixed columns repeat the names of msg2's resymd, specialcode, dmdrest,
            ' ykiho, ymyung and requestyn columns, which gives each row its own copy of those
            ' values.
            SQL &= " msg4_m2resymd VARCHAR(8) DEFAULT '', "
            SQL &= " msg4_m2specialcode VARCHAR(4) DEFAULT '', "
            SQL &= " msg4_m2dmdrest DOUBLE DEFAULT 0, "
            SQL &= " msg4_m2ykiho1 VARCHAR(8) DEFAULT '', "
            SQL &= " msg4_m2ykiho2 VARCHAR(8) DEFAULT '', "
            SQL &= " msg4_m2ykiho3 VARCHAR(8) DEFAULT '', "
            SQL &= " msg4_m2ykiho4 VARCHAR(8) DEFAULT '', "
            SQL &= " msg4_m2ymyung1 VARCHAR(50) DEFAULT '', "
            SQL &= " msg4_m2ymyung2 VARCHAR(50) DEFAULT '', "
            SQL &= " msg4_m2ymyung3 VARCHAR(50) DEFAULT '', "
            SQL &= " msg4_m2ymyung4 VARCHAR(50) DEFAULT '', "
            SQL &= " msg4_m2requestyn VARCHAR(1) DEFAULT '', "
            SQL &= " msg4_bongubun VARCHAR(1) DEFAULT '', "
            SQL &= " msg4_ilsu INTEGER DEFAULT 0, "
            SQL &= " msg4_toyakilsu INTEGER DEFAULT 0, "
            SQL &= " msg4_bonkumak DOUBLE DEFAULT 0, "
            SQL &= " msg4_dmdkumak DOUBLE DEFAULT 0, "
            SQL &= " msg4_chungkumak DOUBLE DEFAULT 0, "
            SQL &= " msg4_dmdrest DOUBLE DEFAULT 0, "
            SQL &= " msg4_skcode VARCHAR(5) DEFAULT '', "
            SQL &= " msg4_outykiho VARCHAR(8) DEFAULT '', "
            ' ingubun defaults to '9' and gyobuyn to 'N', so rows inserted without these fields
            ' carry those values rather than empty strings.
            SQL &= " msg4_ingubun VARCHAR(1) DEFAULT '9', "
            SQL &= " msg4_gyobuyn VARCHAR(1) DEFAULT 'N', "
            SQL &= " msg4_gyobu VARCHAR(13) DEFAULT '', "
            SQL &= " msg4_disnumber VARCHAR(23) DEFAULT '', "
            SQL &= " msg4_specialcode VARCHAR(4) DEFAULT '', "
            SQL &= " msg4_requestyn VARCHAR(1) DEFAULT '', "
            SQL &= " msg4_clientinfo VARCHAR(50) DEFAULT '', "
            SQL &= " msg4_clientjumin VARCHAR(13) DEFAULT '', "
            SQL &= " msg4_senddate VARCHAR(14) DEFAULT '', "
            ' The adm-prefixed group repeats the base set of columns from bongubun to requestyn
            ' under a second prefix, and the can-prefixed group further down holds a smaller set.
            ' An insert or update has to target the right group.
            SQL &= " msg4_admtype VARCHAR(2) DEFAULT '', "
            SQL &= " msg4_admnumber VARCHAR(23) DEFAULT '', "
            SQL &= " msg4_admbongubun VARCHAR(1) DEFAULT '', "
            SQL &= " msg4_admilsu INTEGER DEFAULT 0, "
            SQL &= " msg4_admtoyakilsu INTEGER DEFAULT 0, "
            SQL &= " msg4_admbonkumak DOUBLE DEFAULT 0, "
            SQL &= " msg4_admdmdkumak DOUBLE DEFAULT 0, "
            SQL &= " msg4_admchungkumak DOUBLE DEFAULT 0, "
            SQL &= " msg4_admdmdrest DOUBLE DEFAULT 0, "
            SQL &= " msg4_admskcode VARCHAR(5) DEFAULT '', "
            SQL &= " msg4_admingubun VARCHAR(1) DEFAULT '9', "
            SQL &= " msg4_admgyobuyn VARCHAR(1) DEFAULT 'N', "
            SQL &= " msg4_admgyobu VARCHAR(13) DEFAULT '', "
            SQL &= " msg4_admdisnumber VARCHAR(23) DEFAULT '', "
            SQL &= " msg4_admspecialcode VARCHAR(4) DEFAULT '', "
            SQL &= " msg4_admrequestyn VARCHAR(1) DEFAULT '', "
            SQL &= " msg4_admdate VARCHAR(14) DEFAULT '', "
            SQL &= " msg4_admprogram VARCHAR(30) DEFAULT '', "
            SQL &= " msg4_cantype VARCHAR(2) DEFAULT '', "
            SQL &= " msg4_candmdrest DOUBLE DEFAULT 0, "
            SQL &= " msg4_candate VARCHAR(14) DEFAULT '', "
            SQL &= " msg4_canclientinfo VARCHAR(50) DEFAULT '', "
            SQL &= " msg4_canclientjumin VARCHAR(13) DEFAULT '', "
            SQL &= " msg4_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " msg4_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " msg4_etc3 VARCHAR(255) DEFAULT '', "
            SQL &= " msg4_etc4 VARCHAR(255) DEFAULT '', "
            SQL &= " msg4_etc5 VARCHAR(255) DEFAULT '', "
            SQL &= " msg4_baby VARCHAR(1) DEFAULT '0', "
            SQL &= " msg4_motherjumin VARCHAR(13) DEFAULT '', "
            SQL &= " msg4_etc6 VARCHAR(255) DEFAULT '', "
            SQL &= " msg4_etc7 VARCHAR(255) DEFAULT '', "
            SQL &= " msg4_etc8 VARCHAR(255) DEFAULT '', "
            SQL &= " msg4_etc9 VARCHAR(255) DEFAULT '', "
            SQL &= " msg4_etc10 VARCHAR(255) DEFAULT '', "
            SQL &= " msg4_m2pregyn VARCHAR(1) DEFAULT '0', "
            SQL &= " msg4_m2pregrest DOUBLE DEFAULT 0, "
            SQL &= " msg4_pregyn VARCHAR(1) DEFAULT '0', "
            SQL &= " msg4_pregkumak DOUBLE DEFAULT 0, "
            SQL &= " msg4_pregbigup DOUBLE DEFAULT 0, "
            SQL &= " msg4_pregrest DOUBLE DEFAULT 0, "
            SQL &= " msg4_admpregyn VARCHAR(1) DEFAULT '0', "
            SQL &= " msg4_admpregkumak DOUBLE DEFAULT 0, "
            SQL &= " msg4_admpregbigup DOUBLE DEFAULT 0, "
            SQL &= " msg4_admpregrest DOUBLE DEFAULT 0, "
            SQL &= " msg4_canpregrest DOUBLE DEFAULT 0, "
            SQL &= " msg4_etc11 VARCHAR(255) DEFAULT '', "
            SQL &= " msg4_etc12 VARCHAR(255) DEFAULT '', "
            SQL &= " msg4_etc13 VARCHAR(255) DEFAULT '', "
            SQL &= " msg4_etc14 VARCHAR(255) DEFAULT '', "
            SQL &= " msg4_etc15 VARCHAR(255) DEFAULT '', "
            ' As in msg2, a new table gets enctype directly with default 'Y', matching what the
            ' upgrade branch adds to older tables.
            SQL &= " msg4_enctype VARCHAR(1) DEFAULT 'Y', "
            SQL &= " PRIMARY KEY ( msg4_auto ), "
            ' Under the leftmost-prefix rule, msg4index serves lookups that filter on msg4_saup
            ' first and then on the following columns in this order. msg4_kwamok, being last,
            ' narrows results only after all six earlier columns match.
            SQL &= " INDEX msg4index ( msg4_saup, msg4_weibgu, msg4_chart, msg4_yuhyung, msg4_jinchal, msg4_ymd, msg4_kwamok )) "
            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

#End Region

End Class
