' Makes sure a set of record tables exists in a given MySQL database, with one private routine for
' each table layout. Each routine asks TableSchema_SetDataTable for the table's column schema and
' treats an empty result as a missing table. It then builds a CREATE TABLE IF NOT EXISTS statement
' by concatenation and hands it to DB_EXECUTE with the database name. Three routines also bring an
' existing table up to date: when FieldExist reports a marker column absent, they issue one ALTER
' TABLE. The shared setting WSREC.DBEtc decides, the same way in every routine, whether engine
' options follow the column list.
Imports System.Data.OleDb
Imports System.Data.OracleClient
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

#Region " DataBase Table Create "
    ''' <summary>
    ''' Creates the ed_ table only when the schema lookup returns no rows. An existing table is left
    ''' as it is, even if its columns differ, because this routine has no ALTER branch. The key
    ''' (ed_ymd, ed_examno, ed_dup) lets the same examno appear several times on one ymd as long as
    ''' ed_dup differs: (x, y, 1) and (x, y, 2) are two rows, and a second (x, y, 1) is rejected.
    ''' </summary>
    Private Sub ExamDataCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim TemReader As DataTable

        ' The row count of this schema table is the existence test below: zero rows means no
        ' column information was found for DbName.tbName.
        TemReader = TableSchema_SetDataTable(myCon, DbName, tbName)

        If TemReader.Rows.Count = 0 Then
            ' DbName and tbName are pasted in unquoted, so they must be plain identifiers. With
            ' DbName "clinic" and tbName "examdata" the statement starts " CREATE TABLE IF NOT
            ' EXISTS clinic.examdata ( ". IF NOT EXISTS makes the statement a no-op if the table
            ' already exists by the time it runs.
            query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            query &= " ed_ymd VARCHAR(8) NOT NULL, "
            query &= " ed_examno VARCHAR(8) NOT NULL, "
            query &= " ed_dup INTEGER NOT NULL, "
            query &= " ed_send VARCHAR(1) DEFAULT '', "
            query &= " ed_mcgu VARCHAR(1) DEFAULT '', "
            query &= " ed_code VARCHAR(8) DEFAULT '', "
            query &= " ed_myung VARCHAR(80) DEFAULT '', "
            query &= " ed_ilto DOUBLE DEFAULT 0, "
            query &= " ed_haesu INTEGER DEFAULT 0, "
            query &= " ed_chongto INTEGER DEFAULT 0, "
            query &= " ed_yongbup VARCHAR(100) DEFAULT '', "
            ' TEXT columns get no DEFAULT clause, unlike the VARCHAR columns around them, and are
            ' nullable, so a row inserted without ed_chamgo stores NULL there rather than ''.
            query &= " ed_chamgo TEXT, "
            query &= " ed_gschk VARCHAR(1) DEFAULT '', "
            query &= " ed_sutak VARCHAR(1) DEFAULT '', "
            query &= " ed_gubun VARCHAR(2) DEFAULT '', "
            query &= " ed_sebugubun VARCHAR(2) DEFAULT '', "
            query &= " ed_beginymd VARCHAR(8) DEFAULT '', "
            query &= " ed_endymd VARCHAR(8) DEFAULT '', "
            query &= " ed_username VARCHAR(20) DEFAULT '', "
            query &= " ed_etc1 VARCHAR(80) DEFAULT '', "
            query &= " ed_etc2 VARCHAR(80) DEFAULT '', "
            query &= " ed_etc3 VARCHAR(80) DEFAULT '', "
            query &= " ed_etc4 VARCHAR(80) DEFAULT '', "
            query &= " ed_etc5 VARCHAR(80) DEFAULT '', "
            ' The double closing parenthesis ends both the key list and the column list, so
            ' anything appended after this line is a table option, not a column.
            query &= " PRIMARY KEY ( ed_ymd, ed_examno, ed_dup ))  "

            ' When WSREC.DBEtc equals "4", the table is created with the Aria engine, page row
            ' format and Transactional=0. For any other value no ENGINE clause is added and the
            ' server's default engine applies. The same block ends every create routine in this
            ' region.
            If WSREC.DBEtc = "4" Then
                query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, query, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Handles both a missing table and an existing one that lacks the i010_version group of
    ''' columns. When the table exists and already has i010_version, no statement is executed at
    ''' all.
    ''' </summary>
    Private Sub I010Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim TemReader As DataTable

        TemReader = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' A non-empty schema means the table exists. From here only the i010_version probe decides
        ' whether the upgrade runs, and that one column stands in for all four columns added
        ' together below.
        If TemReader.Rows.Count <> 0 Then
            If FieldExist(TemReader, "i010_version") = False Then
                ' Built as one comma-separated list of ADD and MODIFY clauses, so all six changes
                ' go through a single ALTER TABLE call. The last clause carries no trailing comma.
                query = " ALTER TABLE " & DbName & "." & tbName & " "
                query &= " ADD i010_version VARCHAR(3) NOT NULL, "
                query &= " ADD i010_chunggu VARCHAR(1) NOT NULL, "
                query &= " ADD i010_jupymd VARCHAR(8) NOT NULL, "
                query &= " ADD i010_ym VARCHAR(6) NOT NULL, "
                ' MODIFY restates the whole column definition. i010_jupsuno becomes VARCHAR(15)
                ' NOT NULL and i010_sayu becomes VARCHAR(4) NOT NULL, with no DEFAULT given in
                ' either clause.
                query &= " MODIFY i010_jupsuno VARCHAR(15) NOT NULL, "
                query &= " MODIFY i010_sayu VARCHAR(4) NOT NULL "

                DB_EXECUTE(myCon, query, DbName)
            End If
        Else
            ' Fresh tables already get the four columns that the ALTER branch adds, so on a later
            ' run FieldExist finds i010_version and the upgrade is skipped.
            query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            query &= " i010_gubun VARCHAR(1) NOT NULL, "
            query &= " i010_chungguno VARCHAR(10) NOT NULL, "
            query &= " i010_jupsugubun VARCHAR(1) DEFAULT '', "
            query &= " i010_seosikno VARCHAR(4) DEFAULT '', "
            query &= " i010_yoyangkiho VARCHAR(7) DEFAULT '', "
            query &= " i010_tongjiymd VARCHAR(8) DEFAULT '', "
            query &= " i010_jupsuno VARCHAR(15) DEFAULT '', "
            query &= " i010_gensu INTEGER DEFAULT 0, "
            query &= " i010_chung DOUBLE DEFAULT 0, "
            query &= " i010_sayu VARCHAR(4) DEFAULT '', "
            query &= " i010_chamgo TEXT, "
            query &= " i010_version VARCHAR(3) NOT NULL, "
            query &= " i010_chunggu VARCHAR(1) NOT NULL, "
            query &= " i010_jupymd VARCHAR(8) NOT NULL, "
            query &= " i010_ym VARCHAR(6) NOT NULL, "
            ' The key allows one row per chungguno within each gubun value. A second insert with
            ' the same (i010_gubun, i010_chungguno) pair is rejected.
            query &= " PRIMARY KEY ( i010_gubun, i010_chungguno ))  "

            If WSREC.DBEtc = "4" Then
                query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, query, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Creates the i020 table when it is absent and has no upgrade branch, so column changes here
    ''' reach only newly created tables. Its key is (i020_jupsuno, i020_schasu), and i020_jupsuno is
    ''' VARCHAR(8), the same width as in the i0301 and i0302 tables.
    ''' </summary>
    Private Sub I020Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim TemReader As DataTable

        TemReader = TableSchema_SetDataTable(myCon, DbName, tbName)

        If TemReader.Rows.Count = 0 Then
            query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            query &= " i020_jupsuno VARCHAR(8) NOT NULL, "
            query &= " i020_schasu VARCHAR(1) NOT NULL, "
            query &= " i020_seosikno VARCHAR(4) DEFAULT '', "
            query &= " i020_yoyangkiho VARCHAR(7) DEFAULT '', "
            query &= " i020_fuymd VARCHAR(8) DEFAULT '', "
            query &= " i020_tongjiymd VARCHAR(8) DEFAULT '', "
            query &= " i020_jupsugubun VARCHAR(1) DEFAULT '', "
            query &= " i020_bankno VARCHAR(17) DEFAULT '', "
            query &= " i020_bankcode VARCHAR(11) DEFAULT '', "
            ' The count columns come in three groups (ib, we and unprefixed), each with plain, s,
            ' b and j variants. The DOUBLE amount columns below follow the same three-by-four
            ' pattern with chung and kumak names.
            query &= " i020_ibgunsu INTEGER DEFAULT 0, "
            query &= " i020_ibsgunsu INTEGER DEFAULT 0, "
            query &= " i020_ibbgunsu INTEGER DEFAULT 0, "
            query &= " i020_ibjgunsu INTEGER DEFAULT 0, "
            query &= " i020_wegunsu INTEGER DEFAULT 0, "
            query &= " i020_wesgunsu INTEGER DEFAULT 0, "
            query &= " i020_webgunsu INTEGER DEFAULT 0, "
            query &= " i020_wejgunsu INTEGER DEFAULT 0, "
            query &= " i020_gunsu INTEGER DEFAULT 0, "
            query &= " i020_sgunsu INTEGER DEFAULT 0, "
            query &= " i020_bgunsu INTEGER DEFAULT 0, "
            query &= " i020_jgunsu INTEGER DEFAULT 0, "
            query &= " i020_ibchung DOUBLE DEFAULT 0, "
            query &= " i020_ibskumak DOUBLE DEFAULT 0, "
            query &= " i020_ibbkumak DOUBLE DEFAULT 0, "
            query &= " i020_ibjkumak DOUBLE DEFAULT 0, "
            query &= " i020_wechung DOUBLE DEFAULT 0, "
            query &= " i020_weskumak DOUBLE DEFAULT 0, "
            query &= " i020_webkumak DOUBLE DEFAULT 0, "
            query &= " i020_wejkumak DOUBLE DEFAULT 0, "
            query &= " i020_chung DOUBLE DEFAULT 0, "
            query &= " i020_skumak DOUBLE DEFAULT 0, "
            query &= " i020_bkumak DOUBLE DEFAULT 0, "
            query &= " i020_jkumak DOUBLE DEFAULT 0, "
            query &= " i020_tax DOUBLE DEFAULT 0, "
            query &= " i020_jumintax DOUBLE DEFAULT 0, "
            query &= " i020_sotax DOUBLE DEFAULT 0, "
            query &= " i020_wontax DOUBLE DEFAULT 0, "
            query &= " i020_kwakumak DOUBLE DEFAULT 0, "
            query &= " i020_whankumak DOUBLE DEFAULT 0, "
            query &= " i020_sunkumak DOUBLE DEFAULT 0, "
            query &= " i020_chakumak DOUBLE DEFAULT 0, "
            query &= " i020_chasogae DOUBLE DEFAULT 0, "
            query &= " i020_silkumak DOUBLE DEFAULT 0, "
            ' i020_chamgo is nullable with no default, unlike the DOUBLE and VARCHAR columns
            ' around it, which default to 0 or ''.
            query &= " i020_chamgo TEXT, "
            query &= " i020_chungguno VARCHAR(10) DEFAULT '', "
            query &= " i020_saup VARCHAR(2) DEFAULT '', "
            query &= " i020_weibgu VARCHAR(1) DEFAULT '', "
            query &= " i020_chasu VARCHAR(1) DEFAULT '', "
            query &= " PRIMARY KEY ( i020_jupsuno, i020_schasu ))  "

            If WSREC.DBEtc = "4" Then
                query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, query, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Creates the i0201 table when it is absent. Apart from the two TEXT fields, every column is
    ''' NOT NULL and none has a DEFAULT clause, so the server supplies no declared default for any
    ''' of them. The numbered 1 to 5 gunsu/kumak pairs are fixed columns in one row, not separate
    ''' child rows.
    ''' </summary>
    Private Sub I0201Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim TemReader As DataTable

        TemReader = TableSchema_SetDataTable(myCon, DbName, tbName)

        If TemReader.Rows.Count = 0 Then
            query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            query &= " i0201_version VARCHAR(3) NOT NULL, "
            query &= " i0201_jupsuno VARCHAR(15) NOT NULL, "
            query &= " i0201_schasu VARCHAR(1) NOT NULL, "
            query &= " i0201_seosikno VARCHAR(4) NOT NULL, "
            query &= " i0201_yoyangkiho VARCHAR(7) NOT NULL, "
            query &= " i0201_daepyo VARCHAR(40) NOT NULL, "
            query &= " i0201_sjgubun VARCHAR(1) NOT NULL, "
            query &= " i0201_sendno VARCHAR(20) NOT NULL, "
            query &= " i0201_chungguno VARCHAR(10) NOT NULL, "
            query &= " i0201_jupymd VARCHAR(8) NOT NULL, "
            query &= " i0201_tongjiymd VARCHAR(8) NOT NULL, "
            query &= " i0201_payymd VARCHAR(8) NOT NULL, "
            query &= " i0201_sotax DOUBLE NOT NULL, "
            query &= " i0201_jumintax DOUBLE NOT NULL, "
            query &= " i0201_gongjetax DOUBLE NOT NULL, "
            query &= " i0201_bankno VARCHAR(17) NOT NULL, "
            query &= " i0201_bankcode VARCHAR(11) NOT NULL, "
            ' Each numbered pair pairs an INTEGER count with a DOUBLE amount. The same numbering 1
            ' to 5 reappears as the kumak columns of i0202.
            query &= " i0201_1gunsu INTEGER NOT NULL, "
            query &= " i0201_1kumak DOUBLE NOT NULL, "
            query &= " i0201_2gunsu INTEGER NOT NULL, "
            query &= " i0201_2kumak DOUBLE NOT NULL, "
            query &= " i0201_3gunsu INTEGER NOT NULL, "
            query &= " i0201_3kumak DOUBLE NOT NULL, "
            query &= " i0201_4gunsu INTEGER NOT NULL, "
            query &= " i0201_4kumak DOUBLE NOT NULL, "
            query &= " i0201_5gunsu INTEGER NOT NULL, "
            query &= " i0201_5kumak DOUBLE NOT NULL, "
            query &= " i0201_pkumak DOUBLE NOT NULL, "
            query &= " i0201_skumak DOUBLE NOT NULL, "
            query &= " i0201_gkumak DOUBLE NOT NULL, "
            query &= " i0201_jkumak DOUBLE NOT NULL, "
            query &= " i0201_bigo TEXT, "
            query &= " i0201_chamgo TEXT, "
            query &= " i0201_saup VARCHAR(2) NOT NULL, "
            query &= " i0201_weibgu VARCHAR(1) NOT NULL, "
            query &= " i0201_chasu VARCHAR(1) NOT NULL, "
            ' One row per (i0201_jupsuno, i0201_schasu) pair. Both key columns match the widths
            ' used for jupsuno (15) and schasu (1) in i0202, i0203 and i040.
            query &= " PRIMARY KEY ( i0201_jupsuno, i0201_schasu ))  "

            If WSREC.DBEtc = "4" Then
                query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, query, DbName)

        End If

    End Sub

    ''' <summary>
    ''' The key adds i0202_milyun to the (jupsuno, schasu) pair. Under jupsuno "A" and schasu "1",
    ''' milyun values "00001" and "00002" are two rows, while a repeated "00001" is rejected. Like
    ''' i0201, every non-TEXT column is NOT NULL without a default.
    ''' </summary>
    Private Sub I0202Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim TemReader As DataTable

        TemReader = TableSchema_SetDataTable(myCon, DbName, tbName)

        If TemReader.Rows.Count = 0 Then
            query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            query &= " i0202_jupsuno VARCHAR(15) NOT NULL, "
            query &= " i0202_schasu VARCHAR(1) NOT NULL, "
            query &= " i0202_milyun VARCHAR(5) NOT NULL, "
            query &= " i0202_suname VARCHAR(20) NOT NULL, "
            query &= " i0202_jinryogu VARCHAR(2) NOT NULL, "
            query &= " i0202_sagoymd VARCHAR(8) NOT NULL, "
            ' i0202_gigan is a single VARCHAR(16) rather than two 8-character date columns, so it
            ' is stored as one string.
            query &= " i0202_gigan VARCHAR(16) NOT NULL, "
            query &= " i0202_1kumak DOUBLE NOT NULL, "
            query &= " i0202_2kumak DOUBLE NOT NULL, "
            query &= " i0202_3kumak DOUBLE NOT NULL, "
            query &= " i0202_4kumak DOUBLE NOT NULL, "
            query &= " i0202_5kumak DOUBLE NOT NULL, "
            query &= " i0202_ilsu INTEGER NOT NULL, "
            query &= " i0202_sayu TEXT, "
            query &= " i0202_chamgo TEXT, "
            query &= " PRIMARY KEY ( i0202_jupsuno, i0202_schasu, i0202_milyun ))  "


            If WSREC.DBEtc = "4" Then
                query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, query, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Creates the line-level table when it is absent. The four-part key extends i0202's three
    ''' columns with i0203_lineno, so rows for one milyun are told apart by an INTEGER line number.
    ''' Each row holds paired values side by side: ycode/ycode2, ysmyung/ysmyung2, danga/danga2,
    ''' ilto/ilto2 and chongto/chongto2.
    ''' </summary>
    Private Sub I0203Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim TemReader As DataTable

        TemReader = TableSchema_SetDataTable(myCon, DbName, tbName)

        If TemReader.Rows.Count = 0 Then
            query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            query &= " i0203_jupsuno VARCHAR(15) NOT NULL, "
            query &= " i0203_schasu VARCHAR(1) NOT NULL, "
            query &= " i0203_milyun VARCHAR(5) NOT NULL, "
            query &= " i0203_lineno INTEGER NOT NULL, "
            query &= " i0203_hmcode VARCHAR(4) NOT NULL, "
            query &= " i0203_yakgu VARCHAR(2) NOT NULL, "
            query &= " i0203_ycode VARCHAR(9) NOT NULL, "
            ' ysmyung and ysmyung2 use VARCHAR(255), the widest VARCHAR in these tables, while the
            ' codes beside them are limited to 9 characters.
            query &= " i0203_ysmyung VARCHAR(255) NOT NULL, "
            query &= " i0203_ycode2 VARCHAR(9) NOT NULL, "
            query &= " i0203_ysmyung2 VARCHAR(255) NOT NULL, "
            query &= " i0203_danga DOUBLE NOT NULL, "
            query &= " i0203_danga2 DOUBLE NOT NULL, "
            query &= " i0203_ilto DOUBLE NOT NULL, "
            query &= " i0203_ilto2 DOUBLE NOT NULL, "
            ' chongto and chongto2 are INTEGER while ilto, ilto2 and silto are DOUBLE, so only the
            ' latter keep fractions. MySQL rounds a value such as 2.5 written to chongto to a
            ' whole number.
            query &= " i0203_chongto INTEGER NOT NULL, "
            query &= " i0203_chongto2 INTEGER NOT NULL, "
            query &= " i0203_silto DOUBLE NOT NULL, "
            query &= " i0203_kumak DOUBLE NOT NULL, "
            query &= " i0203_jokumak DOUBLE NOT NULL, "
            query &= " i0203_sayu VARCHAR(4) NOT NULL, "
            query &= " i0203_reason TEXT, "
            query &= " PRIMARY KEY ( i0203_jupsuno, i0203_schasu, i0203_milyun, i0203_lineno ))  "


            If WSREC.DBEtc = "4" Then
                query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, query, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Creates the i0301 table when it is absent. Its key uses i0301_simsachasu where the i020x
    ''' tables use schasu. Counts and amounts come as a total (gensu, chung) plus simsa, not, boryu
    ''' and dis breakdowns, with i0301_okchung as one more amount that has no matching count.
    ''' </summary>
    Private Sub I0301Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim TemReader As DataTable

        TemReader = TableSchema_SetDataTable(myCon, DbName, tbName)

        If TemReader.Rows.Count = 0 Then
            query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            query &= " i0301_jupsuno VARCHAR(8) NOT NULL, "
            query &= " i0301_simsachasu VARCHAR(1) NOT NULL, "
            query &= " i0301_seosikno VARCHAR(4) DEFAULT '', "
            query &= " i0301_yoyangkiho VARCHAR(7) DEFAULT '', "
            query &= " i0301_gubun VARCHAR(1) DEFAULT '', "
            query &= " i0301_tongjiymd VARCHAR(8) DEFAULT '', "
            query &= " i0301_gensu INTEGER DEFAULT 0, "
            query &= " i0301_simsagensu INTEGER DEFAULT 0, "
            query &= " i0301_notgensu INTEGER DEFAULT 0, "
            query &= " i0301_boryugensu INTEGER DEFAULT 0, "
            query &= " i0301_disgensu INTEGER DEFAULT 0, "
            query &= " i0301_chung DOUBLE DEFAULT 0, "
            query &= " i0301_simsachung DOUBLE DEFAULT 0, "
            query &= " i0301_notchung DOUBLE DEFAULT 0, "
            query &= " i0301_boryuchung DOUBLE DEFAULT 0, "
            query &= " i0301_dischung DOUBLE DEFAULT 0, "
            query &= " i0301_okchung DOUBLE DEFAULT 0, "
            query &= " i0301_chamgo TEXT, "
            query &= " i0301_chungguno VARCHAR(10) DEFAULT '', "
            query &= " i0301_saup VARCHAR(2) DEFAULT '', "
            query &= " i0301_weibgu VARCHAR(1) DEFAULT '', "
            query &= " i0301_chasu VARCHAR(1) DEFAULT '', "
            query &= " PRIMARY KEY ( i0301_jupsuno, i0301_simsachasu ))  "


            If WSREC.DBEtc = "4" Then
                query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, query, DbName)

        End If

    End Sub

    ''' <summary>
    ''' The key adds i0302_milyun to i0301's (jupsuno, simsachasu) pair, with the same widths 8 and
    ''' 1. Under one pair there is at most one row per milyun, and each row carries chung, okchung
    ''' and dischung amounts defaulting to 0.
    ''' </summary>
    Private Sub I0302Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim TemReader As DataTable

        TemReader = TableSchema_SetDataTable(myCon, DbName, tbName)

        If TemReader.Rows.Count = 0 Then
            query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            query &= " i0302_jupsuno VARCHAR(8) NOT NULL, "
            query &= " i0302_simsachasu VARCHAR(1) NOT NULL, "
            query &= " i0302_milyun VARCHAR(5) NOT NULL, "
            ' i0302_suname is VARCHAR(50), wider than the VARCHAR(20) i0202_suname, and defaults
            ' to '' instead of being NOT NULL.
            query &= " i0302_suname VARCHAR(50) DEFAULT '', "
            query &= " i0302_chung DOUBLE DEFAULT 0, "
            query &= " i0302_okchung DOUBLE DEFAULT 0, "
            query &= " i0302_dischung DOUBLE DEFAULT 0, "
            query &= " PRIMARY KEY ( i0302_jupsuno, i0302_simsachasu, i0302_milyun ))  "


            If WSREC.DBEtc = "4" Then
                query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, query, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Extends i0302's key with i0303_lineno, giving several numbered rows per milyun. Each row
    ''' carries a 2-character sayu, which is narrower than the 4-character sayu columns of i010 and
    ''' i0203.
    ''' </summary>
    Private Sub I0303Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim TemReader As DataTable

        TemReader = TableSchema_SetDataTable(myCon, DbName, tbName)

        If TemReader.Rows.Count = 0 Then
            query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            query &= " i0303_jupsuno VARCHAR(8) NOT NULL, "
            query &= " i0303_simsachasu VARCHAR(1) NOT NULL, "
            query &= " i0303_milyun VARCHAR(5) NOT NULL, "
            query &= " i0303_lineno INTEGER NOT NULL, "
            query &= " i0303_sayu VARCHAR(2) DEFAULT '', "
            query &= " i0303_chamgo TEXT, "
            query &= " i0303_diskumak DOUBLE DEFAULT 0, "
            query &= " i0303_disilto DOUBLE DEFAULT 0, "
            query &= " PRIMARY KEY ( i0303_jupsuno, i0303_simsachasu, i0303_milyun, i0303_lineno ))  "
            ' Appended directly after the closing parentheses, with no blank line in between, but
            ' the result is the same: the options land after the column list as in the other
            ' routines.
            If WSREC.DBEtc = "4" Then
                query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, query, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Creates the i040 table when it is absent. Its first twelve columns, from version through
    ''' payymd, have the same names (apart from the prefix) and the same widths as i0201's. Unlike
    ''' i0201, the trailing saup, weibgu and chasu columns default to '' instead of being NOT NULL.
    ''' </summary>
    Private Sub I040Create(ByVal myCon As MySqlConnection, DbName As String, tbName As String)
        Dim query As String = ""
        Dim TemReader As DataTable

        TemReader = TableSchema_SetDataTable(myCon, DbName, tbName)

        If TemReader.Rows.Count = 0 Then
            query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            query &= " i040_version VARCHAR(3) NOT NULL, "
            query &= " i040_jupsuno VARCHAR(15) NOT NULL, "
            query &= " i040_schasu VARCHAR(1) NOT NULL, "
            query &= " i040_seosikno VARCHAR(4) NOT NULL, "
            query &= " i040_yoyangkiho VARCHAR(7) NOT NULL, "
            query &= " i040_daepyo VARCHAR(40) NOT NULL, "
            query &= " i040_sjgubun VARCHAR(1) NOT NULL, "
            query &= " i040_sendno VARCHAR(20) NOT NULL, "
            query &= " i040_chungguno VARCHAR(10) NOT NULL, "
            query &= " i040_jupymd VARCHAR(8) NOT NULL, "
            query &= " i040_tongjiymd VARCHAR(8) NOT NULL, "
            query &= " i040_payymd VARCHAR(8) NOT NULL, "
            query &= " i040_bankno VARCHAR(17) NOT NULL, "
            query &= " i040_bankcode VARCHAR(11) NOT NULL, "
            ' The amount columns, including the rate-like i040_gyul, are DOUBLE NOT NULL without
            ' defaults, so they get no declared default value on insert.
            query &= " i040_chung DOUBLE NOT NULL, "
            query &= " i040_gkumak1 DOUBLE NOT NULL, "
            query &= " i040_gkumak2 DOUBLE NOT NULL, "
            query &= " i040_gyul DOUBLE NOT NULL, "
            query &= " i040_gkumak3 DOUBLE NOT NULL, "
            query &= " i040_sotax DOUBLE NOT NULL, "
            query &= " i040_jumintax DOUBLE NOT NULL, "
            query &= " i040_gongjetax DOUBLE NOT NULL, "
            query &= " i040_sayu TEXT, "
            query &= " i040_chamgo TEXT, "
            query &= " i040_saup VARCHAR(2) DEFAULT '', "
            query &= " i040_weibgu VARCHAR(1) DEFAULT '', "
            query &= " i040_chasu VARCHAR(1) DEFAULT '', "
            ' One row per (i040_jupsuno, i040_schasu) pair. The key line ends with a single space
            ' before the optional engine clause, which is enough to separate the two.
            query &= " PRIMARY KEY ( i040_jupsuno, i040_schasu )) "

            If WSREC.DBEtc = "4" Then
                query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, query, DbName)
        End If

    End Sub
    ''' <summary>
    ''' Creates the adl table when it is absent, or updates an existing one that lacks adl_enctype.
    ''' The update adds adl_enctype with DEFAULT 'Y', so every row already in the table reads 'Y'
    ''' afterwards. It also redefines adl_jumin as VARCHAR(48) NOT NULL.
    ''' </summary>
    Private Sub ADLListCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String)

        Dim query As String = ""
        Dim TemReader As DataTable

        TemReader = TableSchema_SetDataTable(myCon, DbName, tbName)

        If TemReader.Rows.Count <> 0 Then
            If FieldExist(TemReader, "adl_enctype") = False Then
                ' This ALTER names the table without the DbName prefix used in the CREATE branch.
                ' MySQL resolves the bare name against whichever database is current on myCon when
                ' DB_EXECUTE runs it.
                query = " ALTER TABLE " & tbName & " "
                query &= " ADD adl_enctype VARCHAR(1) DEFAULT 'Y', "
                query &= " MODIFY adl_jumin VARCHAR(48) NOT NULL "

                DB_EXECUTE(myCon, query, DbName)
            End If

        Else
            query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            query &= " adl_ymd VARCHAR(8) NOT NULL, "
            query &= " adl_chart VARCHAR(8) NOT NULL, "
            query &= " adl_yuhyung VARCHAR(2) NOT NULL, "
            query &= " adl_ibymd VARCHAR(8) NOT NULL, "
            query &= " adl_startymd VARCHAR(8) NOT NULL, "
            query &= " adl_suname VARCHAR(50) DEFAULT '', "
            query &= " adl_sex VARCHAR(1) DEFAULT '', "
            query &= " adl_nai VARCHAR(3) DEFAULT '', "
            ' adl_jumin is VARCHAR(48) in both branches, so an updated table and a freshly created
            ' one end with the same width for this column.
            query &= " adl_jumin VARCHAR(48) DEFAULT '', "
            query &= " adl_byungsil VARCHAR(15) DEFAULT '', "
            query &= " adl_totaladl INTEGER DEFAULT 0, "
            query &= " adl_adla1 INTEGER DEFAULT 0, "
            query &= " adl_adla2 INTEGER DEFAULT 0, "
            query &= " adl_adla3 INTEGER DEFAULT 0, "
            query &= " adl_adla4 INTEGER DEFAULT 0, "
            query &= " adl_adls1 INTEGER DEFAULT 0, "
            query &= " adl_adls2 INTEGER DEFAULT 0, "
            query &= " adl_adls3 INTEGER DEFAULT 0, "
            query &= " adl_adls4 INTEGER DEFAULT 0, "
            query &= " adl_adltube INTEGER DEFAULT 0, "
            query &= " adl_adliv INTEGER DEFAULT 0, "
            query &= " adl_tester VARCHAR(20) DEFAULT '', "
            query &= " adl_etc1 VARCHAR(255) DEFAULT '', "
            query &= " adl_etc2 VARCHAR(255) DEFAULT '', "
            query &= " adl_etc3 VARCHAR(255) DEFAULT '', "
            query &= " adl_etc4 VARCHAR(255) DEFAULT '', "
            query &= " adl_etc5 VARCHAR(255) DEFAULT '', "
            ' Included in the CREATE so that fresh tables already pass the adl_enctype probe, and
            ' later runs skip the ALTER branch.
            query &= " adl_enctype VARCHAR(1) DEFAULT 'Y', "
            ' A five-part key: the same chart on the same ymd forms separate rows for each
            ' distinct yuhyung, ibymd or startymd. Only an exact repeat of all five values is
            ' rejected.
            query &= " PRIMARY KEY ( adl_ymd, adl_chart, adl_yuhyung, adl_ibymd, adl_startymd ))  "

            If WSREC.DBEtc = "4" Then
                query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, query, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Follows the same pattern as ADLListCreate, using qua_ columns: the same five-part key shape
    ''' and the same enctype/jumin update path. The data columns are numbered qN and qNinM INTEGER
    ''' columns defaulting to 0, plus one free-text column, qua_q42in6text.
    ''' </summary>
    Private Sub QUAListCreate(ByVal myCon As MySqlConnection, DbName As String, tbName As String)

        Dim query As String = ""
        Dim TemReader As DataTable

        TemReader = TableSchema_SetDataTable(myCon, DbName, tbName)

        If TemReader.Rows.Count <> 0 Then
            If FieldExist(TemReader, "qua_enctype") = False Then
                ' As in ADLListCreate, the table name is not prefixed with DbName here. The ADD
                ' gives existing rows qua_enctype 'Y', and the MODIFY sets qua_jumin to
                ' VARCHAR(48) NOT NULL.
                query = " ALTER TABLE " & tbName & " "
                query &= " ADD qua_enctype VARCHAR(1) DEFAULT 'Y', "
                query &= " MODIFY qua_jumin VARCHAR(48) NOT NULL "

                DB_EXECUTE(myCon, query, DbName)
            End If

        Else
            query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            query &= " qua_ymd VARCHAR(8) NOT NULL, "
            query &= " qua_chart VARCHAR(8) NOT NULL, "
            query &= " qua_yuhyung VARCHAR(2) NOT NULL, "
            query &= " qua_ibymd VARCHAR(8) NOT NULL, "
            query &= " qua_startymd VARCHAR(8) NOT NULL, "
            query &= " qua_suname VARCHAR(50) DEFAULT '', "
            query &= " qua_sex VARCHAR(1) DEFAULT '', "
            query &= " qua_nai VARCHAR(3) DEFAULT '', "
            query &= " qua_jumin VARCHAR(48) DEFAULT '', "
            query &= " qua_byungsil VARCHAR(15) DEFAULT '', "
            query &= " qua_q1in1 INTEGER DEFAULT 0, "
            query &= " qua_q1in2 INTEGER DEFAULT 0, "
            query &= " qua_q2in1 INTEGER DEFAULT 0, "
            query &= " qua_q2in2 INTEGER DEFAULT 0, "
            query &= " qua_q2in3 INTEGER DEFAULT 0, "
            query &= " qua_q2in4 INTEGER DEFAULT 0, "
            query &= " qua_q3 INTEGER DEFAULT 0, "
            query &= " qua_q31in1 INTEGER DEFAULT 0, "
            query &= " qua_q31in2 INTEGER DEFAULT 0, "
            query &= " qua_q4 INTEGER DEFAULT 0, "
            query &= " qua_q41 INTEGER DEFAULT 0, "
            query &= " qua_q42in1 INTEGER DEFAULT 0, "
            query &= " qua_q42in2 INTEGER DEFAULT 0, "
            query &= " qua_q42in3 INTEGER DEFAULT 0, "
            query &= " qua_q42in4 INTEGER DEFAULT 0, "
            query &= " qua_q42in5 INTEGER DEFAULT 0, "
            query &= " qua_q42in6 INTEGER DEFAULT 0, "
            ' The only VARCHAR among the numbered columns. It sits beside the INTEGER qua_q42in6,
            ' and both default to an empty value ('' or 0) when an insert omits them.
            query &= " qua_q42in6text VARCHAR(255) DEFAULT '', "
            query &= " qua_q5 INTEGER DEFAULT 0, "
            query &= " qua_q6 INTEGER DEFAULT 0, "
            query &= " qua_q7 INTEGER DEFAULT 0, "
            query &= " qua_q8 INTEGER DEFAULT 0, "
            query &= " qua_q9 INTEGER DEFAULT 0, "
            query &= " qua_q10in1 INTEGER DEFAULT 0, "
            query &= " qua_q10in2 INTEGER DEFAULT 0, "
            query &= " qua_q10in3 INTEGER DEFAULT 0, "
            query &= " qua_q10in4 INTEGER DEFAULT 0, "
            query &= " qua_q10in5 INTEGER DEFAULT 0, "
            query &= " qua_q10in6 INTEGER DEFAULT 0, "
            query &= " qua_q10in7 INTEGER DEFAULT 0, "
            query &= " qua_q10in8 INTEGER DEFAULT 0, "
            query &= " qua_doctor INTEGER DEFAULT 0, "
            query &= " qua_tester VARCHAR(20) DEFAULT '', "
            query &= " qua_etc1 VARCHAR(255) DEFAULT '', "
            query &= " qua_etc2 VARCHAR(255) DEFAULT '', "
            query &= " qua_etc3 VARCHAR(255) DEFAULT '', "
            query &= " qua_etc4 VARCHAR(255) DEFAULT '', "
            query &= " qua_etc5 VARCHAR(255) DEFAULT '', "
            ' Present in the CREATE so that FieldExist finds qua_enctype on later runs and the
            ' ALTER branch is not taken for tables made here.
            query &= " qua_enctype VARCHAR(1) DEFAULT 'Y', "
            ' Same key columns as adl, with the qua_ prefix. A row is unique on (ymd, chart,
            ' yuhyung, ibymd, startymd), so one chart can hold several rows per day.
            query &= " PRIMARY KEY ( qua_ymd, qua_chart, qua_yuhyung, qua_ibymd, qua_startymd ))  "

            If WSREC.DBEtc = "4" Then
                query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, query, DbName)

        End If

    End Sub

#End Region

End Class
