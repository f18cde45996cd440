' Creates database tables on demand in one database whose name is passed in, and upgrades three of
' them in place. Every method takes an open MySqlConnection, the database name and the table name,
' and asks TableSchema_SetDataTable for that table's schema; an empty result is taken to mean the
' table is missing. In that case a CREATE TABLE IF NOT EXISTS statement is built by string
' concatenation and handed to DB_EXECUTE. When the shared WSREC.DBEtc setting is "4", MariaDB Aria
' table options are appended after the closing parenthesis. ChasuCreate, CtCreate and CJCreate
' instead run ALTER TABLE on an existing table when a checked column is absent or has the wrong
' type, and then stop.
Option Strict Off
Option Explicit On

Imports System
Imports MySql.Data.MySqlClient
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.DataTable
Imports System.Data

Imports pelnodexModCommon.clsComFunc
Imports pelnodexModCommon.ModXls
Imports pelnodexModComRecord

Imports pelnodexVarSetup.clsVarSetup

Imports GrapeCity.Spreadsheet
Imports GrapeCity.Spreadsheet.Data
Partial Public Class clsConnection


    ''' <summary>
    ''' Creates the h0701_ column layout under the given name only when the schema lookup returns no
    ''' rows. A table that already exists is left untouched, even if its columns differ from this
    ''' list. The three NOT NULL columns form the composite primary key, so one row is kept per
    ''' sinnum, snum and yoyangnum triple, and the server rejects a second insert of the same
    ''' triple.
    ''' </summary>
    Private Sub H0701Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""

        ' The schema check comes first so that an existing table costs one lookup and no DDL. IF
        ' NOT EXISTS below still keeps the statement from failing if the table is present by the
        ' time it runs.
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then

            ' DbName and tbName are pasted into the SQL as they are, so both must already be
            ' usable identifiers. For example, DbName "db1" and tbName "h0701" give a statement
            ' starting " CREATE TABLE IF NOT EXISTS db1.h0701 ( ".
            myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            myQuery &= " h0701_sinnum VARCHAR(12) NOT NULL, "
            myQuery &= " h0701_snum VARCHAR(4) NOT NULL, "
            myQuery &= " h0701_yoyangnum VARCHAR(8) NOT NULL, "
            myQuery &= " h0701_damdangname VARCHAR(20) DEFAULT '', "
            ' The DOUBLE columns carry no DEFAULT, so a row inserted without them stores NULL. The
            ' VARCHAR columns declared DEFAULT '' store an empty string instead.
            myQuery &= " h0701_chonggunsu DOUBLE, "
            myQuery &= " h0701_chamgo TEXT, "
            ' The closing "))" ends both the key list and the column list, which is why the
            ' optional engine clause can simply be appended afterwards as a table option.
            myQuery &= " PRIMARY KEY ( h0701_sinnum, h0701_snum, h0701_yoyangnum )) "

            ' With DBEtc "4" the finished statement ends "... h0701_yoyangnum ))  ENGINE=Aria,
            ' Row_Format=Page, Transactional=0 ". With any other value no engine is named and the
            ' server default applies.
            If WSREC.DBEtc = "4" Then
                myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, myQuery, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Builds the h0702_ table keyed by sinnum and julnum, so each julnum may appear once per
    ''' sinnum. julnum is VARCHAR(3), so its values sort as text: "10" orders before "9" unless
    ''' callers pad them, as in "009".
    ''' </summary>
    Private Sub H0702Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then

            myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            myQuery &= " h0702_sinnum VARCHAR(12) NOT NULL, "
            myQuery &= " h0702_julnum VARCHAR(3) NOT NULL, "
            myQuery &= " h0702_jojegubun VARCHAR(1) DEFAULT '', "
            myQuery &= " h0702_toyuhyung VARCHAR(1) DEFAULT '', "
            myQuery &= " h0702_juhyo VARCHAR(50) DEFAULT '', "
            myQuery &= " h0702_code VARCHAR(8) DEFAULT '', "
            myQuery &= " h0702_pumcode VARCHAR(8) DEFAULT '', "
            myQuery &= " h0702_pummyung VARCHAR(140) DEFAULT '', "
            myQuery &= " h0702_gijaeymd VARCHAR(8) DEFAULT '', "
            myQuery &= " h0702_chungdanga DOUBLE, "
            ' Unlike its neighbours, h0702_size has no DEFAULT, so omitting it on insert leaves
            ' NULL rather than ''.
            myQuery &= " h0702_size VARCHAR(140) , "
            myQuery &= " h0702_danwi VARCHAR(70) DEFAULT '', "
            myQuery &= " h0702_chymd VARCHAR(8) DEFAULT '', "
            myQuery &= " h0702_hyokwa TEXT, "
            myQuery &= " h0702_yongbup TEXT, "                    '용법
            myQuery &= " PRIMARY KEY ( h0702_sinnum ,  h0702_julnum ))  "

            If WSREC.DBEtc = "4" Then
                myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, myQuery, DbName)
        End If
    End Sub


    ''' <summary>
    ''' Follows the same check-then-create pattern for the h0703_ table. Its key adds h0703_code to
    ''' sinnum and julnum, so one julnum can hold several rows as long as their codes differ.
    ''' </summary>
    Private Sub H0703Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ("
            myQuery &= " h0703_sinnum VARCHAR(12) NOT NULL, "
            myQuery &= " h0703_julnum VARCHAR(3) NOT NULL, "
            myQuery &= " h0703_code VARCHAR(8)  NOT NULL, "
            myQuery &= " h0703_saupnum VARCHAR(17) DEFAULT '', "
            myQuery &= " h0703_sangho VARCHAR(35) DEFAULT '', "
            myQuery &= " h0703_codegubun VARCHAR(3) DEFAULT '', "
            myQuery &= " h0703_ycode VARCHAR(9) DEFAULT '', "
            myQuery &= " h0703_myung VARCHAR(140) DEFAULT '', "
            myQuery &= " h0703_size VARCHAR(140) DEFAULT '', "
            myQuery &= " h0703_danwi VARCHAR(70) DEFAULT '', "
            myQuery &= " h0703_ibymd VARCHAR(8) DEFAULT '', "
            myQuery &= " h0703_dangDanga DOUBLE, "
            myQuery &= " h0703_bunyang DOUBLE , "
            myQuery &= " h0703_bundanwi VARCHAR(3) DEFAULT '', "
            myQuery &= " h0703_bundanga DOUBLE, "
            myQuery &= " PRIMARY KEY ( h0703_sinnum, h0703_julnum, h0703_code )) "

            If WSREC.DBEtc = "4" Then
                myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, myQuery, DbName)
        End If
    End Sub



    ''' <summary>
    ''' The h0611_ layout matches H0701Create's column for column, plus one extra DOUBLE,
    ''' h0611_hwasangsu, and uses the same three-column key.
    ''' </summary>
    Private Sub H0611Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then

            myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            myQuery &= " h0611_sinnum VARCHAR(12) NOT NULL, "
            myQuery &= " h0611_snum VARCHAR(4) NOT NULL, "
            myQuery &= " h0611_yoyangnum VARCHAR(8) NOT NULL, "
            myQuery &= " h0611_damdangname VARCHAR(20) DEFAULT '', "
            myQuery &= " h0611_chonggunsu DOUBLE, "
            myQuery &= " h0611_hwasangsu DOUBLE, "
            myQuery &= " h0611_chamgo TEXT, "
            myQuery &= " PRIMARY KEY ( h0611_sinnum, h0611_snum, h0611_yoyangnum )) "
            If WSREC.DBEtc = "4" Then
                myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, myQuery, DbName)
        End If
    End Sub
    ''' <summary>
    ''' In the h0612_ table, h0612_ssinnum is NOT NULL but stays outside the primary key, so two
    ''' rows that differ only in ssinnum collide. H0613Create below does include it in its key.
    ''' </summary>
    Private Sub H0612Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            myQuery &= " h0612_sinnum VARCHAR(12) NOT NULL, "
            myQuery &= " h0612_tnum VARCHAR(12) NOT NULL, "
            myQuery &= " h0612_tgubun VARCHAR(1) NOT NULL, "
            myQuery &= " h0612_ssinnum VARCHAR(12) NOT NULL, "
            myQuery &= " h0612_julnum VARCHAR(3) NOT NULL, "
            myQuery &= " h0612_pumcode VARCHAR(9) DEFAULT '', "
            myQuery &= " h0612_pumname VARCHAR(140) DEFAULT '', "
            myQuery &= " h0612_hwasu VARCHAR(4) DEFAULT '', "
            myQuery &= " h0612_boneyuk VARCHAR(35) DEFAULT '', "
            myQuery &= " PRIMARY KEY ( h0612_sinnum, h0612_tnum, h0612_tgubun, h0612_julnum )) "
            If WSREC.DBEtc = "4" Then
                myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, myQuery, DbName)
        End If
    End Sub
    ''' <summary>
    ''' The h0613_ key has five columns: sinnum, tnum, tgubun, ssinnum and julnum, all declared NOT
    ''' NULL. Two rows must differ in at least one of them to coexist.
    ''' </summary>
    Private Sub H0613Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then

            myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            myQuery &= " h0613_sinnum VARCHAR(12) NOT NULL, "
            myQuery &= " h0613_tnum VARCHAR(12) NOT NULL, "
            myQuery &= " h0613_tgubun VARCHAR(1) NOT NULL, "
            myQuery &= " h0613_ssinnum VARCHAR(12) NOT NULL, "
            myQuery &= " h0613_julnum VARCHAR(3) NOT NULL, "
            myQuery &= " h0613_bogubun VARCHAR(3) DEFAULT '', "
            myQuery &= " h0613_bomyung VARCHAR(70) DEFAULT '', "
            myQuery &= " PRIMARY KEY ( h0613_sinnum, h0613_tnum, h0613_tgubun, h0613_ssinnum, h0613_julnum )) "
            If WSREC.DBEtc = "4" Then
                myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, myQuery, DbName)
        End If
    End Sub
    ''' <summary>
    ''' The hfile_ table holds only its three key columns. A row therefore records nothing beyond
    ''' one code, julnum and sinnum combination, and the server refuses a duplicate of that
    ''' combination.
    ''' </summary>
    Private Sub HFileCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then

            myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            myQuery &= " hfile_code VARCHAR(9) NOT NULL, "
            myQuery &= " hfile_julnum VARCHAR(5) NOT NULL, "
            myQuery &= " hfile_sinnum VARCHAR(12) NOT NULL, "
            myQuery &= " PRIMARY KEY ( hfile_code, hfile_julnum, hfile_sinnum )) "
            If WSREC.DBEtc = "4" Then
                myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, myQuery, DbName)
        End If
    End Sub


    ''' <summary>
    ''' Here the primary key is h0801_sinnum alone, so only one row can exist per sinnum. The
    ''' secondary index, literally named "name", covers sinnum, snum and yoyangnum for lookups on
    ''' that prefix. snum and yoyangnum are optional with DEFAULT '' rather than NOT NULL as in
    ''' H0701Create.
    ''' </summary>
    Private Sub H0801Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then

            myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            myQuery &= " h0801_sinnum VARCHAR(12) NOT NULL, "
            myQuery &= " h0801_snum VARCHAR(4) DEFAULT '', "
            myQuery &= " h0801_yoyangnum VARCHAR(8) DEFAULT '', "
            myQuery &= " h0801_jakname VARCHAR(20) DEFAULT '', "
            myQuery &= " h0801_hwakname VARCHAR(20) DEFAULT '', "
            myQuery &= " h0801_symd VARCHAR(6) DEFAULT '', "
            ' h0801_chonggunsu is stored as VARCHAR(5) text, while the same-named column in the
            ' h0701 and h0611 layouts is DOUBLE. Code reading both must convert between them.
            myQuery &= " h0801_chonggunsu VARCHAR(5) DEFAULT '', "
            myQuery &= " h0801_chamgo TEXT, "
            myQuery &= " PRIMARY KEY ( h0801_sinnum ), "
            myQuery &= " INDEX name ( h0801_sinnum, h0801_snum, h0801_yoyangnum )) "

            If WSREC.DBEtc = "4" Then
                myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, myQuery, DbName)
        End If
    End Sub
    ''' <summary>
    ''' h0802_ rows are keyed by sinnum, cjulnum and code. The h0803_ table below repeats these
    ''' three columns in its own key and adds julnum.
    ''' </summary>
    Private Sub H0802Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            myQuery &= " h0802_sinnum VARCHAR(12) NOT NULL, "
            myQuery &= " h0802_cjulnum VARCHAR(5) NOT NULL, "
            myQuery &= " h0802_code VARCHAR(8) NOT NULL ,  "
            myQuery &= " h0802_gmmyung VARCHAR(35) DEFAULT '', "
            myQuery &= " h0802_ycode VARCHAR(9) DEFAULT '', "
            myQuery &= " h0802_myung VARCHAR(140) DEFAULT '', "
            myQuery &= " h0802_size VARCHAR(140) DEFAULT '', "
            myQuery &= " h0802_danwi VARCHAR(140) DEFAULT '', "
            myQuery &= " h0802_julbigo VARCHAR(140) DEFAULT '', "
            myQuery &= " h0802_avgkumak DOUBLE, "
            myQuery &= " h0802_sungubun VARCHAR(1) DEFAULT '', "
            myQuery &= " PRIMARY KEY ( h0802_sinnum, h0802_cjulnum ,h0802_code )) "

            If WSREC.DBEtc = "4" Then
                myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, myQuery, DbName)
        End If
    End Sub
    ''' <summary>
    ''' The four-column key lets one sinnum, code and cjulnum combination hold many rows, told apart
    ''' by h0803_julnum. The three DOUBLE amounts are stored independently; nothing here ties
    ''' h0803_ibchongkumak to ibsu times ibdanga.
    ''' </summary>
    Private Sub H0803Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            myQuery &= " h0803_sinnum VARCHAR(12) NOT NULL, "
            myQuery &= " h0803_julnum VARCHAR(5) NOT NULL, "
            myQuery &= " h0803_code VARCHAR(8) NOT NULL,  "
            myQuery &= " h0803_cjulnum  VARCHAR(5) NOT NULL, "
            myQuery &= " h0803_saupkiho VARCHAR(17) DEFAULT '', "
            myQuery &= " h0803_saupmyung VARCHAR(35) DEFAULT '', "
            myQuery &= " h0803_ymd VARCHAR(8) DEFAULT '', "
            myQuery &= " h0803_ibsu DOUBLE, "
            myQuery &= " h0803_ibdanga DOUBLE, "
            myQuery &= " h0803_ibchongkumak DOUBLE, "
            myQuery &= " h0803_bigo VARCHAR(140) DEFAULT '', "
            myQuery &= " PRIMARY KEY ( h0803_sinnum, h0803_julnum, h0803_code, h0803_cjulnum )) "

            If WSREC.DBEtc = "4" Then
                myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, myQuery, DbName)
        End If
    End Sub
    ''' <summary>
    ''' c1001_version is NOT NULL but not in the key, so only one version can be stored per sinnum
    ''' and snum pair. c1001_chonggunsu is an INTEGER defaulting to 0, rather than a nullable DOUBLE
    ''' as in the h0701 layout.
    ''' </summary>
    Private Sub C1001Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            myQuery &= " c1001_version VARCHAR(3) NOT NULL, "
            myQuery &= " c1001_sinnum VARCHAR(12) NOT NULL, "
            myQuery &= " c1001_snum VARCHAR(4) NOT NULL, "
            myQuery &= " c1001_yoyangnum VARCHAR(8) NOT NULL, "
            myQuery &= " c1001_damdangname VARCHAR(20) DEFAULT '', "
            myQuery &= " c1001_chonggunsu INTEGER DEFAULT 0, "
            myQuery &= " PRIMARY KEY ( c1001_sinnum, c1001_snum )) "

            If WSREC.DBEtc = "4" Then
                myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, myQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' c1002_julnum is INTEGER, unlike the VARCHAR line numbers of the h07 tables, so it sorts
    ''' numerically: 9 comes before 10. c1002_danga defaults to 0, so an insert that omits it stores
    ''' 0 rather than NULL.
    ''' </summary>
    Private Sub C1002Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then

            myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            myQuery &= " c1002_sinnum VARCHAR(12) NOT NULL, "
            myQuery &= " c1002_julnum INTEGER NOT NULL, "
            myQuery &= " c1002_codegubun VARCHAR(1) NOT NULL, "
            myQuery &= " c1002_jinryogubun VARCHAR(1) NOT NULL, "
            myQuery &= " c1002_yscode  VARCHAR(8) DEFAULT '', "
            myQuery &= " c1002_ycode VARCHAR(9) DEFAULT '', "
            myQuery &= " c1002_bunryu VARCHAR(140) DEFAULT '', "
            myQuery &= " c1002_danga DOUBLE DEFAULT 0, "
            myQuery &= " c1002_ymd VARCHAR(8) DEFAULT '', "
            myQuery &= " c1002_attachfile VARCHAR(1) DEFAULT '', "
            myQuery &= " c1002_chamgo TEXT, "
            myQuery &= " PRIMARY KEY ( c1002_sinnum, c1002_julnum )) "


            If WSREC.DBEtc = "4" Then
                myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, myQuery, DbName)
        End If
    End Sub


    ''' <summary>
    ''' Unlike the create-only methods, this one also migrates an existing table. If that table
    ''' lacks chasu_week, the column is added, and the method then returns without touching anything
    ''' else. A missing table is created with chasu_week already in place, so both paths end with
    ''' the same set of columns.
    ''' </summary>
    Private Sub ChasuCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""

        Dim myDataTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        ' With Option Strict Off the row count converts to Boolean. Any count above zero counts as
        ' an existing table, and zero falls through to CREATE.
        If myDataTable.Rows.Count Then
            ' Checking first keeps the ALTER to a single run; adding chasu_week a second time
            ' would make the server reject the duplicate column.
            If Not FieldExist(myDataTable, "chasu_week") Then
                ' AFTER chasu_chamgo puts the new column at the position it holds in the CREATE
                ' statement below. Upgraded and newly created tables therefore share one column
                ' order.
                myQuery = " ALTER TABLE " & tbName & " ADD COLUMN chasu_week CHAR(1) DEFAULT '' AFTER chasu_chamgo "
                DB_EXECUTE(myCon, myQuery, DbName)
            End If
            ' Exit Sub is needed because the code below would otherwise build a CREATE statement
            ' for a table that is already present.
            Exit Sub
        End If

        myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

        myQuery &= " chasu_ym VARCHAR(6) NOT NULL, "
        myQuery &= " chasu_sde VARCHAR(1) NOT NULL, "
        myQuery &= " chasu_gubun VARCHAR(1) NOT NULL, "
        myQuery &= " chasu_chasu INTEGER NOT NULL, "
        myQuery &= " chasu_chungno INTEGER NOT NULL , "
        myQuery &= " chasu_chamgo VARCHAR(255) DEFAULT '', "
        myQuery &= " chasu_week CHAR(1) DEFAULT '', "
        myQuery &= " chasu_saup VARCHAR(2) DEFAULT '', "
        myQuery &= " chasu_weibgu VARCHAR(1) DEFAULT '', "
        myQuery &= " chasu_han VARCHAR(1) DEFAULT '', "
        myQuery &= " chasu_chunggu VARCHAR(1) DEFAULT '', "
        myQuery &= " chasu_oldchasu VARCHAR(1) DEFAULT '', "
        myQuery &= " chasu_ymd VARCHAR(8) DEFAULT '', "

        myQuery &= " chasu_etc1 VARCHAR(255) DEFAULT '', "
        myQuery &= " chasu_etc2 VARCHAR(255) DEFAULT '', "
        myQuery &= " chasu_etc3 VARCHAR(255) DEFAULT '', "


        ' The key spans five columns, so chasu_chasu and chasu_chungno number rows within one
        ' chasu_ym, chasu_sde and chasu_gubun combination. For example, (ym, sde, gubun, 1, 1) and
        ' (ym, sde, gubun, 1, 2) coexist, while a repeat of either is refused.
        myQuery &= " PRIMARY KEY ( chasu_ym, chasu_sde, chasu_gubun, chasu_chasu, chasu_chungno )) "

        If WSREC.DBEtc = "4" Then
            myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If

        DB_EXECUTE(myCon, myQuery, DbName)

    End Sub
    ''' <summary>
    ''' Creates the ct_ table with an auto-increment surrogate key, or upgrades an older table that
    ''' lacks ct_auto. The presence of ct_auto alone decides whether the upgrade runs; the other
    ''' added columns are not checked one by one.
    ''' </summary>
    Private Sub CtCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""
        Dim myDataTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If myDataTable.Rows.Count Then
            If Not FieldExist(myDataTable, "ct_auto") Then
                ' Everything is done in one ALTER statement. The old primary key is dropped and
                ' the new AUTO_INCREMENT column becomes the key in the same step, which MySQL
                ' needs because an AUTO_INCREMENT column must be indexed when it is added.
                myQuery = " ALTER TABLE " & DbName & "." & tbName & " "

                myQuery &= " DROP PRIMARY KEY, "
                ' FIRST places ct_auto as the leading column, matching the CREATE layout below.
                ' Existing rows receive generated values as the column is added.
                myQuery &= " ADD ct_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                myQuery &= " ADD ct_imagefile VARCHAR(255) NOT NULL, "
                myQuery &= " ADD ct_image MEDIUMBLOB, "
                myQuery &= " ADD ct_etc1 VARCHAR(255) NOT NULL, "
                myQuery &= " ADD ct_etc2 VARCHAR(255) NOT NULL, "
                myQuery &= " ADD ct_etc3 VARCHAR(255) NOT NULL, "
                myQuery &= " ADD ct_etc4 VARCHAR(255) NOT NULL, "
                myQuery &= " ADD ct_etc5 VARCHAR(255) NOT NULL, "

                myQuery &= " ADD PRIMARY KEY ( ct_auto ), "

                ' ctindex keeps lookups on these eight columns indexed once the primary key is
                ' ct_auto. Because the index is not UNIQUE, rows may repeat the same eight-column
                ' combination and are told apart only by ct_auto.
                myQuery &= " ADD INDEX ctindex ( ct_saup, ct_jinchal, ct_chart, ct_yuhyung, ct_ymd, ct_gubun, ct_mcgubun, ct_dup ) "

                DB_EXECUTE(myCon, myQuery, DbName)
            End If
            ' The method returns here whether or not the upgrade ran, so an existing table never
            ' reaches the CREATE path.
            Exit Sub
        End If

        myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' The server generates ct_auto when an insert omits it. The NOT NULL VARCHAR columns have
        ' no default, so under strict SQL mode inserts must supply ct_path, ct_imagefile and
        ' ct_etc1 through ct_etc5 explicitly. ct_image, a MEDIUMBLOB, holds up to 16,777,215
        ' bytes.
        myQuery &= " ct_auto BIGINT NOT NULL AUTO_INCREMENT, "
        myQuery &= " ct_saup  VARCHAR(2)  NOT NULL ,   "
        myQuery &= " ct_jinchal VARCHAR(2) NOT NULL ,   "
        myQuery &= " ct_chart VARCHAR(8) NOT NULL, "
        myQuery &= " ct_yuhyung VARCHAR(2) NOT NULL ,   "
        myQuery &= " ct_ymd VARCHAR(8) NOT NULL, "
        myQuery &= " ct_gubun VARCHAR(8) NOT NULL, "
        myQuery &= " ct_mcgubun VARCHAR(5) NOT NULL ,  "
        myQuery &= " ct_dup  VARCHAR(5)  NOT NULL , "
        myQuery &= " ct_path VARCHAR(100)  NOT NULL , "
        myQuery &= " ct_imagefile VARCHAR(255) NOT NULL, "
        myQuery &= " ct_image MEDIUMBLOB, "
        myQuery &= " ct_etc1 VARCHAR(255) NOT NULL, "
        myQuery &= " ct_etc2 VARCHAR(255) NOT NULL, "
        myQuery &= " ct_etc3 VARCHAR(255) NOT NULL, "
        myQuery &= " ct_etc4 VARCHAR(255) NOT NULL, "
        myQuery &= " ct_etc5 VARCHAR(255) NOT NULL, "
        myQuery &= " PRIMARY KEY ( ct_auto ), "
        myQuery &= " INDEX ctindex ( ct_saup, ct_jinchal, ct_chart, ct_yuhyung, ct_ymd, ct_gubun, ct_mcgubun, ct_dup )) "

        If WSREC.DBEtc = "4" Then
            myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If

        DB_EXECUTE(myCon, myQuery, DbName)


    End Sub

    ''' <summary>
    ''' cap_ rows use the same five key columns as the ca_ table plus cap_no. Several numbered cap
    ''' rows can therefore exist for one chart, yuhyung, ymd, gubun and etc combination. cap_etc is
    ''' both NOT NULL and part of the key, so callers must supply it, even as ''.
    ''' </summary>
    Private Sub CapCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            myQuery &= " cap_chart VARCHAR(8) NOT NULL, "
            myQuery &= " cap_yuhyung VARCHAR(2) NOT NULL, "
            myQuery &= " cap_ymd VARCHAR(8) NOT NULL, "
            myQuery &= " cap_gubun VARCHAR(1) NOT NULL, "
            myQuery &= " cap_etc VARCHAR(20) NOT NULL, "
            myQuery &= " cap_no INTEGER NOT NULL , "
            myQuery &= " cap_path VARCHAR(100) DEFAULT '', "
            myQuery &= " PRIMARY KEY ( cap_chart, cap_yuhyung, cap_ymd, cap_gubun, cap_etc, cap_no )) "

            If WSREC.DBEtc = "4" Then
                myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, myQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' The ca_ table holds one row per chart, yuhyung, ymd, gubun and etc combination. Its
    ''' free-text ca_chamgo is a TEXT column and so is not bound by the VARCHAR widths used
    ''' elsewhere.
    ''' </summary>
    Private Sub CaCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            myQuery &= " ca_chart VARCHAR(8) NOT NULL, "
            myQuery &= " ca_yuhyung VARCHAR(2) NOT NULL, "
            myQuery &= " ca_ymd VARCHAR(8) NOT NULL, "
            myQuery &= " ca_gubun VARCHAR(1) NOT NULL, "
            myQuery &= " ca_etc VARCHAR(20) NOT NULL, "
            myQuery &= " ca_chamgo TEXT, "
            myQuery &= " ca_username VARCHAR(20) DEFAULT '', "
            myQuery &= " PRIMARY KEY ( ca_chart, ca_yuhyung, ca_ymd, ca_gubun, ca_etc )) "

            If WSREC.DBEtc = "4" Then
                myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, myQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' The caso_ table is keyed by caso_yeonno alone, and every other column is optional, so a row
    ''' can be inserted with just that value. The remaining strings default to '', while the six
    ''' INTEGER columns and the two TEXT columns default to NULL.
    ''' </summary>
    Private Sub CasoCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then

            myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "


            myQuery &= " caso_yeonno VARCHAR(10) NOT NULL, "
            myQuery &= " caso_chart VARCHAR(8) DEFAULT '', "
            myQuery &= " caso_yuhyung VARCHAR(2) DEFAULT '', "
            myQuery &= " caso_ymd VARCHAR(8) DEFAULT '', "
            myQuery &= " caso_suname VARCHAR(50) DEFAULT '', "
            myQuery &= " caso_jumin VARCHAR(48) DEFAULT '', "
            myQuery &= " caso_jinchal VARCHAR(2) DEFAULT '', "
            myQuery &= " caso_etc VARCHAR(20) DEFAULT '', "
            myQuery &= " caso_no1 INTEGER, "
            myQuery &= " caso_no2 INTEGER, "
            myQuery &= " caso_no3 INTEGER, "
            myQuery &= " caso_no4 INTEGER, "
            myQuery &= " caso_no5 INTEGER, "
            myQuery &= " caso_no6 INTEGER, "
            myQuery &= " caso_sogyon TEXT, "
            myQuery &= " caso_bigo TEXT, "
            myQuery &= " caso_balymd VARCHAR(8) DEFAULT '', "
            myQuery &= " caso_myonheo VARCHAR(10) DEFAULT '', "
            myQuery &= " caso_doctor VARCHAR(10) DEFAULT '', "
            myQuery &= " caso_yoyangno VARCHAR(8) DEFAULT '', "
            myQuery &= " caso_hospital VARCHAR(30) DEFAULT '', "

            myQuery &= " PRIMARY KEY ( caso_yeonno )) "

            If WSREC.DBEtc = "4" Then
                myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, myQuery, DbName)
        End If
    End Sub
    ''' <summary>
    ''' The cd_ table holds one row per gmgubun, gmcode and smcode combination. Its cd_gmgubun and
    ''' cd_gmcode widths, 1 and 4, match the same-named columns in the cp_ and cj_ tables.
    ''' </summary>
    Private Sub CdCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            myQuery &= " cd_gmgubun VARCHAR(1) NOT NULL, "
            myQuery &= " cd_gmcode VARCHAR(4) NOT NULL, "
            myQuery &= " cd_smcode VARCHAR(8) NOT NULL, "
            myQuery &= " cd_ymd VARCHAR(8) DEFAULT '', "
            myQuery &= " cd_danga DOUBLE, "
            myQuery &= " cd_username VARCHAR(20) DEFAULT '', "
            myQuery &= " PRIMARY KEY ( cd_gmgubun, cd_gmcode, cd_smcode )) "

            If WSREC.DBEtc = "4" Then
                myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, myQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' cp_ rows are keyed by cp_ymd, cp_ibgubun and cp_num. cp_num is VARCHAR(3), so its values
    ''' sort as text, and the gmgubun, gmcode and gmmyung columns are optional here with DEFAULT ''.
    ''' </summary>
    Private Sub CpCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            myQuery &= " cp_ymd VARCHAR(8) NOT NULL, "
            myQuery &= " cp_ibgubun VARCHAR(1) NOT NULL, "
            myQuery &= " cp_num VARCHAR(3) NOT NULL, "
            myQuery &= " cp_gmgubun VARCHAR(1) DEFAULT '', "
            myQuery &= " cp_gmcode VARCHAR(4) DEFAULT '', "
            myQuery &= " cp_gmmyung VARCHAR(60) DEFAULT '', "
            myQuery &= " PRIMARY KEY ( cp_ymd, cp_ibgubun, cp_num)) "

            If WSREC.DBEtc = "4" Then
                myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, myQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the cj_ table, or brings an existing one up to date with two independent checks. A
    ''' missing cj_smmyung column is added, and a cj_su column whose type is not DOUBLE is
    ''' converted. Either, both or neither ALTER may run on one call, each as its own statement,
    ''' before the method returns.
    ''' </summary>
    Private Sub CJCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim myQuery As String = ""

        Dim myDataTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If myDataTable.Rows.Count Then
            If Not FieldExist(myDataTable, "cj_smmyung") Then
                myQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                ' AFTER cj_smcode places the column where the CREATE layout has it, so new and
                ' upgraded tables share one column order.
                myQuery &= " ADD cj_smmyung VARCHAR(255) DEFAULT '' AFTER cj_smcode "
                DB_EXECUTE(myCon, myQuery, DbName)
            End If

            ' The schema read before the first ALTER is reused for this check. Adding cj_smmyung
            ' leaves cj_su's type as it was, so the earlier read still answers this question.
            If Not FieldTypeExist(myDataTable, "cj_su", "DOUBLE") Then
                myQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                ' CHANGE COLUMN repeats the name to keep it and redefines the column as DOUBLE;
                ' the server converts existing values, so an integer 3 becomes 3.0. Attributes not
                ' restated here, such as a previous DEFAULT or NOT NULL, are not carried over.
                myQuery &= " CHANGE COLUMN cj_su cj_su DOUBLE "
                DB_EXECUTE(myCon, myQuery, DbName)
            End If
            Exit Sub
        End If

        myQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

        myQuery &= " cj_ymd VARCHAR(8) NOT NULL, "
        myQuery &= " cj_num VARCHAR(5) NOT NULL, "
        myQuery &= " cj_gmgubun VARCHAR(1) NOT NULL, "
        myQuery &= " cj_gmcode VARCHAR(4) NOT NULL, "
        myQuery &= " cj_dup INTEGER NOT NULL, "
        myQuery &= " cj_smcode VARCHAR(8) NOT NULL, "
        myQuery &= " cj_smmyung VARCHAR(255) DEFAULT '', "
        myQuery &= " cj_gubun VARCHAR(1) DEFAULT '', "
        myQuery &= " cj_danwigubun VARCHAR(1) DEFAULT '', "
        myQuery &= " cj_danwi VARCHAR(10) DEFAULT '', "
        myQuery &= " cj_su DOUBLE, "
        myQuery &= " cj_danga DOUBLE, "
        myQuery &= " cj_kumak DOUBLE, "
        myQuery &= " cj_user VARCHAR(10) DEFAULT '', "

        myQuery &= " cj_etc1 VARCHAR(60) DEFAULT '', "
        myQuery &= " cj_etc2 VARCHAR(60) DEFAULT '', "
        myQuery &= " cj_etc3 VARCHAR(60) DEFAULT '', "
        myQuery &= " cj_etc4 VARCHAR(60) DEFAULT '', "
        myQuery &= " cj_etc5 VARCHAR(60) DEFAULT '', "

        ' The six-column key includes cj_dup, an INTEGER, so the same cj_smcode can appear more
        ' than once under one ymd, num, gmgubun and gmcode as long as cj_dup differs, for example
        ' dup 1 and dup 2.
        myQuery &= " PRIMARY KEY ( cj_ymd, cj_num, cj_gmgubun, cj_gmcode, cj_dup, cj_smcode )) "

        If WSREC.DBEtc = "4" Then
            myQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If

        DB_EXECUTE(myCon, myQuery, DbName)
    End Sub

End Class
