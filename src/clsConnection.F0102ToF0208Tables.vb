' Creates, and for some tables upgrades, a set of MySQL/MariaDB tables named f0102, f0103 and
' f0201 through f0208 in a given database over a supplied MySqlConnection. Each method first reads
' the table's schema with TableSchema_SetDataTable and treats a result with no rows as a missing
' table. It then builds a CREATE TABLE IF NOT EXISTS statement by string concatenation and runs it
' through DB_EXECUTE. For f0202, f0203 and f0204, an existing table is instead brought up to date
' by ALTER TABLE statements, each guarded by a FieldExist or FieldTypeExist check against the
' schema read at the start. The methods share only the connection and the WSREC.DBEtc setting,
' which decides whether the Aria engine clause is appended.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports pelnodexVarSetup
Imports pelnodexCalculateStructure
Imports pelnodexModCommon
Imports pelnodexModComRecord
Imports MySql.Data.MySqlClient
Imports MySql.Data.Types
Imports System.Data.OracleClient
Imports GrapeCity.Spreadsheet

Partial Public Class clsConnection

#Region "f0102 "
    ''' <summary>
    ''' Makes sure the f0102 table exists in DbName under the name tbName. It creates the table only
    ''' when the schema lookup returns no rows; an existing table is left as it is, with no column
    ''' upgrades. Being Private, it is called only from code in clsConnection.
    ''' </summary>
    Private Sub F0102Create(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim sSql As String = ""
        Dim Tb As DataTable
        ' The schema result is used here only as an existence test; its contents are not
        ' inspected.
        Tb = TableSchema_SetDataTable(myCon, DbName, tbName)
        ' Zero rows means the table is created; any rows mean the method does nothing more.
        If Tb.Rows.Count = 0 Then
            ' DbName and tbName are spliced in without backticks, so each has to be an identifier
            ' the server accepts unquoted. IF NOT EXISTS keeps the statement from failing if the
            ' table is in fact already there.
            sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSql = sSql & " f0102_jupymd VARCHAR(8) NOT NULL, "
            sSql = sSql & " f0102_singubun VARCHAR(1) NOT NULL, "
            sSql = sSql & " f0102_gubun VARCHAR(3) NOT NULL, "
            sSql = sSql & " f0102_chnum VARCHAR(12) NOT NULL, "
            sSql = sSql & " f0102_jupnum VARCHAR(8) NOT NULL, "
            sSql = sSql & " f0102_bojonggubun VARCHAR(1) DEFAULT '', "
            sSql = sSql & " f0102_sutakkiho VARCHAR(8) DEFAULT '', "
            sSql = sSql & " f0102_jupgubun VARCHAR(1) DEFAULT '', "
            ' gunsu and chungkumak have neither NOT NULL nor a DEFAULT, so rows may leave them
            ' NULL.
            sSql = sSql & " f0102_gunsu INTEGER, "
            sSql = sSql & " f0102_chungkumak DOUBLE, "
            sSql = sSql & " f0102_ym VARCHAR(8) DEFAULT '', "
            sSql = sSql & " f0102_chunggu VARCHAR(1) DEFAULT '', "
            sSql = sSql & " f0102_yoyangnum VARCHAR(8) DEFAULT '', "
            ' The five NOT NULL columns form the key, so only one row can exist for each
            ' combination of their values. A second insert with the same five values fails with a
            ' duplicate-key error.
            sSql = sSql & " PRIMARY KEY ( f0102_jupymd, f0102_singubun, f0102_gubun, f0102_chnum, f0102_jupnum )) "
            ' When WSREC.DBEtc is "4", a table-options clause is appended after the closing
            ' parenthesis. It selects MariaDB's Aria engine with page row format, and
            ' Transactional=0 turns off Aria's crash-safe logging for this table. Any other value
            ' leaves the server's default engine.
            If WSREC.DBEtc = "4" Then
                sSql = sSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' The statement names the table fully qualified, so it does not depend on which
            ' database the connection has selected; DbName is passed to DB_EXECUTE as well.
            DB_EXECUTE(myCon, sSql, DbName)
        End If
    End Sub
#End Region

#Region "f0103 "
    ''' <summary>
    ''' Follows the same pattern as F0102Create for the f0103 table: the table is created when
    ''' missing, and an existing table is never altered.
    ''' </summary>
    Private Sub F0103Create(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sSql As String = ""
        Dim Tb As DataTable
        Tb = TableSchema_SetDataTable(myCon, DbName, tbName)
        If Tb.Rows.Count = 0 Then
            sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSql = sSql & " f0103_jupymd VARCHAR(8) NOT NULL, "
            sSql = sSql & " f0103_singubun VARCHAR(1) NOT NULL, "
            sSql = sSql & " f0103_chnum VARCHAR(12) NOT NULL, "
            sSql = sSql & " f0103_ilyun VARCHAR(5) NOT NULL, "
            ' bsayu is capped at 70 characters. bigo is TEXT with no default and may be NULL.
            sSql = sSql & " f0103_bsayu VARCHAR(70) DEFAULT '', "
            sSql = sSql & " f0103_bigo TEXT, "
            ' The key adds ilyun to jupymd, singubun and chnum. Several rows can share those three
            ' values as long as their ilyun values differ.
            sSql = sSql & " PRIMARY KEY ( f0103_jupymd, f0103_singubun, f0103_chnum, f0103_ilyun )) "
            ' The Aria clause is appended only for DBEtc "4", as in F0102Create.
            If WSREC.DBEtc = "4" Then
                sSql = sSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sSql, DbName)
        End If
    End Sub
#End Region

#Region "f0201 "
    ''' <summary>
    ''' Creates the f0201 table when missing. Unlike f0202 to f0204, an existing f0201 table gets no
    ''' ALTER upgrades.
    ''' </summary>
    Private Sub F0201Create(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim sSql As String = ""
        Dim Tb As DataTable
        Tb = TableSchema_SetDataTable(myCon, DbName, tbName)
        If Tb.Rows.Count = 0 Then
            sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSql = sSql & " f0201_schasu VARCHAR(8) NOT NULL, "
            sSql = sSql & " f0201_tymd VARCHAR(8) NOT NULL, "
            sSql = sSql & " f0201_snum VARCHAR(4) NOT NULL, "
            sSql = sSql & " f0201_yoyangnum VARCHAR(8) NOT NULL, "
            sSql = sSql & " f0201_version VARCHAR(3) NOT NULL, "
            sSql = sSql & " f0201_jiwoncode VARCHAR(2) DEFAULT '', "
            sSql = sSql & " f0201_chamgo TEXT, "
            ' jupnum is NOT NULL and part of the key even though it is declared after optional
            ' columns; declaration order does not affect the key.
            sSql = sSql & " f0201_jupnum VARCHAR(8) NOT NULL, "
            sSql = sSql & " f0201_mcnum VARCHAR(5) DEFAULT '', "
            sSql = sSql & " f0201_chilyun VARCHAR(3) DEFAULT '', "
            sSql = sSql & " f0201_cnum VARCHAR(10) DEFAULT '', "
            sSql = sSql & " f0201_gigan VARCHAR(16) DEFAULT '', "
            sSql = sSql & " f0201_bojonggubun VARCHAR(1) DEFAULT '', "
            sSql = sSql & " f0201_damdangtim VARCHAR(35) DEFAULT '', "
            sSql = sSql & " f0201_damdangjo VARCHAR(35) DEFAULT '', "
            sSql = sSql & " f0201_damdangname VARCHAR(35) DEFAULT '', "
            sSql = sSql & " f0201_tel VARCHAR(20) DEFAULT '', "
            ' The key order (schasu, snum, tymd, ...) differs from the declaration order, and this
            ' matters for index use. A lookup filtering on schasu and snum can use the leading
            ' part of the primary key, while one filtering on tymd alone cannot.
            sSql = sSql & " PRIMARY KEY ( f0201_schasu, f0201_snum, f0201_tymd, f0201_yoyangnum, f0201_version, f0201_jupnum )) "
            ' The Aria clause is appended only when DBEtc is "4".
            If WSREC.DBEtc = "4" Then
                sSql = sSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, sSql, DbName)
        End If
    End Sub
#End Region

#Region "f0202 "
    ''' <summary>
    ''' Handles f0202 in two ways. A missing table is created with every column, while an existing
    ''' one is upgraded by up to five ALTER TABLE statements that append the column groups it lacks.
    ''' Both routes end with the same column set, so the CREATE list and the ALTER blocks have to be
    ''' changed together.
    ''' </summary>
    Private Sub F0202Create(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sSql As String = ""
        Dim Tb As DataTable
        ' Tb is read once, and every FieldExist check below tests this snapshot rather than the
        ' table after the earlier ALTERs. This works because no two groups share a column.
        Tb = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' A non-empty schema result is taken to mean the table exists, so only the upgrade path
        ' runs.
        If Tb.Rows.Count <> 0 Then
            ' Each group is detected by its first column only. If that column is present, the
            ' whole group is assumed present and skipped; if it is absent, every column of the
            ' group is added in one statement.
            If Not FieldExist(Tb, "f0202_cjaeryokumak") Then
                sSql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' No DEFAULT is given, so existing rows receive the DOUBLE type's implicit value
                ' of 0 when the NOT NULL column is added. Later inserts are expected to supply the
                ' column themselves.
                sSql = sSql & " ADD f0202_cjaeryokumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0202_sjaeryokumak DOUBLE NOT NULL "

                DB_EXECUTE(myCon, sSql, DbName)

            End If
            ' The second group, cachongkumak and sachongkumak, is guarded by the first of the two.
            If Not FieldExist(Tb, "f0202_cachongkumak") Then
                sSql = " ALTER TABLE " & DbName & "." & tbName & " "
                sSql = sSql & " ADD f0202_cachongkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0202_sachongkumak DOUBLE NOT NULL "

                DB_EXECUTE(myCon, sSql, DbName)
            End If
            ' The third group of four columns is guarded by bhbonminus.
            If Not FieldExist(Tb, "f0202_bhbonminus") Then
                sSql = " ALTER TABLE " & DbName & "." & tbName & " "
                sSql = sSql & " ADD f0202_bhbonminus DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0202_bhbonadd DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0202_cbhbonkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0202_sbhbonkumak DOUBLE NOT NULL "

                DB_EXECUTE(myCon, sSql, DbName)
            End If
            ' The largest group, ten columns, is guarded by pbonminus alone. A table that has
            ' pbonminus is treated as already having the other nine.
            If Not FieldExist(Tb, "f0202_pbonminus") Then
                sSql = " ALTER TABLE " & DbName & "." & tbName & " "
                sSql = sSql & " ADD f0202_pbonminus DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0202_pbonadd DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0202_cpchongkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0202_cpbonkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0202_cpchungkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0202_cpbchungkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0202_spchongkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0202_spbonkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0202_spchungkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0202_spbchungkumak DOUBLE NOT NULL "

                DB_EXECUTE(myCon, sSql, DbName)
            End If
            ' The last group, sbonminus and sbonadd, is guarded by sbonminus.
            If Not FieldExist(Tb, "f0202_sbonminus") Then
                sSql = " ALTER TABLE " & DbName & "." & tbName & " "
                sSql = sSql & " ADD f0202_sbonminus DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0202_sbonadd DOUBLE NOT NULL "

                DB_EXECUTE(myCon, sSql, DbName)
            End If

        Else
            ' A new table gets the full column list in one statement, the upgrade columns
            ' included, so no ALTER is needed afterwards.
            sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSql = sSql & " f0202_schasu VARCHAR(8) NOT NULL, "
            sSql = sSql & " f0202_jupnum VARCHAR(8) NOT NULL, "
            sSql = sSql & " f0202_mcnum VARCHAR(5) NOT NULL, "
            sSql = sSql & " f0202_chilyun VARCHAR(3) NOT NULL, "
            sSql = sSql & " f0202_cnum VARCHAR(10) NOT NULL, "
            sSql = sSql & " f0202_milyun VARCHAR(5) NOT NULL, "
            sSql = sSql & " f0202_gigan VARCHAR(16) DEFAULT '', "
            sSql = sSql & " f0202_bojonggubun VARCHAR(1) DEFAULT '', "
            sSql = sSql & " f0202_damdangtim VARCHAR(35) DEFAULT '', "
            sSql = sSql & " f0202_damdangjo VARCHAR(35) DEFAULT '', "
            sSql = sSql & " f0202_damdangname VARCHAR(35) DEFAULT '', "
            sSql = sSql & " f0202_tel VARCHAR(20) DEFAULT '', "
            sSql = sSql & " f0202_suname VARCHAR(50) DEFAULT '', "
            sSql = sSql & " f0202_saupkiho VARCHAR(11) DEFAULT '', "
            sSql = sSql & " f0202_bonhwankumak DOUBLE, "
            sSql = sSql & " f0202_bonaddkumak DOUBLE, "
            sSql = sSql & " f0202_jinyuhyung VARCHAR(2) DEFAULT '', "
            sSql = sSql & " f0202_jungno VARCHAR(20) DEFAULT '', "
            sSql = sSql & " f0202_chojin DOUBLE, "
            sSql = sSql & " f0202_jaejin DOUBLE, "
            sSql = sSql & " f0202_cchongkumak DOUBLE, "
            sSql = sSql & " f0202_cboninkumak DOUBLE, "
            sSql = sSql & " f0202_csangkumak DOUBLE, "
            sSql = sSql & " f0202_cctkumak DOUBLE, "
            sSql = sSql & " f0202_cchungkumak DOUBLE, "
            sSql = sSql & " f0202_jo1kumak DOUBLE, "
            sSql = sSql & " f0202_jo2kumak DOUBLE, "
            sSql = sSql & " f0202_gubun VARCHAR(1) DEFAULT '', "
            sSql = sSql & " f0202_schongkumak DOUBLE, "
            sSql = sSql & " f0202_sboninkumak DOUBLE, "
            sSql = sSql & " f0202_ssangkumak DOUBLE, "
            sSql = sSql & " f0202_sbokumak DOUBLE, "
            sSql = sSql & " f0202_ssutakkumak DOUBLE, "
            sSql = sSql & " f0202_ssimsakumak DOUBLE, "
            sSql = sSql & " f0202_chojinhaesu INTEGER, "
            sSql = sSql & " f0202_jaejinhaesu INTEGER, "
            sSql = sSql & " f0202_chogasanhaesu INTEGER, "
            sSql = sSql & " f0202_jaegasanhaesu INTEGER, "
            sSql = sSql & " f0202_naewonilsu INTEGER, "
            sSql = sSql & " f0202_toyakilsu INTEGER, "
            sSql = sSql & " f0202_cherhaesu INTEGER, "
            sSql = sSql & " f0202_gaesiil VARCHAR(8) DEFAULT '', "
            sSql = sSql & " f0202_specialkiho VARCHAR(4) DEFAULT '', "
            sSql = sSql & " f0202_juskcode VARCHAR(10) DEFAULT '', "
            sSql = sSql & " f0202_bigo INTEGER, "
            sSql = sSql & " f0202_mrikumak DOUBLE, "
            ' The columns from here down to sschong default to 0, so inserts may omit them. The
            ' earlier DOUBLE and INTEGER columns have no default and are nullable.
            sSql = sSql & " f0202_cchong DOUBLE DEFAULT 0, "
            sSql = sSql & " f0202_cachong DOUBLE DEFAULT 0, "
            sSql = sSql & " f0202_cbchong DOUBLE DEFAULT 0, "
            sSql = sSql & " f0202_cbchung DOUBLE DEFAULT 0, "
            sSql = sSql & " f0202_schong DOUBLE DEFAULT 0, "
            sSql = sSql & " f0202_sbchung DOUBLE DEFAULT 0, "
            sSql = sSql & " f0202_ssbchung DOUBLE DEFAULT 0, "
            ' gongsang defaults to a single space, unlike the other text columns in this table.
            sSql = sSql & " f0202_gongsang VARCHAR(1) DEFAULT ' ', "
            sSql = sSql & " f0202_cjiwon DOUBLE DEFAULT 0, "
            sSql = sSql & " f0202_sjiwon DOUBLE DEFAULT 0, "
            sSql = sSql & " f0202_cjangkumak DOUBLE DEFAULT 0, "
            sSql = sSql & " f0202_sjangkumak DOUBLE DEFAULT 0, "
            sSql = sSql & " f0202_cdrugmargin DOUBLE DEFAULT 0, "
            sSql = sSql & " f0202_cschong DOUBLE DEFAULT 0, "
            sSql = sSql & " f0202_sdrugmargin DOUBLE DEFAULT 0, "
            sSql = sSql & " f0202_sschong DOUBLE DEFAULT 0, "
            ' These twenty NOT NULL columns without defaults are exactly the five ALTER groups, in
            ' the order those statements append them. A table upgraded through every group
            ' therefore ends with the same trailing columns as a freshly created one.
            sSql = sSql & " f0202_cjaeryokumak DOUBLE NOT NULL, "
            sSql = sSql & " f0202_sjaeryokumak DOUBLE NOT NULL, "
            sSql = sSql & " f0202_cachongkumak DOUBLE NOT NULL, "
            sSql = sSql & " f0202_sachongkumak DOUBLE NOT NULL, "
            sSql = sSql & " f0202_bhbonminus DOUBLE NOT NULL, "
            sSql = sSql & " f0202_bhbonadd DOUBLE NOT NULL, "
            sSql = sSql & " f0202_cbhbonkumak DOUBLE NOT NULL, "
            sSql = sSql & " f0202_sbhbonkumak DOUBLE NOT NULL, "
            sSql = sSql & " f0202_pbonminus DOUBLE NOT NULL, "
            sSql = sSql & " f0202_pbonadd DOUBLE NOT NULL, "
            sSql = sSql & " f0202_cpchongkumak DOUBLE NOT NULL, "
            sSql = sSql & " f0202_cpbonkumak DOUBLE NOT NULL, "
            sSql = sSql & " f0202_cpchungkumak DOUBLE NOT NULL, "
            sSql = sSql & " f0202_cpbchungkumak DOUBLE NOT NULL, "
            sSql = sSql & " f0202_spchongkumak DOUBLE NOT NULL, "
            sSql = sSql & " f0202_spbonkumak DOUBLE NOT NULL, "
            sSql = sSql & " f0202_spchungkumak DOUBLE NOT NULL, "
            sSql = sSql & " f0202_spbchungkumak DOUBLE NOT NULL, "
            sSql = sSql & " f0202_sbonminus DOUBLE NOT NULL, "
            sSql = sSql & " f0202_sbonadd DOUBLE NOT NULL, "
            ' cnum is NOT NULL but not part of the key, so two rows that differ only in cnum count
            ' as duplicates.
            sSql = sSql & " PRIMARY KEY( f0202_schasu, f0202_jupnum, f0202_mcnum, f0202_chilyun, f0202_milyun )) "
            If WSREC.DBEtc = "4" Then
                sSql = sSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sSql, DbName)
        End If


    End Sub
#End Region

#Region "f0203 "
    ''' <summary>
    ''' For f0203, an existing table is upgraded in place by adding index and bsayu and by
    ''' redefining ycode as VARCHAR(9). A missing table is created with both changes already in its
    ''' definition.
    ''' </summary>
    Private Sub F0203Create(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim sSql As String = ""
        Dim Tb As DataTable
        Tb = TableSchema_SetDataTable(myCon, DbName, tbName)
        If Tb.Rows.Count <> 0 Then
            ' Only bsayu is tested. index is added in the same statement and is assumed absent
            ' whenever bsayu is absent.
            If Not FieldExist(Tb, "f0203_bsayu") Then
                sSql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' index defaults to the string '0', not a number.
                sSql = sSql & " ADD f0203_index VARCHAR(1) DEFAULT '0', "
                sSql = sSql & " ADD f0203_bsayu VARCHAR(8) DEFAULT '' "

                DB_EXECUTE(myCon, sSql, DbName)
            End If
            ' Runs when FieldTypeExist does not report ycode as varchar(9) in the snapshot. MODIFY
            ' rewrites the whole column definition, so afterwards ycode is NOT NULL with no
            ' default, whereas a new table declares it VARCHAR(9) DEFAULT ''.
            If Not FieldTypeExist(Tb, "f0203_ycode", "varchar(9)") Then
                sSql = " ALTER TABLE " & DbName & "." & tbName & " "
                sSql = sSql & " MODIFY f0203_ycode VARCHAR(9) NOT NULL "

                DB_EXECUTE(myCon, sSql, DbName)
            End If
        Else
            ' A new f0203 table already has ycode as VARCHAR(9), plus index and bsayu, so neither
            ' upgrade branch is needed later.
            sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSql = sSql & " f0203_schasu VARCHAR(8) NOT NULL, "
            sSql = sSql & " f0203_jupnum VARCHAR(8) NOT NULL, "
            sSql = sSql & " f0203_mcnum VARCHAR(5) NOT NULL, "
            sSql = sSql & " f0203_chilyun VARCHAR(3) NOT NULL, "
            sSql = sSql & " f0203_cnum VARCHAR(10) NOT NULL, "
            sSql = sSql & " f0203_milyun VARCHAR(5) NOT NULL, "
            sSql = sSql & " f0203_julnum INTEGER  NOT NULL , "
            sSql = sSql & " f0203_dup INTEGER NOT NULL, "
            sSql = sSql & " f0203_gubun VARCHAR(1) DEFAULT '', "
            sSql = sSql & " f0203_sayu VARCHAR(2) NOT NULL, "
            sSql = sSql & " f0203_jokumak DOUBLE, "
            sSql = sSql & " f0203_reason VARCHAR(2) DEFAULT '', "
            sSql = sSql & " f0203_bigo TEXT, "
            sSql = sSql & " f0203_ycode VARCHAR(9) DEFAULT '', "
            sSql = sSql & " f0203_danga DOUBLE DEFAULT 0, "
            sSql = sSql & " f0203_ilto DOUBLE DEFAULT 0, "
            sSql = sSql & " f0203_chongto INTEGER DEFAULT 0, "
            sSql = sSql & " f0203_sebusayu VARCHAR(2) DEFAULT '', "
            ' htoyak is FLOAT, which is single precision, here; f0208_htoyak is DOUBLE.
            sSql = sSql & " f0203_htoyak FLOAT DEFAULT 0, "
            sSql = sSql & " f0203_mdanga DOUBLE DEFAULT 0, "
            sSql = sSql & " f0203_drugmargin DOUBLE DEFAULT 0, "
            sSql = sSql & " f0203_index VARCHAR(1) DEFAULT '0', "
            sSql = sSql & " f0203_bsayu VARCHAR(8) DEFAULT '', "
            ' The key has nine parts. Rows sharing schasu, jupnum, mcnum, chilyun and milyun are
            ' told apart by cnum, julnum, dup and sayu. For example, two rows with the same julnum
            ' can both exist only if their dup or sayu values differ.
            sSql = sSql & " PRIMARY KEY ( f0203_schasu, f0203_jupnum, f0203_mcnum, f0203_chilyun, " &
                                       "f0203_cnum, f0203_milyun, f0203_julnum, f0203_dup, f0203_sayu )) "
            If WSREC.DBEtc = "4" Then
                sSql = sSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sSql, DbName)
        End If
    End Sub
