' Makes sure a set of MySQL-compatible tables exists in a given database, creating each one from a
' fixed column list or, for some, bringing an existing table up to date. Every method follows the
' same path: it reads the table's schema into a DataTable through TableSchema_SetDataTable and
' treats an empty result as "table absent". It then issues either one CREATE TABLE IF NOT EXISTS
' or a series of guarded ALTER TABLE statements, all sent through DB_EXECUTE. SnCreate,
' SnLogCreate and MisuCreate both create and migrate, while SnJipCreate and TtCreate only create
' and leave an existing table untouched. The one piece of shared state read is WSREC.DBEtc, which
' decides whether Aria engine options are appended to each CREATE statement.
Imports pelnodexVarSetup.clsVarSetup
Imports pelnodexModCommon.clsComm
Imports MySql.Data.MySqlClient
Imports System.Data.OracleClient
Imports pelnodexModComRecord.clsComRec
Imports pelnodexCalculateStructure
Imports System.Drawing
Imports GrapeCity.Spreadsheet
Imports FarPoint.Win.Spread

Partial Public Class clsConnection


#Region "sn셋팅"
    ''' <summary>
    ''' Brings the sn table to its current layout. When the schema lookup returns columns, each If
    ''' adds or changes only what is missing, so calling this on an up-to-date table sends no SQL at
    ''' all. When the lookup returns nothing, the whole table is created in one statement. A column
    ''' added in one branch must also be added in the other, or newly created and migrated databases
    ''' end up with different layouts.
    ''' </summary>
    Public Sub SnCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        Dim dt As DataTable
        ' The row count of this schema DataTable is the only test for whether the table exists. An
        ' empty result, for any reason, sends control to the CREATE branch.
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            ' Issues MODIFY whenever FieldTypeExist does not report TEXT for sn_sinbunnum, so that
            ' existing tables match the TEXT declaration in the CREATE list below.
            If FieldTypeExist(dt, "sn_sinbunnum", "TEXT") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " MODIFY sn_sinbunnum  TEXT "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' Each guard checks only the first column of its batch. Here sn_drugmargin and
            ' sn_schong are added together, so a table that already has sn_drugmargin is taken to
            ' have sn_schong as well, and no statement is sent. Each batch goes out as one ALTER,
            ' so its columns are added together.
            If FieldExist(dt, "sn_drugmargin") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD sn_drugmargin DOUBLE DEFAULT 0, "
                SQL = SQL & " ADD sn_schong DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            If FieldExist(dt, "sn_notnapbu") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD sn_notnapbu DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' Fifteen columns hang on this one check of sn_etc6: sn_etc6 through sn_etc15 and
            ' sn_kumak1 through sn_kumak5. Each ADD ends with a comma except the last, so
            ' appending a column means adding a comma to the line before it.
            If FieldExist(dt, "sn_etc6") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD sn_etc6 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD sn_etc7 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD sn_etc8 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD sn_etc9 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD sn_etc10 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD sn_etc11 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD sn_etc12 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD sn_etc13 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD sn_etc14 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD sn_etc15 VARCHAR(255) DEFAULT '', "
                SQL = SQL & " ADD sn_kumak1 DOUBLE DEFAULT 0, "
                SQL = SQL & " ADD sn_kumak2 DOUBLE DEFAULT 0, "
                SQL = SQL & " ADD sn_kumak3 DOUBLE DEFAULT 0, "
                SQL = SQL & " ADD sn_kumak4 DOUBLE DEFAULT 0, "
                SQL = SQL & " ADD sn_kumak5 DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' AFTER sn_kihb puts sn_kimisu in the same place it holds in the CREATE list, just
            ' after sn_kihb. The clause requires sn_kihb to exist; if it does not, the whole
            ' statement is rejected and sn_num1 and sn_num2 are not added either.
            If FieldExist(dt, "sn_kimisu") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD sn_kimisu double DEFAULT 0 AFTER sn_kihb, "
                SQL = SQL & " ADD sn_num1 VARCHAR(13) DEFAULT '', "
                SQL = SQL & " ADD sn_num2 VARCHAR(2) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' Rows that already exist take the default when the column is added, so every old row
            ' reads 'Y' in sn_enctype, matching the CREATE default.
            If FieldExist(dt, "sn_enctype") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD sn_enctype VARCHAR(1) DEFAULT 'Y' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else ' 테이블 생성
            ' IF NOT EXISTS matters when the schema lookup came back empty although the table is
            ' present: the server then leaves the existing table as it is and creates nothing.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " sn_saup VARCHAR(2) NOT NULL, "
            SQL = SQL & " sn_weibgu VARCHAR(2) NOT NULL, "
            SQL = SQL & " sn_ymd VARCHAR(8)  NOT NULL, "
            SQL = SQL & " sn_number DOUBLE NOT NULL, "
            SQL = SQL & " sn_chart VARCHAR(8) NOT NULL, "
            SQL = SQL & " sn_yuhyung VARCHAR(2) NOT NULL, "
            SQL = SQL & " sn_sunapgu VARCHAR(1) NOT NULL, "
            SQL = SQL & " sn_magamgu VARCHAR(1) NOT NULL, "
            SQL = SQL & " sn_jinchal VARCHAR(2), "
            SQL = SQL & " sn_cash DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_card DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_misukumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_misusayu VARCHAR(2) DEFAULT '', "
            SQL = SQL & " sn_dckumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_dcsayu VARCHAR(2) DEFAULT '', "
            SQL = SQL & " sn_hbymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " sn_hbkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_hbsayu VARCHAR(2) DEFAULT '', "
            SQL = SQL & " sn_fymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " sn_lymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " sn_wonsunapkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_misutot DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_time VARCHAR(8) DEFAULT '', "
            SQL = SQL & " sn_chongkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_chungkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_boninkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_bigupkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_memoment VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_username VARCHAR(20) DEFAULT '', "
            SQL = SQL & " sn_cashyongkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_cashyonggubun VARCHAR(2) DEFAULT '', "
            SQL = SQL & " sn_sinbunnum TEXT, "
            SQL = SQL & " sn_cashyongnum VARCHAR(20) DEFAULT '', "
            SQL = SQL & " sn_jangkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_daebulkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_sanghankumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_all100 DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_chong DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_bchung DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_achong DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_bchong DOUBLE DEFAULT 0, "
            ' An AUTO_INCREMENT column must be part of a key, which the PRIMARY KEY on sn_auto
            ' provides. Dropping that key would make the server reject this CREATE.
            SQL = SQL & " sn_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL = SQL & " sn_jymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " sn_jauto BIGINT DEFAULT 0, "
            SQL = SQL & " sn_chamgo VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_prevchong DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_prevchung DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_prevbon DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_prevbigup DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_prevjang DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_prevdaebul DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_prevsang DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_prevall100 DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_prevallchong DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_prevbchung DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_prevachong DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_prevbchong DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_prevcash DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_prevcashyong DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_prevcard DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_prevdc DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_prevmisu DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_prevhb DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " sn_gonghyu VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " sn_kwamok VARCHAR(30) DEFAULT '', "
            SQL = SQL & " sn_drgcode VARCHAR(6) DEFAULT '', "
            SQL = SQL & " sn_bscode VARCHAR(13) DEFAULT '', "
            SQL = SQL & " sn_jongbl VARCHAR(1) DEFAULT '', "
            SQL = SQL & " sn_pymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " sn_saupno VARCHAR(10) DEFAULT '', "
            SQL = SQL & " sn_sangho VARCHAR(60) DEFAULT '', "
            SQL = SQL & " sn_daepyo VARCHAR(20) DEFAULT '', "
            SQL = SQL & " sn_juso VARCHAR(100) DEFAULT '', "
            SQL = SQL & " sn_tongyn CHAR(1) DEFAULT '', "
            SQL = SQL & " sn_tongjang CHAR(2) DEFAULT '', "
            SQL = SQL & " sn_kicash DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_kicard DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_kicashyong DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_kidc DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_kihb DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_kimisu DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc5 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_drugmargin DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_schong DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_notnapbu DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_etc6 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc7 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc8 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc9 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc10 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc11 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc12 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc13 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc14 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc15 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_kumak1 DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_kumak2 DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_kumak3 DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_kumak4 DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_kumak5 DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_num1 VARCHAR(13) DEFAULT '', "
            SQL = SQL & " sn_num2 VARCHAR(2) DEFAULT '', "
            SQL = SQL & " sn_enctype VARCHAR(1) DEFAULT 'Y', "


            ' Only sn_auto is unique. Two rows may share every business column, such as sn_saup,
            ' sn_ymd, sn_number and sn_chart. snIndex leads with sn_chart, so it serves lookups by
            ' chart and then date; snindex1 leads with sn_saup. A filter on sn_ymd alone matches
            ' the leading column of neither index.
            SQL = SQL & " PRIMARY KEY ( sn_auto  ), "
            SQL = SQL & " INDEX snIndex ( sn_chart, sn_ymd, sn_number, sn_weibgu ), "
            SQL = SQL & " INDEX snindex1 ( sn_saup, sn_weibgu, sn_ymd, sn_number, sn_chart, sn_yuhyung, sn_sunapgu, sn_magamgu ) )"
            ' Table options have to follow the closing parenthesis, which is why this clause is
            ' appended last. With DBEtc equal to "4" the table uses the Aria engine in page row
            ' format with Transactional=0; any other value leaves the engine to the server
            ' default.
            If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Creates or migrates the log copy of the sn table. It repeats most sn columns and adds
    ''' sn_gubun, sn_dcdate and sn_dcuser. It lacks the sn_prev columns, sn_kimisu, sn_notnapbu,
    ''' sn_etc11 to sn_etc15, sn_kumak1 to sn_kumak5, sn_num1 and sn_num2. Only two migrations are
    ''' applied to an existing log table.
    ''' </summary>
    Private Sub SnLogCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            ' The CREATE list below declares sn_saupno as VARCHAR(10), so a width of 20 comes only
            ' from this MODIFY, which runs whenever FieldTypeExist does not report VARCHAR(20).
            If FieldTypeExist(dt, "sn_saupno", "VARCHAR(20)") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " MODIFY sn_saupno VARCHAR(20) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            If FieldExist(dt, "sn_enctype") = False Then
                SQL = " ALTER TABLE " & tbName & " "
                SQL = SQL & " ADD sn_enctype VARCHAR(1) DEFAULT 'Y' "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " sn_saup VARCHAR(2) NOT NULL, "
            SQL = SQL & " sn_weibgu VARCHAR(2) NOT NULL, "
            SQL = SQL & " sn_ymd VARCHAR(8)  NOT NULL, "
            SQL = SQL & " sn_number DOUBLE NOT NULL, "
            SQL = SQL & " sn_chart VARCHAR(8) NOT NULL, "
            SQL = SQL & " sn_yuhyung VARCHAR(2) NOT NULL, "
            SQL = SQL & " sn_sunapgu VARCHAR(1) NOT NULL, "
            SQL = SQL & " sn_magamgu VARCHAR(1) NOT NULL, "
            SQL = SQL & " sn_jinchal VARCHAR(2), "
            SQL = SQL & " sn_gubun VARCHAR(3) NOT NULL, "
            SQL = SQL & " sn_cash DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_card DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_misukumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_misusayu VARCHAR(2) DEFAULT '', "
            SQL = SQL & " sn_dckumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_dcsayu VARCHAR(2) DEFAULT '', "
            SQL = SQL & " sn_hbymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " sn_hbkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_hbsayu VARCHAR(2) DEFAULT '', "
            SQL = SQL & " sn_fymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " sn_lymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " sn_wonsunapkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_misutot DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_time VARCHAR(8) DEFAULT '', "
            SQL = SQL & " sn_chongkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_chungkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_boninkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_bigupkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_memoment VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_username VARCHAR(20) DEFAULT '', "
            SQL = SQL & " sn_cashyongkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_cashyonggubun VARCHAR(2) DEFAULT '', "
            ' sn_sinbunnum is VARCHAR(20) here, while the sn table holds it as TEXT, so longer
            ' values than 20 characters fit in sn but not in this log table.
            SQL = SQL & " sn_sinbunnum VARCHAR(20) DEFAULT '', "
            SQL = SQL & " sn_cashyongnum VARCHAR(20) DEFAULT '', "
            SQL = SQL & " sn_jangkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_daebulkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_sanghankumak DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_all100 DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_chong DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_bchung DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_achong DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_bchong DOUBLE DEFAULT 0, "
            ' sn_auto is NOT NULL with no default and no AUTO_INCREMENT, so every insert into the
            ' log must supply its value.
            SQL = SQL & " sn_auto BIGINT NOT NULL , "
            SQL = SQL & " sn_jymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " sn_jauto BIGINT DEFAULT 0, "
            SQL = SQL & " sn_chamgo VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " sn_gonghyu VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " sn_kwamok VARCHAR(30) DEFAULT '', "
            SQL = SQL & " sn_drgcode VARCHAR(6) DEFAULT '', "
            SQL = SQL & " sn_bscode VARCHAR(13) DEFAULT '', "
            SQL = SQL & " sn_jongbl VARCHAR(1) DEFAULT '', "
            SQL = SQL & " sn_pymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " sn_saupno VARCHAR(10) DEFAULT '', "
            SQL = SQL & " sn_sangho VARCHAR(60) DEFAULT '', "
            SQL = SQL & " sn_daepyo VARCHAR(20) DEFAULT '', "
            SQL = SQL & " sn_juso VARCHAR(100) DEFAULT '', "
            SQL = SQL & " sn_tongyn CHAR(1) DEFAULT '', "
            SQL = SQL & " sn_tongjang CHAR(2) DEFAULT '', "
            SQL = SQL & " sn_kicash DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_kicard DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_kicashyong DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_kidc DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_kihb DOUBLE DEFAULT 0, "
            ' sn_dcdate has no default and is part of the primary key, so each log insert has to
            ' provide it.
            SQL = SQL & " sn_dcdate VARCHAR(20) NOT NULL, "
            SQL = SQL & " sn_dcuser VARCHAR(20), "
            SQL = SQL & " sn_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc5 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_drugmargin DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_schong DOUBLE DEFAULT 0, "
            SQL = SQL & " sn_etc6 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc7 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc8 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc9 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_etc10 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " sn_enctype VARCHAR(1) DEFAULT 'Y', "


            ' The same sn_auto may appear many times as long as sn_gubun or sn_dcdate differ. For
            ' example, two log rows for sn_auto 10 with the same sn_gubun need different sn_dcdate
            ' values, or the second insert breaks the key.
            SQL = SQL & " PRIMARY KEY ( sn_auto, sn_gubun, sn_dcdate  ), "
            SQL = SQL & " INDEX snIndex ( sn_chart, sn_ymd, sn_number, sn_weibgu ), "
            SQL = SQL & " INDEX snindex1 ( sn_saup, sn_weibgu, sn_ymd, sn_number, sn_chart, sn_yuhyung, sn_sunapgu, sn_magamgu ) )"
            ' The same engine rule applies as for the sn table: the Aria options are added only
            ' when DBEtc is "4".
            If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Creates the table only. It returns as soon as the schema lookup finds any column, so columns
    ''' later added to the list below never reach a table that already exists.
    ''' </summary>
    Private Sub SnJipCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            Exit Sub
        End If

        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " snjip_saup VARCHAR(2) NOT NULL, "
        SQL = SQL & " snjip_weibgu VARCHAR(2) NOT NULL, "
        SQL = SQL & " snjip_ymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " snjip_number DOUBLE NOT NULL, "
        SQL = SQL & " snjip_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " snjip_yuhyung VARCHAR(2) NOT NULL, "
        SQL = SQL & " snjip_suname VARCHAR(50) DEFAULT '', "
        SQL = SQL & " snjip_chongkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " snjip_chungkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " snjip_boninkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " snjip_bigupkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " snjip_gaekumak DOUBLE DEFAULT 0, "
        SQL = SQL & " snjip_bukumak DOUBLE DEFAULT 0, "
        SQL = SQL & " snjip_snkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " snjip_misukumak DOUBLE DEFAULT 0, "
        SQL = SQL & " snjip_gamkumak DOUBLE DEFAULT 0, "
        SQL = SQL & " snjip_username VARCHAR(20) DEFAULT '', "
        SQL = SQL & " snjip_etc1 VARCHAR(100) DEFAULT '', "
        SQL = SQL & " snjip_etc2 VARCHAR(100) DEFAULT '', "
        SQL = SQL & " snjip_etc3 VARCHAR(100) DEFAULT '', "
        SQL = SQL & " snjip_etc4 VARCHAR(100) DEFAULT '', "
        SQL = SQL & " snjip_etc5 VARCHAR(100) DEFAULT '', "

        ' There is no auto column, so the six key columns identify a row. A second insert with the
        ' same snjip_saup, snjip_weibgu, snjip_ymd, snjip_number, snjip_chart and snjip_yuhyung
        ' fails as a duplicate; rows may share the first five only if snjip_yuhyung differs.
        SQL = SQL & " PRIMARY KEY ( snjip_saup, snjip_weibgu, snjip_ymd, snjip_number, snjip_chart, snjip_yuhyung ), "
        ' The primary key leads with snjip_saup, so this index, led by snjip_chart, is what lets
        ' chart-based lookups avoid a full scan.
        SQL = SQL & " INDEX SnIndex (snjip_chart, snjip_ymd, snjip_number, snjip_weibgu ))  "
        If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        DB_EXECUTE(myCon, SQL, DbName)
    End Sub
    ''' <summary>
    ''' Public like SnCreate. An existing table gets one migration batch that is gated on ms_cash
    ''' alone and adds four columns at fixed positions.
    ''' </summary>
    Public Sub MisuCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            If FieldExist(dt, "ms_cash") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The AFTER clauses rebuild the CREATE order: ms_end, ms_cash, ms_card,
                ' ms_cashyong, then ms_dckumak, ms_tongjang. They require ms_end and ms_dckumak to
                ' exist already, or the whole statement is rejected and none of the four columns
                ' is added.
                SQL = SQL & " ADD ms_cash DOUBLE DEFAULT 0 AFTER ms_end, "
                SQL = SQL & " ADD ms_card DOUBLE DEFAULT 0 AFTER ms_cash, "
                SQL = SQL & " ADD ms_cashyong DOUBLE DEFAULT 0 AFTER ms_card, "
                SQL = SQL & " ADD ms_tongjang CHAR(1) DEFAULT '' AFTER ms_dckumak  "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " ms_chart VARCHAR(8) NOT NULL, "
            ' ms_snauto and ms_prevauto are BIGINT, the same type as sn_auto in the sn table, so a
            ' sn_auto value fits in either without narrowing.
            SQL = SQL & " ms_snauto BIGINT NOT NULL, "
            SQL = SQL & " ms_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " ms_prevauto BIGINT NOT NULL, "
            SQL = SQL & " ms_prevymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " ms_gubun VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " ms_misukumak DOUBLE DEFAULT 0, "
            SQL = SQL & " ms_restkumak DOUBLE DEFAULT 0, "
            SQL = SQL & " ms_jymd VARCHAR(9) DEFAULT '', "
            SQL = SQL & " ms_jauto BIGINT NOT NULL, "
            SQL = SQL & " ms_saup VARCHAR(2) DEFAULT '', "
            SQL = SQL & " ms_weibgu VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ms_yuhyung VARCHAR(2) DEFAULT '', "
            SQL = SQL & " ms_jinchal VARCHAR(2) DEFAULT '', "
            SQL = SQL & " ms_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " ms_fymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ms_lymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ms_snymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ms_end VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ms_cash DOUBLE DEFAULT 0, "
            SQL = SQL & " ms_card DOUBLE DEFAULT 0, "
            SQL = SQL & " ms_cashyong DOUBLE DEFAULT 0, "
            SQL = SQL & " ms_dckumak DOUBLE DEFAULT 0, "
            SQL = SQL & " ms_tongjang CHAR(1) DEFAULT '', "
            SQL = SQL & " ms_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ms_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ms_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ms_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ms_etc5 VARCHAR(255) DEFAULT '', "

            ' A row is identified by chart, ms_snauto and ms_ymd together with the ms_prevauto and
            ' ms_prevymd pair. The same chart, ms_snauto and ms_ymd may therefore appear once for
            ' each distinct previous pair. No secondary index is created.
            SQL = SQL & " PRIMARY KEY ( ms_chart, ms_snauto, ms_ymd, ms_prevauto, ms_prevymd )) "
            ' The same DBEtc test adds the Aria options here as well.
            If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Creates the table only, like SnJipCreate, and returns without changes when any column is
    ''' found.
    ''' </summary>
    Private Sub TtCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            Exit Sub
        End If

        ' Every key column is declared NOT NULL, as primary key columns must be. Note that
        ' tt_jinchal is NOT NULL here, while sn_jinchal in the sn table allows null, so a null
        ' value from there cannot be stored in this table.
        SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SQL = SQL & " tt_saup VARCHAR(2) NOT NULL, "
        SQL = SQL & " tt_weibgu VARCHAR(1) NOT NULL, "
        SQL = SQL & " tt_snymd VARCHAR(8) NOT NULL, "
        SQL = SQL & " tt_number INTEGER NOT NULL, "
        SQL = SQL & " tt_chart VARCHAR(8) NOT NULL, "
        SQL = SQL & " tt_yuhyung VARCHAR(2) NOT NULL, "
        SQL = SQL & " tt_sunapgu VARCHAR(1) NOT NULL, "
        SQL = SQL & " tt_magamgu VARCHAR(1) NOT NULL, "
        SQL = SQL & " tt_jinchal VARCHAR(2) NOT NULL, "
        ' tt_hcode and tt_mcode close the key, so one set of the nine leading values can hold one
        ' row per hcode and mcode pair, each with its own four amounts.
        SQL = SQL & " tt_hcode INTEGER NOT NULL, "
        SQL = SQL & " tt_mcode INTEGER NOT NULL, "
        SQL = SQL & " tt_kumak1 DOUBLE DEFAULT 0, "
        SQL = SQL & " tt_kumak2 DOUBLE DEFAULT 0, "
        SQL = SQL & " tt_kumak3 DOUBLE DEFAULT 0, "
        SQL = SQL & " tt_kumak4 DOUBLE DEFAULT 0, "

        ' All eleven non-amount columns form the key, leaving tt_kumak1 to tt_kumak4 as the only
        ' columns an update can change without changing a row's identity.
        SQL = SQL & " PRIMARY KEY ( tt_saup, tt_weibgu, tt_snymd, tt_number, tt_chart, tt_yuhyung, tt_sunapgu , tt_magamgu, tt_jinchal, tt_hcode, tt_mcode ))  "
        ' The Aria options follow the same rule as the other CREATE statements in this class.
        If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        DB_EXECUTE(myCon, SQL, DbName)
    End Sub
End Class
