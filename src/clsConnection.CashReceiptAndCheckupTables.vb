' Creates, and in some cases upgrades, the MySQL tables for drug rows, cash receipts, their log
' and ARS copies, and two checkup records and a diagnosis certificate. Each method works the same
' way. It reads the table's schema with TableSchema_SetDataTable, and an empty result means the
' table is absent. It then concatenates the column definitions into one CREATE TABLE statement,
' adds an Aria engine clause when WSREC.DBEtc is "4", and runs it through DB_EXECUTE. Where a
' method has an upgrade branch, an existing table is tested for marker columns with FieldExist or
' FieldTypeExist, and an ALTER TABLE is issued for each test that fails. No state is shared
' between methods apart from WSREC.DBEtc, so they can be called in any order.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb

Partial Public Class clsConnection
    ''' <summary>
    ''' Create-only routine: when the table already exists nothing is done, so a changed column list
    ''' here never reaches an existing database.
    ''' </summary>
    Private Sub SlCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strCmd As String = ""
        ' Zero schema rows is treated as a missing table; CREATE TABLE IF NOT EXISTS below is a
        ' second guard if the schema lookup and the server disagree.
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            strCmd = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strCmd += " sl_snauto BIGINT NOT NULL, "
            strCmd += " sl_seq INTEGER NOT NULL, "
            strCmd += " sl_yscode VARCHAR(20) NOT NULL, "
            strCmd += " sl_ycode VARCHAR(9)  NOT NULL, "
            strCmd += " sl_ysmyung VARCHAR(255) NOT NULL, "
            strCmd += " sl_yakgu VARCHAR(1) NOT NULL, "
            strCmd += " sl_hcode VARCHAR(2) NOT NULL, "
            strCmd += " sl_mcode VARCHAR(2) NOT NULL, "
            strCmd += " sl_gasan VARCHAR(1) NOT NULL, "
            strCmd += " sl_ysgu VARCHAR(1) NOT NULL, "
            strCmd += " sl_gu VARCHAR(1) NOT NULL, "
            strCmd += " sl_wecode VARCHAR(2) NOT NULL, "
            strCmd += " sl_ilto DOUBLE NOT NULL, "
            strCmd += " sl_haesu INTEGER NOT NULL, "
            strCmd += " sl_chongto INTEGER NOT NULL, "
            strCmd += " sl_htoyak DOUBLE NOT NULL, "
            strCmd += " sl_danga DOUBLE NOT NULL, "
            strCmd += " sl_kumak DOUBLE NOT NULL, "
            strCmd += " sl_mdanga DOUBLE NOT NULL, "
            strCmd += " sl_cdanga DOUBLE NOT NULL, "
            strCmd += " sl_drugmargin DOUBLE NOT NULL, "
            ' Composite key: rows sharing sl_snauto are told apart by sl_seq, so snauto 100 with
            ' seq 1 and seq 2 are two distinct rows, while a second seq 1 under snauto 100 is
            ' rejected.
            strCmd += " PRIMARY KEY ( sl_snauto, sl_seq ), "
            strCmd += " INDEX slIndex ( sl_hcode, sl_mcode, sl_yscode, sl_ysmyung ) )"
            If WSREC.DBEtc = "4" Then
                strCmd += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            ' DbName is passed along with the statement even though the CREATE already qualifies
            ' the table as DbName.tbName.
            DB_EXECUTE(myCon, strCmd, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the cash receipt table, or brings an existing one up to date through three
    ''' independent checks, each of which can issue its own ALTER.
    ''' </summary>
    Private Sub CashCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strCmd As String = ""
        Dim rDt As DataTable

        ' The schema is read once and reused by every check below, so each check sees the table as
        ' it was before this call changed anything.
        rDt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If rDt.Rows.Count = 0 Then
            strCmd = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strCmd += " ca_gubun VARCHAR(1) NOT NULL, "
            strCmd += " ca_ymd VARCHAR(8) NOT NULL, "
            strCmd += " ca_number DOUBLE NOT NULL, "
            strCmd += " ca_cancel VARCHAR(1) NOT NULL, "
            strCmd += " ca_sunapgu VARCHAR(1) NOT NULL, "
            strCmd += " ca_saup VARCHAR(2) DEFAULT '', "
            strCmd += " ca_weibgu VARCHAR(2) DEFAULT '', "
            strCmd += " ca_chart VARCHAR(8) DEFAULT '', "
            strCmd += " ca_yuhyung VARCHAR(2) DEFAULT '', "
            strCmd += " ca_jinchal VARCHAR(2) DEFAULT '', "
            strCmd += " ca_suname VARCHAR(50) DEFAULT '', "
            strCmd += " ca_jumin TEXT , "
            strCmd += " ca_cash DOUBLE DEFAULT 0, "
            strCmd += " ca_okymd VARCHAR(14) DEFAULT '', "
            strCmd += " ca_authnum VARCHAR(15) NOT NULL, "
            strCmd += " ca_kumak DOUBLE DEFAULT 0, "
            strCmd += " ca_vat DOUBLE DEFAULT 0, "
            strCmd += " ca_svckumak DOUBLE DEFAULT 0, "
            strCmd += " ca_cardno VARCHAR(40) DEFAULT '', "
            strCmd += " ca_endterm VARCHAR(4) DEFAULT '', "
            strCmd += " ca_allot VARCHAR(2) DEFAULT '', "
            strCmd += " ca_cardpass VARCHAR(20) DEFAULT '', "
            strCmd += " ca_prevauthnum VARCHAR(15) DEFAULT '', "
            strCmd += " ca_prevokymd VARCHAR(14) DEFAULT '', "
            strCmd += " ca_ptcardcd VARCHAR(20) DEFAULT '', "
            strCmd += " ca_ptcardno VARCHAR(20) DEFAULT '', "
            strCmd += " ca_username VARCHAR(20) DEFAULT '', "
            strCmd += " ca_etc1 VARCHAR(20) DEFAULT '', "
            strCmd += " ca_etc2 VARCHAR(20) DEFAULT '', "
            strCmd += " ca_etc3 VARCHAR(20) DEFAULT '', "
            strCmd += " ca_etc4 VARCHAR(20) DEFAULT '', "
            strCmd += " ca_etc5 VARCHAR(20) DEFAULT '', "
            ' ca_vangu appears in this table but not in the log table built by CashLogCreate,
            ' which has ca_van instead.
            strCmd += " ca_vangu VARCHAR(2) NOT NULL, "
            strCmd += " ca_enctype VARCHAR(1) DEFAULT 'Y', "
            ' Six-column key: two rows that match on type, date, number and approval number but
            ' differ only in ca_cancel or ca_sunapgu can both be stored.
            strCmd += " PRIMARY KEY ( ca_gubun, ca_ymd , ca_number, ca_cancel, ca_sunapgu, ca_authnum ), "
            strCmd += " INDEX SnIndex (ca_saup, ca_weibgu, ca_chart, ca_yuhyung, ca_jinchal, ca_number, ca_authnum ))  "
            If WSREC.DBEtc = "4" Then
                strCmd += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strCmd, DbName)
        Else
            ' Runs when FieldTypeExist does not report ca_jumin as TEXT, converting the column in
            ' place so existing values are kept.
            If FieldTypeExist(rDt, "ca_jumin", "TEXT") = False Then
                strCmd = " ALTER TABLE " & DbName & "." & tbName & " "
                strCmd += " MODIFY ca_jumin TEXT "
                DB_EXECUTE(myCon, strCmd, DbName)
            End If

            ' Added NOT NULL with no default, the same definition a fresh CREATE gives it.
            If FieldExist(rDt, "ca_vangu") = False Then
                strCmd = " ALTER TABLE " & DbName & "." & tbName & " "
                strCmd += " ADD ca_vangu VARCHAR(2) NOT NULL "

                DB_EXECUTE(myCon, strCmd, DbName)
            End If


            ' Because DEFAULT 'Y' is declared, rows already in the table receive 'Y' when the
            ' column is added. The table name here is unqualified, so MySQL resolves it in the
            ' connection's current database.
            If FieldExist(rDt, "ca_enctype") = False Then
                strCmd = " ALTER TABLE " & tbName & " "
                strCmd += " ADD ca_enctype VARCHAR(1) DEFAULT 'Y' "
                DB_EXECUTE(myCon, strCmd, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the cash log table. Its columns match CashCreate except that ca_van leads the list,
    ''' ca_sysdate and ca_comname are added and ca_vangu is absent.
    ''' </summary>
    Private Sub CashLogCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strCmd As String = ""
        Dim rDt As DataTable

        rDt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If rDt.Rows.Count = 0 Then
            strCmd = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strCmd += " ca_van VARCHAR(2) NOT NULL, "
            strCmd += " ca_gubun VARCHAR(1) NOT NULL, "
            strCmd += " ca_ymd VARCHAR(8) NOT NULL, "
            strCmd += " ca_number DOUBLE NOT NULL, "
            strCmd += " ca_cancel VARCHAR(1) NOT NULL, "
            strCmd += " ca_sunapgu VARCHAR(1) NOT NULL, "
            strCmd += " ca_saup VARCHAR(2) DEFAULT '', "
            strCmd += " ca_weibgu VARCHAR(2) DEFAULT '', "
            strCmd += " ca_chart VARCHAR(8) DEFAULT '', "
            strCmd += " ca_yuhyung VARCHAR(2) DEFAULT '', "
            strCmd += " ca_jinchal VARCHAR(2) DEFAULT '', "
            strCmd += " ca_suname VARCHAR(50) DEFAULT '', "
            strCmd += " ca_jumin TEXT , "
            strCmd += " ca_cash DOUBLE DEFAULT 0, "
            strCmd += " ca_okymd VARCHAR(14) DEFAULT '', "
            strCmd += " ca_authnum VARCHAR(15) NOT NULL, "
            strCmd += " ca_kumak DOUBLE DEFAULT 0, "
            strCmd += " ca_vat DOUBLE DEFAULT 0, "
            strCmd += " ca_svckumak DOUBLE DEFAULT 0, "
            strCmd += " ca_cardno VARCHAR(40) DEFAULT '', "
            strCmd += " ca_endterm VARCHAR(4) DEFAULT '', "
            strCmd += " ca_allot VARCHAR(2) DEFAULT '', "
            strCmd += " ca_cardpass VARCHAR(20) DEFAULT '', "
            strCmd += " ca_prevauthnum VARCHAR(15) DEFAULT '', "
            strCmd += " ca_prevokymd VARCHAR(14) DEFAULT '', "
            strCmd += " ca_ptcardcd VARCHAR(20) DEFAULT '', "
            strCmd += " ca_ptcardno VARCHAR(20) DEFAULT '', "
            strCmd += " ca_username VARCHAR(20) DEFAULT '', "
            strCmd += " ca_etc1 VARCHAR(20) DEFAULT '', "
            strCmd += " ca_etc2 VARCHAR(20) DEFAULT '', "
            strCmd += " ca_etc3 VARCHAR(20) DEFAULT '', "
            strCmd += " ca_etc4 VARCHAR(20) DEFAULT '', "
            strCmd += " ca_etc5 VARCHAR(20) DEFAULT '', "
            strCmd += " ca_sysdate VARCHAR(14) DEFAULT '', "
            strCmd += " ca_comname VARCHAR(50) DEFAULT '', "
            strCmd += " ca_enctype VARCHAR(1) DEFAULT 'Y', "
            ' The key is the same six columns as the receipt table; ca_van is not part of it, so
            ' two log rows that differ only in ca_van collide.
            strCmd += " PRIMARY KEY ( ca_gubun, ca_ymd , ca_number, ca_cancel, ca_sunapgu, ca_authnum ), "
            strCmd += " INDEX SnIndex (ca_saup, ca_weibgu, ca_chart, ca_yuhyung, ca_jinchal, ca_number, ca_authnum ))  "
            If WSREC.DBEtc = "4" Then
                strCmd += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strCmd, DbName)
        Else
            ' One marker test drives two changes. A table lacking ca_enctype gets the column and
            ' has ca_jumin converted to TEXT in the same statement. A table that already has
            ' ca_enctype gets neither change.
            If FieldExist(rDt, "ca_enctype") = False Then
                strCmd = " ALTER TABLE " & tbName & " "
                strCmd += " ADD ca_enctype VARCHAR(1) DEFAULT 'Y', "
                strCmd += " MODIFY ca_jumin TEXT "
                DB_EXECUTE(myCon, strCmd, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Create-only, like SlCreate: an existing ARS table is never altered by this routine.
    ''' </summary>
    Private Sub CashARSCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strCmd As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            strCmd = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strCmd += " caa_gubun VARCHAR(1) NOT NULL, "
            strCmd += " caa_ymd VARCHAR(8) NOT NULL, "
            strCmd += " caa_number DOUBLE NOT NULL, "
            strCmd += " caa_cancel VARCHAR(1) NOT NULL, "
            strCmd += " caa_sunapgu VARCHAR(1) NOT NULL, "
            strCmd += " caa_saup VARCHAR(2) DEFAULT '', "
            strCmd += " caa_weibgu VARCHAR(2) DEFAULT '', "
            strCmd += " caa_chart VARCHAR(8) DEFAULT '', "
            strCmd += " caa_yuhyung VARCHAR(2) DEFAULT '', "
            strCmd += " caa_jinchal VARCHAR(2) DEFAULT '', "
            strCmd += " caa_suname VARCHAR(50) DEFAULT '', "
            ' Unlike the other two cash tables, where the matching column is TEXT, caa_jumin is a
            ' 48-character VARCHAR.
            strCmd += " caa_jumin VARCHAR(48) DEFAULT '', "
            strCmd += " caa_cash DOUBLE DEFAULT 0, "
            strCmd += " caa_okymd VARCHAR(14) DEFAULT '', "
            ' caa_authnum is nullable with an empty default and is left out of the key below,
            ' unlike ca_authnum in the other cash tables.
            strCmd += " caa_authnum VARCHAR(15) DEFAULT '', "
            strCmd += " caa_kumak DOUBLE DEFAULT 0, "
            strCmd += " caa_vat DOUBLE DEFAULT 0, "
            strCmd += " caa_svckumak DOUBLE DEFAULT 0, "
            strCmd += " caa_etc1 VARCHAR(20) DEFAULT '', "
            strCmd += " caa_etc2 VARCHAR(20) DEFAULT '', "
            strCmd += " caa_etc3 VARCHAR(20) DEFAULT '', "
            ' With the approval number excluded, at most one row can exist per type, date, number,
            ' cancel flag and payment type.
            strCmd += " PRIMARY KEY ( caa_gubun, caa_ymd, caa_number, caa_cancel, caa_sunapgu ), "
            strCmd += " INDEX SnIndex (caa_saup, caa_weibgu, caa_chart, caa_yuhyung, caa_jinchal, caa_number )) "
            If WSREC.DBEtc = "4" Then
                strCmd += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strCmd, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the checkup record table keyed by ad_yearnum, or upgrades an older one through three
    ''' separately tested ALTER statements.
    ''' </summary>
    Private Sub adoptCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strCmd As String = ""
        Dim rDt As DataTable

        rDt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If rDt.Rows.Count = 0 Then
            strCmd = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strCmd += " ad_yearnum VARCHAR(10) NOT NULL, "
            strCmd += " ad_chart VARCHAR(8) DEFAULT '', "
            strCmd += " ad_suname VARCHAR(50) DEFAULT '', "
            strCmd += " ad_hsuname VARCHAR(50) DEFAULT '', "
            strCmd += " ad_jumin VARCHAR(48) DEFAULT '', "
            strCmd += " ad_gumymd VARCHAR(8) DEFAULT '', "
            strCmd += " ad_bangymd VARCHAR(8) DEFAULT '', "
            strCmd += " ad_height VARCHAR(5) DEFAULT '', "
            strCmd += " ad_weight VARCHAR(5) DEFAULT '', "
            strCmd += " ad_chest VARCHAR(5) DEFAULT '', "
            strCmd += " ad_minpressure VARCHAR(5) DEFAULT '', "
            strCmd += " ad_maxpressure VARCHAR(5) DEFAULT '', "
            strCmd += " ad_leye VARCHAR(5) DEFAULT '', "
            strCmd += " ad_reye VARCHAR(5) DEFAULT '', "
            strCmd += " ad_colorblind VARCHAR(1) DEFAULT '', "
            strCmd += " ad_lear VARCHAR(5) DEFAULT '', "
            strCmd += " ad_rear VARCHAR(5) DEFAULT '', "
            strCmd += " ad_eyedisease VARCHAR(1) DEFAULT '', "
            strCmd += " ad_eardisease VARCHAR(1) DEFAULT '', "
            strCmd += " ad_tooth VARCHAR(1) DEFAULT '', "
            strCmd += " ad_breathe VARCHAR(1) DEFAULT '', "
            strCmd += " ad_got VARCHAR(5) DEFAULT '', "
            strCmd += " ad_gpt VARCHAR(5) DEFAULT '', "
            strCmd += " ad_nerve VARCHAR(1) DEFAULT '', "
            strCmd += " ad_digest VARCHAR(1) DEFAULT '', "
            strCmd += " ad_skin VARCHAR(1) DEFAULT '', "
            strCmd += " ad_cycle VARCHAR(1) DEFAULT '', "
            strCmd += " ad_spirit VARCHAR(1) DEFAULT '', "
            strCmd += " ad_binyo VARCHAR(1) DEFAULT '', "
            strCmd += " ad_blood VARCHAR(1) DEFAULT '', "
            strCmd += " ad_xraynum VARCHAR(8) DEFAULT '', "
            strCmd += " ad_xray VARCHAR(1) DEFAULT '', "
            strCmd += " ad_kita VARCHAR(100) DEFAULT '', "
            strCmd += " ad_ag VARCHAR(1) DEFAULT '', "
            strCmd += " ad_ab VARCHAR(1) DEFAULT '', "
            strCmd += " ad_result VARCHAR(1) DEFAULT '', "
            strCmd += " ad_necessary VARCHAR(1) DEFAULT '', "
            strCmd += " ad_reason VARCHAR(255) DEFAULT '', "
            strCmd += " ad_yuhyung VARCHAR(2) DEFAULT '', "
            strCmd += " ad_username VARCHAR(20) DEFAULT '', "
            ' Columns from here down to ad_daepyo match what the two upgrade ALTERs below add, so
            ' fresh and upgraded tables end with the same column set.
            strCmd += " ad_jinchal VARCHAR(10) DEFAULT '', "

            strCmd += " ad_version VARCHAR(10) DEFAULT '', "
            strCmd += " ad_colorblindresult VARCHAR(100) DEFAULT '', "
            strCmd += " ad_eyeresult VARCHAR(100) DEFAULT '', "
            strCmd += " ad_earresult VARCHAR(100) DEFAULT '', "
            strCmd += " ad_toothresult VARCHAR(100) DEFAULT '', "
            strCmd += " ad_breatheresult VARCHAR(100) DEFAULT '', "
            strCmd += " ad_liverresult VARCHAR(100) DEFAULT '', "
            strCmd += " ad_nerveresult VARCHAR(100) DEFAULT '', "
            strCmd += " ad_digestresult VARCHAR(100) DEFAULT '', "
            strCmd += " ad_skinresult VARCHAR(100) DEFAULT '', "
            strCmd += " ad_cycleresult VARCHAR(100) DEFAULT '', "
            strCmd += " ad_spiritresult VARCHAR(100) DEFAULT '', "
            strCmd += " ad_binyoresult VARCHAR(100) DEFAULT '', "
            strCmd += " ad_bloodresult VARCHAR(100) DEFAULT '', "
            strCmd += " ad_xrayresult VARCHAR(100) DEFAULT '', "
            strCmd += " ad_bigo TEXT, "
            strCmd += " ad_doctorname VARCHAR(20) DEFAULT '', "
            strCmd += " ad_daepyo VARCHAR(20) DEFAULT '', "

            strCmd += " ad_enctype VARCHAR(1) DEFAULT 'Y', "
            ' ad_yearnum alone is the primary key; the secondary index also begins with ad_yearnum
            ' and adds ad_suname.
            strCmd += " PRIMARY KEY ( ad_yearnum ), "
            strCmd += " INDEX NAME ( ad_yearnum, ad_suname )) "
            If WSREC.DBEtc = "4" Then
                strCmd += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strCmd, DbName)
        Else
            ' Tested on its own, apart from the ad_version batch, so a table that already has the
            ' later columns can still gain ad_jinchal.
            If FieldExist(rDt, "ad_jinchal") = False Then
                strCmd = " ALTER TABLE " & DbName & "." & tbName & " "
                strCmd += " ADD COLUMN ad_jinchal VARCHAR(10) DEFAULT '' "

                DB_EXECUTE(myCon, strCmd, DbName)
            End If

            ' ad_version stands as the marker for the whole batch. If it is missing, every listed
            ' column is added in one statement and ad_reason is redefined as VARCHAR(255). If any
            ' batch column already existed, the duplicate ADD would make MySQL reject the entire
            ' statement.
            If FieldExist(rDt, "ad_version") = False Then
                strCmd = " ALTER TABLE " & DbName & "." & tbName & " "
                strCmd += " ADD ad_version VARCHAR(10) DEFAULT '', "
                strCmd += " ADD ad_colorblindresult VARCHAR(100) DEFAULT '', "
                strCmd += " ADD ad_eyeresult VARCHAR(100) DEFAULT '', "
                strCmd += " ADD ad_earresult VARCHAR(100) DEFAULT '', "
                strCmd += " ADD ad_toothresult VARCHAR(100) DEFAULT '', "
                strCmd += " ADD ad_breatheresult VARCHAR(100) DEFAULT '', "
                strCmd += " ADD ad_liverresult VARCHAR(100) DEFAULT '', "
                strCmd += " ADD ad_nerveresult VARCHAR(100) DEFAULT '', "
                strCmd += " ADD ad_digestresult VARCHAR(100) DEFAULT '', "
                strCmd += " ADD ad_skinresult VARCHAR(100) DEFAULT '', "
                strCmd += " ADD ad_cycleresult VARCHAR(100) DEFAULT '', "
                strCmd += " ADD ad_spiritresult VARCHAR(100) DEFAULT '', "
                strCmd += " ADD ad_binyoresult VARCHAR(100) DEFAULT '', "
                strCmd += " ADD ad_bloodresult VARCHAR(100) DEFAULT '', "
                strCmd += " ADD ad_xrayresult VARCHAR(100) DEFAULT '', "
                strCmd += " ADD ad_bigo TEXT, "
                strCmd += " ADD ad_doctorname VARCHAR(20) DEFAULT '', "
                strCmd += " ADD ad_daepyo VARCHAR(20) DEFAULT '', "
                strCmd += " MODIFY ad_reason VARCHAR(255) DEFAULT '' "

                DB_EXECUTE(myCon, strCmd, DbName)
            End If


            ' After this change, an upgraded table has ad_jumin as NOT NULL VARCHAR(48), while a
            ' freshly created table declares it with DEFAULT '' and no NOT NULL.
            If FieldExist(rDt, "ad_enctype") = False Then
                strCmd = " ALTER TABLE " & tbName & " "
                strCmd += " ADD ad_enctype VARCHAR(1) DEFAULT 'Y', "
                strCmd += " MODIFY ad_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, strCmd, DbName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates the recruitment checkup table, or upgrades an existing one through three marker
    ''' tests, each with its own ALTER.
    ''' </summary>
    Private Sub RecruitCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strCmd As String = ""
        Dim rDt As DataTable

        rDt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If rDt.Rows.Count = 0 Then
            strCmd = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strCmd += " re_yearnum VARCHAR(10) NOT NULL, "
            strCmd += " re_chart VARCHAR(8) DEFAULT '', "
            strCmd += " re_suname VARCHAR(50) DEFAULT '', "
            strCmd += " re_saupchemyung VARCHAR(30) DEFAULT '', "
            strCmd += " re_jumin VARCHAR(48) DEFAULT '', "
            strCmd += " re_jinchal VARCHAR(2) DEFAULT '', "
            strCmd += " re_bangYmd VARCHAR(8) DEFAULT '', "
            strCmd += " re_judge VARCHAR(2) DEFAULT '', "
            strCmd += " re_pass VARCHAR(1) DEFAULT '', "
            strCmd += " re_bloodrh VARCHAR(1) DEFAULT '', "
            strCmd += " re_bloodabo VARCHAR(2) DEFAULT '', "
            strCmd += " re_colorblind VARCHAR(1) DEFAULT '', "
            strCmd += " re_height VARCHAR(5) DEFAULT '', "
            strCmd += " re_weight VARCHAR(5) DEFAULT '', "
            strCmd += " re_leye VARCHAR(5) DEFAULT '', "
            strCmd += " re_reye VARCHAR(5) DEFAULT '', "
            strCmd += " re_lear VARCHAR(5) DEFAULT '', "
            strCmd += " re_rear VARCHAR(5) DEFAULT '', "
            strCmd += " re_minpressure VARCHAR(5) DEFAULT '', "
            strCmd += " re_maxpressure VARCHAR(5) DEFAULT '', "
            strCmd += " re_albumin VARCHAR(7) DEFAULT '', "
            strCmd += " re_glucose VARCHAR(7) DEFAULT '', "
            strCmd += " re_yoro VARCHAR(7) DEFAULT '', "
            strCmd += " re_xraynum VARCHAR(8) DEFAULT '', "
            strCmd += " re_xraysoguen TEXT, "
            strCmd += " re_bloodbulk VARCHAR(8) DEFAULT '', "
            strCmd += " re_whiteblood VARCHAR(6) DEFAULT '', "
            strCmd += " re_redblood VARCHAR(6) DEFAULT '', "
            strCmd += " re_bloodsoguen TEXT, "
            strCmd += " re_cholresterol VARCHAR(3) DEFAULT '', "
            strCmd += " re_bloodsugarfore VARCHAR(3) DEFAULT '', "
            strCmd += " re_bloodsugaafter VARCHAR(3) DEFAULT '', "
            strCmd += " re_gangot VARCHAR(3) DEFAULT '', "
            strCmd += " re_gangpt VARCHAR(3) DEFAULT '', "
            strCmd += " re_ganab VARCHAR(1) DEFAULT '', "
            strCmd += " re_ganag VARCHAR(1) DEFAULT '', "
            strCmd += " re_serumsoguen TEXT, "
            strCmd += " re_toothsoguen TEXT, "
            strCmd += " re_yuhyung VARCHAR(2) DEFAULT '', "
            strCmd += " re_username VARCHAR(20) DEFAULT '', "
            ' These columns declare neither a default nor NOT NULL, so rows inserted without them
            ' hold NULL rather than an empty string.
            strCmd += " re_jamyul varchar(7) , "
            strCmd += " re_gumjinymd varchar(8), "

            strCmd += " re_ha1 varchar(20) , "
            strCmd += " re_ha2 varchar(20) , "
            strCmd += " re_ha3 varchar(20) , "
            strCmd += " re_hc1 varchar(20) , "
            strCmd += " re_hc2 varchar(20) , "
            strCmd += " re_hc3 varchar(20) , "
            strCmd += " re_ha1m varchar(20) , "
            strCmd += " re_ha1w varchar(20) , "
            strCmd += " re_ha2m varchar(20) , "
            strCmd += " re_ha3m varchar(20) , "
            strCmd += " re_ha3w varchar(20) , "
            strCmd += " re_hc1m varchar(20) , "
            strCmd += " re_hc2m varchar(20) , "
            strCmd += " re_hc2w varchar(20) , "
            strCmd += " re_hc3m varchar(20) , "
            strCmd += " re_hc3w varchar(20) , "
            strCmd += " re_ha1a varchar(20) , "
            strCmd += " re_ha2a varchar(20) , "
            strCmd += " re_ha3a varchar(20) , "
            strCmd += " re_hc1a varchar(20) , "
            strCmd += " re_hc2a varchar(20) , "
            strCmd += " re_hc2b varchar(20) , "
            strCmd += " re_hc3a varchar(20) , "
            strCmd += " re_hc3b varchar(20),  "
            strCmd += " re_sogyon TEXT, "
            strCmd += " re_etc1 VARCHAR(255) DEFAULT '', "
            strCmd += " re_etc2 VARCHAR(255) DEFAULT '', "
            strCmd += " re_etc3 VARCHAR(255) DEFAULT '', "

            strCmd += " re_enctype VARCHAR(1) DEFAULT 'Y', "
            ' Keyed on re_yearnum alone, so a second insert with the same yearnum is rejected
            ' rather than added.
            strCmd += " PRIMARY KEY ( re_yearnum ), "
            strCmd += " INDEX NAME ( re_yearnum, re_suname )) "
            If WSREC.DBEtc = "4" Then
                strCmd += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strCmd, DbName)
        Else
            ' re_sogyon marks the batch. When it is missing, re_judge is redefined as VARCHAR(2)
            ' and re_sogyon plus three 255-character etc columns are added together.
            If FieldExist(rDt, "re_sogyon") = False Then
                strCmd = " ALTER TABLE " & DbName & "." & tbName & " "
                strCmd += " MODIFY re_judge VARCHAR(2) DEFAULT '', "
                strCmd += " ADD re_sogyon TEXT, "
                strCmd += " ADD re_etc1 VARCHAR(255) DEFAULT '', "
                strCmd += " ADD re_etc2 VARCHAR(255) DEFAULT '', "
                strCmd += " ADD re_etc3 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, strCmd, DbName)

            End If

            ' Only re_xraysoguen is inspected, yet its result decides all four remark columns. A
            ' table whose xray column is already TEXT keeps the other three as they are.
            If FieldTypeExist(rDt, "re_xraysoguen", "TEXT") = False Then
                strCmd = " ALTER TABLE " & DbName & "." & tbName & " "
                strCmd += " MODIFY re_xraysoguen TEXT, "
                strCmd += " MODIFY re_bloodsoguen TEXT, "
                strCmd += " MODIFY re_serumsoguen TEXT, "
                strCmd += " MODIFY re_toothsoguen TEXT "
                DB_EXECUTE(myCon, strCmd, DbName)
            End If


            ' As in adoptCreate, enctype is added with default 'Y' and the resident-number column
            ' is redefined as NOT NULL VARCHAR(48), differing from the fresh CREATE above, which
            ' uses DEFAULT ''.
            If FieldExist(rDt, "re_enctype") = False Then
                strCmd = " ALTER TABLE " & tbName & " "
                strCmd += " ADD re_enctype VARCHAR(1) DEFAULT 'Y', "
                strCmd += " MODIFY re_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, strCmd, DbName)
            End If
        End If

    End Sub
    ''' <summary>
    ''' General diagnosis certificate table. A fresh one is created with its enctype column and a
    ''' 48-wide hilban_sujumin, as the upgrade below leaves an older one.
    ''' </summary>
    Private Sub HJindanCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strCmd As String = ""
        Dim rDt As DataTable

        rDt = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' The same empty-schema test as the other methods decides between the full CREATE and the
        ' upgrade branch.
        If rDt.Rows.Count = 0 Then
            strCmd = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strCmd += " hilban_num VARCHAR(10) NOT NULL, "
            strCmd += " hilban_chartnum VARCHAR(8) DEFAULT '', "
            strCmd += " hilban_ymd VARCHAR(8) DEFAULT '', "
            strCmd += " hilban_saupkiho VARCHAR(2) DEFAULT '', "
            strCmd += " hilban_suname VARCHAR(50) DEFAULT '', "
            strCmd += " hilban_sujumin VARCHAR(48) DEFAULT '', "
            strCmd += " hilban_sutel VARCHAR(15) DEFAULT '', "
            strCmd += " hilban_supost VARCHAR(6) DEFAULT '', "
            strCmd += " hilban_subunji VARCHAR(100) DEFAULT '', "
            strCmd += " hilban_chiryo TEXT, "
            strCmd += " hilban_bigo TEXT, "
            strCmd += " hilban_yong VARCHAR(15) DEFAULT '', "
            strCmd += " hilban_balhang VARCHAR(8) DEFAULT '', "
            strCmd += " hilban_jinchal VARCHAR(2) DEFAULT '', "
            strCmd += " hilban_meonheo VARCHAR(10) DEFAULT '', "
            strCmd += " hilban_doctorname VARCHAR(10) DEFAULT '', "
            strCmd += " hilban_gumsa1 VARCHAR(1) DEFAULT '', "
            strCmd += " hilban_gumsa2 VARCHAR(1) DEFAULT '', "
            strCmd += " hilban_gumsa3 VARCHAR(1) DEFAULT '', "
            strCmd += " hilban_username VARCHAR(20) DEFAULT '', "
            strCmd += " hilban_yuhyung VARCHAR(2) DEFAULT '', "
            strCmd += " hilban_enctype VARCHAR(1) DEFAULT 'Y', "
            strCmd += " PRIMARY KEY ( hilban_num ), "
            ' The secondary index begins with the primary key column hilban_num and adds
            ' hilban_chartnum.
            strCmd += " INDEX name ( hilban_num, hilban_chartnum )) "
            ' The engine clause is appended after the column list closes, on the same WSREC.DBEtc
            ' "4" condition used throughout.
            If WSREC.DBEtc = "4" Then
                strCmd += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strCmd, DbName)
        Else
            ' Only an older table without hilban_enctype takes this branch. That adds
            ' hilban_enctype and widens hilban_sujumin from 13 to 48 characters, NOT NULL.
            If FieldExist(rDt, "hilban_enctype") = False Then
                ' The table name is unqualified here, unlike in the CREATE above, so MySQL
                ' resolves it in the connection's current database.
                strCmd = " ALTER TABLE " & tbName & " "
                strCmd += " ADD hilban_enctype VARCHAR(1) DEFAULT 'Y', "
                strCmd += " MODIFY hilban_sujumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, strCmd, DbName)
            End If
        End If

    End Sub
End Class
