' Creates or upgrades one MySQL/MariaDB table per method for the F0612, F0701 to F0705 and F0801
' to F0804 record layouts, each given a connection, a database name and a table name. Every method
' first calls TableSchema_SetDataTable and treats a result with no rows as a missing table. A
' missing table gets a full CREATE TABLE statement, built by string concatenation and run through
' DB_EXECUTE. Where a method has an upgrade branch, an existing table is checked column by column
' with FieldExist and altered in place. Other methods leave an existing table as it is. When
' WSREC.DBEtc is "4", Aria table options are appended to every CREATE.
Option Strict Off
Option Explicit On
Imports MySql.Data.MySqlClient
Partial Public Class clsConnection

#Region "테이블생성"
    ''' <summary>
    ''' Create-only method: if the table already exists it is left exactly as found, so any column
    ''' later added to this statement will not reach databases that already have the table.
    ''' </summary>
    Private Sub F0612Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Ssql As String = ""
        ' The schema rows returned here are the only existence test; an empty DataTable is read as
        ' "table absent" and nothing else about the rows is examined in this method.
        Dim DT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If DT.Rows.Count = 0 Then
            ' Database and table names are concatenated into the SQL unquoted, so they must be
            ' identifiers the server accepts without backquotes. IF NOT EXISTS also makes the
            ' statement a no-op if the table appeared between the schema check and this call.
            Ssql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Ssql = Ssql & " f0612_schasu VARCHAR(8) NOT NULL, "
            Ssql = Ssql & " f0612_jupnum VARCHAR(8) NOT NULL, "
            Ssql = Ssql & " f0612_mcnum VARCHAR(5) NOT NULL, "
            Ssql = Ssql & " f0612_saupkiho VARCHAR(11) NOT NULL, "
            Ssql = Ssql & " f0612_gunsu DOUBLE, "
            Ssql = Ssql & " f0612_chongkumak DOUBLE, "
            Ssql = Ssql & " f0612_bonkumak DOUBLE, "
            Ssql = Ssql & " f0612_jangkumak DOUBLE, "
            Ssql = Ssql & " f0612_bohokumak DOUBLE, "
            Ssql = Ssql & " f0612_bonhwankumak DOUBLE, "
            Ssql = Ssql & " f0612_sutakkumak DOUBLE, "
            Ssql = Ssql & " f0612_simsakumak DOUBLE, "
            Ssql = Ssql & " f0612_pmkumak DOUBLE, "
            Ssql = Ssql & " f0612_bgunsu DOUBLE, "
            Ssql = Ssql & " f0612_bchongkumak DOUBLE, "
            Ssql = Ssql & " f0612_bigo VARCHAR(35) DEFAULT '', "

            ' Every column line above ends in ", " so this clause can close the list; the first
            ' ")" ends the key and the second ends the column list. Adding a column means keeping
            ' the trailing comma on it.
            Ssql = Ssql & " PRIMARY KEY ( f0612_schasu, f0612_jupnum, f0612_mcnum, f0612_saupkiho )) " '19.03.20 테이블포멧 변경

            ' The engine clause must follow the closing parenthesis of the column list, which is
            ' why it is appended only after the PRIMARY KEY line. When DBEtc is anything but "4",
            ' no ENGINE is given and the server's default engine applies.
            If WSREC.DBEtc = "4" Then
                Ssql = Ssql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            ' DbName is passed separately as well as being embedded in the SQL; the table is
            ' always qualified as DbName.tbName, so it does not depend on the connection's current
            ' database.
            Call DB_EXECUTE(myCon, Ssql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Same create-only pattern as F0612Create: an existing table is never altered here.
    ''' </summary>
    Private Sub F0701Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Ssql As String = ""
        Dim DT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If DT.Rows.Count = 0 Then
            Ssql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Ssql = Ssql & " f0701_jchasu VARCHAR(8) NOT NULL, "
            Ssql = Ssql & " f0701_tymd VARCHAR(8) NOT NULL, "
            Ssql = Ssql & " f0701_jupsuno VARCHAR(8) NOT NULL, "
            Ssql = Ssql & " f0701_chilyun VARCHAR(3) NOT NULL, "
            Ssql = Ssql & " f0701_version VARCHAR(3) DEFAULT '', "
            Ssql = Ssql & " f0701_seosik VARCHAR(4) DEFAULT '', "
            Ssql = Ssql & " f0701_yoyangkiho VARCHAR(8) DEFAULT '', "
            Ssql = Ssql & " f0701_jiwoncode VARCHAR(2) DEFAULT '', "
            Ssql = Ssql & " f0701_simsachasu VARCHAR(8) DEFAULT '', "
            Ssql = Ssql & " f0701_mcnumber VARCHAR(5) DEFAULT '', "
            Ssql = Ssql & " f0701_jupsuyear VARCHAR(4) DEFAULT '', "
            Ssql = Ssql & " f0701_chungdanwi VARCHAR(1) DEFAULT '', "
            Ssql = Ssql & " f0701_bogubun VARCHAR(1) DEFAULT '', "
            Ssql = Ssql & " f0701_chungguno VARCHAR(15) DEFAULT '', "
            ' Four-column composite key; a second row with the same jchasu, tymd, jupsuno and
            ' chilyun values is rejected by the server rather than stored.
            Ssql = Ssql & " PRIMARY KEY ( f0701_jchasu, f0701_tymd, f0701_jupsuno, f0701_chilyun )) " '19.03.20 테이블포멧 변경

            If WSREC.DBEtc = "4" Then
                Ssql = Ssql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, Ssql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Two-path method: an existing table is brought up to date by adding columns that are missing,
    ''' and a missing table is created with all of those columns already present. Both paths
    ''' therefore end with the same column set.
    ''' </summary>
    Private Sub F0702Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Ssql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' Upgrade path. Each ALTER is guarded by its own FieldExist test, so calling this method
        ' repeatedly on an up-to-date table issues no SQL at all.
        If dt.Rows.Count <> 0 Then
            '예외처리
            '1. f0702_sbhbonminus 추가
            If Not FieldExist(dt, "f0702_sbhbonminus") Then
                Ssql = " ALTER TABLE " & DbName & "." & tbName & " "
                Ssql = Ssql & vbLf & " ADD f0702_sbhbonminus DOUBLE NOT NULL, "
                Ssql = Ssql & vbLf & " ADD f0702_jbhbonminus DOUBLE NOT NULL "

                Call DB_EXECUTE(myCon, Ssql, DbName)
            End If

            '2. f0702_swhankumak, f0702_jwhankumak 23.02.14 추가
            If Not FieldExist(dt, "f0702_swhankumak2") Then
                Ssql = " ALTER TABLE " & DbName & "." & tbName & " "
                Ssql = Ssql & vbLf & " ADD f0702_swhankumak2 DOUBLE DEFAULT 0, " '환자실제가압금액 23.02.14 추가
                Ssql = Ssql & vbLf & " ADD f0702_jwhankumak2 DOUBLE DEFAULT 0 " '조산실제가압금액 23.02.14 추가

                Call DB_EXECUTE(myCon, Ssql, DbName)
            End If
            ' Leaves before the CREATE below; the CREATE would be a no-op on an existing table
            ' anyway because of IF NOT EXISTS.
            Exit Sub
        End If

        '신규생성
        Ssql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        ' The vbLf separators are only whitespace inside the statement and do not change what the
        ' server executes.
        Ssql = Ssql & vbLf & " f0702_jchasu VARCHAR(8) NOT NULL, "
        Ssql = Ssql & vbLf & " f0702_tymd VARCHAR(8) NOT NULL, "
        Ssql = Ssql & vbLf & " f0702_jupsuno VARCHAR(8) NOT NULL, "
        Ssql = Ssql & vbLf & " f0702_chilyun VARCHAR(3) NOT NULL, "
        Ssql = Ssql & vbLf & " f0702_yeonno VARCHAR(10) NOT NULL, "
        Ssql = Ssql & vbLf & " f0702_simsagubun VARCHAR(3) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0702_damdangbuseo VARCHAR(35) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0702_damdangjo VARCHAR(35) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0702_damdangja VARCHAR(35) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0702_damdangnumber VARCHAR(2) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0702_workname VARCHAR(50) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0702_damdangtel VARCHAR(20) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0702_swhankumak DOUBLE DEFAULT 0, " '환자실가압금액
        Ssql = Ssql & vbLf & " f0702_sjojungkumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0702_saddkumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0702_schungkumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0702_sbchung DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0702_ssimsakumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0702_sgunsu INTEGER DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0702_jwhankumak DOUBLE DEFAULT 0, " '조산실가압금액
        Ssql = Ssql & vbLf & " f0702_jjojungkumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0702_jaddkumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0702_jchungkumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0702_jbchung DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0702_jsimsakumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0702_jungsanchaek DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0702_jgunsu INTEGER DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0702_chamgo TEXT, "
        Ssql = Ssql & vbLf & " f0702_chungguno VARCHAR(15) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0702_workcode VARCHAR(2) DEFAULT '', "
        ' Unlike the neighbouring amount columns, this pair is NOT NULL with no DEFAULT, matching
        ' the definition used by the upgrade ALTER above.
        Ssql = Ssql & vbLf & " f0702_sbhbonminus DOUBLE NOT NULL, "
        Ssql = Ssql & vbLf & " f0702_jbhbonminus DOUBLE NOT NULL, "
        Ssql = Ssql & vbLf & " f0702_swhankumak2 DOUBLE DEFAULT 0, " '환자실제가압금액 23.02.14 추가
        Ssql = Ssql & vbLf & " f0702_jwhankumak2 DOUBLE DEFAULT 0, " '조산실제가압금액 23.02.14 추가

        ' Five-column key: the four header key columns plus f0702_yeonno, so several f0702 rows
        ' can share one header key if their yeonno differs.
        Ssql = Ssql & vbLf & " PRIMARY KEY ( f0702_jchasu, f0702_tymd, f0702_jupsuno, f0702_chilyun, f0702_yeonno )) " '19.03.20 테이블포멧 변경

        If WSREC.DBEtc = "4" Then
            Ssql = Ssql & vbLf & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If

        Call DB_EXECUTE(myCon, Ssql, DbName)
    End Sub

    ''' <summary>
    ''' Same two-path structure as F0702Create, with the same two column pairs added on upgrade and
    ''' the same early exit when the table exists.
    ''' </summary>
    Private Sub F0703Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Ssql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            '예외처리
            '1. f0703_sbhbonminus 추가
            If Not FieldExist(dt, "f0703_sbhbonminus") Then
                Ssql = " ALTER TABLE " & DbName & "." & tbName & " "
                Ssql = Ssql & vbLf & " ADD f0703_sbhbonminus DOUBLE NOT NULL, "
                Ssql = Ssql & vbLf & " ADD f0703_jbhbonminus DOUBLE NOT NULL "

                Call DB_EXECUTE(myCon, Ssql, DbName)
            End If

            '2. f0703_swhankumak, f0703_jwhankumak 23.02.14 추가
            If Not FieldExist(dt, "f0703_swhankumak2") Then
                Ssql = " ALTER TABLE " & DbName & "." & tbName & " "
                Ssql = Ssql & vbLf & " ADD f0703_swhankumak2 DOUBLE DEFAULT 0, " '환자실제가압금액 23.02.14 추가
                Ssql = Ssql & vbLf & " ADD f0703_jwhankumak2 DOUBLE DEFAULT 0 " '조산실제가압금액 23.02.14 추가

                Call DB_EXECUTE(myCon, Ssql, DbName)
            End If
            Exit Sub
        End If

        '신규생성
        Ssql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Ssql = Ssql & vbLf & " f0703_jchasu VARCHAR(8) NOT NULL, "
        Ssql = Ssql & vbLf & " f0703_tymd VARCHAR(8) NOT NULL, "
        Ssql = Ssql & vbLf & " f0703_jupsuno VARCHAR(8) NOT NULL, "
        Ssql = Ssql & vbLf & " f0703_chilyun VARCHAR(3) NOT NULL, "
        Ssql = Ssql & vbLf & " f0703_yeonno VARCHAR(10) NOT NULL, "
        Ssql = Ssql & vbLf & " f0703_jilyun VARCHAR(6) NOT NULL, "
        Ssql = Ssql & vbLf & " f0703_milyun VARCHAR(5) NOT NULL, "
        Ssql = Ssql & vbLf & " f0703_gubun VARCHAR(1) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0703_suname VARCHAR(50) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0703_saupkiho VARCHAR(11) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0703_jungno VARCHAR(20) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0703_jongbl VARCHAR(1) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0703_swhankumak DOUBLE DEFAULT 0, " '환자실가압금액
        Ssql = Ssql & vbLf & " f0703_saddkumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0703_schungkumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0703_sbchung DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0703_ssimsakumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0703_jwhankumak DOUBLE DEFAULT 0, " '조산실가압금액
        Ssql = Ssql & vbLf & " f0703_jaddkumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0703_jchungkumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0703_jbchung DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0703_jungsankumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0703_jungsanchaek DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0703_bigo TEXT, "
        Ssql = Ssql & vbLf & " f0703_piboname VARCHAR(50) DEFAULT '', "
        ' These two default to a single space rather than the empty string used by most text
        ' columns here, so an omitted value reads back as " ".
        Ssql = Ssql & vbLf & " f0703_sgongsang VARCHAR(1) DEFAULT ' ', "
        Ssql = Ssql & vbLf & " f0703_jgongsang VARCHAR(1) DEFAULT ' ', "
        Ssql = Ssql & vbLf & " f0703_sbhbonminus DOUBLE NOT NULL, "
        Ssql = Ssql & vbLf & " f0703_jbhbonminus DOUBLE NOT NULL, "
        Ssql = Ssql & vbLf & " f0703_swhankumak2 DOUBLE DEFAULT 0, " '환자실제가압금액 23.02.14 추가
        Ssql = Ssql & vbLf & " f0703_jwhankumak2 DOUBLE DEFAULT 0, " '조산실제가압금액 23.02.14 추가

        ' Seven-column key, extending the F0702 key with f0703_jilyun and f0703_milyun.
        Ssql = Ssql & vbLf & " PRIMARY KEY ( f0703_jchasu, f0703_tymd, f0703_jupsuno, f0703_chilyun, f0703_yeonno, f0703_jilyun, f0703_milyun )) " '19.03.20 테이블포멧 변경

        If WSREC.DBEtc = "4" Then
            Ssql = Ssql & vbLf & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If

        Call DB_EXECUTE(myCon, Ssql, DbName)
    End Sub

    ''' <summary>
    ''' Two-path method whose only upgrade step is introducing f0704_dup and rebuilding the primary
    ''' key around it.
    ''' </summary>
    Private Sub F0704Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Ssql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            '예외처리
            'f0704_dup 필드 추가
            If Not FieldExist(dt, "f0704_dup") Then
                Ssql = " ALTER TABLE " & DbName & "." & tbName & " "
                Ssql = Ssql & " DROP PRIMARY KEY, "
                Ssql = Ssql & " ADD f0704_dup INTEGER NOT NULL AFTER f0704_julno, "
                ' The rebuilt key lists the same ten columns, in the same order, as the CREATE
                ' path, so upgraded and fresh tables carry an identical key.
                Ssql = Ssql & " ADD PRIMARY KEY ( f0704_jchasu, f0704_tymd, f0704_jupsuno, f0704_chilyun, f0704_yeonno, f0704_jilyun, f0704_milyun, f0704_gyobu, f0704_julno, f0704_dup ) "

                Call DB_EXECUTE(myCon, Ssql, DbName)
            End If
            Exit Sub
        End If

        '신규생성
        Ssql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Ssql = Ssql & " f0704_jchasu VARCHAR(8) NOT NULL, "
        Ssql = Ssql & " f0704_tymd VARCHAR(8) NOT NULL, "
        Ssql = Ssql & " f0704_jupsuno VARCHAR(8) NOT NULL, "
        Ssql = Ssql & " f0704_chilyun VARCHAR(3) NOT NULL, "
        Ssql = Ssql & " f0704_yeonno VARCHAR(10) NOT NULL, "
        Ssql = Ssql & " f0704_jilyun VARCHAR(6) NOT NULL, "
        Ssql = Ssql & " f0704_milyun VARCHAR(5) NOT NULL, "
        Ssql = Ssql & " f0704_gyobu VARCHAR(13) NOT NULL, "
        Ssql = Ssql & " f0704_julno VARCHAR(4) NOT NULL, "
        ' f0704_dup is the last key column. It lets rows that agree on all nine other key columns
        ' be stored separately, as long as their dup values differ.
        Ssql = Ssql & " f0704_dup INTEGER NOT NULL, "
        Ssql = Ssql & " f0704_ssayu VARCHAR(2) DEFAULT '', "
        Ssql = Ssql & " f0704_sycode VARCHAR(9) DEFAULT '', "
        ' These two quantities are FLOAT here, while the matching columns in F0705Create are
        ' DOUBLE.
        Ssql = Ssql & " f0704_shtoyak FLOAT DEFAULT 0, "
        Ssql = Ssql & " f0704_silto FLOAT DEFAULT 0, "
        Ssql = Ssql & " f0704_schongto INTEGER DEFAULT 0, "
        Ssql = Ssql & " f0704_sjokumak DOUBLE DEFAULT 0, " '환자실공단부담금
        Ssql = Ssql & " f0704_simsakumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & " f0704_jsayu VARCHAR(2) DEFAULT '', "
        Ssql = Ssql & " f0704_jycode VARCHAR(9) DEFAULT '', "
        Ssql = Ssql & " f0704_jhtoyak FLOAT DEFAULT 0, "
        Ssql = Ssql & " f0704_jilto FLOAT DEFAULT 0, "
        Ssql = Ssql & " f0704_jchongto INTEGER DEFAULT 0, "
        Ssql = Ssql & " f0704_jjokumak DOUBLE DEFAULT 0, " '조산실공단부담금
        Ssql = Ssql & " f0704_jungsankumak DOUBLE DEFAULT 0, " '가압금액
        Ssql = Ssql & " f0704_phamkiho VARCHAR(8) DEFAULT '', "
        Ssql = Ssql & " f0704_phammyung VARCHAR(50) DEFAULT '', "
        Ssql = Ssql & " f0704_phamjupsuno VARCHAR(7) DEFAULT '', "
        Ssql = Ssql & " f0704_phamjupsuyear VARCHAR(4) DEFAULT '', "
        Ssql = Ssql & " f0704_phammilyun VARCHAR(5) DEFAULT '', "
        Ssql = Ssql & " f0704_bigo TEXT, "
        Ssql = Ssql & " f0704_ssebusayu VARCHAR(2) DEFAULT '', "
        Ssql = Ssql & " f0704_jsebusayu VARCHAR(2) DEFAULT '', "

        ' Ten-column key; it must stay identical to the key rebuilt in the upgrade branch above,
        ' or the two paths will produce differently keyed tables.
        Ssql = Ssql & " PRIMARY KEY ( f0704_jchasu, f0704_tymd, f0704_jupsuno, f0704_chilyun, f0704_yeonno, f0704_jilyun, f0704_milyun, f0704_gyobu, f0704_julno, f0704_dup )) " '19.03.20 테이블포멧 변경

        If WSREC.DBEtc = "4" Then
            Ssql = Ssql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If

        Call DB_EXECUTE(myCon, Ssql, DbName)
    End Sub

    ''' <summary>
    ''' Create-only method. Its table shares the ten-column key layout of F0704, including
    ''' f0705_dup, but has no upgrade branch, so an existing table is never altered.
    ''' </summary>
    Private Sub F0705Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Ssql As String = ""
        Dim DT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If DT.Rows.Count = 0 Then
            Ssql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Ssql = Ssql & " f0705_jchasu VARCHAR(8) NOT NULL, "
            Ssql = Ssql & " f0705_tymd VARCHAR(8) NOT NULL, "
            Ssql = Ssql & " f0705_jupsuno VARCHAR(8) NOT NULL, "
            Ssql = Ssql & " f0705_chilyun VARCHAR(3) NOT NULL, "
            Ssql = Ssql & " f0705_yeonno VARCHAR(10) NOT NULL, "
            Ssql = Ssql & " f0705_jilyun VARCHAR(6) NOT NULL, "
            Ssql = Ssql & " f0705_milyun VARCHAR(5) NOT NULL, "
            Ssql = Ssql & " f0705_gyobu VARCHAR(13) NOT NULL, "
            Ssql = Ssql & " f0705_julno VARCHAR(4) NOT NULL, "
            Ssql = Ssql & " f0705_dup INTEGER NOT NULL, "
            Ssql = Ssql & " f0705_phamkiho VARCHAR(8) DEFAULT '', "
            Ssql = Ssql & " f0705_phammyung VARCHAR(50) DEFAULT '', "
            Ssql = Ssql & " f0705_phamjupsuno VARCHAR(7) DEFAULT '', "
            Ssql = Ssql & " f0705_phamjupsuyear VARCHAR(4) DEFAULT '', "
            Ssql = Ssql & " f0705_phammilyun VARCHAR(5) DEFAULT '', "
            Ssql = Ssql & " f0705_ssayu VARCHAR(6) DEFAULT '', "
            Ssql = Ssql & " f0705_sycode VARCHAR(9) DEFAULT '', "
            ' Declared DOUBLE, where the corresponding F0704 and F0804 columns are FLOAT.
            Ssql = Ssql & " f0705_shtoyak DOUBLE DEFAULT 0, " '19.03.11 데이터저장이 되지 않아 수정
            Ssql = Ssql & " f0705_silto DOUBLE DEFAULT 0, "
            Ssql = Ssql & " f0705_schongto INTEGER DEFAULT 0, "
            Ssql = Ssql & " f0705_skumak DOUBLE DEFAULT 0, "
            Ssql = Ssql & " f0705_jsayu VARCHAR(6) DEFAULT '', "
            Ssql = Ssql & " f0705_jycode VARCHAR(9) DEFAULT '', "
            Ssql = Ssql & " f0705_jhtoyak DOUBLE DEFAULT 0, " '19.03.11 데이터저장이 되지 않아 수정
            Ssql = Ssql & " f0705_jilto DOUBLE DEFAULT 0, "
            Ssql = Ssql & " f0705_jchongto INTEGER DEFAULT 0, "
            Ssql = Ssql & " f0705_jkumak DOUBLE DEFAULT 0, "
            Ssql = Ssql & " f0705_bigo TEXT, "

            Ssql = Ssql & " PRIMARY KEY ( f0705_jchasu, f0705_tymd, f0705_jupsuno, f0705_chilyun, f0705_yeonno, f0705_jilyun, f0705_milyun, f0705_gyobu, f0705_julno, f0705_dup )) " '19.03.20 테이블포멧 변경

            If WSREC.DBEtc = "4" Then
                Ssql = Ssql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, Ssql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Create-only method with the same header columns and four-column key as F0701Create under the
    ''' f0801 prefix.
    ''' </summary>
    Private Sub F0801Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Ssql As String = ""
        Dim DT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If DT.Rows.Count = 0 Then
            Ssql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Ssql = Ssql & " f0801_jchasu VARCHAR(8) NOT NULL, "
            Ssql = Ssql & " f0801_tymd VARCHAR(8) NOT NULL, "
            Ssql = Ssql & " f0801_jupsuno VARCHAR(8) NOT NULL, "
            Ssql = Ssql & " f0801_chilyun VARCHAR(3) NOT NULL, "
            Ssql = Ssql & " f0801_version VARCHAR(3) DEFAULT '', "
            Ssql = Ssql & " f0801_seosik VARCHAR(4) DEFAULT '', "
            Ssql = Ssql & " f0801_yoyangkiho VARCHAR(8) DEFAULT '', "
            Ssql = Ssql & " f0801_jiwoncode VARCHAR(2) DEFAULT '', "
            Ssql = Ssql & " f0801_simsachasu VARCHAR(8) DEFAULT '', "
            Ssql = Ssql & " f0801_mcnumber VARCHAR(5) DEFAULT '', "
            Ssql = Ssql & " f0801_jupsuyear VARCHAR(4) DEFAULT '', "
            Ssql = Ssql & " f0801_chungdanwi VARCHAR(1) DEFAULT '', "
            Ssql = Ssql & " f0801_bogubun VARCHAR(1) DEFAULT '', "
            Ssql = Ssql & " f0801_chungguno VARCHAR(15) DEFAULT '', "
            Ssql = Ssql & " PRIMARY KEY ( f0801_jchasu, f0801_tymd, f0801_jupsuno, f0801_chilyun )) " '19.03.20 테이블포멧 변경


            If WSREC.DBEtc = "4" Then
                Ssql = Ssql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, Ssql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Two-path method like F0702Create, but each upgrade step adds a single column instead of a
    ''' pair.
    ''' </summary>
    Private Sub F0802Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Ssql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            '예외처리
            '1. f0802_bhbonminus 추가
            If Not FieldExist(dt, "f0802_bhbonminus") Then
                Ssql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Example: an existing table missing both columns receives two separate
                ' statements, first "ALTER TABLE db.tb ADD f0802_bhbonminus DOUBLE NOT NULL" and
                ' then the f0802_whankumak2 ALTER, and the method exits without creating anything.
                Ssql = Ssql & vbLf & " ADD f0802_bhbonminus DOUBLE NOT NULL "

                Call DB_EXECUTE(myCon, Ssql, DbName)
            End If

            '2. f0802_whankumak 23.02.14 추가
            If Not FieldExist(dt, "f0802_whankumak2") Then
                Ssql = " ALTER TABLE " & DbName & "." & tbName & " "
                Ssql = Ssql & vbLf & " ADD f0802_whankumak2 DOUBLE DEFAULT 0 " '제가압금액(bh09b연금가압) 23.02.14 추가

                Call DB_EXECUTE(myCon, Ssql, DbName)
            End If
            Exit Sub
        End If

        '신규생성
        Ssql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Ssql = Ssql & vbLf & " f0802_jchasu VARCHAR(8) NOT NULL, "
        Ssql = Ssql & vbLf & " f0802_tymd VARCHAR(8) NOT NULL, "
        Ssql = Ssql & vbLf & " f0802_jupsuno VARCHAR(8) NOT NULL, "
        Ssql = Ssql & vbLf & " f0802_chilyun VARCHAR(3) NOT NULL, "
        Ssql = Ssql & vbLf & " f0802_yeonno VARCHAR(10) NOT NULL, "
        Ssql = Ssql & vbLf & " f0802_damdangbuseo VARCHAR(35) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0802_damdangjo VARCHAR(35) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0802_damdangja VARCHAR(35) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0802_damdangnumber VARCHAR(2) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0802_workname VARCHAR(50) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0802_damdangtel VARCHAR(20) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0802_whankumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0802_alladdkumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0802_addkumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0802_chungkumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0802_bchung DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0802_simsakumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0802_gunsu INTEGER DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0802_chamgo TEXT, "
        Ssql = Ssql & vbLf & " f0802_chungguno VARCHAR(15) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0802_workcode VARCHAR(2) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0802_bhbonminus DOUBLE NOT NULL, "
        Ssql = Ssql & vbLf & " f0802_whankumak2 DOUBLE DEFAULT 0, " '제가압금액(bh09b연금가압) 23.02.14 추가

        ' Five-column key, the same shape as the F0702 key under the f0802 prefix.
        Ssql = Ssql & vbLf & " PRIMARY KEY ( f0802_jchasu, f0802_tymd, f0802_jupsuno, f0802_chilyun, f0802_yeonno )) " '19.03.20 테이블포멧 변경

        If WSREC.DBEtc = "4" Then
            Ssql = Ssql & vbLf & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If

        Call DB_EXECUTE(myCon, Ssql, DbName)
    End Sub

    ''' <summary>
    ''' Two-path method mirroring F0802Create: it adds f0803_bhbonminus and f0803_whankumak2 to an
    ''' existing table when they are missing, or creates the table with both already present.
    ''' </summary>
    Private Sub F0803Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Ssql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            '예외처리
            '1. f0803_bhbonminus 추가
            If Not FieldExist(dt, "f0803_bhbonminus") Then
                Ssql = " ALTER TABLE " & DbName & "." & tbName & " "
                Ssql = Ssql & vbLf & " ADD f0803_bhbonminus DOUBLE NOT NULL "

                Call DB_EXECUTE(myCon, Ssql, DbName)
            End If

            '2. f0803_whankumak 23.02.14 추가
            If Not FieldExist(dt, "f0803_whankumak2") Then
                Ssql = " ALTER TABLE " & DbName & "." & tbName & " "
                Ssql = Ssql & vbLf & " ADD f0803_whankumak2 DOUBLE DEFAULT 0 " '제가압금액(bh09b연금가압) 23.02.14 추가

                Call DB_EXECUTE(myCon, Ssql, DbName)
            End If
            Exit Sub
        End If

        '신규생성
        Ssql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Ssql = Ssql & vbLf & " f0803_jchasu VARCHAR(8) NOT NULL, "
        Ssql = Ssql & vbLf & " f0803_tymd VARCHAR(8) NOT NULL, "
        Ssql = Ssql & vbLf & " f0803_jupsuno VARCHAR(8) NOT NULL, "
        Ssql = Ssql & vbLf & " f0803_chilyun VARCHAR(3) NOT NULL, "
        Ssql = Ssql & vbLf & " f0803_yeonno VARCHAR(10) NOT NULL, "
        Ssql = Ssql & vbLf & " f0803_jilyun VARCHAR(6) NOT NULL, "
        Ssql = Ssql & vbLf & " f0803_milyun VARCHAR(5) NOT NULL, "
        Ssql = Ssql & vbLf & " f0803_suname VARCHAR(50) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0803_saupkiho VARCHAR(11) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0803_jungno VARCHAR(20) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0803_jongbl VARCHAR(1) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0803_whankumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0803_addkumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0803_chungkumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0803_bchung DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0803_simsakumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & vbLf & " f0803_bigo TEXT, "
        Ssql = Ssql & vbLf & " f0803_piboname VARCHAR(50) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0803_gongsang VARCHAR(1) DEFAULT '', "
        Ssql = Ssql & vbLf & " f0803_bhbonminus DOUBLE NOT NULL, "
        Ssql = Ssql & vbLf & " f0803_whankumak2 DOUBLE DEFAULT 0, " '제가압금액(bh09b연금가압) 23.02.14 추가

        ' Seven-column key, the same shape as the F0703 key under the f0803 prefix.
        Ssql = Ssql & vbLf & " PRIMARY KEY ( f0803_jchasu, f0803_tymd, f0803_jupsuno, f0803_chilyun, f0803_yeonno, f0803_jilyun, f0803_milyun )) " '19.03.20 테이블포멧 변경

        If WSREC.DBEtc = "4" Then
            Ssql = Ssql & vbLf & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If

        Call DB_EXECUTE(myCon, Ssql, DbName)
    End Sub

    ''' <summary>
    ''' Two-path method mirroring F0704Create: the only upgrade step adds f0804_dup after
    ''' f0804_julno and rebuilds the ten-column primary key in the same statement.
    ''' </summary>
    Private Sub F0804Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Ssql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            '예외처리
            'f0804_dup 필드 추가
            If Not FieldExist(dt, "f0804_dup") Then

                ' Dropping the key, adding the column and re-adding the key happen in one ALTER,
                ' so the table is never left without a primary key between separate statements.
                Ssql = " ALTER TABLE " & DbName & "." & tbName & " "
                Ssql = Ssql & " DROP PRIMARY KEY, "
                Ssql = Ssql & " ADD f0804_dup INTEGER NOT NULL AFTER f0804_julno, "
                Ssql = Ssql & " ADD PRIMARY KEY ( f0804_jchasu, f0804_tymd, f0804_jupsuno, f0804_chilyun, f0804_yeonno, f0804_jilyun, f0804_milyun, f0804_gyobu, f0804_julno, f0804_dup ) "

                Call DB_EXECUTE(myCon, Ssql, DbName)

            End If
            Exit Sub
        End If

        '신규생성
        Ssql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        Ssql = Ssql & " f0804_jchasu VARCHAR(8) NOT NULL, "
        Ssql = Ssql & " f0804_tymd VARCHAR(8) NOT NULL, "
        Ssql = Ssql & " f0804_jupsuno VARCHAR(8) NOT NULL, "
        Ssql = Ssql & " f0804_chilyun VARCHAR(3) NOT NULL, "
        Ssql = Ssql & " f0804_yeonno VARCHAR(10) NOT NULL, "
        Ssql = Ssql & " f0804_jilyun VARCHAR(6) NOT NULL, "
        Ssql = Ssql & " f0804_milyun VARCHAR(5) NOT NULL, "
        Ssql = Ssql & " f0804_gyobu VARCHAR(13) NOT NULL, "
        Ssql = Ssql & " f0804_julno VARCHAR(4) NOT NULL, "
        ' f0804_dup is NOT NULL and part of the key, so every insert must supply a value that
        ' makes the full ten-column key unique.
        Ssql = Ssql & " f0804_dup INTEGER NOT NULL, " '19.03.06 필수항목 추가 
        Ssql = Ssql & " f0804_sayu VARCHAR(2) DEFAULT '', "
        Ssql = Ssql & " f0804_ycode VARCHAR(9) DEFAULT '', "
        Ssql = Ssql & " f0804_htoyak FLOAT DEFAULT 0, "
        Ssql = Ssql & " f0804_ilto FLOAT DEFAULT 0, "
        Ssql = Ssql & " f0804_chongto INTEGER DEFAULT 0, "
        Ssql = Ssql & " f0804_addkumak DOUBLE DEFAULT 0, "
        Ssql = Ssql & " f0804_phamkiho VARCHAR(8) DEFAULT '', "
        Ssql = Ssql & " f0804_phammyung VARCHAR(50) DEFAULT '', "
        Ssql = Ssql & " f0804_phamjupsuno VARCHAR(7) DEFAULT '', "
        Ssql = Ssql & " f0804_phamjupsuyear VARCHAR(4) DEFAULT '', "
        Ssql = Ssql & " f0804_phammilyun VARCHAR(5) DEFAULT '', "
        Ssql = Ssql & " f0804_bigo TEXT, "
        Ssql = Ssql & " f0804_sebusayu VARCHAR(2) DEFAULT '', "

        ' Must match the key list in the upgrade ALTER above so that fresh and upgraded tables are
        ' keyed the same way.
        Ssql = Ssql & " PRIMARY KEY ( f0804_jchasu, f0804_tymd, f0804_jupsuno, f0804_chilyun, f0804_yeonno, f0804_jilyun, f0804_milyun, f0804_gyobu, f0804_julno, f0804_dup )) " '19.03.20 테이블포멧 변경

        If WSREC.DBEtc = "4" Then
            Ssql = Ssql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If

        ' Runs the CREATE only on the fresh-table path; the upgrade path has already exited before
        ' reaching this call.
        Call DB_EXECUTE(myCon, Ssql, DbName)
    End Sub

#End Region

End Class
