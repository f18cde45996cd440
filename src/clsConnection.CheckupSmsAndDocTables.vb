' Ensures that a set of MySQL/MariaDB tables exists: health-checkup records, general documents,
' SMS messages, SMS senders, SMS auto-send rules, prescription-code-to-disease links, birth
' records, a site list and general diagnosis documents. Each private Sub takes an open connection
' plus a database and table name. It reads the table's schema through TableSchema_SetDataTable and
' treats zero schema rows as "table absent". When the table is absent, it builds one CREATE TABLE
' statement by string concatenation and runs it through DB_EXECUTE. Two Subs also upgrade a table
' that already exists, when a column is missing or has the wrong type. WSREC.DBEtc = "4" switches
' every statement to the Aria engine options.
Option Strict Off
Option Explicit On
Imports MySql.Data.MySqlClient
Imports System.Data.OracleClient
Imports pelnodexCalculateStructure.clsCalculateStruncture
Imports pelnodexModComRecord
Imports pelnodexModCommon
Imports pelnodexVarSetup.clsVarSetup
Imports System.Runtime.InteropServices.Marshal
Imports System.Security.Cryptography
Imports System.Drawing
Partial Public Class clsConnection

#Region "DB테이블 체크 및 생성"

    '2022-05-27

#Region "병의원공통"


