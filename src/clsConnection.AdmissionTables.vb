' Creates or upgrades four MySQL tables whose columns carry the prefixes dm_, it_, ch_ and bsh_,
' building each DDL statement by string concatenation and passing it to DB_EXECUTE together with
' the database name. Each routine first reads the table's schema through TableSchema_SetDataTable
' into one DataTable. An empty result means the table is absent, and a single CREATE TABLE IF NOT
' EXISTS builds it in its latest layout. Otherwise the it_, ch_ and bsh_ routines walk a fixed
' series of ALTER steps, each guarded by a check against that one schema snapshot, so a table at
' an earlier stage is brought up to the CREATE layout. The only outside state read is WSREC.DBEtc,
' which adds table options on the CREATE path.
Option Strict Off
Option Explicit On

Imports cspModCommon.clsCommon
Imports cspVarSetup.clsVarSetup
Imports MySql.Data.MySqlClient
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports excel = GrapeCity.Spreadsheet
Imports System.Linq
Imports System.Data.OracleClient
Imports System.Data.SqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Builds the dm_ table keyed on dm_code, but only when the schema lookup returns no rows.
    ''' There is no upgrade branch, so a change to this column list reaches only tables created
    ''' after the change, never a dm_ table that already exists.
    ''' </summary>
    Private Sub DmCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim sdt As New DataTable

        ' The New DataTable above is replaced by the lookup's result. Only its row count is used
        ' in this routine.
        sdt = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' Row count zero is the only test. An existing table is left untouched even if its columns
        ' differ from the list below.
        If sdt.Rows.Count = 0 Then
            ' IF NOT EXISTS turns the statement into a no-op if the table is already there even
            ' though the lookup returned no rows.
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql = Sql & " dm_code VARCHAR(10)  NOT NULL , "
            Sql = Sql & " dm_name VARCHAR(50) DEFAULT '', "
            Sql = Sql & " dm_birth VARCHAR(8) DEFAULT '', "
            Sql = Sql & " dm_jikmyung VARCHAR(100) DEFAULT '', "
            Sql = Sql & " dm_jiktel VARCHAR(20) DEFAULT '', "
            Sql = Sql & " dm_jikfax VARCHAR(20) DEFAULT '', "
            Sql = Sql & " dm_jikpost VARCHAR(6) DEFAULT '', "
            Sql = Sql & " dm_jikjuso VARCHAR(200) DEFAULT '', "
            Sql = Sql & " dm_jikbunji VARCHAR(100) DEFAULT '', "
            Sql = Sql & " dm_hometel VARCHAR(20) DEFAULT '', "
            Sql = Sql & " dm_homepost VARCHAR(6) DEFAULT '', "
            Sql = Sql & " dm_homejuso VARCHAR(200) DEFAULT '', "
            Sql = Sql & " dm_homebunji VARCHAR(100) DEFAULT '', "
            Sql = Sql & " dm_hoching VARCHAR(10) DEFAULT '', "
            Sql = Sql & " dm_balgubun VARCHAR(1) DEFAULT '', "
            Sql = Sql & " dm_chamgo VARCHAR(255) DEFAULT '', "
            Sql = Sql & " dm_user VARCHAR(20) DEFAULT '', "
            Sql = Sql & " dm_hptel VARCHAR(20) DEFAULT '', "
            Sql = Sql & " dm_email VARCHAR(60) DEFAULT '', "
            Sql = Sql & " dm_etc1 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " dm_etc2 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " dm_etc3 VARCHAR(255) DEFAULT '', "
            ' dm_code is the only NOT NULL column and the sole primary key column, so inserting a
            ' code that is already stored fails instead of adding a second row.
            Sql = Sql & " PRIMARY KEY ( dm_code ))  "
            ' The engine options are appended after the closing parenthesis of the column list,
            ' where MySQL expects table options. They are applied only when the table is created
            ' here.
            If WSREC.DBEtc = "4" Then
                Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Sql, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the admission table, or brings an existing one up to the current column set. The
    ''' upgrade steps run in order, and each is skipped once its sentinel column is present. Running
    ''' this again on a current table issues no DDL.
    ''' </summary>
    Private Sub ItCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim sdt As New DataTable

        ' The schema is read once, so every guard below tests the table as it stood before this
        ' call. Each step adds columns that no other step touches, and no step changes it_group,
        ' so an earlier step never makes a later guard give the wrong answer within the same call.
        sdt = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' A non-empty schema means the table exists, so only the upgrade steps run. The CREATE
        ' branch is reached only when the lookup returned no rows.
        If sdt.Rows.Count <> 0 Then
            ' The it_auto sentinel marks the oldest layout. This single statement moves the key to
            ' a new it_auto column and adds it_dc, the date and user columns, the three MEDIUMBLOB
            ' and three TEXT columns, and it_etc11 to it_etc15.
            If FieldExist(sdt, "it_auto") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The old primary key is dropped in the same statement that adds it_auto. MySQL
                ' requires an AUTO_INCREMENT column to be part of a key and allows only one
                ' primary key, so PRIMARY KEY ( it_auto ) is also added in this statement.
                Sql = Sql & " DROP PRIMARY KEY, "
                Sql = Sql & " DROP INDEX itindex, "
                ' Adding an AUTO_INCREMENT column numbers the existing rows 1, 2, 3 and so on.
                ' FIRST places it_auto in column position one, as in the CREATE layout.
                Sql = Sql & " ADD it_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                ' Existing rows all receive the default '0' for it_dc, the last column of both
                ' indexes added below.
                Sql = Sql & " ADD it_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                Sql = Sql & " ADD it_indate VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD it_update VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD it_dcdate VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD it_upuser VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD it_dcuser VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD it_insign MEDIUMBLOB, "
                Sql = Sql & " ADD it_upsign MEDIUMBLOB, "
                Sql = Sql & " ADD it_dcsign MEDIUMBLOB, "
                Sql = Sql & " ADD it_incert TEXT, "
                Sql = Sql & " ADD it_upcert TEXT, "
                Sql = Sql & " ADD it_dccert TEXT, "
                Sql = Sql & " ADD it_etc11 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD it_etc12 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD it_etc13 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD it_etc14 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD it_etc15 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD PRIMARY KEY ( it_auto ), "
                ' itindex is re-added under the name dropped above, now ending in it_dc, which
                ' exists only because this statement adds it. emritindex is new. Both match the
                ' index definitions in the CREATE branch.
                Sql = Sql & " ADD INDEX emritindex ( it_chart, it_ibymd, it_dc ), "
                Sql = Sql & " ADD INDEX itindex ( it_chart, it_ibymd, it_saup, it_fymd, it_dc ) "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
            ' Changing it_jumin to VARCHAR(48) NOT NULL shares a guard with the new it_enctype
            ' column, so the two changes are applied together or skipped together. Existing rows
            ' get 'Y' from the it_enctype default.
            If FieldExist(sdt, "it_enctype") = False Then
                Sql = " ALTER TABLE " & tbName & " "
                Sql = Sql & " ADD it_enctype VARCHAR(1) DEFAULT 'Y', "
                Sql = Sql & " MODIFY it_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
            ' it_sex has no guard of its own. The step depends on it_sex being absent whenever
            ' it_birthday is absent.
            If FieldExist(sdt, "it_birthday") = False Then
                Sql = " ALTER TABLE " & tbName & " "
                Sql = Sql & " ADD it_birthday VARCHAR(8) DEFAULT '', "
                Sql = Sql & " ADD it_sex VARCHAR(1) DEFAULT '' "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
            ' it_highrisk is the only column checked for this group of six. it_etc16 to it_etc20
            ' are assumed absent whenever it is.
            If FieldExist(sdt, "it_highrisk") = False Then
                Sql = " ALTER TABLE " & tbName & " "
                Sql = Sql & " ADD it_highrisk VARCHAR(1) DEFAULT '0', "
                Sql = Sql & " ADD it_etc16 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD it_etc17 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD it_etc18 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD it_etc19 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD it_etc20 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
            ' it_guardianname alone is checked for all four guardian columns.
            If FieldExist(sdt, "it_guardianname") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql = Sql & " ADD it_guardianname VARCHAR(50) DEFAULT '', "
                Sql = Sql & " ADD it_guardiantel VARCHAR(30) DEFAULT '', "
                Sql = Sql & " ADD it_guardianname2 VARCHAR(50) DEFAULT '', "
                Sql = Sql & " ADD it_guardiantel2 VARCHAR(30) DEFAULT '' "
                DB_EXECUTE(myCon, Sql, DbName)
            End If

            ' This runs whenever FieldTypeExist returns True for VARCHAR(2). It sets it_group to
            ' VARCHAR(10), the same width the CREATE branch uses. Applying MODIFY with an
            ' unchanged definition again leaves the data as it is.
            If FieldTypeExist(sdt, "it_group", "VARCHAR(2)") = True Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql = Sql & " MODIFY it_group VARCHAR(10) DEFAULT '' "
                DB_EXECUTE(myCon, Sql, DbName)
            End If

            ' it_etc21 is the last step. Every column these steps add also appears in the CREATE
            ' list, so an upgraded table and a new one carry the same set of columns.
            If FieldExist(sdt, "it_etc21") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql = Sql & " ADD it_etc21 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, Sql, DbName)
            End If

        Else
            ' Builds the table directly in its latest layout. On a later call, each sentinel
            ' column is found, and it_group is already VARCHAR(10), so every guard above is false.
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' it_auto is the surrogate primary key. it_chart, it_ibymd and it_saup are NOT NULL
            ' and lead itindex, and it_dc, also NOT NULL, ends both secondary indexes.
            Sql = Sql & " it_auto BIGINT NOT NULL AUTO_INCREMENT, "
            Sql = Sql & " it_chart VARCHAR(8) NOT NULL, "
            Sql = Sql & " it_ibymd VARCHAR(8) NOT NULL, "
            Sql = Sql & " it_ibtime VARCHAR(8) DEFAULT '', "
            Sql = Sql & " it_saup VARCHAR(2) NOT NULL, "
            Sql = Sql & " it_fymd VARCHAR(8) DEFAULT '', "
            Sql = Sql & " it_jinchal VARCHAR(2) DEFAULT '', "
            Sql = Sql & " it_chojae VARCHAR(2) DEFAULT '', "
            Sql = Sql & " it_gubun VARCHAR(1) DEFAULT '', "
            Sql = Sql & " it_suname VARCHAR(50) DEFAULT '', "
            Sql = Sql & " it_jumin VARCHAR(48) DEFAULT '', "
            Sql = Sql & " it_teymd VARCHAR(8) DEFAULT '', "
            Sql = Sql & " it_tetime VARCHAR(9) DEFAULT '', "
            Sql = Sql & " it_bscode VARCHAR(9) DEFAULT '', "
            Sql = Sql & " it_chamoney VARCHAR(8) DEFAULT '', "
            Sql = Sql & " it_sikdae VARCHAR(8) DEFAULT '', "
            Sql = Sql & " it_doload VARCHAR(1) DEFAULT '', "
            Sql = Sql & " it_ibload VARCHAR(1) DEFAULT '', "
            Sql = Sql & " it_chamgo VARCHAR(255) DEFAULT '', "
            Sql = Sql & " it_gongsang VARCHAR(1) DEFAULT '', "
            Sql = Sql & " it_gongje VARCHAR(1) DEFAULT '', "
            Sql = Sql & " it_drgcode VARCHAR(8) DEFAULT '', "
            Sql = Sql & " it_tedaegi VARCHAR(1) DEFAULT '', "
            Sql = Sql & " it_username VARCHAR(20) DEFAULT '', "
            Sql = Sql & " it_etc1 VARCHAR(50) DEFAULT '', "
            Sql = Sql & " it_etc2 VARCHAR(50) DEFAULT '', "
            Sql = Sql & " it_etc3 VARCHAR(50) DEFAULT '', "
            Sql = Sql & " it_etc4 VARCHAR(50) DEFAULT '', "
            Sql = Sql & " it_etc5 VARCHAR(50) DEFAULT '', "
            Sql = Sql & " it_ing VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " it_np VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " it_group VARCHAR(10) DEFAULT '', "
            Sql = Sql & " it_sanggubun VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " it_sangkumak DOUBLE DEFAULT 0, "
            Sql = Sql & " it_etc6 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " it_etc7 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " it_etc8 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " it_etc9 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " it_etc10 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " it_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            Sql = Sql & " it_indate VARCHAR(20) DEFAULT '', "
            Sql = Sql & " it_update VARCHAR(20) DEFAULT '', "
            Sql = Sql & " it_dcdate VARCHAR(20) DEFAULT '', "
            Sql = Sql & " it_upuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " it_dcuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " it_insign MEDIUMBLOB, "
            Sql = Sql & " it_upsign MEDIUMBLOB, "
            Sql = Sql & " it_dcsign MEDIUMBLOB, "
            Sql = Sql & " it_incert TEXT, "
            Sql = Sql & " it_upcert TEXT, "
            Sql = Sql & " it_dccert TEXT, "
            Sql = Sql & " it_etc11 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " it_etc12 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " it_etc13 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " it_etc14 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " it_etc15 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " it_enctype VARCHAR(1) DEFAULT 'Y', "
            Sql = Sql & " it_birthday VARCHAR(8) DEFAULT '', "
            Sql = Sql & " it_sex VARCHAR(1) DEFAULT '', "
            Sql = Sql & " it_highrisk VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " it_etc16 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " it_etc17 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " it_etc18 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " it_etc19 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " it_etc20 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " it_guardianname VARCHAR(50) DEFAULT '', "
            Sql = Sql & " it_guardiantel VARCHAR(30) DEFAULT '', "
            Sql = Sql & " it_guardianname2 VARCHAR(50) DEFAULT '', "
            Sql = Sql & " it_guardiantel2 VARCHAR(30) DEFAULT '', "
            Sql = Sql & " it_etc21 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " PRIMARY KEY ( it_auto ), "
            Sql = Sql & " INDEX emritindex ( it_chart, it_ibymd, it_dc ), "
            Sql = Sql & " INDEX itindex ( it_chart, it_ibymd, it_saup, it_fymd, it_dc )) "
            ' As in the dm_ routine, the engine options apply only to a table created here. The
            ' ALTER steps never change an existing table's engine.
            If WSREC.DBEtc = "4" Then
                Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates or upgrades the ch_ table in two guarded steps: the first is keyed on an index name,
    ''' the second on a column. The schema snapshot is read once, so both guards test the table as
    ''' it was before the call.
    ''' </summary>
    Private Sub IchCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim sdt As New DataTable

        sdt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If sdt.Rows.Count <> 0 Then
            ' The guard is the presence of emrchindex1. That index is added first, and emrchindex
            ' and ichindex are then dropped in two separate statements. Once the first statement
            ' has run, a later call skips both drops as well.
            If IndexExist(sdt, "emrchindex1") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' ch_etc2 and ch_etc4 are set to VARCHAR(5) with default '0' in the same statement
                ' that adds them as the last two of the eleven columns of emrchindex1.
                Sql = Sql & " MODIFY ch_etc2 VARCHAR(5) DEFAULT '0', "
                Sql = Sql & " MODIFY ch_etc4 VARCHAR(5) DEFAULT '0', "
                Sql = Sql & " ADD INDEX emrchindex1 ( ch_chart, ch_ibymd, ch_yuhyung, ch_saup, ch_startymd, ch_endymd, ch_gubun, ch_jabo, ch_kwamok, ch_etc2, ch_etc4 ) "
                DB_EXECUTE(myCon, Sql, DbName)

                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql = Sql & " DROP INDEX emrchindex "
                DB_EXECUTE(myCon, Sql, DbName)

                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql = Sql & " DROP INDEX ichindex "
                DB_EXECUTE(myCon, Sql, DbName)
            End If

            ' Mirrors the it_auto step. ch_itauto is added FIRST and then ch_auto is added FIRST,
            ' so the final order is ch_auto, ch_itauto, then the older columns, matching the
            ' CREATE layout. The old primary key is dropped in the same statement that adds the
            ' AUTO_INCREMENT key.
            If FieldExist(sdt, "ch_auto") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql = Sql & " DROP PRIMARY KEY, "
                ' ch_itauto is NOT NULL with no default, so existing rows receive MySQL's implicit
                ' BIGINT value of 0. Existing rows get sequential numbers in ch_auto.
                Sql = Sql & " ADD ch_itauto BIGINT NOT NULL FIRST, "
                Sql = Sql & " ADD ch_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                Sql = Sql & " ADD ch_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                Sql = Sql & " ADD ch_indate VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD ch_update VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD ch_dcdate VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD ch_inuser VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD ch_upuser VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD ch_dcuser VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD ch_insign MEDIUMBLOB, "
                Sql = Sql & " ADD ch_upsign MEDIUMBLOB, "
                Sql = Sql & " ADD ch_dcsign MEDIUMBLOB, "
                Sql = Sql & " ADD ch_incert TEXT, "
                Sql = Sql & " ADD ch_upcert TEXT, "
                Sql = Sql & " ADD ch_dccert TEXT, "
                Sql = Sql & " ADD ch_etc11 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD ch_etc12 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD ch_etc13 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD ch_etc14 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD ch_etc15 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD PRIMARY KEY ( ch_auto ), "
                ' emrchindex0 starts with ch_chart, ch_ibymd and ch_itauto and ends with ch_dc.
                ' This is the same definition as in the CREATE branch.
                Sql = Sql & " ADD INDEX emrchindex0 ( ch_chart, ch_ibymd, ch_itauto, ch_yuhyung, ch_startymd, ch_saup, ch_kwamok, ch_dc ) "
                DB_EXECUTE(myCon, Sql, DbName)
            End If

        Else
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' ch_itauto is a BIGINT like it_auto in the it_ table. No foreign key is declared, so
            ' the schema itself does not link the two columns.
            Sql = Sql & " ch_auto BIGINT NOT NULL AUTO_INCREMENT, "
            Sql = Sql & " ch_itauto BIGINT NOT NULL, "
            Sql = Sql & " ch_chart VARCHAR(8) NOT NULL, "
            Sql = Sql & " ch_ibymd VARCHAR(8) NOT NULL, "
            Sql = Sql & " ch_saup VARCHAR(2)  NOT NULL, "
            Sql = Sql & " ch_yuhyung VARCHAR(2) NOT NULL, "
            Sql = Sql & " ch_startymd VARCHAR(8) NOT NULL, "
            Sql = Sql & " ch_endymd VARCHAR(8) DEFAULT '', "
            Sql = Sql & " ch_jabo VARCHAR(1) DEFAULT '', "
            Sql = Sql & " ch_kwamok VARCHAR(2) NOT NULL, "
            Sql = Sql & " ch_gubun VARCHAR(1) DEFAULT '', "
            Sql = Sql & " ch_toyakilsu INTEGER DEFAULT 0, "
            Sql = Sql & " ch_tetime VARCHAR(4) DEFAULT '', "
            Sql = Sql & " ch_simchk VARCHAR(1) DEFAULT '', "
            Sql = Sql & " ch_etc1 VARCHAR(50) DEFAULT '0', "
            Sql = Sql & " ch_etc2 VARCHAR(5) DEFAULT '', "
            Sql = Sql & " ch_sang VARCHAR(1) DEFAULT '', "
            Sql = Sql & " ch_bonkumak DOUBLE DEFAULT 0, "
            Sql = Sql & " ch_etc3 VARCHAR(50) DEFAULT '', "
            Sql = Sql & " ch_etc4 VARCHAR(5) DEFAULT '', "
            Sql = Sql & " ch_etc5 VARCHAR(50) DEFAULT '', "
            Sql = Sql & " ch_etc6 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " ch_etc7 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " ch_etc8 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " ch_etc9 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " ch_etc10 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " ch_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            Sql = Sql & " ch_indate VARCHAR(20) DEFAULT '', "
            Sql = Sql & " ch_update VARCHAR(20) DEFAULT '', "
            Sql = Sql & " ch_dcdate VARCHAR(20) DEFAULT '', "
            Sql = Sql & " ch_inuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " ch_upuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " ch_dcuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " ch_insign MEDIUMBLOB, "
            Sql = Sql & " ch_upsign MEDIUMBLOB, "
            Sql = Sql & " ch_dcsign MEDIUMBLOB, "
            Sql = Sql & " ch_incert TEXT, "
            Sql = Sql & " ch_upcert TEXT, "
            Sql = Sql & " ch_dccert TEXT, "
            Sql = Sql & " ch_etc11 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " ch_etc12 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " ch_etc13 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " ch_etc14 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " ch_etc15 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " PRIMARY KEY ( ch_auto ), "
            Sql = Sql & " INDEX emrchindex0 ( ch_chart, ch_ibymd, ch_itauto, ch_yuhyung, ch_startymd, ch_saup, ch_kwamok, ch_dc ), "
            ' On a new table emrchindex1 has thirteen columns, with ch_itauto third and ch_dc
            ' last.
            Sql = Sql & " INDEX emrchindex1 ( ch_chart, ch_ibymd, ch_itauto, ch_yuhyung, ch_saup, ch_startymd, ch_endymd, ch_gubun, ch_jabo, ch_kwamok, ch_etc2, ch_etc4, ch_dc )) "
            ' Engine options are added only on this CREATE path, as in the other routines.
            If WSREC.DBEtc = "4" Then
                Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates or upgrades the bsh_ table in two guarded steps, following the same pattern as the
    ''' it_ and ch_ routines.
    ''' </summary>
    Private Sub BstBatchCreate(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim sdt As New DataTable

        sdt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If sdt.Rows.Count <> 0 Then
            ' Same key change as for ch_auto. bsh_itauto and then bsh_auto are both added FIRST,
            ' so bsh_auto ends up in position one. Existing rows get sequential bsh_auto values
            ' and a bsh_itauto of 0.
            If FieldExist(sdt, "bsh_auto") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql = Sql & " DROP PRIMARY KEY, "
                Sql = Sql & " ADD bsh_itauto BIGINT NOT NULL FIRST, "
                Sql = Sql & " ADD bsh_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                Sql = Sql & " ADD bsh_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                Sql = Sql & " ADD bsh_indate VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD bsh_update VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD bsh_dcdate VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD bsh_inuser VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD bsh_upuser VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD bsh_dcuser VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD bsh_insign MEDIUMBLOB, "
                Sql = Sql & " ADD bsh_upsign MEDIUMBLOB, "
                Sql = Sql & " ADD bsh_dcsign MEDIUMBLOB, "
                Sql = Sql & " ADD bsh_incert TEXT, "
                Sql = Sql & " ADD bsh_upcert TEXT, "
                Sql = Sql & " ADD bsh_dccert TEXT, "
                Sql = Sql & " ADD bsh_etc4 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD bsh_etc5 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD PRIMARY KEY ( bsh_auto ), "
                ' emrbshindex keys on chart, date, bsh_itauto and bsh_ymd, with bsh_dc last, as in
                ' the CREATE branch.
                Sql = Sql & " ADD INDEX emrbshindex ( bsh_chart, bsh_ibymd, bsh_itauto, bsh_ymd, bsh_dc ) "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
            ' bsh_status is the only column checked for this group, even though bsh_gubun is
            ' listed first. Both are NOT NULL DEFAULT '0', so every existing row gets '0' in the
            ' two leading columns of emrbshindex2.
            If FieldExist(sdt, "bsh_status") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql = Sql & " ADD bsh_gubun VARCHAR(1) NOT NULL DEFAULT '0', "
                Sql = Sql & " ADD bsh_fromjinchal VARCHAR(2) DEFAULT '', "
                Sql = Sql & " ADD bsh_frombscode VARCHAR(9) DEFAULT '', "
                Sql = Sql & " ADD bsh_status VARCHAR(1) NOT NULL DEFAULT '0', "
                Sql = Sql & " ADD bsh_request TEXT, "
                Sql = Sql & " ADD bsh_reply TEXT, "
                Sql = Sql & " ADD bsh_reqdate VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD bsh_repdate VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD bsh_requser VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD bsh_repuser VARCHAR(20) DEFAULT '', "
                Sql = Sql & " ADD bsh_reqsign MEDIUMBLOB, "
                Sql = Sql & " ADD bsh_repsign MEDIUMBLOB, "
                Sql = Sql & " ADD bsh_reqcert TEXT, "
                Sql = Sql & " ADD bsh_repcert TEXT, "
                Sql = Sql & " ADD bsh_etc6 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD bsh_etc7 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD bsh_etc8 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD bsh_etc9 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD bsh_etc10 VARCHAR(255) DEFAULT '', "
                Sql = Sql & " ADD INDEX emrbshindex2 ( bsh_gubun, bsh_status, bsh_chart, bsh_ibymd, bsh_itauto, bsh_ymd, bsh_dc ) "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
        Else
            ' The CREATE list includes every column added by both upgrade steps, so a new table
            ' and an upgraded one hold the same columns and both indexes.
            Sql = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
            Sql = Sql & " bsh_auto BIGINT NOT NULL AUTO_INCREMENT, "
            Sql = Sql & " bsh_itauto BIGINT NOT NULL, "
            Sql = Sql & " bsh_chart VARCHAR(8) NOT NULL, "
            Sql = Sql & " bsh_ibymd VARCHAR(8) NOT NULL, "
            Sql = Sql & " bsh_ymd VARCHAR(8) NOT NULL, "
            Sql = Sql & " bsh_bscode VARCHAR(9) DEFAULT '', "
            Sql = Sql & " bsh_etc1 VARCHAR(10) DEFAULT '', "
            Sql = Sql & " bsh_etc2 VARCHAR(10) DEFAULT '', "
            Sql = Sql & " bsh_etc3 VARCHAR(10) DEFAULT '', "
            Sql = Sql & " bsh_jinchal VARCHAR(2) DEFAULT '', "
            Sql = Sql & " bsh_time VARCHAR(4) DEFAULT '', "
            Sql = Sql & " bsh_sayu TEXT, "
            Sql = Sql & " bsh_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            Sql = Sql & " bsh_indate VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bsh_update VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bsh_dcdate VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bsh_inuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bsh_upuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bsh_dcuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bsh_insign MEDIUMBLOB, "
            Sql = Sql & " bsh_upsign MEDIUMBLOB, "
            Sql = Sql & " bsh_dcsign MEDIUMBLOB, "
            Sql = Sql & " bsh_incert TEXT, "
            Sql = Sql & " bsh_upcert TEXT, "
            Sql = Sql & " bsh_dccert TEXT, "
            Sql = Sql & " bsh_etc4 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bsh_etc5 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bsh_gubun VARCHAR(1) NOT NULL DEFAULT '0', "
            Sql = Sql & " bsh_fromjinchal VARCHAR(2) DEFAULT '', "
            Sql = Sql & " bsh_frombscode VARCHAR(9) DEFAULT '', "
            Sql = Sql & " bsh_status VARCHAR(1) NOT NULL DEFAULT '0', "
            Sql = Sql & " bsh_request TEXT, "
            Sql = Sql & " bsh_reply TEXT, "
            Sql = Sql & " bsh_reqdate VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bsh_repdate VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bsh_requser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bsh_repuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bsh_reqsign MEDIUMBLOB, "
            Sql = Sql & " bsh_repsign MEDIUMBLOB, "
            Sql = Sql & " bsh_reqcert TEXT, "
            Sql = Sql & " bsh_repcert TEXT, "
            Sql = Sql & " bsh_etc6 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bsh_etc7 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bsh_etc8 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bsh_etc9 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bsh_etc10 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " PRIMARY KEY ( bsh_auto ), "
            Sql = Sql & " INDEX emrbshindex ( bsh_chart, bsh_ibymd, bsh_itauto, bsh_ymd, bsh_dc ), "
            Sql = Sql & " INDEX emrbshindex2 ( bsh_gubun, bsh_status, bsh_chart, bsh_ibymd, bsh_itauto, bsh_ymd, bsh_dc )) "
            ' The engine options apply only to a bsh_ table created here. An upgraded table keeps
            ' its engine.
            If WSREC.DBEtc = "4" Then
                Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub

End Class
