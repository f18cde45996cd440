' Creates or upgrades a group of MySQL/MariaDB tables: wj and its log, bh and its log, sw, tr and
' gm. Each method first reads the table's column metadata with TableSchema_SetDataTable, and an
' empty result means the table is absent. If the table is absent, the method builds one CREATE
' TABLE IF NOT EXISTS statement. If it exists, the method runs separate ALTER TABLE statements
' only for what FieldExist, FieldTypeExist or IndexExist report missing, then returns. Every
' statement goes through DB_EXECUTE together with DbName. BhLogCreate also fills its new table
' from bh, so it depends on that table already holding data.
Imports MySql.Data.MySqlClient
Imports pelnodexVarSetup.VariableSetup
Imports System.Data.OleDb
Imports pelnodexModComRecord.ComRecordVariable
Imports pelnodexModCommon
Imports pelnodexVarSetup
Imports pelnodexCalculateStructure

Partial Public Class clsConnection

    ''' <summary>
    ''' The upgrade branch and the CREATE branch should end at the same layout. A column added to
    ''' the CREATE list also needs a matching existence check above it, or older databases will
    ''' never receive it.
    ''' </summary>
    Public Sub WjCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlString As String = ""
        ' R is read once and is not refreshed after the ALTERs below. Every check in this method
        ' therefore sees the schema as it stood on entry, not as the earlier ALTERs leave it.
        Dim R As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If Not R.Rows.Count = 0 Then    '테이블이 존재할 때
            ' wj_ptseq is the only column tested for this group. The single ALTER adds all nine
            ' columns together, so a table that has wj_ptseq is assumed to have the whole group.
            If Not FieldExist(R, "wj_ptseq") Then
                SqlString = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlString += " ADD wj_ptseq TINYINT DEFAULT 0, "
                SqlString += " ADD wj_juso VARCHAR(255) DEFAULT '', "
                SqlString += " ADD wj_etc9 VARCHAR(255) DEFAULT '', "
                SqlString += " ADD wj_etc10 VARCHAR(255) DEFAULT '', "
                SqlString += " ADD wj_etc11 VARCHAR(255) DEFAULT '', "
                SqlString += " ADD wj_etc12 VARCHAR(255) DEFAULT '', "
                SqlString += " ADD wj_etc13 VARCHAR(255) DEFAULT '', "
                SqlString += " ADD wj_etc14 VARCHAR(255) DEFAULT '', "
                SqlString += " ADD wj_etc15 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            ' The type string compared is "INT(11)", while the statement writes plain INT. On a
            ' table that received wj_ptseq as TINYINT a few lines above, the stale R still lacks
            ' that type, so the column is widened in the same call.
            If Not FieldTypeExist(R, "wj_ptseq", "INT(11)") Then
                SqlString = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlString += " MODIFY wj_ptseq  INT "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            ' wj_memo is forced to TEXT whenever its reported type differs. Running this again on
            ' an already converted table issues no statement.
            If Not FieldTypeExist(R, "wj_memo", "TEXT") Then
                SqlString = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlString += " MODIFY wj_memo TEXT "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            ' The index name is checked, not its column list. An existing index called emrwjindex
            ' on other columns is left as it is.
            If Not IndexExist(R, "emrwjindex") Then
                SqlString = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlString += " ADD INDEX emrwjindex ( wj_chart , wj_suname, wj_jumin, wj_birthday, wj_um ) "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            ' The column is widened to 255 so that older tables match the CREATE definition below.
            If Not FieldTypeExist(R, "wj_bunji", "VARCHAR(255)") Then
                SqlString = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlString += " MODIFY wj_bunji VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            ' Adding wj_enctype and tightening wj_jumin to VARCHAR(48) NOT NULL are one statement.
            ' A table therefore gets both changes or neither, and wj_enctype's presence stands for
            ' both.
            If FieldExist(R, "wj_enctype") = False Then
                ' From here on the table name is unqualified. MySQL resolves it against the
                ' connection's current database, not against DbName as the earlier statements do.
                SqlString = " ALTER TABLE " & tbName & " "
                SqlString += " ADD wj_enctype VARCHAR(1) DEFAULT 'Y', "
                SqlString += " MODIFY wj_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            If FieldExist(R, "wj_sex") = False Then
                SqlString = " ALTER TABLE " & tbName & " "
                SqlString += " ADD wj_sex VARCHAR(1) DEFAULT '' "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            If FieldExist(R, "wj_rtf") = False Then
                SqlString = " ALTER TABLE " & tbName & " "
                SqlString += " ADD wj_rtf TEXT "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            If FieldExist(R, "wj_csuname") = False Then
                SqlString = " ALTER TABLE " & tbName & " "
                ' AFTER wj_suname only sets the column's position, and it requires wj_suname to
                ' exist in the table.
                SqlString += " ADD wj_csuname  VARCHAR(50) DEFAULT '' AFTER wj_suname "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            ' Leaving here keeps an existing table from reaching the CREATE statement below.
            Exit Sub
        End If

        ' IF NOT EXISTS makes this statement harmless if the table appears between the schema read
        ' and this call.
        SqlString = "  CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' wj_auto is the surrogate key generated by the server. The log table below stores it as a
        ' plain BIGINT.
        SqlString += " wj_auto BIGINT NOT NULL AUTO_INCREMENT, "
        SqlString += " wj_chart VARCHAR(8) NOT NULL, "
        SqlString += " wj_suname VARCHAR(50) DEFAULT '', "
        SqlString += " wj_csuname VARCHAR(50) DEFAULT '', "
        SqlString += " wj_jumin VARCHAR(48) DEFAULT '', "
        SqlString += " wj_tel VARCHAR(15) DEFAULT '', "
        SqlString += " wj_post VARCHAR(6) DEFAULT '', "
        SqlString += " wj_bunji VARCHAR(255) DEFAULT '', "
        SqlString += " wj_gongje VARCHAR(15) DEFAULT '', "
        SqlString += " wj_fymd VARCHAR(8) DEFAULT '', "
        SqlString += " wj_lymd VARCHAR(8) DEFAULT '', "
        SqlString += " wj_chamgo TEXT, "
        SqlString += " wj_kwamok VARCHAR(2) DEFAULT '', "
        SqlString += " wj_jinchal VARCHAR(2) DEFAULT '', "
        SqlString += " wj_xray VARCHAR(15) DEFAULT '', "
        SqlString += " wj_ibdc VARCHAR(3) DEFAULT '', "
        SqlString += " wj_wedc VARCHAR(3) DEFAULT '', "
        SqlString += " wj_mansung VARCHAR(1) DEFAULT '', "
        SqlString += " wj_username VARCHAR(20) DEFAULT '', "
        SqlString += " wj_hptel VARCHAR(15) DEFAULT '', "
        SqlString += " wj_email VARCHAR(50) DEFAULT '', "
        SqlString += " wj_hanbang VARCHAR(1) DEFAULT '', "
        SqlString += " wj_etc1 VARCHAR(60) DEFAULT '', "
        SqlString += " wj_etc2 VARCHAR(60) DEFAULT '', "
        SqlString += " wj_etc3 VARCHAR(60) DEFAULT '', "
        SqlString += " wj_um CHAR(1) DEFAULT '', "
        SqlString += " wj_black CHAR(1) DEFAULT '', "
        SqlString += " wj_memo TEXT, "
        SqlString += " wj_wekuk CHAR(1) DEFAULT '', "
        SqlString += " wj_birthday VARCHAR(8) DEFAULT '', "
        SqlString += " wj_etc4 VARCHAR(60) DEFAULT '', "
        SqlString += " wj_etc5 VARCHAR(60) DEFAULT '', "
        SqlString += " wj_etc6 VARCHAR(60) DEFAULT '', "
        SqlString += " wj_etc7 VARCHAR(60) DEFAULT '', "
        SqlString += " wj_etc8 VARCHAR(60) DEFAULT '', "
        ' wj_ptseq is created directly as INT here, which is the type the upgrade path widens to.
        SqlString += " wj_ptseq INT DEFAULT 0, "
        SqlString += " wj_juso VARCHAR(255) DEFAULT '', "
        SqlString += " wj_etc9 VARCHAR(255) DEFAULT '', "
        SqlString += " wj_etc10 VARCHAR(255) DEFAULT '', "
        SqlString += " wj_etc11 VARCHAR(255) DEFAULT '', "
        SqlString += " wj_etc12 VARCHAR(255) DEFAULT '', "
        SqlString += " wj_etc13 VARCHAR(255) DEFAULT '', "
        SqlString += " wj_etc14 VARCHAR(255) DEFAULT '', "
        SqlString += " wj_etc15 VARCHAR(255) DEFAULT '', "
        SqlString += " wj_enctype VARCHAR(1) DEFAULT 'Y', "
        SqlString += " wj_sex VARCHAR(1) DEFAULT '', "
        SqlString += " wj_rtf TEXT, "
        SqlString += " PRIMARY KEY (wj_auto),   "
        ' The composite index serves lookups that filter by wj_chart first. MySQL can only use its
        ' later columns when the earlier ones are constrained as well.
        SqlString += " INDEX emrwjindex ( wj_chart , wj_suname, wj_jumin, wj_birthday, wj_um ))"
        ' The engine clause is appended after the closing parenthesis, where table options belong.
        ' With DBEtc = "4" the table uses Aria, non-transactional and page-formatted; otherwise
        ' the server's default engine applies.
        If WSREC.DBEtc = "4" Then
            SqlString += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If

        DB_EXECUTE(myCon, SqlString, DbName)

    End Sub

    ''' <summary>
    ''' Creates the history table for wj. Each row is a snapshot with its own wj_logauto key, a
    ''' wj_logtime text stamp and a wj_chk flag. Because wj_auto is not unique here, one wj row can
    ''' have many log rows.
    ''' </summary>
    Public Sub WjLogCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlString As String = ""
        Dim R As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' Only five checks run for an existing log table. Columns that WjCreate handles
        ' separately, such as wj_ptseq, the emrwjindex index or the wider wj_bunji, are not
        ' adjusted here.
        If Not R.Rows.Count = 0 Then

            If Not FieldTypeExist(R, "wj_memo", "TEXT") Then
                SqlString = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlString += " MODIFY wj_memo  TEXT "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            ' As in WjCreate, this pairs the new wj_enctype column with the NOT NULL change to
            ' wj_jumin in one statement. The table name is unqualified.
            If FieldExist(R, "wj_enctype") = False Then
                SqlString = " ALTER TABLE " & tbName & " "
                SqlString += " ADD wj_enctype VARCHAR(1) DEFAULT 'Y', "
                SqlString += " MODIFY wj_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            If FieldExist(R, "wj_sex") = False Then
                SqlString = " ALTER TABLE " & tbName & " "
                SqlString += " ADD wj_sex VARCHAR(1) DEFAULT '' "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            If FieldExist(R, "wj_rtf") = False Then
                SqlString = " ALTER TABLE " & tbName & " "
                SqlString += " ADD wj_rtf TEXT "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            If FieldExist(R, "wj_csuname") = False Then
                SqlString = " ALTER TABLE " & tbName & " "
                SqlString += " ADD wj_csuname VARCHAR(50) DEFAULT '' AFTER wj_suname "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            Exit Sub
        End If

        SqlString = "  CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SqlString += " wj_logauto BIGINT NOT NULL AUTO_INCREMENT, "
        ' wj_logtime is VARCHAR(20) NOT NULL with no default, so every insert into this table must
        ' supply it.
        SqlString += " wj_logtime VARCHAR(20) NOT NULL, "
        SqlString += " wj_auto BIGINT NOT NULL, "
        SqlString += " wj_chk TINYINT NOT NULL, "
        SqlString += " wj_chart VARCHAR(8) NOT NULL, "
        SqlString += " wj_suname VARCHAR(50) DEFAULT '', "
        SqlString += " wj_csuname VARCHAR(50) DEFAULT '', "
        SqlString += " wj_jumin VARCHAR(48) DEFAULT '', "
        SqlString += " wj_tel VARCHAR(15) DEFAULT '', "
        SqlString += " wj_post VARCHAR(6) DEFAULT '', "
        ' wj_bunji stays VARCHAR(50) here, while the main table uses VARCHAR(255).
        SqlString += " wj_bunji VARCHAR(50) DEFAULT '', "
        SqlString += " wj_gongje VARCHAR(15) DEFAULT '', "
        SqlString += " wj_fymd VARCHAR(8) DEFAULT '', "
        SqlString += " wj_lymd VARCHAR(8) DEFAULT '', "
        SqlString += " wj_chamgo TEXT, "
        SqlString += " wj_kwamok VARCHAR(2) DEFAULT '', "
        SqlString += " wj_jinchal VARCHAR(2) DEFAULT '', "
        SqlString += " wj_xray VARCHAR(15) DEFAULT '', "
        SqlString += " wj_ibdc VARCHAR(3) DEFAULT '', "
        SqlString += " wj_wedc VARCHAR(3) DEFAULT '', "
        SqlString += " wj_mansung VARCHAR(1) DEFAULT '', "
        SqlString += " wj_username VARCHAR(20) DEFAULT '', "
        SqlString += " wj_hptel VARCHAR(15) DEFAULT '', "
        SqlString += " wj_email VARCHAR(50) DEFAULT '', "
        SqlString += " wj_hanbang VARCHAR(1) DEFAULT '', "
        SqlString += " wj_etc1 VARCHAR(60) DEFAULT '', "
        SqlString += " wj_etc2 VARCHAR(60) DEFAULT '', "
        SqlString += " wj_etc3 VARCHAR(60) DEFAULT '', "
        SqlString += " wj_um CHAR(1) DEFAULT '', "
        SqlString += " wj_black CHAR(1) DEFAULT '', "
        SqlString += " wj_memo TEXT, "
        SqlString += " wj_wekuk CHAR(1) DEFAULT '', "
        SqlString += " wj_birthday VARCHAR(8) DEFAULT '', "
        SqlString += " wj_etc4 VARCHAR(60) DEFAULT '', "
        SqlString += " wj_etc5 VARCHAR(60) DEFAULT '', "
        SqlString += " wj_etc6 VARCHAR(60) DEFAULT '', "
        SqlString += " wj_etc7 VARCHAR(60) DEFAULT '', "
        SqlString += " wj_etc8 VARCHAR(60) DEFAULT '', "
        SqlString += " wj_ptseq INT DEFAULT 0, "
        SqlString += " wj_juso VARCHAR(255) DEFAULT '', "
        SqlString += " wj_etc9 VARCHAR(255) DEFAULT '', "
        SqlString += " wj_etc10 VARCHAR(255) DEFAULT '', "
        SqlString += " wj_etc11 VARCHAR(255) DEFAULT '', "
        SqlString += " wj_etc12 VARCHAR(255) DEFAULT '', "
        SqlString += " wj_etc13 VARCHAR(255) DEFAULT '', "
        SqlString += " wj_etc14 VARCHAR(255) DEFAULT '', "
        SqlString += " wj_etc15 VARCHAR(255) DEFAULT '', "
        ' wj_comname exists only in the log table and has no counterpart in wj.
        SqlString += " wj_comname VARCHAR(50) DEFAULT '', "
        SqlString += " wj_enctype VARCHAR(1) DEFAULT 'Y', "
        SqlString += " wj_sex VARCHAR(1) DEFAULT '', "
        SqlString += " wj_rtf TEXT, "
        SqlString += " PRIMARY KEY (wj_logauto),   "
        ' The log index puts wj_chk right after wj_chart, so lookups by chart and flag can use the
        ' index prefix.
        SqlString += " INDEX emrwjlogindex ( wj_chart, wj_chk, wj_suname, wj_jumin, wj_birthday, wj_um ))"
        If WSREC.DBEtc = "4" Then
            SqlString += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If
        DB_EXECUTE(myCon, SqlString, DbName)
    End Sub

    ''' <summary>
    ''' Creates or upgrades the bh table. Its rows carry bh_wjauto, which the bhautoIndex index
    ''' covers for lookups by that value.
    ''' </summary>
    Public Sub BhCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlString As String = ""
        Dim R As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If Not R.Rows.Count = 0 Then
            ' bh_acceptno stands for the whole batch. The one statement also widens bh_upchemyung
            ' and bh_sungkiho, so those two are changed only on tables that lack bh_acceptno.
            If Not FieldExist(R, "bh_acceptno") Then
                SqlString = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlString += " MODIFY bh_upchemyung VARCHAR(50) DEFAULT '', "
                SqlString += " MODIFY bh_sungkiho VARCHAR(30) DEFAULT '', "
                SqlString += " ADD bh_acceptno VARCHAR(30) DEFAULT '', "
                SqlString += " ADD bh_vouchno VARCHAR(17) DEFAULT '', "
                SqlString += " ADD bh_etc1 VARCHAR(255) DEFAULT '', "
                SqlString += " ADD bh_etc2 VARCHAR(255) DEFAULT '', "
                SqlString += " ADD bh_etc3 VARCHAR(255) DEFAULT '', "
                SqlString += " ADD bh_etc4 VARCHAR(255) DEFAULT '', "
                SqlString += " ADD bh_etc5 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            ' As with wj, the new encryption-type column and the NOT NULL change to bh_pibojumin
            ' are applied together, using the unqualified table name.
            If FieldExist(R, "bh_enctype") = False Then
                SqlString = " ALTER TABLE " & tbName & " "
                SqlString += " ADD bh_enctype VARCHAR(1) DEFAULT 'Y', "
                SqlString += " MODIFY bh_pibojumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If

            ' A missing bhautoIndex is added on its own, independent of the column checks above.
            If Not IndexExist(R, "bhautoIndex") Then
                SqlString = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlString += " ADD INDEX bhautoIndex  (bh_wjauto)  "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If

            Exit Sub
        End If

        SqlString = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SqlString += " bh_auto BIGINT NOT NULL AUTO_INCREMENT , "
        ' bh_wjauto defaults to 0, so a row inserted without it still satisfies the column.
        SqlString += " bh_wjauto BIGINT DEFAULT 0 , "
        SqlString += " bh_chart VARCHAR(8) NOT NULL , "
        SqlString += " bh_chymd VARCHAR(8) NOT NULL  , "
        SqlString += " bh_yuhyung VARCHAR(2) NOT NULL , "
        SqlString += " bh_saupkiho VARCHAR(11) DEFAULT '', "
        SqlString += " bh_kwange VARCHAR(2) DEFAULT '', "
        SqlString += " bh_piboname VARCHAR(50) DEFAULT '', "
        SqlString += " bh_pibojumin VARCHAR(48) DEFAULT '', "
        SqlString += " bh_jungno VARCHAR(16) DEFAULT '', "
        SqlString += " bh_jongbl VARCHAR(2) DEFAULT '', "
        SqlString += " bh_upchemyung VARCHAR(50) DEFAULT '', "
        SqlString += " bh_sungkiho VARCHAR(30) DEFAULT '', "
        SqlString += " bh_sagoymd  VARCHAR(8) DEFAULT '', "
        SqlString += " bh_okymd  VARCHAR(8) DEFAULT '', "
        SqlString += " bh_username VARCHAR(20) DEFAULT '', "
        SqlString += " bh_acceptno VARCHAR(30) DEFAULT '', "
        SqlString += " bh_vouchno VARCHAR(17) DEFAULT '', "
        SqlString += " bh_etc1 VARCHAR(255) DEFAULT '', "
        SqlString += " bh_etc2 VARCHAR(255) DEFAULT '', "
        SqlString += " bh_etc3 VARCHAR(255) DEFAULT '', "
        SqlString += " bh_etc4 VARCHAR(255) DEFAULT '', "
        SqlString += " bh_etc5 VARCHAR(255) DEFAULT '', "
        SqlString += " bh_enctype VARCHAR(1) DEFAULT 'Y', "
        SqlString += " PRIMARY KEY ( bh_auto ), "
        ' emrbhIndex orders bh_chart, bh_yuhyung, bh_chymd, matching lookups by chart, then type
        ' code, then date string.
        SqlString += " INDEX emrbhIndex ( bh_chart, bh_yuhyung, bh_chymd ), "
        SqlString += " INDEX bhautoIndex( bh_wjauto)) "
        If WSREC.DBEtc = "4" Then
            SqlString += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If
        DB_EXECUTE(myCon, SqlString, DbName)

    End Sub

    ''' <summary>
    ''' Creates the bh history table and, only on first creation, seeds it with every current bh
    ''' row. An existing log table only gets the bh_enctype upgrade.
    ''' </summary>
    Public Sub BhLogCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlString As String = ""
        ' The flag is set only when the table is absent on entry. This keeps the copy below from
        ' running again on later calls.
        Dim OldDataInsertYN As Boolean = False
        Dim R As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' Unlike the other methods, this tests for absence first and falls through to the CREATE;
        ' the Else branch handles the existing-table case and exits.
        If R.Rows.Count = 0 Then
            OldDataInsertYN = True
        Else
            If Not FieldExist(R, "bh_enctype") Then
                SqlString = " ALTER TABLE " & tbName & " "
                SqlString += " ADD bh_enctype VARCHAR(1) DEFAULT 'Y', "
                SqlString += " MODIFY bh_pibojumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            Exit Sub
        End If

        SqlString = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SqlString += " bh_logauto BIGINT NOT NULL AUTO_INCREMENT , "
        SqlString += " bh_logtime  VARCHAR(20) NOT NULL , "
        ' bh_auto is NOT NULL without auto-increment, so each log row must carry the bh row it
        ' came from.
        SqlString += " bh_auto BIGINT NOT NULL , "
        SqlString += " bh_wjauto BIGINT NOT NULL , "
        SqlString += " bh_chart VARCHAR(8) NOT NULL , "
        SqlString += " bh_chymd VARCHAR(8) NOT NULL  , "
        SqlString += " bh_yuhyung VARCHAR(2) NOT NULL , "
        ' bh_chk is NOT NULL with no default. The seeding query below supplies the literal 1 for
        ' it.
        SqlString += " bh_chk TINYINT NOT NULL, "
        SqlString += " bh_saupkiho VARCHAR(11) DEFAULT '', "
        SqlString += " bh_kwange VARCHAR(2) DEFAULT '', "
        SqlString += " bh_piboname VARCHAR(50) DEFAULT '', "
        SqlString += " bh_pibojumin VARCHAR(48) DEFAULT '', "
        SqlString += " bh_jungno VARCHAR(16) DEFAULT '', "
        SqlString += " bh_jongbl VARCHAR(2) DEFAULT '', "
        SqlString += " bh_upchemyung VARCHAR(50) DEFAULT '', "
        SqlString += " bh_sungkiho VARCHAR(30) DEFAULT '', "
        SqlString += " bh_sagoymd  VARCHAR(8) DEFAULT '', "
        SqlString += " bh_okymd  VARCHAR(8) DEFAULT '', "
        SqlString += " bh_username VARCHAR(20) DEFAULT '', "
        SqlString += " bh_acceptno VARCHAR(30) DEFAULT '', "
        SqlString += " bh_vouchno VARCHAR(17) DEFAULT '', "
        SqlString += " bh_etc1 VARCHAR(255) DEFAULT '', "
        SqlString += " bh_etc2 VARCHAR(255) DEFAULT '', "
        SqlString += " bh_etc3 VARCHAR(255) DEFAULT '', "
        SqlString += " bh_etc4 VARCHAR(255) DEFAULT '', "
        SqlString += " bh_etc5 VARCHAR(255) DEFAULT '', "
        SqlString += " bh_comname VARCHAR(50) DEFAULT '', "
        SqlString += " bh_enctype VARCHAR(1) DEFAULT 'Y', "
        SqlString += " PRIMARY KEY ( bh_logauto ), "
        ' This index reuses the name emrbhIndex from bh. That is allowed because MySQL index names
        ' only need to be unique within one table.
        SqlString += " INDEX emrbhIndex ( bh_chart, bh_yuhyung, bh_chymd, bh_chk )) "
        If WSREC.DBEtc = "4" Then
            SqlString += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If
        DB_EXECUTE(myCon, SqlString, DbName)

        If OldDataInsertYN = True Then
            ' REPLACE acts as a plain insert here. bh_logauto is not in the column list, so each
            ' copied row gets a new key and cannot collide with an existing one.
            SqlString = " REPLACE INTO " & DbName & "." & tbName & "( bh_auto, bh_chk, bh_wjauto, bh_chart, bh_chymd, bh_yuhyung, bh_saupkiho, bh_kwange, bh_piboname, bh_pibojumin, bh_jungno,  "
            SqlString += " bh_jongbl, bh_upchemyung, bh_sungkiho, bh_sagoymd, bh_okymd, bh_username, bh_acceptno, bh_vouchno, bh_etc1, bh_etc2, bh_etc3, bh_etc4, bh_etc5) "
            ' Every copied row gets bh_chk = 1. Columns left out of the list, such as bh_enctype
            ' and bh_comname, take their declared defaults ('Y' and '').
            SqlString += " SELECT bh_auto, 1, bh_wjauto, bh_chart, bh_chymd, bh_yuhyung, bh_saupkiho, bh_kwange, bh_piboname, bh_pibojumin, bh_jungno, bh_jongbl, bh_upchemyung, "
            ' The source is the literal table bh in the connection's current database, whatever
            ' DbName and tbName are. For example, 30 rows in bh become 30 log rows keyed 1 to 30
            ' on a fresh table.
            SqlString += "       bh_sungkiho, bh_sagoymd, bh_okymd, bh_username, bh_acceptno, bh_vouchno, bh_etc1, bh_etc2, bh_etc3, bh_etc4, bh_etc5  FROM bh"
            DB_EXECUTE(myCon, SqlString, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates or upgrades the sw table, which combines wj_ and bh_ columns into one row per
    ''' wj_auto. An existing table only receives the wj_enctype, wj_birthday and wj_sex additions.
    ''' </summary>
    Public Sub SwCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SqlString As String = ""
        Dim R As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If Not R.Rows.Count = 0 Then
            ' The jumin column shares the wj_ naming, so the same paired change is applied:
            ' wj_enctype is added and wj_jumin becomes NOT NULL.
            If FieldExist(R, "wj_enctype") = False Then
                SqlString = " ALTER TABLE " & tbName & " "
                SqlString += " ADD wj_enctype VARCHAR(1) DEFAULT 'Y', "
                SqlString += " MODIFY wj_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            If FieldExist(R, "wj_birthday") = False Then
                SqlString = " ALTER TABLE " & tbName & " "
                SqlString += " ADD wj_birthday VARCHAR(8) DEFAULT '' "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            If FieldExist(R, "wj_sex") = False Then
                SqlString = " ALTER TABLE " & tbName & " "
                SqlString += " ADD wj_sex VARCHAR(1) DEFAULT '' "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            Exit Sub
        End If

        SqlString = "  CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' wj_auto is the primary key but is not auto-incremented. Writers must supply it, and a
        ' second row with the same value is rejected.
        SqlString += " wj_auto BIGINT NOT NULL, "
        SqlString += " wj_chart  VARCHAR(8) NOT NULL, "
        SqlString += " bh_yuhyung  VARCHAR(2) DEFAULT '', "
        SqlString += " wj_suname VARCHAR(50) DEFAULT '', "
        SqlString += " bh_piboname VARCHAR(50) DEFAULT '', "
        SqlString += " wj_jumin VARCHAR(48) DEFAULT '', "
        SqlString += " wj_tel VARCHAR(15) DEFAULT '', "
        SqlString += " wj_fymd VARCHAR(8) DEFAULT '', "
        SqlString += " wj_lymd  VARCHAR(8) DEFAULT '', "
        SqlString += " bh_jongbl VARCHAR(2) DEFAULT '', "
        SqlString += " wj_jinchal VARCHAR(2) DEFAULT '', "
        ' wj_etc1 and wj_etc2 are VARCHAR(255) here, unlike the 60-character columns of the same
        ' names in wj.
        SqlString += " wj_etc1 VARCHAR(255) DEFAULT '', "
        SqlString += " wj_etc2 VARCHAR(255) DEFAULT '', "
        SqlString += " wj_enctype VARCHAR(1) DEFAULT 'Y', "
        SqlString += " wj_birthday VARCHAR(8) DEFAULT '', "
        SqlString += " wj_sex VARCHAR(1) DEFAULT '', "
        SqlString += " PRIMARY KEY (wj_auto), "
        ' The index spans six columns, from wj_chart to wj_tel. Only queries that constrain its
        ' leading columns can use it.
        SqlString += " INDEX emrswIndex (wj_chart, bh_yuhyung, wj_suname, wj_jumin, bh_piboname, wj_tel ))  "
        If WSREC.DBEtc = "4" Then
            SqlString += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If
        DB_EXECUTE(myCon, SqlString, DbName)

    End Sub
    ''' <summary>
    ''' TrCreate only creates the table when it is absent and has no upgrade path. Later column
    ''' changes would need a branch like the ones in the other methods.
    ''' </summary>
    Private Sub TrCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlString As String = ""
        Dim R As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If R.Rows.Count = 0 Then
            SqlString = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlString += " tr_saup VARCHAR(2) NOT NULL, "
            SqlString += " tr_yuhyung VARCHAR(2) NOT NULL, "
            SqlString += " tr_chart VARCHAR(8) NOT NULL, "
            SqlString += " tr_startymd VARCHAR(8) NOT NULL, "
            SqlString += " tr_endymd VARCHAR(8) DEFAULT '', "
            SqlString += " tr_suname VARCHAR(50) DEFAULT '', "
            SqlString += " tr_jumin VARCHAR(48) DEFAULT '', "
            SqlString += " tr_username VARCHAR(20) DEFAULT '', "
            SqlString += " tr_enctype VARCHAR(1) DEFAULT 'Y', "
            ' The four-part key allows one row per combination of tr_saup, tr_yuhyung, tr_chart
            ' and tr_startymd. For example, the same chart can hold two rows that differ only in
            ' start date.
            SqlString += " PRIMARY KEY ( tr_saup, tr_yuhyung, tr_chart, tr_startymd ))  "
            If WSREC.DBEtc = "4" Then
                SqlString += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlString, DbName)
        End If

    End Sub
    ''' <summary>
    ''' Creates or upgrades the gm table, keyed by a five-character gm_code. Every statement in this
    ''' method uses the unqualified table name.
    ''' </summary>
    Private Sub GmCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlString As String = ""
        Dim R As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If Not R.Rows.Count = 0 Then
            ' gm_juso is placed right after gm_post, so gm_post must already exist for this ALTER
            ' to run.
            If Not FieldExist(R, "gm_juso") Then
                SqlString = " ALTER TABLE " & tbName & " "
                SqlString += " ADD gm_juso VARCHAR(80) DEFAULT '' AFTER gm_post "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            ' gm_induty_cd stands for a batch of eight columns added in one statement, the same
            ' pattern used for the other tables.
            If Not FieldExist(R, "gm_induty_cd") Then
                SqlString = " ALTER TABLE " & tbName & " "
                SqlString += " ADD gm_induty_cd VARCHAR(10) DEFAULT '', "
                SqlString += " ADD gm_bssh_seq_no VARCHAR(10) DEFAULT '', "
                SqlString += " ADD gm_hptl_no VARCHAR(20) DEFAULT '', "
                SqlString += " ADD gm_etc1 VARCHAR(255) DEFAULT '', "
                SqlString += " ADD gm_etc2 VARCHAR(255) DEFAULT '', "
                SqlString += " ADD gm_etc3 VARCHAR(255) DEFAULT '', "
                SqlString += " ADD gm_etc4 VARCHAR(255) DEFAULT '', "
                SqlString += " ADD gm_etc5 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SqlString, DbName)
            End If
            Exit Sub
        End If

        ' Unlike the other CREATE statements, this one does not prefix DbName, so the table lands
        ' in whichever database is current on the connection.
        SqlString = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        SqlString += " gm_code VARCHAR(5) NOT NULL, "
        SqlString += " gm_myung VARCHAR(100) DEFAULT '', "
        SqlString += " gm_onername VARCHAR(10) DEFAULT '', "
        SqlString += " gm_sanum VARCHAR(10) DEFAULT '', "
        SqlString += " gm_upte VARCHAR(16) DEFAULT '',  "
        SqlString += " gm_upjong VARCHAR(16) DEFAULT '', "
        SqlString += " gm_tel VARCHAR(15) DEFAULT '', "
        SqlString += " gm_fax VARCHAR(15) DEFAULT '', "
        SqlString += " gm_post VARCHAR (15) DEFAULT '', "
        SqlString += " gm_juso VARCHAR(80) DEFAULT '', "
        SqlString += " gm_bunji VARCHAR(40) DEFAULT '', "
        SqlString += " gm_damdang VARCHAR(20) DEFAULT '', "
        SqlString += " gm_fymd  VARCHAR(8) DEFAULT '', "
        SqlString += " gm_lymd VARCHAR(8) DEFAULT '', "
        SqlString += " gm_chungmyung VARCHAR(30) DEFAULT '', "
        SqlString += " gm_memo VARCHAR(255) DEFAULT '', "
        SqlString += " gm_username VARCHAR(20) DEFAULT '', "
        SqlString += " gm_induty_cd VARCHAR(10) DEFAULT '', "
        SqlString += " gm_bssh_seq_no VARCHAR(10) DEFAULT '', "
        SqlString += " gm_hptl_no VARCHAR(20) DEFAULT '', "
        SqlString += " gm_etc1 VARCHAR(255) DEFAULT '', "
        SqlString += " gm_etc2 VARCHAR(255) DEFAULT '', "
        SqlString += " gm_etc3 VARCHAR(255) DEFAULT '', "
        SqlString += " gm_etc4 VARCHAR(255) DEFAULT '', "
        SqlString += " gm_etc5 VARCHAR(255) DEFAULT '', "
        ' gm_code is the whole primary key, so each code can appear only once.
        SqlString += " PRIMARY KEY ( gm_code ))  "
        If WSREC.DBEtc = "4" Then
            SqlString += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If
        DB_EXECUTE(myCon, SqlString, DbName)
    End Sub

End Class