#Region "건강진단 개인 기본정보"
    '건강검진 기본정보
    '2023-03-14 수정
    Private Sub HNIPListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String

        ' The schema rows decide everything that follows: an empty DataTable means the table is
        ' built from scratch, and any non-empty result leaves this table untouched.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        SQL = ""
        If dt.Rows.Count = 0 Then
            ' DbName and tbName are spliced in unquoted, so both must be plain identifiers. IF NOT
            ' EXISTS makes the statement harmless if the schema read came back empty for a table
            ' that does exist.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " hl_ymd VARCHAR(8) NOT NULL, "
            ' hl_auto is filled by the server and is the second column of the composite primary
            ' key. When the Aria branch is taken, no separate index is added for it, and
            ' MyISAM-family engines such as Aria then number it per hl_ymd prefix. For example,
            ' two rows on one hl_ymd get 1 and 2, and the first row on the next hl_ymd gets 1
            ' again.
            SQL &= " hl_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL &= " hl_saup VARCHAR(2) NOT NULL, "
            SQL &= " hl_yoyangkiho VARCHAR(8) NOT NULL, "
            SQL &= " hl_chart VARCHAR(8) NOT NULL, "
            SQL &= " hl_yuhyung VARCHAR(2) NOT NULL, "
            SQL &= " hl_interfaceid VARCHAR(100) DEFAULT '', "
            SQL &= " hl_trano VARCHAR(100) DEFAULT '', "
            SQL &= " hl_trasyscd VARCHAR(20) DEFAULT '', "
            SQL &= " hl_recpsyscd VARCHAR(20) DEFAULT '', "
            SQL &= " hl_repcd VARCHAR(20) DEFAULT '', "
            SQL &= " hl_reqtype VARCHAR(1) DEFAULT '', "
            SQL &= " hl_docreqno VARCHAR(60) DEFAULT '', "
            SQL &= " hl_mdogcd VARCHAR(20) DEFAULT '', "
            SQL &= " hl_reqresno VARCHAR(20) DEFAULT '', "
            SQL &= " hl_reqnm VARCHAR(60) DEFAULT '', "
            SQL &= " hl_agentresno VARCHAR(20) DEFAULT '', "
            SQL &= " hl_agentreqnm VARCHAR(60) DEFAULT '', "
            SQL &= " hl_agentrelnm VARCHAR(20) DEFAULT '', "
            SQL &= " hl_req_doclength INTEGER DEFAULT 0, "
            SQL &= " hl_orgdocseq VARCHAR(20) NOT NULL, "
            SQL &= " hl_mdocseq VARCHAR(20) NOT NULL, "
            SQL &= " hl_isscnt INTEGER DEFAULT 0, "
            SQL &= " hl_issyn VARCHAR(1) DEFAULT '', "
            SQL &= " hl_deptnm VARCHAR(60) DEFAULT '', "
            SQL &= " hl_issgn VARCHAR(1) DEFAULT '', "
            SQL &= " hl_inoutfg VARCHAR(1) DEFAULT '', "
            SQL &= " hl_diaopridstrdt VARCHAR(20) DEFAULT '', "
            SQL &= " hl_diaopridenddt VARCHAR(20) DEFAULT '', "
            SQL &= " hl_mdoccd VARCHAR(20) DEFAULT '', "
            SQL &= " hl_mdocnm VARCHAR(1) DEFAULT '', "
            SQL &= " hl_insentence TEXT, "
            SQL &= " hl_outsentence TEXT, "
            SQL &= " hl_indate VARCHAR(20) DEFAULT '', "
            SQL &= " hl_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " hl_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " hl_etc3 VARCHAR(255) DEFAULT '', "
            SQL &= " hl_etc4 VARCHAR(255) DEFAULT '', "
            SQL &= " hl_etc5 VARCHAR(255) DEFAULT '', "
            ' The key clause ends without a comma. The optional index clause therefore supplies
            ' its own leading comma, so the column list stays valid whether or not the index is
            ' added.
            SQL &= " PRIMARY KEY ( hl_ymd, hl_auto ) "
            ' Other engines need hl_auto to lead an index of its own.
            If WSREC.DBEtc <> "4" Then SQL &= ", INDEX hlautoIndex ( hl_auto ) "
            ' For DBEtc "4" the statement ends as "PRIMARY KEY ( hl_ymd, hl_auto ) ) ENGINE=Aria,
            ' ...". For any other value it ends as "PRIMARY KEY ( hl_ymd, hl_auto ), INDEX
            ' hlautoIndex ( hl_auto ) )" with the server's default engine.
            SQL &= ") "
            ' The engine options are appended after the closing parenthesis, so they must stay
            ' last. Transactional=0 turns off Aria's transactional logging for this table.
            If WSREC.DBEtc = "4" Then SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            ' DB_EXECUTE also receives DbName, even though the statement already names the
            ' database explicitly.
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    '건강검진 상세정보
    '2023-03-14 수정
    Private Sub HNIPDataCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String

        ' Same check-then-create pattern as the list table, with the same key layout on the hd_
        ' prefix. This table additionally carries document bodies, three signature blobs and three
        ' certificate texts.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        SQL = ""
        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " hd_ymd VARCHAR(8) NOT NULL, "
            ' As in the list table, hd_auto is the second key column, and with Aria it is numbered
            ' per hd_ymd value.
            SQL &= " hd_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL &= " hd_saup VARCHAR(2) NOT NULL, "
            SQL &= " hd_yoyangkiho VARCHAR(8) NOT NULL, "
            SQL &= " hd_chart VARCHAR(8) NOT NULL, "
            SQL &= " hd_yuhyung VARCHAR(2) NOT NULL, "
            ' hd_chk defaults to the text '0' and is the last column of hoIndex, so rows inserted
            ' without it still fall under the '0' value in that index.
            SQL &= " hd_chk VARCHAR(1) DEFAULT '0', "
            SQL &= " hd_suname VARCHAR(50) DEFAULT '', "
            ' hd_jumin is 48 characters wide, the same width as doc_jumin and gnro_sujumin
            ' elsewhere in this file.
            SQL &= " hd_jumin VARCHAR(48) DEFAULT '', "
            SQL &= " hd_interfaceid VARCHAR(100) DEFAULT '', "
            SQL &= " hd_trano VARCHAR(100) DEFAULT '', "
            SQL &= " hd_trasyscd VARCHAR(20) DEFAULT '', "
            SQL &= " hd_recpsyscd VARCHAR(20) DEFAULT '', "
            SQL &= " hd_repcd VARCHAR(20) DEFAULT '', "
            SQL &= " hd_reqtype VARCHAR(1) DEFAULT '', "
            SQL &= " hd_docreqno VARCHAR(60) DEFAULT '', "
            SQL &= " hd_mdogcd VARCHAR(20) DEFAULT '', "
            SQL &= " hd_reqresno VARCHAR(20) DEFAULT '', "
            SQL &= " hd_reqnm VARCHAR(60) DEFAULT '', "
            SQL &= " hd_hsptrawrkperid VARCHAR(20) DEFAULT '', "
            SQL &= " hd_hsptrawrkpernm VARCHAR(60) DEFAULT '', "
            SQL &= " hd_billdttm VARCHAR(20) DEFAULT '', "
            SQL &= " hd_orgdocseq VARCHAR(20) NOT NULL, "
            SQL &= " hd_mdocseq VARCHAR(20) NOT NULL, "
            SQL &= " hd_isscnt INTEGER DEFAULT 0, "
            SQL &= " hd_issuseobj VARCHAR(1) DEFAULT '', "
            SQL &= " hd_issyn VARCHAR(1) DEFAULT '', "
            SQL &= " hd_deptnm VARCHAR(60) DEFAULT '', "
            SQL &= " hd_issgn VARCHAR(1) DEFAULT '', "
            SQL &= " hd_signyn VARCHAR(1) DEFAULT '', "
            SQL &= " hd_inoutfg VARCHAR(1) DEFAULT '', "
            SQL &= " hd_diaopridstrdt VARCHAR(20) DEFAULT '', "
            SQL &= " hd_diaopridenddt VARCHAR(20) DEFAULT '', "
            SQL &= " hd_mdoccd VARCHAR(20) DEFAULT '', "
            SQL &= " hd_mdocnm VARCHAR(1) DEFAULT '', "
            SQL &= " hd_datasize INTEGER DEFAULT 0, "
            SQL &= " hd_mdocdata TEXT, "
            SQL &= " hd_agrdata TEXT, "
            SQL &= " hd_ptdata TEXT, "
            SQL &= " hd_docdata TEXT, "
            SQL &= " hd_insentence TEXT, "
            SQL &= " hd_outsentence TEXT, "
            SQL &= " hd_indate VARCHAR(20) DEFAULT '', "
            SQL &= " hd_acdate VARCHAR(20) DEFAULT '', "
            SQL &= " hd_opdate VARCHAR(20) DEFAULT '', "
            SQL &= " hd_dcdate VARCHAR(20) DEFAULT '', "
            SQL &= " hd_acuser VARCHAR(20) DEFAULT '', "
            SQL &= " hd_opuser VARCHAR(20) DEFAULT '', "
            SQL &= " hd_dcuser VARCHAR(20) DEFAULT '', "
            ' MEDIUMBLOB holds up to 16,777,215 bytes per value, which bounds each of the three
            ' signature images.
            SQL &= " hd_acsign MEDIUMBLOB, "
            SQL &= " hd_opsign MEDIUMBLOB, "
            SQL &= " hd_dcsign MEDIUMBLOB, "
            SQL &= " hd_accert TEXT, "
            SQL &= " hd_opcert TEXT, "
            SQL &= " hd_dccert TEXT, "
            SQL &= " hd_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " hd_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " hd_etc3 VARCHAR(255) DEFAULT '', "
            SQL &= " hd_etc4 VARCHAR(255) DEFAULT '', "
            SQL &= " hd_etc5 VARCHAR(255) DEFAULT '', "
            ' Unlike the list table, this key clause ends with a comma, because hoIndex always
            ' follows it. The optional index clause therefore carries its own trailing comma.
            SQL &= " PRIMARY KEY ( hd_ymd, hd_auto ), "
            ' Other engines need hd_auto to lead an index of its own.
            If WSREC.DBEtc <> "4" Then SQL &= " INDEX hdautoIndex ( hd_auto ), "
            ' The composite index serves lookups that start from hd_saup, then hd_chart,
            ' hd_yuhyung and hd_chk, in that order. A filter on hd_chart alone cannot use it as a
            ' leftmost prefix.
            SQL &= " INDEX hoIndex ( hd_saup, hd_chart, hd_yuhyung, hd_chk )) "
            ' For DBEtc "4" no hdautoIndex is emitted, and the engine options follow the "))" that
            ' closes hoIndex and the column list.
            If WSREC.DBEtc = "4" Then SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub


