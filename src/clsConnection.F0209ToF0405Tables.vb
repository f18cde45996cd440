' Creates six MySQL or MariaDB tables, and for three of them brings an older existing table up to
' the current column layout. Each table has its own private method of the partial clsConnection
' class, which receives an open connection, a database name and a table name. Each method first
' asks TableSchema_SetDataTable for the table's schema. When that returns no rows, the method
' builds a CREATE TABLE statement one column at a time and runs it through DB_EXECUTE.
' F0402Create, F0403Create and F0404Create also handle a table that already exists: they test one
' marker column per group with FieldExist and issue an ALTER TABLE for each group that is missing.
' The shared WSREC.DBEtc setting decides whether Aria engine options are added, and because the
' methods never call one another they can run in any order.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Imports System.Data.OracleClient
Imports cspModCommon.clsModCommon
Imports FarPoint.Win.Spread
Imports cspVarSetup.clsVarSetup


Partial Public Class clsConnection


    ''' <summary>
    ''' Only creates the table, and only when the schema lookup returns no rows. An existing table
    ''' is left untouched, so a column added to this statement later will not reach databases that
    ''' already have the table. Column names are fixed here whatever tbName is passed.
    ''' </summary>
    Private Sub F0209Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim W_Sql As String = ""

        ' The returned DataTable is used only for its row count, and zero rows is taken to mean
        ' the table is absent.
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then

            ' IF NOT EXISTS makes the statement a no-op if the table exists even though the lookup
            ' found nothing. DbName and tbName are joined into the qualified name as plain text,
            ' so both must already be usable as identifiers.
            W_Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            W_Sql = W_Sql & " f0209_schasu VARCHAR(8) NOT NULL, "
            W_Sql = W_Sql & " f0209_jupnum VARCHAR(8) NOT NULL, "
            W_Sql = W_Sql & " f0209_mcnum VARCHAR(5) NOT NULL, "
            W_Sql = W_Sql & " f0209_chilyun VARCHAR(3) NOT NULL, "
            W_Sql = W_Sql & " f0209_cnum VARCHAR(10) NOT NULL, "
            W_Sql = W_Sql & " f0209_milyun VARCHAR(5) NOT NULL, "
            W_Sql = W_Sql & " f0209_gyobu VARCHAR(13) NOT NULL, "
            W_Sql = W_Sql & " f0209_julnum VARCHAR(4) NOT NULL, "
            ' f0209_dup is the last of the nine key columns. Two rows whose eight text key columns
            ' are all equal can therefore coexist only with different dup values, for example 1
            ' and 2.
            W_Sql = W_Sql & " f0209_dup INTEGER NOT NULL, "
            ' The three columns from here on are outside the key and can be left out of an insert.
            ' f0209_sayu then holds an empty string, while f0209_haesu and f0209_bigo hold NULL.
            W_Sql = W_Sql & " f0209_sayu VARCHAR(6) DEFAULT '', "
            W_Sql = W_Sql & " f0209_haesu DOUBLE, "
            W_Sql = W_Sql & " f0209_bigo TEXT, "

            ' The closing "))" ends both the key list and the column list. Every column line above
            ' must end in a comma, and a new column has to go before this line.
            W_Sql = W_Sql & " PRIMARY KEY ( f0209_schasu, f0209_jupnum, f0209_mcnum, f0209_chilyun, f0209_cnum, f0209_milyun, f0209_gyobu, f0209_julnum, f0209_dup )) "

            ' Table options are only valid after the closing parenthesis, which is why they are
            ' added after the key clause. For any other DBEtc value no engine is named, and the
            ' server default applies.
            If WSREC.DBEtc = "4" Then     ' Maria Db
                W_Sql = W_Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            ' The database name is passed to DB_EXECUTE along with the statement, even though the
            ' statement already qualifies the table with it.
            Call DB_EXECUTE(myCon, W_Sql, DbName)

        End If

    End Sub
    ''' <summary>
    ''' Same create-only pattern as F0209Create, with a four-column key. An existing table is never
    ''' altered here.
    ''' </summary>
    Private Sub F0401Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim W_Sql As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then

            W_Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            W_Sql = W_Sql & " f0401_jchasu VARCHAR(8) NOT NULL, "
            W_Sql = W_Sql & " f0401_tymd VARCHAR(8) NOT NULL, "
            W_Sql = W_Sql & " f0401_jupsuno VARCHAR(8) NOT NULL, "
            W_Sql = W_Sql & " f0401_chilyun VARCHAR(3) NOT NULL, "
            ' Every non-key column from here on defaults to an empty string, so an insert that
            ' supplies only the four key values succeeds.
            W_Sql = W_Sql & " f0401_version VARCHAR(3) DEFAULT '', "
            W_Sql = W_Sql & " f0401_seosik VARCHAR(4) DEFAULT '', "
            W_Sql = W_Sql & " f0401_yoyangkiho VARCHAR(8) DEFAULT '', "
            W_Sql = W_Sql & " f0401_jiwoncode VARCHAR(2) DEFAULT '', "
            W_Sql = W_Sql & " f0401_simsachasu VARCHAR(8) DEFAULT '', "
            W_Sql = W_Sql & " f0401_mcnumber VARCHAR(5) DEFAULT '', "
            W_Sql = W_Sql & " f0401_chungdanwi VARCHAR(1) DEFAULT '', "
            W_Sql = W_Sql & " f0401_bojonggubun VARCHAR(1) DEFAULT '', "
            W_Sql = W_Sql & " f0401_chungguno VARCHAR(15) DEFAULT '', "

            ' A row is identified by jchasu, tymd, jupsuno and chilyun together. Two receipts with
            ' the same jupsuno but a different tymd are separate rows.
            W_Sql = W_Sql & " PRIMARY KEY ( f0401_jchasu, f0401_tymd, f0401_jupsuno, f0401_chilyun )) "

            If WSREC.DBEtc = "4" Then     ' Maria Db
                W_Sql = W_Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, W_Sql, DbName)

        End If

    End Sub
    ''' <summary>
    ''' Takes one of two paths. For an existing table it adds any missing column groups with ALTER
    ''' TABLE. Otherwise it creates the table with every column, including the 24 NOT NULL amount
    ''' columns the ALTER path adds, so a new table and an upgraded one end with the same set of
    ''' columns.
    ''' </summary>
    Private Sub F0402Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim W_Sql As String = ""


        Dim TableRow As DataTable
        ' Fetched once and reused by every FieldExist check below. The ALTER statements in this
        ' method do not refresh it, so each check sees the columns the table had on entry.
        TableRow = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' A non-empty schema means the table exists, so it is upgraded rather than created.
        If TableRow.Rows.Count > 0 Then
            ' Only the first column of each group is tested, so each group is treated as
            ' all-or-nothing. A table holding some but not all of a group's columns would make
            ' that group's ALTER try to add columns that already exist.
            If FieldExist(TableRow, "f0402_sachongkumak") = False Then
                W_Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Several ADD clauses in one ALTER TABLE are applied by a single statement. The
                ' last ADD of each group carries no trailing comma.
                W_Sql = W_Sql & " ADD f0402_sachongkumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_jachongkumak DOUBLE NOT NULL "
                Call DB_EXECUTE(myCon, W_Sql, DbName)
            End If

            ' Six columns in this group, three per prefix, where the s and j prefixes repeat the
            ' same minus, add and amount trio.
            If FieldExist(TableRow, "f0402_sbhbonminus") = False Then
                W_Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                W_Sql = W_Sql & " ADD f0402_sbhbonminus DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_sbhbonadd DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_sbhbonkumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_jbhbonminus DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_jbhbonadd DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_jbhbonkumak DOUBLE NOT NULL "
                Call DB_EXECUTE(myCon, W_Sql, DbName)
            End If
            ' The largest group, twelve columns: six with the sp prefix followed by the same six
            ' with the jp prefix.
            If FieldExist(TableRow, "f0402_spbonminus") = False Then
                W_Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                W_Sql = W_Sql & " ADD f0402_spbonminus DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_spbonadd DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_spchongkumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_spbonkumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_spchungkumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_spbchungkumak DOUBLE NOT NULL, "

                W_Sql = W_Sql & " ADD f0402_jpbonminus DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_jpbonadd DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_jpchongkumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_jpbonkumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_jpchungkumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_jpbchungkumak DOUBLE NOT NULL "
                Call DB_EXECUTE(myCon, W_Sql, DbName)

                ' Checked only when the spbonminus group was missing, that is, within the same
                ' upgrade pass. It still uses the schema fetched on entry. CHANGE renames the
                ' column and must restate its full type and nullability, here DOUBLE NOT NULL.
                If FieldExist(TableRow, "f0202_jbhbonkumak") = True Then
                    W_Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                    W_Sql = W_Sql & " CHANGE f0202_jbhbonkumak f0402_jbhbonkumak DOUBLE NOT NULL "
                    Call DB_EXECUTE(myCon, W_Sql, DbName)
                End If
            End If


            ' Four columns, an ss pair and a js pair. As with the groups above, the check relies
            ' on the entry-time schema.
            If FieldExist(TableRow, "f0402_ssbonminus") = False Then
                W_Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                W_Sql = W_Sql & " ADD f0402_ssbonminus DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_ssbonadd DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_jsbonminus DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0402_jsbonadd DOUBLE NOT NULL "
                Call DB_EXECUTE(myCon, W_Sql, DbName)
            End If

        Else
            ' Creation path. Columns up to f0402_idrugmargin carry defaults, while the NOT NULL
            ' block further down mirrors the four ALTER groups column for column.
            W_Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            W_Sql = W_Sql & " f0402_jchasu VARCHAR(8) NOT NULL, "
            W_Sql = W_Sql & " f0402_tymd VARCHAR(8) NOT NULL, "
            W_Sql = W_Sql & " f0402_jupsuno VARCHAR(8) NOT NULL, "
            W_Sql = W_Sql & " f0402_chilyun VARCHAR(3) NOT NULL, "
            W_Sql = W_Sql & " f0402_yeonno VARCHAR(10) NOT NULL, "
            W_Sql = W_Sql & " f0402_simsagubun VARCHAR(3) DEFAULT '', "
            W_Sql = W_Sql & " f0402_damdangbuseo VARCHAR(35) DEFAULT '', "
            W_Sql = W_Sql & " f0402_damdangjo VARCHAR(35) DEFAULT '', "
            W_Sql = W_Sql & " f0402_damdangja VARCHAR(35) DEFAULT '', "
            W_Sql = W_Sql & " f0402_damdangnumber VARCHAR(2) DEFAULT '', "
            W_Sql = W_Sql & " f0402_workname VARCHAR(50) DEFAULT '', "
            W_Sql = W_Sql & " f0402_damdangtel VARCHAR(20) DEFAULT '', "
            ' Amount and count columns in this block default to 0, so an insert may omit any of
            ' them.
            W_Sql = W_Sql & " f0402_swhankumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_saddkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_schongkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_sbonkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_ssangkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_ssangchakumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_schungkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_sbchung DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_ssimsakumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_ssutakkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_sgunsu INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jwhankumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jaddkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jchongkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jbonkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jsangkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jsangchakumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jchungkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jbchung DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jsimsakumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jsutakkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jungsanchaek DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jgunsu INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jungsankumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jungsangunsu INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0402_schajisu DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_sjinhaesu FLOAT DEFAULT 0, "
            W_Sql = W_Sql & " f0402_sjinilsu FLOAT DEFAULT 0, "
            W_Sql = W_Sql & " f0402_sdoccnt FLOAT DEFAULT 0, "
            W_Sql = W_Sql & " f0402_sjinkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_schachung DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jchajisu DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jjinhaesu FLOAT DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jjinilsu FLOAT DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jdoccnt FLOAT DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jjinkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jchachung DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_chachaek DOUBLE DEFAULT 0, "
            ' f0402_chamgo is TEXT with no default and holds NULL when an insert leaves it out.
            W_Sql = W_Sql & " f0402_chamgo TEXT, "
            W_Sql = W_Sql & " f0402_chungguno VARCHAR(15) DEFAULT '', "
            W_Sql = W_Sql & " f0402_workcode VARCHAR(2) DEFAULT '', "

            W_Sql = W_Sql & " f0402_sjiwon DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jjiwon DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_sjangkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jjangkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_sdrugmargin DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_sschong DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jdrugmargin DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_jschong DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0402_idrugmargin DOUBLE DEFAULT 0, "


            ' These 24 columns are NOT NULL with no DEFAULT, so every insert into this table
            ' should give each of them a value. When adding a column to an ALTER group, add it
            ' here too so the two paths stay the same.
            W_Sql = W_Sql & " f0402_sachongkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_jachongkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_sbhbonminus DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_sbhbonadd DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_sbhbonkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_jbhbonminus DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_jbhbonadd DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_jbhbonkumak DOUBLE NOT NULL, "

            W_Sql = W_Sql & " f0402_spbonminus DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_spbonadd DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_spchongkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_spbonkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_spchungkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_spbchungkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_jpbonminus DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_jpbonadd DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_jpchongkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_jpbonkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_jpchungkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_jpbchungkumak DOUBLE NOT NULL, "

            W_Sql = W_Sql & " f0402_ssbonminus DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_ssbonadd DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_jsbonminus DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0402_jsbonadd DOUBLE NOT NULL, "

            ' Five-column key: the four F0401 key columns plus f0402_yeonno. Several yeonno rows
            ' can therefore sit under one jchasu, tymd, jupsuno and chilyun combination.
            W_Sql = W_Sql & " PRIMARY KEY ( f0402_jchasu, f0402_tymd, f0402_jupsuno, f0402_chilyun, f0402_yeonno )) "

            ' Same engine choice as the other methods, decided by the shared WSREC.DBEtc value.
            If WSREC.DBEtc = "4" Then     ' Maria Db
                W_Sql = W_Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, W_Sql, DbName)

        End If

    End Sub
    ''' <summary>
    ''' Works like F0402Create, but with five column groups on the upgrade path. The creation path
    ''' declares all 26 NOT NULL columns those groups add.
    ''' </summary>
    Private Sub F0403Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim W_Sql As String = ""


        Dim TableRow As DataTable

        ' Read once before any ALTER. Every FieldExist check below therefore reflects the table as
        ' it was when the method was entered.
        TableRow = TableSchema_SetDataTable(myCon, DbName, tbName)

        If TableRow.Rows.Count > 0 Then
            ' First of five independent groups. Each is tested by its first column only, and any
            ' number of them may be added in one call.
            If FieldExist(TableRow, "f0403_sjaeryokumak") = False Then
                W_Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                W_Sql = W_Sql & " ADD f0403_sjaeryokumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_jjaeryokumak DOUBLE NOT NULL "
                Call DB_EXECUTE(myCon, W_Sql, DbName)
            End If

            ' Two-column group, one s and one j total amount. It is added even if the jaeryo group
            ' above was already present.
            If FieldExist(TableRow, "f0403_sachongkumak") = False Then
                W_Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                W_Sql = W_Sql & " ADD f0403_sachongkumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_jachongkumak DOUBLE NOT NULL "
                Call DB_EXECUTE(myCon, W_Sql, DbName)
            End If

            ' Six-column group with the same s and j split as the matching F0402 group.
            If FieldExist(TableRow, "f0403_sbhbonminus") = False Then
                W_Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                W_Sql = W_Sql & " ADD f0403_sbhbonminus DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_sbhbonadd DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_sbhbonkumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_jbhbonminus DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_jbhbonadd DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_jbhbonkumak DOUBLE NOT NULL "
                Call DB_EXECUTE(myCon, W_Sql, DbName)
            End If

            ' Twelve-column group. Unlike F0402Create, no column rename follows it.
            If FieldExist(TableRow, "f0403_spbonminus") = False Then
                W_Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                W_Sql = W_Sql & " ADD f0403_spbonminus DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_spbonadd DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_spchongkumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_spbonkumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_spchungkumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_spbchungkumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_jpbonminus DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_jpbonadd DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_jpchongkumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_jpbonkumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_jpchungkumak DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_jpbchungkumak DOUBLE NOT NULL "
                Call DB_EXECUTE(myCon, W_Sql, DbName)
            End If

            ' Last group, four columns. After this check an old table has every NOT NULL column
            ' the creation path declares.
            If FieldExist(TableRow, "f0403_ssbonminus") = False Then
                W_Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                W_Sql = W_Sql & " ADD f0403_ssbonminus DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_ssbonadd DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_jsbonminus DOUBLE NOT NULL, "
                W_Sql = W_Sql & " ADD f0403_jsbonadd DOUBLE NOT NULL "
                Call DB_EXECUTE(myCon, W_Sql, DbName)
            End If
        Else
            ' Creation path. Defaulted columns come first, and the 26 NOT NULL columns matching
            ' the ALTER groups follow from f0403_sjaeryokumak on.
            W_Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            W_Sql = W_Sql & " f0403_jchasu VARCHAR(8) NOT NULL, "
            W_Sql = W_Sql & " f0403_tymd VARCHAR(8) NOT NULL, "
            W_Sql = W_Sql & " f0403_jupsuno VARCHAR(8) NOT NULL, "
            W_Sql = W_Sql & " f0403_chilyun VARCHAR(3) NOT NULL, "
            W_Sql = W_Sql & " f0403_yeonno VARCHAR(10) NOT NULL, "
            ' jilyun and milyun are key columns, so they are NOT NULL with no default and must be
            ' supplied on every insert.
            W_Sql = W_Sql & " f0403_jilyun VARCHAR(6) NOT NULL, "
            W_Sql = W_Sql & " f0403_milyun VARCHAR(5) NOT NULL, "
            W_Sql = W_Sql & " f0403_suname VARCHAR(50) DEFAULT '', "
            W_Sql = W_Sql & " f0403_saupkiho VARCHAR(11) DEFAULT '', "
            W_Sql = W_Sql & " f0403_hyungtae VARCHAR(2) DEFAULT '', "
            W_Sql = W_Sql & " f0403_gubun VARCHAR(1) DEFAULT '', "
            W_Sql = W_Sql & " f0403_jungno VARCHAR(20) DEFAULT '', "
            W_Sql = W_Sql & " f0403_jy VARCHAR(1) DEFAULT '', "
            W_Sql = W_Sql & " f0403_gaesiil VARCHAR(8) DEFAULT '', "
            W_Sql = W_Sql & " f0403_sspecailcode VARCHAR(4) DEFAULT '', "
            W_Sql = W_Sql & " f0403_skcode VARCHAR(10) DEFAULT '', "
            W_Sql = W_Sql & " f0403_jokumak1 DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jokumak2 DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_swhankumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_saddkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_schojin DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_sjaejin DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_schongkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_sbonkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_ssangkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_ssangchakumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_schungkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_schong DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_sbchung DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_ssimsakumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_ssutakkumak DOUBLE DEFAULT 0, "
            ' Count columns in this table are INTEGER with default 0, while amounts are DOUBLE.
            W_Sql = W_Sql & " f0403_schohaesu INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0403_ssimchohaesu INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0403_sjaehaesu INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0403_ssimjaehaesu INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0403_silsu INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0403_skigan INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0403_scherhaesu INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jspecailcode VARCHAR(4) DEFAULT '', "
            W_Sql = W_Sql & " f0403_jwhankumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jaddkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jchojin DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jjaejin DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jchongkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jbonkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jsangkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jsangchakumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jchungkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jchong DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jbchung DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jungsankumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jsutakkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jungsanchaek DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jchohaesu INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jsimchohaesu INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jjaehaesu INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jsimjaehaesu INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jilsu INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jkigan INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jcherhaesu INTEGER DEFAULT 0, "
            ' f0403_bigo is TEXT with no default, so it is NULL when omitted.
            W_Sql = W_Sql & " f0403_bigo TEXT, "
            W_Sql = W_Sql & " f0403_piboname VARCHAR(50) DEFAULT '', "
            W_Sql = W_Sql & " f0403_sdrgcode VARCHAR(6) DEFAULT '', "
            W_Sql = W_Sql & " f0403_jdrgcode VARCHAR(6) DEFAULT '', "
            W_Sql = W_Sql & " f0403_sgongsang VARCHAR(1) DEFAULT '', "
            W_Sql = W_Sql & " f0403_sctkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_sachong DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_sbchong DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jgongsang VARCHAR(1) DEFAULT '', "
            W_Sql = W_Sql & " f0403_jctkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jachong DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jbchong DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_sjiwon DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jjiwon DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_sjangkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jjangkumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_sdrugmargin DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_sschong DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jdrugmargin DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0403_jschong DOUBLE DEFAULT 0, "


            ' Declared NOT NULL without a default, like the columns the ALTER groups add, so
            ' inserts need to supply them. The order here follows the group order of the upgrade
            ' path.
            W_Sql = W_Sql & " f0403_sjaeryokumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_jjaeryokumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_sachongkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_jachongkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_sbhbonminus DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_sbhbonadd DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_sbhbonkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_jbhbonminus DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_jbhbonadd DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_jbhbonkumak DOUBLE NOT NULL, "

            W_Sql = W_Sql & " f0403_spbonminus DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_spbonadd DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_spchongkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_spbonkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_spchungkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_spbchungkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_jpbonminus DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_jpbonadd DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_jpchongkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_jpbonkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_jpchungkumak DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_jpbchungkumak DOUBLE NOT NULL, "

            W_Sql = W_Sql & " f0403_ssbonminus DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_ssbonadd DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_jsbonminus DOUBLE NOT NULL, "
            W_Sql = W_Sql & " f0403_jsbonadd DOUBLE NOT NULL, "


            ' Seven-column key. It starts with the five F0402 key columns and adds jilyun and
            ' milyun. For example, two rows that share every F0402 key value but differ in milyun
            ' are distinct.
            W_Sql = W_Sql & " PRIMARY KEY ( f0403_jchasu, f0403_tymd, f0403_jupsuno, f0403_chilyun, f0403_yeonno, f0403_jilyun, f0403_milyun )) "

            If WSREC.DBEtc = "4" Then     ' Maria Db
                W_Sql = W_Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, W_Sql, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Upgrades an existing table only for f0404_hcode, which became a key column. Otherwise it
    ''' creates the table with hcode already in the key.
    ''' </summary>
    Private Sub F0404Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim W_Sql As String = ""

        Dim TableRow As DataTable

        TableRow = TableSchema_SetDataTable(myCon, DbName, tbName)

        If TableRow.Rows.Count > 0 Then
            ' The upgrade runs only when hcode is missing. A table that already has it is left as
            ' it is, whatever its key.
            If FieldExist(TableRow, "f0404_hcode") = False Then
                W_Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The old key has to be dropped before a key including the new column can be
                ' declared, and all three changes are made by one ALTER statement. Existing rows
                ' must not collide under the new ten-column key once hcode is filled for them.
                W_Sql = W_Sql & " DROP PRIMARY KEY, "
                ' AFTER f0404_milyun places the column between milyun and julno, the same position
                ' it has in the creation statement, so both paths give the same column order.
                W_Sql = W_Sql & " ADD f0404_hcode VARCHAR(2) NOT NULL AFTER f0404_milyun, "
                ' This key list matches the creation path's key exactly. Any change to one should
                ' be made to the other.
                W_Sql = W_Sql & " ADD PRIMARY KEY ( f0404_jchasu, f0404_tymd, f0404_jupsuno, f0404_chilyun, f0404_yeonno, f0404_jilyun, f0404_milyun, f0404_hcode, f0404_julno, f0404_dup ) "
                Call DB_EXECUTE(myCon, W_Sql, DbName)
            End If

        Else

            W_Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            W_Sql = W_Sql & " f0404_jchasu VARCHAR(8) NOT NULL, "
            W_Sql = W_Sql & " f0404_tymd VARCHAR(8) NOT NULL, "
            W_Sql = W_Sql & " f0404_jupsuno VARCHAR(8) NOT NULL, "
            W_Sql = W_Sql & " f0404_chilyun VARCHAR(3) NOT NULL, "
            W_Sql = W_Sql & " f0404_yeonno VARCHAR(10) NOT NULL, "
            W_Sql = W_Sql & " f0404_jilyun VARCHAR(6) NOT NULL, "
            W_Sql = W_Sql & " f0404_milyun VARCHAR(5) NOT NULL, "
            ' hcode sits in the key between milyun and julno and must be supplied on every insert.
            W_Sql = W_Sql & " f0404_hcode VARCHAR(2) NOT NULL, "
            W_Sql = W_Sql & " f0404_julno VARCHAR(4) NOT NULL, "
            ' Like f0209_dup, this integer is the final key column. It separates rows whose other
            ' nine key columns are all equal.
            W_Sql = W_Sql & " f0404_dup INTEGER NOT NULL, "
            W_Sql = W_Sql & " f0404_ssayu VARCHAR(2) DEFAULT '', "
            W_Sql = W_Sql & " f0404_sgasan VARCHAR(1) DEFAULT '', "
            W_Sql = W_Sql & " f0404_sycode VARCHAR(9) DEFAULT '', "
            W_Sql = W_Sql & " f0404_sdanga DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0404_silto FLOAT DEFAULT 0, "
            W_Sql = W_Sql & " f0404_schongto INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0404_sjokumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0404_simsakumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0404_sgungeo VARCHAR(2) DEFAULT '', "
            W_Sql = W_Sql & " f0404_jsayu VARCHAR(2) DEFAULT '', "
            W_Sql = W_Sql & " f0404_jycode VARCHAR(9) DEFAULT '', "
            W_Sql = W_Sql & " f0404_jdanga DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0404_jilto FLOAT DEFAULT 0, "
            W_Sql = W_Sql & " f0404_jchongto INTEGER DEFAULT 0, "
            W_Sql = W_Sql & " f0404_jjokumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0404_jungsankumak DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0404_bigo TEXT, "
            W_Sql = W_Sql & " f0404_shtoyak FLOAT DEFAULT 0, "
            W_Sql = W_Sql & " f0404_jhtoyak FLOAT DEFAULT 0, "

            ' Optional two-character columns that default to an empty string. They are not part of
            ' the key.
            W_Sql = W_Sql & " f0404_ssebusayu VARCHAR(2) DEFAULT '', "
            W_Sql = W_Sql & " f0404_jsebusayu VARCHAR(2) DEFAULT '', "

            W_Sql = W_Sql & " f0404_smdanga DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0404_sdrugmargin DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0404_sjdrugmargin DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0404_jmdanga DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0404_jidrugmargin DOUBLE DEFAULT 0, "
            W_Sql = W_Sql & " f0404_jjdrugmargin DOUBLE DEFAULT 0, "

            ' Ten-column key: the seven F0403 key columns plus hcode, julno and dup. A single
            ' F0403 row can therefore have many rows here, one per hcode, julno and dup
            ' combination.
            W_Sql = W_Sql & " PRIMARY KEY ( f0404_jchasu, f0404_tymd, f0404_jupsuno, f0404_chilyun, f0404_yeonno, f0404_jilyun, f0404_milyun, f0404_hcode, f0404_julno, f0404_dup )) "

            ' The engine clause is added after the closing parenthesis, as in every other method
            ' here.
            If WSREC.DBEtc = "4" Then     ' Maria Db
                W_Sql = W_Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, W_Sql, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Create-only, like F0209Create and F0401Create. An existing table is never altered, so new
    ''' columns reach only databases where the table does not yet exist.
    ''' </summary>
    Private Sub F0405Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim W_Sql As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then

            W_Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            W_Sql = W_Sql & " f0405_jchasu VARCHAR(8) NOT NULL, "
            W_Sql = W_Sql & " f0405_tymd VARCHAR(8) NOT NULL, "
            W_Sql = W_Sql & " f0405_jupsuno VARCHAR(8) NOT NULL, "
            W_Sql = W_Sql & " f0405_chilyun VARCHAR(3) NOT NULL, "
            W_Sql = W_Sql & " f0405_yeonno VARCHAR(10) NOT NULL, "
            W_Sql = W_Sql & " f0405_jilyun VARCHAR(6) NOT NULL, "
            W_Sql = W_Sql & " f0405_milyun VARCHAR(5) NOT NULL, "
            ' julno is the last key column and there is no dup column. Two rows with the same
            ' eight key values cannot coexist, unlike in F0404.
            W_Sql = W_Sql & " f0405_julno VARCHAR(4) NOT NULL, "
            W_Sql = W_Sql & " f0405_sutakkiho VARCHAR(8) DEFAULT '', "
            W_Sql = W_Sql & " f0405_sutakkumak DOUBLE DEFAULT 0, "
            ' Non-key columns default to an empty string or 0, except f0405_bigo, which is NULL
            ' when omitted.
            W_Sql = W_Sql & " f0405_jcode VARCHAR(2) DEFAULT '', "
            W_Sql = W_Sql & " f0405_bigo TEXT, "
            ' Eight-column key: the seven F0403 key columns plus julno.
            W_Sql = W_Sql & " PRIMARY KEY ( f0405_jchasu, f0405_tymd, f0405_jupsuno, f0405_chilyun, f0405_yeonno, f0405_jilyun, f0405_milyun, f0405_julno )) "

            If WSREC.DBEtc = "4" Then     ' Maria Db
                W_Sql = W_Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            ' Runs the statement through the same DB_EXECUTE call every method here uses.
            Call DB_EXECUTE(myCon, W_Sql, DbName)
        End If
    End Sub



End Class
