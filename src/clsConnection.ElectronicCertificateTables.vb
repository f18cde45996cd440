' Creates the MySQL/MariaDB tables for linked forms, e-prescription version tracking, per-PC
' download and send records, a Korean-to-English word list, NEDIS interface data and the
' electronic certificate data set (issued certificates and their cell values, attribute and choice
' definitions, form templates and their attribute layouts, form codes, user rights and an issue
' log). Every method takes an open connection, a database name and a table name, joins them into
' one CREATE TABLE IF NOT EXISTS statement and runs it through DB_EXECUTE on that same connection.
' When WSREC.DBEtc is "4", Aria engine options are appended after the column list. The first three
' methods consult the schema DataTable from TableSchema_SetDataTable before creating, and
' upListCreate also drops and rebuilds its table when the ul_version column is missing. The other
' methods rely on IF NOT EXISTS alone, so an existing table under that name is left unchanged even
' if its columns differ from the ones listed here.
Imports MySql.Data.MySqlClient
Imports MySql.Data

Partial Public Class clsConnection


#Region "연동 폼 정보"
    ''' <summary>
    ''' Creates the linked-form table only when the schema DataTable from TableSchema_SetDataTable
    ''' has no rows; any rows skip the whole block, so an existing table is never altered. Rows are
    ''' keyed by (form_gubun, form_code, form_dup), so one form code can hold several versions: code
    ''' '1' with form_dup 1 and form_dup 2 is two rows, while a second form_dup 1 for the same gubun
    ''' and code fails on the key.
    ''' </summary>
    Private Sub IlbanFormCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            ' DbName and tbName go into the SQL text unquoted, so both must be valid identifiers
            ' exactly as passed.
            strSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
            strSql += " form_gubun CHAR(3) NOT NULL , "                                     '연동폼 구분
            strSql += " form_code VARCHAR(10) NOT NULL , "                                  '연동폼 코드 1:전자처방 2:의뢰서처방
            strSql += " form_myung VARCHAR(50) DEFAULT '',"                                 '연동폼 명
            strSql += " form_dup TINYINT NOT NULL,"                                         '버전
            strSql += " form_symd VARCHAR(8) DEFAULT '',"                                   '시작일자
            strSql += " form_eymd VARCHAR(8) DEFAULT '',"                                   '종료일자
            strSql += " form_form MEDIUMBLOB DEFAULT '',"                                   '폼이미지
            strSql += " form_xml TEXT ,"
            strSql += " form_inuser VARCHAR(50) DEFAULT '',"
            strSql += " form_indate VARCHAR(15) DEFAULT '',"
            strSql += " form_upuser VARCHAR(50) DEFAULT '',"
            strSql += " form_update VARCHAR(15) DEFAULT '',"
            strSql += " form_etc1 VARCHAR(255) DEFAULT '',"
            strSql += " form_etc2 VARCHAR(255) DEFAULT '',"
            strSql += " form_etc3 VARCHAR(255) DEFAULT '',"
            strSql += " form_etc4 VARCHAR(255) DEFAULT '',"
            strSql += " form_etc5 VARCHAR(255) DEFAULT '',"
            strSql += " PRIMARY KEY ( form_gubun, form_code, form_dup )) "
            ' Table options must follow the closing parenthesis of the column list, which the
            ' PRIMARY KEY line supplies. Here they select MariaDB's Aria engine with page row
            ' format and Transactional=0 in place of the server's default engine.
            If WSREC.DBEtc = "4" Then         '자료실
                strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub
#End Region


#Region "전자처방 버전정보"
    ''' <summary>
    ''' Uses the same schema-row check as IlbanFormCreate before creating. The key is vl_version
    ''' alone, so each version string appears once, with vl_program as its paired value. Both
    ''' columns are NOT NULL with no default, so every insert must supply both.
    ''' </summary>
    Private Sub verListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            strSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
            strSql += " vl_version VARCHAR(9) NOT NULL , "            '버전정보
            strSql += " vl_program VARCHAR(9) NOT NULL , "            '버전정보
            strSql += " PRIMARY KEY ( vl_version )) "
            If WSREC.DBEtc = "4" Then         '자료실
                strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub
#End Region

#Region "다운로드시 버전정보"
    ''' <summary>
    ''' Has three outcomes. With no schema rows, the table is created. If schema rows exist but
    ''' FieldExist reports no ul_version column, the table is dropped, with all its rows, and
    ''' rebuilt. If schema rows exist and ul_version is there, nothing runs. A table of another
    ''' layout under this name is therefore replaced rather than altered.
    ''' </summary>
    Private Sub upListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            ' FieldExist is given the schema DataTable, so the test is on the column names of the
            ' table as it exists now.
            If FieldExist(dt, "ul_version") = False Then
                strSql = " DROP TABLE " + DbName + "." + tbName + " "
                DB_EXECUTE(myCon, strSql, DbName)
                ' The creation code sits in the Else part, so this GoTo is the only way from this
                ' branch into it. After the DROP, IF NOT EXISTS no longer blocks the CREATE.
                GoTo jumpCreate
            End If
        Else
