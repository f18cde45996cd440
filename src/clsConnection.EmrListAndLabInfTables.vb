' Creates, and in a few cases upgrades, the MySQL/MariaDB tables owned by this part of
' clsConnection. Each private Sub takes an open connection, a database name and a table name, and
' asks TableSchema_SetDataTable for that table's schema. An empty result is taken as "table
' missing", so the Sub builds a CREATE TABLE IF NOT EXISTS statement by string concatenation and
' runs it through DB_EXECUTE. ntCreate, EMRListCreate and CodInfCreate also handle a table that
' already exists: they test one marker column with FieldExist and, if it is absent, send a single
' ALTER TABLE that brings the older layout up to the current one. The only shared state read here
' is WSREC.DBEtc, which chooses extra engine options. The order needed is within each Sub: schema
' lookup first, then either create or alter.
Imports MySql.Data.MySqlClient
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports pelnodexCalculateStructure.pelnodexStructure
Imports pelnodexCalculateStructure.clsCalculateStructure

Partial Public Class clsConnection

#Region " Table Create Query 생성 "
    ''' <summary>
    ''' Builds the schedule table keyed by an auto-increment BIGINT, so callers never supply
    ''' sc_auto. Each row belongs to one sc_user and one sc_ymd.
    ''' </summary>
    Private Sub MainScheduleCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Query As String = ""

        ' Zero schema rows means the table is absent. IF NOT EXISTS in the statement is a second
        ' guard, so a table the lookup missed is left unchanged rather than raising an error.
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            ' This statement qualifies the table with DbName. It is therefore created in that
            ' database whichever database the connection currently has selected.
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query += " sc_auto BIGINT NOT NULL AUTO_INCREMENT , "
            Query += " sc_user VARCHAR(50) NOT NULL DEFAULT '' , "
            Query += " sc_ymd VARCHAR(8) NOT NULL DEFAULT '' , "
            Query += " sc_title VARCHAR(255) DEFAULT '' , "
            Query += " sc_neayong TEXT  , "
            Query += " sc_sdate VARCHAR(8) DEFAULT '' , "
            Query += " sc_edate VARCHAR(8) DEFAULT '' , "
            Query += " sc_color VARCHAR(50) DEFAULT '' , "
            Query += " sc_chk CHAR(2) DEFAULT '' , "
            Query += " sc_etc1 VARCHAR(255) DEFAULT '' , "
            Query += " sc_etc2 VARCHAR(255) DEFAULT '' , "
            Query += " sc_etc3 VARCHAR(255) DEFAULT '' , "
            Query += " sc_etc4 VARCHAR(255) DEFAULT '' , "
            Query += " sc_etc5 VARCHAR(255) DEFAULT '' , "
            Query += " PRIMARY KEY (sc_auto), "
            ' The composite index serves lookups that filter on sc_user first, then sc_ymd, then
            ' sc_chk. A query on sc_ymd alone cannot use its leftmost prefix.
            Query += " INDEX scidx (sc_user, sc_ymd, sc_chk) ) "
            ' When WSREC.DBEtc is "4", table options for the MariaDB Aria engine are appended
            ' after the closing parenthesis. The table then uses page row format with
            ' Transactional=0. Any other value leaves the server's default engine in place.
            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0"
            End If
            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Builds the program list. A row is identified by the four-part key, and the three *seq
    ''' integers give display order.
    ''' </summary>
    Private Sub ProgramNewCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Query As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' pro_index defaults to '2' and is part of the primary key. An INSERT that omits it
            ' files the row under '2', and the same code, group and subgroup may exist once per
            ' pro_index value.
            Query += " pro_index CHAR(1) NOT NULL DEFAULT '2', "
            Query += " pro_code VARCHAR(15) NOT NULL DEFAULT '' , "
            Query += " pro_group VARCHAR(100) NOT NULL DEFAULT '' , "
            Query += " pro_subgroup VARCHAR(100) NOT NULL DEFAULT '' , "
            Query += " pro_myung VARCHAR(100) DEFAULT '' , "
            Query += " pro_seq INTEGER DEFAULT 0, "
            Query += " pro_groupseq INTEGER DEFAULT 0, "
            Query += " pro_subgroupseq INTEGER DEFAULT 0, "
            Query += " pro_remark VARCHAR(255) DEFAULT '' , "
            Query += " pro_hanbang CHAR(1) DEFAULT '0' , "
            Query += " pro_kind CHAR(1) DEFAULT '0' , "
            Query += " pro_dismenu CHAR(1) DEFAULT '0' , "
            Query += " pro_dislogin CHAR(1) DEFAULT '0' , "
            Query += " pro_etc1 VARCHAR(255) DEFAULT '' , "
            Query += " pro_etc2 VARCHAR(255) DEFAULT '' , "
            Query += " pro_etc3 VARCHAR(255) DEFAULT '' , "
            Query += " pro_etc4 VARCHAR(255) DEFAULT '' , "
            Query += " pro_etc5 VARCHAR(255) DEFAULT '' , "
            Query += " PRIMARY KEY (pro_index, pro_code, pro_group, pro_subgroup), "
            ' The index is a separate ordering key on the three sequence numbers. Sorting by seq,
            ' then groupseq, then subgroupseq can read rows in index order.
            Query += " INDEX proIdx (pro_seq, pro_groupseq, pro_subgroupseq) ) "
            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0"
            End If
            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Builds a per-patient log. The key (ptl_ymd, ptl_date, ptl_chart) allows one row per chart
    ''' per ptl_date value within a ptl_ymd.
    ''' </summary>
    Private Sub patientTripListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Query As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            ' The table name is not prefixed with DbName. It lands in whatever database is current
            ' on myCon when DB_EXECUTE runs the statement.
            Query = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            Query += " ptl_ymd VARCHAR(8) NOT NULL , "
            Query += " ptl_date VARCHAR(20) NOT NULL , "
            Query += " ptl_chart VARCHAR(8) NOT NULL, "
            Query += " ptl_suname VARCHAR(50) NOT NULL, "
            Query += " ptl_gubun VARCHAR(2) NOT NULL, "
            Query += " ptl_gubunname VARCHAR(100) NOT NULL, "
            Query += " ptl_computername VARCHAR(100) NOT NULL, "
            Query += " ptl_inuser VARCHAR(20) DEFAULT '', "
            Query += " ptl_etc1 VARCHAR(255) DEFAULT '', "
            Query += " ptl_etc2 VARCHAR(255) DEFAULT '', "
            Query += " ptl_etc3 VARCHAR(255) DEFAULT '', "
            Query += " ptl_etc4 VARCHAR(255) DEFAULT '', "
            Query += " ptl_etc5 VARCHAR(255) DEFAULT '', "
            ' Every column before the etc fields is NOT NULL without a default. Each INSERT must
            ' supply ptl_ymd through ptl_computername, or strict SQL mode rejects the row.
            Query += " PRIMARY KEY ( ptl_ymd, ptl_date, ptl_chart )) "
            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0"
            End If
            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Builds the employee table. The key (emp_bcode, emp_code, emp_ymd) lets one employee code
    ''' keep several rows that differ by emp_ymd.
    ''' </summary>
    Private Sub EmployeeCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Query As String = ""

        ' The returned schema is not consulted. The CREATE below runs on every call, and IF NOT
        ' EXISTS is what leaves an existing table untouched.
        Call TableSchema_SetDataTable(myCon, DbName, tbName)
        Query = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
        Query += " emp_bcode VARCHAR(2) NOT NULL , "
        Query += " emp_code VARCHAR(20) NOT NULL , "
        Query += " emp_ymd VARCHAR(8) NOT NULL , "
        Query += " emp_eymd VARCHAR(8) NOT NULL , "
        Query += " emp_userid VARCHAR(20) NOT NULL, "
        Query += " emp_name VARCHAR(50) DEFAULT '', "
        Query += " emp_ename VARCHAR(50) DEFAULT '', "
        Query += " emp_position VARCHAR(20) NOT NULL, "
        Query += " emp_meonheo VARCHAR(10) NOT NULL, "
        Query += " emp_jumin VARCHAR(48) NOT NULL, "
        Query += " emp_sex VARCHAR(1) NOT NULL, "
        Query += " emp_birthday VARCHAR(8) NOT NULL, "
        Query += " emp_tel VARCHAR(20) DEFAULT '', "
        Query += " emp_hptel VARCHAR(20) DEFAULT '', "
        Query += " emp_email VARCHAR(60) DEFAULT '', "
        Query += " emp_post VARCHAR(6) DEFAULT '', "
        Query += " emp_juso VARCHAR(255) DEFAULT '', "
        Query += " emp_university VARCHAR(100) DEFAULT '', "
        Query += " emp_hakbun VARCHAR(20) DEFAULT '', "
        Query += " emp_chamgo VARCHAR(255) DEFAULT '', "
        ' MEDIUMBLOB holds up to 16 MB of binary data per row. This is the only binary column in
        ' the table.
        Query += " emp_sign MEDIUMBLOB, "
        Query += " emp_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        Query += " emp_inuser VARCHAR(20) DEFAULT '', "
        Query += " emp_upuser VARCHAR(20) DEFAULT '', "
        Query += " emp_dcuser VARCHAR(20) DEFAULT '', "
        Query += " emp_indate VARCHAR(20) DEFAULT '', "
        Query += " emp_update VARCHAR(20) DEFAULT '', "
        Query += " emp_dcdate VARCHAR(20) DEFAULT '', "
        Query += " emp_etc1 VARCHAR(255) DEFAULT '', "
        Query += " emp_etc2 VARCHAR(255) DEFAULT '', "
        Query += " emp_etc3 VARCHAR(255) DEFAULT '', "
        Query += " emp_etc4 VARCHAR(255) DEFAULT '', "
        Query += " emp_etc5 VARCHAR(255) DEFAULT '', "
        Query += " PRIMARY KEY ( emp_bcode, emp_code, emp_ymd )) "
        ' Unlike the other Subs here, no WSREC.DBEtc engine clause is appended. This table always
        ' takes the server's default engine.
        Call DB_EXECUTE(myCon, Query, DbName)
    End Sub

    ''' <summary>
    ''' Keeps the schema table and the columns it holds in one place: it creates the table when
    ''' absent and otherwise upgrades an older layout that lacks the file and notice columns.
    ''' </summary>
    Private Sub ntCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Query As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        ' The DataTable is kept in dt rather than discarded. The Else branch passes it to
        ' FieldExist to decide whether an upgrade is needed.
        If dt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS nt ( "
            Query += " nt_ymd VARCHAR(8) NOT NULL, "
            Query += " nt_time VARCHAR(8) NOT NULL, "
            Query += " nt_title VARCHAR(255) DEFAULT ' ', "
            Query += " nt_neyong TEXT, "
            Query += " nt_gubun CHAR(1) DEFAULT ' ', "
            Query += " nt_exe VARCHAR(60) DEFAULT ' ', "
            Query += " nt_notice TEXT , "
            Query += " nt_index VARCHAR(1) DEFAULT '0', "
            Query += " nt_filename VARCHAR(255) DEFAULT ' ', "
            Query += " nt_fileetc VARCHAR(255) DEFAULT ' ', "
            Query += " nt_etc1 VARCHAR(60) DEFAULT ' ', "
            Query += " nt_etc2 VARCHAR(60) DEFAULT ' ', "
            Query += " nt_etc3 VARCHAR(60) DEFAULT ' ', "
            Query += " PRIMARY KEY ( nt_ymd , nt_time ), "
            ' This index leads with nt_index, so listing rows for one nt_index value in date and
            ' time order avoids a full scan.
            Query += " INDEX ntIndex1 ( nt_index, nt_ymd, nt_time ) )"
            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, Query, DbName)
        Else
            ' nt_fileetc acts as the marker for the whole upgrade. If it is present, all four
            ' added columns and the index are assumed present too, and nothing is altered.
            If FieldExist(dt, "nt_fileetc") = False Then
                Query = " ALTER TABLE " & tbName
                ' nt_title is widened to VARCHAR(255) in the same statement, matching the CREATE
                ' definition above.
                Query += " MODIFY nt_title VARCHAR(255) DEFAULT ' ', "
                ' Each ADD uses AFTER nt_exe, so every later clause lands in front of the earlier
                ' ones. Trace: exe, fileetc → exe, filename, fileetc → exe, index, filename,
                ' fileetc → exe, notice, index, filename, fileetc. This reproduces the CREATE
                ' column order.
                Query += " ADD nt_fileetc VARCHAR(255) DEFAULT ' ' AFTER nt_exe, "
                Query += " ADD nt_filename VARCHAR(255) DEFAULT ' ' AFTER nt_exe, "
                Query += " ADD nt_index VARCHAR(1) DEFAULT '0' AFTER nt_exe, "
                Query += " ADD nt_notice TEXT AFTER nt_exe, "
                ' The index is added in the same ALTER, after the columns it needs. Splitting it
                ' into a separate earlier statement would fail because nt_index would not yet
                ' exist.
                Query += " ADD INDEX ntIndex1 ( nt_index, nt_ymd, nt_time ) "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the EMR document list. Each row is one document instance, identified by el_auto, with
    ''' its patient, form and audit fields copied onto the row.
    ''' </summary>
    Private Sub EMRListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Query As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            ' AUTO_INCREMENT on a DOUBLE column is accepted by MySQL and MariaDB. el_auto still
            ' receives integral values 1, 2, 3 and so on as rows are inserted.
            Query += " el_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            Query += " el_saup VARCHAR(2) NOT NULL, "
            Query += " el_weibgu VARCHAR(1) NOT NULL, "
            Query += " el_chart VARCHAR(8) NOT NULL, "
            Query += " el_yuhyung VARCHAR(2) NOT NULL, "
            Query += " el_jinchal VARCHAR(2) NOT NULL, "
            Query += " el_ymd VARCHAR(10) NOT NULL, "
            Query += " el_inkey VARCHAR(100) NOT NULL, "
            Query += " el_type VARCHAR(1) NOT NULL DEFAULT '0', "
            Query += " el_index VARCHAR(10) NOT NULL, "
            Query += " el_code VARCHAR(20) NOT NULL, "
            Query += " el_seq INTEGER NOT NULL, "
            Query += " el_count INTEGER DEFAULT 1, "
            Query += " el_oauto DOUBLE NOT NULL, "
            Query += " el_suname VARCHAR(50) NOT NULL, "
            Query += " el_sex VARCHAR(1) NOT NULL, "
            Query += " el_age VARCHAR(3) NOT NULL, "
            Query += " el_bscode VARCHAR(20) NOT NULL, "
            Query += " el_computer VARCHAR(50) NOT NULL, "
            Query += " el_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            Query += " el_mrfkind VARCHAR(60) DEFAULT ' ', "
            Query += " el_mrfetc2 VARCHAR(255) DEFAULT ' ', "
            Query += " el_mrfgubun CHAR(1) DEFAULT '0',  "
            ' From el_inuser through el_etc5, the VARCHAR columns are NOT NULL without defaults.
            ' Every INSERT must provide all of them, even as empty strings.
            Query += " el_inuser VARCHAR(20) NOT NULL, "
            Query += " el_upuser VARCHAR(20) NOT NULL, "
            Query += " el_dcuser VARCHAR(20) NOT NULL, "
            Query += " el_indate VARCHAR(20) NOT NULL, "
            Query += " el_update VARCHAR(20) NOT NULL, "
            Query += " el_dcdate VARCHAR(20) NOT NULL, "
            Query += " el_incert TEXT, "
            Query += " el_upcert TEXT, "
            Query += " el_dccert TEXT, "
            Query += " el_etc1 VARCHAR(255) NOT NULL, "
            Query += " el_etc2 VARCHAR(255) NOT NULL, "
            Query += " el_etc3 VARCHAR(255) NOT NULL, "
            Query += " el_etc4 VARCHAR(255) NOT NULL, "
            Query += " el_etc5 VARCHAR(255) NOT NULL, "
            Query += " PRIMARY KEY ( el_auto ), "
            ' This ten-column index is used only when a query constrains its leading columns,
            ' starting with el_index and el_code. The second index serves lookups by el_inkey
            ' together with el_dc.
            Query += " INDEX emrelindex ( el_index, el_code, el_chart, el_ymd, el_weibgu, el_saup, el_yuhyung, el_jinchal, el_seq, el_dc ),"
            Query += " INDEX emrelindex2 ( el_inkey, el_dc )) "
            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, Query, DbName)
        Else
            ' el_mrfkind is the upgrade marker. Its absence triggers one ALTER that adds the three
            ' mrf columns and el_count together.
            If FieldExist(dt, "el_mrfkind") = False Then
                Query = " ALTER TABLE  " & tbName
                ' The AFTER targets are chained: mrfkind follows el_dc, mrfetc2 follows mrfkind
                ' and mrfgubun follows mrfetc2. The clause order therefore matters, because each
                ' target must already be added.
                Query += " ADD el_mrfkind VARCHAR(60) DEFAULT ' ' AFTER el_dc, "
                Query += " ADD el_mrfetc2 VARCHAR(255) DEFAULT ' ' AFTER el_mrfkind, "
                Query += " ADD el_mrfgubun CHAR(1) DEFAULT '0' AFTER el_mrfetc2, "
                ' Rows that already exist get this column's default, 1, as in the CREATE.
                Query += " ADD el_count INTEGER DEFAULT 1 AFTER el_seq "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the table of EMR reading requests. Each request carries its requester, the chart, a
    ''' period from erd_symd to erd_eymd, a status and separate accept and cancel audit fields.
    ''' </summary>
    Private Sub EMRReadingDemandCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Query As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            Query += " erd_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            Query += " erd_user VARCHAR(20) DEFAULT '', "
            Query += " erd_saup VARCHAR(2) DEFAULT '', "
            Query += " erd_chart VARCHAR(8) DEFAULT '', "
            Query += " erd_ymd VARCHAR(8) DEFAULT '', "
            Query += " erd_symd VARCHAR(8) DEFAULT '', "
            Query += " erd_eymd VARCHAR(8) DEFAULT '', "
            ' erd_suname through erd_bscode are NOT NULL with no default. A request row cannot be
            ' inserted without the patient fields, while the other columns fall back to their
            ' defaults.
            Query += " erd_suname VARCHAR(50) NOT NULL, "
            Query += " erd_sex VARCHAR(1) NOT NULL, "
            Query += " erd_age VARCHAR(3) NOT NULL, "
            Query += " erd_birthday VARCHAR(8) NOT NULL, "
            Query += " erd_ibymd VARCHAR(8) NOT NULL, "
            Query += " erd_bscode VARCHAR(20) NOT NULL, "
            Query += " erd_usetype VARCHAR(20) DEFAULT '', "
            Query += " erd_reason TEXT, "
            Query += " erd_status VARCHAR(1) DEFAULT '0', "
            Query += " erd_acuser VARCHAR(20) DEFAULT '', "
            Query += " erd_sdate VARCHAR(20) DEFAULT '', "
            Query += " erd_edate VARCHAR(20) DEFAULT '', "
            Query += " erd_refusereason TEXT, "
            Query += " erd_dc VARCHAR(1) DEFAULT '0', "
            Query += " erd_dcuser VARCHAR(20) DEFAULT '', "
            Query += " erd_indate VARCHAR(20) DEFAULT '', "
            Query += " erd_acdate VARCHAR(20) DEFAULT '', "
            Query += " erd_dcdate VARCHAR(20) DEFAULT '', "
            ' Three MEDIUMBLOB columns hold binary data for the request, accept and cancel steps.
            ' Each has a TEXT companion among the cert columns below.
            Query += " erd_insign MEDIUMBLOB, "
            Query += " erd_acsign MEDIUMBLOB, "
            Query += " erd_dcsign MEDIUMBLOB, "
            Query += " erd_incert TEXT, "
            Query += " erd_accert TEXT, "
            Query += " erd_dccert TEXT, "
            Query += " erd_etc1 VARCHAR(255) DEFAULT '', "
            Query += " erd_etc2 VARCHAR(255) DEFAULT '', "
            Query += " erd_etc3 VARCHAR(255) DEFAULT '', "
            Query += " erd_etc4 VARCHAR(255) DEFAULT '', "
            Query += " erd_etc5 VARCHAR(255) DEFAULT '', "
            Query += " PRIMARY KEY ( erd_auto ), "
            ' The index order (user, saup, chart, symd, eymd, dc) favours queries that start from
            ' the requesting user.
            Query += " INDEX emrerdindex1 ( erd_user, erd_saup, erd_chart, erd_symd, erd_eymd, erd_dc )) "
            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Builds the form catalogue. efl_index and efl_code together identify a form, and three
    ''' CHAR(1) flags default to '0'.
    ''' </summary>
    Private Sub EMRFormlistCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Query As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS emrformlist ( "
            Query += " efl_index VARCHAR(10) NOT NULL, "
            Query += " efl_code VARCHAR(20) NOT NULL, "
            Query += " efl_name VARCHAR(255)  DEFAULT '', "
            Query += " efl_essentiality CHAR(1) DEFAULT '0', "
            Query += " efl_deficiency CHAR(1) DEFAULT '0', "
            Query += " efl_fidelity CHAR(1) DEFAULT '0', "
            Query += " efl_etc1 VARCHAR(255) DEFAULT ' ', "
            Query += " efl_etc2 VARCHAR(255) DEFAULT ' ', "
            Query += " efl_etc3 VARCHAR(255) DEFAULT ' ', "
            Query += " efl_etc4 VARCHAR(255) DEFAULT ' ', "
            Query += " efl_etc5 VARCHAR(255) DEFAULT ' ', "
            ' The COMMENT is stored as table metadata only and does not affect behaviour. It is
            ' followed by the optional ENGINE options, which MySQL accepts in either order.
            Query += " PRIMARY KEY ( efl_index, efl_code )) "
            Query += " COMMENT = 'EMR서식리스트' "
            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    Private Sub bizMappingListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Query As String = ""

    End Sub

    Private Sub bizMappingCodeCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Query As String = ""

    End Sub

    ''' <summary>
    ''' Builds a list of outside lab sites. The key (ls_site, ls_ymd) lets one site keep several
    ''' rows that differ by ls_ymd.
    ''' </summary>
    Private Sub labSiteCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Query As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            Query += " ls_site VARCHAR(8) NOT NULL, "
            Query += " ls_ymd VARCHAR(8) NOT NULL, "
            Query += " ls_sitename VARCHAR(200) NOT NULL, "
            ' The three grade values are NOT NULL DOUBLE columns with no default. Every insert
            ' must supply all three numbers.
            Query += " ls_grade1 DOUBLE NOT NULL, "
            Query += " ls_grade2 DOUBLE NOT NULL, "
            Query += " ls_grade3 DOUBLE NOT NULL, "
            Query += " ls_etc1 VARCHAR(255) DEFAULT '', "
            Query += " ls_etc2 VARCHAR(255) DEFAULT '', "
            Query += " ls_etc3 VARCHAR(255) DEFAULT '', "
            Query += " PRIMARY KEY ( ls_site, ls_ymd )) "
            Query += " COMMENT = '위탁검사 업체리스트' "
            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Builds a number-tracking table in which ln_number is part of the primary key.
    ''' </summary>
    Private Sub lastNumberCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Query As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            Query += " ln_index VARCHAR(2) NOT NULL, "
            Query += " ln_ymd VARCHAR(8) NOT NULL, "
            Query += " ln_number INTEGER NOT NULL, "
            Query += " ln_etc1 VARCHAR(255) DEFAULT '', "
            Query += " ln_etc2 VARCHAR(255) DEFAULT '', "
            Query += " ln_etc3 VARCHAR(255) DEFAULT '', "
            ' Because ln_number is in the key, the same ln_index and ln_ymd can hold several rows
            ' that differ only by number, for example 5 and 6. Only an exact repeat of all three
            ' values is rejected.
            Query += " PRIMARY KEY ( ln_index, ln_ymd, ln_number )) "
            Query += " COMMENT = '최종번호테이블' "
            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Builds the lab patient-information table. Rows are keyed by PinAcpDte plus the numeric
    ''' PinExmNum, and every other column defaults to an empty string.
    ''' </summary>
    Private Sub PinInfCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Query As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            Query += " PinAcpDte VARCHAR(8) NOT NULL, "
            Query += " PinExmNum DOUBLE NOT NULL, "
            Query += " PinOcmNum VARCHAR(10) DEFAULT '', "
            Query += " PinPatNam VARCHAR(30) DEFAULT '', "
            Query += " PinResNum VARCHAR(48) DEFAULT '', "
            Query += " PinZipCod VARCHAR(6) DEFAULT '', "
            Query += " PinDtlAdr VARCHAR(200) DEFAULT '', "
            Query += " PinPhnNum VARCHAR(18) DEFAULT '', "
            Query += " PinAcpTim VARCHAR(4) DEFAULT '', "
            Query += " PinMdcTyp VARCHAR(1) DEFAULT '', "
            Query += " PinRefCmd VARCHAR(200) DEFAULT '', "
            Query += " PinEmlAdr VARCHAR(30) DEFAULT '', "
            Query += " PinHpnNum VARCHAR(18) DEFAULT '', "
            Query += " PinInsCod VARCHAR(2) DEFAULT '', "
            Query += " PinAssCod VARCHAR(13) DEFAULT '', "
            Query += " PinInsNum VARCHAR(20) DEFAULT '', "
            Query += " PinPasNam VARCHAR(30) DEFAULT '', "
            Query += " PinPasRes VARCHAR(48) DEFAULT '', "
            Query += " PinRelTyp VARCHAR(1) DEFAULT '', "
            Query += " PinAdpDte VARCHAR(12) DEFAULT '', "
            Query += " PinExpDte VARCHAR(12) DEFAULT '', "
            Query += " PinEntNam VARCHAR(100) DEFAULT '', "
            Query += " PinUpdDtm VARCHAR(12) DEFAULT '', "
            Query += " PinUidCod VARCHAR(10) DEFAULT '', "
            Query += " PinChkDte VARCHAR(8) DEFAULT '', "
            Query += " PinTranFlg VARCHAR(1) DEFAULT '', "
            Query += " PinTranDtm VARCHAR(14) DEFAULT '', "
            Query += " PinDelFlg VARCHAR(1) DEFAULT '', "
            Query += " PinJinCod VARCHAR(2) DEFAULT '', "
            ' PinExmNum is a DOUBLE, so key comparisons are numeric. 12 and 12.0 are the same key,
            ' whereas the string columns compare as text.
            Query += " PRIMARY KEY ( PinAcpDte, PinExmNum )) "
            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Builds the lab order lines. One PinInf-style key (PslAcpDte, PslExmNum) fans out into many
    ''' rows, distinguished by PslOdrNum.
    ''' </summary>
    Private Sub PslInfCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Query As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            Query += " PslAcpDte VARCHAR(8) NOT NULL, "
            Query += " PslExmNum DOUBLE NOT NULL, "
            Query += " PslOdrNum DOUBLE NOT NULL, "
            Query += " PslOdrCod VARCHAR(10) DEFAULT '', "
            ' Quantity, times and days are stored as strings with default '0'. Callers must
            ' convert them to numbers themselves before doing arithmetic.
            Query += " PslOdrQty VARCHAR(10) DEFAULT '0', "
            Query += " PslOdrTms VARCHAR(5) DEFAULT '0', "
            Query += " PslOdrDay VARCHAR(5) DEFAULT '0', "
            Query += " PslSpcRem VARCHAR(200) DEFAULT '', "
            Query += " PslChkDte VARCHAR(8) DEFAULT '', "
            Query += " PslAcpDtm VARCHAR(12) DEFAULT '', "
            Query += " PslGumCod VARCHAR(10) DEFAULT '', "
            Query += " PslOcmNum VARCHAR(10) DEFAULT '', "
            Query += " PslDelFlg VARCHAR(1) DEFAULT '', "
            Query += " PslOcsOdrNum VARCHAR(4) DEFAULT '', "
            Query += " PslTranFlg VARCHAR(1) DEFAULT '', "
            Query += " PslTranDtm VARCHAR(14) DEFAULT '', "
            ' PslTranAuto is NOT NULL with no default, unlike the other trailing columns. Every
            ' insert must supply it.
            Query += " PslTranAuto DOUBLE NOT NULL, "
            Query += " PRIMARY KEY ( PslAcpDte, PslExmNum, PslOdrNum )) "
            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Builds the lab results table. Each row is one result for one lab code and sub-code within an
    ''' accepted exam, with the result text in PrsMzhMnt.
    ''' </summary>
    Private Sub PrsInfCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Query As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            Query += " PrsAcpDte VARCHAR(8) NOT NULL, "
            Query += " PrsExmNum DOUBLE NOT NULL, "
            Query += " PrsOcmNum VARCHAR(10) NOT NULL, "
            Query += " PrsLabCod VARCHAR(10) NOT NULL, "
            Query += " PrsLabSubCod VARCHAR(8) NOT NULL, "
            Query += " PrsMzhMnt TEXT, "
            Query += " PrsAcpCod VARCHAR(10) DEFAULT '', "
            Query += " PrsAcpNum VARCHAR(10) DEFAULT '', "
            Query += " PrsSpmCod VARCHAR(10) DEFAULT '', "
            Query += " PrsChkDte VARCHAR(8) DEFAULT '', "
            Query += " PrSqlanFlg VARCHAR(1) DEFAULT '', "
            Query += " PrSqlanDtm VARCHAR(14) DEFAULT '', "
            ' Uniqueness spans all five key columns. The same PrsLabCod under two different
            ' PrsLabSubCod values gives two separate rows.
            Query += " PRIMARY KEY ( PrsAcpDte, PrsExmNum, PrsOcmNum, PrsLabCod, PrsLabSubCod )) "
            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Builds the lab code table and, for an older table without CodCodFlg, rebuilds its primary
    ''' key around that new leading column.
    ''' </summary>
    Private Sub CodInfCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim Query As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & tbName & " ( "
            Query += " CodCodFlg VARCHAR(1) NOT NULL DEFAULT '0', "
            Query += " CodLabCod VARCHAR(10) NOT NULL, "
            Query += " CodLabSeq INTEGER NOT NULL, "
            Query += " CodLabSubCod VARCHAR(10) DEFAULT '', "
            Query += " CodEleCod VARCHAR(9) DEFAULT '', "
            Query += " CodExmCod VARCHAR(20) DEFAULT '', "
            Query += " CodCodGub VARCHAR(1) DEFAULT '', "
            Query += " CodNam VARCHAR(200) DEFAULT '', "
            Query += " CodSubCodNam VARCHAR(200) DEFAULT '', "
            ' CodCodFlg leads the key. The same CodLabCod and CodLabSeq pair may exist once per
            ' flag value.
            Query += " PRIMARY KEY ( CodCodFlg, CodLabCod, CodLabSeq )) "
            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Call DB_EXECUTE(myCon, Query, DbName)
        Else
            ' CodCodFlg is the upgrade marker. If it is present the table is treated as current,
            ' and the ALTER below never runs twice.
            If FieldExist(dt, "CodCodFlg") = False Then
                Query = " ALTER TABLE " & tbName & " "
                ' Dropping and re-adding the key in one ALTER means the table is never left
                ' without a primary key between statements. If any clause fails, the whole change
                ' is rejected.
                Query += " DROP PRIMARY KEY, "
                ' Existing rows all receive '0' in the new column. The new key therefore succeeds
                ' only if every (CodLabCod, CodLabSeq) pair is already unique; one duplicate pair
                ' makes the entire ALTER fail.
                Query += " ADD CodCodFlg VARCHAR(1) NOT NULL DEFAULT '0' FIRST, "
                ' CodCodGub is placed after CodExmCod, which is its position in the CREATE layout
                ' above.
                Query += " ADD CodCodGub VARCHAR(1) DEFAULT '' AFTER CodExmCod, "
                Query += " ADD PRIMARY KEY ( CodCodFlg, CodLabCod, CodLabSeq ) "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
        End If

    End Sub

#End Region

End Class