#End Region


#Region "일반 서식 테이블"
    '일반 서식 테이블
    Private Sub IlbanDocCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String

        ' Creation only: an existing general-document table is never altered here, so column
        ' changes need a separate upgrade path like the one in BrSMSListCreate.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        SQL = ""
        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " doc_gubun VARCHAR(1) NOT NULL, "
            SQL &= " doc_num VARCHAR(10) NOT NULL, "
            ' doc_saup has no NOT NULL and no default, so it may be NULL. It is also not part of
            ' the key.
            SQL &= " doc_saup VARCHAR(2) , "
            SQL &= " doc_chart VARCHAR(8) NOT NULL, "
            SQL &= " doc_jumin VARCHAR(48) NOT NULL, "
            SQL &= " doc_name VARCHAR(50) DEFAULT '', "
            SQL &= " doc_yuhyung VARCHAR(2) DEFAULT '', "
            SQL &= " doc_jinchal VARCHAR(2) DEFAULT '', "
            SQL &= " doc_juso VARCHAR(255) DEFAULT '', "
            ' The fifty doc_col columns are generic 255-character text slots with no fixed meaning
            ' in the schema.
            SQL &= " doc_col1 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col2 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col3 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col4 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col5 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col6 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col7 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col8 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col9 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col10 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col11 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col12 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col13 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col14 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col15 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col16 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col17 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col18 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col19 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col20 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col21 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col22 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col23 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col24 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col25 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col26 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col27 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col28 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col29 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col30 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col31 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col32 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col33 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col34 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col35 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col36 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col37 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col38 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col39 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col40 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col41 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col42 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col43 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col44 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col45 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col46 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col47 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col48 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col49 VARCHAR(255) DEFAULT '', "
            SQL &= " doc_col50 VARCHAR(255) DEFAULT '', "
            ' A row is unique only across all four key columns. For example, doc_num '0001' may
            ' appear once with doc_gubun '1' and again with doc_gubun '2' for the same chart and
            ' jumin.
            SQL &= " PRIMARY KEY ( doc_gubun, doc_num, doc_chart, doc_jumin )) "
            If WSREC.DBEtc = "4" Then SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