#End Region
#Region "f0204 "
    ''' <summary>
    ''' Upgrades an existing f0204 table with four guarded ALTER groups, then always sends the
    ''' CREATE TABLE IF NOT EXISTS statement. For a table that already exists, the server skips the
    ''' create, so the statement only takes effect when the lookup found nothing.
    ''' </summary>
    Private Sub F0204Create(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sSql As String = ""
        Dim Tb As DataTable

        Tb = TableSchema_SetDataTable(myCon, DbName, tbName)
        If Tb.Rows.Count <> 0 Then
            ' Each group is detected by its first column in the snapshot read above, as in
            ' F0202Create.
            If Not FieldExist(Tb, "f0204_cachongkumak") Then
                sSql = " ALTER TABLE " & DbName & "." & tbName & " "
                sSql = sSql & " ADD f0204_cachongkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0204_sachongkumak DOUBLE NOT NULL "

                DB_EXECUTE(myCon, sSql, DbName)
            End If
            ' This group is guarded by sbhbonminus and adds sbhbonminus and sbhbonadd. The
            ' matching f0202 group uses bhbonminus and bhbonadd instead.
            If Not FieldExist(Tb, "f0204_sbhbonminus") Then
                sSql = " ALTER TABLE " & DbName & "." & tbName & " "
                sSql = sSql & " ADD f0204_sbhbonminus DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0204_sbhbonadd DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0204_cbhbonkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0204_sbhbonkumak DOUBLE NOT NULL "

                DB_EXECUTE(myCon, sSql, DbName)
            End If
            If Not FieldExist(Tb, "f0204_pbonminus") Then
                sSql = " ALTER TABLE " & DbName & "." & tbName & " "
                sSql = sSql & " ADD f0204_pbonminus DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0204_pbonadd DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0204_cpchongkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0204_cpbonkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0204_cpchungkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0204_cpbchungkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0204_spchongkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0204_spbonkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0204_spchungkumak DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0204_spbchungkumak DOUBLE NOT NULL "

                DB_EXECUTE(myCon, sSql, DbName)
            End If
            If Not FieldExist(Tb, "f0204_sbonminus") Then
                sSql = " ALTER TABLE " & DbName & "." & tbName & " "
                sSql = sSql & " ADD f0204_sbonminus DOUBLE NOT NULL, "
                sSql = sSql & " ADD f0204_sbonadd DOUBLE NOT NULL "

                DB_EXECUTE(myCon, sSql, DbName)
            End If
        End If
        ' This statement sits outside the If, so it runs on both paths. After the upgrades it has
        ' no effect, because IF NOT EXISTS finds the table.
        sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        sSql = sSql & " f0204_schasu VARCHAR(8) NOT NULL, "
        sSql = sSql & " f0204_jupnum VARCHAR(8) NOT NULL, "
        sSql = sSql & " f0204_mcnum VARCHAR(5) NOT NULL, "
        sSql = sSql & " f0204_chilyun VARCHAR(3) NOT NULL, "
        sSql = sSql & " f0204_cnum VARCHAR(10) NOT NULL, "
        sSql = sSql & " f0204_cgunsusogae DOUBLE, "
        sSql = sSql & " f0204_cchongsogae DOUBLE, "
        sSql = sSql & " f0204_cbonsogae DOUBLE, "
        sSql = sSql & " f0204_csangkumak DOUBLE, "
        sSql = sSql & " f0204_cchungsogae DOUBLE, "
        sSql = sSql & " f0204_sgunsusogae DOUBLE, "
        sSql = sSql & " f0204_schongsogae DOUBLE, "
        sSql = sSql & " f0204_sbonsogae DOUBLE, "
        sSql = sSql & " f0204_ssangkumak DOUBLE, "
        sSql = sSql & " f0204_sbosogae DOUBLE, "
        sSql = sSql & " f0204_sbonhwansogae DOUBLE, "
        sSql = sSql & " f0204_sbonaddsogae DOUBLE, "
        sSql = sSql & " f0204_ssutaksogae DOUBLE, "
        sSql = sSql & " f0204_ssimsasogae DOUBLE, "
        sSql = sSql & " f0204_jgunsu DOUBLE, "
        sSql = sSql & " f0204_jchongsogae DOUBLE, "
        sSql = sSql & " f0204_ggunsu DOUBLE, "
        sSql = sSql & " f0204_gjosogae DOUBLE, "
        sSql = sSql & " f0204_cchong DOUBLE DEFAULT 0, "
        sSql = sSql & " f0204_cbchung DOUBLE DEFAULT 0, "
        sSql = sSql & " f0204_ccbchung DOUBLE DEFAULT 0, "
        sSql = sSql & " f0204_schong DOUBLE DEFAULT 0, "
        sSql = sSql & " f0204_sbchung DOUBLE DEFAULT 0, "
        sSql = sSql & " f0204_ssbchung DOUBLE DEFAULT 0, "
        sSql = sSql & " f0204_cjiwon DOUBLE DEFAULT 0, "
        sSql = sSql & " f0204_sjiwon DOUBLE DEFAULT 0, "
        sSql = sSql & " f0204_cjangsogae DOUBLE DEFAULT 0, "
        sSql = sSql & " f0204_sjangsogae DOUBLE DEFAULT 0, "
        sSql = sSql & " f0204_cdrugmargin DOUBLE DEFAULT 0, "
        sSql = sSql & " f0204_cschong DOUBLE DEFAULT 0, "
        sSql = sSql & " f0204_sdrugmargin DOUBLE DEFAULT 0, "
        sSql = sSql & " f0204_sschong DOUBLE DEFAULT 0, "
        sSql = sSql & " f0204_jdrugmargin DOUBLE DEFAULT 0, "
        ' The NOT NULL columns without defaults from here on are the ones the ALTER groups add, in
        ' the same order.
        sSql = sSql & " f0204_cachongkumak DOUBLE NOT NULL, "
        sSql = sSql & " f0204_sachongkumak DOUBLE NOT NULL, "
        sSql = sSql & " f0204_sbhbonminus DOUBLE NOT NULL, "
        sSql = sSql & " f0204_sbhbonadd DOUBLE NOT NULL, "
        sSql = sSql & " f0204_cbhbonkumak DOUBLE NOT NULL, "
        sSql = sSql & " f0204_sbhbonkumak DOUBLE NOT NULL, "
        sSql = sSql & " f0204_pbonminus DOUBLE NOT NULL, "
        sSql = sSql & " f0204_pbonadd DOUBLE NOT NULL, "
        sSql = sSql & " f0204_cpchongkumak DOUBLE NOT NULL, "
        sSql = sSql & " f0204_cpbonkumak DOUBLE NOT NULL, "
        sSql = sSql & " f0204_cpchungkumak DOUBLE NOT NULL, "
        sSql = sSql & " f0204_cpbchungkumak DOUBLE NOT NULL, "
        sSql = sSql & " f0204_spchongkumak DOUBLE NOT NULL, "
        sSql = sSql & " f0204_spbonkumak DOUBLE NOT NULL, "
        sSql = sSql & " f0204_spchungkumak DOUBLE NOT NULL, "
        sSql = sSql & " f0204_spbchungkumak DOUBLE NOT NULL, "
        sSql = sSql & " f0204_sbonminus DOUBLE NOT NULL, "
        sSql = sSql & " f0204_sbonadd DOUBLE NOT NULL, "

        ' The key stops at chilyun, so cnum does not distinguish rows even though it is NOT NULL.
        sSql = sSql & " PRIMARY KEY ( f0204_schasu, f0204_jupnum, f0204_mcnum, f0204_chilyun )) "
        ' The Aria clause is added for DBEtc "4", but it only matters when the table is actually
        ' created.
        If WSREC.DBEtc = "4" Then
            sSql = sSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If
        DB_EXECUTE(myCon, sSql, DbName)
    End Sub
#End Region

#Region "f0205 "
    ''' <summary>
    ''' Creates f0205 only when missing; an existing table is not altered.
    ''' </summary>
    Private Sub F0205Create(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sSql As String = ""
        Dim Tb As DataTable

        Tb = TableSchema_SetDataTable(myCon, DbName, tbName)
        If Tb.Rows.Count = 0 Then
            sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSql = sSql & " f0205_schasu VARCHAR(8) NOT NULL , "
            sSql = sSql & " f0205_jupnum VARCHAR(8) NOT NULL , "
            sSql = sSql & " f0205_mcnum VARCHAR(5) NOT NULL , "
            sSql = sSql & " f0205_chilyun VARCHAR(3) NOT NULL , "
            sSql = sSql & " f0205_cnum VARCHAR(10) NOT NULL, "
            sSql = sSql & " f0205_milyun VARCHAR(5) NOT NULL , "
            ' julnum is text of up to four characters here, while f0203 and f0208 store julnum as
            ' INTEGER. Key ordering follows the column type, so '10' sorts before '9' in this
            ' table.
            sSql = sSql & " f0205_julnum VARCHAR(4) NOT NULL , "
            sSql = sSql & " f0205_sutakkiho VARCHAR(8) DEFAULT '', "
            sSql = sSql & " f0205_sutakkumak DOUBLE, "
            sSql = sSql & " f0205_chcode VARCHAR(2) DEFAULT '', "
            sSql = sSql & " f0205_bigo TEXT, "

            ' cnum is left out of the six-part key, unlike in f0203, f0206 and f0208.
            sSql = sSql & " PRIMARY KEY ( f0205_schasu, f0205_jupnum, f0205_mcnum, " &
                                        "f0205_chilyun, f0205_milyun, f0205_julnum )) "
            If WSREC.DBEtc = "4" Then
                sSql = sSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sSql, DbName)
        End If
    End Sub
