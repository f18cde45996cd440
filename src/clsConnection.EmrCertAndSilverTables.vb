' Creates, and in some cases upgrades, MySQL tables: the n1103 and n1301–n1303 tables, a
' per-computer settings table, an EMR certificate table, several silver patient evaluation tables
' and a pharmacy chart table. Each private Sub takes an open connection, a database name and a
' table name, and reads the table's schema with TableSchema_SetDataTable. An empty result is taken
' to mean the table is absent, so a CREATE TABLE statement is built by string concatenation and
' run through DB_EXECUTE. EMRCertCreate, SilverPatientInfoCreate, SilverPatientTestCreate and
' PhamChartCreate also inspect an existing schema and issue ALTER statements to bring older
' layouts up to date. The shared WSREC.DBEtc setting decides whether Aria engine options are
' appended to each CREATE.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class clsConnection

#Region "n1103tableCreate"
    ''' <summary>
    ''' Creates the n1103 table only when the schema lookup finds no columns; an existing table is
    ''' left untouched even if its layout differs from the one below.
    ''' </summary>
    Private Sub N1103Create(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        ' Zero schema rows is the only signal used for "table missing"; any returned columns skip
        ' the whole block.
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            ' The name is qualified as DbName.tbName, so the table goes into DbName whatever the
            ' connection's current database is. IF NOT EXISTS turns the CREATE into a no-op if the
            ' table already exists despite the empty lookup.
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql &= " n1103_tnumber VARCHAR(12) NOT NULL, " '수납할행위분류번호
            strSql &= " n1103_tsnumber VARCHAR(12) NOT NULL, " '의료행위번호
            strSql &= " n1103_tgubun VARCHAR(1) NOT NULL, " '00:기본, 02:식대, 01: 산정특례
            strSql &= " n1103_lineno VARCHAR(3) NOT NULL, "
            strSql &= " n1103_jgubun VARCHAR(3) NOT NULL, " '철회구분	코드헬프문의
            ' The four-column composite key lets one tnumber/tsnumber pair appear several times,
            ' once for each distinct tgubun and lineno combination, e.g. lineno '001' and '002'
            ' under the same numbers.
            strSql &= " PRIMARY KEY ( n1103_tnumber, n1103_tsnumber, n1103_tgubun, n1103_lineno )) "

            ' Table options must follow the closing parenthesis of the column list, so they are
            ' appended after the PRIMARY KEY clause. For any DBEtc value other than "4" the
            ' server's default engine and row format apply.
            If WSREC.DBEtc = "4" Then
                strSql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub
#End Region

#Region "n1301tableCreate"
    ''' <summary>
    ''' Same check-then-create flow as N1103Create, for the n1301 table; nothing is altered when the
    ''' table already has columns.
    ''' </summary>
    Private Sub N1301Create(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql &= " n1301_version VARCHAR(3) NOT NULL, " '//호환식별번호
            strSql &= " n1301_jabokiho VARCHAR(2) NOT NULL, " '//자보기관기호
            strSql &= " n1301_jchasu VARCHAR(8) NOT NULL, " '//자보청구차수
            strSql &= " n1301_tdate VARCHAR(8) NOT NULL, " '//거래일자
            strSql &= " n1301_seosik VARCHAR(4) NOT NULL, " '//처리식별자
            strSql &= " n1301_acnumber VARCHAR(7) NOT NULL, " '//자보접수증번호
            strSql &= " n1301_cilyun VARCHAR(3) NOT NULL, " '////Claim실행번호
            strSql &= " n1301_yoyangkiho VARCHAR(8) NOT NULL, " '//요양기관기호
            strSql &= " n1301_yoyangname VARCHAR(50) NOT NULL, " '//요양기관명
            strSql &= " n1301_schasu VARCHAR(8) NOT NULL, " '//수정청구차수
            strSql &= " n1301_chungguno VARCHAR(12) NOT NULL, " '//청구의료행위분류번호
            strSql &= " n1301_bogubun VARCHAR(1) NOT NULL, " '//보험구분코드
            strSql &= " n1301_tname VARCHAR(35) NOT NULL, " '//성명
            ' n1301_chamgo is the only column allowed to hold NULL; every other column is declared
            ' NOT NULL without a default.
            strSql &= " n1301_chamgo TEXT, " '//참고사항
            ' The key order (jabokiho, seosik, jchasu, tdate, acnumber, cilyun) differs from the
            ' column order and decides which leading-column lookups the key index can serve. n1302
            ' and n1303 begin their keys with the same six columns.
            strSql &= " PRIMARY KEY ( n1301_jabokiho, n1301_seosik, n1301_jchasu, n1301_tdate, n1301_acnumber, n1301_cilyun )) "
            If WSREC.DBEtc = "4" Then
                strSql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub
#End Region

#Region "n1302tableCreate"
    ''' <summary>
    ''' Same check-then-create flow for the n1302 table, which carries amounts and document details
    ''' under each document number.
    ''' </summary>
    Private Sub N1302Create(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql &= " n1302_jabokiho VARCHAR(2) NOT NULL, " '//자보기관기호
            strSql &= " n1302_jchasu VARCHAR(8) NOT NULL, " '//자보청구차수
            strSql &= " n1302_tdate VARCHAR(8) NOT NULL, " '//거래일자
            strSql &= " n1302_seosik VARCHAR(4) NOT NULL, " '//처리식별자
            strSql &= " n1302_acnumber VARCHAR(7) NOT NULL, " '//자보접수증번호
            strSql &= " n1302_cilyun VARCHAR(3) NOT NULL, " '//Claim실행번호
            strSql &= " n1302_jsnumber VARCHAR(10) NOT NULL, " '//자보서류번호
            strSql &= " n1302_docnumber VARCHAR(60) NOT NULL, " '//담당자문서번호
            strSql &= " n1302_docedate VARCHAR(8) NOT NULL, " '//문서발행일자
            strSql &= " n1302_buseo VARCHAR(35) NOT NULL, " '//문서발행부서명
            strSql &= " n1302_damdang VARCHAR(35) NOT NULL, " '//담당자명
            strSql &= " n1302_tel VARCHAR(20) NOT NULL, " '//전화번호
            strSql &= " n1302_jchongkumak DOUBLE NOT NULL, " '//진료비총금액
            strSql &= " n1302_jbonkumak DOUBLE NOT NULL, " '//본인부담총금액
            strSql &= " n1302_jchakumak DOUBLE NOT NULL, " '//진료비천차감액
            strSql &= " n1302_reason TEXT, " '//사유내용
            strSql &= " n1302_bigo TEXT, " '//비고
            ' The key is the n1301 six-column key plus n1302_jsnumber, so several rows may share
            ' those six values as long as their jsnumber differs.
            strSql &= " PRIMARY KEY ( n1302_jabokiho, n1302_seosik, n1302_jchasu, n1302_tdate, n1302_acnumber, n1302_cilyun, n1302_jsnumber )) "
            If WSREC.DBEtc = "4" Then
                strSql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub
#End Region

#Region "n1303tableCreate"
    ''' <summary>
    ''' Same check-then-create flow for the n1303 table; it repeats the amount columns and adds two
    ''' more amounts plus insurer fields.
    ''' </summary>
    Private Sub N1303Create(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql &= " n1303_jabokiho VARCHAR(2) NOT NULL, " '//자보기관기호
            strSql &= " n1303_jchasu VARCHAR(8) NOT NULL, " '//자보청구차수
            strSql &= " n1303_tdate VARCHAR(8) NOT NULL, " '//거래일자
            strSql &= " n1303_seosik VARCHAR(4) NOT NULL, " '//처리식별자
            strSql &= " n1303_acnumber VARCHAR(7) NOT NULL, " '//자보접수증번호
            strSql &= " n1303_cilyun VARCHAR(3) NOT NULL, " '//Claim실행번호
            strSql &= " n1303_jsnumber VARCHAR(10) NOT NULL, " '//자보서류번호
            strSql &= " n1303_milyun VARCHAR(5) NOT NULL, " '//청구명세서순번
            strSql &= " n1303_acceptno VARCHAR(30) NOT NULL, " '//보험자체결계약번호
            strSql &= " n1303_suname VARCHAR(20) NOT NULL, " '//보험자명
            strSql &= " n1303_jchongkumak DOUBLE NOT NULL, " '//진료비총금액
            strSql &= " n1303_jbonkumak DOUBLE NOT NULL, " '//본인부담총금액
            strSql &= " n1303_jchakumak DOUBLE NOT NULL, " '//진료비차감액
            strSql &= " n1303_jkumak1 DOUBLE NOT NULL, " '//진료비급액1
            strSql &= " n1303_jkumak2 DOUBLE NOT NULL, " '//진료비급액2
            strSql &= " n1303_reason TEXT, " '//사유내용
            ' The key extends the n1302 key with n1303_milyun, allowing several rows per document
            ' number, one for each milyun value such as '00001' and '00002'.
            strSql &= " PRIMARY KEY ( n1303_jabokiho, n1303_seosik, n1303_jchasu, n1303_tdate, n1303_acnumber, n1303_cilyun, n1303_jsnumber, n1303_milyun )) "
            If WSREC.DBEtc = "4" Then
                strSql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Creates the settings table when absent. Settings are stored as attribute/value rows, so one
    ''' value is unique per computer, program, name, index, sheet and attribute.
    ''' </summary>
    Private Sub progSetCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql &= " ps_computer VARCHAR(50) NOT NULL, "
            strSql &= " ps_program VARCHAR(50) NOT NULL, "
            strSql &= " ps_name VARCHAR(50) NOT NULL, "
            strSql &= " ps_index VARCHAR(5) NOT NULL, "
            strSql &= " ps_sheet INTEGER NOT NULL, "
            strSql &= " ps_attribute VARCHAR(50) NOT NULL, "
            strSql &= " ps_value TEXT, "
            ' ps_value is the only column outside the key and the only nullable one. Writing the
            ' same six key values twice collides on the primary key.
            strSql &= " PRIMARY KEY ( ps_computer, ps_program, ps_name, ps_index, ps_sheet, ps_attribute )) "
            If WSREC.DBEtc = "4" Then
                strSql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the EMR certificate table with its full layout, or upgrades an existing one step by
    ''' step. Each upgrade step runs only when its marker column or index is missing.
    ''' </summary>
    Private Sub EMRCertCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        ' The schema is read once and reused by every check below; it is not refreshed after each
        ' ALTER. All checks therefore reflect the layout on entry, and on an oldest-layout table
        ' every step runs in sequence during one call.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            ' Missing ec_code triggers the first upgrade step, which adds ec_code, ec_check and
            ' the four ec_dc columns and widens ec_index.
            If FieldExist(dt, "ec_code") = False Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                strSql &= " ADD ec_code VARCHAR(20) NOT NULL AFTER ec_index, "
                strSql &= " ADD ec_check VARCHAR(1) NOT NULL DEFAULT '0' AFTER ec_chart, "
                ' These four ADDs all anchor on ec_encryption. MySQL applies them left to right,
                ' each landing directly after ec_encryption, so listing them in reverse yields
                ' ec_encryption, ec_dc, ec_dcuser, ec_dcdate, ec_dccert, the order used in the
                ' CREATE branch.
                strSql &= " ADD ec_dccert TEXT AFTER ec_encryption, "
                strSql &= " ADD ec_dcdate VARCHAR(20) NOT NULL AFTER ec_encryption, "
                strSql &= " ADD ec_dcuser VARCHAR(20) NOT NULL AFTER ec_encryption, "
                strSql &= " ADD ec_dc VARCHAR(1) NOT NULL DEFAULT '0' AFTER ec_encryption, "
                ' ec_index is resized to VARCHAR(10) in the same statement, matching its
                ' definition in the CREATE branch.
                strSql &= " MODIFY ec_index VARCHAR(10) NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)

                ' Rebuilds emrsignindex so that ec_code is included. DROP INDEX fails if
                ' emrsignindex does not exist, so this step assumes the old index is present.
                strSql = " ALTER TABLE " & DbName & "." & tbName & ""
                strSql &= " DROP INDEX emrsignindex, "
                strSql &= " ADD INDEX emrsignindex ( ec_saup, ec_index, ec_code, ec_ymd, ec_chart, ec_eauto, ec_user, ec_computer ) "
                DB_EXECUTE(myCon, strSql, DbName)
            End If

            ' The four ADDs anchor on ec_eauto and are listed in reverse, giving ec_eauto,
            ' ec_suname, ec_sex, ec_age, ec_bscode, as in the CREATE branch.
            If FieldExist(dt, "ec_suname") = False Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                strSql &= " ADD ec_bscode VARCHAR(20) NOT NULL AFTER ec_eauto, "
                strSql &= " ADD ec_age VARCHAR(3) NOT NULL AFTER ec_eauto, "
                strSql &= " ADD ec_sex VARCHAR(1) NOT NULL AFTER ec_eauto, "
                strSql &= " ADD ec_suname VARCHAR(50) NOT NULL AFTER ec_eauto "
                DB_EXECUTE(myCon, strSql, DbName)
            End If

            ' ec_jinchal is placed right after ec_chart. If the first step just added ec_check
            ' after ec_chart, the result is ec_chart, ec_jinchal, ec_check, the CREATE order.
            If FieldExist(dt, "ec_jinchal") = False Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                strSql &= " ADD ec_jinchal VARCHAR(20) NOT NULL AFTER ec_chart "
                DB_EXECUTE(myCon, strSql, DbName)
            End If


            ' Besides adding ec_weibgu, this step renames ec_usernmae to ec_username. The ec_type
            ' step below anchors on ec_username, so it depends on this rename having happened,
            ' which the top-to-bottom order guarantees within one call.
            If FieldExist(dt, "ec_weibgu") = False Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                strSql &= " ADD ec_weibgu VARCHAR(1) NOT NULL AFTER ec_saup, "
                strSql &= " CHANGE ec_usernmae ec_username VARCHAR(50) NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)

                ' Rebuilds emrsignindex a second time to add ec_weibgu and ec_jinchal; ec_jinchal
                ' already exists here because its step runs earlier in this Sub.
                strSql = " ALTER TABLE " & DbName & "." & tbName & ""
                strSql &= " DROP INDEX emrsignindex, "
                strSql &= " ADD INDEX emrsignindex ( ec_saup, ec_weibgu, ec_index, ec_code, ec_ymd, ec_chart, ec_jinchal, ec_eauto, ec_user, ec_computer ) "
                DB_EXECUTE(myCon, strSql, DbName)
            End If

            ' Reverse listing again: after ec_encryption the result is ec_ecuser, ec_ecdate,
            ' ec_eccert, followed by the ec_dc columns added earlier, matching the CREATE order.
            If FieldExist(dt, "ec_ecuser") = False Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                strSql &= " ADD ec_eccert TEXT AFTER ec_encryption, "
                strSql &= " ADD ec_ecdate VARCHAR(20) NOT NULL AFTER ec_encryption, "
                strSql &= " ADD ec_ecuser VARCHAR(20) NOT NULL AFTER ec_encryption, "
                ' The MODIFY clauses restate ec_dcdate and ec_dcuser as VARCHAR(20) NOT NULL.
                ' MODIFY without FIRST or AFTER keeps each column where it is.
                strSql &= " MODIFY ec_dcdate VARCHAR(20) NOT NULL, "
                strSql &= " MODIFY ec_dcuser VARCHAR(20) NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If

            ' Replaces emrsignindex with emrcertindex, which leads with ec_index and ec_code and
            ' adds ec_dc. This is the index the CREATE branch defines, so new and upgraded tables
            ' end with the same index. Like the earlier rebuilds, it needs emrsignindex to exist.
            If IndexExist(dt, "emrcertindex") = False Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & ""
                strSql &= " DROP INDEX emrsignindex, "
                strSql &= " ADD INDEX emrcertindex ( ec_index, ec_code, ec_chart, ec_ymd, ec_saup, ec_weibgu, ec_jinchal, ec_eauto, ec_dc ) "
                DB_EXECUTE(myCon, strSql, DbName)
            End If

            ' ADD with NOT NULL DEFAULT fills rows that already exist, so they get ec_type '01'
            ' and ec_status '1'. ec_decryption is placed after ec_cert, as in the CREATE branch.
            If FieldExist(dt, "ec_type") = False Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                strSql &= " ADD ec_type VARCHAR(2) NOT NULL DEFAULT '01' AFTER ec_username, "
                strSql &= " ADD ec_status VARCHAR(1) NOT NULL DEFAULT '1' AFTER ec_type, "
                strSql &= " ADD ec_decryption MEDIUMBLOB AFTER ec_cert "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
        Else
            ' Fresh table with the final layout. Its column order and emrcertindex match what the
            ' upgrade steps above produce on an existing table.
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql &= " ec_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            strSql &= " ec_date VARCHAR(20) NOT NULL, "
            strSql &= " ec_saup VARCHAR(2) NOT NULL, "
            strSql &= " ec_weibgu VARCHAR(1) NOT NULL, "
            strSql &= " ec_index VARCHAR(10) NOT NULL, "  '//서식코드(제증명코드)
            strSql &= " ec_code VARCHAR(20) NOT NULL, "  '//서식코드(제증명코드)
            strSql &= " ec_ymd VARCHAR(8) NOT NULL, "
            strSql &= " ec_chart VARCHAR(8) NOT NULL, "
            strSql &= " ec_jinchal VARCHAR(8) NOT NULL, "
            strSql &= " ec_check VARCHAR(1) NOT NULL DEFAULT '0', "
            strSql &= " ec_eauto DOUBLE NOT NULL, " '자동배서번호
            strSql &= " ec_suname VARCHAR(50) NOT NULL, "
            strSql &= " ec_sex VARCHAR(1) NOT NULL, "
            strSql &= " ec_age VARCHAR(3) NOT NULL, "
            strSql &= " ec_bscode VARCHAR(20) NOT NULL, "
            strSql &= " ec_program VARCHAR(30) NOT NULL, "
            strSql &= " ec_user VARCHAR(20) NOT NULL, "
            strSql &= " ec_computer VARCHAR(50) NOT NULL, "
            strSql &= " ec_username VARCHAR(50) NOT NULL, "
            strSql &= " ec_type VARCHAR(2) NOT NULL DEFAULT '01', "
            strSql &= " ec_status VARCHAR(1) NOT NULL DEFAULT '1', "
            strSql &= " ec_cert TEXT, " '사인된문자열(암호화 전)
            strSql &= " ec_decryption MEDIUMBLOB, " '원본이미지(압축 전)
            strSql &= " ec_encryption TEXT, " '원본이미지
            strSql &= " ec_ecuser VARCHAR(20) NOT NULL, "
            strSql &= " ec_ecdate VARCHAR(20) NOT NULL, "
            strSql &= " ec_eccert TEXT, "
            strSql &= " ec_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            strSql &= " ec_dcuser VARCHAR(20) NOT NULL, "
            strSql &= " ec_dcdate VARCHAR(20) NOT NULL, "
            strSql &= " ec_dccert TEXT, "
            strSql &= " ec_etc1 VARCHAR(255) NOT NULL, "
            strSql &= " ec_etc2 VARCHAR(255) NOT NULL, "
            strSql &= " ec_etc3 VARCHAR(255) NOT NULL, "
            strSql &= " ec_etc4 VARCHAR(255) NOT NULL, "
            strSql &= " ec_etc5 VARCHAR(255) NOT NULL, "
            ' Rows are identified only by the auto-increment ec_auto. emrcertindex is non-unique,
            ' so repeated combinations of the indexed columns are allowed.
            strSql &= " PRIMARY KEY ( ec_auto ), "
            strSql &= " INDEX emrcertindex ( ec_index, ec_code, ec_chart, ec_ymd, ec_saup, ec_weibgu, ec_jinchal, ec_eauto, ec_dc )) "
            If WSREC.DBEtc = "4" Then
                strSql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' COMMENT is another table option, so it follows the optional engine options in the
            ' same space-separated option list.
            strSql &= " COMMENT = 'EMR공인인증저장테이블(emrcertyyyy)' "
            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the silver patient index table when absent. Each row is keyed by chart number and
    ''' the admission, care and discharge dates.
    ''' </summary>
    Private Sub SilverPatientIndexCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql &= " chartno VARCHAR(8) NOT NULL, "  ''  Char      8          '등록번호
            strSql &= " indat VARCHAR(8) NOT NULL, "  ''  Char      8          '입원일자
            strSql &= " yodat VARCHAR(8) NOT NULL, "  ''  Char      8          '요양일자
            strSql &= " endat VARCHAR(8) NOT NULL, "  ''  Char      8          '퇴원일자
            strSql &= " drgcls VARCHAR(20) DEFAULT '', "  ''  Char      20         ''  웃기능 분류
            strSql &= " drginfo TEXT , "  ''  Char      ****       ''  웃기능분류대상
            strSql &= " subdrgcls VARCHAR(20) DEFAULT '', "  ''  Char      20         ''  아래기능 분류
            strSql &= " subdrginfo TEXT , "  ''  Char      ****       ''  아래기능분류대상
            ' adl is an INTEGER with a quoted default '0', which MySQL converts to the number 0.
            ' The columns after it are CHAR(1) values defaulting to '0'.
            strSql &= " adl INTEGER(4) DEFAULT '0', "  ''  Char      1          '일상생활능력평가
            ' Each measure is stored as a one-character numerator/denominator pair, e.g.
            ' adl_dw_num with adl_dw_den. Nothing here computes the ratio.
            strSql &= " adl_dw_num CHAR(1) DEFAULT '0', "  ''  Char      1          '낙상위험1_분자
            strSql &= " adl_dw_den CHAR(1) DEFAULT '0', "  ''  Char      1          '낙상위험1_분모
            strSql &= " adl_dw_ext_num CHAR(1) DEFAULT '0', "  ''  Char      1          '낙상위험2_분자
            strSql &= " adl_dw_ext_den CHAR(1) DEFAULT '0', "  ''  Char      1          '낙상위험2_분모
            strSql &= " adl_up_num CHAR(1) DEFAULT '0', "  ''  Char      1          '일상생활능력향상도_분자
            strSql &= " adl_up_den CHAR(1) DEFAULT '0', "  ''  Char      1          '일상생활능력향상도_분모
            strSql &= " mmse_num CHAR(1) DEFAULT '0', "  ''  Char      1          '인지기능POINT_분자
            strSql &= " mmse_den CHAR(1) DEFAULT '0', "  ''  Char      1          '인지기능POINT_분모
            strSql &= " yosil_num CHAR(1) DEFAULT '0', "  ''  Char      1          '욕창발생률_분자
            strSql &= " yosil_den CHAR(1) DEFAULT '0', "  ''  Char      1          '욕창발생률_분모
            strSql &= " dn_high_num CHAR(1) DEFAULT '0', "  ''  Char      1          '감염률(기도감염)_분자
            strSql &= " dn_high_den CHAR(1) DEFAULT '0', "  ''  Char      1          '감염률(기도감염)_분모
            strSql &= " dn_low_num CHAR(1) DEFAULT '0', "  ''  Char      1          '감염률(요로감염)_분자
            strSql &= " dn_low_den CHAR(1) DEFAULT '0', "  ''  Char      1          '감염률(요로감염)_분모
            strSql &= " yc_high_num CHAR(1) DEFAULT '0', "  ''  Char      1          '약물사용(고위험약물_분자
            strSql &= " yc_high_den CHAR(1) DEFAULT '0', "  ''  Char      1          '약물사용(고위험약물_분모
            strSql &= " nyc_low_num CHAR(1) DEFAULT '0', "  ''  Char      1          '약물사용(향정신성약_분자
            strSql &= " nyc_low_den CHAR(1) DEFAULT '0', "  ''  Char      1          '약물사용(향정신성약_분모
            strSql &= " nyc_high_num CHAR(1) DEFAULT '0', "  ''  Char      1          '약물사용(수면진정제_분자
            strSql &= " nyc_high_den CHAR(1) DEFAULT '0', "  ''  Char      1          '약물사용(수면진정제_분모
            strSql &= " hba1c_num CHAR(1) DEFAULT '0', "  ''  Char      1          '당뇨병환자당화혈색소_분자
            strSql &= " hba1c_den CHAR(1) DEFAULT '0', "  ''  Char      1          '당뇨병환자당화혈색소_분모
            strSql &= " bw_num CHAR(1) DEFAULT '0', "  ''  Char      1          '비만도_분자
            strSql &= " bw_den CHAR(1) DEFAULT '0', "  ''  Char      1          '비만도_분모
            strSql &= " out_dw_num CHAR(1) DEFAULT '0', "  ''  Char      1          '낙상위험도(외래)1_분자
            strSql &= " out_dw_den CHAR(1) DEFAULT '0', "  ''  Char      1          '낙상위험도(외래)1_분모
            strSql &= " out_dw_ext_num CHAR(1) DEFAULT '0', "  ''  Char      1          '낙상위험도(외래)2_분자
            strSql &= " out_dw_ext_den CHAR(1) DEFAULT '0', "  ''  Char      1          '낙상위험도(외래)2_분모
            strSql &= " okyc_num CHAR(1) DEFAULT '0', "  ''  Char      1          '항복약물_분자
            strSql &= " okyc_den CHAR(1) DEFAULT '0', "  ''  Char      1          '항복약물_분모

            ' These date columns are VARCHAR(8) defaulting to an empty string rather than NULL, so
            ' "no date" reads as ''.
            strSql &= " date_hba1c VARCHAR(8) DEFAULT '', "  ''  Char      8         '당화혈색소검사일
            strSql &= " date_mmse VARCHAR(8) DEFAULT '', "  ''  Char      8         '인지기능검사시행일
            strSql &= " lastupdat VARCHAR(8) DEFAULT '', "  ''  Char      8         '실질최종변경일
            strSql &= " jsdstdat VARCHAR(8) DEFAULT '', "  ''  Char      8          '질평가시작(역추적날짜)
            strSql &= " jsdfndat VARCHAR(8) DEFAULT '', "  ''  Char      8          '질평가종료(역추적날짜)
            strSql &= " nurseid VARCHAR(20) DEFAULT '', "  ''  Char      20         ''  평가자
            ' The three flags here default to an empty string, whereas the same flags in the test
            ' table default to 'F'.
            strSql &= " nurflg CHAR(1) DEFAULT '', "  ''  Char      1          '확인FLAG
            strSql &= " simflg CHAR(1) DEFAULT '', "  ''  Char      1          '심사평가원FLAG
            strSql &= " chgflg CHAR(1) DEFAULT '', "  ''  Char      1          '변경내역유무FLAG(심사제출확정)
            ' All four date columns are part of the key, so the same chart and admission may have
            ' several rows with different care or discharge dates.
            strSql &= " PRIMARY KEY ( chartno, indat, yodat, endat )) "
            If WSREC.DBEtc = "4" Then
                strSql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the silver patient info table, or on an existing table makes sure jumin has type
    ''' TEXT. The type is checked against the exact name "TEXT".
    ''' </summary>
    Private Sub SilverPatientInfoCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            If FieldTypeExist(dt, "jumin", "TEXT") = False Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' MODIFY with no NOT NULL leaves jumin nullable, matching its CREATE definition.
                strSql &= " MODIFY jumin TEXT "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
        Else
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql &= " silverid VARCHAR(8) NOT NULL, "
            strSql &= " chartno VARCHAR(8) NOT NULL, "
            strSql &= " indat VARCHAR(8) NOT NULL, "
            strSql &= " patname VARCHAR(30) DEFAULT '', "
            strSql &= " jumin TEXT, "
            strSql &= " insucls CHAR(2) DEFAULT '', "
            strSql &= " insusub CHAR(3) DEFAULT '', "
            strSql &= " diagcd CHAR(3) DEFAULT '', "
            strSql &= " doct VARCHAR(20) DEFAULT '', "
            strSql &= " ward VARCHAR(20) DEFAULT '', "
            strSql &= " room VARCHAR(20) DEFAULT '', "
            strSql &= " outdat VARCHAR(8) DEFAULT '', "
            strSql &= " outkind CHAR(2) DEFAULT '', "
            ' The key combines silverid, chartno and indat, so one chart number may appear under
            ' several admissions or silverid values.
            strSql &= " PRIMARY KEY ( silverid, chartno, indat )) "
            If WSREC.DBEtc = "4" Then
                strSql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the silver patient test table, or on an existing table widens item6 to VARCHAR(50)
    ''' and reshapes its stored values.
    ''' </summary>
    Private Sub SilverPatientTestCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            ' The type is compared against "VARCHAR(50)", so the widening and the UPDATE below run
            ' only when item6 does not already have that type.
            If FieldTypeExist(dt, "item6", "VARCHAR(50)") = False Then
                strSql = " ALTER TABLE " & DbName & "." & tbName & ""
                strSql &= " MODIFY item6 VARCHAR(50) DEFAULT '' "
                DB_EXECUTE(myCon, strSql, DbName)
                ' A '0' is inserted at position 49, shifting the old 49th character to position
                ' 50. E.g. 48 characters followed by "Y" becomes the same 48 characters, then "0",
                ' then "Y". A value shorter than 48 characters, such as "ABC", gets "0" appended
                ' ("ABC0") because mid returns ''. With no WHERE clause, every row is rewritten.
                strSql = " UPDATE " & DbName & "." & tbName & " SET item6 = concat(left(item6,48) ,'0',mid(item6,49,1)) "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
        Else
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql &= " chartno VARCHAR(8) NOT NULL, "
            strSql &= " indat VARCHAR(8) NOT NULL, "
            strSql &= " yodat VARCHAR(8) NOT NULL, "
            strSql &= " endat VARCHAR(8) NOT NULL, "
            strSql &= " item1a VARCHAR(8) DEFAULT '', " 'Var      8          '생년월일
            strSql &= " item1b VARCHAR(12) DEFAULT '', " 'Var      12         '주민등록번호
            strSql &= " item1c VARCHAR(46) DEFAULT '', " 'Var      46         '이름
            strSql &= " item2 CHAR(2) DEFAULT '', " 'Char      2          '분류
            strSql &= " item3 VARCHAR(29) DEFAULT '', " 'Var      29         '의료보험증번호
            strSql &= " item4 VARCHAR(14) DEFAULT '', " 'Var      14         '의료보험관리번호
            strSql &= " item5 VARCHAR(10) DEFAULT '', " 'Var      10         '청구번호
            strSql &= " item6 VARCHAR(50) DEFAULT '', " 'Var      50         '구분
            strSql &= " item7 VARCHAR(11) DEFAULT '', " 'Var      11         '과목
            strSql &= " item8 VARCHAR(19) DEFAULT '', " 'Var      19         '분류기호
            strSql &= " item9 VARCHAR(44) DEFAULT '', " 'Var      44         '주상병(삭제예정)
            strSql &= " item10 CHAR(1) DEFAULT '', " 'Char      1          '주간보호장기요양인정점수
            strSql &= " item11 VARCHAR(13) DEFAULT '', " 'Var      13         '외출외박
            strSql &= " nurseid VARCHAR(20) DEFAULT '', " 'Var      20         '평가자
            ' nurflg, simflg, chgflg and delflg default to 'F'.
            strSql &= " nurflg CHAR(1) DEFAULT 'F', " '  Char      1          '확인FLAG
            strSql &= " simflg CHAR(1) DEFAULT 'F', " '  Char      1          '심사평가원FLAG
            strSql &= " chgflg CHAR(1) DEFAULT 'F', " '  Char      1          '변경내역유무FLAG(심사제출확정)
            strSql &= " fcode CHAR(5) DEFAULT '', " '  Char      5          '합산대상코드
            strSql &= " delflg CHAR(1) DEFAULT 'F', " '  Char      1          '삭제시전송대상
            ' The key has three columns although endat is also NOT NULL, so two rows that differ
            ' only in endat collide.
            strSql &= " PRIMARY KEY ( chartno, indat,  yodat )) "
            If WSREC.DBEtc = "4" Then
                strSql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub


    ''' <summary>
    ''' Creates the special-info table when absent. Nothing is altered when it already exists.
    ''' </summary>
    Private Sub SilverSpecialInfoCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strSql &= " chartno VARCHAR(8) NOT NULL, "  ''  Char      8          '등록번호
            strSql &= " indat VARCHAR(8) NOT NULL, "  ''  Char      8          '입원일자
            strSql &= " spitem CHAR(1) DEFAULT '', "  ''  Char      1          '특이사항
            strSql &= " frdat VARCHAR(8) NOT NULL, "  ''  Char      8          '시작일자
            strSql &= " todat VARCHAR(8) DEFAULT '', "  ''  Char      8          '종료일자
            ' Several entries per chart and admission are told apart by frdat, which is NOT NULL,
            ' while todat defaults to ''.
            strSql &= " PRIMARY KEY ( chartno, indat, frdat )) "
            If WSREC.DBEtc = "4" Then
                strSql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the pharmacy chart table, or upgrades an existing one by adding pc_enctype when that
    ''' column is missing.
    ''' </summary>
    Private Sub PhamChartCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then
            ' Missing pc_enctype triggers one statement that adds the column with default 'Y', so
            ' existing rows receive 'Y'. The same statement sets pc_jumin to VARCHAR(48) NOT NULL.
            If FieldExist(dt, "pc_enctype") = False Then
                strSql = " ALTER TABLE " & tbName & " "
                strSql &= " ADD pc_enctype VARCHAR(1) DEFAULT 'Y', "
                strSql &= " MODIFY pc_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, strSql, DbName)
            End If
        Else
            strSql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' pc_auto is the row identity. pc_phamauto and pc_gdauto are plain BIGINT columns that
            ' hold numbers from other tables and are not generated here.
            strSql &= " pc_auto BIGINT NOT NULL AUTO_INCREMENT,  " '//자동번호
            strSql &= " pc_phamauto BIGINT(20) NOT NULL, " '//약제부자동번호
            strSql &= " pc_gdauto BIGINT(20) NOT NULL, " '//원무테이블 자동번호
            strSql &= " pc_saup VARCHAR(2) DEFAULT '', "  ''  Char      2          '사업장구분
            strSql &= " pc_symd VARCHAR(8) NOT NULL, "
            strSql &= " pc_eymd VARCHAR(8) NOT NULL, "
            strSql &= " pc_weibgu VARCHAR(1) NOT NULL, "
            strSql &= " pc_chart VARCHAR(8) NOT NULL, "
            strSql &= " pc_suname VARCHAR(50) DEFAULT '', "
            strSql &= " pc_yuhyung VARCHAR(2) NOT NULL, "
            strSql &= " pc_jinchal VARCHAR(2) DEFAULT '', "
            strSql &= " pc_bscode VARCHAR(9) DEFAULT '', "
            strSql &= " pc_jumin VARCHAR(48) DEFAULT ' ', "
            strSql &= " pc_sex VARCHAR(2) DEFAULT ' ', "
            strSql &= " pc_nai VARCHAR(10) DEFAULT ' ', "
            strSql &= " pc_post VARCHAR(6) DEFAULT ' ', "
            strSql &= " pc_juso VARCHAR(255) DEFAULT ' ', "
            strSql &= " pc_skcode VARCHAR(6) DEFAULT ' ', "
            strSql &= " pc_skmyung VARCHAR(255) DEFAULT ' ', "
            strSql &= " pc_jinmyung VARCHAR(100) DEFAULT ' ', "
            strSql &= " pc_kwamok VARCHAR(2) DEFAULT ' ', "
            strSql &= " pc_kwamyung VARCHAR(100) DEFAULT ' ', "
            strSql &= " pc_yscode VARCHAR(8) DEFAULT '', "
            strSql &= " pc_ysmyung VARCHAR(255) DEFAULT '', "
            strSql &= " pc_hyang VARCHAR(1) DEFAULT '0', "
            strSql &= " pc_dc CHAR(1) DEFAULT '0', "
            strSql &= " pc_dcymd VARCHAR(8) DEFAULT '', "
            strSql &= " pc_somo DOUBLE DEFAULT 0, "
            strSql &= " pc_printgubun CHAR(2) DEFAULT '', "
            strSql &= " pc_gubun CHAR(2) DEFAULT '', "
            strSql &= " pc_enctype VARCHAR(1) DEFAULT 'Y', "
            strSql &= " PRIMARY KEY ( pc_auto ), "
            ' phamchartIndex is non-unique and starts with pc_saup, pc_weibgu and pc_chart, so
            ' lookups by site, division and chart can use it. Rows are distinguished only by
            ' pc_auto.
            strSql &= " INDEX phamchartIndex ( pc_saup, pc_weibgu, pc_chart, pc_yuhyung, pc_jinchal, pc_dc )) "
            If WSREC.DBEtc = "4" Then
                strSql &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub
End Class
