' Five private routines each take an open MySqlConnection plus a database and table name, fetch
' that table's schema through TableSchema_SetDataTable, and, when the lookup yields no rows,
' assemble a CREATE TABLE IF NOT EXISTS statement piece by piece and run it through DB_EXECUTE.
' The ilban, sanghei and so routines also handle a table that already exists: they test the
' fetched schema with FieldExist and issue ALTER TABLE statements to add the version/date columns
' and the enctype column that the current layouts carry. MaCreate and EyeCreate leave an existing
' table untouched. Every CREATE gets an Aria engine clause appended when WSREC.DBEtc is "4";
' otherwise no ENGINE clause is sent and the server's default engine applies.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

#Region " 자동접수 신관,구관 테이블 생성 "

    ''' <summary>
    ''' Creates the ma table only when it is absent; there is no upgrade branch, so a column added
    ''' to this list reaches new databases only, and an existing table keeps its old layout.
    ''' </summary>
    Private Sub MaCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        ' The schema is read once up front and its row count decides the path: zero rows is taken
        ' to mean the table does not exist yet.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            ' DbName and tbName are spliced into the SQL text as-is, without quoting, so callers
            ' must pass plain identifiers; IF NOT EXISTS makes the statement harmless if the table
            ' appeared after the schema lookup.
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' Each fragment starts with a space and every column ends with ", ", so fragments join
            ' into valid SQL; a column removed or added must keep that pattern, and the last piece
            ' before PRIMARY KEY must still end in a comma.
            Query += " ma_ymd VARCHAR(8)NOT NULL, "
            Query += " ma_chart VARCHAR(8) NOT NULL, "
            Query += " ma_num VARCHAR(3) NOT NULL, "

            Query += " ma_suname VARCHAR(50) DEFAULT '', "
            Query += " ma_jumin VARCHAR(48) DEFAULT '', "
            Query += " ma_printymd VARCHAR(8) DEFAULT '', "
            Query += " ma_printtime VARCHAR(4) DEFAULT '', "
            Query += " ma_pca VARCHAR(1) DEFAULT '', "

            ' ma_d1 through ma_d130 are 130 identical VARCHAR(80) columns with empty-string
            ' defaults, so a row inserted with only the key columns has all of them set to ''.
            Query += " ma_d1 VARCHAR(80) DEFAULT '', "
            Query += " ma_d2 VARCHAR(80) DEFAULT '', "
            Query += " ma_d3 VARCHAR(80) DEFAULT '', "
            Query += " ma_d4 VARCHAR(80) DEFAULT '', "
            Query += " ma_d5 VARCHAR(80) DEFAULT '', "
            Query += " ma_d6 VARCHAR(80) DEFAULT '', "
            Query += " ma_d7 VARCHAR(80) DEFAULT '', "
            Query += " ma_d8 VARCHAR(80) DEFAULT '', "
            Query += " ma_d9 VARCHAR(80) DEFAULT '', "
            Query += " ma_d10 VARCHAR(80) DEFAULT '', "
            Query += " ma_d11 VARCHAR(80) DEFAULT '', "
            Query += " ma_d12 VARCHAR(80) DEFAULT '', "
            Query += " ma_d13 VARCHAR(80) DEFAULT '', "
            Query += " ma_d14 VARCHAR(80) DEFAULT '', "
            Query += " ma_d15 VARCHAR(80) DEFAULT '', "
            Query += " ma_d16 VARCHAR(80) DEFAULT '', "
            Query += " ma_d17 VARCHAR(80) DEFAULT '', "
            Query += " ma_d18 VARCHAR(80) DEFAULT '', "
            Query += " ma_d19 VARCHAR(80) DEFAULT '', "
            Query += " ma_d20 VARCHAR(80) DEFAULT '', "
            Query += " ma_d21 VARCHAR(80) DEFAULT '', "
            Query += " ma_d22 VARCHAR(80) DEFAULT '', "
            Query += " ma_d23 VARCHAR(80) DEFAULT '', "
            Query += " ma_d24 VARCHAR(80) DEFAULT '', "
            Query += " ma_d25 VARCHAR(80) DEFAULT '', "
            Query += " ma_d26 VARCHAR(80) DEFAULT '', "
            Query += " ma_d27 VARCHAR(80) DEFAULT '', "
            Query += " ma_d28 VARCHAR(80) DEFAULT '', "
            Query += " ma_d29 VARCHAR(80) DEFAULT '', "
            Query += " ma_d30 VARCHAR(80) DEFAULT '', "
            Query += " ma_d31 VARCHAR(80) DEFAULT '', "
            Query += " ma_d32 VARCHAR(80) DEFAULT '', "
            Query += " ma_d33 VARCHAR(80) DEFAULT '', "
            Query += " ma_d34 VARCHAR(80) DEFAULT '', "
            Query += " ma_d35 VARCHAR(80) DEFAULT '', "
            Query += " ma_d36 VARCHAR(80) DEFAULT '', "
            Query += " ma_d37 VARCHAR(80) DEFAULT '', "
            Query += " ma_d38 VARCHAR(80) DEFAULT '', "
            Query += " ma_d39 VARCHAR(80) DEFAULT '', "
            Query += " ma_d40 VARCHAR(80) DEFAULT '', "
            Query += " ma_d41 VARCHAR(80) DEFAULT '', "
            Query += " ma_d42 VARCHAR(80) DEFAULT '', "
            Query += " ma_d43 VARCHAR(80) DEFAULT '', "
            Query += " ma_d44 VARCHAR(80) DEFAULT '', "
            Query += " ma_d45 VARCHAR(80) DEFAULT '', "
            Query += " ma_d46 VARCHAR(80) DEFAULT '', "
            Query += " ma_d47 VARCHAR(80) DEFAULT '', "
            Query += " ma_d48 VARCHAR(80) DEFAULT '', "
            Query += " ma_d49 VARCHAR(80) DEFAULT '', "
            Query += " ma_d50 VARCHAR(80) DEFAULT '', "
            Query += " ma_d51 VARCHAR(80) DEFAULT '', "
            Query += " ma_d52 VARCHAR(80) DEFAULT '', "
            Query += " ma_d53 VARCHAR(80) DEFAULT '', "
            Query += " ma_d54 VARCHAR(80) DEFAULT '', "
            Query += " ma_d55 VARCHAR(80) DEFAULT '', "
            Query += " ma_d56 VARCHAR(80) DEFAULT '', "
            Query += " ma_d57 VARCHAR(80) DEFAULT '', "
            Query += " ma_d58 VARCHAR(80) DEFAULT '', "
            Query += " ma_d59 VARCHAR(80) DEFAULT '', "
            Query += " ma_d60 VARCHAR(80) DEFAULT '', "
            Query += " ma_d61 VARCHAR(80) DEFAULT '', "
            Query += " ma_d62 VARCHAR(80) DEFAULT '', "
            Query += " ma_d63 VARCHAR(80) DEFAULT '', "
            Query += " ma_d64 VARCHAR(80) DEFAULT '', "
            Query += " ma_d65 VARCHAR(80) DEFAULT '', "
            Query += " ma_d66 VARCHAR(80) DEFAULT '', "
            Query += " ma_d67 VARCHAR(80) DEFAULT '', "
            Query += " ma_d68 VARCHAR(80) DEFAULT '', "
            Query += " ma_d69 VARCHAR(80) DEFAULT '', "
            Query += " ma_d70 VARCHAR(80) DEFAULT '', "
            Query += " ma_d71 VARCHAR(80) DEFAULT '', "
            Query += " ma_d72 VARCHAR(80) DEFAULT '', "
            Query += " ma_d73 VARCHAR(80) DEFAULT '', "
            Query += " ma_d74 VARCHAR(80) DEFAULT '', "
            Query += " ma_d75 VARCHAR(80) DEFAULT '', "
            Query += " ma_d76 VARCHAR(80) DEFAULT '', "
            Query += " ma_d77 VARCHAR(80) DEFAULT '', "
            Query += " ma_d78 VARCHAR(80) DEFAULT '', "
            Query += " ma_d79 VARCHAR(80) DEFAULT '', "
            Query += " ma_d80 VARCHAR(80) DEFAULT '', "
            Query += " ma_d81 VARCHAR(80) DEFAULT '', "
            Query += " ma_d82 VARCHAR(80) DEFAULT '', "
            Query += " ma_d83 VARCHAR(80) DEFAULT '', "
            Query += " ma_d84 VARCHAR(80) DEFAULT '', "
            Query += " ma_d85 VARCHAR(80) DEFAULT '', "
            Query += " ma_d86 VARCHAR(80) DEFAULT '', "
            Query += " ma_d87 VARCHAR(80) DEFAULT '', "
            Query += " ma_d88 VARCHAR(80) DEFAULT '', "
            Query += " ma_d89 VARCHAR(80) DEFAULT '', "
            Query += " ma_d90 VARCHAR(80) DEFAULT '', "
            Query += " ma_d91 VARCHAR(80) DEFAULT '', "
            Query += " ma_d92 VARCHAR(80) DEFAULT '', "
            Query += " ma_d93 VARCHAR(80) DEFAULT '', "
            Query += " ma_d94 VARCHAR(80) DEFAULT '', "
            Query += " ma_d95 VARCHAR(80) DEFAULT '', "
            Query += " ma_d96 VARCHAR(80) DEFAULT '', "
            Query += " ma_d97 VARCHAR(80) DEFAULT '', "
            Query += " ma_d98 VARCHAR(80) DEFAULT '', "
            Query += " ma_d99 VARCHAR(80) DEFAULT '', "
            Query += " ma_d100 VARCHAR(80) DEFAULT '', "
            Query += " ma_d101 VARCHAR(80) DEFAULT '', "
            Query += " ma_d102 VARCHAR(80) DEFAULT '', "
            Query += " ma_d103 VARCHAR(80) DEFAULT '', "
            Query += " ma_d104 VARCHAR(80) DEFAULT '', "
            Query += " ma_d105 VARCHAR(80) DEFAULT '', "
            Query += " ma_d106 VARCHAR(80) DEFAULT '', "
            Query += " ma_d107 VARCHAR(80) DEFAULT '', "
            Query += " ma_d108 VARCHAR(80) DEFAULT '', "
            Query += " ma_d109 VARCHAR(80) DEFAULT '', "
            Query += " ma_d110 VARCHAR(80) DEFAULT '', "
            Query += " ma_d111 VARCHAR(80) DEFAULT '', "
            Query += " ma_d112 VARCHAR(80) DEFAULT '', "
            Query += " ma_d113 VARCHAR(80) DEFAULT '', "
            Query += " ma_d114 VARCHAR(80) DEFAULT '', "
            Query += " ma_d115 VARCHAR(80) DEFAULT '', "
            Query += " ma_d116 VARCHAR(80) DEFAULT '', "
            Query += " ma_d117 VARCHAR(80) DEFAULT '', "
            Query += " ma_d118 VARCHAR(80) DEFAULT '', "
            Query += " ma_d119 VARCHAR(80) DEFAULT '', "
            Query += " ma_d120 VARCHAR(80) DEFAULT '', "
            Query += " ma_d121 VARCHAR(80) DEFAULT '', "
            Query += " ma_d122 VARCHAR(80) DEFAULT '', "
            Query += " ma_d123 VARCHAR(80) DEFAULT '', "
            Query += " ma_d124 VARCHAR(80) DEFAULT '', "
            Query += " ma_d125 VARCHAR(80) DEFAULT '', "
            Query += " ma_d126 VARCHAR(80) DEFAULT '', "
            Query += " ma_d127 VARCHAR(80) DEFAULT '', "
            Query += " ma_d128 VARCHAR(80) DEFAULT '', "
            Query += " ma_d129 VARCHAR(80) DEFAULT '', "
            Query += " ma_d130 VARCHAR(80) DEFAULT '', "

            Query += " ma_xray VARCHAR(255) DEFAULT '', "
            Query += " ma_sim VARCHAR(255) DEFAULT '', "
            Query += " ma_cho VARCHAR(255) DEFAULT '', "
            Query += " ma_c VARCHAR(5) DEFAULT '', "
            Query += " ma_mak VARCHAR(5) DEFAULT '', "
            Query += " ma_hohup VARCHAR(5) DEFAULT '', "
            Query += " ma_hulap VARCHAR(6) DEFAULT '', "
            Query += " ma_tooth VARCHAR(1) DEFAULT '', "
            Query += " ma_gsin VARCHAR(1) DEFAULT '', "
            Query += " ma_gae VARCHAR(5) DEFAULT '', "
            Query += " ma_mod VARCHAR(1) DEFAULT '', "
            Query += " ma_tmd VARCHAR(5) DEFAULT '', "
            Query += " ma_gil VARCHAR(255) DEFAULT '', "
            Query += " ma_sumachi VARCHAR(255) DEFAULT '', "
            Query += " ma_drug VARCHAR(255) DEFAULT '', "
            Query += " ma_state VARCHAR(1) DEFAULT '', "
            Query += " ma_junto VARCHAR(255) DEFAULT '', "
            Query += " ma_chamgo VARCHAR(255) DEFAULT '', "
            Query += " ma_machi VARCHAR(255) DEFAULT '', "
            Query += " ma_iv VARCHAR(255) DEFAULT '', "
            Query += " ma_load VARCHAR(255) DEFAULT '', "
            Query += " ma_fen VARCHAR(10) DEFAULT '', "
            Query += " ma_ke VARCHAR(10) DEFAULT '', "
            Query += " ma_ond VARCHAR(10) DEFAULT '', "
            Query += " ma_flow VARCHAR(10) DEFAULT '', "
            Query += " ma_bol VARCHAR(10) DEFAULT '', "
            Query += " ma_lock VARCHAR(10) DEFAULT '', "
            Query += " ma_total VARCHAR(10) DEFAULT '', "
            Query += " ma_tong VARCHAR(1) DEFAULT '', "
            Query += " ma_pcasu VARCHAR(10) DEFAULT '', "
            Query += " ma_bu VARCHAR(1) DEFAULT '', "
            Query += " ma_kwangae VARCHAR(1) DEFAULT '', "
            Query += " ma_piboname VARCHAR(50) DEFAULT '', "
            Query += " ma_madoctor VARCHAR(10) DEFAULT '', "
            Query += " ma_user VARCHAR(10) DEFAULT '', "

            Query += " ma_etc1 VARCHAR(255) DEFAULT '', "
            Query += " ma_etc2 VARCHAR(255) DEFAULT '', "
            Query += " ma_etc3 VARCHAR(255) DEFAULT '', "
            Query += " ma_etc4 VARCHAR(255) DEFAULT '', "
            Query += " ma_etc5 VARCHAR(255) DEFAULT '', "

            ' The primary key is the three-column tuple, so one row exists per ma_ymd, ma_chart
            ' and ma_num combination; inserting the same three values twice fails with a
            ' duplicate-key error.
            Query += " PRIMARY KEY ( ma_ymd, ma_chart, ma_num ), "
            ' A secondary index literally named "name" covers the same columns in the order
            ' ma_ymd, ma_num, ma_chart, which serves lookups that filter on ma_ymd and ma_num
            ' without ma_chart.
            Query += " INDEX name ( ma_ymd, ma_num, ma_chart )) "

            ' Table options must follow the closing parenthesis of the column list, which is why
            ' this clause is appended only after the index line; Transactional=0 makes the Aria
            ' table non-transactional.
            If WSREC.DBEtc = "4" Then Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

