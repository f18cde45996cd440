' Makes sure a group of MySQL tables exists with the expected columns, one private Sub per table.
' Each Sub takes an open MySqlConnection, a database name and a table name, and reads the table's
' schema with TableSchema_SetDataTable. An empty result is taken to mean the table is missing, and
' the Sub then builds and runs a CREATE TABLE statement through DB_EXECUTE. F0602Create,
' F0603Create and F0604Create also upgrade a table that already exists: they probe for columns
' with FieldExist or FieldTypeExist and run an ALTER TABLE for each group that is absent. The
' other Subs leave an existing table exactly as it is.
Imports cspVarSetup.clsVarSetup
Imports MySql.Data.MySqlClient
Partial Public Class clsConnection

#Region "TableCreate"

    ''' <summary>
    ''' Only creates the table. If the schema lookup returns any rows, nothing runs, so a column
    ''' added to this statement later would not reach existing databases unless an ALTER branch like
    ''' the one in F0602Create is added.
    ''' </summary>
    Private Sub F0506Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim tbList As DataTable
        ' The returned DataTable is used here only as an existence test, through its row count.
        tbList = TableSchema_SetDataTable(myCon, DbName, tbName)

        If tbList.Rows.Count = 0 Then

            ' DbName and tbName are concatenated unquoted, so they must be plain identifiers. IF
            ' NOT EXISTS keeps the statement from failing if the table appears between the schema
            ' check and the execute.
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " f0506_jchasu VARCHAR(8) NOT NULL, "
            Query &= " f0506_tymd VARCHAR(8) NOT NULL, "
            Query &= " f0506_jupsuno VARCHAR(8) NOT NULL, "
            Query &= " f0506_chilyun VARCHAR(3) NOT NULL, "
            Query &= " f0506_yeonno VARCHAR(10) NOT NULL, "
            Query &= " f0506_jilyun VARCHAR(6) NOT NULL, "
            Query &= " f0506_milyun VARCHAR(5) NOT NULL, "
            Query &= " f0506_julno VARCHAR(4) NOT NULL, "
            ' f0506_dup is the last of the key columns. Two rows can share all eight other key
            ' values and still coexist when one has dup 0 and the other dup 1.
            Query &= " f0506_dup INTEGER NOT NULL, "
            Query &= " f0506_ssayu VARCHAR(6) DEFAULT '', "
            Query &= " f0506_shcode VARCHAR(2) NOT NULL, "
            Query &= " f0506_sycode VARCHAR(9) DEFAULT '', "
            Query &= " f0506_sdanga DOUBLE DEFAULT 0, "
            Query &= " f0506_shtoyak DOUBLE DEFAULT 0, "
            Query &= " f0506_silto DOUBLE DEFAULT 0, "
            Query &= " f0506_schongto INTEGER DEFAULT 0, "
            Query &= " f0506_skumak DOUBLE DEFAULT 0, "
            Query &= " f0506_jsayu VARCHAR(6) DEFAULT '', "
            Query &= " f0506_jhcode VARCHAR(2) NOT NULL, "
            Query &= " f0506_jycode VARCHAR(9) DEFAULT '', "
            Query &= " f0506_jdanga DOUBLE DEFAULT 0, "
            Query &= " f0506_jhtoyak DOUBLE DEFAULT 0, "
            Query &= " f0506_jilto DOUBLE DEFAULT 0, "
            Query &= " f0506_jchongto INTEGER DEFAULT 0, "
            Query &= " f0506_jkumak DOUBLE DEFAULT 0, "
            Query &= " f0506_bigo TEXT, "
            ' The primary key has nine columns, and an insert that repeats all nine values fails
            ' as a duplicate. The string ends in two parentheses: one closes the key list and one
            ' closes the column list.
            Query &= " PRIMARY KEY ( f0506_jchasu, f0506_tymd, f0506_jupsuno, f0506_chilyun, f0506_yeonno, f0506_jilyun, f0506_milyun, f0506_julno, f0506_dup )) "
            ' Table options have to follow the closing parenthesis, so they are appended last.
            ' When DBEtc is "4", the statement ends in "... )) ENGINE=Aria, Row_Format=Page,
            ' Transactional=0". With any other value, no ENGINE clause is sent and the server's
            ' default engine is used.
            If WSREC.DBEtc = "4" Then
                Query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, Query, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Only creates the table and never alters it. F0611Create builds a table whose seven columns
    ''' match the first seven here, with the same key minus f0601_jupnum.
    ''' </summary>
    Private Sub F0601Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim tbList As DataTable
        tbList = TableSchema_SetDataTable(myCon, DbName, tbName)

        If tbList.Rows.Count = 0 Then

            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " f0601_schasu VARCHAR(8) NOT NULL, "
            Query &= " f0601_tymd VARCHAR(8) NOT NULL, "
            Query &= " f0601_snum VARCHAR(4) NOT NULL, "
            Query &= " f0601_yoyangnum VARCHAR(8) NOT NULL, "
            Query &= " f0601_version VARCHAR(3) NOT NULL, "
            ' Only the six key columns are NOT NULL. Every other column is nullable and falls back
            ' to '' or NULL when an insert omits it.
            Query &= " f0601_jiwoncode VARCHAR(2) DEFAULT '', "
            Query &= " f0601_chamgo TEXT, "
            Query &= " f0601_jupnum VARCHAR(8) NOT NULL, "
            Query &= " f0601_mcnum VARCHAR(5) DEFAULT '', "
            Query &= " f0601_chilyun VARCHAR(3) DEFAULT '', "
            Query &= " f0601_cnum VARCHAR(10) DEFAULT '', "
            Query &= " f0601_gigan VARCHAR(16) DEFAULT '', "
            Query &= " f0601_damdangtim VARCHAR(35) DEFAULT '', "
            Query &= " f0601_damdangjo VARCHAR(35) DEFAULT '', "
            Query &= " f0601_damdangname VARCHAR(35) DEFAULT '', "
            Query &= " f0601_tel VARCHAR(20) DEFAULT '', "
            ' The key lists f0601_snum before f0601_tymd, unlike the column order. The index
            ' follows the key list, so a lookup on schasu and snum can use the index prefix.
            Query &= " PRIMARY KEY ( f0601_schasu, f0601_snum, f0601_tymd, f0601_yoyangnum, f0601_version, f0601_jupnum )) "

            If WSREC.DBEtc = "4" Then
                Query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, Query, DbName)

        End If
    End Sub

    ''' <summary>
    ''' Creates the table or upgrades it. On an existing table, each ALTER block probes one column
    ''' from its group and adds the whole group when that column is absent. A table that already has
    ''' f0602_cachongkumak but lacks f0602_bhbonminus skips the first block and runs the second. It
    ''' then runs the third only if f0602_pbonminus is also missing.
    ''' </summary>
    Private Sub F0602Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim tbList As DataTable
        tbList = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' A non-empty schema result means the table exists. The CREATE branch below already
        ' declares every column that these ALTER blocks add, so a new column must be added both
        ' here and there.
        If tbList.Rows.Count <> 0 Then
            ' The added DOUBLE NOT NULL columns have no DEFAULT. Existing rows receive DOUBLE's
            ' implicit zero when the column is added. Later inserts must give a value, or else
            ' they depend on the server's SQL mode.
            If FieldExist(tbList, "f0602_cachongkumak") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query &= " ADD f0602_cachongkumak DOUBLE NOT NULL, "
                Query &= " ADD f0602_sachongkumak DOUBLE NOT NULL "
                'NULL 이슈
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' The presence of f0602_bhbonminus alone stands for all four columns in this block.
            If FieldExist(tbList, "f0602_bhbonminus") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query &= " ADD f0602_bhbonminus DOUBLE NOT NULL, "
                Query &= " ADD f0602_bhbonadd DOUBLE NOT NULL, "
                Query &= " ADD f0602_cbhbonkumak DOUBLE NOT NULL, "
                Query &= " ADD f0602_sbhbonkumak DOUBLE NOT NULL "
                'NULL 이슈
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' The presence of f0602_pbonminus alone stands for all twelve columns added by this
            ' statement.
            If FieldExist(tbList, "f0602_pbonminus") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query &= " ADD f0602_pbonminus DOUBLE NOT NULL, "
                Query &= " ADD f0602_pbonadd DOUBLE NOT NULL, "
                Query &= " ADD f0602_cpchongkumak DOUBLE NOT NULL, "
                Query &= " ADD f0602_cpbonkumak DOUBLE NOT NULL, "
                Query &= " ADD f0602_cpchungkumak DOUBLE NOT NULL, "
                Query &= " ADD f0602_cpbchungkumak DOUBLE NOT NULL, "
                Query &= " ADD f0602_spchongkumak DOUBLE NOT NULL, "
                Query &= " ADD f0602_spbonkumak DOUBLE NOT NULL, "
                Query &= " ADD f0602_spchungkumak DOUBLE NOT NULL, "
                Query &= " ADD f0602_spbchungkumak DOUBLE NOT NULL, "
                Query &= " ADD f0602_sbonminus DOUBLE NOT NULL, "
                Query &= " ADD f0602_sbonadd DOUBLE NOT NULL "
                'NULL 이슈
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' Adds f0602_enctype and retypes f0602_jumin in one statement. Existing rows take 'Y'
            ' from the new column's default. After the MODIFY, f0602_jumin is NOT NULL with no
            ' default, whereas the CREATE branch declares it nullable with DEFAULT ''.
            If FieldExist(tbList, "f0602_enctype") = False Then
                Query = " ALTER TABLE " & tbName & " "
                Query &= " ADD f0602_enctype VARCHAR(1) DEFAULT 'Y', "
                Query &= " MODIFY f0602_jumin VARCHAR(48) NOT NULL "
                'NULL 이슈
                DB_EXECUTE(myCon, Query, DbName)
            End If

        Else
            ' A fresh table gets every column, including all groups the ALTER blocks would add, so
            ' none of those blocks runs on a later call.
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " f0602_schasu VARCHAR(8) NOT NULL, "
            Query &= " f0602_jupnum VARCHAR(8) NOT NULL, "
            Query &= " f0602_mcnum VARCHAR(5) NOT NULL, "
            Query &= " f0602_chilyun VARCHAR(3) NOT NULL, "
            Query &= " f0602_cnum VARCHAR(10) NOT NULL, "
            Query &= " f0602_milyun  VARCHAR(5) NOT NULL, "
            Query &= " f0602_gigan VARCHAR(16) DEFAULT '', "
            Query &= " f0602_bojonggubun VARCHAR(1) DEFAULT '', "
            Query &= " f0602_damdangtim VARCHAR(35) DEFAULT '', "
            Query &= " f0602_damdangjo VARCHAR(35) DEFAULT '', "
            Query &= " f0602_damdangname VARCHAR(35) DEFAULT '', "
            Query &= " f0602_tel VARCHAR(20) DEFAULT '', "
            Query &= " f0602_suname VARCHAR(50) DEFAULT '', "
            Query &= " f0602_saupkiho VARCHAR(11) DEFAULT '', "
            Query &= " f0602_sename VARCHAR(20) DEFAULT '', "
            Query &= " f0602_jumin VARCHAR(48) DEFAULT '', "
            Query &= " f0602_jinyuhyung VARCHAR(2) DEFAULT '', "
            Query &= " f0602_yuhyung VARCHAR(2) DEFAULT '', "
            Query &= " f0602_neyuk VARCHAR(35) DEFAULT '', "
            ' These amount columns are nullable DOUBLE with no DEFAULT, so an omitted value is
            ' stored as NULL. The columns declared later with DEFAULT 0 store 0 instead.
            Query &= " f0602_cchongkumak DOUBLE, "         'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_cbonkumak DOUBLE, "           'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_csangkumak DOUBLE, "          'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_jangkumak DOUBLE, "           'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_bohokumak DOUBLE, "           'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_sgubun VARCHAR(1) DEFAULT '', "
            Query &= " f0602_schongkumak DOUBLE, "         'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_sbonkumak DOUBLE, "           'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_ssangkumak DOUBLE, "          'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_sbohokumak DOUBLE, "          'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_sdaebulkumak DOUBLE, "        'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_sjangkumak DOUBLE, "          'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_shbkumak DOUBLE, "            'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_saddkumak DOUBLE, "           'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_ssutakkumak DOUBLE, "         'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_ssimsakumak DOUBLE, "         'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_jo1kumak DOUBLE, "            'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_jo2kumak DOUBLE, "            'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_naewonilsu INTEGER, "         'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_toyakilsu INTEGER, "          'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_cherhaesu INTEGER, "          'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_gaesiil VARCHAR(8) DEFAULT '', "
            Query &= " f0602_specialkiho VARCHAR(4) DEFAULT '', "
            Query &= " f0602_juskcode VARCHAR(10) DEFAULT '', "
            Query &= " f0602_bigo TEXT, "
            Query &= " f0602_ctkumak DOUBLE, "             'NULL  이슈 DEFAULT NULL 생략
            Query &= " f0602_mrikumak DOUBLE, "
            Query &= " f0602_cchong DOUBLE DEFAULT 0, "
            Query &= " f0602_cachong DOUBLE DEFAULT 0, "
            Query &= " f0602_cbchong DOUBLE DEFAULT 0, "
            Query &= " f0602_cbchung DOUBLE DEFAULT 0, "
            Query &= " f0602_schong DOUBLE DEFAULT 0, "
            Query &= " f0602_sbchung DOUBLE DEFAULT 0, "
            Query &= " f0602_ssbchung DOUBLE DEFAULT 0, "
            Query &= " f0602_bongubun VARCHAR(4) DEFAULT '', "
            Query &= " f0602_gongsang VARCHAR(1) DEFAULT '', "
            Query &= " f0602_johaesu INTEGER DEFAULT 0, "
            Query &= " f0602_cdrugmargin DOUBLE DEFAULT 0, "
            Query &= " f0602_cschong DOUBLE DEFAULT 0, "
            Query &= " f0602_sdrugmargin DOUBLE DEFAULT 0, "
            Query &= " f0602_sschong DOUBLE DEFAULT 0, "
            ' These eighteen columns, from f0602_cachongkumak through f0602_sbonadd, are NOT NULL
            ' without a default. An insert into a new table has to name each of them unless the
            ' server's SQL mode supplies an implicit zero.
            Query &= " f0602_cachongkumak DOUBLE NOT NULL, "
            Query &= " f0602_sachongkumak DOUBLE NOT NULL, "
            Query &= " f0602_bhbonminus DOUBLE NOT NULL, "
            Query &= " f0602_bhbonadd DOUBLE NOT NULL, "
            Query &= " f0602_cbhbonkumak DOUBLE NOT NULL, "
            Query &= " f0602_sbhbonkumak DOUBLE NOT NULL, "
            Query &= " f0602_pbonminus DOUBLE NOT NULL, "
            Query &= " f0602_pbonadd DOUBLE NOT NULL, "
            Query &= " f0602_cpchongkumak DOUBLE NOT NULL, "
            Query &= " f0602_cpbonkumak DOUBLE NOT NULL, "
            Query &= " f0602_cpchungkumak DOUBLE NOT NULL, "
            Query &= " f0602_cpbchungkumak DOUBLE NOT NULL, "
            Query &= " f0602_spchongkumak DOUBLE NOT NULL, "
            Query &= " f0602_spbonkumak DOUBLE NOT NULL, "
            Query &= " f0602_spchungkumak DOUBLE NOT NULL, "
            Query &= " f0602_spbchungkumak DOUBLE NOT NULL, "
            Query &= " f0602_sbonminus DOUBLE NOT NULL, "
            Query &= " f0602_sbonadd DOUBLE NOT NULL, "
            Query &= " f0602_enctype VARCHAR(1) DEFAULT 'Y', "
            ' The key has five columns and leaves out f0602_cnum. Two rows that differ only in
            ' cnum therefore collide.
            Query &= " PRIMARY KEY ( f0602_schasu, f0602_jupnum, f0602_mcnum, f0602_chilyun, f0602_milyun )) "
            If WSREC.DBEtc = "4" Then
                Query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, Query, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Creates the table or upgrades it in two independent steps: it adds the f0603_index and
    ''' f0603_bsayu pair, and it retypes f0603_ycode when its type differs from VARCHAR(9).
    ''' </summary>
    Private Sub F0603Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim tbList As DataTable
        tbList = TableSchema_SetDataTable(myCon, DbName, tbName)

        If tbList.Rows.Count <> 0 Then
            ' f0603_index and f0603_bsayu are added together, and only the presence of f0603_bsayu
            ' is checked. Existing rows get '0' and '' from the defaults.
            If FieldExist(tbList, "f0603_bsayu") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query &= " ADD f0603_index VARCHAR(1) DEFAULT '0', "
                Query &= " ADD f0603_bsayu VARCHAR(8) DEFAULT '' "
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' FieldTypeExist compares the column's type against "VARCHAR(9)". MODIFY restates the
            ' whole column definition, so the result is VARCHAR(9) NOT NULL with no default.
            ' Inserts must then supply f0603_ycode.
            If FieldTypeExist(tbList, "f0603_ycode", "VARCHAR(9)") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query &= " MODIFY f0603_ycode VARCHAR(9) NOT NULL "
                DB_EXECUTE(myCon, Query, DbName)
            End If
        Else
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " f0603_schasu VARCHAR(8) NOT NULL, "
            Query &= " f0603_jupnum VARCHAR(8) NOT NULL, "
            Query &= " f0603_mcnum VARCHAR(5) NOT NULL, "
            Query &= " f0603_chilyun VARCHAR(3) NOT NULL, "
            Query &= " f0603_cnum VARCHAR(10) NOT NULL, "
            Query &= " f0603_milyun VARCHAR(5) NOT NULL, "
            Query &= " f0603_julnum INTEGER NOT NULL, "
            Query &= " f0603_dup INTEGER NOT NULL, "
            Query &= " f0603_gubun VARCHAR(1) DEFAULT '', "
            ' f0603_sayu is NOT NULL because it is the last key column. Rows that match in every
            ' other key part are told apart by sayu.
            Query &= " f0603_sayu VARCHAR(2) NOT NULL , "
            Query &= " f0603_jokumak DOUBLE, "
            Query &= " f0603_reason VARCHAR(2) DEFAULT '', "
            Query &= " f0603_bigo TEXT, "
            ' The default is a single space, not an empty string. A query testing f0603_ycode = ''
            ' does not match rows that took this default.
            Query &= " f0603_ycode VARCHAR(9) DEFAULT ' ', "
            Query &= " f0603_danga DOUBLE DEFAULT 0, "
            Query &= " f0603_ilto DOUBLE DEFAULT 0, "
            Query &= " f0603_chongto INTEGER DEFAULT 0, "
            Query &= " f0603_sebusayu VARCHAR(2) DEFAULT '', "
            ' f0603_htoyak is single-precision FLOAT, while the matching f0607_htoyak column is
            ' DOUBLE.
            Query &= " f0603_htoyak FLOAT DEFAULT 0, "
            Query &= " f0603_mdanga DOUBLE DEFAULT 0, "
            Query &= " f0603_drugmargin DOUBLE DEFAULT 0, "
            Query &= " f0603_index VARCHAR(1) DEFAULT '0', "
            Query &= " f0603_bsayu VARCHAR(8) DEFAULT '', "
            ' Nine-column key. f0603_julnum and f0603_dup are INTEGER here, so they sort
            ' numerically within the key.
            Query &= " PRIMARY KEY ( f0603_schasu, f0603_jupnum, f0603_mcnum, f0603_chilyun, f0603_cnum, f0603_milyun, f0603_julnum, f0603_dup, f0603_sayu )) "
            If WSREC.DBEtc = "4" Then
                Query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, Query, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Follows the same create-or-upgrade pattern as F0602Create, with three ALTER groups and no
    ''' enctype step.
    ''' </summary>
    Private Sub F0604Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim tbList As DataTable
        tbList = TableSchema_SetDataTable(myCon, DbName, tbName)

        If tbList.Rows.Count <> 0 Then
            If FieldExist(tbList, "f0604_cachongkumak") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query &= " ADD f0604_cachongkumak DOUBLE NOT NULL, "
                Query &= " ADD f0604_sachongkumak DOUBLE NOT NULL "
                'NULL 이슈
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' This group probes and adds f0604_sbhbonminus and f0604_sbhbonadd, whereas
            ' F0602Create names the matching pair f0602_bhbonminus and f0602_bhbonadd.
            If FieldExist(tbList, "f0604_sbhbonminus") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query &= " ADD f0604_sbhbonminus DOUBLE NOT NULL, "
                Query &= " ADD f0604_sbhbonadd DOUBLE NOT NULL, "
                Query &= " ADD f0604_cbhbonkumak DOUBLE NOT NULL, "
                Query &= " ADD f0604_sbhbonkumak DOUBLE NOT NULL "
                'NULL 이슈
                DB_EXECUTE(myCon, Query, DbName)
            End If
            ' The presence of f0604_pbonminus alone stands for all twelve columns in this block.
            ' As above, existing rows receive zero for each new NOT NULL DOUBLE.
            If FieldExist(tbList, "f0604_pbonminus") = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query &= " ADD f0604_pbonminus DOUBLE NOT NULL, "
                Query &= " ADD f0604_pbonadd DOUBLE NOT NULL, "
                Query &= " ADD f0604_cpchongkumak DOUBLE NOT NULL, "
                Query &= " ADD f0604_cpbonkumak DOUBLE NOT NULL, "
                Query &= " ADD f0604_cpchungkumak DOUBLE NOT NULL, "
                Query &= " ADD f0604_cpbchungkumak DOUBLE NOT NULL, "
                Query &= " ADD f0604_spchongkumak DOUBLE NOT NULL, "
                Query &= " ADD f0604_spbonkumak DOUBLE NOT NULL, "
                Query &= " ADD f0604_spchungkumak DOUBLE NOT NULL, "
                Query &= " ADD f0604_spbchungkumak DOUBLE NOT NULL, "
                Query &= " ADD f0604_sbonminus DOUBLE NOT NULL, "
                Query &= " ADD f0604_sbonadd DOUBLE NOT NULL "
                'NULL 이슈
                DB_EXECUTE(myCon, Query, DbName)
            End If
        Else
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " f0604_schasu VARCHAR(8) NOT NULL, "
            Query &= " f0604_jupnum VARCHAR(8) NOT NULL, "
            Query &= " f0604_mcnum VARCHAR(5) NOT NULL, "
            Query &= " f0604_chilyun VARCHAR(3) NOT NULL, "
            Query &= " f0604_cnum VARCHAR(10) NOT NULL, "
            ' The summary amounts are nullable DOUBLE with no DEFAULT and store NULL when omitted.
            ' The drug-margin and chong columns below default to 0.
            Query &= " f0604_cgunsusogae DOUBLE, "
            Query &= " f0604_cchongsogae DOUBLE, "
            Query &= " f0604_cbonsogae DOUBLE, "
            Query &= " f0604_csangkumak DOUBLE, "
            Query &= " f0604_cbohosogae DOUBLE, "
            Query &= " f0604_sgunsusogae DOUBLE, "
            Query &= " f0604_schongsogae DOUBLE, "
            Query &= " f0604_sbonsogae DOUBLE, "
            Query &= " f0604_ssangkumak DOUBLE, "
            Query &= " f0604_sdaebulkumak DOUBLE, "
            Query &= " f0604_sjangkumak DOUBLE, "
            Query &= " f0604_sbohosogae DOUBLE, "
            Query &= " f0604_sjahwakgunsu DOUBLE, "
            Query &= " f0604_sbonhwankumak DOUBLE, "
            Query &= " f0604_sbonaddkumak DOUBLE, "
            Query &= " f0604_ssutakkumak DOUBLE, "
            Query &= " f0604_ssimsakumak DOUBLE, "
            Query &= " f0604_jgunsu DOUBLE, "
            Query &= " f0604_jchongsogae DOUBLE, "
            Query &= " f0604_ggunsu DOUBLE, "
            Query &= " f0604_gjosogae DOUBLE, "
            Query &= " f0604_cchong DOUBLE DEFAULT 0, "
            Query &= " f0604_cbchung DOUBLE DEFAULT 0, "
            Query &= " f0604_ccbchung DOUBLE DEFAULT 0, "
            Query &= " f0604_schong DOUBLE DEFAULT 0, "
            Query &= " f0604_sbchung DOUBLE DEFAULT 0, "
            Query &= " f0604_ssbchung DOUBLE DEFAULT 0, "
            Query &= " f0604_cdrugmargin DOUBLE DEFAULT 0, "
            Query &= " f0604_cschong DOUBLE DEFAULT 0, "
            Query &= " f0604_sdrugmargin DOUBLE DEFAULT 0, "
            Query &= " f0604_sschong DOUBLE DEFAULT 0, "
            Query &= " f0604_jdrugmargin DOUBLE DEFAULT 0, "
            Query &= " f0604_cjangkumak DOUBLE, "
            ' Eighteen NOT NULL columns without defaults, the same set the ALTER blocks add.
            ' Inserts into a freshly created table must supply each one.
            Query &= " f0604_cachongkumak DOUBLE NOT NULL, "
            Query &= " f0604_sachongkumak DOUBLE NOT NULL, "
            Query &= " f0604_sbhbonminus DOUBLE NOT NULL, "
            Query &= " f0604_sbhbonadd DOUBLE NOT NULL, "
            Query &= " f0604_cbhbonkumak DOUBLE NOT NULL, "
            Query &= " f0604_sbhbonkumak DOUBLE NOT NULL, "
            Query &= " f0604_pbonminus DOUBLE NOT NULL, "
            Query &= " f0604_pbonadd DOUBLE NOT NULL, "
            Query &= " f0604_cpchongkumak DOUBLE NOT NULL, "
            Query &= " f0604_cpbonkumak DOUBLE NOT NULL, "
            Query &= " f0604_cpchungkumak DOUBLE NOT NULL, "
            Query &= " f0604_cpbchungkumak DOUBLE NOT NULL, "
            Query &= " f0604_spchongkumak DOUBLE NOT NULL, "
            Query &= " f0604_spbonkumak DOUBLE NOT NULL, "
            Query &= " f0604_spchungkumak DOUBLE NOT NULL, "
            Query &= " f0604_spbchungkumak DOUBLE NOT NULL, "
            Query &= " f0604_sbonminus DOUBLE NOT NULL, "
            Query &= " f0604_sbonadd DOUBLE NOT NULL, "
            ' The four-column key leaves out f0604_cnum, so there is at most one row per schasu,
            ' jupnum, mcnum and chilyun combination.
            Query &= " PRIMARY KEY ( f0604_schasu, f0604_jupnum, f0604_mcnum, f0604_chilyun)) "
            If WSREC.DBEtc = "4" Then
                Query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, Query, DbName)

        End If
    End Sub

    ''' <summary>
    ''' Only creates the table. An existing table is left untouched even if its columns differ.
    ''' </summary>
    Private Sub F0605Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim tbList As DataTable
        tbList = TableSchema_SetDataTable(myCon, DbName, tbName)

        If tbList.Rows.Count = 0 Then

            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " f0605_schasu VARCHAR(8) NOT NULL, "
            Query &= " f0605_jupnum VARCHAR(8) NOT NULL , "
            Query &= " f0605_mcnum VARCHAR(5) NOT NULL , "
            Query &= " f0605_chilyun VARCHAR(3) NOT NULL , "
            Query &= " f0605_cnum VARCHAR(10) NOT NULL, "
            Query &= " f0605_milyun VARCHAR(5) NOT NULL , "
            Query &= " f0605_julnum VARCHAR(4) NOT NULL , "
            Query &= " f0605_sutakkiho VARCHAR(8) DEFAULT '', "
            Query &= " f0605_sutakkumak DOUBLE, "
            Query &= " f0605_chcode VARCHAR(2) DEFAULT '', "
            Query &= " f0605_bigo TEXT, "
            ' The key omits f0605_chilyun and f0605_cnum even though both are NOT NULL. Two rows
            ' that differ only in those two columns collide.
            Query &= " PRIMARY KEY ( f0605_schasu, f0605_jupnum, f0605_mcnum, f0605_milyun, f0605_julnum )) "
            If WSREC.DBEtc = "4" Then
                Query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, Query, DbName)

        End If
    End Sub

    ''' <summary>
    ''' Only creates the table. f0606_gyobu is a required 13-character key part between f0606_milyun
    ''' and f0606_julnum.
    ''' </summary>
    Private Sub F0606Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim tbList As DataTable
        tbList = TableSchema_SetDataTable(myCon, DbName, tbName)

        If tbList.Rows.Count = 0 Then

            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " f0606_schasu VARCHAR(8) NOT NULL, "
            Query &= " f0606_jupnum VARCHAR(8) NOT NULL, "
            Query &= " f0606_mcnum VARCHAR(5) NOT NULL, "
            Query &= " f0606_chilyun VARCHAR(3) NOT NULL , "
            Query &= " f0606_cnum VARCHAR(10) NOT NULL, "
            Query &= " f0606_milyun VARCHAR(5) NOT NULL , "
            Query &= " f0606_gyobu VARCHAR(13) NOT NULL , "
            Query &= " f0606_julnum VARCHAR(4) NOT NULL, "
            Query &= " f0606_dup INTEGER NOT NULL, "
            Query &= " f0606_sayu VARCHAR(2) DEFAULT '', "
            ' f0606_johaesu is DOUBLE here, while f0602_johaesu is INTEGER DEFAULT 0.
            Query &= " f0606_johaesu DOUBLE, "
            Query &= " f0606_bigo TEXT, "
            ' The nine-column key includes f0606_chilyun and f0606_cnum, unlike the F0605 key.
            Query &= " PRIMARY KEY ( f0606_schasu, f0606_jupnum, f0606_mcnum, f0606_chilyun, f0606_cnum, f0606_milyun, f0606_gyobu, f0606_julnum, f0606_dup )) "
            If WSREC.DBEtc = "4" Then
                Query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, Query, DbName)

        End If
    End Sub

    ''' <summary>
    ''' Only creates the table. Its key and amount columns resemble those of F0603Create, but
    ''' without f0603_sayu's place in the key.
    ''' </summary>
    Private Sub F0607Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim tbList As DataTable
        tbList = TableSchema_SetDataTable(myCon, DbName, tbName)

        If tbList.Rows.Count = 0 Then

            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " f0607_schasu VARCHAR(8) NOT NULL, "
            Query &= " f0607_jupnum VARCHAR(8) NOT NULL, "
            Query &= " f0607_mcnum VARCHAR(5) NOT NULL, "
            Query &= " f0607_chilyun VARCHAR(3) NOT NULL, "
            Query &= " f0607_cnum VARCHAR(10) NOT NULL, "
            Query &= " f0607_milyun VARCHAR(5) NOT NULL, "
            ' f0607_julnum is INTEGER, while F0605, F0606 and F0608 store julnum as VARCHAR(4). As
            ' strings, '10' sorts before '9'; as integers, 9 sorts before 10.
            Query &= " f0607_julnum INTEGER  NOT NULL , "
            Query &= " f0607_dup INTEGER NOT NULL, "
            ' f0607_sayu is NOT NULL with up to six characters, but it is not part of the key. A
            ' second row with the same key and a different sayu is a duplicate.
            Query &= " f0607_sayu VARCHAR(6) NOT NULL, "
            Query &= " f0607_ycode VARCHAR(9) DEFAULT '', "
            Query &= " f0607_danga DOUBLE DEFAULT 0, "
            Query &= " f0607_htoyak DOUBLE DEFAULT 0, "
            Query &= " f0607_ilto DOUBLE DEFAULT 0, "
            Query &= " f0607_chongto INTEGER DEFAULT 0, "
            Query &= " f0607_kumak DOUBLE, "
            Query &= " f0607_bigo TEXT, "
            ' Eight-column key ending in f0607_julnum and f0607_dup.
            Query &= " PRIMARY KEY ( f0607_schasu, f0607_jupnum, f0607_mcnum, f0607_chilyun, f0607_cnum, f0607_milyun, f0607_julnum, f0607_dup )) "
            If WSREC.DBEtc = "4" Then
                Query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, Query, DbName)

        End If
    End Sub

    ''' <summary>
    ''' Only creates the table. It has the same shape and nine-column key as F0606Create, with a
    ''' six-character f0608_sayu and f0608_haesu in place of f0606_johaesu.
    ''' </summary>
    Private Sub F0608Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim tbList As DataTable
        tbList = TableSchema_SetDataTable(myCon, DbName, tbName)

        If tbList.Rows.Count = 0 Then

            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " f0608_schasu VARCHAR(8) NOT NULL, "
            Query &= " f0608_jupnum VARCHAR(8) NOT NULL, "
            Query &= " f0608_mcnum VARCHAR(5) NOT NULL, "
            Query &= " f0608_chilyun VARCHAR(3) NOT NULL, "
            Query &= " f0608_cnum VARCHAR(10) NOT NULL, "
            Query &= " f0608_milyun VARCHAR(5) NOT NULL, "
            Query &= " f0608_gyobu VARCHAR(13) NOT NULL, "
            Query &= " f0608_julnum VARCHAR(4) NOT NULL, "
            Query &= " f0608_dup INTEGER NOT NULL, "
            Query &= " f0608_sayu VARCHAR(6) DEFAULT '', "
            Query &= " f0608_haesu DOUBLE, "
            Query &= " f0608_bigo TEXT, "
            Query &= " PRIMARY KEY ( f0608_schasu, f0608_jupnum, f0608_mcnum, f0608_chilyun, f0608_cnum, f0608_milyun, f0608_gyobu, f0608_julnum, f0608_dup )) "
            If WSREC.DBEtc = "4" Then
                Query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, Query, DbName)

        End If
    End Sub

    ''' <summary>
    ''' Only creates the table. The seven columns repeat the first seven of F0601Create under the
    ''' f0611 prefix.
    ''' </summary>
    Private Sub F0611Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim tbList As DataTable
        tbList = TableSchema_SetDataTable(myCon, DbName, tbName)

        If tbList.Rows.Count = 0 Then

            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query &= " f0611_schasu VARCHAR(8) NOT NULL, "
            Query &= " f0611_tymd VARCHAR(8) NOT NULL, "
            Query &= " f0611_snum VARCHAR(4) NOT NULL, "
            Query &= " f0611_yoyangnum VARCHAR(8) NOT NULL, "
            Query &= " f0611_version VARCHAR(3) NOT NULL, "
            Query &= " f0611_jiwoncode VARCHAR(2) DEFAULT '', "
            Query &= " f0611_chamgo TEXT, "
            ' The key is the F0601 key without a jupnum part: schasu, snum, tymd, yoyangnum and
            ' version.
            Query &= " PRIMARY KEY(f0611_schasu,f0611_snum,f0611_tymd,f0611_yoyangnum,f0611_version)) "
            If WSREC.DBEtc = "4" Then
                Query &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, Query, DbName)

        End If
    End Sub

#End Region

End Class