#End Region


#Region "일반 SMS 테이블 정의"

    ''' <summary>
    ''' Unlike the other creators, this one also repairs an existing table, by widening sms_msg to
    ''' TEXT when its type differs.
    ''' </summary>
    Private Sub BrSMSListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String

        ' created records whether the schema read returned any rows. It selects between the
        ' upgrade branch and the CREATE branch.
        Dim created As Boolean = False

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        SQL = ""
        If dt.Rows.Count <> 0 Then
            created = True
        End If

        If created = True Then
            Dim exists As Boolean = False
            Dim ret As String
            ' FieldTypeExist returns a String. Option Strict Off lets the next line convert it
            ' implicitly to Boolean, which succeeds for text such as "True"/"False" or numbers and
            ' throws for other text.
            ret = FieldTypeExist(dt, "sms_msg", "TEXT")
            exists = ret
            SQL = ""
            If exists = False Then
                ' The upgrade runs only when sms_msg is not already TEXT. Once it has been
                ' applied, later runs find TEXT and issue no ALTER. Widening to TEXT keeps
                ' existing message text.
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " MODIFY sms_msg TEXT "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " sms_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL &= " sms_saup VARCHAR(2) NOT NULL, "
            SQL &= " sms_jogun VARCHAR(2) NOT NULL, "
            SQL &= " sms_jogun1 VARCHAR(8) DEFAULT '', "
            ' sms_num is a DOUBLE and NOT NULL, so every insert must supply a numeric value.
            SQL &= " sms_num DOUBLE NOT NULL, "
            SQL &= " sms_sendymd VARCHAR(14) NOT NULL, "
            SQL &= " sms_reserve VARCHAR(1) NOT NULL, "
            SQL &= " sms_chart VARCHAR(8) NOT NULL, "
            SQL &= " sms_name VARCHAR(50) NOT NULL, "
            SQL &= " sms_hptel VARCHAR(15) NOT NULL, "
            SQL &= " sms_dup INTEGER NOT NULL, "
            ' New tables already get sms_msg as TEXT, which is the type the upgrade branch checks
            ' for.
            SQL &= " sms_msg TEXT, "
            SQL &= " sms_regymd DATETIME , "
            SQL &= " sms_sender VARCHAR(20) DEFAULT '', "
            SQL &= " sms_sendtel VARCHAR(15) DEFAULT '', "
            SQL &= " sms_click VARCHAR(1) DEFAULT '', "
            SQL &= " sms_center VARCHAR(1) DEFAULT '', "
            SQL &= " sms_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " sms_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " sms_etc3 VARCHAR(255) DEFAULT '', "
            SQL &= " sms_etc4 VARCHAR(255) DEFAULT '', "
            SQL &= " sms_etc5 VARCHAR(255) DEFAULT '', "
            ' sms_auto alone is the primary key, so every message row gets a server-generated id.
            ' Sending, reservation, chart, phone and sequence values may repeat.
            SQL &= " PRIMARY KEY ( sms_auto ), "
            ' smsindex leads with sms_sendymd, so it serves queries that filter by send time first
            ' and then optionally by reservation flag, chart, phone and sms_dup.
            SQL &= " INDEX smsindex ( sms_sendymd, sms_reserve, sms_chart, sms_hptel, sms_dup )) "
            If WSREC.DBEtc = "4" Then SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

