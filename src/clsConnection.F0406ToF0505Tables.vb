' Ensures that six MySQL tables exist, each with a fixed column list and a composite primary key.
' Each routine first passes its table to TableSchema_SetDataTable; an empty result leads to a
' CREATE TABLE statement, built by string concatenation and run through DB_EXECUTE. For F0502,
' F0503 and F0504, a non-empty result leads instead to ALTER TABLE statements that add column
' groups missing from an existing table, probed with FieldExist against that same schema result.
' When WSREC.DBEtc equals "4", each newly created table gets Aria storage engine options. Every
' routine takes a connection, a database name and a table name from its caller.
Imports MySql.Data
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

#Region "MySQL Related Table Create"
    ''' <summary>
    ''' Creates the table only: when the table already exists nothing is checked or changed, so a
    ''' column added to this list would never reach a database where the table is already present.
    ''' </summary>
    Private Sub F0406Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""

#Region "Create table by sql command"
        ' Only the row count of the schema lookup is used. Zero rows selects the create path; any
        ' rows skip the routine entirely.
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            ' The table is qualified as DbName.tbName, so DbName "db1" and tbName "tb1" give "
            ' CREATE TABLE IF NOT EXISTS db1.tb1 ( ". IF NOT EXISTS keeps the statement harmless
            ' if the table appears between the lookup and the execute.
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' Every column fragment ends with a comma and a space so the next fragment can be
            ' appended directly. Only the PRIMARY KEY clause closes both the key list and the
            ' column list with "))".
            strSql = strSql + " f0406_jchasu VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0406_tymd VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0406_jupsuno VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0406_chilyun VARCHAR(3) NOT NULL, "
            strSql = strSql + " f0406_yeonno VARCHAR(10) NOT NULL, "
            strSql = strSql + " f0406_jilyun VARCHAR(6) NOT NULL, "
            strSql = strSql + " f0406_milyun VARCHAR(5) NOT NULL, "
            strSql = strSql + " f0406_julno VARCHAR(4) NOT NULL, "
            ' f0406_dup is the last key column, so rows that agree on the other eight key columns
            ' stay distinct only by this number.
            strSql = strSql + " f0406_dup INTEGER NOT NULL, "
            ' Non-key text columns default to an empty string and numeric ones to 0, so an insert
            ' may leave them out. The TEXT column f0406_bigo has no default and is null when left
            ' out.
            strSql = strSql + " f0406_ssayu VARCHAR(6) DEFAULT '', "
            strSql = strSql + " f0406_shcode VARCHAR(2) NOT NULL, "
            strSql = strSql + " f0406_sycode VARCHAR(9) DEFAULT '', "
            strSql = strSql + " f0406_sdanga DOUBLE DEFAULT 0, "
            strSql = strSql + " f0406_shtoyak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0406_silto DOUBLE DEFAULT 0, "
            strSql = strSql + " f0406_schongto INTEGER DEFAULT 0, "
            strSql = strSql + " f0406_skumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0406_jsayu VARCHAR(6) DEFAULT '', "
            strSql = strSql + " f0406_jhcode VARCHAR(2) NOT NULL, "
            strSql = strSql + " f0406_jycode VARCHAR(9) DEFAULT '', "
            strSql = strSql + " f0406_jdanga DOUBLE DEFAULT 0, "
            strSql = strSql + " f0406_jhtoyak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0406_jilto DOUBLE DEFAULT 0, "
            strSql = strSql + " f0406_jchongto INTEGER DEFAULT 0, "
            strSql = strSql + " f0406_jkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0406_bigo TEXT, "
            ' This nine-column key begins with jchasu, tymd, jupsuno and chilyun, the same four
            ' columns that lead every key built in this file. All key columns are declared NOT
            ' NULL, as a primary key requires.
            strSql = strSql + " PRIMARY KEY ( f0406_jchasu, f0406_tymd, f0406_jupsuno, f0406_chilyun, f0406_yeonno, f0406_jilyun, f0406_milyun, f0406_julno, f0406_dup )) "
            ' Table options follow the closing parenthesis; without this branch the server's
            ' default storage engine applies. DBEtc is compared as the string "4".
            If WSREC.DBEtc = "4" Then
                strSql = strSql + " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            ' The statement runs only on the create path, with the connection, the finished SQL
            ' and the database name passed to DB_EXECUTE.
            DB_EXECUTE(myCon, strSql, DbName)
        End If