#End Region

#Region " 일반실손명세서 테이블 생성 "

    ''' <summary>
    ''' Creates the ilban table when absent; when it already exists, brings an older layout up to
    ''' date by adding missing columns instead of recreating it, so stored rows are kept.
    ''' </summary>
    Private Sub ilbanCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query += " ilban_num VARCHAR(10) NOT NULL, "                '  시퀀스번호 
            Query += " ilban_chartnum VARCHAR(8) DEFAULT '', "
            Query += " ilban_ymd VARCHAR(8) DEFAULT '', "               '  진료일자 
            Query += " ilban_saupkiho VARCHAR(2) DEFAULT '', "          '  사업장기호
            Query += " ilban_suname VARCHAR(50) DEFAULT '', "           '  수진자명
            Query += " ilban_sujumin VARCHAR(48) DEFAULT '', "          '  수진자주민
            Query += " ilban_sutel VARCHAR(15) DEFAULT '', "            '  수진자전화
            Query += " ilban_supost VARCHAR(6) DEFAULT '', "            '  수진자우편
            Query += " ilban_subunji VARCHAR(100) DEFAULT '', "         '  수진자주소
            Query += " ilban_balymd VARCHAR(8) DEFAULT '', "            '  발행일자
            Query += " ilban_check VARCHAR(1) DEFAULT '', "             '  출력여부
            Query += " ilban_chugacheck VARCHAR(1) DEFAULT '', "        '  출력여부
            Query += " ilban_byongname TEXT, "                          '  진단명
            Query += " ilban_chiryo TEXT, "                             '  진료내역
            Query += " ilban_bigo TEXT, "                               '  비고(기호설명)
            Query += " ilban_yong VARCHAR(15) DEFAULT '', "             '  용도
            Query += " ilban_balhang VARCHAR(8) DEFAULT '', "           '  발행항목
            Query += " ilban_meonheo VARCHAR(10) DEFAULT '', "          '  면허번호
            Query += " ilban_doctorname VARCHAR(10) DEFAULT '', "       '  의사성명
            Query += " ilban_username VARCHAR(20) DEFAULT '', "         '  입력자
            Query += " ilban_yuhyung VARCHAR(2) DEFAULT '', "           '  의료형태
            Query += " ilban_skcode1 VARCHAR(10) DEFAULT '', "          '  진단명코드
            Query += " ilban_skcode2 VARCHAR(10) DEFAULT '', "          '  진단명코드
            Query += " ilban_skcode3 VARCHAR(10) DEFAULT '', "          '  진단명코드
            Query += " ilban_skcode4 VARCHAR(10) DEFAULT '', "          '  진단명코드
            Query += " ilban_skcode5 VARCHAR(10) DEFAULT '', "          '  진단명코드
            Query += " ilban_skcode6 VARCHAR(10) DEFAULT '', "          '  진단명코드
            Query += " ilban_skcode7 VARCHAR(10) DEFAULT '', "          '  진단명코드
            Query += " ilban_skcode8 VARCHAR(10) DEFAULT '', "          '  진단명코드
            Query += " ilban_skcode9 VARCHAR(10) DEFAULT '', "          '  진단명코드
            Query += " ilban_skcode10 VARCHAR(10) DEFAULT '', "          '  진단명코드
            ' ilban_version, ilban_ibymd and ilban_teymd are NOT NULL with no default, so an
            ' insert that omits them fails under strict SQL mode.
            Query += " ilban_version VARCHAR(8) NOT NULL, "
            Query += " ilban_ibymd VARCHAR(8) NOT NULL, "
            Query += " ilban_teymd VARCHAR(8) NOT NULL, "
            ' Rows inserted without an ilban_enctype value get 'Y'.
            Query += " ilban_enctype VARCHAR(1) DEFAULT 'Y', "          '  암호화기준
            Query += " PRIMARY KEY ( ilban_num ), "
            Query += " INDEX name ( ilban_num, ilban_chartnum )) "

            If WSREC.DBEtc = "4" Then Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Query, DbName)
        Else
            ' Reached only when the schema lookup returned rows; each of the two checks below runs
            ' independently, so an old table can receive both ALTER statements in one call,
            ' version columns first.
            Dim VersionExist As Boolean
            VersionExist = FieldExist(dt, "ilban_version")
            If VersionExist = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Because the new column is NOT NULL with DEFAULT '2015', every row already in the
                ' table is filled with '2015' when the column is added.
                Query += " ADD ilban_version VARCHAR(8) NOT NULL DEFAULT '2015', "
                Query += " ADD ilban_ibymd VARCHAR(8) NOT NULL, "
                Query += " ADD ilban_teymd VARCHAR(8) NOT NULL "
                DB_EXECUTE(myCon, Query, DbName)
            End If

            ' The same dt fetched before the first ALTER is reused; this still works because the
            ' first ALTER touches only the version and date columns, never ilban_enctype.
            Dim EncTypeExist As Boolean
            EncTypeExist = FieldExist(dt, "ilban_enctype")
            If EncTypeExist = False Then
                Query = " ALTER TABLE " & tbName & " "
                ' Adding the column with DEFAULT 'Y' marks every existing row 'Y' as well as
                ' future inserts that omit it.
                Query += " ADD ilban_enctype VARCHAR(1) DEFAULT 'Y', "
                ' In the same statement ilban_sujumin is changed to VARCHAR(48) NOT NULL, matching
                ' the width used by the create path.
                Query += " MODIFY ilban_sujumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, Query, DbName)
            End If
        End If
    End Sub

