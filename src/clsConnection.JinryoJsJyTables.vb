' Creates or upgrades two tables in a MySQL database, one with js_-prefixed columns and one with
' jy_-prefixed columns, and fills a link column in existing rows. JsCreate and JyCreate first read
' the table's schema through TableSchema_SetDataTable. If that returns no rows they build a full
' CREATE TABLE statement; otherwise they issue ALTER statements only for the columns and indexes
' that the schema lacks. When JsCreate adds js_jrauto to an existing table, it then calls jsAlter.
' jsAlter finds every row still holding 0 in that column and fills it with the value that
' jrAutoSeek returns from a companion table whose name comes from tbName; jcAlter does the same
' for jc_ columns.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient

Imports cspCalculateStructure

Partial Public Class clsConnection

    ''' <summary>
    ''' Fills jc_jrauto for rows that still hold 0. Each distinct combination of the six key columns
    ''' is looked up once in the companion table and then written back with one UPDATE per
    ''' combination.
    ''' </summary>
    Private Sub jcAlter(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Rs As DataTable
        Dim NewJrName As String
        Dim iQuery As String
        Dim jrName As String
        Dim jrOld As Double

        ' Companion name: an 8-character name such as "jc123456" becomes "jr" & Mid(..., 3) =
        ' "jr123456"; any other length, such as "cjc123456", becomes "cjr" & Mid(..., 4) =
        ' "cjr123456".
        If Len(tbName) = 8 Then
            jrName = "jr" & Mid(tbName, 3)
        Else
            jrName = "cjr" & Mid(tbName, 4)
        End If

        ' GROUP BY over exactly the six key columns yields one row per combination, so jrAutoSeek
        ' runs once per combination rather than once per stored row.
        iQuery = " SELECT jc_saup, jc_weibgu, jc_chart, jc_yuhyung, jc_jinchal, jc_ymd FROM " & tbName & " "
        iQuery = iQuery & " WHERE jc_jrauto = 0 "
        iQuery = iQuery & " GROUP BY jc_saup, jc_weibgu, jc_chart, jc_yuhyung, jc_jinchal, jc_ymd "
        Rs = DB_SELECT(Con, iQuery, DbName)

        ' With no rows left at 0 there is nothing to backfill, and the method returns without
        ' issuing any UPDATE.
        If Rs.Rows.Count = 0 Then
            Rs = Nothing
            Exit Sub
        End If

        Dim lSaup As String
        Dim lWeibgu As String
        Dim lChart As String
        Dim lYuhyung As String
        Dim lJinchal As String
        Dim lYmd As String
        For Each row As DataRow In Rs.Rows
            ' Appending "" turns a DBNull cell into an empty string before Trim, so a null column
            ' compares as '' in the UPDATE below.
            lSaup = Trim(row("jc_saup") & "")
            lWeibgu = Trim(row("jc_weibgu") & "")
            lChart = Trim(row("jc_chart") & "")
            lYuhyung = Trim(row("jc_yuhyung") & "")
            lJinchal = Trim(row("jc_jinchal") & "")
            lYmd = Trim(row("jc_ymd") & "")

            ' The Double that jrAutoSeek returns is concatenated directly into the SET clause.
            ' Because the WHERE clause does not test jc_jrauto, every row with these six values
            ' receives it, including any row that already had a non-zero value.
            jrOld = jrAutoSeek(myCon, DbName, jrName, lSaup, lWeibgu, lChart, lYuhyung, lJinchal, lYmd)
            NewJrName = " UPDATE " & tbName & " SET "
            NewJrName = NewJrName & " jc_jrauto = " & jrOld & " "
            ' EscapeString escapes quote and backslash characters so each value can sit inside the
            ' single-quoted literal.
            NewJrName = NewJrName & " WHERE jc_saup = '" & MySqlHelper.EscapeString(lSaup) & "' "
            NewJrName = NewJrName & " AND jc_weibgu = '" & MySqlHelper.EscapeString(lWeibgu) & "' "
            NewJrName = NewJrName & " AND jc_chart = '" & MySqlHelper.EscapeString(lChart) & "' "
            NewJrName = NewJrName & " AND jc_yuhyung = '" & MySqlHelper.EscapeString(lYuhyung) & "' "
            NewJrName = NewJrName & " AND jc_jinchal = '" & MySqlHelper.EscapeString(lJinchal) & "' "
            NewJrName = NewJrName & " AND jc_ymd = '" & MySqlHelper.EscapeString(lYmd) & "' "
            Call DB_EXECUTE(myCon, NewJrName, DbName)
        Next
    End Sub

    'jsTable 생성
    Public Sub JsCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' mQry stays empty unless a branch below needs a statement, and each ALTER overwrites it
        ' with a fresh string.
        Dim mQry As String
        Dim tDt As DataTable

        mQry = ""
        ' The schema rows come from TableSchema_SetDataTable. Zero rows is taken to mean that the
        ' table does not exist. IndexExist and FieldExist below both read this same snapshot, so
        ' they see the schema as it was before any ALTER in this call.
        tDt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If tDt.Rows.Count = 0 Then
            ' IF NOT EXISTS keeps the statement harmless if the table appears between the schema
            ' read and this call.
            mQry = "  CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            mQry = mQry & " js_jrauto DOUBLE NOT NULL, "
            mQry = mQry & " js_saup VARCHAR(2) NOT NULL, "
            mQry = mQry & " js_weibgu VARCHAR(1) NOT NULL, "
            mQry = mQry & " js_chart VARCHAR(8) NOT NULL, "
            mQry = mQry & " js_yuhyung VARCHAR(2) NOT NULL, "
            mQry = mQry & " js_jinchal VARCHAR(2) NOT NULL, "
            mQry = mQry & " js_dd VARCHAR(2) NOT NULL, "
            mQry = mQry & " js_ymd VARCHAR(8) NOT NULL, "
            mQry = mQry & " js_dup INTEGER NOT NULL, "
            mQry = mQry & " js_skcode VARCHAR(6) DEFAULT '', "
            mQry = mQry & " js_kwamok VARCHAR(2) DEFAULT '', "
            mQry = mQry & " js_symd VARCHAR(8) DEFAULT '', "
            mQry = mQry & " js_sanghae VARCHAR(1) DEFAULT '', "
            mQry = mQry & " js_specialcode VARCHAR(4) DEFAULT '', "
            mQry = mQry & " js_result VARCHAR(3) DEFAULT '', "
            mQry = mQry & " js_username VARCHAR(20) DEFAULT '', "
            mQry = mQry & " js_part VARCHAR(1) DEFAULT '', "
            mQry = mQry & " js_etc1 VARCHAR(100) DEFAULT '', "
            mQry = mQry & " js_etc2 VARCHAR(100) DEFAULT '', "
            mQry = mQry & " js_etc3 VARCHAR(100) DEFAULT '', "
            mQry = mQry & " js_dockind VARCHAR(1) NOT NULL, "
            mQry = mQry & " js_docmeonheo VARCHAR(10) NOT NULL, "
            mQry = mQry & " js_etc4 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " js_etc5 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " js_indate VARCHAR(20) DEFAULT '', "
            mQry = mQry & " js_etc6 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " js_etc7 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " js_etc8 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " js_etc9 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " js_etc10 VARCHAR(255) DEFAULT '', "
            ' The composite primary key makes the combination of link value, the five key columns,
            ' js_dd and js_dup unique, so a second row with the same combination is rejected.
            mQry = mQry & " PRIMARY KEY ( js_jrauto, js_saup, js_weibgu, js_chart, js_yuhyung, js_jinchal, js_dd, js_dup ), "
            mQry = mQry & " INDEX emrjsindex ( js_ymd )) "

            ' When WSREC.DBEtc is "4", the statement gets an Aria engine clause with page rows and
            ' no transactions; in every other case the server's default engine is used.
            If WSREC.DBEtc = "4" Then
                mQry = mQry & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, mQry, DbName)

            ' Only the CREATE statement is passed to ErrLog2; the ALTER statements in the other
            ' branch are not logged here.
            Call ErrLog2(mQry)
        Else
            '묵시적약제코드 검색을 위해 인덱스 추가
            If IndexExist(tDt, "emrjsindex1") = False Then
                mQry = " ALTER TABLE " & DbName & "." & tbName & " "
                mQry = mQry & " ADD INDEX emrjsindex1 ( js_chart, js_saup, js_yuhyung, js_jinchal ) "
                Call DB_EXECUTE(myCon, mQry, DbName)
            End If

            ' The absence of js_dockind stands for the absence of all four columns in this group,
            ' so a single ALTER adds them together. If only some of them already existed, the
            ' statement would fail on the duplicate column.
            If FieldExist(tDt, "js_dockind") = False Then
                mQry = " ALTER TABLE " & DbName & "." & tbName & " "
                ' NOT NULL without a DEFAULT means that existing rows receive MySQL's implicit
                ' value for the type, which is an empty string for VARCHAR.
                mQry = mQry & " ADD js_dockind VARCHAR(1) NOT NULL, "
                mQry = mQry & " ADD js_docmeonheo VARCHAR(10) NOT NULL, "
                mQry = mQry & " ADD js_etc4 VARCHAR(255) DEFAULT '', "
                mQry = mQry & " ADD js_etc5 VARCHAR(255) DEFAULT '' "
                Call DB_EXECUTE(myCon, mQry, DbName)
            End If

            ' A missing js_jrauto marks the oldest layout. The primary key has to be dropped
            ' because the new key includes js_jrauto. FIRST places the column at the start of the
            ' table, and existing rows receive 0, which is the value jsAlter searches for.
            If FieldExist(tDt, "js_jrauto") = False Then
                mQry = " ALTER TABLE " & tbName & " "
                mQry = mQry & " DROP PRIMARY KEY, "
                mQry = mQry & " ADD js_jrauto DOUBLE NOT NULL FIRST, "
                mQry = mQry & " ADD js_indate VARCHAR(20) DEFAULT '', "
                mQry = mQry & " ADD js_etc6 VARCHAR(255) DEFAULT '', "
                mQry = mQry & " ADD js_etc7 VARCHAR(255) DEFAULT '', "
                mQry = mQry & " ADD js_etc8 VARCHAR(255) DEFAULT '', "
                mQry = mQry & " ADD js_etc9 VARCHAR(255) DEFAULT '', "
                mQry = mQry & " ADD js_etc10 VARCHAR(255) DEFAULT '', "
                ' The rebuilt key keys on js_ymd, whereas a freshly created table keys on js_dd.
                mQry = mQry & " ADD PRIMARY KEY ( js_jrauto, js_saup, js_weibgu, js_chart, js_yuhyung, js_jinchal, js_ymd, js_dup ) "
                Call DB_EXECUTE(myCon, mQry, DbName)

                ' This call must follow the ALTER above, because jsAlter selects on js_jrauto = 0,
                ' and that column and its zeros exist only once the ALTER has run.
                Call jsAlter(myCon, DbName, tbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like jcAlter, but on js_ columns, and it uses myCon for both the SELECT and the
    ''' UPDATE. It is reached from JsCreate right after js_jrauto is added, so at that moment every
    ''' existing row qualifies.
    ''' </summary>
    Private Sub jsAlter(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Rs As DataTable
        Dim NewJrName As String
        Dim iQuery As String
        Dim jrName As String
        Dim jrOld As Double

        ' Same naming rule as jcAlter: "js123456" (length 8) gives "jr123456", and "cjs123456"
        ' gives "cjr123456".
        If Len(tbName) = 8 Then
            jrName = "jr" & Mid(tbName, 3)
        Else
            jrName = "cjr" & Mid(tbName, 4)
        End If

        iQuery = " SELECT js_saup, js_weibgu, js_chart, js_yuhyung, js_jinchal, js_ymd FROM " & tbName & " "
        iQuery = iQuery & " WHERE js_jrauto = 0 "
        iQuery = iQuery & " GROUP BY js_saup, js_weibgu, js_chart, js_yuhyung, js_jinchal, js_ymd "
        Rs = DB_SELECT(myCon, iQuery, DbName)
        ' An empty result means that no row holds 0, for example on a table with no data, so
        ' nothing is updated.
        If Rs.Rows.Count = 0 Then
            Rs = Nothing
            Exit Sub
        End If

        Dim lSaup As String
        Dim lWeibgu As String
        Dim lChart As String
        Dim lYuhyung As String
        Dim lJinchal As String
        Dim lYmd As String
        For Each row As DataRow In Rs.Rows
            lSaup = Trim(row("js_saup") & "")
            lWeibgu = Trim(row("js_weibgu") & "")
            lChart = Trim(row("js_chart") & "")
            lYuhyung = Trim(row("js_yuhyung") & "")
            lJinchal = Trim(row("js_jinchal") & "")
            lYmd = Trim(row("js_ymd") & "")

            ' jrAutoSeek receives the derived companion name together with the six trimmed key
            ' values; its result becomes the link value for the whole group.
            jrOld = jrAutoSeek(myCon, DbName, jrName, lSaup, lWeibgu, lChart, lYuhyung, lJinchal, lYmd)
            NewJrName = " UPDATE " & tbName & " SET "
            NewJrName = NewJrName & " js_jrauto = " & jrOld & " "
            ' As in jcAlter, the WHERE clause matches on the six values only, so all rows in the
            ' group are updated in one statement.
            NewJrName = NewJrName & " WHERE js_saup = '" & MySqlHelper.EscapeString(lSaup) & "' "
            NewJrName = NewJrName & " AND js_weibgu = '" & MySqlHelper.EscapeString(lWeibgu) & "' "
            NewJrName = NewJrName & " AND js_chart = '" & MySqlHelper.EscapeString(lChart) & "' "
            NewJrName = NewJrName & " AND js_yuhyung = '" & MySqlHelper.EscapeString(lYuhyung) & "' "
            NewJrName = NewJrName & " AND js_jinchal = '" & MySqlHelper.EscapeString(lJinchal) & "' "
            NewJrName = NewJrName & " AND js_ymd = '" & MySqlHelper.EscapeString(lYmd) & "' "
            Call DB_EXECUTE(myCon, NewJrName, DbName)
        Next
    End Sub


    'jyTable 생성
    Public Sub JyCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' mQry is built up piece by piece; tDt holds the schema snapshot that decides between the
        ' create and upgrade branches.
        Dim mQry As String
        Dim tDt As DataTable

        mQry = ""
        ' The existence test works the same way as in JsCreate: an empty schema result leads to
        ' CREATE TABLE, anything else leads to the upgrade checks.
        tDt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If tDt.Rows.Count = 0 Then
            mQry = "  CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' Unlike the js table, rows here are identified by an auto-increment surrogate key.
            ' Several rows may therefore share the same chart, date, day and dup values.
            mQry = mQry & " jy_auto BIGINT NOT NULL AUTO_INCREMENT, "
            ' jy_jrauto defaults to 0 and no backfill routine touches it in this file.
            mQry = mQry & " jy_jrauto BIGINT DEFAULT 0, "
            mQry = mQry & " jy_saup VARCHAR(2) NOT NULL, "
            mQry = mQry & " jy_weibgu VARCHAR(1) NOT NULL, "
            mQry = mQry & " jy_chart VARCHAR(8) NOT NULL, "
            mQry = mQry & " jy_yuhyung VARCHAR(2) NOT NULL, "
            mQry = mQry & " jy_jinchal VARCHAR(2) NOT NULL, "
            mQry = mQry & " jy_dd VARCHAR(2) NOT NULL, "
            mQry = mQry & " jy_ymd VARCHAR(8) NOT NULL, "
            mQry = mQry & " jy_dup INTEGER NOT NULL, "
            mQry = mQry & " jy_mcauto BIGINT DEFAULT 0, "
            mQry = mQry & " jy_yscode VARCHAR(8) DEFAULT '', "
            mQry = mQry & " jy_myung VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_gu VARCHAR(1) DEFAULT '', "
            mQry = mQry & " jy_wecode VARCHAR(2) DEFAULT '', "
            mQry = mQry & " jy_hcode VARCHAR(2) DEFAULT '', "
            mQry = mQry & " jy_mcode VARCHAR(2) DEFAULT '', "
            mQry = mQry & " jy_danga DOUBLE DEFAULT 0, "
            mQry = mQry & " jy_jumsu DOUBLE DEFAULT 0, "
            mQry = mQry & " jy_ilto DOUBLE DEFAULT 0, "
            mQry = mQry & " jy_haesu INTEGER DEFAULT 0, "
            mQry = mQry & " jy_chongto INTEGER DEFAULT 0, "
            mQry = mQry & " jy_htoyak DOUBLE DEFAULT 0, "
            mQry = mQry & " jy_yongbup VARCHAR(100) DEFAULT '', "
            mQry = mQry & " jy_simya VARCHAR(1) DEFAULT '', "
            mQry = mQry & " jy_extendcode VARCHAR(150) DEFAULT '', "
            mQry = mQry & " jy_gyobu INTEGER DEFAULT 0, "
            mQry = mQry & " jy_kumak DOUBLE DEFAULT 0, "
            mQry = mQry & " jy_gumymd VARCHAR(8) DEFAULT '', "
            mQry = mQry & " jy_changeymd VARCHAR(8) DEFAULT '', "
            mQry = mQry & " jy_gschk VARCHAR(1) DEFAULT '', "
            mQry = mQry & " jy_username VARCHAR(20) DEFAULT '', "
            mQry = mQry & " jy_giwang VARCHAR(1) DEFAULT '0', "
            mQry = mQry & " jy_dpgubun VARCHAR(2) DEFAULT '', "
            mQry = mQry & " jy_dpcode VARCHAR(2) DEFAULT '', "
            mQry = mQry & " jy_sutakkiho VARCHAR(8) DEFAULT '', "
            mQry = mQry & " jy_send VARCHAR(1) DEFAULT '', "
            mQry = mQry & " jy_bcode VARCHAR(2) DEFAULT '', "
            mQry = mQry & " jy_jcode VARCHAR(2) DEFAULT '', "
            mQry = mQry & " jy_chamgo VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_bs VARCHAR(1) DEFAULT '0', "
            mQry = mQry & " jy_rilto DOUBLE DEFAULT 0, "
            mQry = mQry & " jy_milto DOUBLE DEFAULT 0, "
            mQry = mQry & " jy_lilto DOUBLE DEFAULT 0, "
            mQry = mQry & " jy_dilto DOUBLE DEFAULT 0, "
            mQry = mQry & " jy_bilto DOUBLE DEFAULT 0, "
            mQry = mQry & " jy_ybchasu VARCHAR(20) DEFAULT '', "
            mQry = mQry & " jy_etc1 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_etc2 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_etc3 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_etc4 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_etc5 VARCHAR(255) DEFAULT '', "
            ' jy_dc is NOT NULL with default '0', so inserts that omit it still succeed.
            mQry = mQry & " jy_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            mQry = mQry & " jy_orderday VARCHAR(20) DEFAULT '', "
            mQry = mQry & " jy_orderchongto INTEGER DEFAULT 0, "
            '기존코드값 t로 입력-->0 (2014.7.31)
            mQry = mQry & " jy_tewonyak VARCHAR(1) DEFAULT '0', "
            mQry = mQry & " jy_ogu VARCHAR(1) DEFAULT '', "
            mQry = mQry & " jy_owecode VARCHAR(2) DEFAULT '', "
            mQry = mQry & " jy_oilto DOUBLE DEFAULT 0, "
            mQry = mQry & " jy_ohaesu INTEGER DEFAULT 0, "
            mQry = mQry & " jy_ochongto INTEGER DEFAULT 0, "
            mQry = mQry & " jy_oyongbup VARCHAR(100) DEFAULT '', "
            mQry = mQry & " jy_osimya VARCHAR(1) DEFAULT '', "
            mQry = mQry & " jy_ogonghyu VARCHAR(1) DEFAULT '', "
            mQry = mQry & " jy_ostat VARCHAR(1) DEFAULT '', "
            mQry = mQry & " jy_ogschk VARCHAR(1) DEFAULT '', "
            mQry = mQry & " jy_oextendcode VARCHAR(150) DEFAULT '', "
            mQry = mQry & " jy_ochamgo VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_ogiwang VARCHAR(1) DEFAULT '0', "
            mQry = mQry & " jy_odpgubun VARCHAR(2) DEFAULT '', "
            mQry = mQry & " jy_odpcode VARCHAR(2) DEFAULT '', "
            mQry = mQry & " jy_osend VARCHAR(1) DEFAULT '', "
            mQry = mQry & " jy_docdate VARCHAR(20) DEFAULT '', "
            mQry = mQry & " jy_dcdate VARCHAR(20) DEFAULT '', "
            mQry = mQry & " jy_pudate VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_actdate VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_docuser VARCHAR(20) DEFAULT '', "
            mQry = mQry & " jy_upuser VARCHAR(20) DEFAULT '', "
            mQry = mQry & " jy_dcuser VARCHAR(20) DEFAULT '', "
            mQry = mQry & " jy_puuser VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_actuser VARCHAR(255) DEFAULT '', "
            ' The MEDIUMBLOB and TEXT columns carry no DEFAULT clause and are therefore nullable.
            mQry = mQry & " jy_insign MEDIUMBLOB, "
            mQry = mQry & " jy_docsign MEDIUMBLOB, "
            mQry = mQry & " jy_upsign MEDIUMBLOB, "
            mQry = mQry & " jy_dcsign MEDIUMBLOB, "
            mQry = mQry & " jy_pusign MEDIUMBLOB, "
            mQry = mQry & " jy_actsign MEDIUMBLOB, "
            mQry = mQry & " jy_incert TEXT, "
            mQry = mQry & " jy_doccert TEXT, "
            mQry = mQry & " jy_upcert TEXT, "
            mQry = mQry & " jy_dccert TEXT, "
            mQry = mQry & " jy_pucert TEXT, "
            mQry = mQry & " jy_actcert TEXT, "
            mQry = mQry & " jy_etc6 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_etc7 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_etc8 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_etc9 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_etc10 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_etc11 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_etc12 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_etc13 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_etc14 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_etc15 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_ordernumber VARCHAR(30) DEFAULT '', "
            mQry = mQry & " jy_durnumber VARCHAR(20) DEFAULT '', "
            mQry = mQry & " jy_etc16 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_etc17 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_etc18 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_etc19 VARCHAR(255) DEFAULT '', "
            mQry = mQry & " jy_etc20 VARCHAR(255) DEFAULT '', "
            ' jy_daycnt is defined here as well as in the upgrade branch, so newly created and
            ' upgraded tables end up with the same column.
            mQry = mQry & " jy_daycnt int(11) NOT NULL DEFAULT 0,"
            'mod 2016.08.08 start
            '퇴원일 기준, 주소지 검색을 위한 index 추가
            mQry = mQry & " PRIMARY KEY ( jy_auto ), "
            ' The list of columns in emrjyindex starts with jy_chart and jy_ymd, so it serves
            ' lookups that filter on chart first and date second. emrjyindex2 starts with jy_ymd
            ' for lookups by date.
            mQry = mQry & " INDEX emrjyindex  ( jy_chart, jy_ymd, jy_dd, jy_jrauto, jy_saup, jy_weibgu, jy_yuhyung, jy_jinchal, jy_auto, jy_dup, jy_yscode, jy_dc ), "
            mQry = mQry & " INDEX emrjyindex1 ( jy_yscode, jy_chart, jy_ymd, jy_dd, jy_jrauto, jy_hcode, jy_mcode, jy_gu, jy_wecode ), "
            mQry = mQry & " INDEX emrjyindex2 ( jy_ymd, jy_saup, jy_weibgu, jy_jrauto, jy_jinchal, jy_hcode, jy_docuser ), "
            ' emrjyindex3 pairs jy_jrauto with jy_milto; it is the only one of these indexes that
            ' the upgrade branch also adds to existing tables.
            mQry = mQry & " INDEX emrjyindex3 ( jy_jrauto, jy_milto )) "
            'mod 2016.08.08 end

            If WSREC.DBEtc = "4" Then
                mQry = mQry & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, mQry, DbName)
        Else
            ' jy_ordernumber stands in for the whole group of seven columns, so a single ALTER
            ' adds them together when it is missing.
            If FieldExist(tDt, "jy_ordernumber") = False Then
                ' These ALTERs name the table without DbName, unlike the index ALTER below, so
                ' they depend on the database that DB_EXECUTE works in.
                mQry = " ALTER TABLE " & tbName & " "
                mQry = mQry & " ADD jy_ordernumber VARCHAR(30) DEFAULT '', "
                mQry = mQry & " ADD jy_durnumber VARCHAR(20) DEFAULT '', "
                mQry = mQry & " ADD jy_etc16 VARCHAR(255) DEFAULT '', "
                mQry = mQry & " ADD jy_etc17 VARCHAR(255) DEFAULT '', "
                mQry = mQry & " ADD jy_etc18 VARCHAR(255) DEFAULT '', "
                mQry = mQry & " ADD jy_etc19 VARCHAR(255) DEFAULT '', "
                mQry = mQry & " ADD jy_etc20 VARCHAR(255) DEFAULT '' "
                Call DB_EXECUTE(myCon, mQry, DbName)
            End If
            ' Checked separately from the group above. DEFAULT 0 gives existing rows a value, so
            ' the NOT NULL constraint holds on tables that already contain data.
            If FieldExist(tDt, "jy_daycnt") = False Then
                mQry = " ALTER TABLE " & tbName & " "
                mQry = mQry & " ADD COLUMN jy_daycnt int(11) NOT NULL DEFAULT 0 "
                Call DB_EXECUTE(myCon, mQry, DbName)
            End If

            ' Only emrjyindex3 is checked on upgrade; the other three indexes are created only
            ' together with the table.
            If IndexExist(tDt, "emrjyindex3") = False Then
                mQry = " ALTER TABLE " & DbName & "." & tbName & " "
                mQry = mQry & " ADD INDEX emrjyindex3 ( jy_jrauto, jy_milto ) "
                Call DB_EXECUTE(myCon, mQry, DbName)
            End If
        End If
    End Sub
End Class