#End Region

    End Sub
    ''' <summary>
    ''' Follows the same create-only pattern as F0406Create. Its key is just the four shared leading
    ''' columns, so there is at most one row per jchasu, tymd, jupsuno and chilyun combination.
    ''' </summary>
    Private Sub F0501Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""

#Region "Create table by sql command"
        ' When the table exists, a call costs one schema lookup and issues no DDL.
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql = strSql + " f0501_jchasu VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0501_tymd VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0501_jupsuno VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0501_chilyun VARCHAR(3) NOT NULL, "
            ' Every non-key column here is a VARCHAR with an empty-string default; this table has
            ' no numeric columns.
            strSql = strSql + " f0501_version VARCHAR(3) DEFAULT '', "
            strSql = strSql + " f0501_seosik VARCHAR(4) DEFAULT '', "
            strSql = strSql + " f0501_yoyangkiho VARCHAR(8) DEFAULT '', "
            strSql = strSql + " f0501_jiwoncode VARCHAR(2) DEFAULT '', "
            strSql = strSql + " f0501_simsachasu VARCHAR(8) DEFAULT '', "
            strSql = strSql + " f0501_mcnumber VARCHAR(5) DEFAULT '', "
            strSql = strSql + " f0501_chungdanwi VARCHAR(1) DEFAULT '', "
            strSql = strSql + " f0501_chungguno VARCHAR(15) DEFAULT '', "
            strSql = strSql + " PRIMARY KEY ( f0501_jchasu, f0501_tymd, f0501_jupsuno, f0501_chilyun )) "

            If WSREC.DBEtc = "4" Then
                strSql = strSql + " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        End If
#End Region

    End Sub
    ''' <summary>
    ''' Unlike the create-only routines, this one keeps the schema result in dt so that an existing
    ''' table can be brought up to the current column set.
    ''' </summary>
    Private Sub F0502Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""

