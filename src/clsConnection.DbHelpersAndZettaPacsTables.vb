' Builds the table layouts used elsewhere in the program and runs them against a MySQL connection,
' with two shared helpers that every statement passes through. Each private create/set method
' first asks TableSchema_SetDataTable for the table's columns. An empty result means the table is
' absent, and a CREATE TABLE is sent; otherwise nothing happens, except in durTalmeroCreate, which
' adds missing columns with ALTER TABLE. Every statement goes through DB_EXECUTE, and DB_SELECT is
' the matching read helper; both switch the connection's current database and send error text to
' ErrLog2 instead of throwing. When WSREC.DBEtc is "4", every create method except
' yakgaChangeListCreate appends Aria engine options after the closing parenthesis.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the table named tbName on first run, or brings an older copy up to the current
    ''' layout. The schema rows are read once here, so both upgrade checks below test the layout as
    ''' it was before either ALTER runs.
    ''' </summary>
    Private Sub durTalmeroCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' An empty schema result is taken to mean the table does not exist. An existing table
        ' never reaches the CREATE branch, so any column added to the CREATE list also needs an
        ' upgrade step in the Else branch before existing databases get it.
        If dt.Rows.Count = 0 Then

            Query = " CREATE TABLE " & tbName & " ( "
            Query = Query & " drm_dlauto DOUBLE NOT NULL, "    '자동증가
            Query = Query & " drm_auto DOUBLE NOT NULL AUTO_INCREMENT, "    '자동증가
            Query = Query & " drm_chart VARCHAR(8) NOT NULL, "    '차트번호
            Query = Query & " drm_ymd VARCHAR(8) NOT NULL, "    '년월일
            Query = Query & " drm_seq INTEGER NOT NULL, "    'seq
            Query = Query & " drm_jyseq INTEGER NOT NULL, "    'seq
            Query = Query & " drm_ordernumber VARCHAR(30) NOT NULL, "    'ordernumber
            Query = Query & " drm_yscode VARCHAR(9) NOT NULL, "    '경영 약코드
            Query = Query & " drm_ycode VARCHAR(9) NOT NULL, "    '심평원 약코드
            Query = Query & " drm_ysmyung VARCHAR(255) DEFAULT '', "    '경영 약코드 명칭
            Query = Query & " drm_sungbun VARCHAR(9) NOT NULL, "    '성분코드
            Query = Query & " drm_sungname VARCHAR(255) DEFAULT '', "    '성분코드 명칭
            Query = Query & " drm_htoyak DOUBLE DEFAULT 0, "    '1일투약량
            Query = Query & " drm_haesu INTEGER DEFAULT 0, "    '투약일수
            Query = Query & " drm_chongto INTEGER DEFAULT 0, "    '총투약량
            Query = Query & " drm_yongbup VARCHAR(255) DEFAULT '', "    '용법
            Query = Query & " drm_yakgu VARCHAR(1) DEFAULT '', "    '약구분
            Query = Query & " drm_bigup VARCHAR(1) DEFAULT '', "    '비급여
            Query = Query & " drm_inout VARCHAR(1) DEFAULT '', "    '원외처방
            Query = Query & " drm_type VARCHAR(2) DEFAULT '', "    '처방구분(약품마약구분)
            Query = Query & " drm_examtype VARCHAR(1) DEFAULT '', "    '검사구분
            Query = Query & " drm_level VARCHAR(1) DEFAULT '', "   '중요도
            Query = Query & " drm_message TEXT, "   '메세지
            Query = Query & " drm_notice TEXT, " '주의사항
            Query = Query & " drm_reasoncd VARCHAR(10) DEFAULT '', "   '처방사유
            Query = Query & " drm_reason TEXT, " '처방사유텍스트
            Query = Query & " drm_preasoncd VARCHAR(10) DEFAULT '', "   '사전처방사유
            Query = Query & " drm_preason TEXT, " '사전처방사유텍스트
            Query = Query & " drm_dc VARCHAR(1) NOT NULL DEFAULT '0', "    'DC유무
            Query = Query & " drm_indate VARCHAR(20) DEFAULT '', "   '입력일
            Query = Query & " drm_update VARCHAR(20) DEFAULT '', "   '수정
            Query = Query & " drm_dcdate VARCHAR(20) DEFAULT '', "    'DC
            Query = Query & " drm_inuser VARCHAR(20) DEFAULT '', "    '입력id
            Query = Query & " drm_upuser VARCHAR(20) DEFAULT '', "   '수정ID
            Query = Query & " drm_dcuser VARCHAR(20) DEFAULT '', "    '삭제ID
            Query = Query & " drm_insign MEDIUMBLOB, "    '입력사인
            Query = Query & " drm_upsign MEDIUMBLOB, "    '수정사인
            Query = Query & " drm_dcsign MEDIUMBLOB, "   '삭제사인
            Query = Query & " drm_incert TEXT, "   '입력등급
            Query = Query & " drm_upcert TEXT, "   '수정등급
            Query = Query & " drm_dccert TEXT, "   '삭제등급
            Query = Query & " drm_etc1 VARCHAR(255) DEFAULT '', "    '예비1 약코드
            Query = Query & " drm_etc2 VARCHAR(255) DEFAULT '', "    '예비2 용법
            Query = Query & " drm_etc3 VARCHAR(255) DEFAULT '', "  '예비3 투약량
            Query = Query & " drm_etc4 VARCHAR(255) DEFAULT '', "  '예비4  일수
            Query = Query & " drm_etc5 VARCHAR(255) DEFAULT '', "    '예비5
            ' drm_dlauto has no AUTO_INCREMENT, so the caller supplies it, and rows sharing one
            ' drm_dlauto are told apart by drm_auto.
            Query = Query & " PRIMARY KEY ( drm_dlauto, drm_auto ), "
            ' Other engines need drm_auto to lead an index of its own.
            If WSREC.DBEtc <> "4" Then Query = Query & " INDEX emrdrmindex0 ( drm_auto ), "
            ' This index clause ends with the second parenthesis, which closes the column list, so
            ' anything appended after it is a table option rather than a column or index.
            Query = Query & " INDEX emrdrmindex1 ( drm_chart, drm_ymd, drm_seq, drm_jyseq, drm_ordernumber, drm_yscode, drm_dc )) "
            ' Under Aria, AUTO_INCREMENT as the second key column is numbered per drm_dlauto; other engines
            ' (InnoDB rejects it alone) get emrdrmindex0 above.
            If WSREC.DBEtc = "4" Then Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            ' DB_EXECUTE only logs errors, such as the engine rejecting the key layout, so this
            ' method returns normally even when the table was not created.
            DB_EXECUTE(myCon, Query, DbName)
        Else


            ' Upgrade for tables created before drm_ordernumber existed. Dropping and re-adding
            ' emrdrmindex1 in the same ALTER rebuilds the index with the new column in the same
            ' position as in the CREATE branch. If the old table has no index by that name, the
            ' whole statement fails and no column is added.
            If FieldExist(dt, "drm_ordernumber") = False Then
                Query = " ALTER TABLE " & tbName & " "
                Query = Query & " DROP INDEX emrdrmindex1, "
                Query = Query & " ADD drm_ordernumber VARCHAR(30) NOT NULL AFTER drm_jyseq, "    'ordernumber
                Query = Query & " ADD INDEX emrdrmindex1 ( drm_chart, drm_ymd, drm_seq, drm_jyseq, drm_ordernumber, drm_yscode, drm_dc ) "
                DB_EXECUTE(myCon, Query, DbName)
            End If

            ' drm_type stands for the whole group of nine columns added together. A table that has
            ' drm_type is assumed to have the rest, and a table that has only some of them makes
            ' this ALTER fail on the duplicate column.
            If FieldExist(dt, "drm_type") = False Then
                Query = " ALTER TABLE " & tbName & " "
                ' Each AFTER names the column added just before it in this same statement, so the
                ' ADD clauses must stay in this order to reproduce the CREATE layout.
                Query = Query & " ADD drm_type VARCHAR(2) DEFAULT '' AFTER drm_inout, "    '처방구분(약품마약구분)
                Query = Query & " ADD drm_examtype VARCHAR(1) DEFAULT '' AFTER drm_type, "    '검사구분
                Query = Query & " ADD drm_level VARCHAR(1) DEFAULT '' AFTER drm_examtype, "   '중요도
                Query = Query & " ADD drm_message TEXT AFTER drm_level, "   '메세지
                Query = Query & " ADD drm_notice TEXT AFTER drm_message, " '주의사항
                Query = Query & " ADD drm_reasoncd VARCHAR(10) DEFAULT '' AFTER drm_notice, "   '처방사유
                Query = Query & " ADD drm_reason TEXT AFTER drm_reasoncd, " '처방사유텍스트
                Query = Query & " ADD drm_preasoncd VARCHAR(10) DEFAULT '' AFTER drm_reason, "   '사전처방사유
                Query = Query & " ADD drm_preason TEXT AFTER drm_preasoncd " '사전처방사유텍스트
                DB_EXECUTE(myCon, Query, DbName)
            End If



        End If

    End Sub

    ''' <summary>
    ''' Creates the yakgachangelist table on first run only; with no upgrade branch, an existing
    ''' table keeps whatever layout it has.
    ''' </summary>
    Private Sub yakgaChangeListCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then

            ' The CREATE uses the fixed name yakgachangelist while the existence check above uses
            ' tbName, so the two agree only when the caller passes that name. This table also
            ' never gets the Aria options.
            Query = " CREATE TABLE yakgachangelist ( "
            Query = Query & " ycl_ycode VARCHAR(9) NOT NULL, "    '심평원 코드
            Query = Query & " ycl_myung VARCHAR(255) NOT NULL, "    '약 명칭
            Query = Query & " ycl_site VARCHAR(255) NOT NULL, "    '제약회사
            Query = Query & " ycl_fixed VARCHAR(10) NOT NULL, "   '고정단가
            Query = Query & " ycl_danwi VARCHAR(20) NOT NULL, "   '단위
            Query = Query & " ycl_danga DOUBLE NOT NULL, "   '단가
            Query = Query & " ycl_junmun VARCHAR(4) NOT NULL, "   '전문/일반
            Query = Query & " ycl_sungbun VARCHAR(9) NOT NULL, "   '주성분 코드
            Query = Query & " ycl_toyeo VARCHAR(4) NOT NULL, "   '투여경로
            Query = Query & " ycl_bunryu VARCHAR(3) NOT NULL, "   '보건복지 분류번호
            Query = Query & " ycl_oycode VARCHAR(9) NOT NULL, "   '기존 심평원 약코드
            Query = Query & " ycl_yscode VARCHAR(8) NOT NULL, "   '기존 경영약코드
            Query = Query & " ycl_nyscode VARCHAR(8) NOT NULL, "   '신규경영약코드
            ' ycl_ycode alone is the key, so a second row with the same code is rejected rather
            ' than stored alongside the first.
            Query = Query & " PRIMARY KEY ( ycl_ycode )) "

            DB_EXECUTE(myCon, Query, DbName)

        End If
    End Sub

    ''' <summary>
    ''' Runs a query and returns its rows as a new DataTable; a blank or whitespace-only DBNm means
    ''' WSREC.DBDir. Query failures are logged through ErrLog2 and swallowed, so the caller receives
    ''' an empty or partly filled table and cannot tell an error from a query that matched nothing.
    ''' </summary>
    Public Function DB_SELECT(ByVal tCon As MySql.Data.MySqlClient.MySqlConnection, ByVal SQuery As String, Optional ByVal DBNm As String = "") As DataTable
        Dim da As MySqlDataAdapter = New MySqlDataAdapter
        ' CommandTimeout is in seconds, so a query may run up to 600 s (ten minutes) before it is
        ' abandoned.
        Dim oCmd As MySqlCommand = New MySqlCommand With {.CommandTimeout = 600}
        Dim dt As DataTable = New DataTable

        If Trim(DBNm) = "" Then DBNm = WSREC.DBDir
        oCmd.Connection = tCon
        ' The case-insensitive compare avoids a needless switch when the names differ only in
        ' case. The switch persists on the connection, so later commands on tCon run in DBNm until
        ' something changes it again. ChangeDatabase sits outside the Try, so an unknown database
        ' name raises to the caller instead of being logged.
        If UCase(tCon.Database) <> UCase(DBNm) Then
            tCon.ChangeDatabase(DBNm)
        End If
        oCmd.CommandText = SQuery

        da.SelectCommand = oCmd
        Try
            da.Fill(dt)
        Catch ex As Exception
            ErrLog2(ex.Message & "/ Query => " & SQuery)
        End Try
        Return dt
    End Function


    ''' <summary>
    ''' Runs a statement that returns no rows, with the same database selection, 600-second timeout
    ''' and log-and-continue error handling as DB_SELECT. The affected-row count from
    ''' ExecuteNonQuery is discarded, so callers cannot learn whether the statement succeeded.
    ''' ExecuteNonQuery needs tCon to be open already.
    ''' </summary>
    Public Sub DB_EXECUTE(ByVal tCon As MySql.Data.MySqlClient.MySqlConnection, ByVal SQuery As String, Optional ByVal DBNm As String = "")
        Dim oCmd As MySqlCommand = New MySqlCommand With {.CommandTimeout = 600}

        If Trim(DBNm) = "" Then DBNm = WSREC.DBDir
        oCmd.Connection = tCon
        If UCase(tCon.Database) <> UCase(DBNm) Then
            tCon.ChangeDatabase(DBNm)
        End If
        oCmd.CommandText = SQuery

        Try
            oCmd.ExecuteNonQuery()
        Catch ex As Exception
            ErrLog2(ex.Message & "/ Query => " & SQuery)
        End Try
    End Sub


    ''' <summary>
    ''' Appends one tab-separated line to a daily log file under the application's startup folder.
    ''' The line holds the timestamp, the calling Class.Method and the message.
    ''' </summary>
    Public Sub ErrLog2(ByVal Message As String)
        Dim st As New System.Diagnostics.StackTrace
        ' Frame 1 is the method that called ErrLog2. Entries coming from DB_SELECT or DB_EXECUTE
        ' therefore name those helpers rather than the table method that built the query, and the
        ' query text in the message is what identifies it.
        Dim sf As System.Diagnostics.StackFrame = st.GetFrame(1)
        ' Folders are nested by year and then by full date, as in Log\yyyy\yyyyMMdd;
        ' CreateDirectory builds both levels in one call when they are missing.
        Dim Directorys = System.Windows.Forms.Application.StartupPath & "\Log\" & Date.Now.ToString("yyyy") & "\" & Date.Now.ToString("yyyyMMdd")
        ' Frame 0 is ErrLog2 itself, so the file is named after the assembly that contains this
        ' class plus .txt. That gives one file per day, shared by every caller in that assembly.
        Dim FileName As String = st.GetFrame(0).GetMethod.ReflectedType.Assembly.GetName.Name & ".txt"
        Dim sPrcName = sf.GetMethod().ReflectedType.Name & "." & sf.GetMethod().Name
        If System.IO.Directory.Exists(Directorys) = False Then
            System.IO.Directory.CreateDirectory(Directorys)
        End If

        ' The True argument appends to the file, and Close flushes it and releases it for the next
        ' call. Nothing here catches IO errors, so a failed log write propagates to the caller,
        ' including out of the Catch blocks in DB_SELECT and DB_EXECUTE.
        Dim FileNumber As System.IO.StreamWriter = New System.IO.StreamWriter(Directorys & "\" & FileName, True)
        FileNumber.WriteLine(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & sPrcName & vbTab & Message)
        FileNumber.Close()
    End Sub

    ''' <summary>
    ''' Creates the version table on first run. (vl_gubun, vl_version) is the key, so each version
    ''' string may appear once per vl_gubun.
    ''' </summary>
    Private Sub VersionListCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)


        If dt.Rows.Count = 0 Then
            Query = " CREATE TABLE " & tbName & " ( "
            Query = Query & " vl_gubun VARCHAR(10) NOT NULL, "    '버전구분 - pelnodexEmr1, pelnodexEmr2
            Query = Query & " vl_version VARCHAR(20) NOT NULL, "    '버전
            ' vl_date is set once at insert. Unlike vl_indate in ProgramListCreate it has no ON
            ' UPDATE, so later edits keep the original time.
            Query = Query & " vl_date timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, "   '소프트웨어 적용일
            Query = Query & " vl_conversion VARCHAR(255) NOT NULL, "   '개편내용
            Query = Query & " vl_convfile mediumblob, "   '개편내용
            Query = Query & " vl_subject VARCHAR(255) NOT NULL, "    '적용 내용
            Query = Query & " vl_note TEXT, "    '비고
            Query = Query & " vl_etc1 VARCHAR(255) DEFAULT '', "    '예비1
            Query = Query & " vl_etc2 VARCHAR(255) DEFAULT '', "    '예비2
            Query = Query & " vl_etc3 VARCHAR(255) DEFAULT '', "    '예비3
            Query = Query & " PRIMARY KEY (vl_gubun,vl_version)) "

            ' COMMENT and the optional ENGINE options are table options written after the closing
            ' parenthesis; MySQL accepts them in either order, separated by spaces.
            Query = Query & " COMMENT = '프로그램버전리스트' "

            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the program table on first run, with one row per vl_promyung.
    ''' </summary>
    Private Sub ProgramListCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)


        If dt.Rows.Count = 0 Then
            Query = " CREATE TABLE " & tbName & " ( "
            Query = Query & " vl_promyung VARCHAR(100) NOT NULL, "
            Query = Query & " vl_version VARCHAR(10) NOT NULL, "    '버전
            Query = Query & " vl_profile mediumblob, "    'Profile
            ' ON UPDATE CURRENT_TIMESTAMP makes the server refresh vl_indate whenever an UPDATE
            ' changes a value in the row, so it records the last change rather than the insert.
            Query = Query & " vl_indate timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, "   '소프트웨어 적용일
            Query = Query & " vl_user VARCHAR(50) DEFAULT '', "    '사용자 정보
            Query = Query & " vl_etc1 VARCHAR(255) DEFAULT '', "    '예비1
            Query = Query & " vl_etc2 VARCHAR(255) DEFAULT '', "    '예비2
            Query = Query & " vl_etc3 VARCHAR(255) DEFAULT '', "    '예비3
            Query = Query & " vl_etc4 VARCHAR(255) DEFAULT '', "    '예비4
            Query = Query & " vl_etc5 VARCHAR(255) DEFAULT '', "    '예비5
            Query = Query & " PRIMARY KEY (vl_promyung)) "

            Query = Query & " COMMENT = '프로그램리스트' "

            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates a table keyed by user and program name on first run. The vbLf separators only lay
    ''' the statement out on lines and don't change its meaning.
    ''' </summary>
    Private Sub ProgramDisplaySet(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)


        If dt.Rows.Count = 0 Then
            Query = " "
            Query = Query & vbLf & "CREATE TABLE " & tbName & " ( "
            ' pro_auto is a plain nullable int with no AUTO_INCREMENT, so it holds only what the
            ' caller writes.
            Query = Query & vbLf & "  pro_auto int(11) DEFAULT NULL,"
            Query = Query & vbLf & "  pro_user varchar(10) DEFAULT NULL,"
            Query = Query & vbLf & "  pro_pgname varchar(20) DEFAULT NULL,"
            Query = Query & vbLf & "  pro_template varchar(50) DEFAULT NULL,"
            Query = Query & vbLf & "  pro_style varchar(50) DEFAULT NULL,"
            Query = Query & vbLf & "  pro_color varchar(50) DEFAULT NULL,"
            Query = Query & vbLf & "  pro_button varchar(50) DEFAULT NULL,"
            Query = Query & vbLf & "  pro_etc1 varchar(100) DEFAULT NULL,"
            Query = Query & vbLf & "  pro_etc2 varchar(100) DEFAULT NULL,"
            Query = Query & vbLf & "  pro_etc3 varchar(100) DEFAULT NULL,"
            Query = Query & vbLf & "  pro_etc4 varchar(100) DEFAULT NULL,"
            Query = Query & vbLf & "  pro_etc5 varchar(100) DEFAULT NULL,"
            ' Each row is identified by its pro_user and pro_pgname pair, so saving again for the
            ' same pair must update rather than insert.
            Query = Query & vbLf & "  PRIMARY KEY (pro_user, pro_pgname))"

            If WSREC.DBEtc = "4" Then
                Query = Query & vbLf & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates an order table on first run. ORDER_KEY is the key but has no AUTO_INCREMENT, so
    ''' every insert must supply a unique value.
    ''' </summary>
    Private Sub ZettaPACSCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)


        If dt.Rows.Count = 0 Then
            Query = " CREATE TABLE " & tbName & " ( "
            Query = Query & " ORDER_KEY INTEGER NOT NULL, "    'key
            ' Apart from the key, every column is optional. Strings default to '', ORDER_CNT
            ' defaults to 0 and TEXT columns to NULL, so a row can be inserted with ORDER_KEY
            ' alone.
            Query = Query & " CREATE_DATE VARCHAR(14) DEFAULT '', "    'pelnodex 생성 날짜
            Query = Query & " FLAG VARCHAR(14) DEFAULT '', "    'pelnodex 작업 FLAG(99:작업완료)
            Query = Query & " PATIENT_ID VARCHAR(64) DEFAULT '', "   '환자번호
            Query = Query & " PATIENT_NAME VARCHAR(255) DEFAULT '', "   '환자이름
            Query = Query & " PATIENT_UID VARCHAR(64) DEFAULT '', "    '주민번호
            Query = Query & " LAST_NAME VARCHAR(32) DEFAULT '', "    'last name
            Query = Query & " FIRST_NAME VARCHAR(32) DEFAULT '', "    'first name
            Query = Query & " MIDDLE_NAME VARCHAR(32) DEFAULT '', "   '  middle name
            Query = Query & " AETITLE VARCHAR(32) DEFAULT '', "  ' aetitle
            Query = Query & " STUDY_RESERV_DATE VARCHAR(14) DEFAULT '', "    '촬영일
            Query = Query & " ORDER_MODALITY VARCHAR(8) DEFAULT '', "    '장비명
            Query = Query & " ACCESSION_NUM VARCHAR(32) DEFAULT '', "    'accession num
            Query = Query & " ORDER_STATUS VARCHAR(32) DEFAULT '', "    '처방상태
            Query = Query & " ORDER_CODE VARCHAR(32) DEFAULT '', "    '처방코드
            Query = Query & " ORDER_NAME VARCHAR(64) DEFAULT '', "    '처방명
            Query = Query & " ORDER_REASON VARCHAR(255) DEFAULT '', "    '처방사유(임상정보)
            Query = Query & " STUDY_REMARK TEXT, "    '검사소견
            Query = Query & " ORDER_BODYPART VARCHAR(32) DEFAULT '', "    '부위
            Query = Query & " CHARGE_DOC_ID VARCHAR(32) DEFAULT '', "    '처방의id
            Query = Query & " CHARGE_DOC_NAME VARCHAR(64) DEFAULT '', "    '처방의이름
            Query = Query & " CONSULT_DOC_ID VARCHAR(32) DEFAULT '', "    '협진id
            Query = Query & " CONSULT_DOC_NAME VARCHAR(64) DEFAULT '', "   '협진이름
            Query = Query & " ORDER_DEPT VARCHAR(64) DEFAULT '', "    '처방과
            Query = Query & " ORDER_DATE VARCHAR(14) DEFAULT '', "    '처방날짜
            Query = Query & " ORDER_NO VARCHAR(32) DEFAULT '', "    'Order NO
            Query = Query & " PATIENT_IO VARCHAR(1) DEFAULT '', "    'i/o환자구분
            Query = Query & " PATIENT_WARD VARCHAR(64) DEFAULT '', "    '병동/입원실번호
            Query = Query & " IO_DATE VARCHAR(14) DEFAULT '', "    '입원날짜
            Query = Query & " PATIENT_BIRTH_DATE VARCHAR(8) DEFAULT '', "    '생년월일
            Query = Query & " PATIENT_SEX VARCHAR(1) DEFAULT '', "    '환자성별
            Query = Query & " ORDER_DIAG TEXT, "    '환자질환
            Query = Query & " PATIENT_BLOOD VARCHAR(8) DEFAULT '', "    'ABO/RH
            Query = Query & " ORDER_CNT INTEGER DEFAULT 0, "    '처방차수(횟수)
            Query = Query & " GROUP1 VARCHAR(32) DEFAULT '', "   'group1
            Query = Query & " GROUP2 VARCHAR(32) DEFAULT '', "    'group2
            Query = Query & " GROUP3 VARCHAR(32) DEFAULT '', "  'group3
            Query = Query & " ORDER_COMMENT TEXT, "    '처방 비고
            Query = Query & " EXTENSION1 VARCHAR(255) DEFAULT '', "    '예비1
            Query = Query & " EXTENSION2 VARCHAR(255) DEFAULT '', "    '예비2
            Query = Query & " EXTENSION3 VARCHAR(255) DEFAULT '', "    '예비3
            Query = Query & " EXTENSION4 VARCHAR(255) DEFAULT '', "    '예비4
            Query = Query & " EXTENSION5 VARCHAR(255) DEFAULT '', "    '예비5
            Query = Query & " EXTENSION6 VARCHAR(255) DEFAULT '', "    '예비6
            Query = Query & " EXTENSION7 VARCHAR(255) DEFAULT '', "    '예비7
            Query = Query & " EXTENSION8 VARCHAR(255) DEFAULT '', "    '예비8
            Query = Query & " EXTENSION9 VARCHAR(255) DEFAULT '', "    '예비9
            Query = Query & " EXTENSION10 VARCHAR(255) DEFAULT '', "    '예비10
            Query = Query & " PRIMARY KEY ( ORDER_KEY )) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If


            DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the report table on first run, with REPORT_KEY likewise supplied by the caller.
    ''' ACCESSION_NUM is a plain unindexed column with no foreign key, so any link to order rows
    ''' exists only in the values written.
    ''' </summary>
    Private Sub ZettaPACSReportCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)


        If dt.Rows.Count = 0 Then
            Query = " CREATE TABLE " & tbName & " ( "
            Query = Query & " REPORT_KEY INTEGER NOT NULL, "    'key
            Query = Query & " CREATE_DATE VARCHAR(14) DEFAULT '', "    'pelnodex 생성 날짜
            Query = Query & " FLAG VARCHAR(14) DEFAULT '', "    'pelnodex 작업 FLAG(99:작업완료)
            Query = Query & " ACCESSION_NUM VARCHAR(32) DEFAULT '', "    'accession num
            Query = Query & " REPORT_STAT INTEGER DEFAULT 0, "    '보고서 상태
            Query = Query & " DICTATE_DOC_ID VARCHAR(64) DEFAULT '', "    '판독의 ID
            Query = Query & " DICTATE_DOC_NAME VARCHAR(128) DEFAULT '', "   '판독의 명
            Query = Query & " DICTATE_DATE VARCHAR(14) DEFAULT '', "    '판독의 날짜
            Query = Query & " READ_DOC_ID VARCHAR(64) DEFAULT '', "    '영상의학과의
            Query = Query & " READ_DOC_NAME VARCHAR(128) DEFAULT '', "    '영상의학과의 명
            Query = Query & " READ_DATE VARCHAR(14) DEFAULT '', "    '영상의학과의 날짜
            Query = Query & " CONFIRM_DOC_ID VARCHAR(64) DEFAULT '', "    '확인의학과의
            Query = Query & " CONFIRM_DOC_NAME VARCHAR(128) DEFAULT '', "    '확인의학과의 명
            Query = Query & " CONFIRM_DATE VARCHAR(14) DEFAULT '', "    '확인의학과의 날짜
            Query = Query & " ADDCONFIRM_DOC_ID VARCHAR(32) DEFAULT '', "    '추가확인의학과
            Query = Query & " ADDCONFIRM_DOC_NAME VARCHAR(64) DEFAULT '', "    '추가확인의학과 명
            Query = Query & " ADDCONFIRM_DATE VARCHAR(14) DEFAULT '', "    '추가확인의학과 날짜
            Query = Query & " REPORT_TEXT TEXT, "    '판독문
            Query = Query & " CONCLUSION TEXT, "    '결론
            Query = Query & " REPORT_TYPE VARCHAR(1) DEFAULT '', "    'submit     (Visiblity) // R은 Readonly, t도연로 Text편집
            Query = Query & " EXTENSION1 VARCHAR(255) DEFAULT '', "    '예비1
            Query = Query & " EXTENSION2 VARCHAR(255) DEFAULT '', "    '예비2
            Query = Query & " EXTENSION3 VARCHAR(255) DEFAULT '', "    '예비3
            Query = Query & " PRIMARY KEY ( REPORT_KEY )) "

            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If


            DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub


    ''' <summary>
    ''' Creates the check-log table on first run.
    ''' </summary>
    Private Sub TableCheckLogCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)


        If dt.Rows.Count = 0 Then
            Query = " CREATE TABLE " & tbName & " ( "
            Query = Query & " kcl_date timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, "    '날짜
            Query = Query & " kcl_version VARCHAR(20) DEFAULT '', "    '버전
            Query = Query & " kcl_computer VARCHAR(50) DEFAULT '', "    '컴퓨터명
            Query = Query & " kcl_user VARCHAR(50) DEFAULT '', "   '사용자
            Query = Query & " kcl_etc1 VARCHAR(255) DEFAULT '', "    '예비1
            Query = Query & " kcl_etc2 VARCHAR(255) DEFAULT '', "    '예비2
            Query = Query & " kcl_etc3 VARCHAR(255) DEFAULT '', "    '예비3
            Query = Query & " kcl_etc4 VARCHAR(255) DEFAULT '', "    '예비4
            Query = Query & " kcl_etc5 VARCHAR(255) DEFAULT '', "    '예비5
            ' kcl_date has one-second resolution. Two rows for the same kcl_version inserted
            ' within the same second with the default time collide on the key, and the second
            ' insert fails.
            Query = Query & " PRIMARY KEY ( kcl_date, kcl_version )) "

            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' The full CREATE statement is written to the daily log before it runs, whether or not
            ' it then succeeds, and this entry names TableCheckLogCreate as its source.
            ErrLog2(Query)

            DB_EXECUTE(myCon, Query, DbName)
        End If


    End Sub

    ''' <summary>
    ''' Creates the table named tbName on first run, keyed by the auto-numbered il_auto, with a
    ''' lookup index on the identifying columns.
    ''' </summary>
    Private Sub infectListCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)


        If dt.Rows.Count = 0 Then
            Query = " CREATE TABLE " & tbName & " ( "
            Query = Query & " il_auto DOUBLE NOT NULL AUTO_INCREMENT, "    '자동증가
            ' Every column from here on is NOT NULL. Only il_check1, il_check2, il_check3,
            ' il_status and il_dc have a default ('0'), so inserts are expected to give a value
            ' for each of the others unless the server's SQL mode supplies an implicit one.
            Query = Query & " il_saup VARCHAR(2) NOT NULL, "    '사업자번호
            Query = Query & " il_weibgu VARCHAR(1) NOT NULL, "    '외래입원
            Query = Query & " il_chart VARCHAR(8) NOT NULL, "    '차트번호
            Query = Query & " il_yuhyung VARCHAR(2) NOT NULL, "    '유형
            Query = Query & " il_jinchal VARCHAR(2) NOT NULL, "    '진찰료부호
            Query = Query & " il_ymd VARCHAR(10) NOT NULL, "    '년월일
            Query = Query & " il_index VARCHAR(2) NOT NULL, "    '인덱스- 01 : 진단  02: 감염관리
            Query = Query & " il_infectgubun VARCHAR(2) NOT NULL, "    '구분코드
            Query = Query & " il_infectcode VARCHAR(10) NOT NULL, "    '감염병코드
            Query = Query & " il_infectname VARCHAR(255) NOT NULL, "    '감염병명
            Query = Query & " il_check1 VARCHAR(1) NOT NULL DEFAULT '0', "   '감염병확진
            Query = Query & " il_check2 VARCHAR(1) NOT NULL DEFAULT '0', "   '제2급감염병 집단사환
            Query = Query & " il_check3 VARCHAR(1) NOT NULL DEFAULT '0', "
            Query = Query & " il_status VARCHAR(1) NOT NULL DEFAULT '0', "    '상태
            Query = Query & " il_suname VARCHAR(50) NOT NULL, "    '수진자명
            Query = Query & " il_sex VARCHAR(1) NOT NULL, "    '성별
            Query = Query & " il_birthday VARCHAR(8) NOT NULL, "    '생년월일
            Query = Query & " il_jumin VARCHAR(13) NOT NULL, "   '주민번호
            Query = Query & " il_piboname VARCHAR(50) NOT NULL, "    '피보험자명
            Query = Query & " il_tel VARCHAR(20) NOT NULL, "    '전화
            Query = Query & " il_hptel VARCHAR(20) NOT NULL, "    '핸드폰
            Query = Query & " il_post VARCHAR(6) NOT NULL, "    '우편번호
            Query = Query & " il_juso VARCHAR(255) NOT NULL, "    '주소
            Query = Query & " il_bunji VARCHAR(255) NOT NULL, "    '번지
            Query = Query & " il_wekuk VARCHAR(1) NOT NULL, "    '의료급여외국인
            Query = Query & " il_docname VARCHAR(50) NOT NULL, "    '의사명
            Query = Query & " il_docmeonheo VARCHAR(10) NOT NULL, "    '의사면허번호
            Query = Query & " il_yoyangkiho VARCHAR(8) NOT NULL, "    '요양기호
            Query = Query & " il_dc VARCHAR(1) NOT NULL DEFAULT '0', "    'DC유무
            Query = Query & " il_inuser VARCHAR(20) NOT NULL, "   '입력id
            Query = Query & " il_indate VARCHAR(20) NOT NULL, "   '입력일
            Query = Query & " il_etc1 VARCHAR(255) NOT NULL, "    '예비1
            Query = Query & " il_etc2 VARCHAR(255) NOT NULL, "    '예비2
            Query = Query & " il_etc3 VARCHAR(255) NOT NULL, "    '예비3
            Query = Query & " il_etc4 VARCHAR(255) NOT NULL, "    '예비4
            Query = Query & " il_etc5 VARCHAR(255) NOT NULL, "    '예비5
            Query = Query & " PRIMARY KEY ( il_auto ), "
            ' infectindex1 leads with il_saup and then il_weibgu, so it helps most when lookups
            ' give its leading columns in this order.
            Query = Query & " INDEX infectindex1 ( il_saup, il_weibgu, il_chart, il_yuhyung, il_jinchal, il_ymd, il_infectgubun, il_infectcode )) "


            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, Query, DbName)
        End If


    End Sub


    ''' <summary>
    ''' Creates the table named tbName on first run, auto-numbered by fc_auto and indexed on the
    ''' identifying columns plus fc_dc.
    ''' </summary>
    Private Sub FirstChartCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)


        If dt.Rows.Count = 0 Then
            Query = " CREATE TABLE " & tbName & " ( "
            Query = Query & " fc_auto DOUBLE NOT NULL AUTO_INCREMENT, "    '자동증가
            Query = Query & " fc_saup VARCHAR(2) NOT NULL, "    '사업자
            Query = Query & " fc_chart VARCHAR(8) NOT NULL, "    '차트번호
            Query = Query & " fc_suname VARCHAR(50) DEFAULT '', "   '수진자 명
            Query = Query & " fc_weibgu VARCHAR(1) NOT NULL, "    '외래입원
            Query = Query & " fc_yuhyung VARCHAR(2) NOT NULL, "    '유형
            Query = Query & " fc_jinchal VARCHAR(2) NOT NULL, "    '진찰료부호
            Query = Query & " fc_fymd VARCHAR(8) DEFAULT '', "    '최초내원일
            Query = Query & " fc_sex VARCHAR(1) DEFAULT '', "    '성별
            Query = Query & " fc_age VARCHAR(3) DEFAULT '', "    '나이
            Query = Query & " fc_cc TEXT, "    '주증상
            Query = Query & " fc_pi  TEXT, "    '현병력
            Query = Query & " fc_phx  TEXT, "   '개인력
            Query = Query & " fc_shx TEXT, "    '수술력
            Query = Query & " fc_fhx  TEXT, "   '가족력
            Query = Query & " fc_ros  TEXT, "   '복합증상
            Query = Query & " fc_dc  VARCHAR(1) NOT NULL DEFAULT '0', "    'dc
            ' The fc_etc columns have no DEFAULT '' clause, so a value left out of an insert is
            ' stored as NULL rather than an empty string.
            Query = Query & " fc_etc1 VARCHAR(255), "    '예비1
            Query = Query & " fc_etc2 VARCHAR(255), "    '예비2
            Query = Query & " fc_etc3 VARCHAR(255), "    '예비3
            Query = Query & " fc_etc4 VARCHAR(255), "    '예비4
            Query = Query & " fc_etc5 VARCHAR(255), "    '예비5
            Query = Query & " PRIMARY KEY ( fc_auto),"
            Query = Query & " INDEX firstchartIdx1 ( fc_saup, fc_chart,  fc_weibgu, fc_yuhyung, fc_jinchal, fc_fymd, fc_dc) ) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Query, DbName)
        End If


    End Sub

    ''' <summary>
    ''' The CREATE uses the fixed name hcheopdata, independent of tbName. IF NOT EXISTS turns the
    ''' statement into a no-op if the schema check above missed an existing table.
    ''' </summary>
    Private Sub hCheopDataCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim dt As DataTable
        dt = TableSchema_SetDataTable(myCon, DbName, tbName)


        If dt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS hcheopdata( "
            Query = Query & " cd_auto INT NOT NULL AUTO_INCREMENT, "    '자동증가
            Query = Query & " cd_jrauto INT NOT NULL DEFAULT 0, "
            Query = Query & " cd_jyauto INT NOT NULL DEFAULT 0, "
            Query = Query & " cd_index INT(1) NOT NULL DEFAULT '0', "
            Query = Query & " cd_ymd VARCHAR(8) NOT NULL DEFAULT '', "    '진료일
            Query = Query & " cd_saup VARCHAR(2) NOT NULL DEFAULT '', "    '사업자
            Query = Query & " cd_chart VARCHAR(8) NOT NULL DEFAULT '',"       '차트번호
            Query = Query & " cd_suname VARCHAR(50) NOT NULL DEFAULT '', "   '수진자 명
            Query = Query & " cd_yscode VARCHAR(8) NOT NULL DEFAULT '', "   '경영코드-수가
            Query = Query & " cd_byscode VARCHAR(8) NOT NULL DEFAULT '', "   '본인부담상한액코드
            Query = Query & " cd_chcode VARCHAR(20) NOT NULL DEFAULT '', "   '처방코드
            Query = Query & " cd_gubun VARCHAR(10) NOT NULL DEFAULT '', "   '구분
            Query = Query & " cd_bunryu1 VARCHAR(50) NOT NULL DEFAULT '', "  '분류
            Query = Query & " cd_jujung VARCHAR(255) NOT NULL DEFAULT '', "   '상병
            Query = Query & " cd_myung VARCHAR(50) NOT NULL DEFAULT '', "    '약품명
            Query = Query & " cd_hanja VARCHAR(50) NOT NULL DEFAULT '', "    '한자
            ' These TEXT columns are NOT NULL with no default, so inserts are expected to give
            ' both cd_chamgo and cd_orderchamgo; an empty string is enough.
            Query = Query & " cd_chamgo TEXT NOT NULL , "
            Query = Query & " cd_orderchamgo TEXT NOT NULL , "
            Query = Query & " cd_haesu INT(3) NOT NULL DEFAULT 0, "    '일수
            Query = Query & " cd_chongto INT(3) NOT NULL DEFAULT 0, "    '총 투약량
            Query = Query & " cd_cc INT(5) NOT NULL DEFAULT 0, "   'CC
            Query = Query & " cd_cheop INT(3) NOT NULL DEFAULT 0, "
            Query = Query & " cd_pack INT(3) NOT NULL DEFAULT 0, "    '팩
            Query = Query & " cd_kumak DOUBLE NOT NULL DEFAULT 0, "   '금액
            Query = Query & " cd_seq INT NOT NULL DEFAULT 0, "   '초기 진행된 차수
            Query = Query & " cd_bseq INT NOT NULL DEFAULT 0, "
            Query = Query & " cd_user VARCHAR(50) NOT NULL DEFAULT '', "    '사용자ID
            Query = Query & " cd_dc CHAR(1) NOT NULL DEFAULT '0', "    'dc유무
            Query = Query & " PRIMARY KEY (cd_auto),"
            Query = Query & " INDEX cdindex1(cd_jyauto, cd_jrauto), "
            ' cdindex2 and cdindex3 hold the same two columns in opposite order, so lookups that
            ' filter on cd_ymd alone or cd_chart alone can each use a leftmost prefix.
            Query = Query & " INDEX cdindex2(cd_ymd, cd_chart), "
            Query = Query & " INDEX cdindex3(cd_chart, cd_ymd), "
            ' cdindex4 and cdindex5 share the leading (cd_index, cd_user) pair and differ only in
            ' the third column, serving lookups by cd_chcode or by cd_myung within the same
            ' cd_index and cd_user.
            Query = Query & " INDEX cdindex4(cd_index, cd_user, cd_chcode), "
            Query = Query & " INDEX cdindex5(cd_index, cd_user, cd_myung) "
            ' The closing parenthesis stands on its own, so the last index clause above must have
            ' no trailing comma.
            Query = Query & " )"
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub


End Class
