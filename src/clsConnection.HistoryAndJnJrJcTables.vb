' Makes sure a set of MySQL or MariaDB tables exists and has the expected layout; each method gets
' a connection, a database name and a table name. Each method reads the table's schema once
' through TableSchema_SetDataTable and runs CREATE TABLE when no schema rows come back. For an
' existing table, DdCreate, hDdCreate, JnCreate, JrCreate and JcCreate instead add columns and
' indexes that older layouts lack, keyed on marker columns found with FieldExist or IndexExist.
' The three private Kj, FCj and FGm builders only create tables and never alter them. Every CREATE
' reads the global WSREC.DBEtc and adds Aria table options when it is "4", so that setting must be
' loaded before any of these methods runs.
Imports MySql.Data.MySqlClient
Imports FarPoint.Win.Spread
Imports pelnodexModCommon.modGlobal
Imports pelnodexVarSetup.modVarSetDeclare
Imports pelnodexModCommon.modFlexArray

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the kj table when it has no schema rows and leaves an existing kj table untouched,
    ''' because this method has no upgrade path. The four-part primary key means one row per date
    ''' string, kj_num, kj_gmgubun and kj_gmcode, so a second insert with the same four values is
    ''' rejected as a duplicate key.
    ''' </summary>
    Private Sub KjCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlCmd As String = ""
        Dim dt As DataTable

        ' The whole decision rests on how many rows come back here: zero rows leads to CREATE, and
        ' any other count does nothing in this method.
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            ' IF NOT EXISTS makes the statement a no-op when the table is already there, so a
            ' schema read that wrongly returns no rows does not turn into a create error.
            SqlCmd = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlCmd += " kj_ymd VARCHAR(8) NOT NULL, "
            SqlCmd += " kj_num VARCHAR(5) NOT NULL, "
            SqlCmd += " kj_gmgubun VARCHAR(1) NOT NULL, "
            SqlCmd += " kj_gmcode VARCHAR(4) NOT NULL, "
            SqlCmd += " kj_cardkumak DOUBLE, "      '//카드금액 (외래/입원)
            SqlCmd += " kj_cashkumak DOUBLE, "      '//현금영수증금액 (외래/입원)
            SqlCmd += " kj_aumkumak DOUBLE, "       '//현금금액 (외래/입원)
            SqlCmd += " kj_dckumak DOUBLE, "        '//공단금액 (외래/입원)
            SqlCmd += " kj_mulnum VARCHAR(10) DEFAULT '', "       '//물품번호 (외래, 입원)
            SqlCmd += " kj_mulsu INTEGER, "         '//물량 (외래, 입원)
            SqlCmd += " kj_unim DOUBLE, "           '//입원외래금액 (입원)
            SqlCmd += " kj_chamgo VARCHAR(20) DEFAULT '', "    '//참고사항: 회계입력시 화면의 기본사항 내용
            ' This closing parenthesis ends the column list, so the text added below becomes a
            ' table option that follows the definition rather than a column.
            SqlCmd += " PRIMARY KEY ( kj_ymd, kj_num, kj_gmgubun, kj_gmcode )) "
            ' When DBEtc is "4", the table uses the Aria engine with page rows and no
            ' transactions. For any other value the server's default engine is used, because no
            ' ENGINE clause is added.
            If WSREC.DBEtc = "4" Then
                SqlCmd += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlCmd, DbName)
        End If

    End Sub
    ''' <summary>
    ''' Creates the fcj table only when its schema read returns no rows. Each row holds a quantity,
    ''' unit price and amount for one code on one 8-character date string.
    ''' </summary>
    Private Sub FCjCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlCmd As String = ""
        Dim dt As DataTable

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            SqlCmd = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlCmd += " fcj_code VARCHAR(8) NOT NULL, "           '//약품코드
            SqlCmd += " fcj_ymd VARCHAR(8) NOT NULL, "            '//조제일자
            SqlCmd += " fcj_su INTEGER, "                         '//수량
            SqlCmd += " fcj_danga DOUBLE, "                       '//단가
            SqlCmd += " fcj_kumak DOUBLE, "                       '//금액
            ' The date string comes first in the key, so lookups by fcj_ymd alone, or by date and
            ' then code, can use the primary key index. A lookup by fcj_code alone cannot use it.
            SqlCmd += " PRIMARY KEY ( fcj_ymd, fcj_code )) "
            If WSREC.DBEtc = "4" Then
                SqlCmd += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlCmd, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the fgm table only when it is missing, with one amount per fgm_gmgubun, date string
    ''' and fgm_gmcode. An existing table is never altered here.
    ''' </summary>
    Private Sub FGmCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlCmd As String = ""
        Dim dt As DataTable

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            SqlCmd = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlCmd += " fgm_gmgubun VARCHAR(1) NOT NULL, "    '//비급여구분
            SqlCmd += " fgm_gmcode VARCHAR(4) NOT NULL, "     '//코드 
            SqlCmd += " fgm_ymd VARCHAR(8) NOT NULL, "        '//기준일자
            SqlCmd += " fgm_kumak DOUBLE, "                   '//금액
            ' The key order is gubun, date, code, which differs from the column order. Range reads
            ' within one gubun by date can therefore use the key's leading columns.
            SqlCmd += " PRIMARY KEY ( fgm_gmgubun, fgm_ymd, fgm_gmcode )) "
            If WSREC.DBEtc = "4" Then
                SqlCmd += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlCmd, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Builds or upgrades the dd table for every table name that does not start with H; hDdCreate
    ''' handles the H tables. A new table gets the full current layout and three secondary indexes.
    ''' An existing table gets one bundled upgrade when dd_chamgo is missing.
    ''' </summary>
    Public Sub DdCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlCmd As String = ""
        Dim dt As DataTable

        ' The test is case-insensitive because the first character is upper-cased. For example,
        ' "h5" gives "h", then "H", and this method returns. A caller can therefore pass the same
        ' name to both DdCreate and hDdCreate, and only one of them acts.
        If Left(tbName, 1).ToUpper = "H" Then Exit Sub

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' An empty schema result means the full CREATE below runs. Otherwise control falls to the
        ' upgrade branch, which compares against the schema read above, taken before any change.
        If dt.Rows.Count = 0 Then
            SqlCmd = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlCmd += " dd_saup VARCHAR(2) NOT NULL, "          '사업장
            SqlCmd += " dd_weibgu VARCHAR(2) NOT NULL, "        '외래/입원   입원: I, 외래: O
            SqlCmd += " dd_chart VARCHAR(8) NOT NULL, "         '차트번호
            SqlCmd += " dd_yuhyung VARCHAR(2) NOT NULL, "      '서식코드
            SqlCmd += " dd_jinchal VARCHAR(2) NOT NULL, "      '진찰과
            SqlCmd += " dd_ymd VARCHAR(8)  NOT NULL, "         '조회일자
            ' dd_dup is the last key column, so several documents for the same site, I/O type,
            ' chart, form, department and date string can coexist. For example, two rows that
            ' differ only in dd_dup 1 and 2 are both allowed.
            SqlCmd += " dd_dup INTEGER NOT NULL, "             '조회일자내중복
            SqlCmd += " dd_chojae VARCHAR(1) DEFAULT '', "     'EMR 사용: 0:저장안함, 1:임시보관, 2: 완료
            SqlCmd += " dd_gubun VARCHAR(1) DEFAULT '', "      '완료구분
            SqlCmd += " dd_code VARCHAR(8) DEFAULT '',  "         '문서번호
            SqlCmd += " dd_myung TEXT, "                      '문서명(EMR 사용: Initialize내용 중의 Part1 항목)
            '' /////////////////////////기본사항 정보내용 관련 시작
            SqlCmd += " dd_ilto  VARCHAR(8) DEFAULT '', "      '//일자/시간
            SqlCmd += " dd_haesu VARCHAR(3) DEFAULT '', "      '//회차
            SqlCmd += " dd_chongto VARCHAR(3) DEFAULT '', "   '//총회차
            SqlCmd += " dd_yongbup VARCHAR(100) DEFAULT '', "   '//용법
            SqlCmd += " dd_gupyeo VARCHAR(1) DEFAULT '', "      '//급여구분
            SqlCmd += " dd_yewe VARCHAR(2) DEFAULT '', "          '//예외
            SqlCmd += " dd_gyobu VARCHAR(3) DEFAULT '', "         '//교부
            '' '/////////////////////////////기본사항 정보내용 관련 끝
            SqlCmd += " dd_username VARCHAR(20) DEFAULT '', "   '//작성자
            '//2009-5-18 참고사항 추가
            SqlCmd += " dd_chamgo TEXT, "                 '//조제우선순위: dd_chamgo='1' : 1순위
            '/////////////////////////////추가된부분 2010-02-23 시작
            SqlCmd += " dd_hcode VARCHAR(2) DEFAULT '', "      '부서코드
            SqlCmd += " dd_mcode VARCHAR(2) DEFAULT '', "      '면허코드
            SqlCmd += " dd_seq BIGINT DEFAULT 0, "             '순번
            SqlCmd += " dd_mcseq BIGINT DEFAULT 0, "           '면허순번
            SqlCmd += " dd_etc1 VARCHAR(255) DEFAULT '', "    '예비1
            SqlCmd += " dd_etc2 VARCHAR(255) DEFAULT '', "    '예비2
            SqlCmd += " dd_etc3 VARCHAR(255) DEFAULT '', "    '예비3
            SqlCmd += " dd_etc4 VARCHAR(255) DEFAULT '', "    '예비4
            SqlCmd += " dd_etc5 VARCHAR(255) DEFAULT '', "    '예비5
            ' The primary key ends with a comma because index definitions follow inside the same
            ' parentheses. Only the last index closes the table definition.
            SqlCmd += " PRIMARY KEY ( dd_saup, dd_weibgu, dd_chart, dd_yuhyung, dd_jinchal, dd_ymd, dd_dup ), "
            ' These three indexes each start with a different column order: chart then date, site
            ' then type, and chart then gubun. Queries that filter on those leading columns can
            ' use them without the full primary key.
            SqlCmd += " INDEX ddIndex ( dd_chart, dd_ymd, dd_weibgu ), "
            SqlCmd += " INDEX ddIndex2 ( dd_saup, dd_weibgu, dd_chart, dd_yuhyung, dd_ymd, dd_gubun ), "
            SqlCmd += " INDEX ddindex3 ( dd_chart, dd_gubun, dd_ymd, dd_weibgu, dd_yuhyung, dd_saup ))"
            If WSREC.DBEtc = "4" Then
                SqlCmd += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlCmd, DbName)
            Exit Sub
        Else
            ' dd_chamgo acts as the marker for the whole group of columns added below. If
            ' dd_chamgo already exists, the other nine are assumed present and nothing is added,
            ' even when some of them are missing.
            If FieldExist(dt, "dd_chamgo") = False Then
                ' All ten ADD clauses go in one ALTER statement, so they are applied together in a
                ' single pass. A failure in any clause leaves the whole group unapplied.
                SqlCmd = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlCmd += " ADD dd_chamgo TEXT, "
                SqlCmd += " ADD dd_hcode VARCHAR(2) DEFAULT '', "
                SqlCmd += " ADD dd_mcode VARCHAR(2) DEFAULT '', "
                SqlCmd += " ADD dd_seq BIGINT DEFAULT 0, "
                SqlCmd += " ADD dd_mcseq BIGINT DEFAULT 0, "
                SqlCmd += " ADD dd_etc1 VARCHAR(255) DEFAULT '', "
                SqlCmd += " ADD dd_etc2 VARCHAR(255) DEFAULT '', "
                SqlCmd += " ADD dd_etc3 VARCHAR(255) DEFAULT '', "
                SqlCmd += " ADD dd_etc4 VARCHAR(255) DEFAULT '', "
                SqlCmd += " ADD dd_etc5 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SqlCmd, DbName)
                Exit Sub
            End If
        End If
    End Sub

    '/////////////////////////2015-05-07 수정
    Public Sub hDdCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        ' Builds or upgrades the dd table for names starting with H. Its layout adds dd_basis,
        ' dd_secode, dd_chim and three dd_hyul columns, places dd_etc1 to dd_etc3 earlier, and
        ' omits the third index that DdCreate creates.
        Dim SqlCmd As String = ""
        Dim dt As DataTable

        ' This is the mirror of DdCreate's guard. For example, "H01" or "h01" passes, while "D01"
        ' returns at once.
        If Left(tbName, 1).ToUpper <> "H" Then Exit Sub

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            SqlCmd = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlCmd += " dd_saup VARCHAR(2) NOT NULL, "          '사업장
            SqlCmd += " dd_weibgu VARCHAR(2) NOT NULL, "        '외래/입원   입원: I, 외래: O
            SqlCmd += " dd_chart VARCHAR(8) NOT NULL, "         '차트번호
            SqlCmd += " dd_yuhyung VARCHAR(2) NOT NULL, "      '서식코드
            SqlCmd += " dd_jinchal VARCHAR(2) NOT NULL, "      '진찰과
            SqlCmd += " dd_ymd VARCHAR(8)  NOT NULL, "         '조회일자
            SqlCmd += " dd_dup INTEGER NOT NULL, "             '조회일자내중복
            SqlCmd += " dd_chojae VARCHAR(1) DEFAULT '', "     'EMR 사용: 0:저장안함, 1:임시보관, 2: 완료
            SqlCmd += " dd_gubun VARCHAR(1) DEFAULT '', "      '완료구분
            SqlCmd += " dd_code VARCHAR(8) DEFAULT '',  "         '문서번호
            SqlCmd += " dd_myung TEXT, "                      '문서명(EMR 사용: Initialize내용 중의 Part1 항목)
            '' /////////////////////////기본사항 정보내용 관련 시작
            SqlCmd += " dd_ilto  VARCHAR(8) DEFAULT '', "      '//일자/시간
            SqlCmd += " dd_haesu VARCHAR(3) DEFAULT '', "      '//회차
            SqlCmd += " dd_chongto VARCHAR(3) DEFAULT '', "   '//총회차
            SqlCmd += " dd_yongbup VARCHAR(100) DEFAULT '', "   '//용법
            SqlCmd += " dd_gupyeo VARCHAR(1) DEFAULT '', "      '//급여구분
            SqlCmd += " dd_yewe VARCHAR(2) DEFAULT '', "          '//예외
            SqlCmd += " dd_gyobu VARCHAR(3) DEFAULT '', "         '//교부
            '' '/////////////////////////////기본사항 정보내용 관련 끝
            SqlCmd += " dd_username VARCHAR(20) DEFAULT '', "   '//작성자
            ' These six columns follow dd_username directly. The upgrade branch uses AFTER clauses
            ' to reproduce that same position in older tables.
            SqlCmd += " dd_basis VARCHAR(1) DEFAULT '', "
            SqlCmd += " dd_secode VARCHAR(8) DEFAULT '', "
            SqlCmd += " dd_chim VARCHAR(1) DEFAULT '', "
            SqlCmd += " dd_hyul1 VARCHAR(9) DEFAULT '', "
            SqlCmd += " dd_hyul2 VARCHAR(9) DEFAULT '', "
            SqlCmd += " dd_hyul3 VARCHAR(9) DEFAULT '', "
            '//2009-5-18 참고사항 추가
            SqlCmd += " dd_etc1 VARCHAR(255) DEFAULT '', " 'dd_chamgo(1:1순위)
            SqlCmd += " dd_etc2 VARCHAR(255) DEFAULT '', "
            SqlCmd += " dd_etc3 VARCHAR(255) DEFAULT '', "
            SqlCmd += " dd_chamgo TEXT, "
            SqlCmd += " dd_hcode VARCHAR(2) DEFAULT '', "
            SqlCmd += " dd_mcode VARCHAR(2) DEFAULT '', "
            SqlCmd += " dd_seq BIGINT DEFAULT 0, "
            SqlCmd += " dd_mcseq BIGINT DEFAULT 0, "
            SqlCmd += " dd_etc4 VARCHAR(255) DEFAULT '', "
            SqlCmd += " dd_etc5 VARCHAR(255) DEFAULT '', "
            SqlCmd += " PRIMARY KEY ( dd_saup, dd_weibgu, dd_chart, dd_yuhyung, dd_jinchal, dd_ymd, dd_dup ), "
            SqlCmd += " INDEX DdIndex ( dd_chart, dd_ymd, dd_weibgu ), "
            SqlCmd += " INDEX ddIndex2 ( dd_saup, dd_weibgu, dd_chart, dd_yuhyung, dd_ymd, dd_gubun )) "
            If WSREC.DBEtc = "4" Then
                SqlCmd += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlCmd, DbName)
            Exit Sub
        Else
            ' The two upgrade checks below are independent, so a very old table with neither
            ' marker column receives both ALTER statements in one call. The second check uses the
            ' schema read from before the first ALTER, but its marker column is different, so the
            ' result is unaffected.
            If FieldExist(dt, "dd_chamgo") = False Then
                SqlCmd = " ALTER TABLE " & DbName & "." & tbName & " "
                ' This bundle adds dd_etc4 and dd_etc5 but not dd_etc1 to dd_etc3. It is still
                ' keyed only on dd_chamgo, the same marker rule DdCreate uses.
                SqlCmd += " ADD dd_chamgo TEXT, "
                SqlCmd += " ADD dd_hcode VARCHAR(2) DEFAULT '', "
                SqlCmd += " ADD dd_mcode VARCHAR(2) DEFAULT '', "
                SqlCmd += " ADD dd_seq BIGINT DEFAULT 0, "
                SqlCmd += " ADD dd_mcseq BIGINT DEFAULT 0, "
                SqlCmd += " ADD dd_etc4 VARCHAR(255) DEFAULT '', "
                SqlCmd += " ADD dd_etc5 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SqlCmd, DbName)
            End If
            ' dd_basis stands for the six columns added together below. Each AFTER clause names
            ' the column added just before it, so the chain places them in order after
            ' dd_username.
            If FieldExist(dt, "dd_basis") = False Then
                SqlCmd = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlCmd += " ADD dd_basis VARCHAR(1) DEFAULT ''  AFTER dd_username, "
                SqlCmd += " ADD dd_secode VARCHAR(8) DEFAULT '' AFTER dd_basis, "
                SqlCmd += " ADD dd_chim VARCHAR(1) DEFAULT '' AFTER dd_secode, "
                SqlCmd += " ADD dd_hyul1 VARCHAR(9) DEFAULT '' AFTER dd_chim, "
                SqlCmd += " ADD dd_hyul2 VARCHAR(9) DEFAULT '' AFTER dd_hyul1, "
                SqlCmd += " ADD dd_hyul3 VARCHAR(9) DEFAULT '' AFTER dd_hyul2 "
                DB_EXECUTE(myCon, SqlCmd, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the jn table, keyed by five columns so that each site, type, chart, form and
    ''' department has exactly one row. An existing table without jn_enctype instead gets that
    ''' column added and jn_jumin widened to 48 characters.
    ''' </summary>
    Public Sub JnCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        '//jn_jumin => jn_enctype 추가>
        Dim SqlCmd As String = ""
        Dim dt As DataTable

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' Rows.Count is an Integer used as a condition. VB converts any nonzero count to True, so
        ' for example 12 schema rows take the upgrade branch and 0 rows take the create branch.
        If dt.Rows.Count Then
            If FieldExist(dt, "jn_enctype") = False Then
                ' Unlike the CREATE branch, the table name here is not prefixed with DbName, so
                ' MySQL resolves it in the connection's current database.
                SqlCmd = " ALTER TABLE " & tbName & " "
                ' Because the ADD carries DEFAULT 'Y', MySQL fills 'Y' into jn_enctype for every
                ' row already in the table at upgrade time, not only for later inserts.
                SqlCmd += " ADD jn_enctype VARCHAR(1) DEFAULT 'Y', "
                ' The MODIFY is in the same statement as the ADD, so jn_jumin is only widened when
                ' jn_enctype is missing. A table that already has jn_enctype is left as it is.
                SqlCmd += " MODIFY jn_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SqlCmd, DbName)
            End If
        Else
            SqlCmd = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlCmd += " jn_saup VARCHAR(2) NOT NULL, "         '사업장
            SqlCmd += " jn_weibgu VARCHAR(1) NOT NULL, "       '외래/입원   입원: I, 외래: O
            SqlCmd += " jn_chart VARCHAR(8) NOT NULL, "        '차트번호
            SqlCmd += " jn_yuhyung VARCHAR(2) NOT NULL, "      '서식코드
            SqlCmd += " jn_jinchal VARCHAR(2) NOT NULL, "      '진찰과
            SqlCmd += " jn_saupkiho VARCHAR(11) DEFAULT '', "  '요양기관 기호
            SqlCmd += " jn_suname VARCHAR(50) DEFAULT '', "    '수진자명
            SqlCmd += " jn_jumin VARCHAR(48) DEFAULT '', "     '주민번호
            SqlCmd += " jn_jungno VARCHAR(13) DEFAULT '', "    '진료일련번호
            SqlCmd += " jn_piboname VARCHAR(50) DEFAULT '', "  '피보험자명
            SqlCmd += " jn_jongbl VARCHAR(1) DEFAULT '', "     '담당의 전문과목
            SqlCmd += " jn_username VARCHAR(20) DEFAULT '', "  '작성자
            SqlCmd += " jn_enctype VARCHAR(1) DEFAULT 'Y', "
            SqlCmd += " PRIMARY KEY( jn_saup, jn_weibgu, jn_chart, jn_yuhyung, jn_jinchal )) "
            If WSREC.DBEtc = "4" Then
                SqlCmd += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlCmd, DbName)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Creates or incrementally upgrades the jr table. Each later group of columns, and the second
    ''' index, has its own marker check, so an old table receives only the groups it lacks and can
    ''' take several ALTER statements in order during one call.
    ''' </summary>
    Public Sub JrCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim dt As DataTable
        Dim SqlCmd As String = ""

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' Every check in this branch reads the same schema table captured above, so each check
        ' reflects the layout from before any ALTER made in this call.
        If dt.Rows.Count Then
            If FieldExist(dt, "jr_enctype") = False Then
                SqlCmd = " ALTER TABLE " & tbName & " "
                SqlCmd += " ADD jr_enctype VARCHAR(1) DEFAULT 'Y', "
                ' The etc16 to etc20 columns are tied to the jr_enctype marker. A table that
                ' already has jr_enctype never receives them from this code.
                SqlCmd += " ADD jr_etc16 VARCHAR(255) DEFAULT '', "
                SqlCmd += " ADD jr_etc17 VARCHAR(255) DEFAULT '', "
                SqlCmd += " ADD jr_etc18 VARCHAR(255) DEFAULT '', "
                SqlCmd += " ADD jr_etc19 VARCHAR(255) DEFAULT '', "
                SqlCmd += " ADD jr_etc20 VARCHAR(255) DEFAULT '', "
                SqlCmd += " MODIFY jr_jumin VARCHAR(48) NOT NULL "
                Call DB_EXECUTE(myCon, SqlCmd, DbName)
            End If

            If FieldExist(dt, "jr_birthday") = False Then
                SqlCmd = " ALTER TABLE " & tbName & " "
                SqlCmd += " ADD jr_birthday VARCHAR(8) DEFAULT '' "
                Call DB_EXECUTE(myCon, SqlCmd, DbName)
            End If

            '//2021-03-12 추가> 병원 진료구분코드(청구) 추가
            If FieldExist(dt, "jr_skcode") = False Then
                SqlCmd = " ALTER TABLE " & tbName & " "
                SqlCmd += " ADD jr_skcode VARCHAR(6) DEFAULT '', "
                SqlCmd += " ADD jr_skkwamok VARCHAR(2) DEFAULT '', "
                SqlCmd += " ADD jr_bohungubun VARCHAR(2) DEFAULT '' "
                Call DB_EXECUTE(myCon, SqlCmd, DbName)
            End If

            ' The index is looked up in the same schema table as the columns. Because the CREATE
            ' branch also defines emrjrindex2, a table built by this method skips this step, and
            ' no duplicate-name ADD INDEX is attempted.
            If IndexExist(dt, "emrjrindex2") = False Then
                SqlCmd = " ALTER TABLE " & tbName & " "
                SqlCmd += " ADD INDEX emrjrindex2(jr_saup, jr_chart, jr_dc) "
                Call DB_EXECUTE(myCon, SqlCmd, DbName)
            End If

            '//2022-09-08 
            If FieldExist(dt, "jr_pulv") = False Then
                SqlCmd = " ALTER TABLE " & tbName & " "
                ' NOT NULL with DEFAULT '' means existing rows receive empty strings when the
                ' columns are added, and later inserts cannot store NULL in these six columns.
                SqlCmd += " ADD jr_pulv VARCHAR(1) NOT NULL DEFAULT '', "
                SqlCmd += " ADD jr_etc21 VARCHAR(255) NOT NULL DEFAULT '', "
                SqlCmd += " ADD jr_etc22 VARCHAR(255) NOT NULL DEFAULT '', "
                SqlCmd += " ADD jr_etc23 VARCHAR(255) NOT NULL DEFAULT '', "
                SqlCmd += " ADD jr_etc24 VARCHAR(255) NOT NULL DEFAULT '', "
                SqlCmd += " ADD jr_etc25 VARCHAR(255) NOT NULL DEFAULT '' "
                Call DB_EXECUTE(myCon, SqlCmd, DbName)
            End If

        Else
            SqlCmd = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' The auto-increment jr_auto is the only primary key, so the descriptive columns do
            ' not have to be unique; emrjrindex serves lookups by them instead. JcCreate's
            ' jc_jrauto is described as a copy of this value.
            SqlCmd += " jr_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SqlCmd += " jr_saup VARCHAR(2) NOT NULL, "          '사업장
            SqlCmd += " jr_weibgu VARCHAR(1) NOT NULL, "        '외래/입원   입원: I, 외래: O
            SqlCmd += " jr_chart VARCHAR(8) NOT NULL, "         '차트번호
            SqlCmd += " jr_yuhyung VARCHAR(2) NOT NULL, "      '서식코드 = 'A1'
            SqlCmd += " jr_jinchal VARCHAR(2) NOT NULL, "       '진찰과(실제 입력되지 않음)
            SqlCmd += " jr_dd VARCHAR(2) NOT NULL, "            '촬영번호
            SqlCmd += " jr_ymd VARCHAR(8) NOT NULL, "           '조회일자
            SqlCmd += " jr_chojae VARCHAR(1) DEFAULT '', "      'EMR 사용: 0:저장안함, 1:임시보관, 2: 완료
            SqlCmd += " jr_yewe VARCHAR(2) DEFAULT '', "        '예외
            SqlCmd += " jr_time VARCHAR(4) DEFAULT '', "        '촬영시간
            SqlCmd += " jr_jy VARCHAR(1) DEFAULT '', "          '장기요양여부(0:장기요양아님, 1:장기요양)
            SqlCmd += " jr_gongje VARCHAR(1) DEFAULT '', "      '공제액여부(외래에서 사용)
            SqlCmd += " jr_gongsang VARCHAR(1) DEFAULT '', "    '공상여부
            SqlCmd += " jr_toyak INTEGER DEFAULT 0, "          '투약구분
            SqlCmd += " jr_chong DOUBLE DEFAULT 0, "           '총량
            SqlCmd += " jr_bon DOUBLE DEFAULT 0, "             '본인부담금
            SqlCmd += " jr_chung DOUBLE DEFAULT 0, "           '공단청구금
            SqlCmd += " jr_bigupyeo DOUBLE DEFAULT 0, "        '비급여금액
            SqlCmd += " jr_gyobu INTEGER DEFAULT 0, "          '교부 (교부횟수: 1,2,3,...)
            SqlCmd += " jr_chongto INTEGER DEFAULT 0, "        '총회차
            SqlCmd += " jr_gigan INTEGER DEFAULT 0, "          'N일간
            SqlCmd += " jr_chktime VARCHAR(4) DEFAULT '', "     'EMR 사용: 사용안함
            SqlCmd += " jr_username VARCHAR(20) DEFAULT '', "   '//작성자  접수자 or 작성자
            '//2009-04-28 추가	
            SqlCmd += " jr_suname VARCHAR(50) DEFAULT '', "    '//수진자명
            SqlCmd += " jr_jumin VARCHAR(48) DEFAULT '', "      '//수진자 주민번호 => 약식자동차트 출력시 사용	
            SqlCmd += " jr_sex VARCHAR(1) DEFAULT '', "         '//성별
            SqlCmd += " jr_age SMALLINT DEFAULT 0, "           '//나이
            SqlCmd += " jr_saupkiho VARCHAR(11) DEFAULT '', "  '//요양기관 기호
            SqlCmd += " jr_jungno VARCHAR(20) DEFAULT '', "    '//진료일련번호
            SqlCmd += " jr_piboname VARCHAR(50) DEFAULT '', "  '//피보험자명	
            SqlCmd += " jr_jongbl VARCHAR(1) DEFAULT '', "     '//전문과목
            '//2009-05-16 추가
            SqlCmd += " jr_kwamok VARCHAR(2) DEFAULT '0', "    '0: 외과, 1: 정신건강의학과
            SqlCmd += " jr_sisulkiho VARCHAR(20) DEFAULT '', " '//의사 자격번호
            '/////////2009-05-22  조영제, 마취제 사후확인제 관련 추가
            SqlCmd += " jr_sjhuhyu VARCHAR(1) DEFAULT '0', "   '조영제: 사후확인제
            SqlCmd += " jr_sjgubun VARCHAR(1) DEFAULT '0', "   '조영제: 사전사후구분
            SqlCmd += " jr_stat VARCHAR(1) DEFAULT '0', "      '마취제: 사후확인제
            SqlCmd += " jr_simsa VARCHAR(1) DEFAULT '0', "     '마취제 심사유무(1: 심사불요)
            SqlCmd += " jr_gongdong VARCHAR(1) DEFAULT '0', "   '마취제 공동판독(0:없음, 1:단독, 2: 공동
            SqlCmd += " jr_caltext VARCHAR(10) DEFAULT '', "   '조사번호
            SqlCmd += " jr_etc1 VARCHAR(255) DEFAULT '', "     '예비1
            SqlCmd += " jr_etc2 VARCHAR(255) DEFAULT '', "     '예비2
            SqlCmd += " jr_etc3 VARCHAR(255) DEFAULT '', "     '예비3
            SqlCmd += " jr_etc4 VARCHAR(255) DEFAULT '', "     '예비4
            SqlCmd += " jr_etc5 VARCHAR(255) DEFAULT '', "     '예비5
            '//20110307 추가
            SqlCmd += " jr_dc VARCHAR(1) NOT NULL DEFAULT '0', "      '1: 공단, 2:산재, 3:TA
            SqlCmd += " jr_vcode VARCHAR(10) DEFAULT '', "     '공단처방코드
            SqlCmd += " jr_np VARCHAR(1) DEFAULT '0', "        '신환여부(1:신환, 0: 구환)
            SqlCmd += " jr_disnumber VARCHAR(20) DEFAULT '', " '상병번호
            SqlCmd += " jr_techongto INTEGER DEFAULT 0, "      '///20200321 추가: 총회차(스캔시 사용)
            '//2018-01-17추가
            SqlCmd += " jr_indate VARCHAR(20) DEFAULT '', "
            SqlCmd += " jr_docdate VARCHAR(20) DEFAULT '', "
            SqlCmd += " jr_update VARCHAR(20) DEFAULT '', "
            SqlCmd += " jr_dcdate VARCHAR(20) DEFAULT '', "
            SqlCmd += " jr_docuser VARCHAR(20) DEFAULT '', "
            SqlCmd += " jr_upuser VARCHAR(20) DEFAULT '', "
            SqlCmd += " jr_dcuser VARCHAR(20) DEFAULT '', "
            SqlCmd += " jr_insign MEDIUMBLOB, "
            SqlCmd += " jr_docsign MEDIUMBLOB, "
            SqlCmd += " jr_upsign MEDIUMBLOB, "
            SqlCmd += " jr_dcsign MEDIUMBLOB, "
            SqlCmd += " jr_incert TEXT, "
            SqlCmd += " jr_doccert TEXT, "
            SqlCmd += " jr_upcert TEXT, "
            SqlCmd += " jr_dccert TEXT, "
            SqlCmd += " jr_etc6 VARCHAR(255) DEFAULT '', "    '예비6
            SqlCmd += " jr_etc7 VARCHAR(255) DEFAULT '', "    '예비7
            SqlCmd += " jr_etc8 VARCHAR(255) DEFAULT '', "    '예비8
            SqlCmd += " jr_etc9 VARCHAR(255) DEFAULT '', "    '예비9
            SqlCmd += " jr_etc10 VARCHAR(255) DEFAULT '', "     '예비10
            SqlCmd += " jr_etc11 VARCHAR(255) DEFAULT '', "     '예비11
            SqlCmd += " jr_etc12 VARCHAR(255) DEFAULT '', "     '예비12
            SqlCmd += " jr_etc13 VARCHAR(255) DEFAULT '', "     '예비13
            SqlCmd += " jr_etc14 VARCHAR(255) DEFAULT '', "     '예비14
            SqlCmd += " jr_etc15 VARCHAR(255) DEFAULT '', "     '예비15
            SqlCmd += " jr_enctype VARCHAR(1) DEFAULT 'Y', "    '//2020-02-10
            SqlCmd += " jr_etc16 VARCHAR(255) DEFAULT '', "
            SqlCmd += " jr_etc17 VARCHAR(255) DEFAULT '', "
            SqlCmd += " jr_etc18 VARCHAR(255) DEFAULT '', "
            SqlCmd += " jr_etc19 VARCHAR(255) DEFAULT '', "
            SqlCmd += " jr_etc20 VARCHAR(255) DEFAULT '', "
            SqlCmd += " jr_birthday VARCHAR(8) DEFAULT '', "
            SqlCmd += " jr_skcode VARCHAR(6) DEFAULT '', "      '//2021-03-13 병원 진료 구분코드
            SqlCmd += " jr_skkwamok VARCHAR(2) DEFAULT '', "
            SqlCmd += " jr_bohungubun VARCHAR(2) DEFAULT '', "
            SqlCmd += " jr_pulv VARCHAR(1) NOT NULL DEFAULT '', "
            SqlCmd += " jr_etc21 VARCHAR(255) NOT NULL DEFAULT '', "
            SqlCmd += " jr_etc22 VARCHAR(255) NOT NULL DEFAULT '', "
            SqlCmd += " jr_etc23 VARCHAR(255) NOT NULL DEFAULT '', "
            SqlCmd += " jr_etc24 VARCHAR(255) NOT NULL DEFAULT '', "
            SqlCmd += " jr_etc25 VARCHAR(255) NOT NULL DEFAULT '', "
            SqlCmd += " PRIMARY KEY ( jr_auto ), "
            ' This index follows the business columns in order and ends with jr_dc. Queries that
            ' filter on a leading subset, such as site, type and chart, can use it.
            SqlCmd += " INDEX emrjrindex ( jr_saup, jr_weibgu, jr_chart, jr_yuhyung, jr_jinchal, jr_dd, jr_ymd, jr_dc ), "
            SqlCmd += " INDEX emrjrindex2 (jr_saup, jr_chart, jr_dc)) "  '20240702
            If WSREC.DBEtc = "4" Then
                SqlCmd += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlCmd, DbName)
            Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' Creates the jc table, whose key starts with jc_jrauto, or converts an older jc table that
    ''' lacks that column. The conversion rebuilds the primary key and then hands further changes to
    ''' jcAlter.
    ''' </summary>
    Public Sub JcCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlCmd As String = ""
        Dim dt As DataTable

        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count Then
            ' jc_jrauto is the marker column. Once it exists, the branch makes no change and
            ' exits, so the key rebuild runs at most once per table.
            If FieldExist(dt, "jc_jrauto") = False Then
                SqlCmd = " ALTER TABLE " & tbName & " "
                ' A table can hold only one primary key, so the old key is dropped in the same
                ' statement before the new one is added at the end of the clause list.
                SqlCmd += " DROP PRIMARY KEY, "
                ' FIRST makes jc_jrauto the first column, matching the position it has in the
                ' CREATE layout.
                SqlCmd += " ADD jc_jrauto DOUBLE NOT NULL FIRST, "
                SqlCmd += " ADD jc_indate VARCHAR(20) DEFAULT '', "
                SqlCmd += " ADD jc_etc1 VARCHAR(255) DEFAULT '', "
                SqlCmd += " ADD jc_etc2 VARCHAR(255) DEFAULT '', "
                SqlCmd += " ADD jc_etc3 VARCHAR(255) DEFAULT '', "
                SqlCmd += " ADD jc_etc4 VARCHAR(255) DEFAULT '', "
                SqlCmd += " ADD jc_etc5 VARCHAR(255) DEFAULT '', "
                ' This rebuilt key begins with jc_jrauto, so rows linked to different jr_auto
                ' values no longer collide on the other key columns.
                SqlCmd += " ADD PRIMARY KEY ( jc_jrauto, jc_saup, jc_weibgu, jc_chart, jc_yuhyung, jc_jinchal, jc_ymd, jc_dup ) "
                Call DB_EXECUTE(myCon, SqlCmd, DbName)
                ' jcAlter runs only on this conversion path, after the ALTER above has already
                ' replaced the key and added the new columns.
                Call jcAlter(myCon, DbName, tbName)
            End If
            Exit Sub
        Else
            SqlCmd = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' The column is DOUBLE while jr_auto is BIGINT. A DOUBLE holds integers exactly up to
            ' 2^53, so copied values match exactly within that range.
            SqlCmd += " jc_jrauto DOUBLE NOT NULL, "  '//jr_auto복사
            SqlCmd += " jc_saup VARCHAR(2) NOT NULL, "          '사업장
            SqlCmd += " jc_weibgu VARCHAR(1) NOT NULL, "        '외래/입원   입원: I, 외래: O
            SqlCmd += " jc_chart VARCHAR(8) NOT NULL, "         '차트번호
            SqlCmd += " jc_yuhyung VARCHAR(2) NOT NULL, "      '서식코드
            SqlCmd += " jc_jinchal VARCHAR(2) NOT NULL, "     '진찰과
            SqlCmd += " jc_dd  VARCHAR(2) NOT NULL, "         '촬영번호
            SqlCmd += " jc_ymd VARCHAR(8) NOT NULL, "         '조회일자
            SqlCmd += " jc_dup INTEGER NOT NULL, "             '오더번호
            SqlCmd += " jc_chgubun VARCHAR(1) DEFAULT '', "    '처방구분(전산, 수기)
            SqlCmd += " jc_spgubun VARCHAR(1) DEFAULT '', "    '조영제/마취제 코드구분
            SqlCmd += " jc_spcode VARCHAR(8) DEFAULT '', "     '조영제/마취제 코드
            SqlCmd += " jc_yscode VARCHAR(8) DEFAULT '', "     '조영제/마취제 사용코드
            SqlCmd += " jc_jydup BIGINT DEFAULT 0, "    '장기요양 복사용 중복번호
            SqlCmd += " jc_chamgo TEXT, "            '참고사항
            SqlCmd += " jc_username VARCHAR(20) DEFAULT '', "     '접수자 or 작성자
            '//2018-03-15 추가
            SqlCmd += " jc_indate VARCHAR(20) DEFAULT '', "
            SqlCmd += " jc_etc1 VARCHAR(255) DEFAULT '', "    '예비1
            SqlCmd += " jc_etc2 VARCHAR(255) DEFAULT '', "    '예비2
            SqlCmd += " jc_etc3 VARCHAR(255) DEFAULT '', "    '예비3
            SqlCmd += " jc_etc4 VARCHAR(255) DEFAULT '', "    '예비4
            SqlCmd += " jc_etc5 VARCHAR(255) DEFAULT '', "    '예비5
            ' jc_ymd is not part of this key. The separate emrjcindex index below lets lookups by
            ' date string avoid a full scan.
            SqlCmd += " PRIMARY KEY ( jc_jrauto, jc_saup, jc_weibgu, jc_chart, jc_yuhyung, jc_jinchal, jc_dd, jc_dup ), "
            SqlCmd += " INDEX emrjcindex ( jc_ymd )) "
            If WSREC.DBEtc = "4" Then
                SqlCmd += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlCmd, DbName)
            Exit Sub
        End If
    End Sub

End Class
