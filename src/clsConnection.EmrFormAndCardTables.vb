' Creates the MySQL tables for form definitions (mrf_, mrfi_, mrfia_), per-chart form, scan,
' order, content and image records, two tables built around PLACER_ORDER_NUMBER, and card payment
' records. Every routine follows the same path: read the table's schema with
' TableSchema_SetDataTable, treat zero schema rows as a missing table, build a CREATE TABLE IF NOT
' EXISTS statement by string concatenation, and run it through DB_EXECUTE. The only outside state
' they share is WSREC.DBEtc, which decides whether MariaDB Aria table options are appended. No
' routine calls another, so they can run in any order. Only MrFormCreate and CardCreate act on an
' existing table, using FieldExist on marker columns to decide whether ALTER TABLE adds columns
' older tables lack.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Builds the form-definition table keyed by mrf_code, or upgrades an existing one. A fresh
    ''' table already contains every column, so the ALTER branch only does work on tables created
    ''' before mrf_efgubun and its three neighbours were part of the definition.
    ''' </summary>
    Sub MrFormCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim dt As DataTable
        Dim SqlStr As String = ""

        ' These schema rows drive both branches: zero rows means the table is treated as absent,
        ' and otherwise the same rows are handed to FieldExist to test for a marker column.
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            ' DbName and tbName are spliced in unquoted, so they must be plain identifiers; every
            ' fragment begins with a space so adjacent pieces never merge into one token. IF NOT
            ' EXISTS keeps the statement from failing if the table exists even though the schema
            ' read returned no rows.
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' mrf_code is both the primary key and the only NOT NULL column, so each form code can
            ' be stored once.
            SqlStr += " mrf_code VARCHAR(10) NOT NULL, "
            SqlStr += " mrf_name VARCHAR(100) DEFAULT '', "
            SqlStr += " mrf_formname VARCHAR(100) DEFAULT '', "
            SqlStr += " mrf_lclass VARCHAR(60) DEFAULT '', "
            SqlStr += " mrf_mclass VARCHAR(60) DEFAULT '', "
            SqlStr += " mrf_sclass VARCHAR(60) DEFAULT '', "
            SqlStr += " mrf_kind VARCHAR(60) DEFAULT '', "
            SqlStr += " mrf_part VARCHAR(60) DEFAULT '', "
            ' The settings below are one-character text columns defaulting to '0', so their values
            ' are text rather than numbers or booleans.
            SqlStr += " mrf_esign VARCHAR(1) DEFAULT '0', "
            SqlStr += " mrf_essentiality VARCHAR(1) DEFAULT '0', "
            SqlStr += " mrf_deficiency VARCHAR(1) DEFAULT '0', "
            SqlStr += " mrf_fidelity VARCHAR(1) DEFAULT '0', "
            SqlStr += " mrf_alluse VARCHAR(1) DEFAULT '0', "
            SqlStr += " mrf_notinquire VARCHAR(1) DEFAULT '0', "
            SqlStr += " mrf_input VARCHAR(1) DEFAULT '0', "
            SqlStr += " mrf_inscribeauth VARCHAR(30) DEFAULT '', "
            SqlStr += " mrf_inquireauth VARCHAR(30) DEFAULT '', "
            ' Start and end dates are 8-character text, not DATE columns, so sorting or comparing
            ' them in SQL is done as text.
            SqlStr += " mrf_symd VARCHAR(8) DEFAULT '', "
            SqlStr += " mrf_eymd VARCHAR(8) DEFAULT '', "
            ' Binary and long-text columns carry no DEFAULT, so rows inserted without them hold
            ' NULL.
            SqlStr += " mrf_image MEDIUMBLOB, "
            SqlStr += " mrf_file MEDIUMBLOB, "
            SqlStr += " mrf_html TEXT, "
            SqlStr += " mrf_xml TEXT, "
            SqlStr += " mrf_form TEXT, "
            SqlStr += " mrf_username VARCHAR(20) DEFAULT '', "

            SqlStr += " mrf_orientation VARCHAR(20) DEFAULT '', "
            SqlStr += " mrf_header VARCHAR(255) DEFAULT '', "
            SqlStr += " mrf_footer VARCHAR(255) DEFAULT '', "
            SqlStr += " mrf_margin_bottom DOUBLE DEFAULT 0, "
            SqlStr += " mrf_margin_left DOUBLE DEFAULT 0, "
            SqlStr += " mrf_margin_right DOUBLE DEFAULT 0, "
            SqlStr += " mrf_margin_top DOUBLE DEFAULT 0, "
            SqlStr += " mrf_zoom INTEGER DEFAULT 0, "
            SqlStr += " mrf_tofit VARCHAR(100) DEFAULT '', "

            ' These four columns match the ones the ALTER branch adds, with the same types and the
            ' same order after mrf_tofit, so upgraded and fresh tables end with the same column
            ' layout.
            SqlStr += " mrf_efgubun VARCHAR(1) DEFAULT '', "
            SqlStr += " mrf_onedayoverlab VARCHAR(1) DEFAULT '', "

            SqlStr += " mrf_yuhyogubun VARCHAR(1) DEFAULT '', "
            SqlStr += " mrf_yuhyovalue INT(5) DEFAULT 0, "

            SqlStr += " mrf_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrf_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrf_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrf_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrf_etc5 VARCHAR(255) DEFAULT '', "

            ' The closing parenthesis ends the column list here, so any table options must be
            ' appended after it.
            SqlStr += " PRIMARY KEY ( mrf_code ))  "

            ' When WSREC.DBEtc is "4" the Aria storage engine, a MariaDB engine, is requested with
            ' page row format and TRANSACTIONAL=0; for any other value the server's default engine
            ' is used.
            If WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SqlStr, DbName)
        Else
            ' Only mrf_efgubun is tested, so the four columns are treated as one unit: a table
            ' that already has mrf_efgubun is left untouched. The AFTER clauses require mrf_tofit
            ' to exist already.
            If FieldExist(dt, "mrf_efgubun") = False Then
                SqlStr = " ALTER TABLE " & tbName & " "
                SqlStr += " ADD mrf_efgubun VARCHAR(1) DEFAULT '' AFTER mrf_tofit, "
                SqlStr += " ADD mrf_onedayoverlab VARCHAR(1) DEFAULT '' AFTER mrf_efgubun, "
                SqlStr += " ADD mrf_yuhyogubun VARCHAR(1) DEFAULT '' AFTER mrf_onedayoverlab, "
                ' Existing rows receive the declared defaults: '' for the three text columns and 0
                ' for mrf_yuhyovalue.
                SqlStr += " ADD mrf_yuhyovalue INT(5) DEFAULT 0  AFTER mrf_yuhyogubun "

                DB_EXECUTE(myCon, SqlStr, DbName)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the per-form item table and leaves an existing one unchanged. The composite key
    ''' (mrfi_code, mrfi_sequence) allows many items under one form code, for example code 'A1' with
    ''' sequences 1, 2 and 3, but rejects a second row with the same code and sequence; mrfi_code
    ''' has the same VARCHAR(10) width as mrf_code.
    ''' </summary>
    Sub MrFormsItemCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim dt As DataTable
        Dim SqlStr As String = ""

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " mrfi_code VARCHAR(10) NOT NULL, "
            SqlStr += " mrfi_sequence INTEGER NOT NULL, "
            SqlStr += " mrfi_name VARCHAR(100) DEFAULT '', "
            SqlStr += " mrfi_mricode VARCHAR(10) DEFAULT '', "
            SqlStr += " mrfi_mriname VARCHAR(100) DEFAULT '', "
            SqlStr += " mrfi_lclass VARCHAR(60) DEFAULT '', "
            SqlStr += " mrfi_mclass VARCHAR(60) DEFAULT '', "
            SqlStr += " mrfi_sclass VARCHAR(60) DEFAULT '', "
            SqlStr += " mrfi_mritype VARCHAR(100) DEFAULT '', "
            SqlStr += " mrfi_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrfi_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrfi_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrfi_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrfi_etc5 VARCHAR(255) DEFAULT '', "

            SqlStr += " PRIMARY KEY ( mrfi_code, mrfi_sequence ))  "

            If WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the item-attribute table and leaves an existing one unchanged. With the four-part
    ''' key, one item code can appear under several form sequences, each with its own numbering in
    ''' mrfia_mriaseq, and only a repeat of all four values collides.
    ''' </summary>
    Sub MrFormsItemsAttrCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim dt As DataTable
        Dim SqlStr As String = ""

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " mrfia_code VARCHAR(10) NOT NULL, "
            SqlStr += " mrfia_sequence INTEGER NOT NULL, "
            SqlStr += " mrfia_mricode VARCHAR(10) NOT NULL, "
            SqlStr += " mrfia_mriaseq INTEGER NOT NULL, "
            SqlStr += " mrfia_name VARCHAR(100) DEFAULT '', "
            SqlStr += " mrfia_mriname VARCHAR(100) DEFAULT '', "
            SqlStr += " mrfia_mracode VARCHAR(10) DEFAULT '', "
            SqlStr += " mrfia_mraname VARCHAR(100) DEFAULT '', "
            ' Position and size are single-precision FLOAT, so stored layout values are
            ' approximate and may not round-trip exact decimal values.
            SqlStr += " mrfia_left FLOAT DEFAULT 0, "
            SqlStr += " mrfia_top FLOAT DEFAULT 0, "
            SqlStr += " mrfia_height FLOAT DEFAULT 0, "
            SqlStr += " mrfia_width FLOAT DEFAULT 0, "
            SqlStr += " mrfia_fontname VARCHAR(30) DEFAULT '', "
            SqlStr += " mrfia_fontsize INTEGER DEFAULT 0, "
            SqlStr += " mrfia_fontbold VARCHAR(1) DEFAULT '0', "
            SqlStr += " mrfia_controlname VARCHAR(60) DEFAULT '', "
            SqlStr += " mrfia_controlindex INTEGER DEFAULT 0, "
            SqlStr += " mrfia_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrfia_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrfia_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrfia_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrfia_etc5 VARCHAR(255) DEFAULT '', "

            SqlStr += " PRIMARY KEY ( mrfia_code, mrfia_sequence, mrfia_mricode, mrfia_mriaseq))  "

            If WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub


    ''' <summary>
    ''' Creates the per-chart form record table. ecf_auto is the only unique key, so the same chart,
    ''' date and form code can be stored more than once; mcfindex lists ecf_saup through ecf_mrfcode
    ''' in this order, so a lookup must fix its leftmost columns, such as saup, weibgu and chart, to
    ''' use it.
    ''' </summary>
    Sub EMRChartFormsCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim dt As DataTable
        Dim SqlStr As String = ""

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " ecf_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SqlStr += " ecf_saup VARCHAR(2) NOT NULL, "
            SqlStr += " ecf_weibgu VARCHAR(1) NOT NULL, "
            SqlStr += " ecf_chart VARCHAR(8) NOT NULL, "
            SqlStr += " ecf_yuhyung VARCHAR(2) NOT NULL, "
            SqlStr += " ecf_jinchal VARCHAR(2) NOT NULL, "
            SqlStr += " ecf_ymd VARCHAR(8) NOT NULL, "
            SqlStr += " ecf_mrfcode VARCHAR(10) NOT NULL, "
            SqlStr += " ecf_mrfname VARCHAR(100) DEFAULT '', "
            SqlStr += " ecf_mrflclass VARCHAR(60) DEFAULT '', "
            SqlStr += " ecf_mrfmclass VARCHAR(60) DEFAULT '', "
            SqlStr += " ecf_mrfsclass VARCHAR(60) DEFAULT '', "

            SqlStr += " ecf_suname VARCHAR(50) DEFAULT '', "
            SqlStr += " ecf_sex VARCHAR(1) DEFAULT '', "
            SqlStr += " ecf_nai VARCHAR(3) DEFAULT '', "
            SqlStr += " ecf_ibymd VARCHAR(10) DEFAULT '', "
            SqlStr += " ecf_bscode VARCHAR(9) DEFAULT '', "

            SqlStr += " ecf_username VARCHAR(20) DEFAULT '', "
            SqlStr += " ecf_insertdate VARCHAR(14) DEFAULT '', "
            ' Signature columns are plain BLOB, limited to 65,535 bytes, unlike the MEDIUMBLOB
            ' image columns elsewhere in this file.
            SqlStr += " ecf_usersign BlOB, "
            SqlStr += " ecf_updateuser VARCHAR(20) DEFAULT '', "
            SqlStr += " ecf_updatedate VARCHAR(14) DEFAULT '', "
            SqlStr += " ecf_updatesign BlOB, "

            SqlStr += " ecf_esign VARCHAR(100) DEFAULT '', "
            SqlStr += " ecf_esignkey VARCHAR(255) DEFAULT '', "
            SqlStr += " ecf_esignpath VARCHAR(255) DEFAULT '', "
            SqlStr += " ecf_signdate VARCHAR(14) DEFAULT '', "

            SqlStr += " ecf_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr += " ecf_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr += " ecf_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr += " ecf_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr += " ecf_etc5 VARCHAR(255) DEFAULT '', "

            SqlStr += " PRIMARY KEY ( ecf_auto ), "
            SqlStr += " INDEX mcfindex ( ecf_saup, ecf_weibgu, ecf_chart, ecf_yuhyung, ecf_jinchal, ecf_ymd, ecf_mrfcode )) "

            If WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the scan record table. Its index ends with ecs_dup, so several scans sharing chart,
    ''' date and form code are told apart only by that value; as elsewhere, ecs_auto is the only
    ''' unique column.
    ''' </summary>
    Sub EMRChartScanCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim dt As DataTable
        Dim SqlStr As String = ""

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " ecs_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SqlStr += " ecs_saup VARCHAR(2) NOT NULL, "
            SqlStr += " ecs_weibgu VARCHAR(1) NOT NULL, "
            SqlStr += " ecs_chart VARCHAR(8) NOT NULL, "
            SqlStr += " ecs_ymd VARCHAR(8) NOT NULL, "
            SqlStr += " ecs_mrfcode VARCHAR(10) NOT NULL, "
            SqlStr += " ecs_dup INTEGER NOT NULL, "
            SqlStr += " ecs_mrfname VARCHAR(100) DEFAULT '', "
            SqlStr += " ecs_savedate VARCHAR(14) DEFAULT '', "

            SqlStr += " ecs_esign VARCHAR(100) DEFAULT '', "
            SqlStr += " ecs_esignkey VARCHAR(255) DEFAULT '', "
            SqlStr += " ecs_esignpath VARCHAR(255) DEFAULT '', "
            SqlStr += " ecs_signdate VARCHAR(14) DEFAULT '', "

            SqlStr += " ecs_username VARCHAR(20) DEFAULT '', "
            SqlStr += " ecs_usersign BlOB, "

            SqlStr += " ecs_imagepath VARCHAR(255) DEFAULT '', "
            SqlStr += " ecs_image MEDIUMBLOB, "
            SqlStr += " ecs_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr += " ecs_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr += " ecs_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr += " ecs_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr += " ecs_etc5 VARCHAR(255) DEFAULT '', "

            SqlStr += " PRIMARY KEY ( ecs_auto ), "
            SqlStr += " INDEX mcfindex ( ecs_saup, ecs_weibgu, ecs_chart, ecs_ymd, ecs_mrfcode, ecs_dup )) "

            If WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the eo_ table. progindex begins with eo_gubun, so a query must filter on eo_gubun to
    ''' use the index at all, and eo_dup as the last key part separates rows that share every other
    ''' indexed value.
    ''' </summary>
    Sub EMROrderCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim dt As DataTable
        Dim SqlStr As String = ""

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " eo_auto BIGINT NOT NULL AUTO_INCREMENT, "
            ' eo_gubun is fixed-width CHAR(2), so a one-character value is stored space-padded and
            ' returned with the trailing space removed.
            SqlStr += " eo_gubun CHAR(2) NOT NULL, "
            SqlStr += " eo_saup VARCHAR(2) NOT NULL, "
            SqlStr += " eo_weibgu VARCHAR(1) NOT NULL, "
            SqlStr += " eo_chart VARCHAR(8) NOT NULL, "
            SqlStr += " eo_yuhyung VARCHAR(2) NOT NULL, "
            SqlStr += " eo_jinchal VARCHAR(2) NOT NULL, "
            SqlStr += " eo_ymd VARCHAR(8) NOT NULL, "
            SqlStr += " eo_dup INTEGER NOT NULL, "
            SqlStr += " eo_time VARCHAR(6) DEFAULT '', "
            SqlStr += " eo_progress TEXT, "
            SqlStr += " eo_rtf TEXT, "
            SqlStr += " eo_image MEDIUMBLOB, "
            SqlStr += " eo_username VARCHAR(20) DEFAULT '', "
            SqlStr += " eo_insertdate VARCHAR(14) DEFAULT '', "
            SqlStr += " eo_updatedate VARCHAR(14) DEFAULT '', "
            SqlStr += " eo_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr += " eo_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr += " eo_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr += " eo_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr += " eo_etc5 VARCHAR(255) DEFAULT '', "
            SqlStr += " PRIMARY KEY ( eo_auto ), "
            SqlStr += " INDEX progindex ( eo_gubun, eo_saup, eo_weibgu, eo_chart, eo_yuhyung, eo_jinchal, eo_ymd, eo_dup )) "

            If WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the form content table. It has no auto-increment column: the key (emrf_ecfauto,
    ''' emrf_dup) must come from the caller, and emrf_ecfauto has the same BIGINT type as ecf_auto
    ''' in the chart-forms table. Secondary indexes serve lookups by (saup, chart, ymd) and by (ymd,
    ''' emrf_etc1).
    ''' </summary>
    Sub EMRFormTableCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim dt As DataTable
        Dim SqlStr As String = ""

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

            SqlStr += " emrf_ecfauto BIGINT NOT NULL, "
            SqlStr += " emrf_dup INTEGER NOT NULL, "

            SqlStr += " emrf_saup VARCHAR(2) NOT NULL, "
            SqlStr += " emrf_chart VARCHAR(8) NOT NULL, "
            SqlStr += " emrf_ymd VARCHAR(8) NOT NULL, "
            SqlStr += " emrf_status VARCHAR(1) DEFAULT '0', "

            SqlStr += " emrf_image MEDIUMBLOB, "
            SqlStr += " emrf_file MEDIUMBLOB, "
            SqlStr += " emrf_html TEXT, "
            SqlStr += " emrf_xml TEXT, "

            SqlStr += " emrf_username VARCHAR(20) DEFAULT '', "
            SqlStr += " emrf_sign MEDIUMBLOB, "

            SqlStr += " emrf_insertdate VARCHAR(14) DEFAULT '', "
            SqlStr += " emrf_updatedate VARCHAR(14) DEFAULT '', "
            SqlStr += " emrf_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr += " emrf_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr += " emrf_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr += " emrf_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr += " emrf_etc5 VARCHAR(255) DEFAULT '', "
            SqlStr += " PRIMARY KEY ( emrf_ecfauto, emrf_dup ), "
            SqlStr += " INDEX progindex ( emrf_saup, emrf_chart, emrf_ymd ), "
            ' MAX_ROWS is a table option, so it sits after the closing parenthesis; the Aria
            ' options below follow it separated only by a space, which MySQL table options allow.
            SqlStr += " INDEX emrfindex ( emrf_ymd, emrf_etc1 )) MAX_ROWS=999999999 "

            If WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the image table. It has no saup column, so rows are located through the (ei_chart,
    ''' ei_ymd, ei_dup) index alone, and ei_auto remains the only unique key.
    ''' </summary>
    Sub EMRImageCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim dt As DataTable
        Dim SqlStr As String = ""

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " ei_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SqlStr += " ei_chart VARCHAR(8) NOT NULL, "
            SqlStr += " ei_ymd VARCHAR(8) NOT NULL, "
            SqlStr += " ei_dup INTEGER NOT NULL, "
            SqlStr += " ei_image MEDIUMBLOB, "
            SqlStr += " ei_username VARCHAR(20) DEFAULT '', "
            SqlStr += " ei_insertdate VARCHAR(14) DEFAULT '', "
            SqlStr += " ei_updateuser VARCHAR(20) DEFAULT '', "
            SqlStr += " ei_updatedate VARCHAR(14) DEFAULT '', "
            SqlStr += " ei_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr += " ei_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr += " ei_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr += " ei_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr += " ei_etc5 VARCHAR(255) DEFAULT '', "
            SqlStr += " PRIMARY KEY ( ei_auto ), "
            SqlStr += " INDEX mcfindex ( ei_chart, ei_ymd, ei_dup )) "

            If WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates a flat table with no PRIMARY KEY or index; PLACER_ORDER_NUMBER is only NOT NULL, so
    ''' the same number can be inserted more than once.
    ''' </summary>
    Sub T_HL_EXAMCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim dt As DataTable
        Dim SqlStr As String = ""

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " PLACER_ORDER_NUMBER VARCHAR(75) NOT NULL, "
            SqlStr += " SEND_APP VARCHAR(50) DEFAULT '', "
            SqlStr += " SEND_FAC VARCHAR(50) DEFAULT '', "
            SqlStr += " PATIENT_ID VARCHAR(50) DEFAULT '', "
            SqlStr += " PATIENT_NAME VARCHAR(50) DEFAULT '', "
            SqlStr += " BIRTHDAY VARCHAR(8) DEFAULT '', "
            SqlStr += " SEX VARCHAR(1) DEFAULT '', "
            SqlStr += " PATIENT_CLASS VARCHAR(1) DEFAULT '', "
            SqlStr += " DOCTOR_ID VARCHAR(50) DEFAULT '', "
            SqlStr += " DOCTOR_name VARCHAR(50) DEFAULT '', "
            SqlStr += " ORDER_STAT VARCHAR(2) DEFAULT '', "
            SqlStr += " ORDER_TIME VARCHAR(14) DEFAULT '', "
            SqlStr += " ORDER_CODE VARCHAR(50) DEFAULT '', "
            SqlStr += " ORDER_KOR_DESC VARCHAR(100) DEFAULT '', "
            SqlStr += " ORDER_ENG_DESC VARCHAR(100) DEFAULT '', "
            SqlStr += " MODALITY VARCHAR(10) DEFAULT '', "

            ' REC_DATE is a true DATETIME, unlike the text date columns of the other tables, and
            ' has no default, so it is NULL unless supplied.
            SqlStr += " REC_DATE DATETIME, "
            ' With no key clause, this fragment itself closes the column list.
            SqlStr += " REC_STAT VARCHAR(1) DEFAULT '' ) "

            If WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates a companion table sharing PLACER_ORDER_NUMBER, REC_DATE and REC_STAT with the one
    ''' above plus a TEXT body, likewise with no key or index.
    ''' </summary>
    Sub T_HL_REPORTCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim dt As DataTable
        Dim SqlStr As String = ""

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " PLACER_ORDER_NUMBER VARCHAR(75) NOT NULL, "
            SqlStr += " REPORT_STRING TEXT, "

            SqlStr += " REC_DATE DATETIME, "
            SqlStr += " REC_STAT VARCHAR(1) DEFAULT '' ) "

            If WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates or upgrades the card payment table; being Private, it can only be called from within
    ''' clsConnection. Its existing-table branch may run two separate ALTER statements, each decided
    ''' from the schema read before either ran.
    ''' </summary>
    Private Sub CardCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim dt As DataTable
        Dim SqlStr As String = ""

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " ca_ymd VARCHAR(8) NOT NULL, "
            SqlStr += " ca_number DOUBLE NOT NULL, "

            SqlStr += " ca_cancel VARCHAR(1) NOT NULL, "
            SqlStr += " ca_sunapgu VARCHAR(1) NOT NULL, "

            SqlStr += " ca_saup VARCHAR(2), "
            SqlStr += " ca_weibgu VARCHAR(2), "
            SqlStr += " ca_chart VARCHAR(8) NOT NULL, "
            SqlStr += " ca_yuhyung VARCHAR(2), "
            SqlStr += " ca_jinchal VARCHAR(2), "
            SqlStr += " ca_suname VARCHAR(50), "

            SqlStr += " ca_amount DOUBLE, "
            SqlStr += " ca_authdate VARCHAR(14), "

            SqlStr += " ca_authnum VARCHAR(15) NOT NULL, "

            SqlStr += " ca_vat DOUBLE, "
            SqlStr += " ca_svckumak DOUBLE, "
            ' Card number and expiry widths of 96 and 48 match what the ca_enctype upgrade sets,
            ' so fresh and upgraded tables agree on them.
            SqlStr += " ca_cardno VARCHAR(96), "
            SqlStr += " ca_endterm VARCHAR(48), "
            SqlStr += " ca_halbu VARCHAR(2), "

            SqlStr += " ca_membernum VARCHAR(20), "
            SqlStr += " ca_ddcflag VARCHAR(1), "
            SqlStr += " ca_ddcnumber VARCHAR(10), "
            SqlStr += " ca_resmsg VARCHAR(200), "
            SqlStr += " ca_cardnm VARCHAR(40), "
            SqlStr += " ca_balgub VARCHAR(2), "

            SqlStr += " ca_balgubmyung VARCHAR(8), "
            SqlStr += " ca_meaib VARCHAR(2), "
            SqlStr += " ca_meaibmyung VARCHAR(8), "
            SqlStr += " ca_notice VARCHAR(20), "
            SqlStr += " ca_ocbrescode VARCHAR(4), "
            SqlStr += " ca_boradmsg VARCHAR(120), "

            SqlStr += " ca_prevauthnum VARCHAR(15), "
            SqlStr += " ca_prevokymd VARCHAR(14), "

            SqlStr += " ca_username VARCHAR(20), "

            SqlStr += " ca_etc1 VARCHAR(20), "
            SqlStr += " ca_etc2 VARCHAR(20), "
            SqlStr += " ca_etc3 VARCHAR(20), "
            SqlStr += " ca_etc4 VARCHAR(20), "
            SqlStr += " ca_etc5 VARCHAR(20), "

            ' This group, through ca_sugi, is the set the ca_accttype upgrade adds; a fresh table
            ' receives them directly.
            SqlStr += " ca_accttype VARCHAR(1) DEFAULT '', "
            SqlStr += " ca_smcode VARCHAR(2) DEFAULT '', "
            SqlStr += " ca_custid VARCHAR(2) DEFAULT '', "
            SqlStr += " ca_draft VARCHAR(1) DEFAULT '', "
            SqlStr += " ca_tax VARCHAR(10) DEFAULT '', "
            SqlStr += " ca_servfee VARCHAR(10) DEFAULT '', "
            SqlStr += " ca_track21 VARCHAR(39) DEFAULT '', "
            SqlStr += " ca_track22 VARCHAR(39) DEFAULT '', "
            SqlStr += " ca_cardinfo VARCHAR(24) DEFAULT '', "
            SqlStr += " ca_msg1 VARCHAR(50) DEFAULT '', "
            SqlStr += " ca_customname VARCHAR(20) DEFAULT '', "
            SqlStr += " ca_msg2 VARCHAR(50) DEFAULT '', "

            SqlStr += " ca_trackdata VARCHAR(96) DEFAULT '' , "
            SqlStr += " ca_gift VARCHAR(40) DEFAULT '',   "
            SqlStr += " ca_junmun VARCHAR(3) DEFAULT '', "
            SqlStr += " ca_sugi VARCHAR(1) DEFAULT '', "

            ' ALTER ... ADD without AFTER appends at the end, so on both paths ca_enctype ends up
            ' as the last column.
            SqlStr += " ca_enctype VARCHAR(1) DEFAULT 'Y', "

            ' Because ca_cancel and ca_sunapgu are key parts, rows with the same ca_ymd,
            ' ca_number, ca_sunapgu and ca_authnum but ca_cancel '0' and '1' do not collide.
            ' ca_authnum is NOT NULL since key columns cannot be null.
            SqlStr += " PRIMARY KEY ( ca_ymd , ca_number, ca_cancel, ca_sunapgu, ca_authnum ), "
            ' SnIndex starts with ca_saup, ca_weibgu and ca_chart, so searches by chart must also
            ' fix the two leading columns to use it.
            SqlStr += " INDEX SnIndex (ca_saup, ca_weibgu, ca_chart, ca_yuhyung, ca_jinchal, ca_number, ca_authnum ))  "

            If WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SqlStr, DbName)

        Else
            ' Step one of the upgrade, keyed on ca_accttype. It also widens ca_resmsg to
            ' VARCHAR(255) with an '' default, while a freshly created table keeps VARCHAR(200)
            ' with no default; the ADD list has no AFTER clauses, so the new columns are appended
            ' at the end.
            If FieldExist(dt, "ca_accttype") = False Then
                SqlStr = " ALTER TABLE " & DbName & "." & tbName & " "

                SqlStr += " MODIFY ca_resmsg VARCHAR(255) DEFAULT '',  "

                SqlStr += " ADD ca_accttype VARCHAR(1) DEFAULT '', "
                SqlStr += " ADD ca_smcode VARCHAR(2) DEFAULT '', "
                SqlStr += " ADD ca_custid VARCHAR(2) DEFAULT '', "
                SqlStr += " ADD ca_draft VARCHAR(1) DEFAULT '', "
                SqlStr += " ADD ca_tax VARCHAR(10) DEFAULT '', "
                SqlStr += " ADD ca_servfee VARCHAR(10) DEFAULT '', "
                SqlStr += " ADD ca_track21 VARCHAR(39) DEFAULT '', "
                SqlStr += " ADD ca_track22 VARCHAR(39) DEFAULT '', "
                SqlStr += " ADD ca_cardinfo VARCHAR(24) DEFAULT '', "
                SqlStr += " ADD ca_msg1 VARCHAR(50) DEFAULT '', "
                SqlStr += " ADD ca_customname VARCHAR(20) DEFAULT '', "
                SqlStr += " ADD ca_msg2 VARCHAR(50) DEFAULT '', "

                ' ca_trackdata is added here as VARCHAR(40) and widened to 96 by the ca_enctype
                ' step, so this block must run first; a table missing both marker columns gets
                ' both ALTERs in order and ends at 96, the fresh-table width.
                SqlStr += " ADD ca_trackdata VARCHAR(40) DEFAULT '', "
                SqlStr += " ADD ca_gift VARCHAR(40) DEFAULT '',  "
                SqlStr += " ADD ca_junmun VARCHAR(3) DEFAULT '', "
                SqlStr += " ADD ca_sugi VARCHAR(1) DEFAULT '' "

                DB_EXECUTE(myCon, SqlStr, DbName)
            End If

            ' Step two is judged from the same dt read before step one, which still holds because
            ' step one never adds ca_enctype. Existing rows get 'Y' in the new column, and the
            ' MODIFY lines give the card columns '' defaults and their fresh-table widths.
            If FieldExist(dt, "ca_enctype") = False Then
                SqlStr = " ALTER TABLE " & tbName & " "
                SqlStr += " ADD ca_enctype VARCHAR(1) DEFAULT 'Y', "

                SqlStr += " MODIFY ca_cardno VARCHAR(96) DEFAULT '', "
                SqlStr += " MODIFY ca_endterm VARCHAR(48) DEFAULT '', "
                SqlStr += " MODIFY ca_trackdata VARCHAR(96) DEFAULT '' "

                DB_EXECUTE(myCon, SqlStr, DbName)
                Exit Sub
            End If

        End If
    End Sub

End Class
