' Creates or upgrades four MySQL/MariaDB tables on the given connection. Three of them are keyed
' by an auto-increment number, and one is keyed by a composite natural key. Each routine first
' reads the target table's schema through TableSchema_SetDataTable. An empty result sends it down
' a path that builds one full CREATE TABLE IF NOT EXISTS. Otherwise FieldExist or FieldTypeExist
' probes for a marker column, and each missing marker triggers the ALTER TABLE that adds it. Every
' statement is built as a string and sent through DB_EXECUTE, and the shared WSREC.DBEtc setting
' decides whether engine options are appended to CREATE statements.
Option Strict Off
Option Explicit On


Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Brings the it_ table to the layout the CREATE branch defines, whether the table is absent,
    ''' in its oldest form, or partly upgraded. Each upgrade step is one ALTER TABLE statement, so
    ''' its columns and indexes are added together or not at all.
    ''' </summary>
    Private Sub ItLogCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim WSQL As String = ""

        ' The schema is read once, so every check below sees the columns as they were before any
        ' ALTER in this call. Each step is guarded by a column that the step itself adds, so a
        ' later call finds the marker and skips the step.
        Dim MyDT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)


        ' A non-empty schema result is taken to mean the table exists. Zero rows sends control to
        ' the CREATE branch instead of the upgrade checks.
        If MyDT.Rows.Count <> 0 Then
            ' it_auto marks the first conversion. A table without it still has its older primary
            ' key and its older itindex, and both are dropped and rebuilt within this single
            ' statement.
            If FieldExist(MyDT, "it_auto") = False Then
                WSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                WSQL = WSQL & " DROP PRIMARY KEY, "
                WSQL = WSQL & " DROP INDEX itindex, "
                ' Each ADD ... FIRST puts its column in position one, so the three FIRST clauses,
                ' applied in order, leave it_logauto, it_date, it_auto ahead of the old columns.
                ' That is the same order the CREATE branch uses. Existing rows receive MySQL's
                ' implicit values for NOT NULL columns without a DEFAULT: 0 for it_auto and an
                ' empty string for it_date.
                WSQL = WSQL & " ADD it_auto BIGINT NOT NULL FIRST, "
                WSQL = WSQL & " ADD it_date VARCHAR(20) NOT NULL FIRST, "
                ' MySQL accepts an AUTO_INCREMENT column only if it is part of a key. The ADD
                ' PRIMARY KEY near the end of this same statement satisfies that, and existing
                ' rows are numbered as the column is filled.
                WSQL = WSQL & " ADD it_logauto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                WSQL = WSQL & " ADD it_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                WSQL = WSQL & " ADD it_indate VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD it_update VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD it_dcdate VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD it_upuser VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD it_dcuser VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD it_insign MEDIUMBLOB, "
                WSQL = WSQL & " ADD it_upsign MEDIUMBLOB, "
                WSQL = WSQL & " ADD it_dcsign MEDIUMBLOB, "
                WSQL = WSQL & " ADD it_incert TEXT, "
                WSQL = WSQL & " ADD it_upcert TEXT, "
                WSQL = WSQL & " ADD it_dccert TEXT, "
                WSQL = WSQL & " ADD it_etc11 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD it_etc12 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD it_etc13 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD it_etc14 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD it_etc15 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD PRIMARY KEY ( it_logauto ), "
                ' it_dc, added earlier in this statement, is already usable as an index column
                ' here. The name itindex can be reused only because the DROP INDEX above frees it
                ' within the same ALTER.
                WSQL = WSQL & " ADD INDEX emritindex ( it_chart, it_ibymd, it_dc ), "
                WSQL = WSQL & " ADD INDEX itindex ( it_chart, it_ibymd, it_saup, it_fymd, it_dc ) "
                DB_EXECUTE(myCon, WSQL, DbName)
            End If

            ' it_jumin is redefined together with the it_enctype marker. MODIFY replaces the whole
            ' column definition, so any earlier default or attribute on it_jumin that is not
            ' repeated here does not survive.
            If FieldExist(MyDT, "it_enctype") = False Then
                ' This statement and the next two name the table without DbName, so MySQL resolves
                ' it in the connection's current default database. The other steps qualify it with
                ' DbName.
                WSQL = " ALTER TABLE " & tbName & " "
                WSQL = WSQL & " ADD it_enctype VARCHAR(1) DEFAULT 'Y', "
                WSQL = WSQL & " MODIFY it_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, WSQL, DbName)
            End If

            ' it_birthday is the only marker. it_sex has no check of its own and relies on
            ' arriving in the same statement.
            If FieldExist(MyDT, "it_birthday") = False Then
                WSQL = " ALTER TABLE " & tbName & " "
                WSQL = WSQL & " ADD it_birthday VARCHAR(8) DEFAULT '', "
                WSQL = WSQL & " ADD it_sex VARCHAR(1) DEFAULT '' "
                DB_EXECUTE(myCon, WSQL, DbName)
            End If

            ' it_highrisk guards the whole group, so it_etc16 through it_etc20 are assumed present
            ' whenever it_highrisk is.
            If FieldExist(MyDT, "it_highrisk") = False Then
                WSQL = " ALTER TABLE " & tbName & " "
                WSQL = WSQL & " ADD it_highrisk VARCHAR(1) DEFAULT '0', "
                WSQL = WSQL & " ADD it_etc16 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD it_etc17 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD it_etc18 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD it_etc19 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD it_etc20 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, WSQL, DbName)
            End If

            ' it_guardianname stands in for all four guardian columns, which are added together.
            If FieldExist(MyDT, "it_guardianname") = False Then
                WSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                WSQL = WSQL & " ADD it_guardianname VARCHAR(50) DEFAULT '', "
                WSQL = WSQL & " ADD it_guardiantel VARCHAR(30) DEFAULT '', "
                WSQL = WSQL & " ADD it_guardianname2 VARCHAR(50) DEFAULT '', "
                WSQL = WSQL & " ADD it_guardiantel2 VARCHAR(30) DEFAULT '' "
                DB_EXECUTE(myCon, WSQL, DbName)
            End If

            ' This step keys on a column's type, not its presence. Only when FieldTypeExist
            ' reports it_group as VARCHAR(2) is it widened to VARCHAR(10), after which the check
            ' no longer matches. The CREATE branch below still declares it_group VARCHAR(2), so a
            ' table just created is widened by the next call that finds it existing.
            If FieldTypeExist(MyDT, "it_group", "VARCHAR(2)") = True Then
                WSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                WSQL = WSQL & " MODIFY it_group VARCHAR(10) DEFAULT '' "
                DB_EXECUTE(myCon, WSQL, DbName)
            End If

            ' it_etc21 is both the marker and the only column added, so a repeat call adds
            ' nothing.
            If FieldExist(MyDT, "it_etc21") = False Then
                WSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                WSQL = WSQL & " ADD it_etc21 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, WSQL, DbName)
            End If

        Else
            ' The new-table layout includes every column the ALTER steps add, so a freshly created
            ' table passes all presence checks above. IF NOT EXISTS stops this statement from
            ' failing if the table is already there despite an empty schema result.
            WSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            WSQL = WSQL & " it_logauto BIGINT NOT NULL AUTO_INCREMENT, "
            WSQL = WSQL & " it_date VARCHAR(20) NOT NULL, "
            WSQL = WSQL & " it_auto BIGINT NOT NULL, "
            WSQL = WSQL & " it_chart VARCHAR(8) NOT NULL, "
            WSQL = WSQL & " it_ibymd VARCHAR(8) NOT NULL, "
            WSQL = WSQL & " it_ibtime VARCHAR(8) DEFAULT '', "
            WSQL = WSQL & " it_saup VARCHAR(2) NOT NULL, "
            WSQL = WSQL & " it_fymd VARCHAR(8) DEFAULT '', "
            WSQL = WSQL & " it_jinchal VARCHAR(2) DEFAULT '', "
            WSQL = WSQL & " it_chojae VARCHAR(2) DEFAULT '', "
            WSQL = WSQL & " it_gubun VARCHAR(1) DEFAULT '', "
            WSQL = WSQL & " it_suname VARCHAR(50) DEFAULT '', "
            WSQL = WSQL & " it_jumin VARCHAR(48) DEFAULT '', "
            WSQL = WSQL & " it_teymd VARCHAR(8) DEFAULT '', "
            WSQL = WSQL & " it_tetime VARCHAR(9) DEFAULT '', "
            WSQL = WSQL & " it_bscode VARCHAR(9) DEFAULT '', "
            WSQL = WSQL & " it_chamoney VARCHAR(8) DEFAULT '', "
            WSQL = WSQL & " it_sikdae VARCHAR(8) DEFAULT '', "
            WSQL = WSQL & " it_doload VARCHAR(1) DEFAULT '', "
            WSQL = WSQL & " it_ibload VARCHAR(1) DEFAULT '', "
            WSQL = WSQL & " it_chamgo VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " it_gongsang VARCHAR(1) DEFAULT '', "
            WSQL = WSQL & " it_gongje VARCHAR(1) DEFAULT '', "
            WSQL = WSQL & " it_drgcode VARCHAR(8) DEFAULT '', "
            WSQL = WSQL & " it_tedaegi VARCHAR(1) DEFAULT '', "
            WSQL = WSQL & " it_username VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " it_etc1 VARCHAR(50) DEFAULT '', "
            WSQL = WSQL & " it_etc2 VARCHAR(50) DEFAULT '', "
            WSQL = WSQL & " it_etc3 VARCHAR(50) DEFAULT '', "
            WSQL = WSQL & " it_etc4 VARCHAR(50) DEFAULT '', "
            WSQL = WSQL & " it_etc5 VARCHAR(50) DEFAULT '', "
            WSQL = WSQL & " it_ing VARCHAR(1) DEFAULT '0', "
            WSQL = WSQL & " it_np VARCHAR(1) DEFAULT '0', "
            ' Declared as VARCHAR(2) here, the width that the FieldTypeExist step above looks for
            ' and widens.
            WSQL = WSQL & " it_group VARCHAR(2) DEFAULT '', "
            WSQL = WSQL & " it_sanggubun VARCHAR(1) DEFAULT '0', "
            WSQL = WSQL & " it_sangkumak DOUBLE DEFAULT 0, "
            WSQL = WSQL & " it_etc6 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " it_etc7 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " it_etc8 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " it_etc9 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " it_etc10 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " it_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            WSQL = WSQL & " it_indate VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " it_update VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " it_dcdate VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " it_upuser VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " it_dcuser VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " it_insign MEDIUMBLOB, "
            WSQL = WSQL & " it_upsign MEDIUMBLOB, "
            WSQL = WSQL & " it_dcsign MEDIUMBLOB, "
            WSQL = WSQL & " it_incert TEXT, "
            WSQL = WSQL & " it_upcert TEXT, "
            WSQL = WSQL & " it_dccert TEXT, "
            WSQL = WSQL & " it_etc11 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " it_etc12 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " it_etc13 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " it_etc14 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " it_etc15 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " it_enctype VARCHAR(1) DEFAULT 'Y', "
            WSQL = WSQL & " it_birthday VARCHAR(8) DEFAULT '', "
            WSQL = WSQL & " it_sex VARCHAR(1) DEFAULT '', "
            WSQL = WSQL & " it_highrisk VARCHAR(1) DEFAULT '0', "
            WSQL = WSQL & " it_etc16 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " it_etc17 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " it_etc18 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " it_etc19 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " it_etc20 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " it_guardianname VARCHAR(50) DEFAULT '', "
            WSQL = WSQL & " it_guardiantel VARCHAR(30) DEFAULT '', "
            WSQL = WSQL & " it_guardianname2 VARCHAR(50) DEFAULT '', "
            WSQL = WSQL & " it_guardiantel2 VARCHAR(30) DEFAULT '', "
            WSQL = WSQL & " it_etc21 VARCHAR(255) DEFAULT '', "
            ' The key and index names match those used by the upgrade path, so both paths end with
            ' the same key and indexes.
            WSQL = WSQL & " PRIMARY KEY ( it_logauto ), "
            WSQL = WSQL & " INDEX emritindex ( it_chart, it_ibymd, it_dc ), "
            ' The doubled closing parenthesis ends the column list, which lets table options be
            ' appended directly after it.
            WSQL = WSQL & " INDEX itindex ( it_chart, it_ibymd, it_saup, it_fymd, it_dc )) "
            ' When WSREC.DBEtc equals "4", the table is created with the Aria engine, page row
            ' format and Transactional=0. Otherwise the server's default engine applies. Only the
            ' CREATE path gets these options, so a table upgraded through ALTER keeps whatever
            ' engine it already had.
            If WSREC.DBEtc = "4" Then
                WSQL = WSQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' The one statement creates the table with all its columns, its key and both indexes.
            DB_EXECUTE(myCon, WSQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Applies the same create-or-upgrade pattern to the ch_ table, but with a single upgrade step
    ''' keyed on ch_auto.
    ''' </summary>
    Private Sub IchLogCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim WSQL As String = ""

        Dim MyDT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If MyDT.Rows.Count <> 0 Then
            ' ch_auto marks the conversion. Unlike the it_ case, only the primary key is dropped,
            ' so any secondary indexes already on the table remain alongside the new one.
            If FieldExist(MyDT, "ch_auto") = False Then
                WSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                WSQL = WSQL & " DROP PRIMARY KEY, "
                ' The four FIRST clauses apply in order: ch_itauto, then ch_auto before it, then
                ' ch_date, then ch_logauto. The result is ch_logauto, ch_date, ch_auto, ch_itauto,
                ' matching the CREATE order below.
                WSQL = WSQL & " ADD ch_itauto BIGINT NOT NULL FIRST, "
                WSQL = WSQL & " ADD ch_auto BIGINT NOT NULL FIRST, "
                WSQL = WSQL & " ADD ch_date VARCHAR(20) NOT NULL FIRST, "
                ' The AUTO_INCREMENT column is legal only because the ADD PRIMARY KEY at the end
                ' of this statement makes it the key.
                WSQL = WSQL & " ADD ch_logauto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                WSQL = WSQL & " ADD ch_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                WSQL = WSQL & " ADD ch_indate VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD ch_update VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD ch_dcdate VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD ch_inuser VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD ch_upuser VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD ch_dcuser VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD ch_insign MEDIUMBLOB, "
                WSQL = WSQL & " ADD ch_upsign MEDIUMBLOB, "
                WSQL = WSQL & " ADD ch_dcsign MEDIUMBLOB, "
                WSQL = WSQL & " ADD ch_incert TEXT, "
                WSQL = WSQL & " ADD ch_upcert TEXT, "
                WSQL = WSQL & " ADD ch_dccert TEXT, "
                WSQL = WSQL & " ADD ch_etc11 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD ch_etc12 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD ch_etc13 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD ch_etc14 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD ch_etc15 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD PRIMARY KEY ( ch_logauto ), "
                ' The upgrade path adds only emrchindex0. emrchindex1 exists only on tables built
                ' by the CREATE branch, so the two paths end with different index sets.
                WSQL = WSQL & " ADD INDEX emrchindex0 ( ch_chart, ch_ibymd, ch_itauto, ch_yuhyung, ch_startymd, ch_saup, ch_kwamok, ch_dc ) "
                DB_EXECUTE(myCon, WSQL, DbName)
            End If
        Else
            ' Full layout for a new table, already carrying every column the upgrade step adds, so
            ' the ch_auto check passes on later calls.
            WSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            WSQL = WSQL & " ch_logauto BIGINT NOT NULL AUTO_INCREMENT, "
            WSQL = WSQL & " ch_date VARCHAR(20) NOT NULL, "
            WSQL = WSQL & " ch_auto BIGINT NOT NULL, "
            WSQL = WSQL & " ch_itauto BIGINT NOT NULL, "
            WSQL = WSQL & " ch_chart VARCHAR(8) NOT NULL, "
            WSQL = WSQL & " ch_ibymd VARCHAR(8) NOT NULL, "
            WSQL = WSQL & " ch_saup VARCHAR(2)  NOT NULL, "
            WSQL = WSQL & " ch_yuhyung VARCHAR(2) NOT NULL, "
            WSQL = WSQL & " ch_startymd VARCHAR(8) NOT NULL, "
            WSQL = WSQL & " ch_endymd VARCHAR(8) DEFAULT '', "
            WSQL = WSQL & " ch_jabo VARCHAR(1) DEFAULT '', "
            WSQL = WSQL & " ch_kwamok VARCHAR(2) NOT NULL, "
            WSQL = WSQL & " ch_gubun VARCHAR(1) DEFAULT '', "
            WSQL = WSQL & " ch_toyakilsu INTEGER DEFAULT 0, "
            WSQL = WSQL & " ch_tetime VARCHAR(4) DEFAULT '', "
            WSQL = WSQL & " ch_simchk VARCHAR(1) DEFAULT '', "
            WSQL = WSQL & " ch_etc1 VARCHAR(50) DEFAULT '0', "
            WSQL = WSQL & " ch_etc2 VARCHAR(5) DEFAULT '', "
            WSQL = WSQL & " ch_sang VARCHAR(1) DEFAULT '', "
            WSQL = WSQL & " ch_bonkumak DOUBLE DEFAULT 0, "
            WSQL = WSQL & " ch_etc3 VARCHAR(50) DEFAULT '', "
            WSQL = WSQL & " ch_etc4 VARCHAR(5) DEFAULT '', "
            WSQL = WSQL & " ch_etc5 VARCHAR(50) DEFAULT '', "
            WSQL = WSQL & " ch_etc6 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " ch_etc7 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " ch_etc8 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " ch_etc9 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " ch_etc10 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " ch_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            WSQL = WSQL & " ch_indate VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " ch_update VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " ch_dcdate VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " ch_inuser VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " ch_upuser VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " ch_dcuser VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " ch_insign MEDIUMBLOB, "
            WSQL = WSQL & " ch_upsign MEDIUMBLOB, "
            WSQL = WSQL & " ch_dcsign MEDIUMBLOB, "
            WSQL = WSQL & " ch_incert TEXT, "
            WSQL = WSQL & " ch_upcert TEXT, "
            WSQL = WSQL & " ch_dccert TEXT, "
            WSQL = WSQL & " ch_etc11 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " ch_etc12 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " ch_etc13 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " ch_etc14 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " ch_etc15 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " PRIMARY KEY ( ch_logauto ), "
            WSQL = WSQL & " INDEX emrchindex0 ( ch_chart, ch_ibymd, ch_itauto, ch_yuhyung, ch_startymd, ch_saup, ch_kwamok, ch_dc ), "
            ' emrchindex1 extends emrchindex0's leading columns with the end date, flags and
            ' ch_etc2/ch_etc4. The closing double parenthesis ends the column list before any
            ' engine options.
            WSQL = WSQL & " INDEX emrchindex1 ( ch_chart, ch_ibymd, ch_itauto, ch_yuhyung, ch_saup, ch_startymd, ch_endymd, ch_gubun, ch_jabo, ch_kwamok, ch_etc2, ch_etc4, ch_dc )) "
            ' Uses the same WSREC.DBEtc switch as the other routines, applied only when the table
            ' is created.
            If WSREC.DBEtc = "4" Then
                WSQL = WSQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, WSQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Applies the create-or-upgrade pattern to the bsh_ table with two upgrade steps. The CREATE
    ''' branch carries the columns and indexes of both steps.
    ''' </summary>
    Private Sub BshLogCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim WSQL As String = ""

        Dim MyDT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If MyDT.Rows.Count <> 0 Then
            '2018-04-07 자체내역 로그 수정
            If FieldExist(MyDT, "bsh_auto") = False Then
                ' The old primary key is dropped and replaced in one statement, so the table is
                ' never left without a key that the AUTO_INCREMENT column needs.
                WSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                WSQL = WSQL & " DROP PRIMARY KEY, "
                ' With each column placed FIRST in turn, the final order is bsh_logauto, bsh_date,
                ' bsh_auto, bsh_itauto, the same as the CREATE layout.
                WSQL = WSQL & " ADD bsh_itauto BIGINT NOT NULL FIRST, "
                WSQL = WSQL & " ADD bsh_auto BIGINT NOT NULL FIRST, "
                WSQL = WSQL & " ADD bsh_date VARCHAR(20) NOT NULL FIRST, "
                WSQL = WSQL & " ADD bsh_logauto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                WSQL = WSQL & " ADD bsh_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                WSQL = WSQL & " ADD bsh_indate VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD bsh_update VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD bsh_dcdate VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD bsh_inuser VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD bsh_upuser VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD bsh_dcuser VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD bsh_insign MEDIUMBLOB, "
                WSQL = WSQL & " ADD bsh_upsign MEDIUMBLOB, "
                WSQL = WSQL & " ADD bsh_dcsign MEDIUMBLOB, "
                WSQL = WSQL & " ADD bsh_incert TEXT, "
                WSQL = WSQL & " ADD bsh_upcert TEXT, "
                WSQL = WSQL & " ADD bsh_dccert TEXT, "
                WSQL = WSQL & " ADD bsh_etc4 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD bsh_etc5 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD PRIMARY KEY ( bsh_logauto ), "
                ' emrbshindex leads with bsh_chart and bsh_ibymd, like the index on the ch_ table.
                WSQL = WSQL & " ADD INDEX emrbshindex ( bsh_chart, bsh_ibymd, bsh_itauto, bsh_ymd, bsh_dc ) "
                DB_EXECUTE(myCon, WSQL, DbName)
            End If

            '2024-01-23
            If FieldExist(MyDT, "bsh_status") = False Then
                ' The probe is bsh_status, although this step also adds bsh_gubun and sixteen
                ' other columns. They all arrive in one statement, so the presence of bsh_status
                ' implies the rest. bsh_gubun and bsh_status are NOT NULL with DEFAULT '0', so
                ' existing rows receive '0'.
                WSQL = " ALTER TABLE " & DbName & "." & tbName & " "
                WSQL = WSQL & " ADD bsh_gubun VARCHAR(1) NOT NULL DEFAULT '0', "
                WSQL = WSQL & " ADD bsh_fromjinchal VARCHAR(2) DEFAULT '', "
                WSQL = WSQL & " ADD bsh_frombscode VARCHAR(9) DEFAULT '', "
                WSQL = WSQL & " ADD bsh_status VARCHAR(1) NOT NULL DEFAULT '0', "
                WSQL = WSQL & " ADD bsh_request TEXT, "
                WSQL = WSQL & " ADD bsh_reply TEXT, "
                WSQL = WSQL & " ADD bsh_reqdate VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD bsh_repdate VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD bsh_requser VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD bsh_repuser VARCHAR(20) DEFAULT '', "
                WSQL = WSQL & " ADD bsh_reqsign MEDIUMBLOB, "
                WSQL = WSQL & " ADD bsh_repsign MEDIUMBLOB, "
                WSQL = WSQL & " ADD bsh_reqcert TEXT, "
                WSQL = WSQL & " ADD bsh_repcert TEXT, "
                WSQL = WSQL & " ADD bsh_etc6 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD bsh_etc7 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD bsh_etc8 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD bsh_etc9 VARCHAR(255) DEFAULT '', "
                WSQL = WSQL & " ADD bsh_etc10 VARCHAR(255) DEFAULT '', "
                ' emrbshindex2 puts bsh_gubun and bsh_status ahead of the emrbshindex columns, so
                ' lookups filtered on those two values can use it.
                WSQL = WSQL & " ADD INDEX emrbshindex2 ( bsh_gubun, bsh_status, bsh_chart, bsh_ibymd, bsh_itauto, bsh_ymd, bsh_dc ) "
                DB_EXECUTE(myCon, WSQL, DbName)
            End If


        Else
            ' Builds the new-table layout: the original columns, then the group from the second
            ' upgrade step, in the same order as that ALTER.
            WSQL = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
            WSQL = WSQL & " bsh_logauto BIGINT NOT NULL AUTO_INCREMENT, "
            WSQL = WSQL & " bsh_date VARCHAR(20) NOT NULL, "
            WSQL = WSQL & " bsh_auto BIGINT NOT NULL, "
            WSQL = WSQL & " bsh_itauto BIGINT NOT NULL, "
            WSQL = WSQL & " bsh_chart VARCHAR(8) NOT NULL, "
            WSQL = WSQL & " bsh_ibymd VARCHAR(8) NOT NULL, "
            WSQL = WSQL & " bsh_ymd VARCHAR(8) NOT NULL, "
            WSQL = WSQL & " bsh_bscode VARCHAR(9) DEFAULT '', "
            WSQL = WSQL & " bsh_etc1 VARCHAR(10) DEFAULT '', "
            WSQL = WSQL & " bsh_etc2 VARCHAR(10) DEFAULT '', "
            WSQL = WSQL & " bsh_etc3 VARCHAR(10) DEFAULT '', "
            WSQL = WSQL & " bsh_jinchal VARCHAR(2) DEFAULT '', "
            WSQL = WSQL & " bsh_time VARCHAR(4) DEFAULT '', "
            WSQL = WSQL & " bsh_sayu TEXT, "
            WSQL = WSQL & " bsh_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            WSQL = WSQL & " bsh_indate VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " bsh_update VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " bsh_dcdate VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " bsh_inuser VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " bsh_upuser VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " bsh_dcuser VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " bsh_insign MEDIUMBLOB, "
            WSQL = WSQL & " bsh_upsign MEDIUMBLOB, "
            WSQL = WSQL & " bsh_dcsign MEDIUMBLOB, "
            WSQL = WSQL & " bsh_incert TEXT, "
            WSQL = WSQL & " bsh_upcert TEXT, "
            WSQL = WSQL & " bsh_dccert TEXT, "
            WSQL = WSQL & " bsh_etc4 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " bsh_etc5 VARCHAR(255) DEFAULT '', "

            '2024-01-23
            WSQL = WSQL & " bsh_gubun VARCHAR(1) NOT NULL DEFAULT '0', "
            WSQL = WSQL & " bsh_fromjinchal VARCHAR(2) DEFAULT '', "
            WSQL = WSQL & " bsh_frombscode VARCHAR(9) DEFAULT '', "
            WSQL = WSQL & " bsh_status VARCHAR(1) NOT NULL DEFAULT '0', "
            WSQL = WSQL & " bsh_request TEXT, "
            WSQL = WSQL & " bsh_reply TEXT, "
            WSQL = WSQL & " bsh_reqdate VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " bsh_repdate VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " bsh_requser VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " bsh_repuser VARCHAR(20) DEFAULT '', "
            WSQL = WSQL & " bsh_reqsign MEDIUMBLOB, "
            WSQL = WSQL & " bsh_repsign MEDIUMBLOB, "
            WSQL = WSQL & " bsh_reqcert TEXT, "
            WSQL = WSQL & " bsh_repcert TEXT, "
            WSQL = WSQL & " bsh_etc6 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " bsh_etc7 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " bsh_etc8 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " bsh_etc9 VARCHAR(255) DEFAULT '', "
            WSQL = WSQL & " bsh_etc10 VARCHAR(255) DEFAULT '', "

            WSQL = WSQL & " PRIMARY KEY ( bsh_logauto ), "
            WSQL = WSQL & " INDEX emrbshindex ( bsh_chart, bsh_ibymd, bsh_itauto, bsh_ymd, bsh_dc ), "
            ' Both indexes are declared here, while on an existing table they come from the two
            ' separate upgrade steps.
            WSQL = WSQL & " INDEX emrbshindex2 ( bsh_gubun, bsh_status, bsh_chart, bsh_ibymd, bsh_itauto, bsh_ymd, bsh_dc )) "
            ' Uses the same WSREC.DBEtc switch for Aria options, applied only on creation.
            If WSREC.DBEtc = "4" Then
                WSQL = WSQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, WSQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the is_ table only when the schema read returns no rows. There is no upgrade branch,
    ''' so an existing table is left as it is, whatever its columns.
    ''' </summary>
    Private Sub IsCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim WSQL As String = ""
        Dim MyDT As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If MyDT.Rows.Count = 0 Then
            WSQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            WSQL = WSQL & " is_chart VARCHAR(8) NOT NULL, "
            WSQL = WSQL & " is_ibymd VARCHAR(8) NOT NULL, "
            WSQL = WSQL & " is_yuhyung VARCHAR(2) NOT NULL, "
            WSQL = WSQL & " is_startymd VARCHAR(8) NOT NULL, "
            WSQL = WSQL & " is_endymd VARCHAR(8) DEFAULT '', "
            WSQL = WSQL & " is_toyakilsu INTEGER DEFAULT 0, "
            WSQL = WSQL & " is_ibwonilsu INTEGER DEFAULT 0, "
            WSQL = WSQL & " is_icuilsu INTEGER  DEFAULT 0, "
            WSQL = WSQL & " is_isoilsu INTEGER  DEFAULT 0, "
            ' The primary key is the natural four-column key (is_chart, is_ibymd, is_yuhyung,
            ' is_startymd), with no auto-increment number. A second row with the same four values
            ' therefore violates the key.
            WSQL = WSQL & " PRIMARY KEY ( is_chart, is_ibymd, is_yuhyung, is_startymd )) "
            ' Uses the same WSREC.DBEtc switch as the other routines to append the Aria engine
            ' options.
            If WSREC.DBEtc = "4" Then
                WSQL = WSQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, WSQL, DbName)
        End If
    End Sub

End Class