#End Region

#Region "의사 SMS 테이블 정의"

    '의사 SMS용
    Private Sub SMSYjCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        SQL = ""
        ' Creation only. An existing table keeps whatever columns it has.
        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " sms_yscode VARCHAR(8) NOT NULL, "
            SQL &= " sms_hcode VARCHAR(2) NOT NULL, "
            SQL &= " sms_mcode VARCHAR(2) NOT NULL, "
            SQL &= " sms_myung VARCHAR(20) NOT NULL, "
            SQL &= " sms_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " sms_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " sms_etc3 VARCHAR(255) DEFAULT '', "
            SQL &= " sms_etc4 VARCHAR(255) DEFAULT '', "
            SQL &= " sms_etc5 VARCHAR(255) DEFAULT '', "
            ' The key allows one sms_myung per combination of sms_yscode, sms_hcode and sms_mcode.
            ' Inserting the same triple twice fails on the primary key.
            SQL &= " PRIMARY KEY ( sms_yscode, sms_hcode, sms_mcode) )"
            If WSREC.DBEtc = "4" Then SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

#End Region

#Region "SMS 자동발송"

    Private Sub SMSAutoSendCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        SQL = ""
        ' Creation only, with a server-generated sas_auto as the sole key, so rules with identical
        ' settings may coexist.
        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " sas_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL &= " sas_saup VARCHAR(2) DEFAULT '', "
            SQL &= " sas_jogun VARCHAR(2) DEFAULT '', "
            SQL &= " sas_jogun1 VARCHAR(8) DEFAULT '', "
            SQL &= " sas_type VARCHAR(1) DEFAULT '', "
            ' sas_termday and sas_termhour default to 0, so a rule stored without them carries a
            ' zero interval.
            SQL &= " sas_termday INTEGER DEFAULT 0, "
            SQL &= " sas_termhour INTEGER DEFAULT 0, "
            SQL &= " sas_sendtime VARCHAR(8) DEFAULT '', "
            SQL &= " sas_name VARCHAR(255) DEFAULT '', "
            ' Unlike sms_msg in the SMS list table, sas_msg is VARCHAR(255), so stored rule
            ' messages are limited to 255 characters.
            SQL &= " sas_msg VARCHAR(255) DEFAULT '', "
            SQL &= " sas_sender VARCHAR(255) DEFAULT '', "
            SQL &= " sas_sendtel VARCHAR(20) DEFAULT '', "
            SQL &= " sas_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " sas_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " sas_etc3 VARCHAR(255) DEFAULT '', "
            SQL &= " sas_etc4 VARCHAR(255) DEFAULT '', "
            SQL &= " sas_etc5 VARCHAR(255) DEFAULT '', "
            SQL &= " PRIMARY KEY ( sas_auto )) "
            If WSREC.DBEtc = "4" Then SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

