' Creates nine database tables on first use and upgrades some of them in place later. Each method
' takes an open MySqlConnection, a database name and a table name. It reads the table's schema
' once through TableSchema_SetDataTable and treats an empty result as a missing table. A missing
' table gets a CREATE TABLE statement qualified as DbName.tbName, with Aria table options added
' when WSREC.DBEtc is "4", run through DB_EXECUTE. For an existing table, some methods check
' FieldExist or IndexExist against that same schema snapshot and issue ALTER statements only for
' what is absent; the methods share no state but the connection and WSREC, so no call order among
' them is needed.
Option Strict Off
Option Explicit On

Imports pelnodexVarSetup.clsVarSetup
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

#Region "TABLE 생성"

    ''' <summary>
    ''' Creates the table on first run. On an existing table that lacks sigag_enctype, one ALTER
    ''' both adds that column and restates sigag_jumin as NOT NULL.
    ''' </summary>
    Private Sub SigagsogenCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim dt As DataTable
        Dim mySql As String = ""

        ' Schema snapshot that drives every decision below; zero rows is taken to mean the table
        ' does not exist yet. It is not reread after an ALTER runs.
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        '최초 한번 실행
        If dt.Rows.Count = 0 Then
            ' IF NOT EXISTS turns this into a no-op if the table appears between the schema read
            ' and this statement, so a repeated call does not fail here.
            mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            mySql += " sigag_num VARCHAR(20) NOT NULL, "
            mySql += " sigag_chartnum VARCHAR(8) NOT NULL, "
            mySql += " sigag_saupkiho VARCHAR(2) DEFAULT '' , "
            mySql += " sigag_suname VARCHAR(50) DEFAULT '' , "
            ' Width 48 matches the width the upgrade branch restates with MODIFY, so both paths
            ' end with the same column size.
            mySql += " sigag_jumin VARCHAR(48) DEFAULT '' , "
            mySql += " sigag_jinryo VARCHAR(20) DEFAULT '', "
            mySql += " sigag_yuhyung VARCHAR(20) DEFAULT '', "
            mySql += " sigag_juso VARCHAR(200) DEFAULT '', "
            mySql += " sigag_tel VARCHAR(20) DEFAULT '', "
            mySql += " sigag_balhang VARCHAR(8) DEFAULT '', "
            mySql += " sigag_dan1 VARCHAR(1) DEFAULT '', "
            mySql += " sigag_dan2 VARCHAR(1) DEFAULT '', "
            mySql += " sigag_dan3 VARCHAR(1) DEFAULT '', "
            mySql += " sigag_dan4 VARCHAR(1) DEFAULT '', "
            mySql += " sigag_dan5 VARCHAR(1) DEFAULT '', "
            mySql += " sigag_dan6 VARCHAR(1) DEFAULT '', "
            mySql += " sigag_dan7 VARCHAR(1) DEFAULT '', "
            mySql += " sigag_dan8 VARCHAR(1) DEFAULT '', "
            mySql += " sigag_dan9 VARCHAR(1) DEFAULT '', "
            mySql += " sigag_dan10 VARCHAR(2) DEFAULT '', "
            mySql += " sigag_eye1 VARCHAR(40) DEFAULT '', "
            mySql += " sigag_eye2 VARCHAR(40) DEFAULT '', "
            mySql += " sigag_eye3 VARCHAR(40) DEFAULT '', "
            mySql += " sigag_eye4 VARCHAR(40) DEFAULT '', "
            mySql += " sigag_eye5 VARCHAR(40) DEFAULT '', "
            mySql += " sigag_eye6 VARCHAR(40) DEFAULT '', "
            mySql += " sigag_eye7 VARCHAR(40) DEFAULT '', "
            mySql += " sigag_eye8 VARCHAR(40) DEFAULT '', "
            mySql += " sigag_eye9 VARCHAR(40) DEFAULT '', "
            mySql += " sigag_eye10 VARCHAR(40) DEFAULT '', "
            mySql += " sigag_righteye VARCHAR(40) DEFAULT '', "
            mySql += " sigag_righteye1 VARCHAR(40) DEFAULT '', "
            mySql += " sigag_righteye2 VARCHAR(60) DEFAULT '', "
            mySql += " sigag_lefteye VARCHAR(40) DEFAULT '', "
            mySql += " sigag_lefteye1 VARCHAR(40) DEFAULT '', "
            mySql += " sigag_lefteye2 VARCHAR(60) DEFAULT '', "
            mySql += " sigag_Feelsayou VARCHAR(100) DEFAULT '', "
            mySql += " sigag_Feelsayou1 VARCHAR(100) DEFAULT '', "
            mySql += " sigag_Feelsayou2 TEXT, "
            mySql += " sigag_sph VARCHAR(20) DEFAULT '', "
            mySql += " sigag_sph1 VARCHAR(20) DEFAULT '', "
            mySql += " sigag_cyl VARCHAR(20) DEFAULT '', "
            mySql += " sigag_cyl1 VARCHAR(20) DEFAULT '', "
            mySql += " sigag_hosname3 VARCHAR(50) DEFAULT '', "
            mySql += " sigag_hosphone VARCHAR(15) DEFAULT '', "
            mySql += " sigag_meonheo VARCHAR(10) DEFAULT '', "
            mySql += " sigag_hosjuso VARCHAR(200) DEFAULT '', "
            mySql += " sigag_doctorname VARCHAR(20) DEFAULT '', "
            mySql += " sigag_username VARCHAR(50) DEFAULT '', "
            ' The 'Y' default fills every row that omits this column. When the column is added
            ' later by ALTER, MySQL gives all existing rows 'Y' as well.
            mySql += " sigag_enctype VARCHAR(1) DEFAULT 'Y', "
            ' sigag_num alone is already unique through the primary key; the index literally named
            ' name leads with the same column and adds sigag_chartnum after it.
            mySql += " PRIMARY KEY (sigag_num), "
            mySql += " INDEX name (sigag_num, sigag_chartnum))"
            ' Table options are appended after the closing parenthesis. Without this branch the
            ' table uses the server's default engine.
            If WSREC.DBEtc = "4" Then
                mySql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, mySql, DbName)

        Else
            If Not FieldExist(dt, "sigag_enctype") Then
                ' Unlike the CREATE above, the table name here has no DbName prefix, so MySQL
                ' resolves it against the connection's current default database.
                mySql = " ALTER TABLE " & tbName & " "
                mySql += " ADD sigag_enctype VARCHAR(1) DEFAULT 'Y', "
                ' MODIFY must restate the full definition; the width stays 48, but the column
                ' becomes NOT NULL and loses the '' default it had in the CREATE.
                mySql += " MODIFY sigag_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, mySql, DbName)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Create-only: there is no upgrade branch, so a column added to this definition later reaches
    ''' only new tables unless an else branch like the others is added.
    ''' </summary>
    Private Sub HsmCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim dt As DataTable
        Dim mySql As String = ""


        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        '최초 한번 실행
        If dt.Rows.Count = 0 Then
            mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            mySql += " hsm_code VARCHAR(8) NOT NULL  , "
            mySql += " hsm_myung VARCHAR(100) DEFAULT '', "
            mySql += " hsm_size VARCHAR(20) DEFAULT '', "
            ' Counts and the last entry price are stored as VARCHAR with a '0' default, while the
            ' three unit prices below are DOUBLE. SQL comparisons and sorts on the VARCHAR ones
            ' are textual, so '10' orders before '9'.
            mySql += " hsm_kibonjego VARCHAR(5) DEFAULT '0', "
            mySql += " hsm_maxdanwi VARCHAR(15) DEFAULT '', "
            mySql += " hsm_maxsu VARCHAR(8) DEFAULT '0', "
            mySql += " hsm_kibondanwi VARCHAR(15) DEFAULT '', "
            mySql += " hsm_mindanwi VARCHAR(15) DEFAULT '', "
            mySql += " hsm_minsu VARCHAR(8) DEFAULT '0' , "
            mySql += " hsm_ibdanga DOUBLE DEFAULT 0, "
            mySql += " hsm_bodanga DOUBLE DEFAULT 0, "
            mySql += " hsm_ildanga DOUBLE DEFAULT 0, "
            mySql += " hsm_yongdo VARCHAR(20) DEFAULT '', "
            mySql += " hsm_sungbun VARCHAR(20) DEFAULT '', "
            mySql += " hsm_gmcode VARCHAR(5) DEFAULT '', "
            mySql += " hsm_stymd  VARCHAR(8) DEFAULT '', "
            mySql += " hsm_ltymd VARCHAR(8) DEFAULT '', "
            mySql += " hsm_lastib VARCHAR(5) DEFAULT '', "
            mySql += " hsm_lastibsu VARCHAR(5) DEFAULT '0', "
            mySql += " hsm_lastibdanga VARCHAR(8) DEFAULT '0', "
            mySql += " hsm_lastibdanwi VARCHAR(15) DEFAULT '', "
            mySql += " hsm_memo VARCHAR(255) DEFAULT '', "
            mySql += " hsm_username VARCHAR(20) DEFAULT '', "
            mySql += " hsm_etc1 VARCHAR(60) DEFAULT '',  "
            mySql += " hsm_etc2 VARCHAR(60) DEFAULT '', "
            mySql += " hsm_etc3 VARCHAR(60) DEFAULT '', "
            mySql += " hsm_etc4 VARCHAR(60) DEFAULT '', "
            mySql += " hsm_etc5 VARCHAR(60) DEFAULT '',  "
            ' hsm_code is the only key, so each 8-character code holds one row and inserting an
            ' existing code fails.
            mySql += " PRIMARY KEY ( hsm_code ))  "
            If WSREC.DBEtc = "4" Then
                mySql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, mySql, DbName)
        End If

    End Sub


    ''' <summary>
    ''' Create-only table keyed on three columns; the same hcd_smcode may appear under several
    ''' hcd_gmgubun/hcd_gmcode pairs, but only once per pair.
    ''' </summary>
    Private Sub HCdCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim dt As DataTable
        Dim mySql As String = ""


        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        '최초 한번 실행
        If dt.Rows.Count = 0 Then
            mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            mySql += " hcd_gmgubun VARCHAR(1) NOT NULL, "
            mySql += " hcd_gmcode VARCHAR(4) NOT NULL, "
            mySql += " hcd_smcode VARCHAR(8) NOT NULL, "
            mySql += " hcd_ymd VARCHAR(8) DEFAULT '', "
            ' No default is given, so hcd_danga is NULL rather than 0 when an insert omits it.
            mySql += " hcd_danga DOUBLE, "
            mySql += " hcd_username VARCHAR(20) DEFAULT '', "
            mySql += " PRIMARY KEY ( hcd_gmgubun, hcd_gmcode, hcd_smcode )) "
            If WSREC.DBEtc = "4" Then
                mySql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, mySql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Create-only table; it has no upgrade branch.
    ''' </summary>
    Private Sub HCpCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim dt As DataTable
        Dim mySql As String = ""


        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        '최초 한번 실행
        If dt.Rows.Count = 0 Then
            mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            mySql += " hcp_ymd VARCHAR(8) NOT NULL, "
            mySql += " hcp_ibgubun VARCHAR(1) NOT NULL, "
            mySql += " hcp_num VARCHAR(3) NOT NULL, "
            mySql += " hcp_gmgubun VARCHAR(1) DEFAULT '', "
            mySql += " hcp_gmcode VARCHAR(4) DEFAULT '', "
            mySql += " hcp_gmmyung VARCHAR(60) DEFAULT '', "
            ' hcp_num is at most three characters and unique only within one hcp_ymd and
            ' hcp_ibgubun pair, so numbering restarts for each date and kind.
            mySql += " PRIMARY KEY ( hcp_ymd, hcp_ibgubun, hcp_num)) "
            If WSREC.DBEtc = "4" Then
                mySql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, mySql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table, or adds hcj_smmyung to an existing one that lacks it; no other upgrade is
    ''' made here.
    ''' </summary>
    Private Sub HCJCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)


        Dim dt As DataTable
        Dim mySql As String = ""


        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        '최초 한번 실행
        If dt.Rows.Count = 0 Then
            mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            mySql += " hcj_ymd VARCHAR(8) NOT NULL, "
            mySql += " hcj_num VARCHAR(5) NOT NULL, "
            mySql += " hcj_gmgubun VARCHAR(1) NOT NULL, "
            mySql += " hcj_gmcode VARCHAR(4) NOT NULL, "
            ' hcj_dup is part of the key, so the same hcj_smcode can be listed twice under one
            ' date, number and gm pair as long as the hcj_dup values differ, e.g. 0 and 1.
            mySql += " hcj_dup INTEGER NOT NULL, "
            mySql += " hcj_smcode VARCHAR(8) NOT NULL, "
            mySql += " hcj_smmyung VARCHAR(255) DEFAULT '', "
            mySql += " hcj_gubun VARCHAR(1) DEFAULT '', "
            mySql += " hcj_danwigubun VARCHAR(1) DEFAULT '', "
            mySql += " hcj_danwi VARCHAR(10) DEFAULT '', "
            ' hcj_su, hcj_danga and hcj_kumak have no defaults and are NULL when omitted; nothing
            ' in the table ties hcj_kumak to hcj_su times hcj_danga.
            mySql += " hcj_su INTEGER, "
            mySql += " hcj_danga DOUBLE, "
            mySql += " hcj_kumak DOUBLE, "
            mySql += " hcj_user VARCHAR(10) DEFAULT '', "
            mySql += " hcj_etc1 VARCHAR(60) DEFAULT '', "
            mySql += " hcj_etc2 VARCHAR(60) DEFAULT '', "
            mySql += " hcj_etc3 VARCHAR(60) DEFAULT '', "
            mySql += " hcj_etc4 VARCHAR(60) DEFAULT '', "
            mySql += " hcj_etc5 VARCHAR(60) DEFAULT '', "
            ' The first four key columns have the same names' suffixes and widths as the four key
            ' columns of the table built by hKjCreate, so rows of the two tables can be matched on
            ' hcj_ymd/hkj_ymd, num, gmgubun and gmcode.
            mySql += " PRIMARY KEY ( hcj_ymd, hcj_num, hcj_gmgubun, hcj_gmcode, hcj_dup, hcj_smcode )) "
            If WSREC.DBEtc = "4" Then
                mySql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, mySql, DbName)
        Else
            If Not FieldExist(dt, "hcj_smmyung") Then
                mySql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' AFTER hcj_smcode places the added column where the CREATE branch puts it, so old
                ' and new tables share the same column order.
                mySql += " ADD hcj_smmyung VARCHAR(255) DEFAULT '' AFTER hcj_smcode "
                DB_EXECUTE(myCon, mySql, DbName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Create-only table with one row per date, number, gm kind and gm code; it has no upgrade
    ''' branch.
    ''' </summary>
    Private Sub hKjCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)


        Dim dt As DataTable
        Dim mySql As String = ""

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        '최초 한번 실행
        If dt.Rows.Count = 0 Then
            mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            mySql += " hkj_ymd VARCHAR(8) NOT NULL, "
            mySql += " hkj_num VARCHAR(5) NOT NULL, "
            mySql += " hkj_gmgubun VARCHAR(1) NOT NULL, "
            mySql += " hkj_gmcode VARCHAR(4) NOT NULL, "
            ' The amount columns have no default and are NULL when omitted. SQL SUM skips NULLs,
            ' but an expression such as hkj_cardkumak + hkj_cashkumak yields NULL if either is
            ' NULL.
            mySql += " hkj_cardkumak DOUBLE, "
            mySql += " hkj_cashkumak DOUBLE, "
            mySql += " hkj_aumkumak DOUBLE, "
            mySql += " hkj_dckumak DOUBLE, "
            mySql += " hkj_mulnum VARCHAR(10) DEFAULT '', "
            mySql += " hkj_mulsu INTEGER, "
            mySql += " hkj_unim DOUBLE, "
            mySql += " hkj_chamgo VARCHAR(20) DEFAULT '', "
            mySql += " PRIMARY KEY ( hkj_ymd, hkj_num, hkj_gmgubun, hkj_gmcode )) "
            If WSREC.DBEtc = "4" Then
                mySql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, mySql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table, then on later calls adds the fifteen signature, certificate and spare
    ''' columns if pg_docdate is absent and swaps psyindex for emrpsyindex.
    ''' </summary>
    Private Sub PsyGroupTherapyCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim dt As DataTable
        Dim mySql As String = ""

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        '최초 한번 실행
        If dt.Rows.Count = 0 Then
            mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' pg_auto is the surrogate key and is filled by the server when an insert omits it;
            ' the table built by PsySingleTherapyCreate keeps a column of the same DOUBLE type to
            ' refer to it.
            mySql += " pg_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            mySql += " pg_gubun VARCHAR(9) DEFAULT '', "
            ' pg_cancel defaults to '0' and is the last column of both indexes, so lookups can
            ' filter on it together with pg_gubun, pg_ymd and pg_dup.
            mySql += " pg_cancel VARCHAR(1) DEFAULT '0', "
            mySql += " pg_ymd VARCHAR(8) DEFAULT '', "
            mySql += " pg_dup INTEGER DEFAULT 0, "
            mySql += " pg_stime VARCHAR(8) DEFAULT '', "
            mySql += " pg_etime VARCHAR(8) DEFAULT '', "
            mySql += " pg_jinchal VARCHAR(2) DEFAULT '', "
            mySql += " pg_groupindex VARCHAR(1) DEFAULT '', "
            mySql += " pg_group VARCHAR(10) DEFAULT '', "
            mySql += " pg_groupname VARCHAR(100) DEFAULT '', "
            mySql += " pg_place TEXT, "
            mySql += " pg_host VARCHAR(100) DEFAULT '', "
            mySql += " pg_assistant VARCHAR(100) DEFAULT '', "
            mySql += " pg_program VARCHAR(255) DEFAULT '', "
            mySql += " pg_theme VARCHAR(255) DEFAULT '', "
            mySql += " pg_content TEXT, "
            mySql += " pg_contentrtf TEXT, "
            mySql += " pg_persons VARCHAR(255) DEFAULT '', "
            mySql += " pg_indate VARCHAR(20) DEFAULT '', "
            mySql += " pg_username VARCHAR(20) DEFAULT '', "
            mySql += " pg_update VARCHAR(20) DEFAULT '', "
            mySql += " pg_updateuser VARCHAR(20) DEFAULT '', "
            mySql += " pg_cadate VARCHAR(20) DEFAULT '', "
            mySql += " pg_canceluser VARCHAR(20) DEFAULT '', "
            mySql += " pg_etc1 VARCHAR(255) DEFAULT '', "
            mySql += " pg_etc2 VARCHAR(255) DEFAULT '', "
            mySql += " pg_etc3 VARCHAR(255) DEFAULT '', "
            mySql += " pg_etc4 VARCHAR(255) DEFAULT '', "
            mySql += " pg_etc5 VARCHAR(255) DEFAULT '', "
            mySql += " pg_docdate VARCHAR(20) DEFAULT '', "
            mySql += " pg_docuser VARCHAR(20) DEFAULT '', "
            ' The four MEDIUMBLOB columns and the four TEXT columns after them come in the same
            ' in, doc, up and dc order as the matching columns added by the upgrade branch below.
            mySql += " pg_insign MEDIUMBLOB, "
            mySql += " pg_docsign MEDIUMBLOB, "
            mySql += " pg_upsign MEDIUMBLOB, "
            mySql += " pg_dcsign MEDIUMBLOB, "
            mySql += " pg_incert TEXT, "
            mySql += " pg_doccert TEXT, "
            mySql += " pg_upcert TEXT, "
            mySql += " pg_dccert TEXT, "
            mySql += " pg_etc6 VARCHAR(255) DEFAULT '', "
            mySql += " pg_etc7 VARCHAR(255) DEFAULT '', "
            mySql += " pg_etc8 VARCHAR(255) DEFAULT '', "
            mySql += " pg_etc9 VARCHAR(255) DEFAULT '', "
            mySql += " pg_etc10 VARCHAR(255) DEFAULT '', "
            mySql += " PRIMARY KEY ( pg_auto ), "
            ' A fresh table gets the index named psyindex, not emrpsyindex. The IndexExist check
            ' in the else branch therefore finds emrpsyindex missing on a later call, adds it with
            ' the same columns, and drops psyindex.
            mySql += " INDEX psyindex ( pg_gubun, pg_ymd, pg_dup, pg_cancel )) "
            If WSREC.DBEtc = "4" Then
                mySql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, mySql, DbName)
        Else
            ' Presence of pg_docdate stands for the whole group. All fifteen columns go in one
            ' ALTER: pg_docdate, pg_docuser, four signature blobs, four certificate texts and
            ' pg_etc6 to pg_etc10, so they are added together or not at all.
            If Not FieldExist(dt, "pg_docdate") Then
                mySql = " ALTER TABLE " & DbName & "." & tbName & " "
                mySql += " ADD pg_docdate VARCHAR(20) DEFAULT '', "
                mySql += " ADD pg_docuser VARCHAR(20) DEFAULT '', "
                mySql += " ADD pg_insign MEDIUMBLOB, "
                mySql += " ADD pg_docsign MEDIUMBLOB, "
                mySql += " ADD pg_upsign MEDIUMBLOB, "
                mySql += " ADD pg_dcsign MEDIUMBLOB, "
                mySql += " ADD pg_incert TEXT, "
                mySql += " ADD pg_doccert TEXT, "
                mySql += " ADD pg_upcert TEXT, "
                mySql += " ADD pg_dccert TEXT, "
                mySql += " ADD pg_etc6 VARCHAR(255) DEFAULT '', "
                mySql += " ADD pg_etc7 VARCHAR(255) DEFAULT '', "
                mySql += " ADD pg_etc8 VARCHAR(255) DEFAULT '', "
                mySql += " ADD pg_etc9 VARCHAR(255) DEFAULT '', "
                mySql += " ADD pg_etc10 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, mySql, DbName)
            End If

            ' The new index is added before the old one is dropped, so the four columns stay
            ' indexed in between. The DROP expects psyindex to exist on the table.
            If Not IndexExist(dt, "emrpsyindex") Then
                mySql = " ALTER TABLE " & DbName & "." & tbName & " "
                mySql += " ADD INDEX emrpsyindex ( pg_gubun, pg_ymd, pg_dup, pg_cancel ) "
                DB_EXECUTE(myCon, mySql, DbName)
                mySql = " ALTER TABLE " & DbName & "." & tbName & " "
                mySql += " DROP INDEX psyindex "
                DB_EXECUTE(myCon, mySql, DbName)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Creates the table or brings an existing one up to date with three independent checks:
    ''' missing document columns, missing emrpsyindex and missing emrpsyindex2.
    ''' </summary>
    Private Sub PsySingleTherapyCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim dt As DataTable
        Dim mySql As String = ""

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        '최초 한번 실행
        If dt.Rows.Count = 0 Then
            mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            mySql += " ps_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            ' ps_pgauto has the same DOUBLE type as pg_auto in the group table, has no default and
            ' is part of emrpsyindex, so a row is looked up through the group row it belongs to.
            mySql += " ps_pgauto DOUBLE NOT NULL, "
            mySql += " ps_gubun VARCHAR(9) DEFAULT '', "
            mySql += " ps_cancel VARCHAR(1) DEFAULT '0', "
            mySql += " ps_saup VARCHAR(2) DEFAULT '', "
            mySql += " ps_weibgu VARCHAR(1) DEFAULT '', "
            mySql += " ps_chart VARCHAR(8) DEFAULT '', "
            mySql += " ps_jinchal VARCHAR(2) DEFAULT '', "
            mySql += " ps_ymd VARCHAR(8) DEFAULT '', "
            mySql += " ps_dup INTEGER DEFAULT 0, "
            mySql += " ps_stime VARCHAR(8) DEFAULT '', "
            mySql += " ps_etime VARCHAR(8) DEFAULT '', "
            mySql += " ps_suname VARCHAR(50) DEFAULT '', "
            mySql += " ps_ibymd VARCHAR(8) DEFAULT '', "
            mySql += " ps_sex VARCHAR(1) DEFAULT '', "
            mySql += " ps_age INTEGER DEFAULT 0, "
            mySql += " ps_bscode VARCHAR(12) DEFAULT '', "
            mySql += " ps_groupindex VARCHAR(1) DEFAULT '', "
            mySql += " ps_group VARCHAR(10) DEFAULT '', "
            mySql += " ps_groupname VARCHAR(100) DEFAULT '', "
            mySql += " ps_program VARCHAR(255) DEFAULT '', "
            mySql += " ps_theme VARCHAR(255) DEFAULT '', "
            mySql += " ps_content TEXT, "
            mySql += " ps_contentrtf TEXT, "
            mySql += " ps_yscode VARCHAR(9) DEFAULT '', "
            mySql += " ps_ysmyung VARCHAR(255) DEFAULT '', "
            ' ps_jyauto is NOT NULL with no default, so inserts are expected to supply a value for
            ' it.
            mySql += " ps_jyauto DOUBLE NOT NULL, "
            mySql += " ps_indate VARCHAR(20) DEFAULT '', "
            mySql += " ps_username VARCHAR(20) DEFAULT '', "
            mySql += " ps_update VARCHAR(20) DEFAULT '', "
            mySql += " ps_updateuser VARCHAR(20) DEFAULT '', "
            mySql += " ps_cadate VARCHAR(20) DEFAULT '', "
            mySql += " ps_canceluser VARCHAR(20) DEFAULT '', "
            mySql += " ps_etc1 VARCHAR(255) DEFAULT '', "
            mySql += " ps_etc2 VARCHAR(255) DEFAULT '', "
            mySql += " ps_etc3 VARCHAR(255) DEFAULT '', "
            mySql += " ps_etc4 VARCHAR(255) DEFAULT '', "
            mySql += " ps_etc5 VARCHAR(255) DEFAULT '', "
            mySql += " ps_docdate VARCHAR(20) DEFAULT '', "
            mySql += " ps_docuser VARCHAR(20) DEFAULT '', "
            mySql += " ps_insign MEDIUMBLOB, "
            mySql += " ps_docsign MEDIUMBLOB, "
            mySql += " ps_upsign MEDIUMBLOB, "
            mySql += " ps_dcsign MEDIUMBLOB, "
            mySql += " ps_incert TEXT, "
            mySql += " ps_doccert TEXT, "
            mySql += " ps_upcert TEXT, "
            mySql += " ps_dccert TEXT, "
            mySql += " ps_etc6 VARCHAR(255) DEFAULT '', "
            mySql += " ps_etc7 VARCHAR(255) DEFAULT '', "
            mySql += " ps_etc8 VARCHAR(255) DEFAULT '', "
            mySql += " ps_etc9 VARCHAR(255) DEFAULT '', "
            mySql += " ps_etc10 VARCHAR(255) DEFAULT '', "
            mySql += " PRIMARY KEY ( ps_auto ), "
            ' The two indexes differ only in ps_pgauto: emrpsyindex serves lookups that know the
            ' group row, and emrpsyindex2 serves the same filters without it, e.g. by ps_chart,
            ' ps_ymd and ps_cancel alone.
            mySql += " INDEX emrpsyindex ( ps_gubun, ps_pgauto, ps_saup, ps_weibgu, ps_chart, ps_jinchal, ps_ymd, ps_dup, ps_cancel ), "
            mySql += " INDEX emrpsyindex2 (ps_gubun, ps_saup, ps_weibgu, ps_chart, ps_jinchal, ps_ymd, ps_dup, ps_cancel)) "
            If WSREC.DBEtc = "4" Then
                mySql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, mySql, DbName)
        Else
            ' As in the group table, presence of ps_docdate stands for all fifteen columns, which
            ' are added in a single ALTER.
            If Not FieldExist(dt, "ps_docdate") Then
                mySql = " ALTER TABLE " & DbName & "." & tbName & " "
                mySql += " ADD ps_docdate VARCHAR(20) DEFAULT '', "
                mySql += " ADD ps_docuser VARCHAR(20) DEFAULT '', "
                mySql += " ADD ps_insign MEDIUMBLOB, "
                mySql += " ADD ps_docsign MEDIUMBLOB, "
                mySql += " ADD ps_upsign MEDIUMBLOB, "
                mySql += " ADD ps_dcsign MEDIUMBLOB, "
                mySql += " ADD ps_incert TEXT, "
                mySql += " ADD ps_doccert TEXT, "
                mySql += " ADD ps_upcert TEXT, "
                mySql += " ADD ps_dccert TEXT, "
                mySql += " ADD ps_etc6 VARCHAR(255) DEFAULT '', "
                mySql += " ADD ps_etc7 VARCHAR(255) DEFAULT '', "
                mySql += " ADD ps_etc8 VARCHAR(255) DEFAULT '', "
                mySql += " ADD ps_etc9 VARCHAR(255) DEFAULT '', "
                mySql += " ADD ps_etc10 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, mySql, DbName)
            End If

            ' A fresh table already has emrpsyindex, so this add-then-drop runs only on a table
            ' without it. The DROP expects such a table to still carry psyindex.
            If Not IndexExist(dt, "emrpsyindex") Then
                mySql = " ALTER TABLE " & DbName & "." & tbName & " "
                mySql += " ADD INDEX emrpsyindex ( ps_gubun, ps_pgauto, ps_saup, ps_weibgu, ps_chart, ps_jinchal, ps_ymd, ps_dup, ps_cancel ) "
                DB_EXECUTE(myCon, mySql, DbName)
                mySql = " ALTER TABLE " & DbName & "." & tbName & " "
                mySql += " DROP INDEX psyindex "
                DB_EXECUTE(myCon, mySql, DbName)
            End If

            ' This check uses the same snapshot read at the start, so it is not affected by the
            ' index changes made just above.
            If Not IndexExist(dt, "emrpsyindex2") Then
                mySql = " ALTER TABLE psysingletherapy "
                mySql += " ADD INDEX emrpsyindex2 (ps_gubun, ps_saup, ps_weibgu, ps_chart, ps_jinchal, ps_ymd, ps_dup, ps_cancel) "
                DB_EXECUTE(myCon, mySql, DbName)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Creates the code list table, or adds pcl_pspertime and pcl_psperterm to an existing one that
    ''' lacks pcl_pspertime.
    ''' </summary>
    Private Sub PtCodeListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim dt As DataTable
        Dim mySql As String = ""


        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        '최초 한번 실행
        If dt.Rows.Count = 0 Then
            mySql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            mySql += " pcl_code VARCHAR(9) NOT NULL, "
            mySql += " pcl_base VARCHAR(20) DEFAULT '', "
            mySql += " pcl_baseetc VARCHAR(20) DEFAULT '', "
            mySql += " pcl_name VARCHAR(255) DEFAULT '', "
            ' The three INTEGER columns default to 0, so a code row inserted without them reads 0
            ' rather than NULL.
            mySql += " pcl_term INTEGER DEFAULT 0, "
            mySql += " pcl_pspertime INTEGER DEFAULT 0, "
            mySql += " pcl_psperterm INTEGER DEFAULT 0, "
            mySql += " pcl_username VARCHAR(20) DEFAULT '', "
            mySql += " pcl_etc1 VARCHAR(255) DEFAULT '', "
            mySql += " pcl_etc2 VARCHAR(255) DEFAULT '', "
            mySql += " pcl_etc3 VARCHAR(255) DEFAULT '', "
            mySql += " PRIMARY KEY ( pcl_code )) "
            If WSREC.DBEtc = "4" Then
                mySql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, mySql, DbName)
        Else
            ' Only pcl_pspertime is checked. If it is missing, both columns are added in one
            ' statement, which fails as a whole if pcl_psperterm is already present.
            If Not FieldExist(dt, "pcl_pspertime") Then
                mySql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' MySQL applies the ADD clauses in order. pcl_psperterm goes right after pcl_term
                ' first, then pcl_pspertime is placed between them, giving pcl_term,
                ' pcl_pspertime, pcl_psperterm, the same order the CREATE branch uses.
                mySql += " ADD pcl_psperterm INTEGER DEFAULT 0 AFTER pcl_term, "
                mySql += " ADD pcl_pspertime INTEGER DEFAULT 0 AFTER pcl_term "
                DB_EXECUTE(myCon, mySql, DbName)
            End If
        End If

    End Sub
#End Region

End Class