#Region "Create table by sql command"
        Dim dt As System.Data.DataTable
        ' dt is read once, before any ALTER runs, so every FieldExist check below sees the table
        ' as it was when the routine was entered.
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' Zero rows selects CREATE; otherwise the Else branch upgrades the existing table group by
        ' group.
        If dt.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql = strSql + " f0502_jchasu VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0502_tymd VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0502_jupsuno VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0502_chilyun VARCHAR(3) NOT NULL, "
            strSql = strSql + " f0502_yeonno VARCHAR(10) NOT NULL, "
            strSql = strSql + " f0502_simsagubun VARCHAR(3) DEFAULT '', "
            strSql = strSql + " f0502_damdangbuseo VARCHAR(35) DEFAULT '', "
            strSql = strSql + " f0502_damdangjo VARCHAR(35) DEFAULT '', "
            strSql = strSql + " f0502_damdangja VARCHAR(35) DEFAULT '', "
            strSql = strSql + " f0502_damdangnumber VARCHAR(2) DEFAULT '', "
            strSql = strSql + " f0502_workname VARCHAR(50) DEFAULT '', "
            strSql = strSql + " f0502_damdangtel VARCHAR(20) DEFAULT '', "
            strSql = strSql + " f0502_swhankumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_saddkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_schongkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_sbonkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_sdaebulkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_sjangkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_schungkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_sbchung DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_ssimsakumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_schong DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_ssutakkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_swhakingunsu INTEGER DEFAULT 0, "
            strSql = strSql + " f0502_sgunsu INTEGER DEFAULT 0, "
            strSql = strSql + " f0502_jwhankumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_jaddkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_jchongkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_jbonkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_jdaebulkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_jjangkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_jchungkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_jbchung DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_jsimsakumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_jchong DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_jsutakkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_jungsanchaek DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_jwhakingunsu INTEGER DEFAULT 0, "
            strSql = strSql + " f0502_jgunsu INTEGER DEFAULT 0, "
            strSql = strSql + " f0502_jungsankumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_jungsangunsu INTEGER DEFAULT 0, "
            strSql = strSql + " f0502_chamgo TEXT, "
            strSql = strSql + " f0502_chungguno VARCHAR(15) DEFAULT '', "
            strSql = strSql + " f0502_workcode VARCHAR(2) DEFAULT '', "
            strSql = strSql + " f0502_sdrugmargin DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_sschong DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_jdrugmargin DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_jschong DOUBLE DEFAULT 0, "
            strSql = strSql + " f0502_idrugmargin DOUBLE DEFAULT 0, "
            ' From here to the key clause, the columns are NOT NULL with no DEFAULT clause. They
            ' are the same three groups the Else branch adds, in the same order, so new and
            ' upgraded tables end up with matching column lists.
            strSql = strSql + " f0502_sachongkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0502_jachongkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0502_sbhbonminus DOUBLE NOT NULL, "
            strSql = strSql + " f0502_sbhbonadd DOUBLE NOT NULL, "
            strSql = strSql + " f0502_sbhbonkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0502_jbhbonminus DOUBLE NOT NULL, "
            strSql = strSql + " f0502_jbhbonadd DOUBLE NOT NULL, "
            strSql = strSql + " f0502_jbhbonkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0502_spbonminus DOUBLE NOT NULL, "
            strSql = strSql + " f0502_spbonadd DOUBLE NOT NULL, "
            strSql = strSql + " f0502_spchongkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0502_spbonkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0502_spchungkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0502_spbchungkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0502_jpbonminus DOUBLE NOT NULL, "
            strSql = strSql + " f0502_jpbonadd DOUBLE NOT NULL, "
            strSql = strSql + " f0502_jpchongkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0502_jpbonkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0502_jpchungkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0502_jpbchungkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0502_ssbonminus DOUBLE NOT NULL, "
            strSql = strSql + " f0502_ssbonadd DOUBLE NOT NULL, "
            strSql = strSql + " f0502_jsbonminus DOUBLE NOT NULL, "
            strSql = strSql + " f0502_jsbonadd DOUBLE NOT NULL, "
            ' This five-column key is the four shared leading columns plus yeonno.
            strSql = strSql + " PRIMARY KEY ( f0502_jchasu, f0502_tymd, f0502_jupsuno, f0502_chilyun, f0502_yeonno )) "

            ' Engine options are added only on the CREATE path; the ALTER branches leave an
            ' existing table on whatever engine it already uses.
            If WSREC.DBEtc = "4" Then
                strSql = strSql + " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        Else
            ' Each group is probed by its first column alone: if that column exists, the whole
            ' group is treated as present. The group's columns are added together in one ALTER, so
            ' they arrive as a unit.
            If Not FieldExist(dt, "f0502_sachongkumak") Then
                ' This is a single statement of comma-separated ADD clauses. The last ADD has no
                ' trailing comma, which the statement needs in order to parse.
                strSql = " ALTER TABLE  " & DbName & "." & tbName & " "
                strSql = strSql + " ADD f0502_sachongkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_jachongkumak DOUBLE NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            ' The three checks are independent, so a table that already has the first group gets
            ' only the later ALTERs. A second run finds every probe column present and issues
            ' nothing.
            If Not FieldExist(dt, "f0502_sbhbonminus") Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                strSql = strSql + " ADD f0502_sbhbonminus DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_sbhbonadd DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_sbhbonkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_jbhbonminus DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_jbhbonadd DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_jbhbonkumak DOUBLE NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            ' This is the largest group: sixteen columns, checked through f0502_spbonminus only.
            If Not FieldExist(dt, "f0502_spbonminus") Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                strSql = strSql + " ADD f0502_spbonminus DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_spbonadd DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_spchongkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_spbonkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_spchungkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_spbchungkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_jpbonminus DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_jpbonadd DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_jpchongkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_jpbonkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_jpchungkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_jpbchungkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_ssbonminus DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_ssbonadd DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_jsbonminus DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0502_jsbonadd DOUBLE NOT NULL "

                DB_EXECUTE(myCon, strSql, DbName)
            End If
        End If
#End Region

    End Sub
    ''' <summary>
    ''' Follows the F0502Create pattern with one extra upgrade step. Its seven-column key adds
    ''' yeonno, jilyun and milyun to the four shared leading columns.
    ''' </summary>
    Private Sub F0503Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""