#End Region


#Region "처방코드 ==> 추가상병 "

    Private Sub VcodeInSkCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        SQL = ""
        ' Creation only. The table links a prescription code to disease codes.
        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " vis_vcode VARCHAR(8) NOT NULL, "
            SQL &= " vis_gubun VARCHAR(1) NOT NULL, "
            SQL &= " vis_skcode VARCHAR(6) NOT NULL, "
            SQL &= " vis_dup INTEGER NOT NULL, "
            SQL &= " vis_vmyung VARCHAR(255) DEFAULT '', "
            SQL &= " vis_skmyung VARCHAR(255) DEFAULT '', "
            SQL &= " vis_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " vis_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " vis_etc3 VARCHAR(255) DEFAULT '', "
            ' vis_dup is the only key column that distinguishes otherwise identical links. For
            ' example, vcode 'A1', gubun '1' and skcode 'B2' can be stored twice only with
            ' different vis_dup values.
            SQL &= " PRIMARY KEY ( vis_vcode, vis_gubun, vis_skcode, vis_dup )) "
            If WSREC.DBEtc = "4" Then SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

#End Region

#Region "출생아개인정보"
    Private Sub EngbornCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        SQL = ""
        ' Creation only. Apart from eborn_num, every column may be left empty through its ''
        ' default, and eborn_Physician has no default.
        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " eborn_num VARCHAR(20) NOT NULL, "
            SQL &= " eborn_chartnum VARCHAR(8) DEFAULT '', "
            SQL &= " eborn_saupkiho VARCHAR(2) DEFAULT '', "
            SQL &= " eborn_mothername VARCHAR(20) DEFAULT '', "
            SQL &= " eborn_motherborn VARCHAR(8) DEFAULT '', "
            SQL &= " eborn_motherpost VARCHAR(6) DEFAULT '', "
            SQL &= " eborn_tel VARCHAR(20) DEFAULT '', "
            SQL &= " eborn_fathername VARCHAR(20) DEFAULT '', "
            SQL &= " eborn_fatherborn VARCHAR(8) DEFAULT '', "
            SQL &= " eborn_palce VARCHAR(200) DEFAULT '', "
            SQL &= " eborn_ymd VARCHAR(8) DEFAULT '', "
            SQL &= " eborn_hm VARCHAR(4) DEFAULT '', "
            SQL &= " eborn_gender VARCHAR(2) DEFAULT '', "
            SQL &= " eborn_babyname VARCHAR(20) DEFAULT '', "
            SQL &= " eborn_weight VARCHAR(6) DEFAULT '', "
            SQL &= " eborn_balhang VARCHAR(8) DEFAULT '', "
            SQL &= " eborn_meonheo VARCHAR(10) DEFAULT '', "
            SQL &= " eborn_doctorname VARCHAR(20) DEFAULT '', "
            SQL &= " eborn_yuhyung VARCHAR(2) DEFAULT '', "
            SQL &= " eborn_user VARCHAR(10) DEFAULT '', "
            SQL &= " eborn_motherpalce VARCHAR(20) DEFAULT '', "
            SQL &= " eborn_fatherpalce VARCHAR(20) DEFAULT '', "
            SQL &= " eborn_motherjuso VARCHAR(200) DEFAULT '',"
            SQL &= " eborn_email VARCHAR(20) DEFAULT '', "
            SQL &= " eborn_Physician TEXT, "
            ' eborn_num alone identifies a birth record. The secondary index pairs it with
            ' eborn_chartnum.
            SQL &= " PRIMARY KEY ( eborn_num ), "
            SQL &= " INDEX name ( eborn_num, eborn_chartnum )) "
            If WSREC.DBEtc = "4" Then SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub
#End Region

#Region "의료기관명 리스트"
    Private Sub SiteListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        SQL = ""
        ' Creation only. The table holds one row per combination of sl_gubun and sl_code.
        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " sl_gubun VARCHAR(1) NOT NULL, "
            SQL &= " sl_code VARCHAR(10) NOT NULL, "
            SQL &= " sl_site VARCHAR(100) DEFAULT '', "
            SQL &= " sl_tel VARCHAR(20) DEFAULT '', "
            SQL &= " sl_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " sl_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " sl_etc3 VARCHAR(255) DEFAULT '', "
            ' The same sl_code can therefore appear under different sl_gubun values, each with its
            ' own site name and phone.
            SQL &= " PRIMARY KEY ( sl_gubun, sl_code )) "
            If WSREC.DBEtc = "4" Then SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub
#End Region

    '2021-05-20
    '일반질병 진단서
    Private Sub GnrojindanCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        SQL = ""
        ' If the table already exists, the only upgrade is adding gnro_enctype. The presence of
        ' that column also serves as the marker that the upgrade has been done.
        If dt.Rows.Count <> 0 Then
            ' Only the column name is checked here, not its type, unlike the type check used for
            ' sms_msg.
            Dim enctype As Boolean = FieldExist(dt, "gnro_enctype")
            SQL = ""
            If enctype = False Then
                ' Unlike the CREATE statement, this ALTER names the table without the DbName
                ' prefix, so it acts on tbName in whichever database DB_EXECUTE runs it against.
                SQL = " ALTER TABLE " & tbName & " "
                ' Both changes travel in one ALTER, so they are applied together. Existing rows
                ' receive 'Y' through the new column's default. Whether the NOT NULL change on
                ' gnro_sujumin goes through rows that hold NULL depends on the server's SQL mode.
                SQL = SQL & " ADD gnro_enctype VARCHAR(1) DEFAULT 'Y', "
                SQL = SQL & " MODIFY gnro_sujumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            ' Every column except the key has a default or is a nullable TEXT/VARCHAR, so a row
            ' can be inserted with only gnro_num.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " gnro_num VARCHAR(20) NOT NULL, "
            SQL = SQL & " gnro_chartnum VARCHAR(8) DEFAULT '', "
            SQL = SQL & " gnro_saupkiho VARCHAR(2) DEFAULT '', "
            SQL = SQL & " gnro_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " gnro_sujumin VARCHAR(48) DEFAULT '', "
            SQL = SQL & " gnro_born VARCHAR(8) DEFAULT '', "
            SQL = SQL & " gnro_neyong1 VARCHAR(50) DEFAULT '', "
            SQL = SQL & " gnro_neyong2 VARCHAR(50) DEFAULT '', "
            SQL = SQL & " gnro_kcdno1 VARCHAR(20) DEFAULT '', "
            SQL = SQL & " gnro_kcdno2 VARCHAR(20) DEFAULT '', "
            SQL = SQL & " gnro_jin1 VARCHAR(8) DEFAULT '', "
            SQL = SQL & " gnro_jin2 VARCHAR(8) DEFAULT '', "
            SQL = SQL & " gnro_ryo1 VARCHAR(8) DEFAULT '', "
            SQL = SQL & " gnro_ryo2 VARCHAR(8) DEFAULT '', "
            SQL = SQL & " gnro_jangae VARCHAR(80) DEFAULT '', "
            SQL = SQL & " gnro_jangaegb VARCHAR(20) DEFAULT '', "
            SQL = SQL & " gnro_jilhwan1 VARCHAR(50) DEFAULT '', "
            SQL = SQL & " gnro_jilhwan2 VARCHAR(50) DEFAULT '', "
            SQL = SQL & " gnro_dan1 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " gnro_dan2 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " gnro_gey VARCHAR(1) DEFAULT '', "
            SQL = SQL & " gnro_chiryogh VARCHAR(100) DEFAULT '', "
            SQL = SQL & " gnro_feelsayou VARCHAR(80) DEFAULT '', "
            SQL = SQL & " gnro_siki VARCHAR(8) DEFAULT '', "
            SQL = SQL & " gnro_balhang VARCHAR(8) DEFAULT '', "
            SQL = SQL & " gnro_meonheo VARCHAR(10) DEFAULT '', "
            SQL = SQL & " gnro_hosname3 VARCHAR(50) DEFAULT '', "
            SQL = SQL & " gnro_jinryo VARCHAR(20) DEFAULT '', "
            SQL = SQL & " gnro_doctorname VARCHAR(20) DEFAULT '', "
            SQL = SQL & " gnro_username VARCHAR(20) DEFAULT '', "
            SQL = SQL & " gnro_yuhyung VARCHAR(20) DEFAULT '', "
            SQL = SQL & " gnro_hosjuso VARCHAR(200) DEFAULT '', "
            SQL = SQL & " gnro_hosphone VARCHAR(20) DEFAULT '', "
            SQL = SQL & " gnro_chironeyoung TEXT, "
            SQL = SQL & " gnro_juso VARCHAR(100) DEFAULT '', "
            SQL = SQL & " gnro_tel VARCHAR(15) DEFAULT '', "
            SQL = SQL & " gnro_plan VARCHAR(80) DEFAULT '', "
            ' gnro_form defaults to '1', so rows inserted without a form value fall under that
            ' form.
            SQL = SQL & " gnro_form VARCHAR(1)  DEFAULT '1', "
            SQL = SQL & " gnro_sdisease1 VARCHAR(255), "
            SQL = SQL & " gnro_sdisease2 VARCHAR(255), "
            SQL = SQL & " gnro_valuation1 TEXT, "
            SQL = SQL & " gnro_valuation2 TEXT, "
            SQL = SQL & " gnro_vcheck1 VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " gnro_vcheck2 VARCHAR(1) DEFAULT '0', "
            SQL = SQL & " gnro_symptoms TEXT, "
            SQL = SQL & " gnro_particulars TEXT, "
            SQL = SQL & " gnro_meonheo2 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " gnro_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " gnro_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " gnro_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " gnro_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " gnro_etc5 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " gnro_bar1 VARCHAR(10) DEFAULT'' ,"
            SQL = SQL & " gnro_bar2 VARCHAR(10) DEFAULT '' ,"
            SQL = SQL & " gnro_jinr1 VARCHAR(10) DEFAULT '' ,"
            SQL = SQL & " gnro_jinr2 VARCHAR(10) DEFAULT '' ,"
            SQL = SQL & " gnro_symptoms2 VARCHAR(255) DEFAULT '', "
            SQL = SQL & " gnro_ChiroNeyoung2 VARCHAR(100) DEFAULT '', "
            SQL = SQL & " gnro_Particulars2 TEXT , "
            SQL = SQL & " gnro_Gey2 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " gnro_ChiryoGH2 VARCHAR(100) DEFAULT '', "
            ' New tables get gnro_enctype at creation, so the next run finds the column and skips
            ' the ALTER branch.
            SQL = SQL & " gnro_enctype VARCHAR(1) DEFAULT 'Y', "
            ' gnro_num is the only key, so each diagnosis document number is stored once. The
            ' secondary index pairs it with gnro_chartnum.
            SQL = SQL & " PRIMARY KEY ( gnro_num ), "
            SQL = SQL & " INDEX name ( gnro_num, gnro_chartnum )) "
            ' Same engine switch as the other creators, appended after the closing parenthesis of
            ' the column list.
            If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SQL, DbName)

        End If
    End Sub
#End Region

#End Region

End Class