#End Region

#Region " 실손청구명세서 테이블 생성 "

    ''' <summary>
    ''' Creates the sanghei table when absent and otherwise upgrades it in place, following the same
    ''' two-step version-then-enctype sequence as ilbanCreate.
    ''' </summary>
    Private Sub SangheiCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query += " sanghei_num VARCHAR(10) NOT NULL, "                      '  시퀀스번호 
            Query += " sanghei_chartnum VARCHAR(8) DEFAULT '', "                '  등록번호
            Query += " sanghei_ymd VARCHAR(8) DEFAULT '', "                     '  진료일자 
            Query += " sanghei_saupkiho VARCHAR(2) DEFAULT '', "                '  사업장기호
            Query += " sanghei_suname VARCHAR(50) DEFAULT '', "                 '  수진자명
            Query += " sanghei_sujumin VARCHAR(48) DEFAULT '', "                '  수진자주민
            Query += " sanghei_sutel VARCHAR(15) DEFAULT '', "                  '  수진자전화
            Query += " sanghei_supost VARCHAR(6) DEFAULT '', "                  '  수진자우편
            Query += " sanghei_subunji VARCHAR(100) DEFAULT '', "               '  수진자주소
            Query += " sanghei_dongban VARCHAR(10) DEFAULT '', "                '  동반가족
            Query += " sanghei_sangheiymd VARCHAR(8) DEFAULT '', "              '  청구일자
            Query += " sanghei_check VARCHAR(1) DEFAULT '', "                   '  출력여부
            Query += " sanghei_byongname TEXT, "                                '  진단명
            Query += " sanghei_cause TEXT, "                                    '  요양개시일 이전부터 있었던 질병여부 및 그 증상
            Query += " sanghei_symptom TEXT, "                                  '  진찰경과
            Query += " sanghei_so1 VARCHAR(100) DEFAULT '', "                   '  소견서1
            Query += " sanghei_so2 VARCHAR(100) DEFAULT '', "                   '  소견서2
            Query += " sanghei_so3 VARCHAR(100) DEFAULT '', "                   '  소견서3
            Query += " sanghei_so4 VARCHAR(100) DEFAULT '', "                   '  소견서4
            Query += " sanghei_so5 VARCHAR(100) DEFAULT '', "                   '  소견서5
            Query += " sanghei_gigan VARCHAR(8) DEFAULT '', "                   '  입퇴원기간(입원기간)
            Query += " sanghei_gigancheck VARCHAR(6) DEFAULT '', "              '  입퇴원기간(출력구분)
            Query += " sanghei_chiryo1 VARCHAR(100) DEFAULT '', "               '  방문일수
            Query += " sanghei_chiryo2 VARCHAR(100) DEFAULT '', "               '  총투여일수
            Query += " sanghei_bigo TEXT, "                                     '  비고(기호설명)
            Query += " sanghei_balhang VARCHAR(8) DEFAULT '', "                 '  발행항목
            Query += " sanghei_meonheo VARCHAR(10) DEFAULT '', "                '  면허번호
            Query += " sanghei_doctorname VARCHAR(10) DEFAULT '', "             '  의사성명
            Query += " sanghei_yuhyung VARCHAR(2) DEFAULT '', "                 '  의료형태
            Query += " sanghei_username VARCHAR(20) DEFAULT '', "               '  입력자
            Query += " sanghei_skcode1 VARCHAR(10) DEFAULT '', "                '  진단명코드
            Query += " sanghei_skcode2 VARCHAR(10) DEFAULT '', "                '  진단명코드
            Query += " sanghei_skcode3 VARCHAR(10) DEFAULT '', "                '  진단명코드
            Query += " sanghei_skcode4 VARCHAR(10) DEFAULT '', "                '  진단명코드
            Query += " sanghei_skcode5 VARCHAR(10) DEFAULT '', "                '  진단명코드
            Query += " sanghei_skcode6 VARCHAR(10) DEFAULT '', "                '  진단명코드
            Query += " sanghei_skcode7 VARCHAR(10) DEFAULT '', "                '  진단명코드
            Query += " sanghei_skcode8 VARCHAR(10) DEFAULT '', "                '  진단명코드
            Query += " sanghei_skcode9 VARCHAR(10) DEFAULT '', "                '  진단명코드
            Query += " sanghei_skcode10 VARCHAR(10) DEFAULT '', "               '  진단명코드
            Query += " sanghei_version VARCHAR(8) NOT NULL, "
            Query += " sanghei_ibymd VARCHAR(8) NOT NULL, "
            Query += " sanghei_teymd VARCHAR(8) NOT NULL, "
            ' A table created here has sanghei_enctype and a 48-wide sanghei_sujumin already, so the
            ' upgrade branch, which adds that column and widens sanghei_sujumin, never reaches it.
            Query += " sanghei_enctype VARCHAR(1) DEFAULT 'Y', "
            Query += " PRIMARY KEY ( sanghei_num ), "
            ' The "name" index spans four columns in the order num, chartnum, ymd, saupkiho, wider
            ' than the ilban table's two-column index.
            Query += " INDEX name ( sanghei_num, sanghei_chartnum, sanghei_ymd, sanghei_saupkiho )) "

            If WSREC.DBEtc = "4" Then Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Query, DbName)
        Else
            ' Existing tables missing sanghei_version get the three version/date columns, with
            ' every stored row receiving '2015' as its version.
            Dim VersionExist As Boolean
            VersionExist = FieldExist(dt, "sanghei_version")
            If VersionExist = False Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query += " ADD sanghei_version VARCHAR(8) NOT NULL DEFAULT '2015', "
                Query += " ADD sanghei_ibymd VARCHAR(8) NOT NULL, "
                Query += " ADD sanghei_teymd VARCHAR(8) NOT NULL "
                DB_EXECUTE(myCon, Query, DbName)
            End If

            ' Both checks read the schema captured before any ALTER ran, so adding the version
            ' columns does not affect whether sanghei_enctype is seen as missing.
            Dim EncTypeExist As Boolean
            EncTypeExist = FieldExist(dt, "sanghei_enctype")
            If EncTypeExist = False Then
                Query = " ALTER TABLE " & tbName & " "
                Query += " ADD sanghei_enctype VARCHAR(1) DEFAULT 'Y', "
                Query += " MODIFY sanghei_sujumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, Query, DbName)
            End If
        End If
    End Sub