#Region "Create table by sql command"
        Dim dt As System.Data.DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql = strSql + " f0503_jchasu VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0503_tymd VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0503_jupsuno VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0503_chilyun VARCHAR(3) NOT NULL, "
            strSql = strSql + " f0503_yeonno VARCHAR(10) NOT NULL, "
            strSql = strSql + " f0503_jilyun VARCHAR(6) NOT NULL, "
            strSql = strSql + " f0503_milyun VARCHAR(5) NOT NULL, "
            strSql = strSql + " f0503_suname VARCHAR(50) DEFAULT '', "
            ' On an existing table that lacks f0503_enctype, the last upgrade step below redefines
            ' this column as VARCHAR(48).
            strSql = strSql + " f0503_jumin VARCHAR(48) DEFAULT '', "
            strSql = strSql + " f0503_piboname VARCHAR(50) DEFAULT '', "
            strSql = strSql + " f0503_saupkiho VARCHAR(11) DEFAULT '', "
            strSql = strSql + " f0503_hyungtae VARCHAR(2) DEFAULT '', "
            strSql = strSql + " f0503_jongbl VARCHAR(1) DEFAULT '', "
            strSql = strSql + " f0503_gubun VARCHAR(1) DEFAULT '', "
            strSql = strSql + " f0503_sisulkiho VARCHAR(20) DEFAULT '', "
            strSql = strSql + " f0503_jy VARCHAR(1) DEFAULT '', "
            strSql = strSql + " f0503_gaesiil VARCHAR(8) DEFAULT '', "
            strSql = strSql + " f0503_sspecailcode VARCHAR(4) DEFAULT '', "
            strSql = strSql + " f0503_skcode VARCHAR(5) DEFAULT '', "
            strSql = strSql + " f0503_jokumak1 DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jokumak2 DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_swhankumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_saddkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_schongkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_sbonkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_sdaebulkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_sjangkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_schungkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_schong DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_sbchung DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_ssimsakumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_ssutakkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_silsu INTEGER DEFAULT 0, "
            strSql = strSql + " f0503_skigan INTEGER DEFAULT 0, "
            strSql = strSql + " f0503_scherhaesu INTEGER DEFAULT 0, "
            strSql = strSql + " f0503_jspecailcode VARCHAR(4) DEFAULT '', "
            strSql = strSql + " f0503_jwhankumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jaddkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jchongkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jbonkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jdaebulkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jjangkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jchungkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jchong DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jbchung DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jungsankumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jsutakkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jungsanchaek DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jilsu INTEGER DEFAULT 0, "
            strSql = strSql + " f0503_jkigan INTEGER DEFAULT 0, "
            strSql = strSql + " f0503_jcherhaesu INTEGER DEFAULT 0, "
            strSql = strSql + " f0503_bigo TEXT, "
            strSql = strSql + " f0503_sgongsang VARCHAR(1) DEFAULT '', "
            strSql = strSql + " f0503_sbongubun VARCHAR(4) DEFAULT '', "
            strSql = strSql + " f0503_sctkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_sachong DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_sbchong DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jgongsang VARCHAR(1) DEFAULT '', "
            strSql = strSql + " f0503_jbongubun VARCHAR(4) DEFAULT '', "
            strSql = strSql + " f0503_jctkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jachong DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jbchong DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_sjohaesu INTEGER DEFAULT 0, "
            strSql = strSql + " f0503_jjohaesu INTEGER DEFAULT 0, "
            strSql = strSql + " f0503_sdrugmargin DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_sschong DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jdrugmargin DOUBLE DEFAULT 0, "
            strSql = strSql + " f0503_jschong DOUBLE DEFAULT 0, "
            ' As in F0502Create, these NOT NULL columns without defaults match, group for group
            ' and in order, the first three upgrade steps in the Else branch.
            strSql = strSql + " f0503_sachongkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0503_jachongkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0503_sbhbonminus DOUBLE NOT NULL, "
            strSql = strSql + " f0503_sbhbonadd DOUBLE NOT NULL, "
            strSql = strSql + " f0503_sbhbonkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0503_jbhbonminus DOUBLE NOT NULL, "
            strSql = strSql + " f0503_jbhbonadd DOUBLE NOT NULL, "
            strSql = strSql + " f0503_jbhbonkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0503_spbonminus DOUBLE NOT NULL, "
            strSql = strSql + " f0503_spbonadd DOUBLE NOT NULL, "
            strSql = strSql + " f0503_spchongkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0503_spbonkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0503_spchungkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0503_spbchungkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0503_jpbonminus DOUBLE NOT NULL, "
            strSql = strSql + " f0503_jpbonadd DOUBLE NOT NULL, "
            strSql = strSql + " f0503_jpchongkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0503_jpbonkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0503_jpchungkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0503_jpbchungkumak DOUBLE NOT NULL, "
            strSql = strSql + " f0503_ssbonminus DOUBLE NOT NULL, "
            strSql = strSql + " f0503_ssbonadd DOUBLE NOT NULL, "
            strSql = strSql + " f0503_jsbonminus DOUBLE NOT NULL, "
            strSql = strSql + " f0503_jsbonadd DOUBLE NOT NULL, "
            ' f0503_enctype is the last column and defaults to 'Y'. Its presence is what the last
            ' upgrade step probes.
            strSql = strSql + " f0503_enctype VARCHAR(1) DEFAULT 'Y', "
            ' All seven key columns are declared NOT NULL above, as the primary key requires.
            strSql = strSql + " PRIMARY KEY ( f0503_jchasu, f0503_tymd, f0503_jupsuno, f0503_chilyun, f0503_yeonno, f0503_jilyun, f0503_milyun )) "

            If WSREC.DBEtc = "4" Then
                strSql = strSql + " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        Else
            ' The first three upgrade checks mirror those in F0502Create, with the f0503_ prefix
            ' and the same probe columns.
            If Not FieldExist(dt, "f0503_sachongkumak") Then
                strSql = " ALTER TABLE  " & DbName & "." & tbName & " "
                strSql = strSql + " ADD f0503_sachongkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_jachongkumak DOUBLE NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            If Not FieldExist(dt, "f0503_sbhbonminus") Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                strSql = strSql + " ADD f0503_sbhbonminus DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_sbhbonadd DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_sbhbonkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_jbhbonminus DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_jbhbonadd DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_jbhbonkumak DOUBLE NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            If Not FieldExist(dt, "f0503_spbonminus") Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                strSql = strSql + " ADD f0503_spbonminus DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_spbonadd DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_spchongkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_spbonkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_spchungkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_spbchungkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_jpbonminus DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_jpbonadd DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_jpchongkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_jpbonkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_jpchungkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_jpbchungkumak DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_ssbonminus DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_ssbonadd DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_jsbonminus DOUBLE NOT NULL, "
                strSql = strSql + " ADD f0503_jsbonadd DOUBLE NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
            ' This step pairs an ADD with a MODIFY, so jumin is redefined only on a table that
            ' lacks f0503_enctype; once enctype exists, the MODIFY never runs again. Rows already
            ' in the table receive the default 'Y' for the new column.
            If Not FieldExist(dt, "f0503_enctype") Then
                '20200520 Add f0503_enctype and change size
                strSql = " ALTER TABLE " & tbName & " "
                strSql = strSql + " ADD f0503_enctype VARCHAR(1) DEFAULT 'Y', "
                strSql = strSql + " MODIFY f0503_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
        End If
