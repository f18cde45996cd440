' Creates or upgrades the MySQL or MariaDB tables for several record kinds, with one private Sub
' per table, each taking an open connection, a database name and a table name. Every Sub first
' reads the table's schema through TableSchema_SetDataTable and treats zero rows as a missing
' table. It then builds one DDL string by concatenation and hands it to DB_EXECUTE. scCreate,
' TjCreate and NuCreate only create a table keyed on its natural columns. VsCreate, MdCreate and
' nsCreate also upgrade an existing table in place, moving it to an auto-increment key, adding
' status, audit and signature columns and adding secondary indexes, with each step guarded by a
' column or index check against the schema read at the start. All six add Aria table options when
' WSREC.DBEtc is "4".
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the table only when the schema lookup returns no rows; an existing table is left
    ''' exactly as it is, with no column upgrades. The key is composite on sc_jinchal, sc_ymd and
    ''' sc_time, so the server rejects a second row with the same three values.
    ''' </summary>
    Private Sub scCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim idx As String = ""

        ' A zero row count from the schema lookup is the only signal that the table is missing.
        ' The IF NOT EXISTS clause below still keeps the statement from failing if the table
        ' appears between this check and the execute.
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            ' DbName and tbName are spliced in unquoted, so both must be plain identifiers the
            ' server accepts without backticks. Every fragment starts with a space so adjacent
            ' pieces never run together.
            idx = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
            idx = idx & " sc_jinchal VARCHAR(2) NOT NULL, "
            idx = idx & " sc_ymd VARCHAR(8) NOT NULL, "
            idx = idx & " sc_time VARCHAR(5) NOT NULL, "
            idx = idx & " sc_chart VARCHAR(8) DEFAULT '', "
            idx = idx & " sc_sayucode VARCHAR(6) DEFAULT '', "
            idx = idx & " sc_sayu TEXT, "
            idx = idx & " sc_keysc VARCHAR(1) DEFAULT '', "
            idx = idx & " sc_suname VARCHAR(50) DEFAULT '', "
            ' This fragment closes the column list; table options must come after the closing
            ' parenthesis, which is why the engine clause is appended afterwards.
            idx = idx & " PRIMARY KEY( sc_jinchal, sc_ymd, sc_time )) "
            ' When WSREC.DBEtc equals "4" the table is created with the Aria engine, page row
            ' format and Transactional=0; otherwise the server's default engine applies.
            If WSREC.DBEtc = "4" Then
                idx = idx & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' Runs only on the create path, so nothing is executed when the table already exists.
            DB_EXECUTE(myCon, idx, DbName)
        End If
    End Sub


    ''' <summary>
    ''' Same create-only pattern as scCreate, keyed on tj_saup, tj_chart, tj_ibymd and tj_ymd, so at
    ''' most one row exists per combination of those four values. An existing table is never altered
    ''' here, so columns added to this list will not reach databases where the table already exists.
    ''' </summary>
    Private Sub TjCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim idx As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            idx = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            idx = idx & " tj_saup VARCHAR(2) NOT NULL, "
            idx = idx & " tj_chart VARCHAR(8) NOT NULL, "
            idx = idx & " tj_ibymd VARCHAR(8) NOT NULL, "
            idx = idx & " tj_ymd VARCHAR(8) NOT NULL, "
            idx = idx & " tj_teymd VARCHAR(8) DEFAULT '', "
            idx = idx & " tj_yuhyung VARCHAR(2) DEFAULT '', "
            idx = idx & " tj_bscode VARCHAR(9) DEFAULT '', "
            idx = idx & " tj_jinchal VARCHAR(2) DEFAULT '', "
            idx = idx & " tj_suname VARCHAR(50) DEFAULT '', "
            idx = idx & " tj_jumin VARCHAR(48) DEFAULT '', "
            idx = idx & " tj_nurse VARCHAR(10) DEFAULT '', "
            idx = idx & " tj_weymd VARCHAR(8) DEFAULT '', "
            idx = idx & " tj_jindanmyung VARCHAR(60) DEFAULT '', "
            idx = idx & " tj_susulmyung VARCHAR(60) DEFAULT '', "
            idx = idx & " tj_ibkwajang  VARCHAR(60) DEFAULT '', "
            idx = idx & " tj_ibmain VARCHAR(10) DEFAULT '', "
            idx = idx & " tj_ibnurse VARCHAR(10) DEFAULT '', "
            idx = idx & " tj_ibwon VARCHAR(10) DEFAULT '', "
            idx = idx & " tj_ibtime VARCHAR(10) DEFAULT '', "
            idx = idx & " tj_tekwajang VARCHAR(10) DEFAULT '', "
            idx = idx & " tj_temain VARCHAR(10) DEFAULT '', "
            idx = idx & " tj_tenurse VARCHAR(10) DEFAULT '', "
            idx = idx & " tj_tewon VARCHAR(10) DEFAULT '', "
            idx = idx & " tj_teteymd VARCHAR(8) DEFAULT '', "
            idx = idx & " tj_tetime VARCHAR(4) DEFAULT '', "
            idx = idx & " tj_username VARCHAR(20) DEFAULT '', "
            ' Composite primary key; this table has no auto-increment column.
            idx = idx & " PRIMARY KEY ( tj_saup, tj_chart, tj_ibymd, tj_ymd ))  "
            If WSREC.DBEtc = "4" Then
                idx = idx & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, idx, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Either upgrades an existing table through up to four guarded ALTER statements or creates it
    ''' fresh with the final layout in one CREATE. All the guards test the DataTable read once at
    ''' the top, which is not refreshed after any ALTER runs. Example: a table lacking vs_dc,
    ''' emrvsindex2, emrvsindex3 and vs_bmi gets all four ALTERs in order, ending with the columns
    ''' and indexes the CREATE branch would build; a table lacking none of them gets no statement at
    ''' all.
    ''' </summary>
    Private Sub VsCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim idx As String = ""
        ' This schema snapshot is shared by every check below; a nonzero row count selects the
        ' upgrade branch.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            ' A missing vs_dc is taken to mean the old layout, and this statement assumes that
            ' layout has a primary key to drop.
            If Not FieldExist(dt, "vs_dc") Then
                idx = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Dropping the old key, adding vs_auto and declaring it the new primary key happen
                ' in one ALTER because the server requires an AUTO_INCREMENT column to be part of
                ' a key. If they were split into separate statements, the ADD of vs_auto on its
                ' own would be rejected.
                idx = idx & " DROP PRIMARY KEY,"
                ' FIRST puts vs_auto at the start of the column order, and the server numbers
                ' existing rows as the column is added. The other ADD clauses give no position, so
                ' those columns go after the existing ones in the order listed.
                idx = idx & " ADD vs_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                ' Existing rows receive '0' in vs_dc through the default, and vs_dc is the last
                ' column of every secondary index.
                idx = idx & " ADD vs_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                idx = idx & " ADD vs_indate VARCHAR(20) DEFAULT '', "
                idx = idx & " ADD vs_update VARCHAR(20) DEFAULT '', "
                idx = idx & " ADD vs_dcdate VARCHAR(20) DEFAULT '', "
                idx = idx & " ADD vs_upuser VARCHAR(20) DEFAULT '', "
                idx = idx & " ADD vs_dcuser VARCHAR(20) DEFAULT '', "
                idx = idx & " ADD vs_insign MEDIUMBLOB, "
                idx = idx & " ADD vs_upsign MEDIUMBLOB, "
                idx = idx & " ADD vs_dcsign MEDIUMBLOB, "
                idx = idx & " ADD vs_incert TEXT, "
                idx = idx & " ADD vs_upcert TEXT, "
                idx = idx & " ADD vs_dccert TEXT, "
                idx = idx & " ADD vs_etc6 VARCHAR(255) DEFAULT '', "
                idx = idx & " ADD vs_etc7 VARCHAR(255) DEFAULT '', "
                idx = idx & " ADD vs_etc8 VARCHAR(255) DEFAULT '', "
                idx = idx & " ADD vs_etc9 VARCHAR(255) DEFAULT '', "
                idx = idx & " ADD vs_etc10 VARCHAR(255) DEFAULT '', "
                idx = idx & " ADD vs_shift VARCHAR(1) DEFAULT 'D', "
                idx = idx & " ADD PRIMARY KEY ( vs_auto ), "
                ' emrvsindex is not UNIQUE, so it does not stop two rows from sharing the same
                ' saup, chart, dates and time; only vs_auto is kept unique by this statement.
                idx = idx & " ADD INDEX emrvsindex ( vs_saup, vs_chart, vs_ibymd, vs_ymd, vs_time, vs_dc ) "
                DB_EXECUTE(myCon, idx, DbName)
            End If
            ' Checked independently of the vs_dc step, so a table upgraded earlier but without
            ' this index still gets it. The check reads the same snapshot as the step above.
            If Not IndexExist(dt, "emrvsindex2") Then
                idx = " ALTER TABLE " & DbName & "." & tbName & " "
                idx = idx & " ADD INDEX emrvsindex2 ( vs_chart, vs_ibymd, vs_ymd, vs_time, vs_dc ) "
                DB_EXECUTE(myCon, idx, DbName)
            End If
            ' emrvsindex3 leads with vs_ymd and vs_bscode instead of the chart number, so it can
            ' serve searches by date that do not name a chart.
            If Not IndexExist(dt, "emrvsindex3") Then
                idx = " ALTER TABLE " & DbName & "." & tbName & " "
                idx = idx & " ADD INDEX emrvsindex3 ( vs_ymd, vs_bscode, vs_time, vs_etc1, vs_dc ) "
                DB_EXECUTE(myCon, idx, DbName)
            End If
            ' vs_bmi and vs_spo2 are placed with AFTER, which requires vs_height and vs_glucose to
            ' exist already. emrvsindex4 is created only inside this step, so a table that already
            ' has vs_bmi is not checked for that index.
            If Not FieldExist(dt, "vs_bmi") Then
                idx = " ALTER TABLE " & DbName & "." & tbName & " "
                idx = idx & " ADD vs_bmi VARCHAR(10) DEFAULT '' AFTER vs_height, "
                idx = idx & " ADD vs_spo2 VARCHAR(20) DEFAULT '' AFTER vs_glucose, "
                idx = idx & " ADD INDEX emrvsindex4 ( vs_chart, vs_ymd, vs_time, vs_dc ) "
                DB_EXECUTE(myCon, idx, DbName)
            End If
        Else
            ' On the fresh-table branch, the full final layout, including every column and index
            ' the upgrade steps add, is built in one statement.
            idx = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            idx = idx & " vs_auto BIGINT NOT NULL AUTO_INCREMENT, "
            idx = idx & " vs_saup VARCHAR(2) NOT NULL, "
            idx = idx & " vs_chart VARCHAR(8) NOT NULL, "
            idx = idx & " vs_ibymd VARCHAR(8) NOT NULL, "
            idx = idx & " vs_ymd VARCHAR(8) NOT NULL, "
            idx = idx & " vs_time VARCHAR(6) NOT NULL, "
            idx = idx & " vs_teymd VARCHAR(8) DEFAULT '', "
            idx = idx & " vs_yuhyung VARCHAR(2) DEFAULT '', "
            idx = idx & " vs_bscode VARCHAR(9) DEFAULT '', "
            idx = idx & " vs_jinchal VARCHAR(2) DEFAULT '', "
            idx = idx & " vs_suname VARCHAR(50) DEFAULT '', "
            idx = idx & " vs_jumin VARCHAR(48) DEFAULT '', "
            idx = idx & " vs_nurse VARCHAR(10) DEFAULT '', "
            idx = idx & " vs_weymd VARCHAR(8) DEFAULT '', "
            idx = idx & " vs_hulap1 VARCHAR(10) DEFAULT '', "
            idx = idx & " vs_hulap2 VARCHAR(10) DEFAULT '', "
            idx = idx & " vs_maekbak VARCHAR(10) DEFAULT '', "
            idx = idx & " vs_cheon VARCHAR(10) DEFAULT '', "
            idx = idx & " vs_hohup VARCHAR(10) DEFAULT '', "
            idx = idx & " vs_weight VARCHAR(10) DEFAULT '', "
            idx = idx & " vs_height VARCHAR(10) DEFAULT '', "
            idx = idx & " vs_bmi VARCHAR(10) DEFAULT '', "
            idx = idx & " vs_intake VARCHAR(10) DEFAULT '', "
            idx = idx & " vs_urine VARCHAR(16) DEFAULT '', "
            idx = idx & " vs_stools VARCHAR(16) DEFAULT '', "
            idx = idx & " vs_fluids VARCHAR(16) DEFAULT '', "
            idx = idx & " vs_blood VARCHAR(16) DEFAULT '', "
            idx = idx & " vs_aspiration VARCHAR(16) DEFAULT '', "
            idx = idx & " vs_drainage VARCHAR(16) DEFAULT '', "
            idx = idx & " vs_vomitus VARCHAR(16) DEFAULT '', "
            idx = idx & " vs_username VARCHAR(20) DEFAULT '', "
            idx = idx & " vs_glucose VARCHAR(20) DEFAULT '', "
            idx = idx & " vs_spo2 VARCHAR(20) DEFAULT '', "
            idx = idx & " vs_etc1 VARCHAR(255) DEFAULT '', "
            idx = idx & " vs_etc2 VARCHAR(255) DEFAULT '', "
            idx = idx & " vs_etc3 VARCHAR(255) DEFAULT '', "
            idx = idx & " vs_etc4 VARCHAR(255) DEFAULT '', "
            idx = idx & " vs_etc5 VARCHAR(255) DEFAULT '', "
            idx = idx & " vs_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            idx = idx & " vs_indate VARCHAR(20) DEFAULT '', "
            idx = idx & " vs_update VARCHAR(20) DEFAULT '', "
            idx = idx & " vs_dcdate VARCHAR(20) DEFAULT '', "
            idx = idx & " vs_upuser VARCHAR(20) DEFAULT '', "
            idx = idx & " vs_dcuser VARCHAR(20) DEFAULT '', "
            idx = idx & " vs_insign MEDIUMBLOB, "
            idx = idx & " vs_upsign MEDIUMBLOB, "
            idx = idx & " vs_dcsign MEDIUMBLOB, "
            idx = idx & " vs_incert TEXT, "
            idx = idx & " vs_upcert TEXT, "
            idx = idx & " vs_dccert TEXT, "
            idx = idx & " vs_etc6 VARCHAR(255) DEFAULT '', "
            idx = idx & " vs_etc7 VARCHAR(255) DEFAULT '', "
            idx = idx & " vs_etc8 VARCHAR(255) DEFAULT '', "
            idx = idx & " vs_etc9 VARCHAR(255) DEFAULT '', "
            idx = idx & " vs_etc10 VARCHAR(255) DEFAULT '', "
            idx = idx & " vs_shift VARCHAR(1) DEFAULT 'D', "
            idx = idx & " PRIMARY KEY ( vs_auto ), "
            idx = idx & " INDEX emrvsindex ( vs_saup, vs_chart, vs_ibymd, vs_ymd, vs_time, vs_dc ), "
            idx = idx & " INDEX emrvsindex2 ( vs_chart, vs_ibymd, vs_ymd, vs_time, vs_dc ), "
            idx = idx & " INDEX emrvsindex3 ( vs_ymd, vs_bscode, vs_time, vs_etc1, vs_dc ), "
            idx = idx & " INDEX emrvsindex4 ( vs_chart, vs_ymd, vs_time, vs_dc ) ) "
            If WSREC.DBEtc = "4" Then
                idx = idx & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, idx, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Same two-branch structure as VsCreate: an existing table is upgraded through guarded ALTERs
    ''' checked against a single schema snapshot, and a missing one is created with the final layout
    ''' in one CREATE.
    ''' </summary>
    Private Sub MdCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim idx As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            ' A missing md_dc is taken to mean the old layout. As in VsCreate, the key swap to
            ' md_auto happens in one ALTER because an AUTO_INCREMENT column must be keyed when it
            ' is added. The six sign and six cert columns are numbered 1 to 6, matching the six
            ' md_chk, md_user and md_time groups in the CREATE branch.
            If Not FieldExist(dt, "md_dc") Then
                idx = " ALTER TABLE " & DbName & "." & tbName & " "
                idx = idx & " DROP PRIMARY KEY,"
                idx = idx & " ADD md_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                idx = idx & " ADD md_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                idx = idx & " ADD md_sign1 MEDIUMBLOB, "
                idx = idx & " ADD md_sign2 MEDIUMBLOB, "
                idx = idx & " ADD md_sign3 MEDIUMBLOB, "
                idx = idx & " ADD md_sign4 MEDIUMBLOB, "
                idx = idx & " ADD md_sign5 MEDIUMBLOB, "
                idx = idx & " ADD md_sign6 MEDIUMBLOB, "
                idx = idx & " ADD md_cert1 TEXT, "
                idx = idx & " ADD md_cert2 TEXT, "
                idx = idx & " ADD md_cert3 TEXT, "
                idx = idx & " ADD md_cert4 TEXT, "
                idx = idx & " ADD md_cert5 TEXT, "
                idx = idx & " ADD md_cert6 TEXT, "
                idx = idx & " ADD md_etc6 VARCHAR(255) DEFAULT '', "
                idx = idx & " ADD md_etc7 VARCHAR(255) DEFAULT '', "
                idx = idx & " ADD md_etc8 VARCHAR(255) DEFAULT '', "
                idx = idx & " ADD md_etc9 VARCHAR(255) DEFAULT '', "
                idx = idx & " ADD md_etc10 VARCHAR(255) DEFAULT '', "
                idx = idx & " ADD PRIMARY KEY ( md_auto ), "
                ' This is a plain, non-unique index, and existing rows get md_dc '0' from its
                ' default.
                idx = idx & " ADD INDEX emrmdindex ( md_saup, md_chart, md_ibymd, md_ymd, md_dup, md_dc ) "
                DB_EXECUTE(myCon, idx, DbName)
            End If
            ' Added independently of the md_dc step, so a table that already went through that
            ' step still receives this index.
            If Not IndexExist(dt, "emrmdindex2") Then
                idx = " ALTER TABLE " & DbName & "." & tbName & " "
                idx = idx & " ADD INDEX emrmdindex2 ( md_chart, md_ibymd, md_ymd, md_jyauto, md_yscode, md_dc ) "
                DB_EXECUTE(myCon, idx, DbName)
            End If
            If Not IndexExist(dt, "emrmdindex3") Then
                idx = " ALTER TABLE " & DbName & "." & tbName & " "
                idx = idx & " ADD INDEX emrmdindex3 ( md_saup, md_chart, md_ymd, md_jyauto, md_dc ) "
                DB_EXECUTE(myCon, idx, DbName)
            End If
        Else
            idx = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            idx = idx & " md_auto BIGINT NOT NULL AUTO_INCREMENT, "
            idx = idx & " md_saup VARCHAR(2) NOT NULL, "
            idx = idx & " md_chart VARCHAR(8) NOT NULL, "
            idx = idx & " md_ibymd VARCHAR(8) NOT NULL, "
            idx = idx & " md_ymd VARCHAR(8) NOT NULL, "
            ' md_dup is NOT NULL with no default, so every insert must supply it.
            idx = idx & " md_dup INTEGER NOT NULL, "
            idx = idx & " md_teymd VARCHAR(8) DEFAULT '', "
            idx = idx & " md_yuhyung VARCHAR(2) DEFAULT '', "
            idx = idx & " md_bscode VARCHAR(9) DEFAULT '', "
            idx = idx & " md_jinchal VARCHAR(2) DEFAULT '', "
            idx = idx & " md_suname VARCHAR(50) DEFAULT '', "
            idx = idx & " md_jumin VARCHAR(48) DEFAULT '', "
            idx = idx & " md_nurse VARCHAR(10) DEFAULT '', "
            idx = idx & " md_weymd VARCHAR(8) DEFAULT '', "
            idx = idx & " md_ilto VARCHAR(8) DEFAULT '', "
            ' md_haesu here and md_jyauto below are numeric with default 0, while the string
            ' columns default to the empty string.
            idx = idx & " md_haesu INTEGER DEFAULT 0, "
            idx = idx & " md_hcode VARCHAR(2) DEFAULT '', "
            idx = idx & " md_mcode VARCHAR(2) DEFAULT '', "
            idx = idx & " md_yongbup VARCHAR(100) DEFAULT '', "
            idx = idx & " md_chamgo VARCHAR(255) DEFAULT '', "
            idx = idx & " md_yscode VARCHAR(8) DEFAULT '',  "
            idx = idx & " md_chk1 VARCHAR(1) DEFAULT '', "
            idx = idx & " md_user1 VARCHAR(10) DEFAULT '', "
            idx = idx & " md_time1 VARCHAR(8) DEFAULT '', "
            idx = idx & " md_chk2 VARCHAR(1) DEFAULT '', "
            idx = idx & " md_user2 VARCHAR(10) DEFAULT '', "
            idx = idx & " md_time2 VARCHAR(8) DEFAULT '', "
            idx = idx & " md_chk3  VARCHAR(1) DEFAULT '', "
            idx = idx & " md_user3 VARCHAR(10) DEFAULT '', "
            idx = idx & " md_time3 VARCHAR(8) DEFAULT '', "
            idx = idx & " md_chk4 VARCHAR(1) DEFAULT '', "
            idx = idx & " md_user4 VARCHAR(10) DEFAULT '', "
            idx = idx & " md_time4 VARCHAR(8) DEFAULT '', "
            idx = idx & " md_chk5 VARCHAR(1) DEFAULT '', "
            idx = idx & " md_user5 VARCHAR(10) DEFAULT '', "
            idx = idx & " md_time5 VARCHAR(8) DEFAULT '', "
            idx = idx & " md_chk6 VARCHAR(1) DEFAULT '', "
            idx = idx & " md_user6 VARCHAR(10) DEFAULT '', "
            idx = idx & " md_time6 VARCHAR(6) DEFAULT '', "
            idx = idx & " md_username VARCHAR(20) DEFAULT '', "
            idx = idx & " md_jyauto BIGINT DEFAULT 0, "
            idx = idx & " md_etc1 VARCHAR(255) DEFAULT '', "
            idx = idx & " md_etc2 VARCHAR(255) DEFAULT '', "
            idx = idx & " md_etc3 VARCHAR(255) DEFAULT '', "
            idx = idx & " md_etc4 VARCHAR(255) DEFAULT '', "
            idx = idx & " md_etc5 VARCHAR(255) DEFAULT '', "
            idx = idx & " md_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            idx = idx & " md_sign1 MEDIUMBLOB, "
            idx = idx & " md_sign2 MEDIUMBLOB, "
            idx = idx & " md_sign3 MEDIUMBLOB, "
            idx = idx & " md_sign4 MEDIUMBLOB, "
            idx = idx & " md_sign5 MEDIUMBLOB, "
            idx = idx & " md_sign6 MEDIUMBLOB, "
            idx = idx & " md_cert1 TEXT, "
            idx = idx & " md_cert2 TEXT, "
            idx = idx & " md_cert3 TEXT, "
            idx = idx & " md_cert4 TEXT, "
            idx = idx & " md_cert5 TEXT, "
            idx = idx & " md_cert6 TEXT, "
            idx = idx & " md_etc6 VARCHAR(255) DEFAULT '', "
            idx = idx & " md_etc7 VARCHAR(255) DEFAULT '', "
            idx = idx & " md_etc8 VARCHAR(255) DEFAULT '', "
            idx = idx & " md_etc9 VARCHAR(255) DEFAULT '', "
            idx = idx & " md_etc10 VARCHAR(255) DEFAULT '', "
            idx = idx & " PRIMARY KEY ( md_auto ), "
            idx = idx & " INDEX emrmdindex ( md_saup, md_chart, md_ibymd, md_ymd, md_dup, md_dc ), "
            idx = idx & " INDEX emrmdindex2 ( md_chart, md_ibymd, md_ymd, md_jyauto, md_yscode, md_dc ),"
            idx = idx & " INDEX emrmdindex3 ( md_saup, md_chart, md_ymd, md_jyauto, md_dc )) "
            If WSREC.DBEtc = "4" Then
                idx = idx & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, idx, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Create-only, like scCreate and TjCreate: keyed on nu_saup, nu_chart, nu_ibymd and nu_ymd,
    ''' and never altered once it exists.
    ''' </summary>
    Private Sub NuCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim idx As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            idx = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            idx = idx & " nu_saup VARCHAR(2) NOT NULL, "
            idx = idx & " nu_chart VARCHAR(8) NOT NULL, "
            idx = idx & " nu_ibymd VARCHAR(8) NOT NULL, "
            idx = idx & " nu_ymd VARCHAR(8) NOT NULL, "
            idx = idx & " nu_teymd VARCHAR(8) DEFAULT '', "
            idx = idx & " nu_yuhyung VARCHAR(2) DEFAULT '', "
            idx = idx & " nu_bscode VARCHAR(9) DEFAULT '', "
            idx = idx & " nu_jinchal VARCHAR(2) DEFAULT '', "
            idx = idx & " nu_suname VARCHAR(50) DEFAULT '', "
            idx = idx & " nu_jumin VARCHAR(48) DEFAULT '', "
            idx = idx & " nu_nurse VARCHAR(10) DEFAULT '', "
            idx = idx & " nu_weymd VARCHAR(8) DEFAULT '', "
            idx = idx & " nu_ibjindan VARCHAR(40) DEFAULT '', "
            idx = idx & " nu_tejindan VARCHAR(40) DEFAULT '', "
            idx = idx & " nu_susul VARCHAR(40) DEFAULT '', "
            idx = idx & " nu_susulymd VARCHAR(8) DEFAULT '', "
            idx = idx & " nu_ibstate VARCHAR(180) DEFAULT '', "
            idx = idx & " nu_testate VARCHAR(180) DEFAULT '', "
            idx = idx & " nu_noproblum VARCHAR(180) DEFAULT '', "
            idx = idx & " nu_toyak VARCHAR(160) DEFAULT '', "
            idx = idx & " nu_sigi VARCHAR(160) DEFAULT '', "
            idx = idx & " nu_sports VARCHAR(160) DEFAULT '', "
            idx = idx & " nu_kita VARCHAR(160) DEFAULT '', "
            idx = idx & " nu_todaesang VARCHAR(10) DEFAULT '', "
            idx = idx & " nu_toboho VARCHAR(10) DEFAULT '', "
            idx = idx & " nu_sidaesang VARCHAR(10) DEFAULT '', "
            idx = idx & " nu_siboho VARCHAR(10) DEFAULT '', "
            idx = idx & " nu_spdaesang VARCHAR(10) DEFAULT '', "
            idx = idx & " nu_spboho VARCHAR(10) DEFAULT '', "
            idx = idx & " nu_kitadaesang VARCHAR(10) DEFAULT '', "
            idx = idx & " nu_kitaboho VARCHAR(10) DEFAULT '', "
            idx = idx & " nu_username VARCHAR(20) DEFAULT '', "
            idx = idx & " PRIMARY KEY ( nu_saup, nu_chart, nu_ibymd, nu_ymd ))  "
            If WSREC.DBEtc = "4" Then
                idx = idx & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, idx, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other Subs, the CREATE statement at the end runs on every call, not only when the
    ''' table is missing. For an existing table IF NOT EXISTS makes it a no-op, so one call can
    ''' reach both the upgrade steps and the create. The upgrade steps run first and only when the
    ''' snapshot has rows.
    ''' </summary>
    Private Sub nsCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim idx As String = ""
        ' The snapshot is read once, so none of the checks below see the effect of an earlier
        ' ALTER in the same call.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            ' Same one-statement key swap as VsCreate and MdCreate, this time also adding ns_shift
            ' and the two rtf text columns.
            If Not FieldExist(dt, "ns_dc") Then
                idx = " ALTER TABLE " & DbName & "." & tbName & " "
                idx = idx & " DROP PRIMARY KEY,"
                idx = idx & " ADD ns_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                idx = idx & " ADD ns_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                idx = idx & " ADD ns_neyong1rtf TEXT, "
                idx = idx & " ADD ns_neyong2rtf TEXT, "
                idx = idx & " ADD ns_indate VARCHAR(20) DEFAULT '', "
                idx = idx & " ADD ns_update VARCHAR(20) DEFAULT '', "
                idx = idx & " ADD ns_dcdate VARCHAR(20) DEFAULT '', "
                idx = idx & " ADD ns_upuser VARCHAR(20) DEFAULT '', "
                idx = idx & " ADD ns_dcuser VARCHAR(20) DEFAULT '', "
                idx = idx & " ADD ns_insign MEDIUMBLOB, "
                idx = idx & " ADD ns_upsign MEDIUMBLOB, "
                idx = idx & " ADD ns_dcsign MEDIUMBLOB, "
                idx = idx & " ADD ns_incert TEXT, "
                idx = idx & " ADD ns_upcert TEXT, "
                idx = idx & " ADD ns_dccert TEXT, "
                idx = idx & " ADD ns_etc6 VARCHAR(255) DEFAULT '', "
                idx = idx & " ADD ns_etc7 VARCHAR(255) DEFAULT '', "
                idx = idx & " ADD ns_etc8 VARCHAR(255) DEFAULT '', "
                idx = idx & " ADD ns_etc9 VARCHAR(255) DEFAULT '', "
                idx = idx & " ADD ns_etc10 VARCHAR(255) DEFAULT '', "
                idx = idx & " ADD ns_shift VARCHAR(1) DEFAULT 'D', "
                idx = idx & " ADD PRIMARY KEY ( ns_auto ), "
                idx = idx & " ADD INDEX emrnsindex ( ns_saup, ns_chart, ns_ibymd, ns_ymd, ns_time, ns_dup, ns_dc ) "
                DB_EXECUTE(myCon, idx, DbName)
            End If
            ' Covers tables that already had ns_dc but not ns_shift. Because dt is the pre-upgrade
            ' snapshot, FieldExist(dt, "ns_dc") is still false right after the block above has
            ' run, so ns_shift, which that block already added, is not added twice. Example: an
            ' old table without ns_dc runs only the first block, and a table with ns_dc but no
            ' ns_shift runs only this one.
            If FieldExist(dt, "ns_dc") AndAlso Not FieldExist(dt, "ns_shift") Then
                idx = " ALTER TABLE " & DbName & "." & tbName & " "
                idx = idx & " ADD ns_shift VARCHAR(1) DEFAULT 'D' "
                DB_EXECUTE(myCon, idx, DbName)
            End If
            ' Only emrnsindex3 is tested, yet the statement also creates emrnsIndex4 and narrows
            ' ns_etc1, ns_etc2 and ns_etc3 to 10, 20 and 5 characters, with ns_etc3 defaulting to
            ' '0'. Existing values must fit the new lengths: in strict mode the server rejects the
            ' whole ALTER, and otherwise it truncates them.
            If Not IndexExist(dt, "emrnsindex3") Then
                idx = " ALTER TABLE " & DbName & "." & tbName & " "
                idx = idx & " MODIFY ns_etc1 VARCHAR(10) DEFAULT '', "
                idx = idx & " MODIFY ns_etc2 VARCHAR(20) DEFAULT '', "
                idx = idx & " MODIFY ns_etc3 VARCHAR(5) DEFAULT '0', "
                idx = idx & " ADD INDEX emrnsindex3 ( ns_chart, ns_ymd, ns_etc2, ns_etc3, ns_time, ns_dup, ns_dc ), "
                idx = idx & " ADD INDEX emrnsIndex4 ( ns_ymd, ns_bscode, ns_time, ns_etc1, ns_dc ) "
                DB_EXECUTE(myCon, idx, DbName)
            End If
        End If

        ' The widths of ns_etc1, ns_etc2 and ns_etc3 here match the MODIFY step above, so tables
        ' reached through either path agree on those three columns.
        idx = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        idx = idx & " ns_auto BIGINT NOT NULL AUTO_INCREMENT, "
        idx = idx & " ns_saup VARCHAR(2) NOT NULL, "
        idx = idx & " ns_chart VARCHAR(8) NOT NULL, "
        idx = idx & " ns_ibymd VARCHAR(8) NOT NULL, "
        idx = idx & " ns_ymd VARCHAR(8) NOT NULL, "
        ' ns_dup and ns_time are NOT NULL with no default, so inserts must supply both; ns_time
        ' holds up to 8 characters, wider than vs_time's 6.
        idx = idx & " ns_dup INTEGER NOT NULL, "
        idx = idx & " ns_time VARCHAR(8) NOT NULL, "
        idx = idx & " ns_teymd VARCHAR(8) DEFAULT '', "
        idx = idx & " ns_yuhyung VARCHAR(2) DEFAULT '', "
        idx = idx & " ns_bscode VARCHAR(9) DEFAULT '', "
        idx = idx & " ns_jinchal VARCHAR(2) DEFAULT '', "
        idx = idx & " ns_suname VARCHAR(50) DEFAULT '', "
        idx = idx & " ns_jumin VARCHAR(48) DEFAULT '', "
        idx = idx & " ns_nurse VARCHAR(10) DEFAULT '', "
        idx = idx & " ns_weymd VARCHAR(8) DEFAULT '', "
        idx = idx & " ns_neyong1 TEXT, "
        idx = idx & " ns_neyong2 TEXT, "
        idx = idx & " ns_username VARCHAR(20) DEFAULT '', "
        idx = idx & " ns_ntpsauto BIGINT DEFAULT 0, "
        idx = idx & " ns_etc1 VARCHAR(10) DEFAULT '', "
        idx = idx & " ns_etc2 VARCHAR(20) DEFAULT '', "
        idx = idx & " ns_etc3 VARCHAR(5) DEFAULT '0', "
        idx = idx & " ns_etc4 VARCHAR(255) DEFAULT '', "
        idx = idx & " ns_etc5 VARCHAR(255) DEFAULT '', "
        idx = idx & " ns_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        idx = idx & " ns_neyong1rtf TEXT, "
        idx = idx & " ns_neyong2rtf TEXT, "
        idx = idx & " ns_indate VARCHAR(20) DEFAULT '', "
        idx = idx & " ns_update VARCHAR(20) DEFAULT '', "
        idx = idx & " ns_dcdate VARCHAR(20) DEFAULT '', "
        idx = idx & " ns_upuser VARCHAR(20) DEFAULT '', "
        idx = idx & " ns_dcuser VARCHAR(20) DEFAULT '', "
        idx = idx & " ns_insign MEDIUMBLOB, "
        idx = idx & " ns_upsign MEDIUMBLOB, "
        idx = idx & " ns_dcsign MEDIUMBLOB, "
        idx = idx & " ns_incert TEXT, "
        idx = idx & " ns_upcert TEXT, "
        idx = idx & " ns_dccert TEXT, "
        idx = idx & " ns_etc6 VARCHAR(255) DEFAULT '', "
        idx = idx & " ns_etc7 VARCHAR(255) DEFAULT '', "
        idx = idx & " ns_etc8 VARCHAR(255) DEFAULT '', "
        idx = idx & " ns_etc9 VARCHAR(255) DEFAULT '', "
        idx = idx & " ns_etc10 VARCHAR(255) DEFAULT '', "
        idx = idx & " ns_shift VARCHAR(1) DEFAULT 'D', "
        idx = idx & " PRIMARY KEY ( ns_auto ), "
        idx = idx & " INDEX emrnsindex ( ns_saup, ns_chart, ns_ibymd, ns_ymd, ns_time, ns_dup, ns_dc ), "
        idx = idx & " INDEX emrnsindex2 ( ns_chart, ns_ibymd, ns_ymd, ns_etc1 ), "
        idx = idx & " INDEX emrnsindex3 ( ns_chart, ns_ymd, ns_etc2, ns_etc3, ns_time, ns_dup, ns_dc ), "
        idx = idx & " INDEX emrnsIndex4 ( ns_ymd, ns_bscode, ns_time, ns_etc1, ns_dc )) "
        ' The engine options take effect only if this statement actually creates the table; an
        ' existing table keeps its current engine.
        If WSREC.DBEtc = "4" Then
            idx = idx & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If
        DB_EXECUTE(myCon, idx, DbName)
    End Sub

End Class
