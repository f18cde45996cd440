' Creates, on a MySQL or MariaDB connection, the tables for specimen lists, claim statements and
' their item lines, smart-check data, claim batches, 2D-barcode issue records and records for the
' medical information exchange project. Every method follows the same steps. It asks
' TableSchema_SetDataTable for the table's schema. If no rows come back, it builds one CREATE
' TABLE string and hands it to DB_EXECUTE against DbName. An existing table is left alone. The one
' exception is civilAssListCreate, which can add a single missing column. There is no shared state
' apart from WSREC.DBEtc, which decides whether Aria engine options are appended. Since no foreign
' keys are declared, the order in which these methods are called does not matter to the database.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports cspModCommon
Imports cspModCommon.clsCommon
Imports MySql.Data.MySqlClient
Partial Public Class clsConnection

#Region "NIMSPcmList DB Creaet"

    '물질목록관리 검체관리목록
    Private Sub NIMSPcmListCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        ' The statement is built up piece by piece in this string. Each fragment starts with a
        ' space, so tokens stay separate once the fragments are concatenated.
        Dim SqlClear As String = ""
        Dim dt As DataTable

        ' An empty schema result is taken to mean the table does not exist. Only then is a CREATE
        ' issued. A table that already exists is never altered here, so a column added to the list
        ' below will not reach existing databases through this method.
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            '테이블 스키마부터 추출(컬럼추가를 위해서)
            SqlClear = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            ' The auto-increment key is a DOUBLE. The child tables created below store it in
            ' DOUBLE columns (npsl_nplauto, npcl_nplauto), so the types match when rows are joined
            ' on it.
            SqlClear += " npl_auto DOUBLE NOT NULL AUTO_INCREMENT, "            '자동증가
            SqlClear += " npl_saup VARCHAR(2) NOT NULL, "                       '사업자기호(01/02/03)
            SqlClear += " npl_check VARCHAR(1) DEFAULT '0', "                   '체크 0.미확인 1.확인
            SqlClear += " npl_purhs_dt VARCHAR(10) DEFAULT '', "                '입고일자
            ' This column is NOT NULL and has no DEFAULT. Every insert must supply it, or the
            ' insert is rejected (strict mode) or takes the implicit 0.
            SqlClear += " npl_entrps_cntc_no INTEGER NOT NULL, "                '검체관리번호,
            SqlClear += " npl_reporter_entrps_nm VARCHAR(255) DEFAULT '', "     '신고자업체명
            SqlClear += " npl_reporter_bizrno VARCHAR(20) DEFAULT '', "         '사업자번호
            SqlClear += " npl_reporter_bssh_cd VARCHAR(20) DEFAULT '', "        '업소기호
            SqlClear += " npl_reporter_bssh_seq_no VARCHAR(20) DEFAULT '', "    '사업자일련번호,
            SqlClear += " npl_reporter_hptl_no VARCHAR(10) DEFAULT '', "        '요양기관번호,
            SqlClear += " npl_reporter_usr_id VARCHAR(50) DEFAULT '', "         '신고자사용자 ID
            SqlClear += " npl_reporter_usr_nm VARCHAR(50) DEFAULT '', "         '신고자사용자명
            SqlClear += " npl_reporter_excp_prmisn_no VARCHAR(50) DEFAULT '', " '예외허가번호
            SqlClear += " npl_partner_entrps_nm VARCHAR(255) DEFAULT '', "      '유통업체명
            SqlClear += " npl_partner_bizrno VARCHAR(20) DEFAULT '', "          '유통업체사업자번호
            SqlClear += " npl_partner_induty_cd VARCHAR(10) DEFAULT '', "       '업종코드
            SqlClear += " npl_partner_bssh_seq_no VARCHAR(20) DEFAULT '', "     '유통업체사업자일련번호
            SqlClear += " npl_partner_hptl_no VARCHAR(10) DEFAULT '', "         '유통업체요양기관번호
            ' This counter is stored next to the child rows in the sub-list table rather than
            ' computed from them. Whatever writes the sub rows must keep it in step.
            SqlClear += " npl_mnfctur_no_count INTEGER DEFAULT 0, "             '제조번호 수
            SqlClear += " npl_check_sgtin_no VARCHAR(1) DEFAULT 'Y', "          '자릿수 체크 N.불일치 Y.일치
            ' Rows are soft-deleted by setting this flag. Because the flag is the last column of
            ' the index, lookups by date and management number can also filter out deleted rows
            ' through the index.
            SqlClear += " npl_dc VARCHAR(1) NOT NULL DEFAULT '0', "             '삭제되면 1
            SqlClear += " npl_indate VARCHAR(20) DEFAULT '', "                  '최초작성일시
            SqlClear += " npl_update VARCHAR(20) DEFAULT '', "                  '최종수정일시
            SqlClear += " npl_dcdate VARCHAR(20) DEFAULT '', "                  '삭제일시
            SqlClear += " npl_inuser VARCHAR(20) DEFAULT '', "                  '최초작성인
            SqlClear += " npl_upuser VARCHAR(20) DEFAULT '', "                  '최종수정인
            SqlClear += " npl_dcuser VARCHAR(20) DEFAULT '', "                  '삭제인
            SqlClear += " npl_insign MEDIUMBLOB, "                              '입력sign
            SqlClear += " npl_upsign MEDIUMBLOB, "                              '수정sign
            SqlClear += " npl_dcsign MEDIUMBLOB, "                              '삭제sign
            SqlClear += " npl_incert TEXT, "                                    '입력인증서
            SqlClear += " npl_upcert TEXT, "                                    '수정인증서
            SqlClear += " npl_dccert TEXT, "                                    '삭제인증서
            ' The spare columns all default to an empty string, so later features can use them
            ' without a schema change.
            SqlClear += " npl_etc1 VARCHAR(255) DEFAULT '', "                       '예비(내순번)
            SqlClear += " npl_etc2 VARCHAR(255) DEFAULT '', "                       '예비(내수가코드)
            SqlClear += " npl_etc3 VARCHAR(255) DEFAULT '', "                       '예비(예비3)
            SqlClear += " npl_etc4 VARCHAR(255) DEFAULT '', "                       '예비(예비4)
            SqlClear += " npl_etc5 VARCHAR(255) DEFAULT '', "                       '예비(예비5)
            ' The surrogate key alone is unique. Nothing stops two live rows from sharing the same
            ' receipt date and management number.
            SqlClear += " PRIMARY KEY ( npl_auto ), "
            ' The double parenthesis closes both the index and the column list. That is why any
            ' engine options must be appended after this fragment. The index name is also used in
            ' the other two specimen tables, which is allowed because index names only need to be
            ' unique within a table.
            SqlClear += " INDEX emrdilindex1 ( npl_purhs_dt, npl_entrps_cntc_no, npl_dc )) "
            '인덱스 조건에 BLOB,TEXT 기타사이즈가 큰 타입은 사용 불가
            If WSREC.DBEtc = "4" Then '에이판다(100배 고속, MariaDB 파생기술)
                ' These are table options that come after the column list. Transactional=0 makes
                ' the Aria table non-transactional, so writes to it are not crash-safe. They are
                ' added only when WSREC.DBEtc equals "4". Any other value leaves the server's
                ' default engine in place.
                SqlClear += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' DbName is passed along with the statement, so the table is created in that database.
            DB_EXECUTE(myCon, SqlClear, DbName)
        End If


    End Sub

    '물질목록관리 검체관리목록 subfrom 내용
    Private Sub NIMSPcmSubListCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SqlClear As String = ""
        Dim dt As DataTable

        ' This uses the same existence check as the list table. Its result decides whether the
        ' whole CREATE is built.
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            '테이블 스키마부터 추출(컬럼추가를 위해서)
            SqlClear = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            SqlClear += " npsl_auto DOUBLE NOT NULL AUTO_INCREMENT, "       '자동증가
            ' This column holds the npl_auto value of the parent list row. No foreign key is
            ' declared, so the link is kept only by the code that inserts rows.
            SqlClear += " npsl_nplauto DOUBLE NOT NULL, "                   '목록관리자동키
            ' The sequence number is unique within a parent only by convention. The primary key is
            ' npsl_auto, so the same (parent, seq) pair can be inserted twice.
            SqlClear += " npsl_seq INTEGER NOT NULL, "                      '순번
            SqlClear += " npsl_check VARCHAR(1) DEFAULT '0', "              '체크 0.미확인 1.확인
            SqlClear += " npsl_check_sgtin_no VARCHAR(1) DEFAULT 'Y', "     '자릿수 체크 N.불일치 Y.일치
            SqlClear += " npsl_storge_no VARCHAR(16) DEFAULT '', "          '창고번호
            ' The count and the identifier string are separate columns. A row can carry a count
            ' without the identifiers being split into rows of their own.
            SqlClear += " npsl_sgtin_count INTEGER DEFAULT 0, "             '유일식별자번호 수
            SqlClear += " npsl_sgtin VARCHAR(128) DEFAULT '', "             '유일식별자번호,
            SqlClear += " npsl_seqno VARCHAR(40) DEFAULT '', "              '일련번호,
            SqlClear += " npsl_product_cd VARCHAR(20) DEFAULT '', "         '제품코드,
            SqlClear += " npsl_mnfctur_no VARCHAR(100) DEFAULT '', "        '제조번호
            SqlClear += " npsl_valid_pd VARCHAR(8) DEFAULT '', "            '사용기한일자
            SqlClear += " npsl_delng_qy INTEGER DEFAULT 0, "                '거래수량,
            SqlClear += " npsl_yscode VARCHAR(8) DEFAULT '', "              '청구코드
            SqlClear += " npsl_ycode VARCHAR(9) DEFAULT '', "               '수가코드
            SqlClear += " npsl_ysmyung VARCHAR(255) DEFAULT '', "           '급여명
            ' These three quantity columns default to 0, so a row inserted without stock figures
            ' reads as zero stock, not unknown.
            SqlClear += " npsl_totalcount INTEGER DEFAULT 0, "              '보유수량
            SqlClear += " npsl_custcount INTEGER DEFAULT 0, "               '총재고수량
            SqlClear += " npsl_disusecount INTEGER DEFAULT 0, "             '사용중지수량
            SqlClear += " npsl_dc VARCHAR(1) NOT NULL DEFAULT '0', "        '삭제되면 1
            SqlClear += " npsl_indate VARCHAR(20) DEFAULT '', "             '최초작성일시
            SqlClear += " npsl_update VARCHAR(20) DEFAULT '', "             '최종수정일시
            SqlClear += " npsl_dcdate VARCHAR(20) DEFAULT '', "             '삭제일시
            SqlClear += " npsl_inuser VARCHAR(20) DEFAULT '', "             '최초작성인
            SqlClear += " npsl_upuser VARCHAR(20) DEFAULT '', "             '최종수정인
            SqlClear += " npsl_dcuser VARCHAR(20) DEFAULT '', "             '삭제인
            SqlClear += " npsl_insign MEDIUMBLOB, "                         '입력sign
            SqlClear += " npsl_upsign MEDIUMBLOB, "                         '수정sign
            SqlClear += " npsl_dcsign MEDIUMBLOB, "                         '삭제sign
            SqlClear += " npsl_incert TEXT, "                               '입력인증서
            SqlClear += " npsl_upcert TEXT, "                               '수정인증서
            SqlClear += " npsl_dccert TEXT, "                               '삭제인증서
            SqlClear += " npsl_etc1 VARCHAR(255) DEFAULT '', "              '예비(내순번)
            SqlClear += " npsl_etc2 VARCHAR(255) DEFAULT '', "              '예비(내수가코드)
            SqlClear += " npsl_etc3 VARCHAR(255) DEFAULT '', "              '예비(예비3)
            SqlClear += " npsl_etc4 VARCHAR(255) DEFAULT '', "              '예비(예비4)
            SqlClear += " npsl_etc5 VARCHAR(255) DEFAULT '', "              '예비(예비5)
            SqlClear += " PRIMARY KEY ( npsl_auto ), "
            ' The index leads with the parent key and then the sequence. For a parent with
            ' npl_auto = 5, a query with WHERE npsl_nplauto = 5 ORDER BY npsl_seq can be served
            ' from the index in sequence order.
            SqlClear += " INDEX emrdilindex1 ( npsl_nplauto, npsl_seq, npsl_dc )) "
            '인덱스 조건에 BLOB,TEXT 기타사이즈가 큰 타입은 사용 불가
            If WSREC.DBEtc = "4" Then '에이판다(100배 고속, MariaDB 파생기술)
                SqlClear += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlClear, DbName)
        End If
    End Sub

    '물질목록관리 검체관리목록 subfrom 내용
    Private Sub NIMSPcmCountListCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim SqlClear As String = ""
        Dim dt As DataTable

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            '테이블 스키마부터 추출(컬럼추가를 위해서)
            SqlClear = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            ' This table sits one level below the sub list. Each row points to both the top list
            ' row and the sub-list row, so it can be read for a whole list without joining through
            ' the sub list.
            SqlClear += " npcl_auto DOUBLE NOT NULL AUTO_INCREMENT, "       '자동증가
            SqlClear += " npcl_nplauto DOUBLE NOT NULL, "                   '목록관리자동키
            SqlClear += " npcl_npslauto DOUBLE NOT NULL, "                  '목록관리sub자동키
            ' This number is NOT NULL with no default, so every insert must provide it.
            SqlClear += " npcl_no INTEGER NOT NULL, "                       '사용자의 일련번호
            SqlClear += " npcl_check VARCHAR(1) DEFAULT '0', "              '체크 0.미확인 1.확인
            SqlClear += " npcl_count INTEGER DEFAULT 0, "                   '수량
            SqlClear += " npcl_custcount INTEGER DEFAULT 0, "               '총재고수량
            SqlClear += " npcl_disusecount INTEGER DEFAULT 0, "             '사용중지수량
            SqlClear += " npcl_dc VARCHAR(1) NOT NULL DEFAULT '0', "        '삭제되면 1
            SqlClear += " npcl_indate VARCHAR(20) DEFAULT '', "             '최초작성일시
            SqlClear += " npcl_update VARCHAR(20) DEFAULT '', "             '최종수정일시
            SqlClear += " npcl_dcdate VARCHAR(20) DEFAULT '', "             '삭제일시
            SqlClear += " npcl_inuser VARCHAR(20) DEFAULT '', "             '최초작성인
            SqlClear += " npcl_upuser VARCHAR(20) DEFAULT '', "             '최종수정인
            SqlClear += " npcl_dcuser VARCHAR(20) DEFAULT '', "             '삭제인
            SqlClear += " npcl_insign MEDIUMBLOB, "                         '입력sign
            SqlClear += " npcl_upsign MEDIUMBLOB, "                         '수정sign
            SqlClear += " npcl_dcsign MEDIUMBLOB, "                         '삭제sign
            SqlClear += " npcl_incert TEXT, "                               '입력인증서
            SqlClear += " npcl_upcert TEXT, "                               '수정인증서
            SqlClear += " npcl_dccert TEXT, "                               '삭제인증서
            SqlClear += " npcl_etc1 VARCHAR(255) DEFAULT '', "              '예비(내순번)
            SqlClear += " npcl_etc2 VARCHAR(255) DEFAULT '', "              '예비(내수가코드)
            SqlClear += " npcl_etc3 VARCHAR(255) DEFAULT '', "              '예비(예비3)
            SqlClear += " npcl_etc4 VARCHAR(255) DEFAULT '', "              '예비(예비4)
            SqlClear += " npcl_etc5 VARCHAR(255) DEFAULT '', "              '예비(예비5)
            SqlClear += " PRIMARY KEY ( npcl_auto ), "
            ' The index follows the hierarchy: list key, sub key, user number, delete flag.
            ' Filtering on npcl_npslauto alone cannot use it, because npcl_nplauto is the leading
            ' column.
            SqlClear += " INDEX emrdilindex1 ( npcl_nplauto, npcl_npslauto, npcl_no, npcl_dc )) "
            '인덱스 조건에 BLOB,TEXT 기타사이즈가 큰 타입은 사용 불가
            If WSREC.DBEtc = "4" Then '에이판다(100배 고속, MariaDB 파생기술)
                SqlClear += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlClear, DbName)
        End If
    End Sub

    '건강보험심사평가원 청구 명세서
    Private Sub hcsListCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sQuery As String = ""

        ' The schema lookup is checked inline, without keeping the DataTable. The result is the
        ' same as in the other methods.
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            '건강보험심사평가원 청구 명세서
            sQuery = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            sQuery += " hl_auto DOUBLE NOT NULL AUTO_INCREMENT, "                   '자동증가
            ' Every statement row must carry this key. It is NOT NULL with no default.
            sQuery += " hl_jrauto DOUBLE NOT NULL, "                                '진료내역키
            sQuery += " hl_saup VARCHAR(2) NOT NULL, "                              '사업자
            sQuery += " hl_insorgmrk VARCHAR(8) DEFAULT '', "                       '보험사별 기관표시코드,
            sQuery += " hl_acpno VARCHAR(40) DEFAULT '', "                          '청구사건접수번호,
            ' The width is exactly 13 characters. Longer input is truncated or rejected, depending
            ' on the server's SQL mode.
            sQuery += " hl_ptssno VARCHAR(13) DEFAULT '', "                         '환자주민등록번호,
            sQuery += " hl_ptname VARCHAR(40) DEFAULT '', "                         '환자성명,
            sQuery += " hl_inscatcls VARCHAR(1) DEFAULT '', "                       '보험종별,
            sQuery += " hl_rdscls VARCHAR(1) DEFAULT '', "                          '진료형태구분,
            sQuery += " hl_deptcd VARCHAR(2) DEFAULT '', "                          '진료과목코드,
            sQuery += " hl_medcls VARCHAR(2) DEFAULT '', "                          '진료구분코드,
            sQuery += " hl_discd VARCHAR(10) DEFAULT '', "                          '주상병코드,
            sQuery += " hl_medfromdate VARCHAR(8) DEFAULT '', "                     '요양개시일자,
            sQuery += " hl_medtime VARCHAR(6) DEFAULT '', "                         '요양개시시간,
            sQuery += " hl_medtotaldate VARCHAR(8) DEFAULT '', "                    '요양종료일자,
            sQuery += " hl_medtotaldays INTEGER DEFAULT 0, "                        '요양일수,
            sQuery += " hl_dc VARCHAR(1) NOT NULL DEFAULT '0', "                    '삭제되면 1
            sQuery += " PRIMARY KEY ( hl_auto ), "
            ' Because of the index's column order, queries that supply hl_insorgmrk and then
            ' hl_acpno can use it. For example, filtering on code X and receipt number Y narrows
            ' through the first two columns. A query on hl_jrauto alone cannot, since that column
            ' is last.
            sQuery += " INDEX emrhlindex ( hl_insorgmrk, hl_acpno, hl_inscatcls, hl_rdscls, hl_deptcd, hl_medcls, hl_medfromdate, hl_jrauto )) "
            If WSREC.DBEtc = "4" Then '에이판다(100배 고속, MariaDB 파생기술)
                sQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sQuery, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the item-line table for a claim statement. It has no auto-increment column, and each
    ''' row is identified by its statement key plus a line number.
    ''' </summary>
    Private Sub hcsJinryoListCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim cQuery As String = ""
        Dim dt As DataTable

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            cQuery = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            ' This column carries the hl_auto value of the statement row in the claim statement
            ' table. The statement key must exist before its lines are written, although no
            ' constraint enforces this.
            cQuery += " hjl_hlauto DOUBLE NOT NULL, "                       '청구명세서키
            cQuery += " hjl_medno INTEGER NOT NULL, "                       '진료내역일련번호
            cQuery += " hjl_insorgmrk VARCHAR(8) NOT NULL, "                '보험사별기관표시코드
            cQuery += " hjl_acpno VARCHAR(40) DEFAULT '', "                 '청구사건접수번호
            cQuery += " hjl_orderdate VARCHAR(8) DEFAULT '', "              '오더일자
            cQuery += " hjl_itmcd VARCHAR(2) DEFAULT '', "                  '항목코드
            cQuery += " hjl_sitmcd VARCHAR(2) DEFAULT '', "                 '세부항목코드
            cQuery += " hjl_addcls VARCHAR(1) DEFAULT '', "                 '추가구분
            cQuery += " hjl_medccd VARCHAR(10) DEFAULT '', "                '진료행위코드
            cQuery += " hjl_medcname VARCHAR(255) DEFAULT '', "             '진료행위코드명
            ' The daily quantities and the amount are DOUBLE, so fractional doses are kept. The
            ' total count is an INTEGER, so a fractional total would be rounded on insert.
            cQuery += " hjl_ddmqtyfreq DOUBLE DEFAULT 0, "                  '1일투약량
            cQuery += " hjl_ddexecfreq DOUBLE DEFAULT 0, "                  '1일실시량
            cQuery += " hjl_mdcnexecfreq INTEGER DEFAULT 0, "               '총투약량
            cQuery += " hjl_medcprc DOUBLE DEFAULT 0, "                     '진료행위금액 
            cQuery += " hjl_ssmbdtl TEXT, "                                 '세부내역

            cQuery += " PRIMARY KEY ( hjl_hlauto, hjl_medno ), "

            ' The key columns are repeated at the end of the index, after the institution code,
            ' receipt number and order date. Lookups by those three can then return matching keys
            ' without reading the rows.
            cQuery += " INDEX emrhjlindex ( hjl_insorgmrk, hjl_acpno, hjl_orderdate, hjl_hlauto, hjl_medno )) "
            If WSREC.DBEtc = "4" Then '에이판다(100배 고속, MariaDB 파생기술)
                cQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, cQuery, DbName)
        End If

    End Sub

    ''' <summary>
    ''' This has the same layout as the item-line table, but the rows are also keyed by a document
    ''' number. The same statement line can therefore appear once per document.
    ''' </summary>
    Private Sub hcsOutListCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim cQuery As String = ""
        Dim dt As DataTable

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            cQuery = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            cQuery += " hol_hlauto DOUBLE NOT NULL, "                       '청구명세서키
            ' The document number is part of the primary key and is NOT NULL. Every row must name
            ' its document.
            cQuery += " hol_docno VARCHAR(40) NOT NULL, "                   '문서번호
            cQuery += " hol_medno INTEGER NOT NULL, "                       '진료내역일련번호
            cQuery += " hol_insorgmrk VARCHAR(8) NOT NULL, "                '보험사별기관표시코드
            cQuery += " hol_acpno VARCHAR(40) DEFAULT '', "                 '청구사건접수번호
            cQuery += " hol_orderdate VARCHAR(8) DEFAULT '', "              '오더일자
            cQuery += " hol_medccd VARCHAR(10) DEFAULT '', "                '진료행위코드
            cQuery += " hol_medcname VARCHAR(255) DEFAULT '', "             '진료행위코드명
            cQuery += " hol_ddmqtyfreq DOUBLE DEFAULT 0, "                  '1일투약횟수
            cQuery += " hol_ddexecfreq DOUBLE DEFAULT 0, "                  '1회투약량
            cQuery += " hol_mdcnexecfreq INTEGER DEFAULT 0, "               '총투약량
            cQuery += " hol_medcprc DOUBLE DEFAULT 0, "                     '진료행위금액

            ' With three key columns, (12, 'D1', 1) and (12, 'D2', 1) can both exist. A second
            ' (12, 'D1', 1) is rejected.
            cQuery += " PRIMARY KEY ( hol_hlauto, hol_docno, hol_medno ), "

            ' The document number comes after the order date in the index. Filtering on
            ' institution code, receipt number and date narrows first, and the document number
            ' refines the result after that.
            cQuery += " INDEX emrholindex ( hol_insorgmrk, hol_acpno, hol_orderdate, hol_docno, hol_hlauto, hol_medno )) "
            If WSREC.DBEtc = "4" Then '에이판다(100배 고속, MariaDB 파생기술)
                cQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, cQuery, DbName)
        End If

    End Sub

    '스마트점검 테이블
    Private Sub smartCheckBaseCreate(myCon As MySqlConnection, DbName As String, tbName As String)

        Dim sQuery As String = ""
        Dim dt As DataTable

        ' The existence check uses tbName, but the statement below names smartcheckbase directly.
        ' The table created is always smartcheckbase, whatever tbName holds.
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            sQuery = " CREATE TABLE IF NOT EXISTS smartcheckbase ( "
            sQuery += " scb_taskid VARCHAR(8) NOT NULL, "                       '이력id
            sQuery += " scb_sgbn VARCHAR(1) NOT NULL, "                         '교부구분
            sQuery += " scb_group VARCHAR(2) NOT NULL, "                        '요양기관
            sQuery += " scb_gubun VARCHAR(1) NOT NULL, "                        '구분
            sQuery += " scb_code VARCHAR(9) NOT NULL, "                         '청구코드
            sQuery += " scb_symd VARCHAR(8) NOT NULL, "                         '시작일자
            sQuery += " scb_eymd VARCHAR(8) NOT NULL, "                         '종료일자
            sQuery += " scb_groupyn VARCHAR(1) NOT NULL, "                      '그룹통합여부(2018.12.부터)
            sQuery += " scb_reason TEXT, "                                      '잘못청구사유
            sQuery += " scb_plan TEXT, "                                        '관련시행계획

            ' The end date is not part of the key. Two rows with the same task, group, code and
            ' start date but different end dates collide. For example, (T1, …, code C, 20200101,
            ' end 20201231) blocks a second row for the same key with end 20211231.
            sQuery += " PRIMARY KEY ( scb_taskid, scb_sgbn, scb_group, scb_gubun, scb_code, scb_symd )) "
            If WSREC.DBEtc = "4" Then '에이판다(100배 고속, MariaDB 파생기술)
                sQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' This method also creates a table with a fixed name, smartchecklist. tbName is used only to
    ''' decide whether to create it.
    ''' </summary>
    Private Sub smartCheckListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQuery As String = ""
        Dim dt As DataTable

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            sQuery = " CREATE TABLE IF NOT EXISTS smartchecklist ( "
            sQuery += " scl_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            ' Unlike most columns here, this one has a DEFAULT. Inserts that leave it out get '0'.
            sQuery += " scl_section VARCHAR(1) NOT NULL DEFAULT '0', "          '0.입원 1.외래
            ' Most of the following columns are NOT NULL with no DEFAULT. An insert must supply
            ' each of them, or strict mode rejects the row.
            sQuery += " scl_ym VARCHAR(6) NOT NULL, "
            sQuery += " scl_week VARCHAR(1) NOT NULL, "
            sQuery += " scl_saup VARCHAR(2) NOT NULL, "
            sQuery += " scl_weibgu VARCHAR(1) NOT NULL, "
            sQuery += " scl_chart VARCHAR(8) NOT NULL, "
            sQuery += " scl_yuhyung VARCHAR(2) NOT NULL, "
            sQuery += " scl_jinchal VARCHAR(2) NOT NULL, "
            sQuery += " scl_symd VARCHAR(8) NOT NULL, "
            sQuery += " scl_eymd VARCHAR(8) NOT NULL, "
            ' These one-character codes are stored as text, and the index compares them as
            ' strings.
            sQuery += " scl_ackgubun VARCHAR(1) NOT NULL, "                     '인증구분(0.정상 1.후송 2.회송 3.사망 7.장치)
            sQuery += " scl_inymd VARCHAR(8) NOT NULL, "
            ' This column is an INTEGER even though it sits among text codes. Values compared
            ' against it should be numeric.
            sQuery += " scl_gidup INTEGER NOT NULL, "                           '기타자료대체(N1), 후속조치점검코드(N2)- 비고
            sQuery += " scl_milyun VARCHAR(5) NOT NULL, "                       '항목구분(N0,N1,N2)
            sQuery += " scl_ibymd VARCHAR(8) NOT NULL, "                        'INBOUNG YMD
            sQuery += " scl_suname VARCHAR(20) NOT NULL, "                      '수신자 서명(2020.01.부터 변경)
            sQuery += " scl_sdata TEXT, "                                       '기타자료대체(2020.01.부터 추가) : 이력번호|차트번호|진료과목|주진단코드|수신자서명
            sQuery += " scl_check VARCHAR(1) NOT NULL DEFAULT '0', "            '체크 0:체크안됨 1:체크됨
            sQuery += " scl_indate VARCHAR(20) NOT NULL, "
            sQuery += " scl_inuser VARCHAR(20) NOT NULL, "
            sQuery += " scl_update VARCHAR(20) NOT NULL, "
            sQuery += " scl_upuser VARCHAR(20) NOT NULL, "
            ' The spare columns in this table are NOT NULL with no default, unlike the spare
            ' columns in the other tables. Inserts must pass at least an empty string for each.
            sQuery += " scl_etc1 VARCHAR(255) NOT NULL, "
            sQuery += " scl_etc2 VARCHAR(255) NOT NULL, "
            sQuery += " scl_etc3 VARCHAR(255) NOT NULL, "
            sQuery += " scl_etc4 VARCHAR(255) NOT NULL, "
            sQuery += " scl_etc5 VARCHAR(255) NOT NULL, "
            sQuery += " PRIMARY KEY ( scl_auto ), "
            ' The index covers thirteen columns in a fixed order. Only queries that filter on a
            ' leading prefix, starting with scl_section and scl_ym, can narrow through it.
            sQuery += " INDEX sclindex ( scl_section, scl_ym, scl_week, scl_saup, scl_weibgu, scl_chart, scl_yuhyung, scl_jinchal, scl_symd, scl_eymd, scl_ackgubun, scl_gidup, scl_milyun )) "
            If WSREC.DBEtc = "4" Then '에이판다(100배 고속, MariaDB 파생기술)
                sQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the fixed-name table smartcheckresult. Its rows belong to a smartchecklist row
    ''' through scr_sclauto and are ordered by scr_seq.
    ''' </summary>
    Private Sub smartCheckResultCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQuery As String = ""
        Dim dt As DataTable

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            sQuery = " CREATE TABLE IF NOT EXISTS smartcheckresult ( "
            ' This is stored as a DOUBLE to match the DOUBLE scl_auto it refers to.
            sQuery += " scr_sclauto DOUBLE NOT NULL, "                          ' 대상자료 자동키 smartchecklist
            sQuery += " scr_seq INTEGER NOT NULL, "
            sQuery += " scr_section VARCHAR(1) NOT NULL, "                      '0.입원 1.외래
            sQuery += " scr_gyobu VARCHAR(13) NOT NULL, "                       '이력번호|차트번호|진료과목|주진단코드
            ' The type code is stored as a single character. Each row records a single check
            ' result, tied to a line number and codes.
            sQuery += " scr_type VARCHAR(1) NOT NULL, "                         '0.진료내역 1.진료행위 2.약품
            sQuery += " scr_lineno INTEGER NOT NULL, "                          '일련번호
            sQuery += " scr_ycode VARCHAR(9) NOT NULL, "
            sQuery += " scr_yscode VARCHAR(10) NOT NULL, "
            sQuery += " scr_ymd VARCHAR(8) NOT NULL, "
            sQuery += " scr_errorcode VARCHAR(8) NOT NULL, "
            sQuery += " scr_errormessage TEXT, "
            sQuery += " scr_exception VARCHAR(1) NOT NULL, "                    'DC(R80)
            sQuery += " scr_gubun VARCHAR(1) NOT NULL, "                        'C:청구진료내역>체크리스트
            sQuery += " scr_etc1 VARCHAR(255) NOT NULL, "                       '대체코드(scr_gubun = 'C' and scr_exception = '0' and scr_errorcode = 'E51' 일때 대체코드 or BLANK)
            sQuery += " scr_etc2 VARCHAR(255) NOT NULL, "                       'DC사유(Y:과잉수익(수당)검사 2022.05.부터 추가 = 2022년 5월 진료분부터 적용, 이전 진료분은 누락, N:그외)
            sQuery += " scr_etc3 VARCHAR(255) NOT NULL, "
            sQuery += " scr_etc4 VARCHAR(255) NOT NULL, "
            sQuery += " scr_etc5 VARCHAR(255) NOT NULL, "
            ' The sequence is unique only within one list row. Results for list row 7 can be
            ' numbered 1, 2, 3…, and reusing (7, 2) is rejected.
            sQuery += " PRIMARY KEY ( scr_sclauto, scr_seq )) "
            If WSREC.DBEtc = "4" Then '에이판다(100배 고속, MariaDB 파생기술)
                sQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Each claim batch is identified by its auto key. The many classification columns are indexed
    ''' together so a batch can be found by its attributes.
    ''' </summary>
    Private Sub chasuListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim cQuery As String = ""
        Dim dt As DataTable

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            cQuery = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            cQuery += " cl_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            ' This flag separates the two kinds of batch this table holds and leads the index, so
            ' every indexed lookup is expected to supply it first.
            cQuery += " cl_yh VARCHAR(1) NOT NULL DEFAULT '0', "        '0:진료내역 1:요양비청구
            cQuery += " cl_saup VARCHAR(2) NOT NULL, "
            cQuery += " cl_ym VARCHAR(6) NOT NULL, "
            cQuery += " cl_weibgu VARCHAR(1) NOT NULL, "
            cQuery += " cl_sde VARCHAR(1) NOT NULL, "
            cQuery += " cl_gubun VARCHAR(1) NOT NULL, "                      '01.입원 02.외래 03.장치 04.약국
            cQuery += " cl_chasu VARCHAR(2) NOT NULL, "
            cQuery += " cl_yuhyung VARCHAR(2) NOT NULL, "
            cQuery += " cl_jabokiho VARCHAR(2) NOT NULL, "
            cQuery += " cl_week VARCHAR(6) NOT NULL, "
            cQuery += " cl_chunggu VARCHAR(1) NOT NULL, "                    '1.일반 2.재청구
            cQuery += " cl_symd VARCHAR(8) DEFAULT '', "
            cQuery += " cl_eymd VARCHAR(8) DEFAULT '', "
            cQuery += " cl_check VARCHAR(1) DEFAULT '0', "                   '체크 0.미확인 1.확인
            ' Lock and check are independent one-character flags, both defaulting to '0' for new
            ' batches.
            cQuery += " cl_lock VARCHAR(1) DEFAULT '0', "                    '잠근상태 0.아님 1.잠금
            ' The claim number is NOT NULL with no default, so every batch insert must provide it.
            cQuery += " cl_chungno INTEGER NOT NULL, "
            cQuery += " cl_jupsuno VARCHAR(8) DEFAULT '', "
            cQuery += " cl_jupsudate VARCHAR(20) DEFAULT '', "

            cQuery += " cl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            cQuery += " cl_inuser VARCHAR(20) DEFAULT '', "
            cQuery += " cl_upuser VARCHAR(20) DEFAULT '', "
            cQuery += " cl_dcuser VARCHAR(20) DEFAULT '', "
            cQuery += " cl_indate VARCHAR(20) DEFAULT '', "
            cQuery += " cl_update VARCHAR(20) DEFAULT '', "
            cQuery += " cl_dcdate VARCHAR(20) DEFAULT '', "
            cQuery += " cl_etc1 VARCHAR(255) DEFAULT '', "
            cQuery += " cl_etc2 VARCHAR(255) DEFAULT '', "
            cQuery += " cl_etc3 VARCHAR(255) DEFAULT '', "
            cQuery += " cl_etc4 VARCHAR(255) DEFAULT '', "
            cQuery += " cl_etc5 VARCHAR(255) DEFAULT '', "
            cQuery += " PRIMARY KEY ( cl_auto ), "
            ' The delete flag is the last index column. Lookups that give all nine preceding
            ' columns can exclude deleted batches without reading the rows.
            cQuery += " INDEX clindex ( cl_yh, cl_saup, cl_ym, cl_weibgu, cl_sde, cl_gubun, cl_chasu, cl_yuhyung, cl_jabokiho, cl_dc )) "
            If WSREC.DBEtc = "4" Then '에이판다(100배 고속, MariaDB 파생기술)
                cQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, cQuery, DbName)
        End If
    End Sub

    '민간보험 2D바코드 발행내역
    Private Sub civilAssListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQuery As String = ""
        Dim dt As DataTable

        ' The schema rows are kept here because the existing-table branch checks them for a
        ' specific column.
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        ' This is the only method that updates an existing table. It checks for the cal_form
        ' column and adds it if it is missing.
        If dt.Rows.Count <> 0 Then
            ' FieldExist is given the schema rows and the column name. The ALTER runs only when it
            ' reports that cal_form is absent.
            If Not FieldExist(dt, "cal_form") Then
                sQuery = " ALTER TABLE " & tbName & " "
                ' AFTER places the new column right after cal_ymd, matching the layout of a newly
                ' created table. Existing rows get the implicit empty-string value, because the
                ' column is NOT NULL with no default.
                sQuery += " ADD cal_form VARCHAR(2) NOT NULL AFTER cal_ymd "
                DB_EXECUTE(myCon, sQuery, DbName)
                ' Nothing else runs once the column has been added.
                Return
            End If
        Else
            ' This CREATE has no IF NOT EXISTS. It depends on the schema lookup having just found
            ' no table, and it fails if the table exists by the time it runs.
            sQuery = " CREATE TABLE " & tbName & " ( "
            sQuery += " cal_site VARCHAR(1) NOT NULL, "                     '사업장
            sQuery += " cal_ymd VARCHAR(8) NOT NULL, "                      '증명서 출력일자
            sQuery += " cal_form VARCHAR(2) NOT NULL, "                     '양식구분(UD.병원용, DA.민간보험용)
            sQuery += " cal_number VARCHAR(30) NOT NULL, "                  '난수번호
            sQuery += " cal_saup VARCHAR(2) NOT NULL, "                     '사업자
            sQuery += " cal_weibgu VARCHAR(1) NOT NULL, "                   '1.외래 2.입원
            sQuery += " cal_chart VARCHAR(8) NOT NULL, "                    '환자차트번호
            sQuery += " cal_yuhyung VARCHAR(2) NOT NULL, "                  '유형
            sQuery += " cal_jinchal VARCHAR(2) NOT NULL, "                  '진료과
            sQuery += " cal_symd VARCHAR(8) NOT NULL, "                     '증명서 인쇄 시작일자
            sQuery += " cal_eymd VARCHAR(8) NOT NULL, "                     '증명서 인쇄 종료일자
            sQuery += " cal_pages INTEGER DEFAULT 0, "                      '증명서 총매수
            sQuery += " cal_page INTEGER DEFAULT 0, "                       '증명서 출력일경우 페이지

            sQuery += " cal_suname VARCHAR(50) DEFAULT '', "                '사용자이름
            sQuery += " cal_inuser VARCHAR(20) DEFAULT '', "                '작성자
            sQuery += " cal_indate VARCHAR(20) DEFAULT '', "                '작성일(자)
            sQuery += " cal_etc1 VARCHAR(255) DEFAULT '', "                 '예비1
            sQuery += " cal_etc2 VARCHAR(255) DEFAULT '', "                 '예비2
            sQuery += " cal_etc3 VARCHAR(255) DEFAULT '', "                 '예비3
            ' A barcode number only has to be unique within a site and print date. The same number
            ' can appear on a different day or at another site.
            sQuery += " PRIMARY KEY ( cal_site, cal_ymd, cal_number )) "
            ' The table comment is a table option, so it comes after the column list, and the Aria
            ' options follow it. MySQL accepts table options in any order.
            sQuery += " COMMENT = '민간보험 2D바코드 발행내역' "
            If WSREC.DBEtc = "4" Then '에이판다(100배 고속, MariaDB 파생기술)
                sQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sQuery, DbName)
        End If
    End Sub

    '진료정보교류사업
    Private Sub hieListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQuery As String = ""
        Dim dt As DataTable

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            ' This also has no IF NOT EXISTS, so it relies on the empty schema result the same way
            ' the 2D-barcode table does.
            sQuery = " CREATE TABLE " & tbName & " ( "
            sQuery += " hl_auto DOUBLE NOT NULL AUTO_INCREMENT, "           '자동증가
            sQuery += " hl_ymd VARCHAR(8) NOT NULL, "                       '작성일자
            sQuery += " hl_documenttype VARCHAR(30) NOT NULL, "             '문서명
            ' The history number is an INTEGER and is the last column of the secondary index.
            ' Records are found by date, then document type, then number.
            sQuery += " hl_number INTEGER NOT NULL, "                       '이력번호
            sQuery += " hl_saup VARCHAR(2) NOT NULL, "                      '사업자
            sQuery += " hl_weibgu VARCHAR(1) NOT NULL, "                    '1.외래 2.입원
            sQuery += " hl_chart VARCHAR(8) NOT NULL, "                     '환자차트번호
            sQuery += " hl_yuhyung VARCHAR(2) NOT NULL, "                   '유형
            sQuery += " hl_jinchal VARCHAR(2) NOT NULL, "                   '진료과
            sQuery += " hl_suname VARCHAR(50) DEFAULT '', "                 '성명
            sQuery += " hl_sex VARCHAR(1) DEFAULT '', "                     '성별
            sQuery += " hl_birthday VARCHAR(8) DEFAULT '', "                '생년일

            sQuery += " hl_inuser VARCHAR(20) DEFAULT '', "                 '작성자
            sQuery += " hl_indate VARCHAR(20) DEFAULT '', "                 '작성일(자)
            sQuery += " hl_etc1 VARCHAR(255) DEFAULT '', "                  '예비1
            sQuery += " hl_etc2 VARCHAR(255) DEFAULT '', "                  '예비2
            sQuery += " hl_etc3 VARCHAR(255) DEFAULT '', "                  '예비3
            sQuery += " PRIMARY KEY ( hl_auto ), "
            ' The index is not unique. Two rows with the same date, document type and history
            ' number are both kept, each with its own hl_auto.
            sQuery += " INDEX hlindex ( hl_ymd, hl_documenttype, hl_number )) "
            sQuery += " COMMENT = '진료정보교류사업' "
            If WSREC.DBEtc = "4" Then '에이판다(100배 고속, MariaDB 파생기술)
                sQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the image-record queue table of the exchange project. Its rows are keyed by the two
    ''' identifier columns rather than by an auto key.
    ''' </summary>
    Private Sub TB_HIE_QUEUE_Create(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim sQuery As String = ""
        Dim dt As DataTable

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            sQuery = " CREATE TABLE " & tbName & " ( "
            ' All the identifier and reading columns are NOT NULL with no defaults. Each queue
            ' entry must arrive complete.
            sQuery += " C_MPI VARCHAR(100) NOT NULL, "
            sQuery += " C_ACC_NUM VARCHAR(20) NOT NULL, "
            sQuery += " C_REFERRAL_UID VARCHAR(100) NOT NULL, "
            sQuery += " C_KOS_UID VARCHAR(255) NOT NULL, "
            sQuery += " C_READ_READING_DT VARCHAR(10) NOT NULL, "
            sQuery += " C_READ_DOCTOR_NM VARCHAR(50) NOT NULL, "
            sQuery += " C_READ_CONN TEXT, "
            ' The transfer flag defaults to an empty string, not '0'. Code reading it must treat
            ' the empty string as its initial state.
            sQuery += " C_TR_YN VARCHAR(1) DEFAULT '', "
            sQuery += " C_INSERTED VARCHAR(20) DEFAULT '', "
            sQuery += " C_UPDATED VARCHAR(20) DEFAULT '', "
            ' One entry exists per pair of identifiers. Queuing the same pair again is rejected
            ' unless the existing row is updated instead.
            sQuery += " PRIMARY KEY ( C_MPI, C_ACC_NUM )) "
            sQuery += " COMMENT = '진료정보교류사업-영상정보' "
            If WSREC.DBEtc = "4" Then '에이판다(100배 고속, MariaDB 파생기술)
                sQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sQuery, DbName)
        End If
    End Sub

#End Region

End Class
