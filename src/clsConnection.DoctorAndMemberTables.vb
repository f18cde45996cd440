' Creates or upgrades MySQL/MariaDB tables for doctors, users, program entries, settings and
' several code and score lists, each from its own Create routine taking a connection, schema name
' and table name. Every routine first reads the table's schema with TableSchema_SetDataTable. An
' empty result is taken to mean the table is missing, so a full CREATE TABLE is built and run
' through DB_EXECUTE. For DoctorCreate, MemberCreate, EdCreate and SdrCreate, a non-empty result
' instead triggers ALTER steps, each guarded by one column check so that reruns skip steps already
' applied. When WSREC.DBEtc is "4", the CREATE statements gain Aria engine options.
Option Strict Off
Option Explicit On

Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.SheetView
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Editors
Imports DevComponents.DotNetBar.Controls

Partial Public Class clsConnection


    ''' <summary>
    ''' Ensures the doctor table exists with every column, keyed by (doctor_code, doctor_ymd), so
    ''' one code can hold one row per 8-character date.
    ''' </summary>
    Public Sub DoctorCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String = ""
        '
        Dim arDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        ' A non-empty schema means the table exists and may only need upgrading; an empty one
        ' sends control to the CREATE branch.
        If arDt.Rows.Count <> 0 Then
            ' doctor_kind is the only column checked, so the six columns in this group are added
            ' together in one statement. Once it exists, the block and its backfill never run
            ' again.
            If FieldExist(arDt, "doctor_kind") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL &= " ADD doctor_kind VARCHAR(1) DEFAULT '1', "
                SQL &= " ADD doctor_skwamok VARCHAR(2) DEFAULT '00', "
                SQL &= " ADD doctor_etc7 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD doctor_etc8 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD doctor_etc9 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD doctor_etc10 VARCHAR(255) DEFAULT '' "
                '
                DB_EXECUTE(myCon, SQL, DbName)
                '
                SQL = " UPDATE " & DbName & "." & tbName & " SET "
                ' Backfill for rows that existed before the upgrade; rows added later keep the
                ' default '1' unless set otherwise.
                SQL &= " doctor_kind = '3' "
                ' A string comparison, not a numeric one: '81' and '9' both pass because they sort
                ' at or after '80', while '08' and '100' do not.
                SQL &= " WHERE doctor_kwamok >= '80' "
                DB_EXECUTE(myCon, SQL, DbName)

            End If
        Else
            ' IF NOT EXISTS keeps the statement harmless if the table appears between the schema
            ' read and this call.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " doctor_code VARCHAR(2) NOT NULL, "
            SQL &= " doctor_ymd VARCHAR(8) NOT NULL, "
            SQL &= " doctor_saup VARCHAR(2) DEFAULT '', "             ' saup code
            SQL &= " doctor_jungji VARCHAR(8) DEFAULT '', "          ' jungji date (yyyyMMdd), blank while working
            SQL &= " doctor_myung VARCHAR(30) DEFAULT '', "          ' 진료과목명
            SQL &= " doctor_name VARCHAR(50) DEFAULT '', "          ' 의사명
            SQL &= " doctor_meonheo VARCHAR(10) DEFAULT '', "        ' 면허번호
            SQL &= " doctor_kwamok VARCHAR(4) DEFAULT '', "          ' 진료과목
            SQL &= " doctor_jong VARCHAR(10) DEFAULT '', "             ' 의사 종류 전문의/일반의
            SQL &= " doctor_jinryogye VARCHAR(1) DEFAULT '', "             ' 진료비계산
            SQL &= " doctor_tel VARCHAR(16) DEFAULT '', "             ' 전화번호
            SQL &= " doctor_hptel VARCHAR(16) DEFAULT '', "             ' 휴대폰번호
            SQL &= " doctor_email VARCHAR(30) DEFAULT '', "             ' email
            SQL &= " doctor_post VARCHAR(6) DEFAULT '', "           ' 우편번호
            SQL &= " doctor_bunji VARCHAR(60) DEFAULT '', "
            SQL &= " doctor_university VARCHAR(30) DEFAULT '', "             ' 대학
            SQL &= " doctor_hakbun VARCHAR(20) DEFAULT '', "             ' 학번
            SQL &= " doctor_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " doctor_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " doctor_etc3 VARCHAR(255) DEFAULT '', "
            SQL &= " doctor_user VARCHAR(10) DEFAULT '', "
            SQL &= " doctor_sign MEDIUMBLOB, "
            SQL &= " doctor_etc4 VARCHAR(255) DEFAULT '', "
            SQL &= " doctor_etc5 VARCHAR(255) DEFAULT '', "
            SQL &= " doctor_etc6 VARCHAR(255) DEFAULT '', "
            SQL &= " doctor_kind VARCHAR(1) DEFAULT '1', "
            SQL &= " doctor_skwamok VARCHAR(2) DEFAULT '00', "
            SQL &= " doctor_etc7 VARCHAR(255) DEFAULT '', "
            SQL &= " doctor_etc8 VARCHAR(255) DEFAULT '', "
            SQL &= " doctor_etc9 VARCHAR(255) DEFAULT '', "
            SQL &= " doctor_etc10 VARCHAR(255) DEFAULT '', "
            ' The column list here must stay in step with the ALTER branch above, so that a newly
            ' created table and an upgraded one end up with the same columns.
            SQL &= " PRIMARY KEY ( doctor_code, doctor_ymd ))  "
            '
            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            '
            DB_EXECUTE(myCon, SQL, DbName)
            '

        End If
    End Sub

    ''' <summary>
    ''' Only creates the table when it is missing; there is no upgrade branch, so a new column needs
    ''' both a change here and a guarded ALTER.
    ''' </summary>
    Private Sub YsqueryCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String = ""
        '
        Dim arDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        ' Rows.Count = 0 is the only case handled; an existing table is left untouched whatever
        ' its columns.
        If arDt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " (  "
            SQL &= " ys_jinchal VARCHAR(2) NOT NULL   , "
            SQL &= " ys_code VARCHAR(8) NOT NULL , "
            SQL &= " ys_myung VARCHAR(40) DEFAULT '', "
            SQL &= " ys_hmcode  VARCHAR(4) DEFAULT '', "
            SQL &= " PRIMARY KEY ( ys_jinchal, ys_code )) "
            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub


    ''' <summary>
    ''' Creates or upgrades the user table, keyed by user_id alone, so each id holds at most one
    ''' row. Upgrade groups run in sequence against the schema read once at the start.
    ''' </summary>
    Public Sub MemberCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String = ""
        '
        Dim arDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        ' arDt is not re-read between the ALTERs below, so each later FieldExist check sees the
        ' columns as they were before this call. This holds only because each guard names a column
        ' that no earlier group adds.
        If arDt.Rows.Count <> 0 Then
            ' This guard also controls the authnew key change and the widening of user_id and
            ' user_name. All three statements run once, together, when user_part is absent.
            If FieldExist(arDt, "user_part") = False Then
                SQL = " ALTER TABLE member "
                ' Each AFTER user_name places its column directly behind user_name, so later
                ' clauses go in front of earlier ones. The result is user_name, user_jungji,
                ' user_part, user_sign, user_signpath, the same order as in CREATE TABLE.
                SQL += " ADD user_signpath VARCHAR(255) DEFAULT ' ' AFTER user_name, "
                SQL += " ADD user_sign MEDIUMBLOB AFTER user_name, "
                SQL += " ADD user_part VARCHAR(30) DEFAULT ' ' AFTER user_name, "
                SQL += " ADD user_jungji VARCHAR(8) DEFAULT '99991231' AFTER user_name, "
                SQL += " MODIFY user_etc1 VARCHAR(255) DEFAULT '', "
                SQL += " MODIFY user_etc2 VARCHAR(255) DEFAULT '' "
                '
                DB_EXECUTE(myCon, SQL, DbName)
                '
                SQL = " ALTER TABLE authnew "
                ' Replaces the index called name with a primary key on (auth_user, auth_pro). The
                ' ADD succeeds only if no two authnew rows share both values and neither column
                ' holds NULL.
                SQL += " DROP INDEX name, "
                SQL += " ADD PRIMARY KEY ( auth_user, auth_pro) "
                '
                DB_EXECUTE(myCon, SQL, DbName)
                '
                SQL = " ALTER TABLE member "
                ' NOT NULL on these columns means that every existing row must already have values
                ' in both.
                SQL += " MODIFY user_id VARCHAR(20) NOT NULL, "
                SQL += " MODIFY user_name VARCHAR(100) NOT NULL "
                DB_EXECUTE(myCon, SQL, DbName)
            End If

            ' user_indate guards a group of five columns plus the backfill below.
            If FieldExist(arDt, "user_indate") = False Then
                SQL = " ALTER TABLE member "
                SQL &= " ADD user_indate VARCHAR(20) DEFAULT '', "
                SQL &= " ADD user_pwdate VARCHAR(20) DEFAULT '', "
                SQL &= " ADD user_etc3 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD user_etc4 VARCHAR(255) DEFAULT '', "
                SQL &= " ADD user_etc5 VARCHAR(255) DEFAULT '' "
                '
                DB_EXECUTE(myCon, SQL, DbName)

                SQL = " UPDATE member SET "
                ' Stamps every existing user with the server's current time as a 14-character
                ' yyyyMMddHHmmss string, which fits the VARCHAR(20) columns. Both columns get the
                ' same value.
                SQL &= " user_indate = DATE_FORMAT(now(),'%Y%m%d%H%i%s'), "
                SQL &= " user_pwdate = DATE_FORMAT(now(),'%Y%m%d%H%i%s') "
                '
                DB_EXECUTE(myCon, SQL, DbName)

            End If
            ' user_certdn is TEXT with no DEFAULT, unlike the VARCHAR columns around it, so rows
            ' without a value read it as NULL rather than ''.
            If FieldExist(arDt, "user_certid") = False Then
                SQL = " ALTER TABLE member "
                SQL &= " ADD user_certid VARCHAR(50) DEFAULT '', "
                SQL &= " ADD user_certpass VARCHAR(50) DEFAULT '', "
                SQL &= " ADD user_certdn TEXT "
                '
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            If FieldExist(arDt, "user_certssn") = False Then
                SQL = " ALTER TABLE member "
                SQL &= " ADD user_certssn VARCHAR(50) DEFAULT '', "
                SQL &= " ADD user_certstatus VARCHAR(10) DEFAULT '', "
                SQL &= " ADD user_certsymd VARCHAR(10) DEFAULT '', "
                SQL &= " ADD user_certeymd VARCHAR(10) DEFAULT '' "
                '
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            If FieldExist(arDt, "user_certnumber") = False Then
                SQL = " ALTER TABLE member "
                SQL &= " ADD user_certnumber VARCHAR(100) DEFAULT '', "
                SQL &= " ADD user_certdate VARCHAR(10) DEFAULT '' "
                '
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' Checking the column type rather than its existence makes this block run exactly
            ' once. After the MODIFY, user_pass is VARCHAR(100), the check passes, and the MD5
            ' conversion below is not applied a second time.
            If FieldTypeExist(arDt, "user_pass", "VARCHAR(100)") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Widening comes before the UPDATE so that the 32-character hex digest MD5 returns
                ' fits whatever width the column had before.
                SQL &= " MODIFY user_pass VARCHAR(100) NOT NULL DEFAULT '', "
                SQL &= " ADD user_lock VARCHAR(1) DEFAULT '0', "            ' if lock, then lock = '1'
                SQL &= " ADD user_lockdate VARCHAR(20) DEFAULT '' "            ' if lock, then lockdate = sysdate
                DB_EXECUTE(myCon, SQL, DbName)
                '
                SQL = " UPDATE " & DbName & "." & tbName & " SET "
                ' Replaces each stored password with its MD5 hex digest, so later comparisons must
                ' hash the entered password the same way.
                SQL &= " user_pass = MD5(user_pass) "      ' passwd 
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            ' The CREATE branch already includes every column the upgrade groups add, so a fresh
            ' table passes all of their guards on the next run.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " (  "
            SQL &= " user_id VARCHAR(20)  NOT NULL, "            ' 사용자 id
            SQL &= " user_pass VARCHAR(100) NOT NULL DEFAULT '', "         ' Password
            SQL &= " user_jinchal VARCHAR(2) DEFAULT '', "    ' 진찰영역
            SQL &= " user_bu VARCHAR(20) DEFAULT '', "     ' 사용자 부서
            SQL &= " user_name VARCHAR(100) DEFAULT '', "         ' 사용자 명
            ' '99991231' sorts after any real 8-digit yyyyMMdd date, so a date comparison treats a
            ' user with no end date set as still active.
            SQL &= " user_jungji VARCHAR(8) DEFAULT '99991231', "        ' 퇴사일자
            SQL &= " user_part VARCHAR(30) DEFAULT '', "          ' 파트
            SQL &= " user_sign MEDIUMBLOB, "
            SQL &= " user_signpath VARCHAR(255) DEFAULT '', "
            SQL &= " user_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " user_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " user_indate VARCHAR(20) DEFAULT '', "
            SQL &= " user_pwdate VARCHAR(20) DEFAULT '', "
            SQL &= " user_etc3 VARCHAR(255) DEFAULT '', "
            SQL &= " user_etc4 VARCHAR(255) DEFAULT '', "
            SQL &= " user_etc5 VARCHAR(255) DEFAULT '', "
            SQL &= " user_certid VARCHAR(50) DEFAULT '', "
            SQL &= " user_certpass VARCHAR(50) DEFAULT '', "
            SQL &= " user_certdn TEXT, "
            SQL &= " user_certssn VARCHAR(50) DEFAULT '', "
            SQL &= " user_certstatus VARCHAR(10) DEFAULT '', "
            SQL &= " user_certsymd VARCHAR(10) DEFAULT '', "
            SQL &= " user_certeymd VARCHAR(10) DEFAULT '', "
            SQL &= " user_certnumber VARCHAR(100) DEFAULT '', "
            SQL &= " user_certdate VARCHAR(10) DEFAULT '', "
            SQL &= " user_lock VARCHAR(1) DEFAULT '0', "            ' if lock, then lock = '1'
            SQL &= " user_lockdate VARCHAR(20) DEFAULT '', "            ' if lock, then lockdate = sysdate
            ' With user_id as the sole key, a second insert for the same id fails instead of
            ' adding a row.
            SQL &= " PRIMARY KEY ( user_id )) "
            '
            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            '
            DB_EXECUTE(myCon, SQL, DbName)

        End If
    End Sub

    ''' <summary>
    ''' Creates the per-user settings table only when missing. Its key (us_id, us_gubun, us_dup)
    ''' lets one user keep several rows under the same us_gubun, told apart by us_dup values 0, 1, 2
    ''' and so on.
    ''' </summary>
    Private Sub UserSettingCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String = ""
        '
        Dim arDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If arDt.Rows.Count = 0 Then
            ' The table name is the fixed literal usersetting rather than tbName, and there is no
            ' IF NOT EXISTS, so the statement fails if the table exists but the schema read came
            ' back empty.
            SQL = " CREATE TABLE usersetting ( "
            SQL &= " us_id varchar(20) NOT NULL DEFAULT '',"
            SQL &= " us_gubun varchar(10) NOT NULL DEFAULT '',"
            ' Every column here is NOT NULL with a default, so an insert may omit any column and
            ' the row still holds '' or 0 rather than NULL.
            SQL &= " us_dup int(11) NOT NULL DEFAULT 0,"
            SQL &= " us_value1 varchar(255) NOT NULL DEFAULT '',"
            SQL &= " us_value2 varchar(255) NOT NULL DEFAULT '',"
            SQL &= " us_value3 varchar(255) NOT NULL DEFAULT '',"
            SQL &= " us_value4 varchar(255) NOT NULL DEFAULT '',"
            SQL &= " us_value5 varchar(255) NOT NULL DEFAULT '',"
            SQL &= " us_value6 varchar(255) NOT NULL DEFAULT '',"
            SQL &= " us_value7 varchar(255) NOT NULL DEFAULT '',"
            SQL &= " us_value8 varchar(255) NOT NULL DEFAULT '',"
            SQL &= " us_value9 varchar(255) NOT NULL DEFAULT '',"
            SQL &= " us_value10 varchar(255) NOT NULL DEFAULT '',"
            SQL &= " PRIMARY KEY (us_id,us_gubun,us_dup))"
            If WSREC.DBEtc = "4" Then
                ' This options string differs from the other tables: it adds a utf8 default
                ' charset and PAGE_CHECKSUM=1 alongside the Aria engine.
                SQL &= " ENGINE=Aria DEFAULT CHARSET=utf8 PAGE_CHECKSUM=1 ROW_FORMAT=PAGE TRANSACTIONAL=0"
            End If
            '
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the program-entry table only when missing. The key (pro_index, pro_myung) allows the
    ''' same pro_myung under different single-character pro_index values.
    ''' </summary>
    Private Sub ProCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String = ""
        '
        Dim arDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If arDt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " pro_index VARCHAR(1) NOT NULL, "
            SQL &= " pro_myung VARCHAR(50) NOT NULL, "
            SQL &= " pro_remark VARCHAR(255) DEFAULT '', "
            SQL &= " pro_hanbang VARCHAR(1) DEFAULT '0', "
            SQL &= " pro_group VARCHAR(100) DEFAULT '', "
            SQL &= " pro_subgroup VARCHAR(100) DEFAULT '', "
            SQL &= " pro_seq INTEGER DEFAULT 0, "
            SQL &= " pro_groupseq INTEGER DEFAULT 0, "
            SQL &= " pro_subgroupseq INTEGER DEFAULT 0, "
            SQL &= " pro_kind VARCHAR(1) DEFAULT '0', "
            SQL &= " pro_dismenu VARCHAR(1) DEFAULT '0', "
            SQL &= " pro_dislogin VARCHAR(1) DEFAULT '0', "
            SQL &= " pro_etc1 VARCHAR(255) DEFAULT '', "
            SQL &= " pro_etc2 VARCHAR(255) DEFAULT '', "
            SQL &= " pro_etc3 VARCHAR(255) DEFAULT '', "
            SQL &= " pro_etc4 VARCHAR(255) DEFAULT '', "
            SQL &= " pro_etc5 VARCHAR(255) DEFAULT '', "
            ' The three INTEGER sequence columns default to 0, so rows inserted without them share
            ' the same sort position until numbered.
            SQL &= " PRIMARY KEY ( pro_index, pro_myung )) "
            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            '
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the answer-text table only when missing, with one row per 4-character an_code.
    ''' </summary>
    Private Sub AnCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' answer table 수정
        Dim SQL As String = ""
        '
        Dim arDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If arDt.Rows.Count = 0 Then

            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " an_code VARCHAR(4)  NOT NULL, "
            SQL &= " an_myung VARCHAR(100) DEFAULT '', "
            SQL &= " an_neyong VARCHAR(255) DEFAULT '', "
            SQL &= " an_chamgo  VARCHAR(255) DEFAULT '', "
            SQL &= " an_username VARCHAR(20) DEFAULT '', "
            ' an_code is the whole key, so saving an existing code must update the row rather than
            ' insert another.
            SQL &= " PRIMARY KEY(an_code))   "
            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            '
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table only when missing, keyed by an 8-character date plus am_title1, so each
    ''' title can appear once per date.
    ''' </summary>
    Private Sub AmCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        '
        Dim arDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If arDt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " am_ymd  VARCHAR(8) NOT NULL , "
            SQL &= " am_title1 VARCHAR(50) NOT NULL , "
            SQL &= " am_t1 VARCHAR(100) DEFAULT '', "
            SQL &= " am_t2 VARCHAR(100) DEFAULT '', "
            SQL &= " am_t3 VARCHAR(100) DEFAULT '', "
            SQL &= " am_t4 VARCHAR(100) DEFAULT '',  "
            SQL &= " am_t5 VARCHAR(100) DEFAULT '', "
            SQL &= " am_last VARCHAR(50) DEFAULT '', "
            SQL &= " am_n1 VARCHAR(255) DEFAULT '', "
            SQL &= " am_n2 VARCHAR(255) DEFAULT '', "
            SQL &= " am_n3 VARCHAR(255) DEFAULT '', "
            SQL &= " am_n4 VARCHAR(255) DEFAULT '', "
            SQL &= " am_n5 VARCHAR(255) DEFAULT '', "
            SQL &= " am_user VARCHAR(10) DEFAULT '', "
            ' Five 100-character am_t columns and five 255-character am_n columns give a fixed
            ' number of slots per row; more slots need new columns here and a guarded ALTER.
            SQL &= " PRIMARY KEY( am_ymd, am_title1 ))   "
            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            '
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub


    ''' <summary>
    ''' Creates the table only when missing, with one row per (gh_saup, gh_ymd) pair.
    ''' </summary>
    Private Sub GhCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        '
        Dim arDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If arDt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " gh_saup VARCHAR(2) NOT NULL , "
            SQL &= " gh_ymd VARCHAR(8) NOT NULL , "
            ' The count-like columns are VARCHAR(5) defaulting to the string '0', so the values
            ' are text and need converting before any arithmetic.
            SQL &= " gh_doctor VARCHAR(5) DEFAULT '0', "
            SQL &= " gh_movesu VARCHAR(5) DEFAULT '0', "
            SQL &= " gh_jinsu VARCHAR(5) DEFAULT '0', "
            SQL &= " gh_username VARCHAR(20) DEFAULT '', "
            SQL &= " PRIMARY KEY ( gh_saup, gh_ymd ))   "
            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            '
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub


    ''' <summary>
    ''' Public so it can be called from outside this class; it only creates the table when missing
    ''' and never alters an existing one.
    ''' </summary>
    Public Sub JhCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' 진료실정보
        Dim SQL As String = ""
        '
        Dim arDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If arDt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " jh_saupkiho VARCHAR(11) NOT NULL, "        'EDI 전송을 위한 사업자 등록번호
            SQL &= " jh_saupmyung VARCHAR(120) DEFAULT '', "        '사업장 명칭
            SQL &= " jh_yuhyung VARCHAR(2) DEFAULT '', "        ' 유형 - 의원, 병원, 한방병원 ...
            SQL &= " jh_hal VARCHAR(3) DEFAULT '0', "        '할인율 0 - 100% 자동조정
            SQL &= " jh_username VARCHAR(20) DEFAULT '', "
            SQL &= " jh_fax VARCHAR(20) DEFAULT '', "        ' FAX 번호... 팩십리 적용
            SQL &= " jh_etc1 VARCHAR(60) DEFAULT '', "
            SQL &= " jh_etc2 VARCHAR(60) DEFAULT '', "
            SQL &= " jh_etc3 VARCHAR(60) DEFAULT '', "
            SQL &= " PRIMARY KEY ( jh_saupkiho ), "
            ' The secondary index leads with jh_yuhyung, so it serves lookups that filter by
            ' jh_yuhyung first, optionally narrowed by jh_saupkiho and jh_saupmyung.
            SQL &= " INDEX JhIndex (jh_yuhyung, jh_saupkiho, jh_saupmyung ))  "
            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            '
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table, or upgrades an existing one to the five-column key that includes ed_site
    ''' and ed_index.
    ''' </summary>
    Private Sub EdCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        Dim SQL As String = ""
        '
        Dim arDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If arDt.Rows.Count <> 0 Then
            ' ed_site guards all three statements of the upgrade, which must run in this order.
            If FieldExist(arDt, "ed_site") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The old key must be dropped first: a table can have only one primary key, and
                ' the new key names columns that do not exist yet.
                SQL &= " DROP PRIMARY KEY "
                DB_EXECUTE(myCon, SQL, DbName)
                '
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' NOT NULL DEFAULT '0' fills ed_site and ed_index with '0' in every existing row.
                ' This lets them join the key, whose columns must all be non-null.
                SQL &= " ADD ed_site VARCHAR(1) NOT NULL DEFAULT '0' FIRST, "
                SQL &= " ADD ed_index VARCHAR(1) NOT NULL DEFAULT '0' AFTER ed_gubun, "
                SQL &= " ADD ed_ex VARCHAR(255) DEFAULT ''  AFTER ed_myung, "
                SQL &= " MODIFY ed_gubun VARCHAR(2) NOT NULL, "
                SQL &= " MODIFY ed_code VARCHAR(8) NOT NULL, "
                SQL &= " MODIFY ed_sebucode VARCHAR(8) NOT NULL, "
                SQL &= " MODIFY ed_myung VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SQL, DbName)
                '
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The key is recreated only after the columns exist and have values. It is
                ' accepted only if no two rows share all five values.
                SQL &= " ADD PRIMARY KEY ( ed_site, ed_gubun, ed_index, ed_code, ed_sebucode ) "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " ed_site VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " ed_gubun VARCHAR(2) NOT NULL, "
            SQL &= " ed_index VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL &= " ed_code VARCHAR(8) NOT NULL, "
            SQL &= " ed_sebucode VARCHAR(8) NOT NULL, "
            SQL &= " ed_myung VARCHAR(255) DEFAULT '', "
            SQL &= " ed_ex VARCHAR(255) DEFAULT '', "
            SQL &= " ed_yuhyung VARCHAR(50) DEFAULT '', "
            SQL &= " PRIMARY KEY ( ed_site, ed_gubun, ed_index, ed_code, ed_sebucode ))  "
            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            '
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub


    ''' <summary>
    ''' Creates the table only when missing, with one row per (dr_code, dr_ymd). The dr_o columns
    ''' mirror the unprefixed score and amount columns as a second set.
    ''' </summary>
    Private Sub DrCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        '
        Dim arDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        ' There is no upgrade branch, so an existing table keeps its old columns even when this
        ' list grows.
        If arDt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " dr_code VARCHAR(8) NOT NULL ,  "
            SQL &= " dr_ymd VARCHAR(8) NOT NULL  , "
            SQL &= " dr_ycode VARCHAR(9) DEFAULT '', "
            SQL &= " dr_skcode VARCHAR(100) DEFAULT '', "
            SQL &= " dr_myung VARCHAR(255) DEFAULT '', "
            SQL &= " dr_ibsu VARCHAR(3) DEFAULT '', "
            SQL &= " dr_sjumsu DOUBLE DEFAULT 0, "
            SQL &= " dr_jjumsu DOUBLE DEFAULT 0, "
            SQL &= " dr_pcent DOUBLE DEFAULT 0, "
            SQL &= " dr_avg DOUBLE DEFAULT 0, "
            SQL &= " dr_down DOUBLE DEFAULT 0, "
            SQL &= " dr_up DOUBLE DEFAULT 0, "
            SQL &= " dr_jumdanga DOUBLE DEFAULT 0, "
            SQL &= " dr_ljumdanga DOUBLE DEFAULT 0, "
            SQL &= " dr_bokumak DOUBLE DEFAULT 0, "
            SQL &= " dr_boninkumak DOUBLE DEFAULT 0, "
            SQL &= " dr_username VARCHAR(20) DEFAULT '', "
            SQL &= " dr_yul INTEGER DEFAULT 0, "
            SQL &= " dr_ojumsu DOUBLE DEFAULT 0, "
            SQL &= " dr_opcent DOUBLE DEFAULT 0, "
            SQL &= " dr_oavg DOUBLE DEFAULT 0, "
            SQL &= " dr_odown DOUBLE DEFAULT 0, "
            SQL &= " dr_oup DOUBLE DEFAULT 0, "
            SQL &= " dr_ojumdanga DOUBLE DEFAULT 0, "
            SQL &= " dr_oljumdanga DOUBLE DEFAULT 0, "
            SQL &= " dr_obokumak DOUBLE DEFAULT 0, "
            SQL &= " dr_oboninkumak DOUBLE DEFAULT 0, "
            SQL &= " dr_oyul INTEGER DEFAULT 0, "
            ' The DOUBLE columns all default to 0, so a row inserted with just the key reads as
            ' zero in every amount and score.
            SQL &= " PRIMARY KEY ( dr_code, dr_ymd )) "
            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table or, when it exists, adds three groups of four DOUBLE columns. Each group
    ''' is checked and added on its own.
    ''' </summary>
    Private Sub SdrCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        Dim arDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If arDt.Rows.Count <> 0 Then
            ' Each guard tests only the first column of its group, such as sdr_ajumsu1 for the
            ' group ending in sdr_ajumsu4, and adds all four in one statement.
            If FieldExist(arDt, "sdr_ajumsu1") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL &= " ADD sdr_ajumsu1 DOUBLE DEFAULT 0, "
                SQL &= " ADD sdr_ajumsu2 DOUBLE DEFAULT 0, "
                SQL &= " ADD sdr_ajumsu3 DOUBLE DEFAULT 0, "
                SQL &= " ADD sdr_ajumsu4 DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            ' Independent of the group above, so an upgrade that stopped between groups resumes at
            ' the first group whose guard column is still missing.
            If FieldExist(arDt, "sdr_gjumsu1") = False Then
                SQL = " ALTER TABLE sdr "
                SQL &= " ADD sdr_gjumsu1 DOUBLE DEFAULT 0, "
                SQL &= " ADD sdr_gjumsu2 DOUBLE DEFAULT 0, "
                SQL &= " ADD sdr_gjumsu3 DOUBLE DEFAULT 0, "
                SQL &= " ADD sdr_gjumsu4 DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
            If FieldExist(arDt, "sdr_jdanga1") = False Then
                SQL = " ALTER TABLE sdr "
                SQL &= " ADD sdr_jdanga1 DOUBLE DEFAULT 0, "
                SQL &= " ADD sdr_jdanga2 DOUBLE DEFAULT 0, "
                SQL &= " ADD sdr_jdanga3 DOUBLE DEFAULT 0, "
                SQL &= " ADD sdr_jdanga4 DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else
            ' This column list already includes the ajumsu, gjumsu and jdanga groups, so a freshly
            ' created table skips all three upgrade guards.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL &= " sdr_ycode VARCHAR(8) NOT NULL, "
            SQL &= " sdr_ymd VARCHAR(8) NOT NULL, "
            SQL &= " sdr_avg DOUBLE DEFAULT 0, "
            SQL &= " sdr_down DOUBLE DEFAULT 0, "
            SQL &= " sdr_up DOUBLE DEFAULT 0, "
            SQL &= " sdr_pcent DOUBLE DEFAULT 0, "
            SQL &= " sdr_sjumsu1 DOUBLE DEFAULT 0, "
            SQL &= " sdr_sjumsu2 DOUBLE DEFAULT 0, "
            SQL &= " sdr_sjumsu3 DOUBLE DEFAULT 0, "
            SQL &= " sdr_sjumsu4 DOUBLE DEFAULT 0, "
            SQL &= " sdr_jjumsu1 DOUBLE DEFAULT 0, "
            SQL &= " sdr_jjumsu2 DOUBLE DEFAULT 0, "
            SQL &= " sdr_jjumsu3 DOUBLE DEFAULT 0, "
            SQL &= " sdr_jjumsu4 DOUBLE DEFAULT 0, "
            SQL &= " sdr_myung VARCHAR(255) DEFAULT '', "
            SQL &= " sdr_jumdanga DOUBLE DEFAULT 0, "
            SQL &= " sdr_ljumdanga DOUBLE DEFAULT 0, "
            SQL &= " sdr_mdc DOUBLE DEFAULT 0, "
            SQL &= " sdr_hyung VARCHAR(10) DEFAULT '', "
            SQL &= " sdr_oycode VARCHAR(8) DEFAULT '', "
            SQL &= " sdr_omyung VARCHAR(255) DEFAULT '', "
            SQL &= " sdr_yul INTEGER DEFAULT 0, "
            SQL &= " sdr_oavg DOUBLE DEFAULT 0, "
            SQL &= " sdr_odown DOUBLE DEFAULT 0, "
            SQL &= " sdr_oup DOUBLE DEFAULT 0, "
            SQL &= " sdr_opcent DOUBLE DEFAULT 0, "
            SQL &= " sdr_osjumsu1 DOUBLE DEFAULT 0, "
            SQL &= " sdr_osjumsu2 DOUBLE DEFAULT 0, "
            SQL &= " sdr_osjumsu3 DOUBLE DEFAULT 0, "
            SQL &= " sdr_osjumsu4 DOUBLE DEFAULT 0, "
            SQL &= " sdr_ojumdanga DOUBLE DEFAULT 0, "
            SQL &= " sdr_oljumdanga DOUBLE DEFAULT 0, "
            SQL &= " sdr_oyul INTEGER DEFAULT 0, "
            SQL &= " sdr_ajumsu1 DOUBLE DEFAULT 0, "
            SQL &= " sdr_ajumsu2 DOUBLE DEFAULT 0, "
            SQL &= " sdr_ajumsu3 DOUBLE DEFAULT 0, "
            SQL &= " sdr_ajumsu4 DOUBLE DEFAULT 0, "
            SQL &= " sdr_gjumsu1 DOUBLE DEFAULT 0, "
            SQL &= " sdr_gjumsu2 DOUBLE DEFAULT 0, "
            SQL &= " sdr_gjumsu3 DOUBLE DEFAULT 0, "
            SQL &= " sdr_gjumsu4 DOUBLE DEFAULT 0, "
            SQL &= " sdr_jdanga1 DOUBLE DEFAULT 0, "
            SQL &= " sdr_jdanga2 DOUBLE DEFAULT 0, "
            SQL &= " sdr_jdanga3 DOUBLE DEFAULT 0, "
            SQL &= " sdr_jdanga4 DOUBLE DEFAULT 0, "
            ' The key (sdr_ycode, sdr_ymd) keeps one row per 8-character code per 8-character
            ' date.
            SQL &= " PRIMARY KEY ( sdr_ycode, sdr_ymd ))   "
            If WSREC.DBEtc = "4" Then
                SQL &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            '
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub


End Class
