' Builds DDL text for a set of tables and runs it through DB_EXECUTE on the given MySqlConnection,
' with one Sub per table. Each Sub first asks TableSchema_SetDataTable for the table's columns and
' treats an empty result as the table not existing. In that case it concatenates a full CREATE
' TABLE statement. PACSCreate, EngjindanCreate and TongJangCreate also handle an existing table:
' they probe one column with FieldExist and issue an ALTER when it is absent. Most builders append
' Aria engine options only when WSREC.DBEtc is "4", while TongJangCareCreate, EMRFieldCreate and
' EMRFieldListCreate always use Aria. The Subs share no state besides WSREC, so they can run in
' any order.
Option Explicit On

Imports MySql.Data.MySqlClient

Partial Public Class clsConnection


    ''' <summary>
    ''' Keeps a table keyed by accno at its current layout. A non-empty schema means the table
    ''' exists and is only patched; otherwise the full CREATE below runs.
    ''' </summary>
    Private Sub PACSCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlStr As String = ""
        Dim myDt As DataTable = Me.TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count <> 0 Then
            ' Only doccode is probed, and one ALTER adds doccode and status together, so a table
            ' that already has doccode is assumed to have status as well.
            If FieldExist(myDt, "doccode") = False Then
                SqlStr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlStr += " ADD doccode VARCHAR(64) NOT NULL, "
                SqlStr += " ADD status VARCHAR(1) NOT NULL "
                Me.DB_EXECUTE(myCon, SqlStr, DbName)
            End If
            ' Leaving here keeps an existing table from ever reaching the CREATE text below.
            Exit Sub
        End If

        ' With DbName "emr" and tbName "pacs" this begins " CREATE TABLE IF NOT EXISTS emr.pacs (
        ' ", because the two names are joined with a dot exactly as passed in.
        SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
        SqlStr += " accno VARCHAR(64) NOT NULL, "
        SqlStr += " chartno VARCHAR(64) NOT NULL, "
        SqlStr += " pname VARCHAR(64) NOT NULL, "
        SqlStr += " psex VARCHAR(1) DEFAULT '', "
        SqlStr += " page VARCHAR(8) DEFAULT '', "
        SqlStr += " pbirthdate VARCHAR(10) DEFAULT '', "
        SqlStr += " orddate VARCHAR(10) DEFAULT '', "
        SqlStr += " ordtime VARCHAR(8) DEFAULT '', "
        SqlStr += " ordcode VARCHAR(64) DEFAULT '', "
        SqlStr += " ordname VARCHAR(128) DEFAULT '', "
        SqlStr += " modality VARCHAR(8) DEFAULT '', "
        SqlStr += " docname VARCHAR(64) DEFAULT '', "
        SqlStr += " department VARCHAR(64) DEFAULT '', "
        SqlStr += " iscancel VARCHAR(1) DEFAULT '0', "
        SqlStr += " doccode VARCHAR(64) NOT NULL, "
        SqlStr += " status VARCHAR(1) NOT NULL, "
        ' accno alone is the primary key, so a second row with an accno already stored is
        ' rejected.
        SqlStr += " PRIMARY KEY ( accno )) "

        ' The engine clause is appended after the column list's closing parenthesis, where it acts
        ' as a table option. For any DBEtc other than "4" the server's default engine is used.
        ' Transactional=0 turns off Aria's crash-safe logging.
        If Me.WSREC.DBEtc = "4" Then
            SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If

        Me.DB_EXECUTE(myCon, SqlStr, DbName)

    End Sub

    ''' <summary>
    ''' 입원 일자 테이블 생성
    ''' </summary>
    ''' <param name="myCon"></param>
    ''' <param name="DbName"></param>
    ''' <param name="tbName"></param>
    ''' <remarks></remarks>
    Private Sub MedInDateCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        ' This method only creates the table. When it already exists nothing is checked or
        ' altered, so columns added to this list later never reach existing databases through this
        ' method.
        Dim SqlStr As String = ""
        Dim myDt As DataTable = Me.TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " mid_saup VARCHAR(2) NOT NULL, "
            SqlStr += " mid_weibgu VARCHAR(1) NOT NULL, "
            SqlStr += " mid_chart VARCHAR(8) NOT NULL, "
            SqlStr += " mid_yuhyung VARCHAR(2) NOT NULL, "
            SqlStr += " mid_jinchal VARCHAR(2) NOT NULL, "
            SqlStr += " mid_ymd VARCHAR(8) NOT NULL, "
            SqlStr += " mid_sungilyun VARCHAR(4) NOT NULL, "
            SqlStr += " mid_sungtoyeo VARCHAR(1) NOT NULL, "
            SqlStr += " mid_chongto INTEGER DEFAULT 0, "
            SqlStr += " mid_eymd VARCHAR(8) DEFAULT '', "

            SqlStr += " mid_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr += " mid_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr += " mid_etc3 VARCHAR(255) DEFAULT '', "

            ' Eight columns form the primary key, so two rows clash only when all eight match. For
            ' example, the same mid_chart and mid_ymd with a different mid_jinchal is a separate,
            ' allowed row.
            SqlStr += " PRIMARY KEY ( mid_saup, mid_weibgu, mid_chart, mid_yuhyung, mid_jinchal, mid_ymd, mid_sungilyun, mid_sungtoyeo ), "
            ' midIndex leads with mid_saup and mid_chart, so lookups filtering on those two can
            ' use it even without the later columns.
            SqlStr += " INDEX midIndex ( mid_saup, mid_chart, mid_sungilyun, mid_sungtoyeo, mid_eymd )) "

            If Me.WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Me.DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    'Eng_enctype added.
    Private Sub EngjindanCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        ' Follows the same create-or-upgrade shape as PACSCreate, but probes Eng_enctype.
        Dim SqlStr As String = ""
        Dim myDt As DataTable = Me.TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count <> 0 Then

            ' One ALTER adds Eng_enctype, which existing rows receive as 'Y', and redefines
            ' Eng_sujumin as VARCHAR(48) NOT NULL. The widening therefore happens only on tables
            ' that also lacked Eng_enctype.
            If FieldExist(myDt, "Eng_enctype") = False Then
                ' Unlike the CREATE below, this names the table without the DbName prefix, so it
                ' refers to the table in whatever database the connection has selected when the
                ' statement runs.
                SqlStr = " ALTER TABLE " & tbName & " "
                SqlStr += " ADD Eng_enctype VARCHAR(1) DEFAULT 'Y', "
                SqlStr += " MODIFY Eng_sujumin VARCHAR(48) NOT NULL "
                Me.DB_EXECUTE(myCon, SqlStr, DbName)
            End If

            ' Keeps an existing table out of the CREATE path.
            Exit Sub
        End If

        SqlStr = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & "("
        SqlStr += " Eng_num VARCHAR(10) NOT NULL, "
        SqlStr += " Eng_chartnum VARCHAR(8) DEFAULT '', "
        SqlStr += " Eng_ymd VARCHAR(8) DEFAULT '', "
        SqlStr += " Eng_saupkiho VARCHAR(2) DEFAULT '', "
        SqlStr += " Eng_suname VARCHAR(50) DEFAULT '', "
        ' A new table gets 48 characters here, the same width the upgrade path above sets.
        SqlStr += " Eng_sujumin VARCHAR(48) DEFAULT '', "
        SqlStr += " Eng_sutel VARCHAR(15) DEFAULT '', "
        SqlStr += " Eng_supost VARCHAR(6) DEFAULT '', "
        SqlStr += " Eng_subunji VARCHAR(100) DEFAULT '', "
        SqlStr += " Eng_balymd VARCHAR(8) DEFAULT '', "
        SqlStr += " Eng_check VARCHAR(1) DEFAULT '', "
        SqlStr += " Eng_chugacheck VARCHAR(1) DEFAULT '', "
        ' The TEXT columns are declared without DEFAULT, so Eng_byongname, Eng_chiryo and
        ' Eng_duration hold NULL in rows that don't set them.
        SqlStr += " Eng_byongname TEXT, "
        SqlStr += " Eng_chiryo TEXT, "
        SqlStr += " Eng_don VARCHAR(1) DEFAULT '', "
        SqlStr += " Eng_duration TEXT, "
        SqlStr += " Eng_balhang VARCHAR(8) DEFAULT '', "
        SqlStr += " Eng_meonheo VARCHAR(10) DEFAULT '', "
        SqlStr += " Eng_doctorname VARCHAR(10) DEFAULT '', "
        SqlStr += " Eng_username VARCHAR(20) DEFAULT '', "
        SqlStr += " Eng_yuhyung VARCHAR(2) DEFAULT '', "
        SqlStr += " Eng_skcode1 VARCHAR(10) DEFAULT '', "
        SqlStr += " Eng_skcode2 VARCHAR(10) DEFAULT '', "
        SqlStr += " Eng_skcode3 VARCHAR(10) DEFAULT '', "
        SqlStr += " Eng_skcode4 VARCHAR(10) DEFAULT '', "
        SqlStr += " Eng_skcode5 VARCHAR(10) DEFAULT '', "
        SqlStr += " Eng_skcode6 VARCHAR(10) DEFAULT '', "
        SqlStr += " Eng_skcode7 VARCHAR(10) DEFAULT '', "
        SqlStr += " Eng_skcode8 VARCHAR(10) DEFAULT '', "
        SqlStr += " Eng_skcode9 VARCHAR(10) DEFAULT '', "
        SqlStr += " Eng_skcode10 VARCHAR(10) DEFAULT '', "
        SqlStr += " Eng_enctype VARCHAR(1) DEFAULT 'Y', "
        ' Eng_num alone is unique. The secondary index, literally called name, repeats Eng_num as
        ' its first column and adds Eng_chartnum.
        SqlStr += " PRIMARY KEY ( Eng_num ), "
        SqlStr += " INDEX name(Eng_num,Eng_chartnum)) "

        If Me.WSREC.DBEtc = "4" Then
            SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
        End If

        Me.DB_EXECUTE(myCon, SqlStr, DbName)
    End Sub

    ''' <summary>
    ''' Uses If/Else instead of Exit Sub. An existing table gains tj_num1 only when it lacks it, and
    ''' a new table is created with tj_num1 already present, so both paths end with the same
    ''' columns.
    ''' </summary>
    Private Sub TongJangCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlStr As String = ""
        Dim myDt As DataTable = Me.TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count <> 0 Then
            If FieldExist(myDt, "tj_num1") = False Then
                ' The added column defaults to '', and existing rows receive that value.
                SqlStr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlStr += " ADD tj_num1 VARCHAR(13) DEFAULT '' "

                Me.DB_EXECUTE(myCon, SqlStr, DbName)
            End If

        Else

            ' This statement names TongJang directly rather than DbName.tbName, so tbName only
            ' steers the schema lookup and the table is made in the connection's current database.
            SqlStr = " CREATE TABLE IF NOT EXISTS TongJang ( "
            SqlStr += " tj_snauto VARCHAR(8) NOT NULL, "
            SqlStr += " tj_chart VARCHAR(8) NOT NULL, "
            SqlStr += " tj_ymd VARCHAR(8) NOT NULL, "
            SqlStr += " tj_indate VARCHAR(60) DEFAULT '', "
            SqlStr += " tj_inkumak DOUBLE default 0, "
            SqlStr += " tj_inname VARCHAR(60) DEFAULT '', "
            SqlStr += " tj_account VARCHAR(60) DEFAULT '', "
            SqlStr += " tj_bank VARCHAR(60) DEFAULT '', "
            SqlStr += " tj_accname VARCHAR(60) DEFAULT '', "
            SqlStr += " tj_etc1 DOUBLE DEFAULT 0, "
            SqlStr += " tj_etc2 DOUBLE DEFAULT 0, "
            SqlStr += " tj_etc3 VARCHAR(60) DEFAULT '', "
            SqlStr += " tj_etc4 VARCHAR(60) DEFAULT '', "
            SqlStr += " tj_etc5 VARCHAR(60) DEFAULT '', "
            SqlStr += " tj_num1 VARCHAR(13) DEFAULT '', "

            ' Rows are unique on the pair tj_snauto and tj_ymd, so the same tj_snauto may appear
            ' on different dates.
            SqlStr += " PRIMARY KEY ( tj_snauto, tj_ymd )) "

            If Me.WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Me.DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    '최초 입력 20240322
    Private Sub TongJangCareCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        ' This method only creates the table. There is no IF NOT EXISTS and no DbName prefix, and
        ' appending to the empty SqlStr works the same as assigning it.
        Dim SqlStr As String = ""

        Dim myDt As DataTable = Me.TableSchema_SetDataTable(myCon, DbName, tbName)
        If myDt.Rows.Count = 0 Then

            SqlStr += " CREATE TABLE tongjangcare ("
            ' tj_auto is filled by AUTO_INCREMENT and is the only unique key, so the table
            ' enforces no uniqueness on chart, date or gubun.
            SqlStr += " tj_auto int(11) NOT NULL AUTO_INCREMENT,"
            SqlStr += " tj_ymd varchar(8) NOT NULL DEFAULT '',"
            SqlStr += " tj_gubun char(1) NOT NULL DEFAULT '',"
            SqlStr += " tj_gbauto int(11) NOT NULL DEFAULT 0,"
            SqlStr += " tj_chart varchar(8) NOT NULL DEFAULT '',"
            SqlStr += " tj_suname varchar(50) NOT NULL DEFAULT '',"
            SqlStr += " tj_snymd varchar(8) NOT NULL DEFAULT '',"
            SqlStr += " tj_indate varchar(14) NOT NULL DEFAULT '',"
            SqlStr += " tj_inkumak double NOT NULL DEFAULT 0,"
            SqlStr += " tj_inname varchar(60) NOT NULL DEFAULT '',"
            SqlStr += " tj_account varchar(60) NOT NULL DEFAULT '',"
            SqlStr += " tj_bank varchar(60) DEFAULT NULL,"
            SqlStr += " tj_accname varchar(60) NOT NULL DEFAULT '',"
            SqlStr += " tj_etc1 double NOT NULL DEFAULT 0,"
            SqlStr += " tj_etc2 double NOT NULL DEFAULT 0,"
            SqlStr += " tj_etc3 varchar(60) NOT NULL DEFAULT '',"
            SqlStr += " tj_etc4 varchar(60) NOT NULL DEFAULT '',"
            SqlStr += " tj_etc5 varchar(60) NOT NULL DEFAULT '',"
            SqlStr += " tj_num varchar(13) NOT NULL DEFAULT '',"
            SqlStr += " PRIMARY KEY (tj_auto),"
            ' The three secondary keys start from chart plus date, from tj_gbauto, and from date
            ' plus gubun. Their column order decides which leading filters each key can serve.
            SqlStr += " KEY tjindex1 (tj_chart,tj_ymd,tj_gubun),"
            SqlStr += " KEY tjindex2 (tj_gbauto),"
            SqlStr += " KEY tjindex3 (tj_ymd,tj_gubun,tj_chart))"

            ' The Aria options are appended whatever DBEtc holds, unlike the conditional clause in
            ' most other builders.
            SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            Me.DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' This method only creates the table. Keying on euf_user and euf_seq lets one user hold many
    ''' rows, told apart by their sequence number.
    ''' </summary>
    Private Sub EMRUsersFormCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlStr As String = ""
        Dim myDt As DataTable = Me.TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count = 0 Then

            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " euf_user VARCHAR(20) NOT NULL, "
            SqlStr += " euf_seq INTEGER NOT NULL, "
            SqlStr += " euf_mrfcode VARCHAR(10) NOT NULL, "
            SqlStr += " euf_mrfname VARCHAR(100) NOT NULL, "
            SqlStr += " euf_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr += " euf_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr += " euf_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr += " euf_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr += " euf_etc5 VARCHAR(255) DEFAULT '', "
            SqlStr += " PRIMARY KEY ( euf_user, euf_seq )) "

            If Me.WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Me.DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' This method only creates the table. A row is identified by mrs_mrfcode, mrs_element and
    ''' mrs_code together, and mrs_so is a TEXT column that is NULL when not supplied.
    ''' </summary>
    Private Sub MrSoCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlStr As String = ""
        Dim myDt As DataTable = Me.TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " mrs_mrfcode VARCHAR(10) NOT NULL, "
            SqlStr += " mrs_element VARCHAR(100) NOT NULL, "
            SqlStr += " mrs_code VARCHAR(10) NOT NULL, "
            SqlStr += " mrs_name VARCHAR(100) DEFAULT '', "
            SqlStr += " mrs_so TEXT, "
            SqlStr += " mrs_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrs_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrs_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrs_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrs_etc5 VARCHAR(255) DEFAULT '', "
            SqlStr += " PRIMARY KEY ( mrs_mrfcode, mrs_element, mrs_code )) "

            If Me.WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Me.DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' This method only creates the table. The composite key lets the same mrb_code appear once
    ''' under each distinct pair of mrb_baseindex and mrb_classindex.
    ''' </summary>
    Private Sub MrBaseCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlStr As String = ""
        Dim myDt As DataTable = Me.TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " mrb_baseindex VARCHAR(2) NOT NULL, "
            SqlStr += " mrb_classindex VARCHAR(2) NOT NULL, "
            SqlStr += " mrb_code VARCHAR(10) NOT NULL, "
            SqlStr += " mrb_name VARCHAR(100) DEFAULT '', "
            SqlStr += " mrb_lclass VARCHAR(100) DEFAULT '', "
            SqlStr += " mrb_mclass VARCHAR(100) DEFAULT '', "
            SqlStr += " mrb_username VARCHAR(20) DEFAULT '', "
            SqlStr += " mrb_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrb_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrb_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrb_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrb_etc5 VARCHAR(255) DEFAULT '', "
            SqlStr += " PRIMARY KEY ( mrb_baseindex, mrb_classindex, mrb_code ))  "

            If Me.WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Me.DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' This method only creates the table, with mrd_code as its single key.
    ''' </summary>
    Private Sub MrDicCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlStr As String = ""
        Dim myDt As DataTable = Me.TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " mrd_code VARCHAR(10) NOT NULL, "
            SqlStr += " mrd_name VARCHAR(100) DEFAULT '', "
            SqlStr += " mrd_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrd_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrd_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrd_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrd_etc5 VARCHAR(255) DEFAULT '', "
            SqlStr += " PRIMARY KEY ( mrd_code ))  "

            If Me.WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Me.DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' This public method only creates the table. mra_mrdcode and mra_mrdname carry the same
    ''' widths, 10 and 100, as mrd_code and mrd_name in MrDicCreate.
    ''' </summary>
    Public Sub MrAttrCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlStr As String = ""
        Dim myDt As DataTable = Me.TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " mra_code VARCHAR(10) NOT NULL, "
            SqlStr += " mra_name VARCHAR(100) DEFAULT '', "
            SqlStr += " mra_mrdcode VARCHAR(10) DEFAULT '', "
            SqlStr += " mra_mrdname VARCHAR(100) DEFAULT '', "
            SqlStr += " mra_lclass VARCHAR(60) DEFAULT '', "
            SqlStr += " mra_mclass VARCHAR(60) DEFAULT '', "
            SqlStr += " mra_sclass VARCHAR(60) DEFAULT '', "
            ' The one-character flag columns here default to '0', except mra_multiline, which
            ' defaults to ''.
            SqlStr += " mra_essentiality VARCHAR(1) DEFAULT '0', "
            SqlStr += " mra_deficiency VARCHAR(1) DEFAULT '0', "
            SqlStr += " mra_fidelity VARCHAR(1) DEFAULT '0', "
            SqlStr += " mra_saving VARCHAR(1) DEFAULT '0', "
            SqlStr += " mra_symd VARCHAR(8) DEFAULT '', "
            SqlStr += " mra_eymd VARCHAR(8) DEFAULT '', "
            SqlStr += " mra_inquire VARCHAR(1) DEFAULT '0', "
            SqlStr += " mra_sqlscript VARCHAR(255) DEFAULT '', "
            SqlStr += " mra_spname VARCHAR(30) DEFAULT '', "
            SqlStr += " mra_sp VARCHAR(1) DEFAULT '0', "
            SqlStr += " mra_type VARCHAR(20) DEFAULT '', "
            SqlStr += " mra_length INTEGER DEFAULT 0, "
            SqlStr += " mra_basetext VARCHAR(255) DEFAULT '', "
            SqlStr += " mra_button VARCHAR(1) DEFAULT '0', "
            SqlStr += " mra_multiline VARCHAR(1) DEFAULT '', "
            SqlStr += " mra_negdigit INTEGER DEFAULT 0, "
            SqlStr += " mra_textinput VARCHAR(1) DEFAULT '0', "
            SqlStr += " mra_width INTEGER DEFAULT 0, "
            SqlStr += " mra_height INTEGER DEFAULT 0, "
            SqlStr += " mra_username VARCHAR(20) DEFAULT '', "
            SqlStr += " mra_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr += " mra_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr += " mra_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr += " mra_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr += " mra_etc5 VARCHAR(255) DEFAULT '', "

            SqlStr += " PRIMARY KEY ( mra_code ), "
            ' The index name is derived from tbName. For example, tbName "mrattr" gives an index
            ' called "mrattrinx", so tables built under different names get different index names.
            SqlStr += " INDEX " & tbName & "inx ( mra_name, mra_type ))  "

            If Me.WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Me.DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' This public method only creates the table. mrai_code and mrai_sequence together form the
    ''' key, so a sequence number can occur only once under each code.
    ''' </summary>
    Public Sub MrAttrsItemCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlStr As String = ""
        Dim myDt As DataTable = Me.TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " mrai_code VARCHAR(10) NOT NULL, "
            SqlStr += " mrai_sequence INTEGER NOT NULL, "
            SqlStr += " mrai_item VARCHAR(100) DEFAULT '', "
            SqlStr += " mrai_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrai_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrai_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrai_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr += " mrai_etc5 VARCHAR(255) DEFAULT '', "
            SqlStr += " PRIMARY KEY ( mrai_code, mrai_sequence ))  "

            If Me.WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Me.DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' This public method only creates the table. It uses the same tbName plus "inx" naming for its
    ''' index on mri_name as MrAttrCreate.
    ''' </summary>
    Public Sub MrItemCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlStr As String = ""
        Dim myDt As DataTable = Me.TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " mri_code VARCHAR(10) NOT NULL, "
            SqlStr += " mri_name VARCHAR(100) DEFAULT '', "
            SqlStr += " mri_lclass VARCHAR(60) DEFAULT '', "
            SqlStr += " mri_mclass VARCHAR(60) DEFAULT '', "
            SqlStr += " mri_sclass VARCHAR(60) DEFAULT '', "
            SqlStr += " mri_reuse VARCHAR(1) DEFAULT '0', "
            SqlStr += " mri_saving VARCHAR(1) DEFAULT '0', "
            SqlStr += " mri_symd VARCHAR(8) DEFAULT '', "
            SqlStr += " mri_eymd VARCHAR(8) DEFAULT '', "
            SqlStr += " mri_group VARCHAR(1) DEFAULT '0', "
            SqlStr += " mri_type VARCHAR(60) DEFAULT '', "
            SqlStr += " mri_username VARCHAR(20) DEFAULT '', "
            SqlStr += " mri_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr += " mri_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr += " mri_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr += " mri_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr += " mri_etc5 VARCHAR(255) DEFAULT '', "

            SqlStr += " PRIMARY KEY ( mri_code ), "
            SqlStr += " INDEX " & tbName & "inx ( mri_name ))  "

            If Me.WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Me.DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' This public method only creates the table. Each mria_code owns rows numbered by
    ''' mria_sequence, and each row carries a code and name in mria_mracode and mria_mraname whose
    ''' widths match mra_code and mra_name.
    ''' </summary>
    Public Sub MrItemsAttrCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlStr As String = ""
        Dim myDt As DataTable = Me.TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr += " mria_code VARCHAR(10) NOT NULL, "
            SqlStr += " mria_sequence INTEGER NOT NULL, "
            SqlStr += " mria_name VARCHAR(100) DEFAULT '', "
            SqlStr += " mria_mracode VARCHAR(10) DEFAULT '', "
            SqlStr += " mria_mraname VARCHAR(100) DEFAULT '', "
            SqlStr += " mria_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr += " mria_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr += " mria_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr += " mria_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr += " mria_etc5 VARCHAR(255) DEFAULT '', "

            SqlStr += " PRIMARY KEY ( mria_code, mria_sequence ), "
            ' The secondary index leads with mria_mracode, so searches for every row carrying a
            ' given mria_mracode can use it.
            SqlStr += " INDEX " & tbName & "inx ( mria_mracode, mria_name, mria_mraname))  "

            If Me.WSREC.DBEtc = "4" Then
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Me.DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates emrfield and seeds it, but only in the call that finds an empty schema. Later calls
    ''' see the columns and skip both steps.
    ''' </summary>
    Public Sub EMRFieldCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlStr As String = ""
        Dim myDt As DataTable = Me.TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count = 0 Then
            ' The name is fixed as emrfield with no DbName prefix, so tbName only drives the
            ' schema lookup.
            SqlStr = " CREATE TABLE IF NOT EXISTS emrfield "
            SqlStr += " ( "
            SqlStr += " ef_auto INT NOT NULL AUTO_INCREMENT, "
            SqlStr += " ef_index INT(1) NOT NULL DEFAULT 0, "
            SqlStr += " ef_gubun CHAR(1) NOT NULL DEFAULT '',"
            SqlStr += " ef_dup INT NOT NULL DEFAULT 0, "
            SqlStr += " ef_mrfcode VARCHAR(10) NOT NULL DEFAULT '',"
            SqlStr += " ef_fieldname VARCHAR(255) NOT NULL DEFAULT '', "
            ' ef_row and ef_col default to -1, and every ef_rgbN slot starts at '0,0,0' beside an
            ' empty range.
            SqlStr += " ef_row INT NOT NULL DEFAULT -1, "
            SqlStr += " ef_col INT NOT NULL DEFAULT -1, "
            SqlStr += " ef_range1 VARCHAR(255) NOT NULL DEFAULT '', "
            SqlStr += " ef_rgb1 VARCHAR(11) NOT NULL DEFAULT '0,0,0', "
            SqlStr += " ef_range2 VARCHAR(255) NOT NULL DEFAULT '', "
            SqlStr += " ef_rgb2 VARCHAR(11) NOT NULL DEFAULT '0,0,0', "
            SqlStr += " ef_range3 VARCHAR(255) NOT NULL DEFAULT '', "
            SqlStr += " ef_rgb3 VARCHAR(11) NOT NULL DEFAULT '0,0,0', "
            SqlStr += " ef_range4 VARCHAR(255) NOT NULL DEFAULT '', "
            SqlStr += " ef_rgb4 VARCHAR(11) NOT NULL DEFAULT '0,0,0', "
            SqlStr += " ef_range5 VARCHAR(255) NOT NULL DEFAULT '', "
            SqlStr += " ef_rgb5 VARCHAR(11) NOT NULL DEFAULT '0,0,0', "
            SqlStr += " PRIMARY KEY (ef_auto), "
            SqlStr += " INDEX efindex1(ef_index, ef_gubun, ef_mrfcode), "
            SqlStr += " INDEX efindex2(ef_index, ef_gubun, ef_fieldname), "
            SqlStr += " INDEX efindex3(ef_index, ef_mrfcode)) "
            ' As in TongJangCareCreate, Aria is chosen regardless of DBEtc.
            SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "

            Me.DB_EXECUTE(myCon, SqlStr, DbName)

            ' This must run after the CREATE above. It adds four rows with ef_index 0, gubun A to
            ' D and ef_dup 0 to 3. ef_auto is left to AUTO_INCREMENT and no other unique key
            ' exists, so REPLACE acts as a plain insert here. The empty-schema check is what stops
            ' the rows from being added twice.
            SqlStr = " REPLACE INTO emrfield ( ef_index, ef_gubun, ef_dup, ef_fieldname) VALUES (0, 'A', 0, '낙상'),(0, 'B', 1, '욕창'),(0, 'C', 2, '통증'),(0, 'D', 3, 'MMSE') "
            Me.DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub


    ''' <summary>
    ''' This public method only creates the table. The SQL names the fixed emr.emrfieldlist, so
    ''' DbName and tbName reach only the schema lookup and DB_EXECUTE, not the statement text.
    ''' </summary>
    Public Sub EMRFieldListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim SqlStr As String = ""
        Dim myDt As DataTable = Me.TableSchema_SetDataTable(myCon, DbName, tbName)

        If myDt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE emr.emrfieldlist "
            SqlStr += " ( "
            SqlStr += " efl_auto INT NOT NULL AUTO_INCREMENT , "
            ' efl_ecfauto defaults to 0 and has its own index, eflindex3, for lookups by that
            ' number.
            SqlStr += " efl_ecfauto INT NOT NULL DEFAULT 0, "
            SqlStr += " efl_mrfcode VARCHAR(10) NOT NULL DEFAULT '', "
            SqlStr += " efl_efgubun CHAR(1) NOT NULL DEFAULT '', "
            SqlStr += " efl_fieldname VARCHAR(255) NOT NULL DEFAULT '', "
            SqlStr += " efl_fieldvalue VARCHAR(255) NOT NULL DEFAULT '', "
            SqlStr += " efl_ymd VARCHAR(8) NOT NULL DEFAULT '', "
            SqlStr += " efl_eymd VARCHAR(8) NOT NULL DEFAULT '', "
            SqlStr += " efl_saup CHAR(2) NOT NULL DEFAULT '', "
            SqlStr += " efl_chart VARCHAR(8) NOT NULL DEFAULT '', "
            SqlStr += " efl_yuhyung CHAR(2) NOT NULL DEFAULT '', "
            SqlStr += " efl_jinchal CHAR(2) NOT NULL DEFAULT '', "
            SqlStr += " efl_weibgu CHAR(1) NOT NULL DEFAULT '', "
            SqlStr += " efl_ibymd VARCHAR(8) NOT NULL DEFAULT '', "
            SqlStr += " efl_sex CHAR(1) NOT NULL DEFAULT '', "
            SqlStr += " efl_nai VARCHAR(3) NOT NULL DEFAULT '', "
            SqlStr += " efl_bscode VARCHAR(9) NOT NULL DEFAULT '', "
            SqlStr += " PRIMARY KEY (efl_auto), "
            ' eflindex1 and eflindex4 both lead with efl_efgubun, narrowed by date and by field
            ' name respectively, while eflindex2 serves lookups by chart and then date.
            SqlStr += " INDEX eflindex1(efl_efgubun, efl_ymd), "
            SqlStr += " INDEX eflindex2(efl_chart, efl_ymd), "
            SqlStr += " INDEX eflindex3(efl_ecfauto), "
            SqlStr += " INDEX eflindex4(efl_efgubun, efl_fieldname) "
            ' Here the engine options sit in the same string right after the closing parenthesis
            ' instead of being added under the DBEtc test.
            SqlStr += " ) ENGINE=Aria, Row_Format=Page, Transactional=0"
            Me.DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

End Class
