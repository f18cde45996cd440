' Makes sure a set of tables exists in a given database with the expected columns, with one
' private method per table, all working over a MySqlConnection. Each method takes an open
' connection, a database name and a table name, and asks TableSchema_SetDataTable for that table's
' schema. If that lookup returns zero rows, the method builds a CREATE TABLE statement and runs it
' through DB_EXECUTE. Some methods also handle an existing table: they test its columns with
' FieldExist and issue ALTER TABLE statements, so older tables end up with the columns the create
' branch would build. Every method reads the shared WSREC.DBEtc setting and appends Aria table
' options only when it equals "4".
Imports MySql.Data.MySqlClient
Imports MySql.Data.Types
Imports GrapeCity.Spreadsheet.Data
Imports FarPoint.Win.Spread
Imports pelnodexModComRecord.clsModComRecord
Imports pelnodexCalculateStructure
Imports pelnodexVarSetup.clsVarSetup
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Data
Imports System.Windows.Forms

Partial Public Class clsConnection

   ''' <summary>
   ''' Creates the table only when the schema lookup finds nothing. An existing table is left
   ''' untouched, so this method never upgrades it.
   ''' </summary>
   Private Sub F0805Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
      Dim SQLst = ""

      ' A row count of zero is what selects the create path. Any non-zero count skips all work
      ' here.
      If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
         ' DbName and tbName are joined into the SQL unquoted, so both must be valid bare
         ' identifiers. IF NOT EXISTS also lets the statement pass harmlessly if the table appears
         ' between the lookup and this call.
         SQLst = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
         SQLst &= " f0805_jchasu VARCHAR(8) NOT NULL, "
         SQLst &= " f0805_tymd VARCHAR(8) NOT NULL, "
         SQLst &= " f0805_jupsuno VARCHAR(8) NOT NULL, "
         SQLst &= " f0805_chilyun VARCHAR(3) NOT NULL, "
         SQLst &= " f0805_yeonno VARCHAR(10) NOT NULL, "
         SQLst &= " f0805_jilyun VARCHAR(6) NOT NULL, "
         SQLst &= " f0805_milyun VARCHAR(5) NOT NULL, "
         SQLst &= " f0805_gyobu VARCHAR(13) NOT NULL, "
         SQLst &= " f0805_julno VARCHAR(4) NOT NULL, "
         ' f0805_dup is the last of the ten key columns. Two rows may share the other nine key
         ' values as long as dup differs, for example 0 and 1.
         SQLst &= " f0805_dup INTEGER NOT NULL, "

         SQLst &= " f0805_phamkiho VARCHAR(8) DEFAULT '', "
         SQLst &= " f0805_phammyung VARCHAR(50) DEFAULT '', "
         SQLst &= " f0805_phamjupsuno VARCHAR(7) DEFAULT '', "
         SQLst &= " f0805_phamjupsuyear VARCHAR(4) DEFAULT '', "
         SQLst &= " f0805_phammilyun VARCHAR(5) DEFAULT '', "
         SQLst &= " f0805_sayu VARCHAR(6) DEFAULT '', "
         SQLst &= " f0805_ycode VARCHAR(9) DEFAULT '', "
         SQLst &= " f0805_htoyak DOUBLE DEFAULT 0, "
         SQLst &= " f0805_ilto DOUBLE DEFAULT 0, "
         SQLst &= " f0805_chongto INTEGER DEFAULT 0, "
         SQLst &= " f0805_kumak DOUBLE DEFAULT 0, "

         ' TEXT with no DEFAULT and no NOT NULL, so rows that omit it store NULL rather than the
         ' empty string the VARCHAR columns get.
         SQLst &= " f0805_bigo TEXT, "
         ' The closing parenthesis of the column list is part of this fragment. Any table options
         ' must therefore be appended after it, which is what the DBEtc branch below does.
         SQLst &= " PRIMARY KEY ( f0805_jchasu, f0805_tymd, f0805_jupsuno, f0805_chilyun, f0805_yeonno, f0805_jilyun, f0805_milyun, f0805_gyobu, f0805_julno, f0805_dup )) "

         ' Adds MariaDB Aria engine options with Transactional=0. This applies only when
         ' WSREC.DBEtc is exactly "4"; any other value leaves the server's default engine in
         ' place.
         If WSREC.DBEtc = "4" Then
            SQLst &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
         End If
         ' Runs only inside the create branch, so a table that already exists produces no
         ' statement at all.
         DB_EXECUTE(myCon, SQLst, DbName)
      End If
   End Sub

   ''' <summary>
   ''' Create-only, like F0805Create: four NOT NULL key columns, with every other column defaulting
   ''' to '' or NULL.
   ''' </summary>
   Private Sub F0901Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
      Dim SQLst = ""
      If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
         SQLst = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
         SQLst &= " f0901_simsachasu VARCHAR(8) NOT NULL, "
         SQLst &= " f0901_tymd VARCHAR(8) NOT NULL, "
         SQLst &= " f0901_jupsuno VARCHAR(8) NOT NULL, "
         SQLst &= " f0901_chilyun VARCHAR(3) NOT NULL, "
         SQLst &= " f0901_version VARCHAR(3) DEFAULT '', "
         SQLst &= " f0901_seosik VARCHAR(4) DEFAULT '', "

         SQLst &= " f0901_yoyangkiho VARCHAR(8) DEFAULT '', "
         SQLst &= " f0901_jiwoncode VARCHAR(2) DEFAULT '', "
         SQLst &= " f0901_mcnumber VARCHAR(5) DEFAULT '', "
         SQLst &= " f0901_chungguno VARCHAR(15) DEFAULT '', "
         SQLst &= " f0901_jupsuyear VARCHAR(4) DEFAULT '', "
         SQLst &= " f0901_bogubun VARCHAR(1) DEFAULT '', "

         SQLst &= " f0901_damdangbuseo VARCHAR(35) DEFAULT '', "
         SQLst &= " f0901_damdangjo VARCHAR(35) DEFAULT '', "
         SQLst &= " f0901_damdangja VARCHAR(35) DEFAULT '', "
         SQLst &= " f0901_damdangtel VARCHAR(20) DEFAULT '', "

         SQLst &= " f0901_chamgo TEXT, "
         ' The key has only four columns, so each combination of simsachasu, tymd, jupsuno and
         ' chilyun can hold one row.
         SQLst &= " PRIMARY KEY ( f0901_simsachasu, f0901_tymd, f0901_jupsuno, f0901_chilyun )) "

         If WSREC.DBEtc = "4" Then
            SQLst &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
         End If
         DB_EXECUTE(myCon, SQLst, DbName)
      End If
   End Sub

   ''' <summary>
   ''' Either upgrades an existing table by adding f0902_bhbonminus and f0902_whankumak2 when they
   ''' are absent, or creates the table with both already present. Either way the two paths end with
   ''' the same column set.
   ''' </summary>
   Private Sub F0902Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
      Dim SQLst = ""
      ' The schema is read once and kept. Both FieldExist checks below look at this snapshot,
      ' which was taken before any ALTER runs.
      Dim dtTemp As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

      ' A non-zero row count means the table exists, so this branch upgrades it instead of
      ' creating it.
      If dtTemp.Rows.Count <> 0 Then
         If FieldExist(dtTemp, "f0902_bhbonminus") = False Then
            SQLst = " ALTER TABLE " & DbName & "." & tbName & " "
            ' NOT NULL with no DEFAULT. On the ALTER, MySQL fills existing rows with the type's
            ' implicit value, 0 for DOUBLE.
            SQLst &= vbLf & " ADD f0902_bhbonminus DOUBLE NOT NULL "
            DB_EXECUTE(myCon, SQLst, DbName)
         End If
         ' This check is independent of the one above. A table missing both columns gets two
         ' separate ALTER statements, run in this order.
         If FieldExist(dtTemp, "f0902_whankumak2") = False Then
            SQLst = " ALTER TABLE " & DbName & "." & tbName & " "
            SQLst &= vbLf & " ADD f0902_whankumak2 DOUBLE DEFAULT 0 "
            DB_EXECUTE(myCon, SQLst, DbName)
         End If
      Else
         ' The vbLf pieces only add line breaks to the statement text. They do not change the SQL.
         SQLst = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
         SQLst &= vbLf & vbLf & " f0902_simsachasu VARCHAR(8) NOT NULL, "
         SQLst &= vbLf & " f0902_tymd VARCHAR(8) NOT NULL, "
         SQLst &= vbLf & " f0902_jupsuno VARCHAR(8) NOT NULL, "
         SQLst &= vbLf & " f0902_chilyun VARCHAR(3) NOT NULL, "
         SQLst &= vbLf & " f0902_gunsu INTEGER DEFAULT 0, "

         SQLst &= vbLf & " f0902_jokumak DOUBLE DEFAULT 0, "
         SQLst &= vbLf & " f0902_addkumak DOUBLE DEFAULT 0, "
         SQLst &= vbLf & " f0902_whankumak DOUBLE DEFAULT 0, "
         SQLst &= vbLf & " f0902_chungaddkumak DOUBLE DEFAULT 0, "
         SQLst &= vbLf & " f0902_bchungaddkumak DOUBLE DEFAULT 0, "

         SQLst &= vbLf & " f0902_chungguno VARCHAR(15) DEFAULT '', "
         ' Declared NOT NULL without DEFAULT, matching the ALTER path, so upgraded and newly
         ' created tables have the same definition for this column.
         SQLst &= vbLf & " f0902_bhbonminus DOUBLE NOT NULL, "
         SQLst &= vbLf & " f0902_whankumak2 DOUBLE DEFAULT 0, "
         SQLst &= vbLf & " PRIMARY KEY ( f0902_simsachasu, f0902_tymd, f0902_jupsuno, f0902_chilyun )) "

         ' The engine options start with vbLf, so they sit on their own line after the closing
         ' parenthesis of the column list.
         If WSREC.DBEtc = "4" Then
            SQLst &= vbLf & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
         End If
         DB_EXECUTE(myCon, SQLst, DbName)
      End If
   End Sub
   ''' <summary>
   ''' Same create-or-upgrade pattern as F0902Create, applied to f0903_bhbonminus and
   ''' f0903_whankumak2. The table adds f0903_milyun as a fifth key column.
   ''' </summary>
   Private Sub F0903Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
      Dim SQLst = ""
      Dim dtTemp As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

      ' Each ALTER below checks the same pre-ALTER snapshot in dtTemp. A column added by the first
      ' ALTER is therefore not re-read before the second check.
      If dtTemp.Rows.Count <> 0 Then
         If FieldExist(dtTemp, "f0903_bhbonminus") = False Then
            SQLst = " ALTER TABLE " & DbName & "." & tbName & " "
            SQLst &= vbLf & " ADD f0903_bhbonminus DOUBLE NOT NULL "
            DB_EXECUTE(myCon, SQLst, DbName)
         End If
         If FieldExist(dtTemp, "f0903_whankumak2") = False Then
            SQLst = " ALTER TABLE " & DbName & "." & tbName & " "
            SQLst &= vbLf & " ADD f0903_whankumak2 DOUBLE DEFAULT 0 "
            DB_EXECUTE(myCon, SQLst, DbName)
         End If
      Else
         SQLst = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
         SQLst &= vbLf & " f0903_simsachasu VARCHAR(8) NOT NULL, "
         SQLst &= vbLf & " f0903_tymd VARCHAR(8) NOT NULL, "
         SQLst &= vbLf & " f0903_jupsuno VARCHAR(8) NOT NULL, "
         SQLst &= vbLf & " f0903_chilyun VARCHAR(3) NOT NULL, "
         SQLst &= vbLf & " f0903_milyun VARCHAR(5) NOT NULL, "

         SQLst &= vbLf & " f0903_suname VARCHAR(50) DEFAULT '', "
         SQLst &= vbLf & " f0903_saupkiho VARCHAR(11) DEFAULT '', "
         SQLst &= vbLf & " f0903_jungno VARCHAR(20) DEFAULT '', "
         SQLst &= vbLf & " f0903_jongbl VARCHAR(1) DEFAULT '', "
         SQLst &= vbLf & " f0903_damdangjo VARCHAR(2) DEFAULT '', "

         SQLst &= vbLf & " f0903_addkumak DOUBLE DEFAULT 0, "
         SQLst &= vbLf & " f0903_whankumak DOUBLE DEFAULT 0, "
         SQLst &= vbLf & " f0903_chungaddkumak DOUBLE DEFAULT 0, "
         SQLst &= vbLf & " f0903_bchungaddkumak DOUBLE DEFAULT 0, "
         SQLst &= vbLf & " f0903_bigo TEXT, "

         SQLst &= vbLf & " f0903_gongsang VARCHAR(1) DEFAULT '', "
         ' Placed at the end of the column list, which is also where the ALTER path appends it on
         ' older tables. Both paths therefore give the same column order.
         SQLst &= vbLf & " f0903_bhbonminus DOUBLE NOT NULL, "
         SQLst &= vbLf & " f0903_whankumak2 DOUBLE DEFAULT 0, "
         ' Adding milyun to the key lets one simsachasu/tymd/jupsuno/chilyun combination hold
         ' several rows, one for each milyun value.
         SQLst &= vbLf & " PRIMARY KEY ( f0903_simsachasu, f0903_tymd, f0903_jupsuno, f0903_chilyun, f0903_milyun )) "

         If WSREC.DBEtc = "4" Then
            SQLst &= vbLf & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
         End If
         DB_EXECUTE(myCon, SQLst, DbName)
      End If
   End Sub
   ''' <summary>
   ''' The upgrade path here changes the primary key itself. When f0904_dup is absent, it adds the
   ''' column and rebuilds the key to include it.
   ''' </summary>
   Private Sub F0904Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
      Dim SQLst = ""
      Dim dtTemp As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

      If dtTemp.Rows.Count <> 0 Then
         ' f0904_dup being absent is the only trigger. A table that already has it gets no ALTER,
         ' even if its key differs.
         If FieldExist(dtTemp, "f0904_dup") = False Then
            SQLst = " ALTER TABLE " & DbName & "." & tbName & " "
            ' Dropping the key, adding the column and re-adding the key happen in one ALTER
            ' statement. The table is never seen with a partial key.
            SQLst &= " DROP PRIMARY KEY, "
            ' AFTER f0904_julno places dup right after julno, matching the create path's column
            ' order. Existing rows get the implicit value 0, so an old key such as (…, julno
            ' '0001') becomes (…, '0001', 0) and stays unique.
            SQLst &= " ADD f0904_dup INTEGER NOT NULL AFTER f0904_julno, "
            ' The rebuilt key lists the same eight columns in the same order as the create branch
            ' below.
            SQLst &= " ADD PRIMARY KEY ( f0904_simsachasu, f0904_tymd, f0904_jupsuno, f0904_chilyun, f0904_milyun, f0904_gyobu, f0904_julno, f0904_dup ) "
            DB_EXECUTE(myCon, SQLst, DbName)
         End If
      Else
         SQLst = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
         SQLst &= " f0904_simsachasu VARCHAR(8) NOT NULL, "
         SQLst &= " f0904_tymd VARCHAR(8) NOT NULL, "
         SQLst &= " f0904_jupsuno VARCHAR(8) NOT NULL, "
         SQLst &= " f0904_chilyun VARCHAR(3) NOT NULL, "
         SQLst &= " f0904_milyun VARCHAR(5) NOT NULL, "

         SQLst &= " f0904_gyobu VARCHAR(13) NOT NULL, "
         SQLst &= " f0904_julno VARCHAR(4) NOT NULL, "
         SQLst &= " f0904_dup INTEGER NOT NULL, "

         SQLst &= " f0904_sayu VARCHAR(2) DEFAULT '', "
         ' htoyak and ilto are FLOAT (single precision) in this table, while F0805Create and
         ' F0905Create declare their columns of the same names as DOUBLE.
         SQLst &= " f0904_htoyak FLOAT DEFAULT 0, "
         SQLst &= " f0904_ilto FLOAT DEFAULT 0, "
         SQLst &= " f0904_chongto INTEGER DEFAULT 0, "
         SQLst &= " f0904_jokumak DOUBLE DEFAULT 0, "

         SQLst &= " f0904_ycode VARCHAR(9) DEFAULT '', "
         SQLst &= " f0904_phamkiho VARCHAR(8) DEFAULT '', "
         SQLst &= " f0904_phammyung VARCHAR(50) DEFAULT '', "
         SQLst &= " f0904_phamjupsuno VARCHAR(7) DEFAULT '', "
         SQLst &= " f0904_phamjupsuyear VARCHAR(4) DEFAULT '', "

         SQLst &= " f0904_phammilyun VARCHAR(5) DEFAULT '', "
         SQLst &= " f0904_bigo TEXT, "
         SQLst &= " f0904_sebusayu VARCHAR(2) DEFAULT '', "
         SQLst &= " PRIMARY KEY ( f0904_simsachasu, f0904_tymd, f0904_jupsuno, f0904_chilyun, f0904_milyun, f0904_gyobu, f0904_julno, f0904_dup )) "

         If WSREC.DBEtc = "4" Then
            SQLst &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
         End If
         DB_EXECUTE(myCon, SQLst, DbName)
      End If
   End Sub
   ''' <summary>
   ''' Create-only: an existing table is never altered. Its eight-column key mirrors the dup-based
   ''' key used by F0904Create.
   ''' </summary>
   Private Sub F0905Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
      Dim SQLst = ""
      If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
         SQLst = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
         SQLst &= " f0905_simsachasu VARCHAR(8) NOT NULL, "
         SQLst &= " f0905_tymd VARCHAR(8) NOT NULL, "
         SQLst &= " f0905_jupsuno VARCHAR(8) NOT NULL, "
         SQLst &= " f0905_chilyun VARCHAR(3) NOT NULL, "
         SQLst &= " f0905_milyun VARCHAR(5) NOT NULL, "
         SQLst &= " f0905_gyobu VARCHAR(13) NOT NULL, "
         SQLst &= " f0905_julno VARCHAR(4) NOT NULL, "
         ' As in F0904, f0905_dup is the final key column. It separates rows that are otherwise
         ' identical across the other seven key columns.
         SQLst &= " f0905_dup INTEGER NOT NULL, "

         SQLst &= " f0905_phamkiho VARCHAR(8) DEFAULT '', "
         SQLst &= " f0905_phammyung VARCHAR(50) DEFAULT '', "
         SQLst &= " f0905_phamjupsuno VARCHAR(7) DEFAULT '', "
         SQLst &= " f0905_phamjupsuyear VARCHAR(4) DEFAULT '', "
         SQLst &= " f0905_phammilyun VARCHAR(5) DEFAULT '', "
         SQLst &= " f0905_sayu VARCHAR(6) DEFAULT '', "
         SQLst &= " f0905_htoyak DOUBLE DEFAULT 0, "
         SQLst &= " f0905_ilto DOUBLE DEFAULT 0, "
         SQLst &= " f0905_chongto INTEGER DEFAULT 0, "
         SQLst &= " f0905_kumak DOUBLE DEFAULT 0, "

         SQLst &= " f0905_ycode VARCHAR(9) DEFAULT '', "
         SQLst &= " f0905_bigo TEXT, "
         SQLst &= " PRIMARY KEY ( f0905_simsachasu, f0905_tymd, f0905_jupsuno, f0905_chilyun, f0905_milyun, f0905_gyobu, f0905_julno, f0905_dup )) "

         If WSREC.DBEtc = "4" Then
            SQLst &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
         End If
         DB_EXECUTE(myCon, SQLst, DbName)
      End If
   End Sub
   ''' <summary>
   ''' Create-only table with a four-column key. f1101_damdangtim defaults to '', and f1101_chamgo
   ''' is nullable TEXT.
   ''' </summary>
   Private Sub F1101Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
      Dim SQLst = ""
      If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
         SQLst = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
         SQLst &= " f1101_snum VARCHAR(4) NOT NULL, "
         SQLst &= " f1101_tnum VARCHAR(12) NOT NULL, "
         SQLst &= " f1101_version VARCHAR(3) NOT NULL, "
         SQLst &= " f1101_yoyangnum VARCHAR(8) NOT NULL, "
         SQLst &= " f1101_damdangtim VARCHAR(4) DEFAULT '', "
         SQLst &= " f1101_chamgo TEXT, "
         ' The key order (snum, tnum, yoyangnum, version) differs from the declaration order.
         ' Index prefix lookups follow this key order, not the order the columns are listed.
         SQLst &= " PRIMARY KEY ( f1101_snum, f1101_tnum, f1101_yoyangnum, f1101_version )) "

         If WSREC.DBEtc = "4" Then
            SQLst &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
         End If
         DB_EXECUTE(myCon, SQLst, DbName)
      End If
   End Sub

   ''' <summary>
   ''' Create-only. The key leads with tnum, then singubun, sinnum and julnum.
   ''' </summary>
   Private Sub F1102Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
      Dim SQLst = ""
      If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
         SQLst = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
         SQLst &= " f1102_tnum VARCHAR(12) NOT NULL, "
         SQLst &= " f1102_sinnum VARCHAR(12) NOT NULL, "
         SQLst &= " f1102_singubun VARCHAR(1) NOT NULL, "
         SQLst &= " f1102_julnum VARCHAR(3) NOT NULL, "
         SQLst &= " f1102_jojegubun VARCHAR(1) DEFAULT '', "
         SQLst &= " f1102_angubun VARCHAR(1) DEFAULT '', "
         SQLst &= " f1102_singocode VARCHAR(8) DEFAULT '', "
         SQLst &= " f1102_pumname VARCHAR(140) DEFAULT '', "

         ' Both TEXT columns have no DEFAULT, so they are NULL when an insert omits them.
         SQLst &= " f1102_anneyuk TEXT, "
         SQLst &= " f1102_janeyuk TEXT, "
         SQLst &= " f1102_guib VARCHAR(7) DEFAULT '', "
         ' The key puts singubun before sinnum, the reverse of the declaration order. F1103Create
         ' uses the same four-column key layout.
         SQLst &= " PRIMARY KEY ( f1102_tnum, f1102_singubun, f1102_sinnum, f1102_julnum )) "
         If WSREC.DBEtc = "4" Then
            SQLst &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
         End If
         DB_EXECUTE(myCon, SQLst, DbName)
      End If
   End Sub

   ''' <summary>
   ''' Create-only table with the same four key columns and key order as F1102Create, plus one
   ''' optional column.
   ''' </summary>
   Private Sub F1103Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
      Dim SQLst = ""
      If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
         SQLst = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
         SQLst &= " f1103_tnum VARCHAR(12) NOT NULL, "
         SQLst &= " f1103_sinnum VARCHAR(12) NOT NULL, "
         SQLst &= " f1103_singubun VARCHAR(1) NOT NULL, "
         SQLst &= " f1103_julnum VARCHAR(3) NOT NULL, "
         SQLst &= " f1103_jagubun VARCHAR(3) DEFAULT '', "
         SQLst &= " PRIMARY KEY ( f1103_tnum, f1103_singubun, f1103_sinnum, f1103_julnum )) "
         If WSREC.DBEtc = "4" Then
            SQLst &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
         End If
         DB_EXECUTE(myCon, SQLst, DbName)
      End If
   End Sub

   ''' <summary>
   ''' Upgrades an existing table by adding f1301_tongboja when it is missing. Otherwise it creates
   ''' the table with that column already last in the list.
   ''' </summary>
   Private Sub F1301Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
      Dim SQLst = ""
      Dim dtTemp As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

      If dtTemp.Rows.Count <> 0 Then
         ' The added column is nullable with DEFAULT ''. Existing rows receive '' and need no
         ' backfill.
         If FieldExist(dtTemp, "f1301_tongboja") = False Then
            SQLst = " ALTER TABLE " & DbName & "." & tbName & " "
            SQLst &= " ADD f1301_tongboja VARCHAR(35) DEFAULT '' "
            DB_EXECUTE(myCon, SQLst, DbName)
         End If
      Else
         SQLst = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
         SQLst &= " f1301_jchasu VARCHAR(8) NOT NULL, "
         SQLst &= " f1301_tymd VARCHAR(8) NOT NULL, "
         SQLst &= " f1301_seosik VARCHAR(4) NOT NULL, "

         SQLst &= " f1301_jupsuno VARCHAR(8) NOT NULL, "
         SQLst &= " f1301_chilyun VARCHAR(3) NOT NULL, "
         SQLst &= " f1301_version VARCHAR(3) DEFAULT '', "
         SQLst &= " f1301_eymd VARCHAR(8) DEFAULT '', "
         SQLst &= " f1301_yoyangkiho VARCHAR(8) DEFAULT '', "

         SQLst &= " f1301_yoyangname VARCHAR(50) DEFAULT '', "
         SQLst &= " f1301_jiwoncode VARCHAR(2) DEFAULT '', "
         SQLst &= " f1301_simsachasu VARCHAR(8) DEFAULT '', "
         SQLst &= " f1301_chungguno VARCHAR(12) DEFAULT '', "
         SQLst &= " f1301_bojonggubun VARCHAR(1) DEFAULT '', "
         SQLst &= " f1301_docunumber VARCHAR(60) DEFAULT '', "
         SQLst &= " f1301_damdangbuseo VARCHAR(35) DEFAULT '', "
         SQLst &= " f1301_damdangja VARCHAR(35) DEFAULT '', "
         SQLst &= " f1301_damdangtel VARCHAR(20) DEFAULT '', "

         SQLst &= " f1301_chamgo TEXT, "
         ' Listed last, in the same position the ALTER path appends it, so both paths produce the
         ' same column order.
         SQLst &= " f1301_tongboja VARCHAR(35) DEFAULT '', "
         SQLst &= " PRIMARY KEY ( f1301_jchasu, f1301_tymd, f1301_seosik, f1301_jupsuno, f1301_chilyun )) "
         If WSREC.DBEtc = "4" Then
            SQLst &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
         End If
         DB_EXECUTE(myCon, SQLst, DbName)
      End If
   End Sub

   ''' <summary>
   ''' When the table exists, f1302_docno alone decides whether five columns are added in one ALTER.
   ''' When it is absent, the table is created with all five.
   ''' </summary>
   Private Sub F1302Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
      Dim SQLst = ""
      Dim dtTemp As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

      If dtTemp.Rows.Count <> 0 Then
         ' Only f1302_docno is tested. Its presence is taken to mean the other four columns added
         ' by the same statement are present too.
         If FieldExist(dtTemp, "f1302_docno") = False Then
            SQLst = " ALTER TABLE " & DbName & "." & tbName & " "
            SQLst &= " ADD f1302_docno VARCHAR(60) DEFAULT '', "
            SQLst &= " ADD f1302_docenddate VARCHAR(8) DEFAULT '', "
            SQLst &= " ADD f1302_damdangbuseo VARCHAR(35) DEFAULT '', "
            SQLst &= " ADD f1302_damdangja VARCHAR(35) DEFAULT '', "
            SQLst &= " ADD f1302_damdangtel VARCHAR(20) DEFAULT '' "
            DB_EXECUTE(myCon, SQLst, DbName)
         End If
      Else
         ' The key has six columns, ending with f1302_yeonno, so each yeonno under one
         ' jchasu/tymd/seosik/jupsuno/chilyun combination is its own row.
         SQLst = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
         SQLst &= " f1302_jchasu VARCHAR(8) NOT NULL, "
         SQLst &= " f1302_tymd VARCHAR(8) NOT NULL, "
         SQLst &= " f1302_seosik VARCHAR(4) NOT NULL, "
         SQLst &= " f1302_jupsuno VARCHAR(8) NOT NULL, "
         SQLst &= " f1302_chilyun VARCHAR(3) NOT NULL, "
         SQLst &= " f1302_yeonno VARCHAR(10) NOT NULL, "
         SQLst &= " f1302_kumak DOUBLE DEFAULT 0, "
         SQLst &= " f1302_reason TEXT, "
         SQLst &= " f1302_chamgo TEXT, "

         SQLst &= " f1302_docno VARCHAR(60) DEFAULT '', "
         SQLst &= " f1302_docenddate VARCHAR(8) DEFAULT '', "
         SQLst &= " f1302_damdangbuseo VARCHAR(35) DEFAULT '', "
         SQLst &= " f1302_damdangja VARCHAR(35) DEFAULT '', "
         SQLst &= " f1302_damdangtel VARCHAR(20) DEFAULT '', "

         SQLst &= " PRIMARY KEY ( f1302_jchasu, f1302_tymd, f1302_seosik, f1302_jupsuno, f1302_chilyun, f1302_yeonno )) "
         If WSREC.DBEtc = "4" Then
            SQLst &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
         End If
         DB_EXECUTE(myCon, SQLst, DbName)
      End If
   End Sub

   ''' <summary>
   ''' Upgrades existing tables in two independent steps, or creates the table with all six added
   ''' columns already in place.
   ''' </summary>
   Private Sub F1303Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
      Dim SQLst = ""
      Dim dtTemp As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
      If dtTemp.Rows.Count <> 0 Then
         ' The presence of f1303_kumak1 gates both kumak1 and kumak2, which are added together in
         ' one statement.
         If FieldExist(dtTemp, "f1303_kumak1") = False Then
            SQLst = " ALTER TABLE " & DbName & "." & tbName & " "
            SQLst &= " ADD f1303_kumak1 DOUBLE DEFAULT 0, "
            SQLst &= " ADD f1303_kumak2 DOUBLE DEFAULT 0 "
            DB_EXECUTE(myCon, SQLst, DbName)
         End If
         ' The presence of f1303_jiwonchaek gates four columns. A table missing both groups
         ' receives the kumak pair first, then these four, each checked against the original
         ' snapshot.
         If FieldExist(dtTemp, "f1303_jiwonchaek") = False Then
            SQLst = " ALTER TABLE " & DbName & "." & tbName & " "
            SQLst &= " ADD f1303_jiwonchaek DOUBLE DEFAULT 0, "
            SQLst &= " ADD f1303_sangchaek DOUBLE DEFAULT 0, "
            SQLst &= " ADD f1303_jangchaek DOUBLE DEFAULT 0, "
            SQLst &= " ADD f1303_jkumak DOUBLE DEFAULT 0 "
            DB_EXECUTE(myCon, SQLst, DbName)
         End If
      Else
         SQLst = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

         SQLst &= " f1303_jchasu VARCHAR(8) NOT NULL, "
         SQLst &= " f1303_tymd VARCHAR(8) NOT NULL, "
         SQLst &= " f1303_seosik VARCHAR(4) NOT NULL, "

         SQLst &= " f1303_jupsuno VARCHAR(8) NOT NULL, "
         SQLst &= " f1303_chilyun VARCHAR(3) NOT NULL, "
         SQLst &= " f1303_yeonno VARCHAR(10) NOT NULL, "
         SQLst &= " f1303_milyun VARCHAR(5) NOT NULL, "
         SQLst &= " f1303_suname VARCHAR(50) DEFAULT '', "
         SQLst &= " f1303_kumak DOUBLE DEFAULT 0, "
         SQLst &= " f1303_chamgo TEXT, "

         SQLst &= " f1303_kumak1 DOUBLE DEFAULT 0, "
         SQLst &= " f1303_kumak2 DOUBLE DEFAULT 0, "
         SQLst &= " f1303_jiwonchaek DOUBLE DEFAULT 0, "
         SQLst &= " f1303_sangchaek DOUBLE DEFAULT 0, "
         SQLst &= " f1303_jangchaek DOUBLE DEFAULT 0, "
         SQLst &= " f1303_jkumak DOUBLE DEFAULT 0, "
         SQLst &= " PRIMARY KEY ( f1303_jchasu, f1303_tymd, f1303_seosik, f1303_jupsuno, f1303_chilyun, f1303_yeonno, f1303_milyun )) "

         If WSREC.DBEtc = "4" Then
            SQLst &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
         End If
         DB_EXECUTE(myCon, SQLst, DbName)
      End If

   End Sub


   ''' <summary>
   ''' Create-only table keyed on three NOT NULL columns. The other columns are optional, either
   ''' defaulting to '' or nullable TEXT.
   ''' </summary>
   Private Sub H0601Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
      Dim SQLst = ""
      If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
         SQLst = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
         SQLst &= " h0601_sinnum VARCHAR(12) NOT NULL, "
         SQLst &= " h0601_snum VARCHAR(4) NOT NULL, "
         SQLst &= " h0601_yoyangnum VARCHAR(8) NOT NULL, "

         SQLst &= " h0601_damdangname VARCHAR(20) DEFAULT '', "
         SQLst &= " h0601_chonggunsu VARCHAR(4) DEFAULT '', "
         SQLst &= " h0601_chamgo TEXT, "
         SQLst &= " PRIMARY KEY ( h0601_sinnum, h0601_snum, h0601_yoyangnum )) "

         If WSREC.DBEtc = "4" Then
            SQLst &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
         End If
         DB_EXECUTE(myCon, SQLst, DbName)
      End If

   End Sub

   ''' <summary>
   ''' Create-only table keyed on sinnum, singubun and julnum. This is the same three-column pattern
   ''' H0603Create extends with chart.
   ''' </summary>
   Private Sub H0602Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
      Dim SQLst = ""
      If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
         SQLst = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
         SQLst &= " h0602_sinnum VARCHAR(12) NOT NULL, "

         SQLst &= " h0602_singubun VARCHAR(1) NOT NULL, "
         SQLst &= " h0602_julnum VARCHAR(3) NOT NULL, "
         SQLst &= " h0602_code  VARCHAR(8) DEFAULT '', "
         SQLst &= " h0602_pumcode VARCHAR(9) DEFAULT '', "
         SQLst &= " h0602_myung VARCHAR(140) DEFAULT '', "
         SQLst &= " h0602_size VARCHAR(140) DEFAULT '', "
         SQLst &= " h0602_danwi VARCHAR(70) DEFAULT '', "

         SQLst &= " h0602_saupnum VARCHAR(17) DEFAULT '', "
         SQLst &= " h0602_sangho VARCHAR(35) DEFAULT '', "

         SQLst &= " h0602_sungubun VARCHAR(1) DEFAULT '', "
         SQLst &= " h0602_ibymd VARCHAR(8) DEFAULT '', "

         ' These three DOUBLE columns have neither DEFAULT nor NOT NULL. Omitted values are stored
         ' as NULL, not 0.
         SQLst &= " h0602_ibsu DOUBLE, "
         SQLst &= " h0602_ibdanga DOUBLE, "
         SQLst &= " h0602_gdanga DOUBLE, "
         SQLst &= " PRIMARY KEY ( h0602_sinnum, h0602_singubun, h0602_julnum )) "

         If WSREC.DBEtc = "4" Then
            SQLst &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
         End If
         DB_EXECUTE(myCon, SQLst, DbName)
      End If
   End Sub

   ''' <summary>
   ''' Either upgrades an existing table by adding h0603_enctype and redefining h0603_jumin, or
   ''' creates the table with both already in their current form.
   ''' </summary>
   Private Sub H0603Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
      Dim SQLst = ""
      Dim dtTemp As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

      If dtTemp.Rows.Count <> 0 Then
         ' Only a missing h0603_enctype triggers the upgrade. The MODIFY of h0603_jumin runs only
         ' in that same statement, never on its own.
         If FieldExist(dtTemp, "h0603_enctype") = False Then
            ' Unlike every other statement in this file, this ALTER names the table without the
            ' DbName prefix. The table it acts on is therefore resolved from the connection's
            ' current database.
            SQLst = " ALTER TABLE " & tbName & " "
            SQLst &= " ADD h0603_enctype VARCHAR(1) DEFAULT 'Y', "
            ' The MODIFY sets h0603_jumin to VARCHAR(48) NOT NULL. The create branch below
            ' declares the same length but as nullable with DEFAULT '', so the two paths differ in
            ' nullability.
            SQLst &= " MODIFY h0603_jumin VARCHAR(48) NOT NULL "
            DB_EXECUTE(myCon, SQLst, DbName)
         End If
      Else
         SQLst = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
         SQLst &= " h0603_sinnum VARCHAR(12) NOT NULL, "

         SQLst &= " h0603_singubun VARCHAR(1) NOT NULL, "
         SQLst &= " h0603_julnum VARCHAR(3) NOT NULL, "
         SQLst &= " h0603_chart VARCHAR(8) NOT NULL, "

         SQLst &= " h0603_jumin VARCHAR(48) DEFAULT '', "
         SQLst &= " h0603_suname VARCHAR(50) DEFAULT '', "
         SQLst &= " h0603_useymd VARCHAR(8) DEFAULT '', "

         ' Defaults to 'Y' both here and in the ALTER path. Rows that existed before the column
         ' was added also read 'Y'.
         SQLst &= " h0603_enctype VARCHAR(1) DEFAULT 'Y', "
         SQLst &= " PRIMARY KEY ( h0603_sinnum, h0603_singubun, h0603_julnum, h0603_chart )) "

         If WSREC.DBEtc = "4" Then
            SQLst &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
         End If
         DB_EXECUTE(myCon, SQLst, DbName)
      End If
   End Sub

End Class
