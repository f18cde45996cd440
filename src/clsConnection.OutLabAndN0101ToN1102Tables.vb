' Makes sure each table handled here exists in a MySQL-compatible database, and brings a few older
' tables up to date. Every Sub follows the same path: it reads the table's schema into a DataTable
' through TableSchema_SetDataTable. If no rows come back, it builds a CREATE TABLE IF NOT EXISTS
' statement one column at a time, appends the primary key and, when WSREC.DBEtc is "4", Aria
' engine options, then runs it through DB_EXECUTE. For n0101, n0102, n0103 and n0202, an existing
' table is instead checked with FieldExist and altered. The schema DataTable is read once at the
' start of each Sub, so every check in that call sees the layout from before any ALTER it issues.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports MySql.Data.MySqlClient
Imports DevComponents.DotNetBar
Imports System.Runtime.InteropServices

Imports pelnodexCalculateStructure.clsCalculate
Imports pelnodexCalculateStructure.clsCalculate.ActStru
Imports pelnodexCalculateStructure.clsCalculate.CounterStru
Imports pelnodexModComRecord.clsComRecord
Imports pelnodexModComRecord.clsComRecord.MCodeRec

Imports System.Data.OracleClient
Imports System.Windows.Forms
Imports pelnodexVarSetup.clsVarSetup
Imports pelnodexVarSetup.clsVarSetup.SpRec
Imports pelnodexVarSetup.clsVarSetup.SuRec


Partial Public Class clsConnection

#Region "연결설정"

#End Region