#End Region
    End Sub
    ''' <summary>
    ''' The key here has ten columns and includes f0504_hcode. When an existing table lacks that
    ''' column, the upgrade rebuilds the key around it.
    ''' </summary>
    Private Sub F0504Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""

#Region "Create table by sql command"
        Dim dt As System.Data.DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql = strSql + " f0504_jchasu VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0504_tymd VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0504_jupsuno VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0504_chilyun VARCHAR(3) NOT NULL, "
            strSql = strSql + " f0504_yeonno VARCHAR(10) NOT NULL, "
            strSql = strSql + " f0504_jilyun VARCHAR(6) NOT NULL, "
            strSql = strSql + " f0504_milyun VARCHAR(5) NOT NULL, "
            strSql = strSql + " f0504_hcode VARCHAR(2) NOT NULL, "
            strSql = strSql + " f0504_julno VARCHAR(4) NOT NULL, "
            ' f0504_dup closes the key, after hcode and julno, and separates rows that match on
            ' all the other key columns.
            strSql = strSql + " f0504_dup INTEGER NOT NULL, "
            strSql = strSql + " f0504_ssayu VARCHAR(2) DEFAULT '', "
            strSql = strSql + " f0504_sgasan VARCHAR(1) DEFAULT '', "
            strSql = strSql + " f0504_sycode VARCHAR(9) DEFAULT '', "
            strSql = strSql + " f0504_sdanga DOUBLE DEFAULT 0, "
            ' f0504_silto, f0504_jilto, f0504_shtoyak and f0504_jhtoyak are FLOAT, while the
            ' amount columns around them are DOUBLE.
            strSql = strSql + " f0504_silto FLOAT DEFAULT 0, "
            strSql = strSql + " f0504_schongto INTEGER DEFAULT 0, "
            strSql = strSql + " f0504_sjokumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0504_simsakumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0504_sgungeo VARCHAR(2) DEFAULT '', "
            strSql = strSql + " f0504_jsayu VARCHAR(2) DEFAULT '', "
            strSql = strSql + " f0504_jycode VARCHAR(9) DEFAULT '', "
            strSql = strSql + " f0504_jdanga DOUBLE DEFAULT 0, "
            strSql = strSql + " f0504_jilto FLOAT DEFAULT 0, "
            strSql = strSql + " f0504_jchongto INTEGER DEFAULT 0, "
            strSql = strSql + " f0504_jjokumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0504_jungsankumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0504_bigo TEXT, "
            strSql = strSql + " f0504_shtoyak FLOAT DEFAULT 0, "
            strSql = strSql + " f0504_jhtoyak FLOAT DEFAULT 0, "
            strSql = strSql + " f0504_ssebusayu VARCHAR(2) DEFAULT '', "
            strSql = strSql + " f0504_jsebusayu VARCHAR(2) DEFAULT '', "
            strSql = strSql + " f0504_smdanga DOUBLE DEFAULT 0, "
            strSql = strSql + " f0504_sdrugmargin DOUBLE DEFAULT 0, "
            strSql = strSql + " f0504_sjdrugmargin DOUBLE DEFAULT 0, "
            strSql = strSql + " f0504_jmdanga DOUBLE DEFAULT 0, "
            strSql = strSql + " f0504_jidrugmargin DOUBLE DEFAULT 0, "
            strSql = strSql + " f0504_jjdrugmargin DOUBLE DEFAULT 0, "
            ' hcode sits between milyun and julno in this key, and the upgrade branch rebuilds the
            ' key in exactly this column order.
            strSql = strSql + " PRIMARY KEY ( f0504_jchasu, f0504_tymd, f0504_jupsuno, f0504_chilyun, f0504_yeonno, f0504_jilyun, f0504_milyun, f0504_hcode, f0504_julno, f0504_dup )) "

            If WSREC.DBEtc = "4" Then
                strSql = strSql + " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        Else
            ' Only f0504_hcode is probed; no other column is ever added to an existing table by
            ' this routine.
            If Not FieldExist(dt, "f0504_hcode") Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' All three clauses run in one ALTER: the old key is dropped, hcode is inserted
                ' right after f0504_milyun (where the CREATE path places it), and the key is
                ' rebuilt with hcode. Because it is one statement, the table is never left without
                ' a primary key between statements. hcode is NOT NULL, as a key column must be.
                strSql = strSql + " DROP PRIMARY KEY, "
                strSql = strSql + " ADD f0504_hcode VARCHAR(2) NOT NULL AFTER f0504_milyun, "
                strSql = strSql + " ADD PRIMARY KEY ( f0504_jchasu, f0504_tymd, f0504_jupsuno, f0504_chilyun, f0504_yeonno, f0504_jilyun, f0504_milyun, f0504_hcode, f0504_julno, f0504_dup ) "
                DB_EXECUTE(myCon, strSql, DbName)
            End If

        End If