#End Region

#Region " 소견서관리 테이블 생성 "

    ''' <summary>
    ''' Creates the so table when absent; an existing table is only checked for so_enctype, since
    ''' there are no version columns in this layout.
    ''' </summary>
    Private Sub SogoenCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            Query = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query += " so_num VARCHAR(10) NOT NULL, "           '  시퀀스번호 
            Query += " so_chartnum VARCHAR(8) DEFAULT '', "     '  등록번호
            ' so_gubun is NOT NULL with no default and forms part of the primary key, so every
            ' insert must supply it.
            Query += " so_gubun VARCHAR(4) NOT NULL, "          '  구분
            Query += " so_chymd VarChar(8) DEFAULT '', "        '  출력일자
            Query += " so_suname VARCHAR(50) DEFAULT '', "      '  수진자명
            Query += " so_sujumin VARCHAR(48) DEFAULT '', "     '  수진자주민
            Query += " so_sutel VARCHAR(15) DEFAULT '', "       '  수진자전화
            Query += " so_supost VARCHAR(6) DEFAULT '', "       '  수진자우편
            Query += " so_subunji VARCHAR(100) DEFAULT '', "    '  수진자주소
            Query += " so_fromymd VARCHAR(8) DEFAULT '', "      '  시작일자
            Query += " so_toymd VARCHAR(8) DEFAULT '', "        '  종료일자
            Query += " so_kwamok VARCHAR(2) DEFAULT '', "       '  전문과목
            Query += " so_byongname TEXT, "                     '  병명
            Query += " so_views TEXT, "                         '  소견/기간
            Query += " so_edi VARCHAR(1) DEFAULT '', "          '  전산전송여부
            Query += " so_balhang VARCHAR(8) DEFAULT '', "      '  발행항목
            Query += " so_meonheo VARCHAR(10) DEFAULT '', "     '  면허번호
            Query += " so_doctorname VARCHAR(10) DEFAULT '', "  '  의사성명
            Query += " so_jinchal VARCHAR(2) DEFAULT '', "      '  진찰과목
            Query += " so_user VARCHAR(10) DEFAULT '', "        '  입력자
            Query += " so_code1 VARCHAR(10) DEFAULT '', "       '  진단명코드
            Query += " so_code2 VARCHAR(10) DEFAULT '', "       '  진단명코드
            Query += " so_code3 VARCHAR(10) DEFAULT '', "       '  진단명코드
            Query += " so_code4 VARCHAR(10) DEFAULT '', "       '  진단명코드
            Query += " so_code5 VARCHAR(10) DEFAULT '', "       '  진단명코드
            Query += " so_code6 VARCHAR(10) DEFAULT '', "       '  진단명코드
            Query += " so_code7 VARCHAR(10) DEFAULT '', "       '  진단명코드
            Query += " so_code8 VARCHAR(10) DEFAULT '', "       '  진단명코드
            Query += " so_code9 VARCHAR(10) DEFAULT '', "       '  진단명코드
            Query += " so_code10 VARCHAR(10) DEFAULT '', "      '  진단명코드
            Query += " so_check VARCHAR(1) DEFAULT '', "        '  출력여부
            Query += " so_enctype VARCHAR(1) DEFAULT 'Y', "     '  암호화기준
            ' With the key (so_gubun, so_num), the same so_num may appear once under each distinct
            ' so_gubun; for example, so_num '1' can exist under two different so_gubun values but
            ' not twice under the same one.
            Query += " PRIMARY KEY(so_gubun , so_num), "
            Query += " INDEX name(so_num,so_chartnum)) "

            If WSREC.DBEtc = "4" Then Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Query, DbName)
        Else
            ' A missing so_enctype triggers one ALTER that adds it with default 'Y', so existing
            ' rows become 'Y', and sets so_sujumin to VARCHAR(48) NOT NULL.
            Dim EncTypeExist As Boolean
            EncTypeExist = FieldExist(dt, "so_enctype")
            If EncTypeExist = False Then
                Query = " ALTER TABLE " & tbName & " "
                Query += " ADD so_enctype VARCHAR(1) DEFAULT 'Y', "
                Query += " MODIFY so_sujumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, Query, DbName)
            End If
        End If
    End Sub