#Region "Create"

    ''' <summary>
    ''' 외부검사정보 테이블
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub outLabListCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        ' There is no ALTER branch in this Sub, so a table that already exists keeps whatever
        ' layout it has, even if it differs from the columns listed below.
        Dim sqlQuery As String = ""
        ' The returned DataTable is used only for its row count. Zero rows sends control to the
        ' CREATE branch; any rows mean the table is taken as present, and the Sub ends without
        ' running a statement.
        Dim DT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' IF NOT EXISTS in the statement is a second guard: if the lookup reports no rows for a
        ' table that does exist, the CREATE only raises a warning instead of failing. DbName and
        ' tbName are spliced into the text unquoted, so they must be plain identifiers.
        If DT.Rows.Count = 0 Then

            'Create Table...
            sqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' Every column piece ends in a comma because the PRIMARY KEY clause is appended after
            ' the last column. The leading space on each piece keeps tokens apart when the pieces
            ' are joined.
            sqlQuery += " ol_date VARCHAR(8) NOT NULL, "
            sqlQuery += " ol_no BIGINT NOT NULL, "
            sqlQuery += " ol_acptno VARCHAR(20) NOT NULL, "
            sqlQuery += " ol_name VARCHAR(50) NOT NULL, "
            sqlQuery += " ol_jumin VARCHAR(48) NOT NULL, "
            sqlQuery += " ol_sex VARCHAR(1) NOT NULL, "
            sqlQuery += " ol_age VARCHAR(3) NOT NULL, "
            sqlQuery += " ol_chart VARCHAR(8) NOT NULL, "
            sqlQuery += " ol_department VARCHAR(50) NOT NULL, "
            sqlQuery += " ol_doctor VARCHAR(50) NOT NULL, "
            sqlQuery += " ol_etc VARCHAR(100) NOT NULL, "
            sqlQuery += " ol_indate VARCHAR(20) NOT NULL, "
            sqlQuery += " ol_testcd VARCHAR(8) NOT NULL, "
            ' ol_testname and the two TEXT result columns are the only ones an INSERT may leave
            ' out: ol_testname falls back to '', and the TEXT columns accept NULL. Every other
            ' column is NOT NULL with no DEFAULT.
            sqlQuery += " ol_testname VARCHAR(255) DEFAULT '', "
            sqlQuery += " ol_requestdate VARCHAR(50) NOT NULL, "
            sqlQuery += " ol_examno VARCHAR(50) NOT NULL, "
            sqlQuery += " ol_examcd VARCHAR(50) NOT NULL, "
            sqlQuery += " ol_result1 TEXT, "
            sqlQuery += " ol_result2 TEXT, "
            sqlQuery += " ol_unit VARCHAR(100) NOT NULL, "
            sqlQuery += " ol_reference VARCHAR(255) NOT NULL, "
            sqlQuery += " result_decision VARCHAR(2) NOT NULL, "
            sqlQuery += " result_date VARCHAR(20) NOT NULL, "
            ' The key that follows is (ol_date, ol_no, ol_acptno, ol_testcd). A second row with
            ' the same four values is rejected as a duplicate, while different test codes under
            ' one accession are stored side by side.
            sqlQuery += " update_check VARCHAR(1) NOT NULL, "

            'primary key...
            sqlQuery += " PRIMARY KEY ( ol_date, ol_no, ol_acptno, ol_testcd )) "

            ' WSREC.DBEtc is shared state read by every Sub here. When it equals "4", the table
            ' options select the Aria engine with page row format and Transactional=0; otherwise
            ' no ENGINE clause is written, and the server's default engine is used.
            If WSREC.DBEtc = "4" Then
                sqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            ' Table options are space-separated and may come in any order, so COMMENT can follow
            ' the optional ENGINE options. The text is stored as table metadata only.
            sqlQuery += " COMMENT = '위탁검사결과연동' "

            ' The Sub does not inspect any result of this call. Whatever DB_EXECUTE does on
            ' failure is the only outcome of a failed CREATE.
            DB_EXECUTE(myCon, sqlQuery, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Makes sure the RAYINTERFACE table exists, keyed by the single column INSERT_KEY. The
    ''' existence check uses DbName and tbName, but the CREATE statement names RAYINTERFACE
    ''' directly, without a database prefix.
    ''' </summary>
    Private Sub RayInterfaceCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sqlQuery As String = ""
        Dim DT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' Most columns here carry DEFAULT '' or DEFAULT 0 instead of NOT NULL. An INSERT therefore
        ' only has to supply the seven columns INSERT_KEY through NAMEE, which are NOT NULL
        ' without a default.
        If DT.Rows.Count = 0 Then

            'Create Table...
            sqlQuery = " CREATE TABLE IF NOT EXISTS RAYINTERFACE ( "
            ' INSERT_KEY alone is the primary key, so each row needs a distinct value of at most
            ' 21 characters, and a repeated key makes the INSERT fail.
            sqlQuery += " INSERT_KEY VARCHAR(21) NOT NULL, "
            sqlQuery += " MESSAGE_GU VARCHAR(3) NOT NULL, "
            sqlQuery += " EVENT_GU VARCHAR(3) NOT NULL, "
            sqlQuery += " IDNO VARCHAR(64) NOT NULL, "
            sqlQuery += " ACCESS_ID VARCHAR(16) NOT NULL, "
            sqlQuery += " NAMEK VARCHAR(64) NOT NULL,  "
            sqlQuery += " NAMEE VARCHAR(64) NOT NULL, "
            sqlQuery += " JUMINNO1 VARCHAR(8) DEFAULT '', "
            sqlQuery += " TARGETIDNO VARCHAR(64) DEFAULT '', "
            sqlQuery += " SEX VARCHAR(1) DEFAULT '', "
            sqlQuery += " AGE VARCHAR(4) DEFAULT '', "
            sqlQuery += " IOGU VARCHAR(1) DEFAULT '', "
            sqlQuery += " MODALITY VARCHAR(16) DEFAULT '', "
            sqlQuery += " ROOMCD VARCHAR(64) DEFAULT '', "
            sqlQuery += " SUGACD VARCHAR(10) DEFAULT '', "
            sqlQuery += " SUGANM VARCHAR(255) DEFAULT '', "
            sqlQuery += " STAFFID VARCHAR(64) DEFAULT '', "
            sqlQuery += " STAFFNAME VARCHAR(64) DEFAULT '', "
            sqlQuery += " DOCTID VARCHAR(64) DEFAULT '', "
            sqlQuery += " DOCTNAME VARCHAR(64) DEFAULT '', "
            sqlQuery += " WARD VARCHAR(16) DEFAULT '', "
            sqlQuery += " KWACD VARCHAR(16) DEFAULT '', "
            sqlQuery += " KWANAME VARCHAR(64) DEFAULT '', "
            sqlQuery += " REVYMD VARCHAR(8) DEFAULT '',"
            sqlQuery += " DISEASECD VARCHAR(10) DEFAULT '', "
            sqlQuery += " DISEASENM VARCHAR(200) DEFAULT '', "
            ' DOCT_COMMENT and READING2 are TEXT with no default, so a row inserted without them
            ' holds NULL, not an empty string.
            sqlQuery += " DOCT_COMMENT TEXT, "
            sqlQuery += " REASON_INSPECT VARCHAR(255)  DEFAULT '', "
            sqlQuery += " PROCDESC VARCHAR(64) DEFAULT '', "
            sqlQuery += " READDOCTID VARCHAR(64) DEFAULT '', "
            sqlQuery += " SHOOTDOCTID VARCHAR(64) DEFAULT '', "
            sqlQuery += " SHOOTDOCTNAME VARCHAR(64) DEFAULT '', "
            sqlQuery += " RESULT_STATUS VARCHAR(2) DEFAULT '', "
            sqlQuery += " PROCESS_FLAG VARCHAR(1) DEFAULT '', "
            sqlQuery += " LEVEL_FLAG VARCHAR(1) DEFAULT '', "
            sqlQuery += " READYMD VARCHAR(8) DEFAULT '', "
            sqlQuery += " READTIME VARCHAR(6) DEFAULT '', "
            sqlQuery += " READ_DOCTID VARCHAR(64) DEFAULT '', "
            sqlQuery += " READ_DOCTNAME VARCHAR(64) DEFAULT '', "
            sqlQuery += " READ_STAFFID VARCHAR(64) DEFAULT '', "
            sqlQuery += " READ_STAFFNAME VARCHAR(64) DEFAULT '', "
            sqlQuery += " READING1 VARCHAR(255) DEFAULT '', "
            sqlQuery += " READING2 TEXT, "
            sqlQuery += " TRANSCRIBID VARCHAR(64) DEFAULT '', "
            sqlQuery += " TRANSCRIBNAME VARCHAR(64) DEFAULT '', "
            ' DELETE_FLAG and ORDNO are the only numeric columns in this table, and both default
            ' to 0 when an INSERT omits them.
            sqlQuery += " DELETE_FLAG INTEGER  DEFAULT 0, "
            sqlQuery += " ORDYMD VARCHAR(8) DEFAULT '', "
            sqlQuery += " ORDGU VARCHAR(2) DEFAULT '', "
            sqlQuery += " ORDNO INTEGER DEFAULT 0, "
            sqlQuery += " TYPEDESC VARCHAR(20) DEFAULT '', "
            sqlQuery += " PATHNO VARCHAR(10) DEFAULT '', "
            sqlQuery += " SPECIMEN_NAME VARCHAR(80) DEFAULT '', "
            sqlQuery += " OP_NAME VARCHAR(100) DEFAULT '', "
            sqlQuery += " PATIENT_COMMENTS VARCHAR(255) DEFAULT '', "

            'primary key...
            sqlQuery += " PRIMARY KEY ( INSERT_KEY )) "

            ' Same engine switch as the other Subs; unlike the external-test table, no COMMENT
            ' option is added here.
            If WSREC.DBEtc = "4" Then
                sqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, sqlQuery, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Makes sure the n0101 table exists and upgrades an older layout in place. A new table gets a
    ''' six-column key ending in n0101_chungguno. For an existing table, the two FieldExist checks
    ''' bring it to that same layout. Both test the DataTable read at the start, so a table missing
    ''' both columns passes through both blocks in one call.
    ''' </summary>
    Private Sub N0101Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sqlQuery As String = ""
        Dim DT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If DT.Rows.Count = 0 Then

            'Create Table...
            sqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' n0101_chamgo, a TEXT column, is the only one that may be NULL; every other column is
            ' NOT NULL with no default.
            sqlQuery += " n0101_version VARCHAR(3) NOT NULL, "
            sqlQuery += " n0101_jabokiho VARCHAR(2) NOT NULL, "
            sqlQuery += " n0101_acindex VARCHAR(1) NOT NULL, "
            sqlQuery += " n0101_acdate VARCHAR(8) NOT NULL, "
            sqlQuery += " n0101_seosik VARCHAR(4) NOT NULL, "
            sqlQuery += " n0101_yoyangkiho VARCHAR(8) NOT NULL, "
            sqlQuery += " n0101_acnumber VARCHAR(7) NOT NULL, "
            sqlQuery += " n0101_chamgo TEXT, "
            sqlQuery += " n0101_chungguno VARCHAR(12) NOT NULL, "

            'primary key...
            sqlQuery += " PRIMARY KEY ( n0101_yoyangkiho, n0101_jabokiho, n0101_acindex, n0101_acdate, n0101_acnumber, n0101_chungguno )) "

            If WSREC.DBEtc = "4" Then
                sqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, sqlQuery, DbName)

        Else

            '추가전용

            If FieldExist(DT, "n0101_acnumber") = False Then

                ' Adding a NOT NULL VARCHAR column with no DEFAULT gives existing rows the empty
                ' string, MySQL's implicit default. AFTER places the column next to
                ' n0101_yoyangkiho, so the column order matches the CREATE statement.
                sqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sqlQuery += " ADD n0101_acnumber VARCHAR(7) NOT NULL AFTER n0101_yoyangkiho "
                DB_EXECUTE(myCon, sqlQuery, DbName)

                ' The key is rebuilt with n0101_acnumber as its fifth column. DROP and ADD sit in
                ' one ALTER, so there is no gap between two statements in which the table has no
                ' primary key.
                sqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sqlQuery += " DROP PRIMARY KEY, "
                sqlQuery += " ADD PRIMARY KEY ( n0101_yoyangkiho, n0101_jabokiho, n0101_acindex, n0101_acdate, n0101_acnumber ) "
                DB_EXECUTE(myCon, sqlQuery, DbName)

                ' Rows that existed before the column was added hold '' in n0101_acnumber, so this
                ' DELETE removes every one of them. Afterwards the table holds no rows from before
                ' the upgrade.
                sqlQuery = " DELETE FROM n0101 "
                sqlQuery += " WHERE n0101_acnumber = '' "
                DB_EXECUTE(myCon, sqlQuery, DbName)

            End If

            ' Runs for any table that lacked n0101_chungguno in the first lookup, including one
            ' just upgraded above. Example: a table with neither column ends the first block with
            ' a five-column key and no rows; this block then adds n0101_chungguno and widens the
            ' key to the six columns used by CREATE.
            If FieldExist(DT, "n0101_chungguno") = False Then

                ' The old key is dropped first within the same statement, so the six-column key
                ' can replace it. Rows present at this point receive '' for n0101_chungguno.
                sqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sqlQuery += " DROP PRIMARY KEY, "
                sqlQuery += " ADD n0101_chungguno VARCHAR(12) NOT NULL, "
                sqlQuery += " ADD PRIMARY KEY ( n0101_yoyangkiho, n0101_jabokiho, n0101_acindex, n0101_acdate, n0101_acnumber, n0101_chungguno ) "
                DB_EXECUTE(myCon, sqlQuery, DbName)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Makes sure the n0102 table exists. The upgrade branch only handles one later column,
    ''' n0102_version, and leaves the primary key as it is.
    ''' </summary>
    Private Sub N0102Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sqlQuery As String = ""
        Dim DT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If DT.Rows.Count = 0 Then

            'Create Table...
            sqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sqlQuery += " n0102_jabokiho VARCHAR(2) NOT NULL, "
            sqlQuery += " n0102_acindex VARCHAR(1) NOT NULL, "
            sqlQuery += " n0102_acdate VARCHAR(8) NOT NULL, "
            sqlQuery += " n0102_acgubun VARCHAR(3) NOT NULL, "
            sqlQuery += " n0102_acnumber VARCHAR(7) NOT NULL, "
            sqlQuery += " n0102_bogubun VARCHAR(1) NOT NULL, "
            sqlQuery += " n0102_chungguno VARCHAR(12) NOT NULL, "
            sqlQuery += " n0102_syoyangkiho VARCHAR(8) NOT NULL, "
            sqlQuery += " n0102_acsection VARCHAR(1) NOT NULL, "
            ' n0102_gunsu (INTEGER) and n0102_chungkumak (DOUBLE) are the only non-text columns.
            ' Both are NOT NULL, so an INSERT must give them a number, zero included.
            sqlQuery += " n0102_gunsu INTEGER NOT NULL, "
            sqlQuery += " n0102_chungkumak DOUBLE NOT NULL, "
            sqlQuery += " n0102_ym VARCHAR(8) NOT NULL, "
            ' The key covers jabokiho, acindex, acdate, acgubun, acnumber and chungguno. Two rows
            ' that differ only in n0102_syoyangkiho or n0102_yoyangkiho therefore collide.
            sqlQuery += " n0102_chunggu VARCHAR(1) NOT NULL, "
            sqlQuery += " n0102_yoyangkiho VARCHAR(8) NOT NULL, "
            ' n0102_version is the last column here, which matches where the ALTER below appends
            ' it to an older table, since that ALTER has no AFTER clause.
            sqlQuery += " n0102_version VARCHAR(3) NOT NULL, "

            'primary key...
            sqlQuery += " PRIMARY KEY ( n0102_jabokiho, n0102_acindex, n0102_acdate, n0102_acgubun, n0102_acnumber, n0102_chungguno )) "

            If WSREC.DBEtc = "4" Then
                sqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, sqlQuery, DbName)

        Else

            '추가전용

            If FieldExist(DT, "n0102_version") = False Then

                ' The new column goes at the end of the table, and existing rows receive the empty
                ' string there.
                sqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sqlQuery += " ADD n0102_version VARCHAR(3) NOT NULL "
                DB_EXECUTE(myCon, sqlQuery, DbName)

                ' Backfills those rows: each row whose n0102_version is '' gets '010'. Example:
                ' three old rows read '' right after the ALTER and '010' after this UPDATE, so no
                ' row keeps an empty version.
                sqlQuery = " UPDATE " & DbName & "." & tbName & " SET "
                sqlQuery += " n0102_version = '010' "
                sqlQuery += " WHERE n0102_version = '' "
                DB_EXECUTE(myCon, sqlQuery, DbName)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Makes sure the n0103 table exists. Its upgrade is a single ALTER that both adds
    ''' n0103_acnumber and reshapes the key.
    ''' </summary>
    Private Sub N0103Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sqlQuery As String = ""
        Dim DT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If DT.Rows.Count = 0 Then

            'Create Table...
            sqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sqlQuery += " n0103_jabokiho VARCHAR(2) NOT NULL, "
            sqlQuery += " n0103_acindex VARCHAR(1) NOT NULL, "
            sqlQuery += " n0103_acdate VARCHAR(8) NOT NULL, "
            sqlQuery += " n0103_acnumber VARCHAR(7) NOT NULL, "
            sqlQuery += " n0103_chungguno VARCHAR(12) NOT NULL, "
            ' The key ends in n0103_milyun, so one n0103_chungguno can hold several rows that
            ' differ only in that column.
            sqlQuery += " n0103_milyun VARCHAR(5) NOT NULL, "
            sqlQuery += " n0103_sayu VARCHAR(70) NOT NULL, "
            sqlQuery += " n0103_bigo VARCHAR(100) NOT NULL, "

            'primary key...
            sqlQuery += " PRIMARY KEY ( n0103_jabokiho, n0103_acindex, n0103_acdate, n0103_acnumber, n0103_chungguno, n0103_milyun )) "

            If WSREC.DBEtc = "4" Then
                sqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, sqlQuery, DbName)

        Else

            '추가전용

            If FieldExist(DT, "n0103_acnumber") = False Then

                ' One statement drops the old key, inserts n0103_acnumber after n0103_acdate, sets
                ' n0103_bigo to VARCHAR(100) NOT NULL and adds the six-column key. No separate
                ' statement runs in between, so the table is not left without a key between steps.
                sqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sqlQuery += " DROP PRIMARY KEY, "
                sqlQuery += " ADD n0103_acnumber VARCHAR(7) NOT NULL AFTER n0103_acdate, "
                sqlQuery += " MODIFY n0103_bigo VARCHAR(100) NOT NULL, "
                ' Old rows keep '' in n0103_acnumber. Unlike N0101Create, no DELETE follows, so
                ' those rows stay and join the new key with that empty value.
                sqlQuery += " ADD PRIMARY KEY ( n0103_jabokiho, n0103_acindex, n0103_acdate, n0103_acnumber, n0103_chungguno, n0103_milyun ) "
                DB_EXECUTE(myCon, sqlQuery, DbName)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Create-only: there is no ALTER branch, so an existing table keeps its current layout.
    ''' </summary>
    Private Sub N0201Create(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sqlQuery As String = ""
        Dim DT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If DT.Rows.Count = 0 Then
            'Create Table...
            sqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sqlQuery += " n0201_version VARCHAR(3) NOT NULL, "
            sqlQuery += " n0201_jabokiho VARCHAR(2) NOT NULL, "
            sqlQuery += " n0201_schasu VARCHAR(8) NOT NULL, "
            sqlQuery += " n0201_seosik VARCHAR(4) NOT NULL, "
            sqlQuery += " n0201_tdate VARCHAR(8) NOT NULL, "
            sqlQuery += " n0201_yoyangkiho VARCHAR(8) NOT NULL, "
            sqlQuery += " n0201_acnumber VARCHAR(7) NOT NULL, "
            sqlQuery += " n0201_mcnumber VARCHAR(5) NOT NULL, "
            sqlQuery += " n0201_cilyun VARCHAR(3) NOT NULL, "
            ' n0201_chungguno is not part of the key. Rows are told apart only by n0201_jabokiho,
            ' n0201_schasu, n0201_acnumber and n0201_cilyun.
            sqlQuery += " n0201_chungguno VARCHAR(12) NOT NULL, "
            sqlQuery += " n0201_gigan VARCHAR(16) NOT NULL, "
            sqlQuery += " n0201_bogubun VARCHAR(1) NOT NULL, "
            sqlQuery += " n0201_sendname VARCHAR(35) NOT NULL, "
            sqlQuery += " n0201_buseo VARCHAR(35) NOT NULL, "
            sqlQuery += " n0201_damdang VARCHAR(35) NOT NULL, "
            sqlQuery += " n0201_tel VARCHAR(20) NOT NULL, "
            sqlQuery += " n0201_chamgo TEXT, "
            'primary key...
            sqlQuery += " PRIMARY KEY ( n0201_jabokiho, n0201_schasu, n0201_acnumber, n0201_cilyun )) "

            If WSREC.DBEtc = "4" Then
                sqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, sqlQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Makes sure the n0202 table exists. An older table missing n0202_vouchno gets that column
    ''' added after n0202_skcode, matching the CREATE order.
    ''' </summary>
    Private Sub N0202Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sqlQuery As String = ""
        Dim DT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If DT.Rows.Count = 0 Then

            'Create Table...
            sqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sqlQuery += " n0202_jabokiho VARCHAR(2) NOT NULL, "
            sqlQuery += " n0202_schasu VARCHAR(8) NOT NULL, "
            sqlQuery += " n0202_acnumber VARCHAR(7) NOT NULL, "
            sqlQuery += " n0202_mcnumber VARCHAR(5) NOT NULL, "
            sqlQuery += " n0202_cilyun VARCHAR(3) NOT NULL, "
            sqlQuery += " n0202_chungguno VARCHAR(12) NOT NULL, "
            sqlQuery += " n0202_milyun VARCHAR(5) NOT NULL, "
            sqlQuery += " n0202_acceptno VARCHAR(30) NOT NULL, "
            sqlQuery += " n0202_suname VARCHAR(20) NOT NULL, "
            sqlQuery += " n0202_jtype VARCHAR(2) NOT NULL, "
            ' The amount and count columns are DOUBLE or INTEGER NOT NULL with no default, so
            ' every INSERT must provide each of them, zeros included.
            sqlQuery += " n0202_chojin DOUBLE NOT NULL, "
            sqlQuery += " n0202_jaejin DOUBLE NOT NULL, "
            sqlQuery += " n0202_cdrugmargin DOUBLE NOT NULL, "
            sqlQuery += " n0202_cchongkumak DOUBLE NOT NULL, "
            sqlQuery += " n0202_cbonkumak DOUBLE NOT NULL, "
            sqlQuery += " n0202_cchungkumak DOUBLE NOT NULL, "
            sqlQuery += " n0202_jy VARCHAR(1) NOT NULL, "
            sqlQuery += " n0202_ssutakkumak DOUBLE NOT NULL, "
            sqlQuery += " n0202_sdrugmargin DOUBLE NOT NULL, "
            sqlQuery += " n0202_schongkumak DOUBLE NOT NULL, "
            sqlQuery += " n0202_sbonkumak DOUBLE NOT NULL, "
            sqlQuery += " n0202_schungkumak DOUBLE NOT NULL, "
            sqlQuery += " n0202_simsakumak DOUBLE NOT NULL, "
            sqlQuery += " n0202_chohaesu INTEGER NOT NULL, "
            sqlQuery += " n0202_chosimhaesu INTEGER NOT NULL, "
            sqlQuery += " n0202_jaehaesu INTEGER NOT NULL, "
            sqlQuery += " n0202_jaesimhaesu INTEGER NOT NULL, "
            sqlQuery += " n0202_kigan INTEGER NOT NULL, "
            sqlQuery += " n0202_ilsu INTEGER NOT NULL, "
            sqlQuery += " n0202_chaesu INTEGER NOT NULL, "
            sqlQuery += " n0202_ymd VARCHAR(8) NOT NULL, "
            sqlQuery += " n0202_sbuseo VARCHAR(2) NOT NULL, "
            sqlQuery += " n0202_skcode VARCHAR(6) NOT NULL, "
            sqlQuery += " n0202_vouchno VARCHAR(17) NOT NULL, "
            ' n0202_bigo is the only column that may be left out of an INSERT, because TEXT
            ' without NOT NULL accepts NULL.
            sqlQuery += " n0202_bigo TEXT, "

            'primary key...
            sqlQuery += " PRIMARY KEY ( n0202_jabokiho, n0202_schasu, n0202_acnumber, n0202_cilyun, n0202_milyun )) "

            If WSREC.DBEtc = "4" Then
                sqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, sqlQuery, DbName)

        Else

            '추가전용
            If FieldExist(DT, "n0202_vouchno") = False Then

                sqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sqlQuery += " ADD n0202_vouchno VARCHAR(17) NOT NULL AFTER n0202_skcode "
                ' MsgBox shows the ALTER text in a modal dialog, and the statement runs only after
                ' the dialog is closed, so this upgrade waits on the user.
                MsgBox(sqlQuery)
                DB_EXECUTE(myCon, sqlQuery, DbName)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Create-only table. Its key runs to n0203_lineno and n0203_dup, so a line number can repeat
    ''' when n0203_dup differs. Example: (lineno 1, dup 0) and (lineno 1, dup 1) under the same
    ''' n0203_milyun are two separate rows.
    ''' </summary>
    Private Sub N0203Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sqlQuery As String = ""
        Dim DT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If DT.Rows.Count = 0 Then

            'Create Table...
            sqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sqlQuery += " n0203_jabokiho VARCHAR(2) NOT NULL, "
            sqlQuery += " n0203_schasu VARCHAR(8) NOT NULL, "
            sqlQuery += " n0203_acnumber VARCHAR(7) NOT NULL, "
            sqlQuery += " n0203_mcnumber VARCHAR(5) NOT NULL, "
            sqlQuery += " n0203_cilyun VARCHAR(3) NOT NULL, "
            sqlQuery += " n0203_chungguno VARCHAR(12) NOT NULL, "
            sqlQuery += " n0203_milyun VARCHAR(5) NOT NULL, "
            sqlQuery += " n0203_lineno INTEGER NOT NULL, "
            sqlQuery += " n0203_dup INTEGER NOT NULL, "
            sqlQuery += " n0203_ycode VARCHAR(9) NOT NULL, "
            sqlQuery += " n0203_danga DOUBLE NOT NULL, "
            sqlQuery += " n0203_ilto DOUBLE NOT NULL, "
            ' n0203_chongto is INTEGER, unlike the DOUBLE columns around it, so it stores whole
            ' numbers only.
            sqlQuery += " n0203_chongto INTEGER NOT NULL, "
            sqlQuery += " n0203_htoyak DOUBLE NOT NULL, "
            sqlQuery += " n0203_mdanga DOUBLE NOT NULL, "
            sqlQuery += " n0203_jdrugmargin DOUBLE NOT NULL, "
            sqlQuery += " n0203_sayu VARCHAR(2) NOT NULL, "
            sqlQuery += " n0203_ssayu VARCHAR(2) NOT NULL, "
            sqlQuery += " n0203_bsayu VARCHAR(2) NOT NULL, "
            sqlQuery += " n0203_jokumak DOUBLE NOT NULL, "
            sqlQuery += " n0203_bigo TEXT, "

            'primary key...
            sqlQuery += " PRIMARY KEY ( n0203_jabokiho, n0203_schasu, n0203_acnumber, n0203_cilyun, n0203_milyun, n0203_lineno, n0203_dup )) "

            If WSREC.DBEtc = "4" Then
                sqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, sqlQuery, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Create-only. The key uses the same four columns as the n0201 key, giving one row per
    ''' (n0204_jabokiho, n0204_schasu, n0204_acnumber, n0204_cilyun).
    ''' </summary>
    Private Sub N0204Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sqlQuery As String = ""
        Dim DT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If DT.Rows.Count = 0 Then

            'Create Table...
            sqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sqlQuery += " n0204_jabokiho VARCHAR(2) NOT NULL, "
            sqlQuery += " n0204_schasu VARCHAR(8) NOT NULL, "
            sqlQuery += " n0204_acnumber VARCHAR(7) NOT NULL, "
            sqlQuery += " n0204_mcnumber VARCHAR(5) NOT NULL, "
            sqlQuery += " n0204_cilyun VARCHAR(3) NOT NULL, "
            sqlQuery += " n0204_chungguno VARCHAR(12) NOT NULL, "
            ' Each group of columns with the prefix c, s, b or j pairs an INTEGER count with
            ' DOUBLE amounts, and every one is NOT NULL with no default.
            sqlQuery += " n0204_cgunsu INTEGER NOT NULL, "
            sqlQuery += " n0204_cdrugmargin DOUBLE NOT NULL, "
            sqlQuery += " n0204_cchongkumak DOUBLE NOT NULL, "
            sqlQuery += " n0204_cbonkumak DOUBLE NOT NULL, "
            sqlQuery += " n0204_cchungkumak DOUBLE NOT NULL, "
            sqlQuery += " n0204_sgunsu INTEGER NOT NULL, "
            sqlQuery += " n0204_ssutakkumak DOUBLE NOT NULL, "
            sqlQuery += " n0204_sdrugmargin DOUBLE NOT NULL, "
            sqlQuery += " n0204_schongkumak DOUBLE NOT NULL, "
            sqlQuery += " n0204_sbonkumak DOUBLE NOT NULL, "
            sqlQuery += " n0204_schungkumak DOUBLE NOT NULL, "
            sqlQuery += " n0204_simsakumak DOUBLE NOT NULL, "
            sqlQuery += " n0204_jdrugmargin DOUBLE NOT NULL, "
            sqlQuery += " n0204_bgunsu INTEGER NOT NULL, "
            sqlQuery += " n0204_bchongkumak DOUBLE NOT NULL, "
            sqlQuery += " n0204_bbonkumak DOUBLE NOT NULL, "
            sqlQuery += " n0204_bchungkumak DOUBLE NOT NULL, "
            sqlQuery += " n0204_jgunsu INTEGER NOT NULL, "
            sqlQuery += " n0204_jchongkumak DOUBLE NOT NULL, "
            sqlQuery += " n0204_jbonkumak DOUBLE NOT NULL, "
            ' The missing space after this comma does no harm, because the PRIMARY KEY piece
            ' starts with a space.
            sqlQuery += " n0204_jchungkumak DOUBLE NOT NULL,"

            'primary key...
            sqlQuery += " PRIMARY KEY ( n0204_jabokiho, n0204_schasu, n0204_acnumber, n0204_cilyun )) "

            If WSREC.DBEtc = "4" Then
                sqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, sqlQuery, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Create-only. The key ends in n0205_milyun and n0205_lineno, so each n0205_milyun can hold
    ''' any number of numbered lines.
    ''' </summary>
    Private Sub N0205Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sqlQuery As String = ""
        Dim DT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If DT.Rows.Count = 0 Then

            'Create Table...
            sqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sqlQuery += " n0205_jabokiho VARCHAR(2) NOT NULL, "
            sqlQuery += " n0205_schasu VARCHAR(8) NOT NULL, "
            sqlQuery += " n0205_acnumber VARCHAR(7) NOT NULL, "
            sqlQuery += " n0205_mcnumber VARCHAR(5) NOT NULL, "
            sqlQuery += " n0205_cilyun VARCHAR(3) NOT NULL, "
            sqlQuery += " n0205_chungguno VARCHAR(12) NOT NULL, "
            sqlQuery += " n0205_milyun VARCHAR(5) NOT NULL, "
            sqlQuery += " n0205_lineno INTEGER NOT NULL, "
            sqlQuery += " n0205_syoyangkiho VARCHAR(8) NOT NULL, "
            sqlQuery += " n0205_sutakkumak DOUBLE NOT NULL, "
            sqlQuery += " n0205_bigo TEXT, "

            'primary key...
            sqlQuery += " PRIMARY KEY ( n0205_jabokiho, n0205_schasu, n0205_acnumber, n0205_cilyun, n0205_milyun, n0205_lineno )) "

            If WSREC.DBEtc = "4" Then
                sqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, sqlQuery, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Create-only. Its eight-column key is the longest in this file; it places n0206_gyobu ahead
    ''' of n0206_lineno and n0206_dup.
    ''' </summary>
    Private Sub N0206Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sqlQuery As String = ""
        Dim DT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If DT.Rows.Count = 0 Then

            'Create Table...
            sqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sqlQuery += " n0206_jabokiho VARCHAR(2) NOT NULL, "
            sqlQuery += " n0206_schasu VARCHAR(8) NOT NULL, "
            sqlQuery += " n0206_acnumber VARCHAR(7) NOT NULL, "
            sqlQuery += " n0206_mcnumber VARCHAR(5) NOT NULL, "
            sqlQuery += " n0206_cilyun VARCHAR(3) NOT NULL, "
            sqlQuery += " n0206_chungguno VARCHAR(12) NOT NULL, "
            sqlQuery += " n0206_milyun VARCHAR(5) NOT NULL, "
            sqlQuery += " n0206_gyobu VARCHAR(13) NOT NULL, "
            sqlQuery += " n0206_lineno INTEGER NOT NULL, "
            sqlQuery += " n0206_dup INTEGER NOT NULL, "
            sqlQuery += " n0206_johaesu INTEGER NOT NULL, "
            sqlQuery += " n0206_sayu VARCHAR(2) NOT NULL, "
            ' n0206_bigo is the only nullable column; all the others are NOT NULL with no default.
            sqlQuery += " n0206_bigo TEXT, "

            'primary key...
            sqlQuery += " PRIMARY KEY ( n0206_jabokiho, n0206_schasu, n0206_acnumber, n0206_cilyun, n0206_milyun, n0206_gyobu, n0206_lineno, n0206_dup )) "

            If WSREC.DBEtc = "4" Then
                sqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, sqlQuery, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Create-only. Unlike the n01xx and n02xx tables, the key is (n1101_tnumber, n1101_seosik,
    ''' n1101_yoyangkiho) and has no jabokiho column.
    ''' </summary>
    Private Sub N1101Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sqlQuery As String = ""
        Dim DT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If DT.Rows.Count = 0 Then

            'Create Table...
            sqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sqlQuery += " n1101_version VARCHAR(3) NOT NULL, "
            sqlQuery += " n1101_tnumber VARCHAR(12) NOT NULL, "
            sqlQuery += " n1101_seosik VARCHAR(4) NOT NULL, "
            sqlQuery += " n1101_yoyangkiho VARCHAR(8) NOT NULL, "
            sqlQuery += " n1101_buseo VARCHAR(35) NOT NULL, "
            sqlQuery += " n1101_chamgo TEXT, "

            'primary key...
            sqlQuery += " PRIMARY KEY ( n1101_tnumber, n1101_seosik, n1101_yoyangkiho )) "

            If WSREC.DBEtc = "4" Then
                sqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, sqlQuery, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Create-only. The key is (n1102_tnumber, n1102_tsnumber, n1102_tgubun, n1102_lineno), and
    ''' n1102_info1 and n1102_info2 are the only nullable columns.
    ''' </summary>
    Private Sub N1102Create(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sqlQuery As String = ""
        Dim DT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If DT.Rows.Count = 0 Then

            'Create Table...
            sqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sqlQuery += " n1102_tnumber VARCHAR(12) NOT NULL, "
            sqlQuery += " n1102_tsnumber VARCHAR(12) NOT NULL, "
            sqlQuery += " n1102_tgubun VARCHAR(1) NOT NULL, "
            ' n1102_lineno is VARCHAR(3), not INTEGER as in n0203, n0205 and n0206, so the key
            ' compares it as text. For example, '10' sorts before '9' unless the values are
            ' zero-padded.
            sqlQuery += " n1102_lineno VARCHAR(3) NOT NULL, "
            sqlQuery += " n1102_jgubun VARCHAR(1) NOT NULL, "
            sqlQuery += " n1102_igubun VARCHAR(1) NOT NULL, "
            sqlQuery += " n1102_ycode VARCHAR(9) NOT NULL, "
            sqlQuery += " n1102_name VARCHAR(140) NOT NULL, "
            sqlQuery += " n1102_info1 TEXT, "
            sqlQuery += " n1102_info2 TEXT, "
            ' n1102_cnt is the only numeric column in this table and must be given on every
            ' INSERT.
            sqlQuery += " n1102_cnt INTEGER NOT NULL, "

            'primary key...
            sqlQuery += " PRIMARY KEY ( n1102_tnumber, n1102_tsnumber, n1102_tgubun, n1102_lineno )) "

            If WSREC.DBEtc = "4" Then
                sqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, sqlQuery, DbName)

        End If

    End Sub

#End Region

End Class