#End Region

    End Sub
    ''' <summary>
    ''' Create-only, like F0406Create. Its eight-column key ends with julno and, unlike F0406 and
    ''' F0504, has no dup column, so there is one row per full key including julno.
    ''' </summary>
    Private Sub F0505Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""

#Region "Create table by sql command"
        Dim dt As System.Data.DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql = strSql + " f0505_jchasu VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0505_tymd VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0505_jupsuno VARCHAR(8) NOT NULL, "
            strSql = strSql + " f0505_chilyun VARCHAR(3) NOT NULL, "
            strSql = strSql + " f0505_yeonno VARCHAR(10) NOT NULL, "
            strSql = strSql + " f0505_jilyun VARCHAR(6) NOT NULL, "
            strSql = strSql + " f0505_milyun VARCHAR(5) NOT NULL, "
            strSql = strSql + " f0505_julno VARCHAR(4) NOT NULL, "
            ' There are only four non-key columns, each with a default except the TEXT column
            ' f0505_bigo.
            strSql = strSql + " f0505_sutakkiho VARCHAR(8) DEFAULT '', "
            strSql = strSql + " f0505_sutakkumak DOUBLE DEFAULT 0, "
            strSql = strSql + " f0505_jcode VARCHAR(2) DEFAULT '', "
            strSql = strSql + " f0505_bigo TEXT, "
            strSql = strSql + " PRIMARY KEY ( f0505_jchasu, f0505_tymd, f0505_jupsuno, f0505_chilyun, f0505_yeonno, f0505_jilyun, f0505_milyun, f0505_julno )) "

            ' These are the same engine options as in the other routines, so all six tables share
            ' one engine when the flag is set.
            If WSREC.DBEtc = "4" Then
                strSql = strSql + " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        End If
#End Region

    End Sub
#End Region


End Class