#End Region

#Region " 안과정보 테이블 생성 "

    ''' <summary>
    ''' Creates the eye table only when absent; like MaCreate, it has no upgrade branch, so schema
    ''' changes here never reach an existing table.
    ''' </summary>
    Private Sub EyeCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' All columns other than eye_num default to '', so a row can be inserted with only eye_num
        ' and filled in later.
        If dt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query += " eye_num VARCHAR(10) NOT NULL, "           '  시퀀스번호
            Query += " eye_chart VARCHAR(8) DEFAULT '', "        '  등록번호
            Query += " eye_yuhyung VARCHAR(2) DEFAULT '', "      '  의료형태
            Query += " eye_suname VARCHAR(50) DEFAULT '', "      '  수진자명
            Query += " eye_jinchal VARCHAR(2) DEFAULT '', "      '  진찰과목
            Query += " eye_gumymd VARCHAR(8) DEFAULT '', "       '  검진일자 
            Query += " eye_balymd VARCHAR(8) DEFAULT '', "                '  발행일자
            Query += " eye_rvision VARCHAR(3) DEFAULT '', "      '  우안시력
            Query += " eye_lvision VARCHAR(3) DEFAULT '', "      '  좌안시력
            Query += " eye_rap VARCHAR(3) DEFAULT '', "          '  우안안압
            Query += " eye_lap VARCHAR(3) DEFAULT '', "          '  좌안안압
            Query += " eye_sisincolor VARCHAR(1) DEFAULT '', "   '  사시정보 눈의 색 0:정상 L:좌측 R:우측 V:내사시 X:외사시
            Query += " eye_sisinleftcd VARCHAR(10) DEFAULT '', "          '  사시정보 좌측 코드
            Query += " eye_sisinrightcd VARCHAR(10) DEFAULT '', "          '  사시정보 우측 코드
            Query += " eye_sisinline VARCHAR(20) DEFAULT '', "            '  사시정보 눈매불량
            Query += " eye_sisinkita VARCHAR(1) DEFAULT '', "            '  사시정보 기타
            Query += " eye_hwangloss VARCHAR(10) DEFAULT '', "           '  황반부병리 및 황반부변성병리 황반부 손상
            Query += " eye_hwangblood VARCHAR(10) DEFAULT '', "           '  황반부병리 및 황반부변성병리 황반부 출혈
            Query += " eye_hwangkita VARCHAR(1) DEFAULT '', "            '  황반부병리 및 황반부변성병리 기타
            Query += " eye_hwangchim VARCHAR(255) DEFAULT '', "          '  황반부병리 및 황반부변성병리 황반부 침착물
            Query += " eye_hwangcolor VARCHAR(255) DEFAULT '', "          '  황반부병리 및 황반부변성병리 황반부 색소변화
            Query += " eye_mangsize VARCHAR(20) DEFAULT '', "             '  망막박리 또는 열공병리 유리체 증상 망막박리 크기
            Query += " eye_manghyulchak VARCHAR(1) DEFAULT '', "         '  망막박리 또는 열공병리 유리체 증상 유리체 출혈
            Query += " eye_mangclose VARCHAR(1) DEFAULT '', "            '  망막박리 또는 열공병리 망막박리 및 열공 부근
            Query += " eye_mangjiksun VARCHAR(30) DEFAULT '', "          '  망막박리 또는 열공병리 망막박리 및 열공 직선영역
            Query += " eye_mangsahang VARCHAR(30) DEFAULT '', "          '  망막박리 또는 열공병리 망막박리 및 열공 시상하방
            Query += " eye_mangbang VARCHAR(1) DEFAULT '', "             '  망막박리 또는 열공병리 망막박리 및 열공 방향성
            Query += " eye_mangblood VARCHAR(20) DEFAULT '', "           '  망막박리 또는 열공병리 망막박리 및 열공 출혈
            Query += " eye_mangsoblood VARCHAR(20) DEFAULT '', "         '  망막박리 또는 열공병리 망막박리 및 열공 소량출혈
            Query += " eye_mangcho VARCHAR(20) DEFAULT '', "             '  망막박리 또는 열공병리 망막박리 및 열공 발생초기
            Query += " eye_mangsinblood VARCHAR(20) DEFAULT '', "        '  망막박리 또는 열공병리 망막박리 및 열공 신생혈관
            Query += " eye_junsam VARCHAR(255) DEFAULT '', "             '  안구조직 전삼출양상
            Query += " eye_junchim VARCHAR(255) DEFAULT '', "            '  안구조직 전침착물
            Query += " eye_junbujong VARCHAR(255) DEFAULT '', "          '  안구조직 전부의 부종
            Query += " eye_junkita VARCHAR(60) DEFAULT '', "             '  안구조직 기타
            Query += " eye_jindan VARCHAR(255) DEFAULT '', "             '  병명및견해 병명
            Query += " eye_chiryo VARCHAR(255) DEFAULT '', "             '  병명및견해 치료사항
            Query += " eye_yongdo VARCHAR(2) DEFAULT '', "               '  병명및견해 의료용도
            Query += " eye_username VARCHAR(20) DEFAULT '', "            '  입력자 
            ' eye_num alone is the primary key, so the eye_num plus eye_chart index adds eye_chart
            ' as a second column for lookups on both values.
            Query += " PRIMARY KEY ( eye_num ), "
            Query += " INDEX  name( eye_num, eye_chart )) "

            If WSREC.DBEtc = "4" Then Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

#End Region

End Class
