' Creates or upgrades three MySQL tables whose columns are prefixed jy_, kb_ and sy_. Each public
' Create method first reads the table's schema through TableSchema_SetDataTable. A non-empty
' result means the table exists, so only the missing columns and indexes are added with ALTER
' TABLE and the method returns; otherwise a full CREATE TABLE IF NOT EXISTS is issued. When
' WSREC.DBEtc is "4", new tables use the Aria engine. The kb upgrade also backfills the new
' kb_jrauto key column through kbAlter and jrAutoSeek, which read a matching jr table.
Option Strict Off
Option Explicit On
Imports MySql.Data.MySqlClient

Imports pelnodexVarSetup.clsVarSetup
Partial Public Class clsConnection
    ''' <summary>
    ''' Brings the jy table up to the current layout. For an existing table it adds up to three
    ''' groups of schema changes, each guarded by its own check. Otherwise it creates the table with
    ''' every column and index already present.
    ''' </summary>
    Public Sub JiCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        ' The schema is read once, before any ALTER runs, so every check below tests the table as
        ' it was on entry.
        Dim TB As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' A schema result with any rows is treated as "table exists", and only the upgrade path
        ' runs.
        If TB.Rows.Count <> 0 Then
            ' jy_dc stands for the whole batch below. If jy_dc is already present, none of these
            ' columns are added, even if one of them is absent.
            If FieldExist(TB, "jy_dc") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The index is dropped and re-added with the same columns inside the same ALTER,
                ' so it ends up identical to emrjyindex1 in CREATE TABLE. MySQL rejects the whole
                ' statement if emrjyindex1 does not exist.
                SQL = SQL & " DROP INDEX emrjyindex1, "
                ' Because the column is NOT NULL with a default, existing rows receive '0' when it
                ' is added.
                SQL = SQL & " ADD jy_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL = SQL & " ADD jy_orderday VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD jy_orderchongto INTEGER DEFAULT 0, "
                SQL = SQL & " ADD jy_tewonyak VARCHAR(1) DEFAULT '0', "
                SQL = SQL & " ADD jy_docdate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD jy_dcdate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD jy_pudate VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jy_actdate VARCHAR(255) DEFAULT '', "

                SQL = SQL & " ADD jy_docuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD jy_upuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD jy_dcuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD jy_puuser VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD jy_actuser VARCHAR(255) DEFAULT '', "
                ' The MEDIUMBLOB and TEXT columns have no default and allow NULL, so existing rows
                ' get NULL in them.
                SQL = SQL & " ADD jy_insign MEDIUMBLOB, "
                SQL = SQL & " ADD jy_docsign MEDIUMBLOB, "
                SQL = SQL & " ADD jy_upsign MEDIUMBLOB, "
                SQL = SQL & " ADD jy_dcsign MEDIUMBLOB, "

                SQL = SQL & " ADD jy_pusign MEDIUMBLOB, "
                SQL = SQL & " ADD jy_actsign MEDIUMBLOB, "

                SQL = SQL & " ADD jy_incert TEXT, "
                SQL = SQL & " ADD jy_doccert TEXT, "
                SQL = SQL & " ADD jy_upcert TEXT, "
                SQL = SQL & " ADD jy_dccert TEXT, "

                SQL = SQL & " ADD jy_pucert TEXT, "
                SQL = SQL & " ADD jy_actcert TEXT, "

                ' This column list must stay the same as emrjyindex1 in the CREATE TABLE
                ' statement, so upgraded and new tables share one index layout.
                SQL = SQL & " ADD INDEX emrjyindex1 ( jy_yscode, jy_chart, jy_ymd, jy_dd, jy_jrauto, jy_hcode, jy_mcode, jy_gu, jy_wecode ) "

                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' This check does not depend on the first block, so one call can add the batch above
            ' and this index together.
            If IndexExist(TB, "emrjyindex3") = False Then
                '2021-06-30 항셉건주기
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Matches emrjyindex3 in CREATE TABLE.
                SQL = SQL & " ADD INDEX emrjyindex3 ( jy_jrauto, jy_milto ) "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' jy_ordernumber is the marker for this pair of columns. Both columns are added in one
            ' statement, so they appear together or not at all.
            If FieldExist(TB, "jy_ordernumber") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD jy_ordernumber VARCHAR(30) DEFAULT '', "
                SQL = SQL & " ADD jy_durnumber VARCHAR(20) DEFAULT '' "

                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' Returning here keeps an existing table from reaching CREATE TABLE. That statement
            ' would do nothing anyway because of IF NOT EXISTS.
            Exit Sub
        End If


        ' IF NOT EXISTS makes this a no-op if the table appears between the schema read and this
        ' statement.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' jy_auto is the auto-increment primary key. Every other column is data or part of a
        ' secondary index.
        SQL = SQL & " jy_auto BIGINT NOT NULL AUTO_INCREMENT, "
        SQL = SQL & " jy_oauto BIGINT DEFAULT 0, "
        SQL = SQL & " jy_jrauto BIGINT DEFAULT 0, "
        SQL = SQL & " jy_saup VARCHAR(2) NOT NULL, "
        SQL = SQL & " jy_weibgu VARCHAR(1) NOT NULL, "
        SQL = SQL & " jy_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " jy_yuhyung VARCHAR(2) NOT NULL, "
        SQL = SQL & " jy_jinchal VARCHAR(2) NOT NULL, "
        SQL = SQL & " jy_dd VARCHAR(2) NOT NULL, "
        SQL = SQL & " jy_ymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " jy_dup INTEGER NOT NULL, "
        SQL = SQL & " jy_mcauto BIGINT DEFAULT 0, "
        SQL = SQL & " jy_yscode VARCHAR(8) DEFAULT '', "
        SQL = SQL & " jy_myung VARCHAR(255) DEFAULT '', "

        SQL = SQL & " jy_gu VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_wecode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " jy_hcode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " jy_mcode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " jy_danga DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_jumsu DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_ilto DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_haesu INTEGER DEFAULT 0, "
        SQL = SQL & " jy_chongto INTEGER DEFAULT 0, "

        SQL = SQL & " jy_htoyak DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_yongbup VARCHAR(100) DEFAULT '', "
        SQL = SQL & " jy_simya VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_extendcode VARCHAR(150) DEFAULT '', "
        SQL = SQL & " jy_gyobu INTEGER DEFAULT 0, "

        SQL = SQL & " jy_kumak DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_gumymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " jy_changeymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " jy_gschk VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_username VARCHAR(20) DEFAULT '', "

        SQL = SQL & " jy_giwang VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " jy_dpgubun VARCHAR(2) DEFAULT '', "
        SQL = SQL & " jy_dpcode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " jy_sutakkiho VARCHAR(8) DEFAULT '', "
        SQL = SQL & " jy_send VARCHAR(1) DEFAULT '', "

        SQL = SQL & " jy_bcode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " jy_jcode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " jy_chamgo VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_bs VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " jy_rilto DOUBLE DEFAULT 0, "

        SQL = SQL & " jy_milto DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_lilto DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_dilto DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_bilto DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_ybchasu VARCHAR(20) DEFAULT '', "
        SQL = SQL & " jy_etc1 VARCHAR(255) DEFAULT '', "

        SQL = SQL & " jy_etc2 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc3 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc4 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc5 VARCHAR(255) DEFAULT '', "

        SQL = SQL & " jy_ogu VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_owecode VARCHAR(2) DEFAULT '', "

        SQL = SQL & " jy_oilto DOUBLE DEFAULT 0, "
        SQL = SQL & " jy_ohaesu INTEGER DEFAULT 0, "
        SQL = SQL & " jy_ochongto INTEGER DEFAULT 0, "

        SQL = SQL & " jy_oyongbup VARCHAR(100) DEFAULT '', "
        SQL = SQL & " jy_osimya VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_ogonghyu VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_ostat VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_ogschk VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_oextendcode VARCHAR(150) DEFAULT '', "
        SQL = SQL & " jy_ochamgo VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_ogiwang VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " jy_odpgubun VARCHAR(2) DEFAULT '', "
        SQL = SQL & " jy_odpcode VARCHAR(2) DEFAULT '', "

        SQL = SQL & " jy_osend VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_changed VARCHAR(1) DEFAULT '', "
        SQL = SQL & " jy_etc6 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc7 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc8 VARCHAR(255) DEFAULT '', "

        SQL = SQL & " jy_etc9 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc10 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc11 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc12 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc13 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc14 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc15 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc16 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc17 VARCHAR(255) DEFAULT '', "

        SQL = SQL & " jy_etc18 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc19 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_etc20 VARCHAR(255) DEFAULT '', "
        ' Columns from here down to jy_durnumber are the same ones the upgrade path adds. A table
        ' created here therefore passes all three existence checks on later calls and is not
        ' altered again.
        SQL = SQL & " jy_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        SQL = SQL & " jy_orderday VARCHAR(20) DEFAULT '', "
        SQL = SQL & " jy_orderchongto INTEGER DEFAULT 0, "
        SQL = SQL & " jy_tewonyak VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " jy_docdate VARCHAR(20) DEFAULT '', "
        SQL = SQL & " jy_dcdate VARCHAR(20) DEFAULT '', "
        SQL = SQL & " jy_pudate VARCHAR(255) DEFAULT '', "

        SQL = SQL & " jy_actdate VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_docuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " jy_upuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " jy_dcuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " jy_puuser VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_actuser VARCHAR(255) DEFAULT '', "
        SQL = SQL & " jy_insign MEDIUMBLOB, "
        SQL = SQL & " jy_docsign MEDIUMBLOB, "
        SQL = SQL & " jy_upsign MEDIUMBLOB, "

        SQL = SQL & " jy_dcsign MEDIUMBLOB, "
        SQL = SQL & " jy_pusign MEDIUMBLOB, "
        SQL = SQL & " jy_actsign MEDIUMBLOB, "
        SQL = SQL & " jy_incert TEXT, "

        SQL = SQL & " jy_doccert TEXT, "
        SQL = SQL & " jy_upcert TEXT, "
        SQL = SQL & " jy_dccert TEXT, "
        SQL = SQL & " jy_pucert TEXT, "
        SQL = SQL & " jy_actcert TEXT, "
        SQL = SQL & " jy_ordernumber VARCHAR(30) DEFAULT '', "
        SQL = SQL & " jy_durnumber VARCHAR(20) DEFAULT '', "

        SQL = SQL & " PRIMARY KEY ( jy_auto ), "
        ' The main lookup index starts with jy_chart and jy_ymd. It also includes jy_dc, so
        ' queries that filter on that flag can be answered from the index.
        SQL = SQL & " INDEX emrjyindex  ( jy_chart, jy_ymd, jy_dd, jy_jrauto, jy_saup, jy_weibgu, jy_yuhyung, jy_jinchal, jy_auto, jy_oauto, jy_dup, jy_yscode, jy_dc ), "
        SQL = SQL & " INDEX emrjyindex1 ( jy_yscode, jy_chart, jy_ymd, jy_dd, jy_jrauto, jy_hcode, jy_mcode, jy_gu, jy_wecode ), "
        SQL = SQL & " INDEX emrjyindex3 ( jy_jrauto, jy_milto )) "
        ' The engine options go after the closing parenthesis. Any other DBEtc value leaves the
        ' server's default engine in place.
        If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        Call DB_EXECUTE(myCon, SQL, DbName)
    End Sub
    ''' <summary>
    ''' Brings the kb table up to the current layout. An existing table without kb_jrauto is rebuilt
    ''' around a new primary key and then backfilled by kbAlter. A missing table is created with
    ''' that key from the start.
    ''' </summary>
    Public Sub KbCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        Dim TB As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If TB.Rows.Count <> 0 Then
            ' kb_jrauto is the marker for the whole upgrade. Once it exists, neither this ALTER
            ' nor the backfill runs again.
            If FieldExist(TB, "kb_jrauto") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                ' The old primary key is removed first because the replacement key includes the
                ' new kb_jrauto column.
                SQL = SQL & " DROP PRIMARY KEY, "
                ' FIRST places the column at the start of the row. As NOT NULL with no default, it
                ' gets 0 in existing rows, and kbAlter selects on that 0.
                SQL = SQL & " ADD kb_jrauto DOUBLE NOT NULL FIRST, "
                SQL = SQL & " ADD kb_indate VARCHAR(20) DEFAULT '', "

                SQL = SQL & " ADD kb_etc1 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD kb_etc2 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD kb_etc3 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD kb_etc4 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD kb_etc5 VARCHAR(255) DEFAULT '', "
                ' The new key is built while every row still has kb_jrauto = 0, so existing rows
                ' must already be unique over the other seven columns. If they are not, the whole
                ' ALTER fails and nothing is added. CREATE TABLE below uses this same key, so
                ' upgraded and new tables keep the same uniqueness rules.
                SQL = SQL & " ADD PRIMARY KEY ( kb_jrauto, kb_saup, kb_weibgu, kb_chart, kb_yuhyung, kb_jinchal, kb_ymd, kb_gyobu ) "

                ' kbAlter must run after this ALTER succeeds, because it reads and writes
                ' kb_jrauto.
                Call DB_EXECUTE(myCon, SQL, DbName)
                ' The backfill runs only on this upgrade path. Tables created below start empty
                ' and have nothing to link.
                Call kbAlter(myCon, tbName, DbName)
            End If
            Exit Sub
        End If

        ' Fresh kb table. It has the same eight-column primary key the upgrade adds, plus kb_dd,
        ' kb_gigan and kb_chongto.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " kb_jrauto DOUBLE NOT NULL, "
        SQL = SQL & " kb_saup VARCHAR(2) NOT NULL, "
        SQL = SQL & " kb_weibgu VARCHAR(2) NOT NULL, "
        SQL = SQL & " kb_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " kb_yuhyung VARCHAR(2) NOT NULL, "
        SQL = SQL & " kb_jinchal VARCHAR(2) NOT NULL, "
        SQL = SQL & " kb_dd VARCHAR(2) NOT NULL, "
        SQL = SQL & " kb_ymd VARCHAR(8) NOT NULL, "
        ' kb_gyobu is NOT NULL because it is part of the primary key. It lets several rows share
        ' the other seven key values.
        SQL = SQL & " kb_gyobu INTEGER NOT NULL, "
        SQL = SQL & " kb_gigan INTEGER DEFAULT 0, "
        SQL = SQL & " kb_chongto INTEGER DEFAULT 0, "

        SQL = SQL & " kb_indate VARCHAR(20) DEFAULT '', "

        SQL = SQL & " kb_etc1 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " kb_etc2 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " kb_etc3 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " kb_etc4 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " kb_etc5 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " PRIMARY KEY ( kb_jrauto, kb_saup, kb_weibgu, kb_chart, kb_yuhyung, kb_jinchal, kb_ymd, kb_gyobu ), "
        ' A single-column index on kb_ymd, separate from the primary key.
        SQL = SQL & " INDEX emrkbindex ( kb_ymd )) "
        ' Same engine switch as in JiCreate.
        If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        Call DB_EXECUTE(myCon, SQL, DbName)
    End Sub
    ''' <summary>
    ''' Fills kb_jrauto for rows still at 0. For each distinct combination of the six linking
    ''' columns, it looks up jr_auto in the paired jr table and writes that value into every
    ''' matching kb row.
    ''' </summary>
    Private Sub kbAlter(ByVal myCon As MySqlConnection, ByVal tbName As String, ByVal DbName As String)
        Dim Aft_SQL As String
        Dim B_SQL As String
        Dim jrTbl As String

        Dim Bef_TB As DataTable

        Dim jrAuto As Double
        Dim Saup As String
        Dim Weibgu As String
        Dim Chart As String
        Dim Yuhyung As String
        Dim Jinchal As String
        Dim Ymd As String

        ' The jr table name is built from tbName by replacing its leading letters. An 8-character
        ' name keeps everything from the third character on, so "kbABCDEF" becomes "jrABCDEF". Any
        ' other length keeps everything from the fourth character on, so "ckbABCDEF" becomes
        ' "cjrABCDEF".
        If Len(tbName) = 8 Then
            jrTbl = "jr" & Mid(tbName, 3)
        Else
            jrTbl = "cjr" & Mid(tbName, 4)
        End If

        ' GROUP BY returns one row per distinct six-column combination. kb_gyobu and kb_dd are not
        ' grouped, so rows that differ only in those columns share one lookup.
        B_SQL = " SELECT kb_saup, kb_weibgu, kb_chart, kb_yuhyung, kb_jinchal, kb_ymd FROM " & tbName & " "
        B_SQL = B_SQL & " WHERE kb_jrauto = 0 "
        B_SQL = B_SQL & " GROUP BY kb_saup, kb_weibgu, kb_chart, kb_yuhyung, kb_jinchal, kb_ymd "
        Bef_TB = DB_SELECT(myCon, B_SQL, DbName)
        ' No rows at 0 means nothing needs linking, so no jr queries are run.
        If Bef_TB.Rows.Count = 0 Then
            Bef_TB = Nothing
            Exit Sub
        End If


        For Each Bef_row As DataRow In Bef_TB.Rows
            ' Appending "" turns a DBNull value into an empty string before Trim, so a NULL column
            ' does not raise an error here.
            Saup = Trim(Bef_row("kb_saup") & "")
            Weibgu = Trim(Bef_row("kb_weibgu") & "")
            Chart = Trim(Bef_row("kb_chart") & "")
            Yuhyung = Trim(Bef_row("kb_yuhyung") & "")
            Jinchal = Trim(Bef_row("kb_jinchal") & "")
            Ymd = Trim(Bef_row("kb_ymd") & "")

            ' One jr query per group, so the cost grows with the number of distinct combinations,
            ' not with the number of kb rows.
            jrAuto = jrAutoSeek(myCon, DbName, jrTbl, _
                Saup, Weibgu, Chart, Yuhyung, Jinchal, Ymd)


            ' The UPDATE matches only the six columns, so every kb_gyobu variant in a group gets
            ' the same value. The primary key still holds because kb_gyobu is in it: rows with
            ' gyobu 1 and 2 and jrAuto 57 become (57,...,1) and (57,...,2).
            Aft_SQL = " UPDATE " & tbName & " SET "
            ' If jrAutoSeek found nothing, this writes 0 again, and those rows stay unlinked.
            Aft_SQL = Aft_SQL & " kb_jrauto = " & jrAuto & " "
            ' Every string value is escaped with MySqlHelper.EscapeString before it is joined into
            ' the SQL text.
            Aft_SQL = Aft_SQL & " WHERE kb_saup = '" & MySqlHelper.EscapeString(Saup) & "' "
            Aft_SQL = Aft_SQL & " AND kb_weibgu = '" & MySqlHelper.EscapeString(Weibgu) & "' "
            Aft_SQL = Aft_SQL & " AND kb_chart = '" & MySqlHelper.EscapeString(Chart) & "' "
            Aft_SQL = Aft_SQL & " AND kb_yuhyung = '" & MySqlHelper.EscapeString(Yuhyung) & "' "
            Aft_SQL = Aft_SQL & " AND kb_jinchal = '" & MySqlHelper.EscapeString(Jinchal) & "' "
            Aft_SQL = Aft_SQL & " AND kb_ymd = '" & MySqlHelper.EscapeString(Ymd) & "' "
            Call DB_EXECUTE(myCon, Aft_SQL, DbName)

        Next
    End Sub
    ''' <summary>
    ''' Finds the jr_auto of the jr row with the same six values that is not marked jr_dc = '1'. It
    ''' returns 0 when there is no such row.
    ''' </summary>
    Private Function jrAutoSeek(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal jrTbl As String, _
                                ByVal Saup As String, ByVal Weibgu As String, ByVal Chart As String, ByVal Yuhyung As String, ByVal Jinchal As String, ByVal Ymd As String) As Double
        Dim B_SQL As String
        Dim Bef_TB As DataTable
        B_SQL = " SELECT jr_auto FROM " & jrTbl & " "
        B_SQL = B_SQL & " WHERE jr_saup = '" & MySqlHelper.EscapeString(Saup) & "' "
        B_SQL = B_SQL & " AND jr_weibgu = '" & MySqlHelper.EscapeString(Weibgu) & "' "
        B_SQL = B_SQL & " AND jr_chart = '" & MySqlHelper.EscapeString(Chart) & "' "
        B_SQL = B_SQL & " AND jr_yuhyung = '" & MySqlHelper.EscapeString(Yuhyung) & "' "
        B_SQL = B_SQL & " AND jr_jinchal = '" & MySqlHelper.EscapeString(Jinchal) & "' "
        B_SQL = B_SQL & " AND jr_ymd = '" & MySqlHelper.EscapeString(Ymd) & "' "
        ' A row whose jr_dc is NULL is also excluded, because a comparison with NULL is never true
        ' in SQL.
        B_SQL = B_SQL & " AND jr_dc <> '1' "
        Bef_TB = DB_SELECT(myCon, B_SQL, DbName)
        ' 0 is the "not found" value. kbAlter writes it through without checking.
        If Bef_TB.Rows.Count = 0 Then
            jrAutoSeek = 0
            Exit Function
        End If

        ' There is no ORDER BY, so with several matches the row used is whichever the server
        ' returns first. Option Strict Off lets the Object value be assigned to Double.
        jrAutoSeek = Bef_TB.Rows(0).Item("jr_auto")

    End Function

    ''' <summary>
    ''' Brings the sy table up to the current layout. It first renames a misspelled column, then
    ''' adds a large batch of columns and a new key if they are missing. A missing table is created
    ''' with the full layout.
    ''' </summary>
    Public Sub SyCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        Dim TB As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If TB.Rows.Count <> 0 Then
            ' The rename runs before the sy_insign check. Both checks read the same schema
            ' snapshot taken on entry.
            If FieldExist(TB, "sy_docccert") = True Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' CHANGE renames the column and keeps it as TEXT, so its existing data is kept.
                SQL = SQL & " CHANGE sy_docccert sy_doccert TEXT "
                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' sy_insign is the marker for this whole batch. If it is present, none of the columns
            ' below are added.
            If FieldExist(TB, "sy_insign") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The old primary key is dropped in the same statement that adds the new one.
                ' Existing rows must already be unique on (sy_jyauto, sy_gubun, sy_time), or the
                ' whole ALTER fails and nothing is added.
                SQL = SQL & " DROP PRIMARY KEY,"
                ' NOT NULL with a default, so existing rows get '0' when the column is added.
                SQL = SQL & " ADD sy_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                SQL = SQL & " ADD sy_ogu VARCHAR(1) DEFAULT '', "
                SQL = SQL & " ADD sy_owecode VARCHAR(2) DEFAULT '', "
                SQL = SQL & " ADD sy_oilto DOUBLE DEFAULT 0, "
                SQL = SQL & " ADD sy_ohaesu INTEGER DEFAULT 0, "
                SQL = SQL & " ADD sy_ochongto INTEGER DEFAULT 0, "
                SQL = SQL & " ADD sy_oyongbup VARCHAR(100) DEFAULT '', "
                SQL = SQL & " ADD sy_osimya VARCHAR(1) DEFAULT '', "
                SQL = SQL & " ADD sy_ogonghyu VARCHAR(1) DEFAULT '', "
                SQL = SQL & " ADD sy_ostat VARCHAR(1) DEFAULT '', "
                SQL = SQL & " ADD sy_ogschk VARCHAR(1) DEFAULT '', "
                SQL = SQL & " ADD sy_oextendcode VARCHAR(150) DEFAULT '', "
                SQL = SQL & " ADD sy_ochamgo VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD sy_ogiwang VARCHAR(1) DEFAULT '0', "
                SQL = SQL & " ADD sy_odpgubun VARCHAR(2) DEFAULT '', "
                SQL = SQL & " ADD sy_odpcode VARCHAR(2) DEFAULT '', "
                SQL = SQL & " ADD sy_osend VARCHAR(1) DEFAULT '', "
                SQL = SQL & " ADD sy_docdate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD sy_dcdate VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD sy_docuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD sy_dcuser VARCHAR(20) DEFAULT '', "
                SQL = SQL & " ADD sy_insign MEDIUMBLOB, "
                SQL = SQL & " ADD sy_docsign MEDIUMBLOB, "
                SQL = SQL & " ADD sy_upsign MEDIUMBLOB, "
                SQL = SQL & " ADD sy_dcsign MEDIUMBLOB, "
                SQL = SQL & " ADD sy_incert TEXT, "
                SQL = SQL & " ADD sy_doccert TEXT, "
                SQL = SQL & " ADD sy_upcert TEXT, "
                SQL = SQL & " ADD sy_dccert TEXT, "
                SQL = SQL & " ADD sy_etc6 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD sy_etc7 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD sy_etc8 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD sy_etc9 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD sy_etc10 VARCHAR(255) DEFAULT '', "
                ' The same key and index as CREATE TABLE below, so upgraded and new tables keep
                ' the same uniqueness rules.
                SQL = SQL & " ADD PRIMARY KEY ( sy_jyauto, sy_gubun, sy_time ), "
                SQL = SQL & " ADD INDEX emrsyindex1 ( sy_saup, sy_weibgu, sy_chart, sy_yuhyung, sy_jinchal, sy_ymd, sy_gubun, sy_time, sy_dup, sy_dc ) "

                Call DB_EXECUTE(myCon, SQL, DbName)
            End If
            Exit Sub
        End If

        ' Fresh sy table. It contains every column the upgrade adds, so later calls find sy_insign
        ' and skip the ALTER.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' sy_jyauto has no AUTO_INCREMENT, so callers must supply it. Its BIGINT type matches
        ' jy_auto.
        SQL = SQL & " sy_jyauto BIGINT NOT NULL, "
        SQL = SQL & " sy_saup VARCHAR(2) NOT NULL, "
        SQL = SQL & " sy_weibgu VARCHAR(1) NOT NULL, "
        SQL = SQL & " sy_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " sy_yuhyung  VARCHAR(2) NOT NULL, "
        SQL = SQL & " sy_jinchal VARCHAR(2) NOT NULL, "
        SQL = SQL & " sy_dd VARCHAR(2) NOT NULL, "
        SQL = SQL & " sy_ymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " sy_gubun VARCHAR(1) NOT NULL, "
        ' sy_time is part of the primary key. Together with sy_gubun, it lets one sy_jyauto value
        ' have several rows.
        SQL = SQL & " sy_time VARCHAR(14) NOT NULL, "
        SQL = SQL & " sy_dup INTEGER NOT NULL, "
        SQL = SQL & " sy_yscode VARCHAR(8) DEFAULT '', "
        SQL = SQL & " sy_myung VARCHAR(255) DEFAULT '', "

        SQL = SQL & " sy_gu VARCHAR(1) DEFAULT '', "
        SQL = SQL & " sy_wecode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " sy_hcode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " sy_mcode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " sy_danga DOUBLE DEFAULT 0, "
        SQL = SQL & " sy_jumsu DOUBLE DEFAULT 0, "
        SQL = SQL & " sy_ilto DOUBLE DEFAULT 0, "
        SQL = SQL & " sy_haesu INTEGER DEFAULT 0, "
        SQL = SQL & " sy_chongto INTEGER DEFAULT 0, "

        SQL = SQL & " sy_htoyak DOUBLE DEFAULT 0, "
        SQL = SQL & " sy_yongbup VARCHAR(100) DEFAULT '', "
        SQL = SQL & " sy_simya VARCHAR(1) DEFAULT '', "
        SQL = SQL & " sy_extendcode VARCHAR(23) DEFAULT '', "
        SQL = SQL & " sy_gyobu INTEGER DEFAULT 0, "

        SQL = SQL & " sy_kumak DOUBLE DEFAULT 0, "
        SQL = SQL & " sy_gumymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " sy_changeymd VARCHAR(8) DEFAULT '', "
        SQL = SQL & " sy_gschk VARCHAR(1) DEFAULT '', "
        SQL = SQL & " sy_username VARCHAR(20) DEFAULT '', "

        SQL = SQL & " sy_deletetime VARCHAR(14) DEFAULT '', "
        SQL = SQL & " sy_deleteuser VARCHAR(10) DEFAULT '', "

        SQL = SQL & " sy_etc1 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sy_etc2 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sy_etc3 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sy_giwang VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " sy_dpgubun VARCHAR(2) DEFAULT '', "
        SQL = SQL & " sy_sutakgu VARCHAR(2) DEFAULT '', "
        SQL = SQL & " sy_sutakkiho VARCHAR(8) DEFAULT '', "
        SQL = SQL & " sy_send VARCHAR(1) DEFAULT '', "
        SQL = SQL & " sy_bcode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " sy_jcode VARCHAR(2) DEFAULT '', "

        SQL = SQL & " sy_chamgo VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sy_bs VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " sy_rilto DOUBLE DEFAULT 0, "
        SQL = SQL & " sy_milto DOUBLE DEFAULT 0, "
        SQL = SQL & " sy_lilto DOUBLE DEFAULT 0, "
        SQL = SQL & " sy_dilto DOUBLE DEFAULT 0, "
        SQL = SQL & " sy_bilto DOUBLE DEFAULT 0, "
        SQL = SQL & " sy_ybchasu VARCHAR(10) DEFAULT '', "
        SQL = SQL & " sy_etc4 VARCHAR(255) DEFAULT '', "

        SQL = SQL & " sy_etc5 VARCHAR(255) DEFAULT '', "
        ' From sy_dc onward the columns match the upgrade list in the same order. That list also
        ' includes sy_etc6 to sy_etc10.
        SQL = SQL & " sy_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        SQL = SQL & " sy_ogu VARCHAR(1) DEFAULT '', "
        SQL = SQL & " sy_owecode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " sy_oilto DOUBLE DEFAULT 0, "
        SQL = SQL & " sy_ohaesu INTEGER DEFAULT 0, "
        SQL = SQL & " sy_ochongto INTEGER DEFAULT 0, "
        SQL = SQL & " sy_oyongbup VARCHAR(100) DEFAULT '', "
        SQL = SQL & " sy_osimya VARCHAR(1) DEFAULT '', "
        SQL = SQL & " sy_ogonghyu VARCHAR(1) DEFAULT '', "

        SQL = SQL & " sy_ostat VARCHAR(1) DEFAULT '', "
        SQL = SQL & " sy_ogschk VARCHAR(1) DEFAULT '', "
        SQL = SQL & " sy_oextendcode VARCHAR(150) DEFAULT '', "
        SQL = SQL & " sy_ochamgo VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sy_ogiwang VARCHAR(1) DEFAULT '0', "
        SQL = SQL & " sy_odpgubun VARCHAR(2) DEFAULT '', "
        SQL = SQL & " sy_odpcode VARCHAR(2) DEFAULT '', "
        SQL = SQL & " sy_osend VARCHAR(1) DEFAULT '', "
        SQL = SQL & " sy_docdate VARCHAR(20) DEFAULT '', "
        SQL = SQL & " sy_dcdate VARCHAR(20) DEFAULT '', "

        SQL = SQL & " sy_docuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " sy_dcuser VARCHAR(20) DEFAULT '', "
        SQL = SQL & " sy_insign MEDIUMBLOB, "
        SQL = SQL & " sy_docsign MEDIUMBLOB, "
        SQL = SQL & " sy_upsign MEDIUMBLOB, "

        SQL = SQL & " sy_dcsign MEDIUMBLOB, "
        SQL = SQL & " sy_incert TEXT, "
        SQL = SQL & " sy_doccert TEXT, "
        SQL = SQL & " sy_upcert TEXT, "
        SQL = SQL & " sy_dccert TEXT, "
        SQL = SQL & " sy_etc6 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sy_etc7 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sy_etc8 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sy_etc9 VARCHAR(255) DEFAULT '', "
        SQL = SQL & " sy_etc10 VARCHAR(255) DEFAULT '', "

        ' Same key as the upgrade path adds. Inserting a duplicate (sy_jyauto, sy_gubun, sy_time)
        ' fails.
        SQL = SQL & " PRIMARY KEY ( sy_jyauto, sy_gubun, sy_time ), "
        SQL = SQL & " INDEX emrsyindex1 ( sy_saup, sy_weibgu, sy_chart, sy_yuhyung, sy_jinchal, sy_ymd, sy_gubun, sy_time, sy_dup, sy_dc )) "
        ' Same engine switch as in JiCreate and KbCreate.
        If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        Call DB_EXECUTE(myCon, SQL, DbName)
    End Sub

End Class
