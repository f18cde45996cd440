' Creates and upgrades MySQL tables on demand for clsConnection: a list table keyed by an
' auto-increment number, a reason table, a set of TBJBD-named reference tables and an nMsgDis
' table. Every method follows the same order. It reads the table's schema with
' TableSchema_SetDataTable and treats an empty result as a missing table, which it creates through
' DB_EXECUTE. When the table already exists, three of the methods test a marker column, index or
' column type and run ALTER TABLE. The shared flag WSREC.DBEtc decides whether each CREATE
' statement gets Aria engine options. Callers pass an open connection plus the database and table
' names, which are placed directly into the SQL text.
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' bonin bunchu list 자료  생성 체크
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    Private Sub BesikListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' Sql is built piece by piece. Each fragment starts with a space and ends with a comma and
        ' space, so the joined text stays valid: " bl_yh VARCHAR(1) DEFAULT '0', " followed by "
        ' bl_saup ..." reads as two column definitions.
        Dim Sql As String = ""
        Dim DtIsExist As DataTable

        ' One schema read feeds both branches. Zero rows means the table is created. Otherwise the
        ' same DtIsExist is passed to IndexExist and FieldExist, so the upgrade checks below need
        ' no further schema queries.
        DtIsExist = TableSchema_SetDataTable(myCon, DbName, tbName)

        '아님 만듬
        If DtIsExist.Rows.Count = 0 Then
            ' IF NOT EXISTS keeps the statement from failing if the table is already there despite
            ' the empty schema result.
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' bl_auto is the whole primary key, so several rows with the same bl_saup, bl_chart
            ' and bl_ymd can coexist; nothing else in the row is unique.
            Sql = Sql & " bl_auto BIGINT NOT NULL AUTO_INCREMENT, "
            Sql = Sql & " bl_yh VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " bl_saup VARCHAR(2) DEFAULT '', "
            Sql = Sql & " bl_chart VARCHAR(8) DEFAULT '', "
            ' bl_ymd is the only data column declared NOT NULL without a default, so every INSERT
            ' must supply it. It is 8-character text, so comparisons and index order are textual.
            Sql = Sql & " bl_ymd VARCHAR(8) NOT NULL, "
            Sql = Sql & " bl_bscode VARCHAR(9) DEFAULT '', "
            Sql = Sql & " bl_suname VARCHAR(50) DEFAULT '', "
            Sql = Sql & " bl_sex VARCHAR(1) DEFAULT '', "
            Sql = Sql & " bl_nai VARCHAR(3) DEFAULT '', "
            ' The b, l, d and k groups repeat the same sixteen columns from chk to memo; chk and
            ' cancel default to '0' and the rest to empty text. A change to one group's columns
            ' usually needs the same change in the other three groups, in the emr indexes and in
            ' the upgrade branch.
            Sql = Sql & " bl_b_chk VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " bl_b_gubun VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_b_name VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_b_bgubun VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_b_bname VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_b_calory VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_b_inuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_b_indate VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_b_upuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_b_update VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_b_user VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_b_date VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_b_cancel VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " bl_b_causer VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_b_cadate VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_b_memo VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_l_chk VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " bl_l_gubun VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_l_name VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_l_bgubun VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_l_bname VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_l_calory VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_l_inuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_l_indate VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_l_upuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_l_update VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_l_user VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_l_date VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_l_cancel VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " bl_l_causer VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_l_cadate VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_l_memo VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_d_chk VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " bl_d_gubun VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_d_name VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_d_bgubun VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_d_bname VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_d_calory VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_d_inuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_d_indate VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_d_upuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_d_update VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_d_user VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_d_date VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_d_cancel VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " bl_d_causer VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_d_cadate VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_d_memo VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_k_chk VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " bl_k_gubun VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_k_name VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_k_bgubun VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_k_bname VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_k_calory VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_k_inuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_k_indate VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_k_upuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_k_update VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_k_user VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_k_date VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_k_cancel VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " bl_k_causer VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_k_cadate VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_k_memo VARCHAR(255) DEFAULT '', "

            '20190801
            Sql = Sql & " bl_ycheck VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " bl_yuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_ydate VARCHAR(20) DEFAULT '' , "
            Sql = Sql & " bl_ymemo VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_yupuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_yupdate VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_ydc VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " bl_ydcuser VARCHAR(20) DEFAULT '', "
            Sql = Sql & " bl_ydcdate VARCHAR(20) DEFAULT '', "

            ' etc1 to etc10 are spare 255-character text columns with empty defaults and no index.
            Sql = Sql & " bl_etc1 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_etc2 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_etc3 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_etc4 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_etc5 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_etc6 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_etc7 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_etc8 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_etc9 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " bl_etc10 VARCHAR(255) DEFAULT '', "

            ' blIndex starts with bl_yh while blIndex2 starts with bl_saup. Under MySQL's
            ' leftmost-prefix rule, a lookup by bl_saup, bl_chart and bl_ymd that does not filter
            ' on bl_yh can use only blIndex2.
            Sql = Sql & " PRIMARY KEY ( bl_auto ), "
            '먼저 보험 값 체크
            Sql = Sql & " INDEX blIndex ( bl_yh, bl_saup, bl_ymd, bl_bscode, bl_chart ),"
            '여기는 우리가 자료 체크할 때 필요한값으로 체크
            Sql = Sql & " INDEX blIndex2 ( bl_saup, bl_chart, bl_ymd ), "
            ' Each emrblindex pairs bl_ymd with one group's gubun, bgubun and cancel columns,
            ' giving one index per letter b, d, l and k.
            Sql = Sql & " INDEX emrblindex1 ( bl_ymd, bl_b_gubun, bl_b_bgubun, bl_b_cancel ), "
            Sql = Sql & " INDEX emrblindex2 ( bl_ymd, bl_d_gubun, bl_d_bgubun, bl_d_cancel ), "
            Sql = Sql & " INDEX emrblindex3 ( bl_ymd, bl_l_gubun, bl_l_bgubun, bl_l_cancel ), "
            ' The closing "))" ends both the last index and the column list, so anything appended
            ' after it is read as a table option.
            Sql = Sql & " INDEX emrblindex4 ( bl_ymd, bl_k_gubun, bl_k_bgubun, bl_k_cancel )) "
            ' When WSREC.DBEtc equals "4", the engine is Aria with page row format and
            ' Transactional=0; any other value leaves the server's default engine.
            If WSREC.DBEtc = "4" Then
                Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' DB_EXECUTE receives DbName as well, even though the statement already names the
            ' table as DbName.tbName.
            DB_EXECUTE(myCon, Sql, DbName)

        Else
            ' The three upgrade checks that follow are independent and run in sequence, so a table
            ' missing all three items gets three ALTER statements. Here emrblindex2 alone is the
            ' marker: if it is absent, all four emr indexes are added in one statement.
            If IndexExist(DtIsExist, "emrblindex2") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql = Sql & " ADD INDEX emrblindex1 ( bl_ymd, bl_b_gubun, bl_b_bgubun, bl_b_cancel ), "
                Sql = Sql & " ADD INDEX emrblindex2 ( bl_ymd, bl_d_gubun, bl_d_bgubun, bl_d_cancel ), "
                Sql = Sql & " ADD INDEX emrblindex3 ( bl_ymd, bl_l_gubun, bl_l_bgubun, bl_l_cancel ), "
                Sql = Sql & " ADD INDEX emrblindex4 ( bl_ymd, bl_k_gubun, bl_k_bgubun, bl_k_cancel ) "
                DB_EXECUTE(myCon, Sql, DbName)
            End If

            '만약 bonin bunchu list에 protect gubun 정보가 없으면
            If FieldExist(DtIsExist, "bl_b_calory") = False Then
                ' bl_b_calory stands for the whole calory set. When it is missing, all four group
                ' columns are added, each AFTER its own group's bname, which matches the CREATE
                ' order (bname, calory, inuser).
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql = Sql & " ADD bl_b_calory VARCHAR(20) DEFAULT '' AFTER bl_b_bname, "
                Sql = Sql & " ADD bl_l_calory VARCHAR(20) DEFAULT '' AFTER bl_l_bname, "
                Sql = Sql & " ADD bl_d_calory VARCHAR(20) DEFAULT '' AFTER bl_d_bname, "
                Sql = Sql & " ADD bl_k_calory VARCHAR(20) DEFAULT '' AFTER bl_k_bname "
                DB_EXECUTE(myCon, Sql, DbName)
            End If

            '20191217 추가
            If FieldExist(DtIsExist, "bl_ycheck") = False Then
                ' The y group is added as a chain: bl_ycheck goes after bl_k_memo, bl_yuser after
                ' bl_ycheck, bl_ydate after bl_yuser, and so on. The older etc columns therefore
                ' stay behind the group, as in the CREATE branch.
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql = Sql & " ADD bl_ycheck VARCHAR(1) DEFAULT '0' AFTER bl_k_memo, "
                Sql = Sql & " ADD bl_yuser VARCHAR(20) DEFAULT '' AFTER bl_ycheck, "
                Sql = Sql & " ADD bl_ydate VARCHAR(20) DEFAULT '' AFTER bl_yuser, "
                Sql = Sql & " ADD bl_ymemo VARCHAR(255) DEFAULT '' AFTER bl_ydate,  "
                Sql = Sql & " ADD bl_yupuser VARCHAR(20) DEFAULT '' AFTER bl_ymemo, "
                Sql = Sql & " ADD bl_yupdate VARCHAR(20) DEFAULT '' AFTER bl_yupuser, "
                Sql = Sql & " ADD bl_ydc VARCHAR(1) DEFAULT '0' AFTER bl_yupdate, "
                Sql = Sql & " ADD bl_ydcuser VARCHAR(20) DEFAULT '' AFTER bl_ydc, "
                Sql = Sql & " ADD bl_ydcdate VARCHAR(20) DEFAULT '' AFTER bl_ydcuser "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Only creates the table. An existing table is never altered, so a column added to this
    ''' definition reaches only databases where the table does not exist yet.
    ''' </summary>
    Private Sub DurReasonCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim Dt As DataTable

        Dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' The same check-then-create pattern as above. Unlike the list table, this table has no
        ' auto-increment column, and its identity comes from a composite key.
        If Dt.Rows.Count = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql = Sql & " durr_saup VARCHAR(2) NOT NULL, "
            Sql = Sql & " durr_weibgu VARCHAR(1) NOT NULL, "
            Sql = Sql & " durr_chart VARCHAR(8) NOT NULL, "
            Sql = Sql & " durr_yuhyung VARCHAR(2) NOT NULL, "
            Sql = Sql & " durr_jinchal VARCHAR(2) NOT NULL, "
            Sql = Sql & " durr_ymd VARCHAR(8) NOT NULL, "
            Sql = Sql & " durr_ycode VARCHAR(9) NOT NULL, "
            Sql = Sql & " durr_dycode VARCHAR(9) NOT NULL, "
            Sql = Sql & " durr_type VARCHAR(1) NOT NULL DEFAULT '0', "
            ' The count, together-use and dose columns are INTEGER or FLOAT with default 0, while
            ' the other optional columns are text with empty defaults.
            Sql = Sql & " durr_durcnt INTEGER DEFAULT 0, "
            Sql = Sql & " durr_end VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " durr_isurerType VARCHAR(1) DEFAULT '', "
            Sql = Sql & " durr_yoyangkiho VARCHAR(8) DEFAULT '', "
            Sql = Sql & " durr_suname VARCHAR(40) DEFAULT '', "
            Sql = Sql & " durr_jumin VARCHAR(48) DEFAULT '', "
            Sql = Sql & " durr_symd VARCHAR(8) DEFAULT '', "
            Sql = Sql & " durr_gyobukiho VARCHAR(8) DEFAULT '', "
            Sql = Sql & " durr_gyobu VARCHAR(13) DEFAULT '', "
            Sql = Sql & " durr_telephone VARCHAR(20) DEFAULT '', "
            Sql = Sql & " durr_message VARCHAR(255) DEFAULT '', "
            ' durr_reason is TEXT with no default, so it stays NULL when an insert omits it.
            Sql = Sql & " durr_reason TEXT, "
            Sql = Sql & " durr_usetogether INTEGER DEFAULT 0, "
            Sql = Sql & " durr_agelimit VARCHAR(100) DEFAULT '', "
            Sql = Sql & " durr_agelimival VARCHAR(100) DEFAULT '', "
            Sql = Sql & " durr_agelimiunit VARCHAR(100) DEFAULT '', "
            Sql = Sql & " durr_safetype VARCHAR(100) DEFAULT '', "
            Sql = Sql & " durr_doubleycode VARCHAR(9) DEFAULT '', "
            Sql = Sql & " durr_yakgu VARCHAR(100) DEFAULT '', "
            Sql = Sql & " durr_wecode VARCHAR(2) DEFAULT '', "
            Sql = Sql & " durr_yname VARCHAR(255) DEFAULT '', "
            Sql = Sql & " durr_sungbun VARCHAR(9) DEFAULT '', "
            Sql = Sql & " durr_sungname VARCHAR(255) DEFAULT '', "
            Sql = Sql & " durr_htoyak FLOAT DEFAULT 0, "
            Sql = Sql & " durr_haesu INTEGER DEFAULT 0, "
            Sql = Sql & " durr_chongto INTEGER DEFAULT 0, "
            Sql = Sql & " durr_dyakgu VARCHAR(100) DEFAULT '', "
            Sql = Sql & " durr_dwecode VARCHAR(2) DEFAULT '', "
            Sql = Sql & " durr_dyname VARCHAR(255) DEFAULT '', "
            Sql = Sql & " durr_dsungbun VARCHAR(9) DEFAULT '', "
            Sql = Sql & " durr_dsungname VARCHAR(255) DEFAULT '', "
            Sql = Sql & " durr_dhtoyak FLOAT DEFAULT 0, "
            Sql = Sql & " durr_dhaesu INTEGER DEFAULT 0, "
            Sql = Sql & " durr_dchongto INTEGER DEFAULT 0, "
            Sql = Sql & " durr_file VARCHAR(100) DEFAULT '', "
            Sql = Sql & " durr_etc1 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " durr_etc2 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " durr_etc3 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " durr_etc4 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " durr_etc5 VARCHAR(255) DEFAULT '', "
            ' The nine-column key ends with durr_type, which defaults to '0'. Rows that match on
            ' the first eight columns but differ in durr_type are distinct, while a second insert
            ' with all nine values equal fails as a duplicate key.
            Sql = Sql & " PRIMARY KEY ( durr_saup, durr_weibgu, durr_chart, durr_yuhyung, durr_jinchal, durr_ymd, durr_ycode, durr_dycode, durr_type ))"
            If WSREC.DBEtc = "4" Then
                Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Sql, DbName)
        End If

    End Sub


    '복용중지
    Private Sub TBJBD43Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' Same create-only pattern; an existing table is left untouched.
        Dim Sql As String = ""
        Dim Dt As DataTable

        Dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If Dt.Rows.Count = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql = Sql & " dur_cd_a VARCHAR(9) NOT NULL, "
            Sql = Sql & " dur_cd_b VARCHAR(9) NOT NULL, "
            Sql = Sql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
            Sql = Sql & " adpt_to_dt VARCHAR(8) NOT NULL, "
            Sql = Sql & " adpt_type VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " div_cd3 VARCHAR(1) DEFAULT '', "
            Sql = Sql & " incomp_medc_dt INTEGER DEFAULT 0, "
            Sql = Sql & " unit_type VARCHAR(1) DEFAULT '', "
            Sql = Sql & " dur_sd_eft TEXT, "
            ' The key is dur_cd_a, dur_cd_b and adpt_fr_dt, so one code pair may hold several rows
            ' as long as each has a different adpt_fr_dt. adpt_to_dt is NOT NULL but outside the
            ' key.
            Sql = Sql & " PRIMARY KEY ( dur_cd_a, dur_cd_b, adpt_fr_dt )) "
            If WSREC.DBEtc = "4" Then
                Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub


    Private Sub TBJBD46Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim Dt As DataTable

        Dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If Dt.Rows.Count = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql = Sql & " dur_cd_a VARCHAR(9) NOT NULL, "
            Sql = Sql & " dur_cd_b VARCHAR(9) NOT NULL, "
            Sql = Sql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
            Sql = Sql & " adpt_to_dt VARCHAR(8) NOT NULL, "
            Sql = Sql & " medc_cd VARCHAR(9) NOT NULL, "
            Sql = Sql & " div_cd3 VARCHAR(1) DEFAULT '', "
            ' medc_cd joins the key here, so one code pair and start value can list many medc_cd
            ' rows.
            Sql = Sql & " PRIMARY KEY ( dur_cd_a, dur_cd_b, adpt_fr_dt, medc_cd )) "
            If WSREC.DBEtc = "4" Then
                Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Sql, DbName)

        End If
    End Sub

    Private Sub TBJBD44Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim Dt As DataTable

        Dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' In the Else branch below, existing tables are upgraded to the newer trailing columns.
        If Dt.Rows.Count = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql = Sql & " gnl_nm_cd VARCHAR(9) NOT NULL, "
            Sql = Sql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
            Sql = Sql & " adpt_to_dt VARCHAR(8) NOT NULL, "
            ' spc_age and spc_age_unit are short NOT NULL text fields, and both are part of the
            ' key. Two rows that differ only in unit are therefore separate.
            Sql = Sql & " spc_age VARCHAR(2) NOT NULL, "
            Sql = Sql & " spc_age_unit VARCHAR(1) NOT NULL, "
            Sql = Sql & " adpt_type VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " age_sd_eft TEXT, "
            ' These five trailing columns are nullable with no default, so they hold NULL unless
            ' set. The upgrade branch adds them with identical definitions.
            Sql = Sql & " exm_type VARCHAR(1), "
            Sql = Sql & " offr_msg VARCHAR(200), "
            Sql = Sql & " annce_dt VARCHAR(8), "
            Sql = Sql & " annce_no VARCHAR(8), "
            Sql = Sql & " age_prs_cnd_cd VARCHAR(1), "
            Sql = Sql & " PRIMARY KEY ( gnl_nm_cd, adpt_fr_dt, spc_age, spc_age_unit )) "
            If WSREC.DBEtc = "4" Then
                Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Sql, DbName)
        Else
            ' exm_type is the marker for all five columns. The ADD clauses have no AFTER, so the
            ' columns are appended at the end. Because age_sd_eft was previously the last column,
            ' the resulting order matches the CREATE branch.
            If FieldExist(Dt, "exm_type") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql = Sql & " ADD exm_type VARCHAR(1), "
                Sql = Sql & " ADD offr_msg VARCHAR(200), "
                Sql = Sql & " ADD annce_dt VARCHAR(8), "
                Sql = Sql & " ADD annce_no VARCHAR(8),  "
                Sql = Sql & " ADD age_prs_cnd_cd VARCHAR(1)   "
                DB_EXECUTE(myCon, Sql, DbName)
            End If
        End If
    End Sub


    '연령대 금기 진단
    Private Sub TBJBD47Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim Dt As DataTable

        Dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If Dt.Rows.Count = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql = Sql & " gnl_nm_cd VARCHAR(9) NOT NULL, "
            Sql = Sql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
            Sql = Sql & " adpt_to_dt VARCHAR(8) NOT NULL, "
            Sql = Sql & " spc_age VARCHAR(2) NOT NULL, "
            Sql = Sql & " spc_age_unit VARCHAR(1) NOT NULL, "
            Sql = Sql & " medc_cd VARCHAR(9) NOT NULL, "
            ' The key includes all five columns, so every column combination is unique and there
            ' is no non-key data.
            Sql = Sql & " PRIMARY KEY ( gnl_nm_cd, adpt_fr_dt, spc_age, spc_age_unit, medc_cd )) "
            If WSREC.DBEtc = "4" Then
                Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub

    '특정 상병 금기 등록 성분
    Private Sub TBJBD48Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim Dt As DataTable

        Dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If Dt.Rows.Count = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql = Sql & " medc_inf_type VARCHAR(1) NOT NULL, "
            Sql = Sql & " medc_cd VARCHAR(9) NOT NULL, "
            Sql = Sql & " adpt_type VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
            Sql = Sql & " adpt_to_dt VARCHAR(8) NOT NULL, "
            Sql = Sql & " rmk TEXT, "
            ' adpt_type and rmk are outside the key, so one medc_inf_type and medc_cd pair gets
            ' one row per adpt_fr_dt.
            Sql = Sql & " PRIMARY KEY ( medc_inf_type, medc_cd, adpt_fr_dt )) "
            If WSREC.DBEtc = "4" Then
                Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub


    Private Sub TBJBD52Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim Dt As DataTable

        Dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If Dt.Rows.Count = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql = Sql & " low_iqty_medc_cd VARCHAR(9) NOT NULL, "
            Sql = Sql & " adpt_stat_type VARCHAR(1) NOT NULL, "
            Sql = Sql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
            Sql = Sql & " adpt_to_dt VARCHAR(8) NOT NULL, "
            Sql = Sql & " unit_cnt INTEGER DEFAULT 0, "
            Sql = Sql & " high_iqty_medc_cd VARCHAR(9) NOT NULL, "
            ' The key pairs low_iqty_medc_cd with high_iqty_medc_cd per adpt_stat_type and start
            ' value. unit_cnt is the only non-key value besides adpt_to_dt.
            Sql = Sql & " PRIMARY KEY ( low_iqty_medc_cd, adpt_stat_type, adpt_fr_dt, high_iqty_medc_cd )) "
            If WSREC.DBEtc = "4" Then
                Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub


    '주성분 최고 금기 투여량
    Private Sub TBJBD55Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim Dt As DataTable

        Dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If Dt.Rows.Count = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql = Sql & " gubun_cd VARCHAR(1) NOT NULL, "
            Sql = Sql & " gnl_nm_cd VARCHAR(9) NOT NULL, "
            Sql = Sql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
            Sql = Sql & " adpt_to_dt VARCHAR(8) NOT NULL, "
            Sql = Sql & " dd_max_qty_freq FLOAT DEFAULT 0, "
            Sql = Sql & " max_mdc_term INTEGER DEFAULT 0, "
            Sql = Sql & " adpt_type VARCHAR(1) DEFAULT '0', "
            ' dd_max_qty_freq and max_mdc_term sit outside the key, giving one limit row per
            ' gubun_cd and gnl_nm_cd for each adpt_fr_dt.
            Sql = Sql & " PRIMARY KEY ( gubun_cd, gnl_nm_cd, adpt_fr_dt )) "
            If WSREC.DBEtc = "4" Then
                Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub


    '주성분 금기 약제
    Private Sub TBJBD56Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim Dt As DataTable

        Dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If Dt.Rows.Count = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql = Sql & " gubun_cd VARCHAR(1) NOT NULL, "
            Sql = Sql & " gnl_nm_cd VARCHAR(9) NOT NULL, "
            Sql = Sql & " medc_cd VARCHAR(9) NOT NULL, "
            Sql = Sql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
            Sql = Sql & " adpt_to_dt VARCHAR(8) NOT NULL, "
            ' Four of the five columns form the key, and adpt_to_dt is the only non-key column.
            Sql = Sql & " PRIMARY KEY ( gubun_cd, gnl_nm_cd, medc_cd, adpt_fr_dt )) "
            If WSREC.DBEtc = "4" Then
                Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Sql, DbName)
        End If
    End Sub


    Private Sub TBJBD63Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim Dt As DataTable

        Dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If Dt.Rows.Count = 0 Then
            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql = Sql & " elmt_cd VARCHAR(9) NOT NULL, "
            Sql = Sql & " adpt_fr_dt VARCHAR(8) NOT NULL, "
            Sql = Sql & " adpt_to_dt VARCHAR(8) NOT NULL, "
            Sql = Sql & " exam_type VARCHAR(1) NOT NULL, "
            Sql = Sql & " contrad_grade VARCHAR(1) NOT NULL, "
            ' Unlike the other TBJBD tables that default adpt_type to '0', here it is NOT NULL
            ' with no default, so every insert must supply it.
            Sql = Sql & " adpt_type VARCHAR(1) NOT NULL, "
            Sql = Sql & " incomp_reason TEXT, "
            ' contrad_grade and adpt_type are outside the key, giving one row per elmt_cd and
            ' exam_type for each adpt_fr_dt.
            Sql = Sql & " PRIMARY KEY ( elmt_cd, exam_type, adpt_fr_dt )) "
            If WSREC.DBEtc = "4" Then
                Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Sql, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Public, unlike the other creators in this file, so it can be called from outside the class.
    ''' An existing table goes through two separate upgrade checks.
    ''' </summary>
    Public Sub nMsgDisCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Sql As String = ""
        Dim Dt As DataTable

        Dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If Dt.Rows.Count = 0 Then

            Sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Sql = Sql & " ndis_index VARCHAR(1) NOT NULL, "
            Sql = Sql & " ndis_jumin VARCHAR(48) NOT NULL, "
            Sql = Sql & " ndis_symd VARCHAR(8) NOT NULL, "
            Sql = Sql & " ndis_eymd VARCHAR(8) NOT NULL, "
            ' ndis_suname is NOT NULL and part of the key, unlike the name columns of the other
            ' tables.
            Sql = Sql & " ndis_suname VARCHAR(50) NOT NULL, "
            Sql = Sql & " ndis_specialkiho VARCHAR(20) DEFAULT '', "
            Sql = Sql & " ndis_gongsang VARCHAR(1) DEFAULT '0', "
            Sql = Sql & " ndis_jongbl VARCHAR(1) DEFAULT '', "
            Sql = Sql & " ndis_number VARCHAR(50) DEFAULT '', "
            Sql = Sql & " ndis_skcode1 VARCHAR(20) DEFAULT '', "
            Sql = Sql & " ndis_skcode2 VARCHAR(20) DEFAULT '', "
            Sql = Sql & " ndis_skcode3 VARCHAR(20) DEFAULT '', "
            Sql = Sql & " ndis_skcode4 VARCHAR(20) DEFAULT '', "
            Sql = Sql & " ndis_skcode5 VARCHAR(20) DEFAULT '', "
            Sql = Sql & " ndis_jymd01 VARCHAR(8) DEFAULT '', "
            Sql = Sql & " ndis_jymd02 VARCHAR(8) DEFAULT '', "
            Sql = Sql & " ndis_jymd03 VARCHAR(8) DEFAULT '', "
            Sql = Sql & " ndis_jymd04 VARCHAR(8) DEFAULT '', "
            Sql = Sql & " ndis_jymd05 VARCHAR(8) DEFAULT '', "
            Sql = Sql & " ndis_jymd06 VARCHAR(8) DEFAULT '', "
            Sql = Sql & " ndis_jymd07 VARCHAR(8) DEFAULT '', "
            Sql = Sql & " ndis_jymd08 VARCHAR(8) DEFAULT '', "
            Sql = Sql & " ndis_jymd09 VARCHAR(8) DEFAULT '', "
            Sql = Sql & " ndis_jymd10 VARCHAR(8) DEFAULT '', "
            Sql = Sql & " ndis_jymd11 VARCHAR(8) DEFAULT '', "
            Sql = Sql & " ndis_jymd12 VARCHAR(8) DEFAULT '', "
            Sql = Sql & " ndis_jymd13 VARCHAR(8) DEFAULT '', "
            Sql = Sql & " ndis_jymd14 VARCHAR(8) DEFAULT '', "
            Sql = Sql & " ndis_etc1 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " ndis_etc2 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " ndis_etc3 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " ndis_etc4 VARCHAR(255) DEFAULT '', "
            Sql = Sql & " ndis_etc5 VARCHAR(255) DEFAULT '', "
            ' Rows inserted without ndis_enctype get 'Y'.
            Sql = Sql & " ndis_enctype VARCHAR(1) DEFAULT 'Y', "
            ' The five-column key includes ndis_suname and both period ends. The same ndis_jumin
            ' with a different name or period is stored as a separate row, while an exact repeat
            ' fails as a duplicate.
            Sql = Sql & " PRIMARY KEY ( ndis_index, ndis_jumin, ndis_suname, ndis_symd, ndis_eymd )) "

            If WSREC.DBEtc = "4" Then
                Sql = Sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Sql, DbName)

        Else
            '업데이트 sql문장 오류가 나서 다시 교체
            If FieldTypeExist(Dt, "ndis_number", "VARCHAR(50)") = False Then
                Sql = " ALTER TABLE " & DbName & "." & tbName & " "
                Sql = Sql & " MODIFY ndis_number VARCHAR(50) DEFAULT '', "
                Sql = Sql & " MODIFY ndis_specialkiho VARCHAR(20) DEFAULT '', "
                Sql = Sql & " MODIFY ndis_skcode1 VARCHAR(20) DEFAULT '', "
                Sql = Sql & " MODIFY ndis_skcode2 VARCHAR(20) DEFAULT '', "
                Sql = Sql & " MODIFY ndis_skcode3 VARCHAR(20) DEFAULT '', "
                Sql = Sql & " MODIFY ndis_skcode4 VARCHAR(20) DEFAULT '', "
                Sql = Sql & " MODIFY ndis_skcode5 VARCHAR(20) DEFAULT '' "
                DB_EXECUTE(myCon, Sql, DbName)
            End If

            ' ndis_enctype marks this upgrade. Existing rows receive 'Y' through the DEFAULT, and
            ' the same statement redefines ndis_jumin as VARCHAR(48) NOT NULL to match the CREATE
            ' branch.
            If FieldExist(Dt, "ndis_enctype") = False Then
                Sql = " ALTER TABLE " & tbName & " "
                Sql = Sql & " ADD ndis_enctype VARCHAR(1) DEFAULT 'Y', "
                Sql = Sql & " MODIFY ndis_jumin VARCHAR(48) NOT NULL "

                DB_EXECUTE(myCon, Sql, DbName)
            End If
        End If
    End Sub


End Class