#End Region

#Region "f0206 "
    ''' <summary>
    ''' Creates f0206 only when missing; there is no upgrade path.
    ''' </summary>
    Private Sub F0206Create(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sSql As String = ""
        Dim Tb As DataTable

        Tb = TableSchema_SetDataTable(myCon, DbName, tbName)
        If Tb.Rows.Count = 0 Then
            sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSql = sSql & " f0206_schasu VARCHAR(8) NOT NULL, "
            sSql = sSql & " f0206_jupnum VARCHAR(8) NOT NULL, "
            sSql = sSql & " f0206_mcnum VARCHAR(5) NOT NULL, "
            sSql = sSql & " f0206_chilyun VARCHAR(3) NOT NULL, "
            sSql = sSql & " f0206_cnum VARCHAR(10) NOT NULL, "
            sSql = sSql & " f0206_milyun VARCHAR(5) NOT NULL, "
            ' gyobu holds up to 13 characters, is NOT NULL, and is part of the key.
            sSql = sSql & " f0206_gyobu VARCHAR(13) NOT NULL, "
            sSql = sSql & " f0206_julnum VARCHAR(4) NOT NULL, "
            sSql = sSql & " f0206_dup INTEGER NOT NULL, "
            sSql = sSql & " f0206_sayu VARCHAR(2) DEFAULT '', "
            sSql = sSql & " f0206_johaesu DOUBLE, "
            sSql = sSql & " f0206_bigo TEXT, "
            ' Every NOT NULL column is in the key, nine parts in all. sayu, johaesu and bigo are
            ' the only columns outside it.
            sSql = sSql & " PRIMARY KEY ( f0206_schasu, f0206_jupnum, f0206_mcnum, f0206_chilyun, f0206_cnum, f0206_milyun, f0206_gyobu, f0206_julnum, f0206_dup )) "

            If WSREC.DBEtc = "4" Then
                sSql = sSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sSql, DbName)
        End If
    End Sub

#End Region

#Region "f0207 "
    ''' <summary>
    ''' Creates f0207 only when missing. Every measure column defaults to 0, so a row needs only its
    ''' key values.
    ''' </summary>
    Private Sub F0207Create(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sSql As String = ""
        Dim Tb As DataTable

        Tb = TableSchema_SetDataTable(myCon, DbName, tbName)
        If Tb.Rows.Count = 0 Then
            sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSql = sSql & " f0207_schasu VARCHAR(8) NOT NULL, "
            sSql = sSql & " f0207_jupnum VARCHAR(8) NOT NULL, "
            sSql = sSql & " f0207_mcnum VARCHAR(5) NOT NULL, "
            sSql = sSql & " f0207_chilyun VARCHAR(3) NOT NULL, "
            sSql = sSql & " f0207_cnum VARCHAR(10) NOT NULL, "
            sSql = sSql & " f0207_chadlg DOUBLE DEFAULT 0, "
            sSql = sSql & " f0207_chongjinhaesu DOUBLE DEFAULT 0, "
            sSql = sSql & " f0207_workilsu DOUBLE DEFAULT 0, "
            sSql = sSql & " f0207_docsu DOUBLE DEFAULT 0, "
            sSql = sSql & " f0207_chongjinkumak DOUBLE DEFAULT 0, "
            sSql = sSql & " f0207_jinchagamkumak DOUBLE DEFAULT 0, "

            ' The four-part key matches f0204's, giving one row per combination of schasu, jupnum,
            ' mcnum and chilyun. cnum is not in the key.
            sSql = sSql & " PRIMARY KEY ( f0207_schasu, f0207_jupnum, f0207_mcnum, f0207_chilyun )) "

            If WSREC.DBEtc = "4" Then
                sSql = sSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sSql, DbName)

        End If
    End Sub
#End Region

#Region "f0208 "
    ''' <summary>
    ''' Creates f0208 only when missing; there is no upgrade path.
    ''' </summary>
    Private Sub F0208Create(myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sSql As String = ""
        Dim Tb As DataTable

        Tb = TableSchema_SetDataTable(myCon, DbName, tbName)
        If Tb.Rows.Count = 0 Then
            sSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sSql = sSql & " f0208_schasu VARCHAR(8) NOT NULL, "
            sSql = sSql & " f0208_jupnum VARCHAR(8) NOT NULL, "
            sSql = sSql & " f0208_mcnum VARCHAR(5) NOT NULL, "
            sSql = sSql & " f0208_chilyun VARCHAR(3) NOT NULL, "
            sSql = sSql & " f0208_cnum VARCHAR(10) NOT NULL, "
            sSql = sSql & " f0208_milyun VARCHAR(5) NOT NULL, "
            sSql = sSql & " f0208_julnum INTEGER  NOT NULL , "
            sSql = sSql & " f0208_dup INTEGER NOT NULL, "
            ' sayu is VARCHAR(6) here, wider than the two-character sayu in f0203, and it is part
            ' of the key.
            sSql = sSql & " f0208_sayu VARCHAR(6) NOT NULL, "
            sSql = sSql & " f0208_ycode VARCHAR(9) DEFAULT '', "
            sSql = sSql & " f0208_danga DOUBLE DEFAULT 0, "
            sSql = sSql & " f0208_htoyak DOUBLE DEFAULT 0, "
            sSql = sSql & " f0208_ilto DOUBLE DEFAULT 0, "
            sSql = sSql & " f0208_chongto INTEGER DEFAULT 0, "
            ' kumak has no default and may be NULL, while the other numeric columns default to 0.
            sSql = sSql & " f0208_kumak DOUBLE, "

            sSql = sSql & " f0208_bigo TEXT, "

            ' The nine-part key uses the same columns as f0203's, so rows are distinguished in the
            ' same way.
            sSql = sSql & " PRIMARY KEY ( f0208_schasu, f0208_jupnum, f0208_mcnum, " &
                                         "f0208_chilyun, f0208_cnum, f0208_milyun, f0208_julnum, f0208_dup, f0208_sayu )) "

            If WSREC.DBEtc = "4" Then
                sSql = sSql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sSql, DbName)
        End If
    End Sub
#End Region


End Class