jumpCreate:
            strSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
            strSql += " ul_computername VARCHAR(50) NOT NULL, "       '전송pc 
            strSql += " ul_version VARCHAR(20) NOT NULL, "            '전자처방버전
            strSql += " ul_date VARCHAR(20) NOT NULL, "               '전송일자
            strSql += " ul_uname VARCHAR(50) NOT NULL, "              '전송사용자
            strSql += " ul_convversion VARCHAR(20) NOT NULL, "        '다운로드 버전
            strSql += " ul_etc1 VARCHAR(255) DEFAULT '', "            '서명 
            strSql += " ul_etc2 VARCHAR(255) DEFAULT '', "            '서명 
            strSql += " ul_etc3 VARCHAR(255) DEFAULT '', "            '서명 
            ' There is one row per sending computer and ul_version. Inserting PC 'A' with version
            ' '1.0' twice fails on the key the second time.
            strSql += " PRIMARY KEY ( ul_computername, ul_version )) "
            If WSREC.DBEtc = "4" Then         '자료실
                strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, strSql, DbName)
        End If
    End Sub
#End Region

#Region "각send별 전송정보"
    ''' <summary>
    ''' The schema DataTable is fetched, but the CREATE runs on every call; IF NOT EXISTS makes it a
    ''' no-op when the table exists, whatever its columns are. The key (puc_gubun, puc_yoyangkiho,
    ''' puc_computername, puc_version) allows one record per kind, institution code, PC and version.
    ''' </summary>
    Private Sub ProUpdateClientCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = dt.Rows.Count
        strSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSql += " puc_gubun VARCHAR(10) NOT NULL, "                 '구분
        strSql += " puc_yoyangkiho VARCHAR(14) NOT NULL, "            '요양기호NO
        strSql += " puc_computername VARCHAR(50) NOT NULL, "          '전송pc 
        strSql += " puc_version VARCHAR(10) NOT NULL, "               '전자처방버전
        strSql += " puc_date VARCHAR(50) NOT NULL, "                  '전송일자
        ' puc_uname allows 10 characters, narrower than the 50 of ul_uname. Longer names are
        ' rejected or cut, depending on the server's SQL mode.
        strSql += " puc_uname VARCHAR(10) NOT NULL, "                 '전송사용자
        strSql += " puc_etc1 VARCHAR(10) DEFAULT '', "                '기타1
        strSql += " puc_etc2 VARCHAR(50) DEFAULT '', "                '기타2
        strSql += " puc_etc3 VARCHAR(50) DEFAULT '', "                '기타3
        strSql += " PRIMARY KEY ( puc_gubun, puc_yoyangkiho, puc_computername, puc_version )) "
        If WSREC.DBEtc = "4" Then         '자료실
            strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub
#End Region

#Region "han to eng"
    ''' <summary>
    ''' The key is hte_kor, so each Korean term of at most 20 characters maps to exactly one English
    ''' text and one optional voice BLOB. A second row for the same term fails on the key.
    ''' </summary>
    Private Sub hanToEngCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = dt.Rows.Count
        strSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSql += " hte_kor VARCHAR(20) NOT NULL, "        '한글
        strSql += " hte_eng VARCHAR(50) NOT NULL, "        '영어
        ' A MEDIUMBLOB value holds up to 16,777,215 bytes. It is nullable with no default, so rows
        ' without audio store NULL.
        strSql += " hte_voice MEDIUMBLOB, "                '음성
        strSql += " hte_etc1 VARCHAR(255) DEFAULT '', "     '기타1
        strSql += " hte_etc2 VARCHAR(255) DEFAULT '', "     '기타2
        strSql += " hte_etc3 VARCHAR(255) DEFAULT '', "     '기타3
        strSql += " PRIMARY KEY ( hte_kor )) "
        If WSREC.DBEtc = "4" Then         '자료실
            strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub
#End Region

#Region "NEDIS 인터페이스 자료"
    ''' <summary>
    ''' Holds one NEDIS record per arrival. ne_auto is assigned by the server, so inserts omit it
    ''' and read the generated value back if it is needed later. The secondary index is not unique,
    ''' so the same institution, chart, date and time may be stored more than once.
    ''' </summary>
    Private Sub NedisWjCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = dt.Rows.Count
        strSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSql += " ne_auto BIGINT(20) NOT NULL  AUTO_INCREMENT, "
        strSql += " ne_eryoyangkiho VARCHAR(8) NOT NULL DEFAULT '', "
        strSql += " ne_yoyangkiho VARCHAR(8) NOT NULL DEFAULT '', "
        strSql += " ne_chart VARCHAR(8) NOT NULL DEFAULT '', "                      '차트번호
        strSql += " ne_ymd VARCHAR(8) NOT NULL DEFAULT '', "                        '접수일자
        strSql += " ne_time VARCHAR(4) NOT NULL DEFAULT '', "                       '접수시간
        strSql += " ne_state CHAR(2) DEFAULT '', "
        strSql += " ne_nedisstate CHAR(2) DEFAULT '', "
        strSql += " ne_suname VARCHAR(50) DEFAULT '', "
        strSql += " ne_post VARCHAR(20) DEFAULT '', "
        strSql += " ne_jumin TEXT , "
        strSql += " ne_yuhyung VARCHAR(2) DEFAULT '', "
        strSql += " ne_eryuh CHAR(2) DEFAULT '', "
        strSql += " ne_jinchal CHAR(2) DEFAULT '', "
        strSql += " ne_jinmyung VARCHAR(50) DEFAULT '', "
        strSql += " ne_meonheo VARCHAR(8) DEFAULT '', "
        strSql += " ne_load CHAR(2) DEFAULT '', "
        strSql += " ne_tool CHAR(2) DEFAULT '', "
        strSql += " ne_eryn CHAR(2) DEFAULT '', "
        strSql += " ne_erresult CHAR(2) DEFAULT '', "                                       '진료결과 01: 입원, 02:사망, 03: 기타, 05:퇴원
        strSql += " ne_outymd VARCHAR(8) DEFAULT '', "                                      '퇴장일자
        strSql += " ne_outtime VARCHAR(4) DEFAULT '', "                                     '퇴장시간
        strSql += " ne_ibresult VARCHAR(2) DEFAULT '', "                                    '입원결과
        strSql += " ne_teymd VARCHAR(8) DEFAULT '', "                                       '전송일자
        strSql += " ne_tetime VARCHAR(4) DEFAULT '', "                                      '전송시간
        strSql += " PRIMARY KEY (ne_auto ),"
        ' Lookups that filter on the leading columns, such as ne_eryoyangkiho alone or with
        ' ne_chart, can use this index.
        strSql += " INDEX( ne_eryoyangkiho, ne_chart, ne_ymd, ne_time)) "                   'Index 
        If WSREC.DBEtc = "4" Then         '자료실
            strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub
    ''' <summary>
    ''' no_neauto has the same BIGINT type as ne_auto and leads the index together with no_gubun, so
    ''' all rows for one value and one no_gubun code are found through the index. No foreign key is
    ''' declared, so the database does not check that the value exists.
    ''' </summary>
    Private Sub NedisOrderCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = dt.Rows.Count
        strSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSql += " no_auto BIGINT(20) NOT NULL  AUTO_INCREMENT, "
        strSql += " no_neauto BIGINT(20) NOT NULL DEFAULT 0, "
        strSql += " no_gubun CHAR(1) NOT NULL DEFAULT '', "                                 '1:진료경과, 2:App, 3:처방 4:Med 5: 체크입력 6: 증상진료
        strSql += " no_gubun2 CHAR(1) NOT NULL DEFAULT '', "                                '구분
        ' The server converts the quoted default '0' to the integer 0.
        strSql += " no_dup INT NOT NULL DEFAULT '0', "                                      '순번
        strSql += " no_code VARCHAR(8)  DEFAULT '', "                                       '코드
        strSql += " PRIMARY KEY (no_auto ),"
        strSql += " INDEX( no_neauto, no_gubun)) "                                            'Index 
        If WSREC.DBEtc = "4" Then         '자료실
            strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub
#End Region


#Region "전자증명서 자료"
    ''' <summary>
    ''' Holds one header row per issued certificate, identified by the server-assigned cl_auto.
    ''' cl_form and cl_version have the same types as cf_form and cf_version, the key of the form
    ''' template table. CLINDEX is not unique, so the table itself does not stop one cl_num from
    ''' repeating within a form and version.
    ''' </summary>
    Private Sub CertificateListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = dt.Rows.Count
        strSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSql += " cl_auto BIGINT NOT NULL AUTO_INCREMENT , "            '자동키
        strSql += " cl_saup CHAR(2) NOT NULL DEFAULT '' , "               '사업자구분 보건소(00),11:약국,21:안경원 31:병의원, 32:치과, 34:한방, 41:보건기관
        strSql += " cl_form VARCHAR(4) NOT NULL DEFAULT '' , "            '서식
        strSql += " cl_version VARCHAR(8) NOT NULL DEFAULT '', "          '서식버전
        strSql += " cl_formname VARCHAR(100) DEFAULT '' , "               '서식명
        strSql += " cl_num VARCHAR(16) NOT NULL DEFAULT '' , "            '문서번호
        strSql += " cl_chart VARCHAR(8) DEFAULT '' , "                    '차트번호
        strSql += " cl_yuhyung CHAR(2) DEFAULT '' , "                     '유형 00:일반 11:강제입원
        strSql += " cl_suname VARCHAR(50) DEFAULT '' , "                  '수진자성명
        ' The stored encrypted text must fit in 32 characters, so the encoding used for it has to
        ' stay within that width.
        strSql += " cl_jumin VARCHAR(32) DEFAULT '' , "                   '암호화 - 주민번호
        strSql += " cl_birth VARCHAR(8) DEFAULT '' , "                    '생년월일
        strSql += " cl_age VARCHAR(5) DEFAULT '' , "                      '나이
        strSql += " cl_sex VARCHAR(4) DEFAULT '' , "                      '성별
        strSql += " cl_tel VARCHAR(20) DEFAULT '' , "                     '전화번호
        strSql += " cl_post VARCHAR(6) DEFAULT '' , "                     '우편번호
        strSql += " cl_juso VARCHAR(255) DEFAULT '' , "                   '주소
        strSql += " cl_ymd VARCHAR(8) DEFAULT '' , "                      '발행일
        strSql += " cl_balhang VARCHAR(8) DEFAULT '' , "                  '발행지
        strSql += " cl_jinchal CHAR(2) DEFAULT '' , "                     '진료과
        strSql += " cl_meonheo VARCHAR(10) DEFAULT '' , "                 '면허종류 의사, 의과대학생...
        strSql += " cl_license VARCHAR(10) DEFAULT '' , "                 '면허번호
        strSql += " cl_doctorname VARCHAR(50) DEFAULT '' , "              '의사명
        strSql += " cl_kwamok CHAR(2) DEFAULT '' , "                      '과목구분
        strSql += " cl_kwamokname VARCHAR(50) DEFAULT '' , "              '과목명
        strSql += " cl_jinchal2 CHAR(2) DEFAULT '' , "                    '진료과
        strSql += " cl_meonheo2 VARCHAR(10) DEFAULT '' , "                '면허종류 의사, 의과대학생...
        strSql += " cl_license2 VARCHAR(10) DEFAULT '' , "                '면허번호
        strSql += " cl_doctorname2 VARCHAR(50) DEFAULT '' , "             '의사명
        strSql += " cl_kwamok2 CHAR(2) DEFAULT '' , "                     '과목구분
        strSql += " cl_kwamokname2 VARCHAR(50) DEFAULT '' , "             '과목명
        strSql += " cl_yoyangkiho VARCHAR(8) DEFAULT '' , "               '요양기관기호
        strSql += " cl_saupno VARCHAR(12) DEFAULT '' , "                  '사업자번호
        strSql += " cl_hosname VARCHAR(100) DEFAULT '' , "                '의료기관명
        strSql += " cl_daepyo VARCHAR(50) DEFAULT '' , "                  '대표자성명
        strSql += " cl_hospost VARCHAR(7) DEFAULT '' , "                  '의료기관우편번호
        strSql += " cl_hosjuso VARCHAR(100) DEFAULT '' , "                '의료기관주소
        strSql += " cl_hostel VARCHAR(15) DEFAULT '' , "                  '의료기관전화번호
        strSql += " cl_hosfax VARCHAR(15) DEFAULT '' , "                  '의료기관팩스번호
        strSql += " cl_pagecnt INTEGER DEFAULT 0 , "                      '출력 페이지수
        strSql += " cl_certyn CHAR(1) DEFAULT '0' , "                     '인증여부
        ' Rows inserted without cl_dc count as normal ('0') until a caller sets 1 or 2.
        strSql += " cl_dc CHAR(1) DEFAULT '0' , "                         '사용여부 0 : 정상 , 1: 사용안함 , 2 : 파기
        strSql += " cl_inuser VARCHAR(20) DEFAULT '' , "                  '입력자사번
        strSql += " cl_upuser VARCHAR(20) DEFAULT '' , "                  '수정자사번
        strSql += " cl_dcuser VARCHAR(20) DEFAULT '' , "                  '파기자사번
        strSql += " cl_indate VARCHAR(20) DEFAULT '' , "                  '입력날짜시간
        strSql += " cl_update VARCHAR(20) DEFAULT '' , "                  '수정날짜시간
        strSql += " cl_dcdate VARCHAR(20) DEFAULT '' , "                  '파기날짜시간
        ' The sign BLOB and cert TEXT columns come in sets for the three stages, entry, update and
        ' discard, matching the user and date columns above. All six are nullable with no default.
        strSql += " cl_insign MEDIUMBLOB , "                              '입력사인
        strSql += " cl_upsign MEDIUMBLOB ,  "                             '수정사인
        strSql += " cl_dcsign MEDIUMBLOB , "                              '파기사인
        strSql += " cl_incert TEXT , "                                    '입력서명
        strSql += " cl_upcert TEXT , "                                    '수정서명
        strSql += " cl_dccert TEXT , "                                    '파기서명
        strSql += " cl_etc1 VARCHAR(255) DEFAULT '' , "                   '기타1
        strSql += " cl_etc2 VARCHAR(255) DEFAULT '' , "                   '기타2
        strSql += " cl_etc3 VARCHAR(255) DEFAULT '' , "                   '기타3
        strSql += " cl_etc4 VARCHAR(255) DEFAULT '' , "                   '기타4
        strSql += " cl_etc5 VARCHAR(255) DEFAULT '' , "                   '기타5
        strSql += " cl_etc6 VARCHAR(255) DEFAULT '' , "                   '기타6
        strSql += " cl_etc7 VARCHAR(255) DEFAULT '' , "                   '기타7
        strSql += " cl_etc8 VARCHAR(255) DEFAULT '' , "                   '기타8
        strSql += " cl_etc9 VARCHAR(255) DEFAULT '' , "                   '기타9
        strSql += " cl_etc10 VARCHAR(255) DEFAULT '' , "                  '기타10
        ' With no value given, a row is marked 'Y', which the column note ties to decrypting when
        ' the value is shown.
        strSql += " cl_enctype CHAR(1) DEFAULT 'Y' , "                    '암,복호화 구분 Y : 암호화 -> 표목시 복호화처리,  N : 일반 암호화처리
        strSql += " PRIMARY KEY (cl_auto),"
        ' The index is ordered so that the leading (cl_saup, cl_form) or (cl_saup, cl_form,
        ' cl_version) filters are served before cl_num.
        strSql += " INDEX CLINDEX ( cl_saup, cl_form, cl_version, cl_num)) " 'Index
        If WSREC.DBEtc = "4" Then         '자료실
            strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Stores the cell values of a certificate. cla_clauto has cl_auto's BIGINT type, and CLAINDEX
    ''' (cla_clauto, cla_row, cla_col, cla_seq) returns one certificate's values in position order.
    ''' The index is not unique, so the same row, column and seq can hold several entries.
    ''' </summary>
    Private Sub CertificateListAttrCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = dt.Rows.Count
        strSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSql += " cla_auto BIGINT NOT NULL AUTO_INCREMENT , "           '자동키
        strSql += " cla_clauto BIGINT NOT NULL DEFAULT 0 , "              '청구서쪽 Auto 키
        strSql += " cla_row INTEGER NOT NULL DEFAULT 0 , "                '행번호
        strSql += " cla_col INTEGER NOT NULL DEFAULT 0 , "                '열번호
        strSql += " cla_seq INTEGER NOT NULL DEFAULT 0 , "                '속성순번
        strSql += " cla_attrcode VARCHAR(100) DEFAULT '' , "              '속성코드
        strSql += " cla_attrname VARCHAR(100) DEFAULT '' , "              '속성명
        strSql += " cla_attrseq VARCHAR(3) DEFAULT '' , "                 '속성 순차번호
        strSql += " cla_value TEXT , "                                    '속성값
        strSql += " cla_certyn CHAR(1) DEFAULT '0' , "                    '인증여부
        strSql += " cla_dc CHAR(1) DEFAULT '0' , "                        '사용여부 0 : 정상 , 1: 사용안함 , 2 : 파기
        strSql += " cla_inuser VARCHAR(20) DEFAULT '' , "                 '입력자사번
        strSql += " cla_upuser VARCHAR(20) DEFAULT '' , "                 '수정자사번
        strSql += " cla_dcuser VARCHAR(20) DEFAULT '' , "                 '파기자사번
        strSql += " cla_indate VARCHAR(20) DEFAULT '' , "                 '입력날짜시간
        strSql += " cla_update VARCHAR(20) DEFAULT '' , "                 '수정날짜시간
        strSql += " cla_dcdate VARCHAR(20) DEFAULT '' , "                 '파기날짜시간
        strSql += " cla_insign MEDIUMBLOB , "                             '입력사인
        strSql += " cla_upsign MEDIUMBLOB ,  "                            '수정사인
        strSql += " cla_dcsign MEDIUMBLOB , "                             '파기사인
        strSql += " cla_incert TEXT , "                                   '입력서명
        strSql += " cla_upcert TEXT , "                                   '수정서명
        strSql += " cla_dccert TEXT , "                                   '파기서명
        strSql += " cla_etc1 VARCHAR(255) DEFAULT '' , "                  '기타1
        strSql += " cla_etc2 VARCHAR(255) DEFAULT '' , "                  '기타2
        strSql += " cla_etc3 VARCHAR(255) DEFAULT '' , "                  '기타3
        strSql += " cla_etc4 VARCHAR(255) DEFAULT '' , "                  '기타4
        strSql += " cla_etc5 VARCHAR(255) DEFAULT '' , "                  '기타5
        strSql += " PRIMARY KEY (cla_auto ), "
        strSql += " INDEX CLAINDEX (cla_clauto, cla_row, cla_col, cla_seq )) "   'Index 
        If WSREC.DBEtc = "4" Then         '자료실
            strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0"
        End If
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Holds one definition per ca_attrcode, the primary key, describing input and display: type,
    ''' length, decimal places, a button flag, multiline, text entry, width and height. ca_basetext
    ''' holds SQL text for base-information attributes per the column note; this table only stores
    ''' it.
    ''' </summary>
    Private Sub CertificateAttrCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = dt.Rows.Count
        strSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSql += " ca_attrcode VARCHAR(100) NOT NULL DEFAULT '' , "      '속성코드
        strSql += " ca_attrname VARCHAR(100) DEFAULT '' , "               '속성명
        strSql += " ca_type VARCHAR(20) DEFAULT '' , "                    '속성종류
        strSql += " ca_encoding CHAR(1) DEFAULT '0' , "                   '암호화 속성 Flag 0 : 일반 1 : 암호화 적용
        strSql += " ca_base CHAR(1) DEFAULT '0' , "                       '외부속성 구분 0 : 사용자 입력, 1:기준정보속성, 2:환자정보, 3 : 수가정보 ,  4  : 사용자정보,  5:요양기관정보, 6:진료 정보
        strSql += " ca_length INTEGER DEFAULT 0 , "                       '문자길이
        strSql += " ca_basetext TEXT , "                                  '기준정보 속성인 경우 SQL 문
        strSql += " ca_button CHAR(1) DEFAULT '0' , "                     '버튼사용여부 0:미사용, 1:사용
        strSql += " ca_multiline CHAR(1) DEFAULT '' , "                   '멀티라인 0:미사용, 1:사용
        strSql += " ca_negdigit INTEGER DEFAULT 0 , "                     '소수점 자리수
        strSql += " ca_textinput CHAR(1) DEFAULT '0' , "                  '텍스트 입력여부 0 : 텍스트입력불가, 1 : 텍스트 입력
        ' The table default for both ca_width and ca_height is 0, not 100, so a row inserted
        ' without them stores 0.
        strSql += " ca_width INTEGER DEFAULT 0 , "                        '폭 입력 디폴드 100
        strSql += " ca_height INTEGER DEFAULT 0 , "                       '높이 입력 디폴드 100
        strSql += " ca_etc1 VARCHAR(255) DEFAULT '' , "                   '기타1
        strSql += " ca_etc2 VARCHAR(255) DEFAULT '' , "                   '기타2
        strSql += " ca_etc3 VARCHAR(255) DEFAULT '' , "                   '기타3
        strSql += " ca_etc4 VARCHAR(255) DEFAULT '' , "                   '기타4
        strSql += " ca_etc5 VARCHAR(255) DEFAULT '' , "                   '기타5
        strSql += " PRIMARY KEY (ca_attrcode )) "
        If WSREC.DBEtc = "4" Then         '자료실
            strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0"
        End If
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Holds the choice list of an attribute. The key (cai_attrcode, cai_seq) allows one item per
    ''' position, so an attribute with seq 1, 2 and 3 has three choices in that order. cai_attrcode
    ''' matches ca_attrcode in type, but no constraint ties the two.
    ''' </summary>
    Private Sub CertificateAttrsItemCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = dt.Rows.Count
        strSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSql += " cai_attrcode VARCHAR(100) NOT NULL DEFAULT '' , "     '속성코드
        strSql += " cai_seq INTEGER NOT NULL DEFAULT 0 , "                '속성순서
        strSql += " cai_item VARCHAR(100) DEFAULT '' , "                  '속성항목
        strSql += " cai_etc1 VARCHAR(255) DEFAULT '' , "                  '기타1
        strSql += " cai_etc2 VARCHAR(255) DEFAULT '' , "                  '기타2
        strSql += " cai_etc3 VARCHAR(255) DEFAULT '' , "                  '기타3
        strSql += " cai_etc4 VARCHAR(255) DEFAULT '' , "                  '기타4
        strSql += " cai_etc5 VARCHAR(255) DEFAULT '' , "                  '기타5
        strSql += " PRIMARY KEY (cai_attrcode, cai_seq )) "
        If WSREC.DBEtc = "4" Then         '자료실
            strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0"
        End If
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Stores the template file of each form, one row per (cf_form, cf_version), so a new version
    ''' of a form is a new row beside the old one. MAX_ROWS is a sizing hint to the storage engine.
    ''' When the Aria options are appended, they follow it after a space, which is how table options
    ''' are separated.
    ''' </summary>
    Private Sub CertificateFormCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = dt.Rows.Count
        strSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSql += " cf_form VARCHAR(4) NOT NULL DEFAULT '' , "            '서식
        strSql += " cf_version VARCHAR(8) NOT NULL DEFAULT '' , "         '서식버전
        strSql += " cf_formname VARCHAR(100) DEFAULT '' , "               '서식명
        strSql += " cf_class CHAR(3) DEFAULT '' , "                       '서식분류
        strSql += " cf_file MEDIUMBLOB , "                                '서식파일
        ' The column default is '', not '0', so a row inserted without this value holds an empty
        ' string.
        strSql += " cf_jungji VARCHAR(8) DEFAULT '' , "                   '정지일자 0:정상, 8자리:정지일자
        strSql += " cf_etc1 VARCHAR(255) DEFAULT '' , "                   '기타1
        strSql += " cf_etc2 VARCHAR(255) DEFAULT '' , "                   '기타2
        strSql += " cf_etc3 VARCHAR(255) DEFAULT '' , "                   '기타3
        strSql += " cf_etc4 VARCHAR(255) DEFAULT '' , "                   '기타4
        strSql += " cf_etc5 VARCHAR(255) DEFAULT '' , "                   '기타5
        strSql += " PRIMARY KEY (cf_form, cf_version )) MAX_ROWS=999999999"
        If WSREC.DBEtc = "4" Then         '자료실
            strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0"
        End If
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Lists the attributes placed on one form version in cfa_seq order. The key (cfa_form,
    ''' cfa_version, cfa_seq) gives one entry per position, and because cfa_attrcode is outside the
    ''' key, one attribute may sit at several positions. The type and encoding flag are stored again
    ''' per placement, so they can differ from the attribute's own definition row.
    ''' </summary>
    Private Sub CertificateFormAttrCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = dt.Rows.Count
        strSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSql += " cfa_form VARCHAR(4) NOT NULL DEFAULT '' , "           '서식
        strSql += " cfa_version VARCHAR(8) NOT NULL DEFAULT '' , "        '서식버전
        strSql += " cfa_seq INTEGER NOT NULL DEFAULT 0 , "                '서식항목순서
        strSql += " cfa_formname VARCHAR(100) DEFAULT '' , "              '서식명
        strSql += " cfa_attrcode VARCHAR(100) DEFAULT '' , "              '속성코드
        strSql += " cfa_index VARCHAR(3) NOT NULL DEFAULT '', "
        strSql += " cfa_attrname VARCHAR(100) DEFAULT '' , "              '속성명
        strSql += " cfa_type VARCHAR(20) DEFAULT '' , "                   '속성종류
        strSql += " cfa_encoding CHAR(1) DEFAULT '0' , "                  '암호화 속성 Flag 0 : 일반 1 : 암호화 적용
        strSql += " cfa_row INTEGER DEFAULT 0 , "                         '행번호
        strSql += " cfa_col INTEGER DEFAULT 0 , "                         '열번호
        strSql += " cfa_size INTEGER DEFAULT 0 , "                        '속성 사이즈 ( 문자 숫자 체크 체계)
        strSql += " cfa_maxrows INTEGER DEFAULT 0 , "                     '테이블 최대행수
        ' This table only stores the calculation type and formula text; no calculation happens
        ' here.
        strSql += " cfa_caltype CHAR(1) DEFAULT '' , "                    '계산 타입 S : 합 , M : 평균 , H : 최대, L : 최소
        strSql += " cfa_calculation VARCHAR(255) DEFAULT '' , "           '계산 수식
        strSql += " cfa_etc1 VARCHAR(255) DEFAULT '' , "                  '기타1
        strSql += " cfa_etc2 VARCHAR(255) DEFAULT '' , "                  '기타2
        strSql += " cfa_etc3 VARCHAR(255) DEFAULT '' , "                  '기타3
        strSql += " cfa_etc4 VARCHAR(255) DEFAULT '' , "                  '기타4
        strSql += " cfa_etc5 VARCHAR(255) DEFAULT '' , "                  '기타5
        strSql += " PRIMARY KEY (cfa_form, cfa_version, cfa_seq )) "
        If WSREC.DBEtc = "4" Then         '자료실
            strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0"
        End If
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub


    ''' <summary>
    ''' Keys code and name rows by form, attribute code, placement position (cs_cfaseq, typed like
    ''' cfa_seq) and cs_code, so one placed attribute can own many codes. No version column is in
    ''' the key, so one set of rows serves a form code whatever its version.
    ''' </summary>
    Private Sub CertificateSoCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = dt.Rows.Count
        strSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSql += " cs_form VARCHAR(4) NOT NULL DEFAULT '' , "            '서식
        strSql += " cs_formname VARCHAR(100) DEFAULT '' , "               '서식명
        strSql += " cs_attrcode VARCHAR(100) NOT NULL DEFAULT '' , "      '속성코드
        strSql += " cs_attrname VARCHAR(100) DEFAULT '' , "               '속성명
        strSql += " cs_cfaseq INTEGER NOT NULL DEFAULT 0 , "              'FORM 속성순번 
        strSql += " cs_code VARCHAR(20) NOT NULL DEFAULT '' , "           '코드
        strSql += " cs_name VARCHAR(100) DEFAULT '' , "                   '명칭
        strSql += " cs_so TEXT , "                                        '서식오브젝트
        strSql += " cs_etc1 VARCHAR(255) DEFAULT '' , "                   '기타1
        strSql += " cs_etc2 VARCHAR(255) DEFAULT '' , "                   '기타2
        strSql += " cs_etc3 VARCHAR(255) DEFAULT '' , "                   '기타3
        strSql += " cs_etc4 VARCHAR(255) DEFAULT '' , "                   '기타4
        strSql += " cs_etc5 VARCHAR(255) DEFAULT '' , "                   '기타5
        strSql += " PRIMARY KEY (cs_form, cs_attrcode, cs_cfaseq , cs_code )) "
        If WSREC.DBEtc = "4" Then         '자료실
            strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0"
        End If
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Holds one rights row per employee and form. cua_seq is outside the key (cua_id, cua_form),
    ''' so a second row for the same user and form fails even with another cua_seq. Each right is a
    ''' one-character flag defaulting to '', which is neither of the y/n values in the column notes.
    ''' </summary>
    Private Sub CerUserAuthCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = dt.Rows.Count
        strSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSql += " cua_id VARCHAR(20) NOT NULL , "                       '사원번호
        ' cua_formname is NOT NULL with no default, so every insert must give it even though it is
        ' not part of the key.
        strSql += " cua_form VARCHAR(4) NOT NULL , "                      ' 서식명
        strSql += " cua_formname VARCHAR(100) NOT NULL , "                ' 인증메뉴화면명
        strSql += " cua_seq INTEGER NOT NULL DEFAULT 0 , "                '순번
        strSql += " cua_read CHAR(1) DEFAULT '' , "                       '조회 y or n
        strSql += " cua_insert CHAR(1) DEFAULT '' , "                     '입력 y or n
        strSql += " cua_delete CHAR(1) DEFAULT '' , "                     '삭제 y or n
        strSql += " cua_print CHAR(1) DEFAULT '' , "                      '출력 y or n
        strSql += " cua_certyn CHAR(1) DEFAULT '0' , "                    '인증여부
        strSql += " cua_dc CHAR(1) NOT NULL DEFAULT '0' , "               ' 사용여부 0 : 정상 , 1: 사용안함 , 2 : 파기
        strSql += " cua_inuser VARCHAR(20) DEFAULT '' , "                 '입력자사번
        strSql += " cua_upuser VARCHAR(20) DEFAULT '' , "                 '수정자사번
        strSql += " cua_dcuser VARCHAR(20) DEFAULT '' , "                 '파기자사번
        strSql += " cua_indate VARCHAR(20) NOT NULL DEFAULT '' , "        '입력날짜시간
        strSql += " cua_update VARCHAR(20) DEFAULT '' , "                 '수정날짜시간
        strSql += " cua_dcdate VARCHAR(20) DEFAULT '' , "                 '파기날짜시간
        strSql += " cua_insign MEDIUMBLOB , "                             '입력사인
        strSql += " cua_upsign MEDIUMBLOB ,  "                            '수정사인
        strSql += " cua_dcsign MEDIUMBLOB , "                             '파기사인
        strSql += " cua_incert TEXT , "                                   '입력서명
        strSql += " cua_upcert TEXT , "                                   '수정서명
        strSql += " cua_dccert TEXT , "                                   '파기서명
        strSql += " cua_etc1 VARCHAR(255) DEFAULT '' , "                  '기타1
        strSql += " cua_etc2 VARCHAR(255) DEFAULT '' , "                  '기타2
        strSql += " cua_etc3 VARCHAR(255) DEFAULT '' , "                  '기타3
        strSql += " cua_etc4 VARCHAR(255) DEFAULT '' , "                  '기타4
        strSql += " cua_etc5 VARCHAR(255) DEFAULT '' , "                  '기타5
        strSql += " PRIMARY KEY (cua_id, cua_form)) "
        If WSREC.DBEtc = "4" Then         '자료실
            strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0"
        End If
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub

    ''' <summary>
    ''' Issue log keyed by (cer_form, cer_num, cer_ymd). Because the 14-character cer_ymd is in the
    ''' key, the same certificate number can be logged again whenever cer_ymd differs.
    ''' </summary>
    Private Sub CerListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strSql As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        Dim i As Integer = dt.Rows.Count
        strSql = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
        strSql += " cer_form VARCHAR(4) NOT NULL DEFAULT '' , "           '서식
        strSql += " cer_num VARCHAR(16) NOT NULL DEFAULT '' , "           '증명서번호
        strSql += " cer_ymd VARCHAR(14) NOT NULL DEFAULT '' , "           '일련번호
        strSql += " cer_chart VARCHAR(8) DEFAULT '' , "                   '차트번호
        strSql += " cer_suname VARCHAR(50) DEFAULT '' , "                 '환자성명
        ' The count is stored as DOUBLE, so fractional values are accepted. It defaults to 0 when
        ' not given.
        strSql += " cer_maesu DOUBLE DEFAULT 0 , "                        '매수
        strSql += " cer_jinchal CHAR(10) DEFAULT '' , "                   '진료과
        strSql += " cer_saup CHAR(2) NOT NULL DEFAULT '' , "              '사업자구분 보건소(00),11:약국,21:안경원 31:병의원, 32:치과, 34:한방, 41:보건기관
        strSql += " cer_id VARCHAR(20) DEFAULT '' , "                     'ID
        strSql += " cer_username VARCHAR(50) DEFAULT '' , "               '사용자성명
        strSql += " cer_etc1 VARCHAR(255) DEFAULT '' , "                  '기타1
        strSql += " cer_etc2 VARCHAR(255) DEFAULT '' , "                  '기타2
        strSql += " cer_etc3 VARCHAR(255) DEFAULT '' , "                  '기타3
        strSql += " cer_etc4 VARCHAR(255) DEFAULT '' , "                  '기타4
        strSql += " cer_etc5 VARCHAR(255) DEFAULT '' , "                  '기타5
        strSql += " PRIMARY KEY (cer_form, cer_num, cer_ymd)) "           'Index 
        If WSREC.DBEtc = "4" Then         '자료실
            strSql += " ENGINE=Aria, Row_Format=Page, Transactional=0"
        End If
        DB_EXECUTE(myCon, strSql, DbName)
    End Sub


#End Region
End Class
