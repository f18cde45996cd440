' Creates or upgrades the database tables that clsConnection manages, with one Sub per table. Each
' Sub first reads the table's schema through TableSchema_SetDataTable. An empty result leads to a
' full CREATE TABLE IF NOT EXISTS. A non-empty result either does nothing or, for three tables,
' runs ALTER TABLE when FieldExist reports a marker column missing. Statements are built by string
' concatenation, most with the database and table names spliced in unquoted, and run through
' DB_EXECUTE on the same connection. When WSREC.DBEtc equals "4", each CREATE gets the Aria engine
' options appended; otherwise the server's default engine applies.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

#Region "SASAN 테이블 관련"

    ''' <summary>
    ''' Brings the table to the current column set. If the schema lookup returns rows, the table is
    ''' treated as existing and only upgraded; otherwise it is created with every column, including
    ''' the six later additions, so both paths end with the same layout.
    ''' </summary>
    Private Sub SasanCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        ' The row count of this DataTable is the only signal used to choose between upgrading and
        ' creating, and FieldExist then searches the same rows for a column name.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then

            ' ss_version acts as the marker for the whole group of six columns. If it exists,
            ' nothing is altered, so a table that holds ss_version but lacks, say, ss_deads stays
            ' as it is.
            If FieldExist(dt, "ss_version") = False Then

                ' All six ADD clauses go into one ALTER statement, so the group is added together.
                ' Existing rows take the declared defaults: ss_version becomes '2015' and each
                ' count becomes 0.
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                SQL = SQL & " ADD ss_version VARCHAR(8) DEFAULT '2015', "
                SQL = SQL & " ADD ss_babys INTEGER DEFAULT 0, "
                SQL = SQL & " ADD ss_males INTEGER DEFAULT 0, "
                SQL = SQL & " ADD ss_females INTEGER DEFAULT 0, "
                SQL = SQL & " ADD ss_deads INTEGER DEFAULT 0, "
                SQL = SQL & " ADD ss_deadgubun VARCHAR(1) DEFAULT '0' "

                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else

            ' IF NOT EXISTS keeps this statement from failing when the table is present but the
            ' schema lookup still came back empty.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " ss_num VARCHAR(20)  NOT NULL , "
            SQL = SQL & " ss_chart VARCHAR(8) NOT NULL , "
            SQL = SQL & " ss_Yuhyung VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ss_bname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " ss_mname VARCHAR(50) DEFAULT '', "
            SQL = SQL & " ss_bymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ss_mymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ss_bage VARCHAR(3) DEFAULT '', "
            SQL = SQL & " ss_mage VARCHAR(3) DEFAULT '', "
            SQL = SQL & " ss_msksupost VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ss_msksupost2 VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ss_bmjuso VARCHAR(80) DEFAULT '', "
            SQL = SQL & " ss_sasanjuso VARCHAR(80) DEFAULT '', "
            SQL = SQL & " ss_sasanjusogunun VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ss_sasanymd VARCHAR(8) DEFAULT '', "
            SQL = SQL & " ss_sasanhm VARCHAR(4) DEFAULT '', "
            SQL = SQL & " ss_sasansex VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ss_imsin VARCHAR(3) DEFAULT '', "

            SQL = SQL & " ss_gumsa VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ss_datea VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ss_dateatext VARCHAR(8) DEFAULT'', "
            SQL = SQL & " ss_dateasubun VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ss_chulsanin VARCHAR(1) DEFAULT '', "

            SQL = SQL & " ss_sasantea VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ss_sasangubun VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ss_sasancause VARCHAR(255) DEFAULT '', "
            SQL = SQL & " ss_ingong VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ss_ingongskcode VARCHAR(255) DEFAULT '', "

            SQL = SQL & " ss_balhang VARCHAR(50) DEFAULT '', "
            SQL = SQL & " ss_jaguk VARCHAR(80) DEFAULT '', "
            SQL = SQL & " ss_meonheo VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ss_chk1 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " ss_doctorname VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ss_Jinchal VARCHAR(2) DEFAULT '', "

            ' These six columns repeat the ALTER branch above, so a change to one list must be
            ' mirrored in the other or new and upgraded tables will differ.
            SQL = SQL & " ss_version VARCHAR(8) DEFAULT '2015', "
            SQL = SQL & " ss_babys INTEGER DEFAULT 0, "
            SQL = SQL & " ss_males INTEGER DEFAULT 0, "
            SQL = SQL & " ss_females INTEGER DEFAULT 0, "
            SQL = SQL & " ss_deads INTEGER DEFAULT 0, "
            SQL = SQL & " ss_deadgubun VARCHAR(1) DEFAULT '0', "

            ' ss_num alone is the key, so inserting a second row with the same ss_num fails with a
            ' duplicate-key error instead of adding a row.
            SQL = SQL & " PRIMARY KEY (ss_num)) "

            ' Table options belong after the closing parenthesis, which is why the clause is
            ' appended at the end. Aria is a MariaDB storage engine, so these options are added
            ' only when DBEtc is "4".
            If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "

            DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Follows the same create-or-upgrade pattern as SasanCreate, with jg_enctype as the marker
    ''' column.
    ''' </summary>
    Private Sub JgSogoenCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count <> 0 Then

            ' A missing jg_enctype triggers one statement that both adds it and redefines
            ' jg_jumin. If jg_enctype already exists, jg_jumin is left as it is, whatever its
            ' current definition.
            If FieldExist(dt, "jg_enctype") = False Then

                ' Unlike the CREATE below, this ALTER names the table without the database prefix,
                ' so it acts on the table of that name in whichever database the statement runs
                ' against.
                SQL = " ALTER TABLE " & tbName & " "
                ' Existing rows receive 'Y' through the default, the same value a new row gets
                ' when an insert leaves jg_enctype out.
                SQL = SQL & " ADD jg_enctype VARCHAR(1) DEFAULT 'Y', "
                ' MODIFY replaces the whole column definition, so the DEFAULT '' from the CREATE
                ' branch is not carried over. After an upgrade, jg_jumin is NOT NULL with no
                ' explicit default.
                SQL = SQL & " MODIFY jg_jumin VARCHAR(80) NOT NULL "

                DB_EXECUTE(myCon, SQL, DbName)
            End If
        Else

            ' This list must stay in step with the ALTER branch: jg_enctype sits at the end and
            ' jg_jumin is already VARCHAR(80) here.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " jg_num VARCHAR(10) NOT NULL,"
            SQL = SQL & " jg_chart VARCHAR(8) NOT NULL,"
            SQL = SQL & " jg_age VARCHAR(3) DEFAULT '', "
            SQL = SQL & " jg_juso VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jg_tel VARCHAR(13) DEFAULT '', "
            SQL = SQL & " jg_suname VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jg_jumin VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jg_jinchal VARCHAR(3) DEFAULT '', "
            SQL = SQL & " jg_post VARCHAR(10) DEFAULT '', "

            SQL = SQL & " jg_1_chk VARCHAR(100) DEFAULT '', "

            SQL = SQL & " jg_2_a_txt1 VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jg_2_a_txt2 VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jg_2_a_txt3 VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jg_2_a_ymd1 VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jg_2_a_ymd2 VARCHAR(8) DEFAULT '', "
            SQL = SQL & " jg_2_a_ymd3 VARCHAR(8) DEFAULT '', "

            ' TEXT columns carry no DEFAULT clause, so they are NULL when an insert omits them,
            ' while the VARCHAR columns around them fall back to their declared defaults.
            SQL = SQL & " jg_2_b_txt TEXT,"

            SQL = SQL & " jg_2_c_opt VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_2_c_txt VARCHAR(80) DEFAULT '', "

            SQL = SQL & " jg_3_a_1_opt1 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_3_a_1_opt2 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_3_a_1_opt3 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_3_a_1_opt4 VARCHAR(1) DEFAULT '', "

            SQL = SQL & " jg_3_a_2_chk VARCHAR(50) DEFAULT '', "

            SQL = SQL & " jg_3_a_2_opt1 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_3_a_2_opt2 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_3_a_2_opt3 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_3_a_2_txt1 VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jg_3_a_2_txt2 VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jg_3_a_2_txt3 VARCHAR(80) DEFAULT '', "

            SQL = SQL & " jg_3_a_3_opt1 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_3_a_3_opt2 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_3_a_3_opt3 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_3_a_3_opt4 VARCHAR(1) DEFAULT '', "

            SQL = SQL & " jg_3_a_3_txt VARCHAR(80) DEFAULT '', "

            SQL = SQL & " jg_3_b_1_opt1 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_3_b_1_opt2 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_3_b_1_opt3 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_3_b_1_opt4 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_3_b_1_opt5 VARCHAR(1) DEFAULT '', "

            SQL = SQL & " jg_3_b_2_opt VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_3_b_2_chk VARCHAR(80) DEFAULT '', "

            SQL = SQL & " jg_3_b_3_txt VARCHAR(80) DEFAULT '', "

            SQL = SQL & " jg_3_c_opt1 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_3_c_opt2 VARCHAR(1) DEFAULT '', "

            SQL = SQL & " jg_4_opt1 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_4_opt2 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_4_opt3 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_4_opt4 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_4_opt5 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_4_opt6 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_4_opt7 VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_4_opt8 VARCHAR(1) DEFAULT '', "

            SQL = SQL & " jg_4_txt VARCHAR(80) DEFAULT '', "

            SQL = SQL & " jg_5_a_chk VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jg_5_a_txt VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jg_5_b_2_chk VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jg_5_c_opt VARCHAR(1) DEFAULT '', "
            SQL = SQL & " jg_5_c_txt VARCHAR(100) DEFAULT '', "

            SQL = SQL & " jg_doctorname VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jg_meonheo VARCHAR(10) DEFAULT '', "
            SQL = SQL & " jg_sangho VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jg_rbunji VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jg_rtel VARCHAR(30) DEFAULT '', "
            SQL = SQL & " jg_balhang VARCHAR(8) DEFAULT '', "

            SQL = SQL & " jg_USER VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jg_userm VARCHAR(80) DEFAULT '', "
            SQL = SQL & " jg_6_txt TEXT, "

            SQL = SQL & " jg_enctype VARCHAR(1) DEFAULT 'Y', "

            ' jg_num is the only key and jg_chart has no index, so a lookup by jg_chart alone
            ' scans the table.
            SQL = SQL & " PRIMARY KEY (jg_num)) "

            If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "

            DB_EXECUTE(myCon, SQL, DbName)

        End If
    End Sub


#End Region

#Region "PROGRAM_LICENSE 테이블 관련"

    ''' <summary>
    ''' Create-only: when the schema lookup returns rows nothing runs, so editing the column list
    ''' here has no effect on databases where the table already exists.
    ''' </summary>
    Private Sub programLicenseCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then

            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' Every column is NOT NULL with no DEFAULT, so inserts are expected to supply all
            ' eight values.
            SQL = SQL & " pl_yh VARCHAR(1) NOT NULL, "
            SQL = SQL & " pl_local VARCHAR(1) NOT NULL, "
            SQL = SQL & " pl_gubun VARCHAR(2) NOT NULL, "
            SQL = SQL & " pl_version VARCHAR(10) NOT NULL, "
            SQL = SQL & " pl_license VARCHAR(100) NOT NULL, "
            SQL = SQL & " pl_etc1 VARCHAR(255) NOT NULL, "
            SQL = SQL & " pl_etc2 VARCHAR(255) NOT NULL, "
            SQL = SQL & " pl_etc3 VARCHAR(255) NOT NULL, "
            ' The key spans four columns. Two rows with the same pl_yh, pl_local, pl_gubun and
            ' pl_version collide even if their pl_license or pl_etc values differ, so each such
            ' combination holds one license value.
            SQL = SQL & " PRIMARY KEY ( pl_yh, pl_local, pl_gubun, pl_version )) "

            If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "

            DB_EXECUTE(myCon, SQL, DbName)

        End If
    End Sub

#End Region

#Region "LA_INTERFACE 테이블 관련"

    ''' <summary>
    ''' Create-or-upgrade with two independent checks, each adding its columns only when its own
    ''' marker column is missing.
    ''' </summary>
    Private Sub laInterfaceCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' Both FieldExist checks read the dt captured before either ALTER runs. That is enough
        ' because the two checks look at different columns.
        If dt.Rows.Count <> 0 Then

            ' li_subcode stands for the pair li_subcode/li_subname; li_subname is not checked on
            ' its own.
            If FieldExist(dt, "li_subcode") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' AFTER places the new columns next to li_testname, matching the order in the
                ' CREATE branch, and the second clause can refer to li_subcode because one ALTER
                ' applies its clauses in sequence. Because the columns are NOT NULL with no
                ' DEFAULT, existing rows receive the column type's implicit default.
                SQL = SQL & " ADD li_subcode VARCHAR(8) NOT NULL AFTER li_testname, "
                SQL = SQL & " ADD li_subname VARCHAR(255) NOT NULL AFTER li_subcode "

                DB_EXECUTE(myCon, SQL, DbName)
            End If

            If FieldExist(dt, "li_io") = False Then
                SQL = " ALTER TABLE " & DbName & "." & tbName & " "
                ' li_io is placed right after li_laauto, the same position it has in the CREATE
                ' list below.
                SQL = SQL & " ADD li_io VARCHAR(1) NOT NULL AFTER li_laauto "

                DB_EXECUTE(myCon, SQL, DbName)
            End If

        Else

            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' li_auto is generated by the server, so inserts leave it out.
            SQL = SQL & " li_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL = SQL & " li_equipno INTEGER NOT NULL, "
            SQL = SQL & " li_laauto BIGINT NOT NULL, "
            SQL = SQL & " li_io VARCHAR(1) NOT NULL, "
            SQL = SQL & " li_date VARCHAR(8) NOT NULL, "
            SQL = SQL & " li_no INTEGER NOT NULL, "
            SQL = SQL & " li_barno VARCHAR(20) NOT NULL, "
            SQL = SQL & " li_linkno VARCHAR(20) NOT NULL, "
            SQL = SQL & " li_chart VARCHAR(8) NOT NULL, "
            SQL = SQL & " li_name VARCHAR(50) NOT NULL, "
            SQL = SQL & " li_sex VARCHAR(1) NOT NULL, "
            SQL = SQL & " li_age VARCHAR(3) NOT NULL, "
            SQL = SQL & " li_indate VARCHAR(20) NOT NULL, "
            SQL = SQL & " li_testcd VARCHAR(8) NOT NULL, "
            SQL = SQL & " li_testname VARCHAR(255) NOT NULL, "
            SQL = SQL & " li_subcode VARCHAR(8) NOT NULL, "
            SQL = SQL & " li_subname VARCHAR(255) NOT NULL, "
            SQL = SQL & " li_requestdate VARCHAR(20) NOT NULL, "
            SQL = SQL & " li_result TEXT, "
            SQL = SQL & " li_unit VARCHAR(100) NOT NULL, "
            SQL = SQL & " li_reference VARCHAR(8) NOT NULL, "
            SQL = SQL & " li_resultdate VARCHAR(20) NOT NULL, "
            ' li_check defaults to '1', unlike the flag columns of the other tables here, which
            ' default to '0'.
            SQL = SQL & " li_check VARCHAR(1) NOT NULL DEFAULT '1', "
            SQL = SQL & " PRIMARY KEY ( li_auto ), "
            ' laindex is non-unique, so repeated combinations are allowed. A query benefits from
            ' it only when it filters on a leftmost prefix of these columns, for example
            ' li_equipno alone or li_equipno with li_laauto. A filter on li_barno alone cannot use
            ' it as a prefix.
            SQL = SQL & " INDEX laindex ( li_equipno, li_laauto, li_date, li_no, li_barno, li_testcd )) "

            If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "

            DB_EXECUTE(myCon, SQL, DbName)

        End If
    End Sub

#End Region

#Region "LA_INTERFACE_RESULT 테이블 관련"

    ''' <summary>
    ''' Create-only, like programLicenseCreate. The twenty result columns are nullable TEXT, so
    ''' slots a row does not use stay NULL.
    ''' </summary>
    Private Sub laIntfResultCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then

            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " lir_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL = SQL & " lir_liauto BIGINT NOT NULL, "
            SQL = SQL & " lir_seq INTEGER NOT NULL, "
            SQL = SQL & " lir_part VARCHAR(1) NOT NULL, "

            SQL = SQL & " lir_result1 TEXT, "
            SQL = SQL & " lir_result2 TEXT, "
            SQL = SQL & " lir_result3 TEXT, "
            SQL = SQL & " lir_result4 TEXT, "
            SQL = SQL & " lir_result5 TEXT, "
            SQL = SQL & " lir_result6 TEXT, "
            SQL = SQL & " lir_result7 TEXT, "
            SQL = SQL & " lir_result8 TEXT, "
            SQL = SQL & " lir_result9 TEXT, "
            SQL = SQL & " lir_result10 TEXT, "
            SQL = SQL & " lir_result11 TEXT, "
            SQL = SQL & " lir_result12 TEXT, "
            SQL = SQL & " lir_result13 TEXT, "
            SQL = SQL & " lir_result14 TEXT, "
            SQL = SQL & " lir_result15 TEXT, "
            SQL = SQL & " lir_result16 TEXT, "
            SQL = SQL & " lir_result17 TEXT, "
            SQL = SQL & " lir_result18 TEXT, "
            SQL = SQL & " lir_result19 TEXT, "
            SQL = SQL & " lir_result20 TEXT, "

            SQL = SQL & " lir_resultdate VARCHAR(20) NOT NULL, "
            SQL = SQL & " PRIMARY KEY ( lir_auto ), "
            ' The name laindex also appears in laInterfaceCreate, which is allowed because index
            ' names only need to be unique within one table. The index is non-unique, so several
            ' rows may share lir_liauto, lir_seq and lir_part.
            SQL = SQL & " INDEX laindex ( lir_liauto, lir_seq, lir_part )) "

            If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

#End Region

#Region "직원외박리스트 관련"

    ''' <summary>
    ''' Create-only table keyed by the server-generated sol_auto. Each MEDIUMBLOB column holds
    ''' binary data of up to about 16 MB, and the blob and TEXT columns stay NULL when an insert
    ''' omits them.
    ''' </summary>
    Private Sub stayOverListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then

            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " sol_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL = SQL & " sol_itauto BIGINT NOT NULL, "
            ' sol_index, sol_check, sol_age and sol_dc have defaults, so inserts may omit them.
            ' The other NOT NULL columns have no default and must be supplied.
            SQL = SQL & " sol_index VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " sol_check VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " sol_saup VARCHAR(2) NOT NULL, "
            SQL = SQL & " sol_chart VARCHAR(8) NOT NULL, "

            SQL = SQL & " sol_ibymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " sol_symd VARCHAR(8) NOT NULL, "
            SQL = SQL & " sol_stime VARCHAR(6) NOT NULL, "
            SQL = SQL & " sol_eymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " sol_etime VARCHAR(6) NOT NULL, "
            SQL = SQL & " sol_rymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " sol_rtime VARCHAR(6) NOT NULL, "

            SQL = SQL & " sol_suname VARCHAR(50) NOT NULL, "
            SQL = SQL & " sol_sex VARCHAR(1) NOT NULL, "
            SQL = SQL & " sol_age VARCHAR(3) NOT NULL DEFAULT '0', "
            SQL = SQL & " sol_bscode VARCHAR(10) NOT NULL, "


            SQL = SQL & " sol_guardianname VARCHAR(50) NOT NULL, "
            SQL = SQL & " sol_relation VARCHAR(20) NOT NULL, "
            SQL = SQL & " sol_tel VARCHAR(30) NOT NULL, "
            SQL = SQL & " sol_hptel VARCHAR(30) NOT NULL, "

            SQL = SQL & " sol_patsign MEDIUMBLOB, "
            SQL = SQL & " sol_guardsign MEDIUMBLOB, "

            SQL = SQL & " sol_reason TEXT, "
            SQL = SQL & " sol_doctor VARCHAR(50) NOT NULL, "
            SQL = SQL & " sol_nurse VARCHAR(50) NOT NULL, "
            SQL = SQL & " sol_damdang VARCHAR(50) NOT NULL, "

            SQL = SQL & " sol_doctorsign MEDIUMBLOB, "
            SQL = SQL & " sol_nursesign MEDIUMBLOB, "
            SQL = SQL & " sol_damdangsign MEDIUMBLOB, "

            SQL = SQL & " sol_dc VARCHAR(1) NOT NULL DEFAULT '0', "

            ' The six audit columns for insert, update and dc are nullable with default '', so a
            ' new row can leave the update and dc entries unset.
            SQL = SQL & " sol_indate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " sol_update VARCHAR(20) DEFAULT '', "
            SQL = SQL & " sol_dcdate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " sol_inuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " sol_upuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " sol_dcuser VARCHAR(20) DEFAULT '', "

            SQL = SQL & " sol_insign MEDIUMBLOB, "
            SQL = SQL & " sol_upsign MEDIUMBLOB, "
            SQL = SQL & " sol_dcsign MEDIUMBLOB, "
            SQL = SQL & " sol_incert TEXT, "
            SQL = SQL & " sol_upcert TEXT, "
            SQL = SQL & " sol_dccert TEXT, "

            SQL = SQL & " sol_etc1 VARCHAR(255) NOT NULL, "
            SQL = SQL & " sol_etc2 VARCHAR(255) NOT NULL, "
            SQL = SQL & " sol_etc3 VARCHAR(255) NOT NULL, "
            SQL = SQL & " sol_etc4 VARCHAR(255) NOT NULL, "
            SQL = SQL & " sol_etc5 VARCHAR(255) NOT NULL, "

            SQL = SQL & " PRIMARY KEY ( sol_auto  ), "
            ' The leading columns are sol_index and then sol_chart. A search on sol_index with
            ' sol_chart can use the index, but a search on sol_chart alone cannot use it as a
            ' prefix.
            SQL = SQL & " INDEX siIndex ( sol_index, sol_chart, sol_itauto, sol_saup, sol_ibymd, sol_symd, sol_stime, sol_eymd, sol_etime, sol_dc )) "

            If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

#End Region

#Region "치매검사결과 관련"

    ''' <summary>
    ''' Follows the same pattern as stayOverListCreate, with audit columns, signature blobs,
    ''' certificate text and etc1 to etc5, and is likewise create-only.
    ''' </summary>
    Private Sub dementiaResultListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then

            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " drl_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL = SQL & " drl_itauto BIGINT NOT NULL, "
            SQL = SQL & " drl_jrauto BIGINT NOT NULL, "
            SQL = SQL & " drl_check VARCHAR(1) NOT NULL DEFAULT '0', "
            SQL = SQL & " drl_saup VARCHAR(2) NOT NULL, "
            SQL = SQL & " drl_weibgu VARCHAR(1) NOT NULL, "
            SQL = SQL & " drl_chart VARCHAR(8) NOT NULL, "

            SQL = SQL & " drl_ibymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " drl_symd VARCHAR(8) NOT NULL, "
            SQL = SQL & " drl_eymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " drl_suname VARCHAR(50) NOT NULL, "
            SQL = SQL & " drl_sex VARCHAR(1) NOT NULL, "
            SQL = SQL & " drl_age VARCHAR(3) NOT NULL DEFAULT '0', "
            SQL = SQL & " drl_bscode VARCHAR(10) NOT NULL, "


            ' The three score columns are VARCHAR, so sorting or comparing them directly is by
            ' string: '9' sorts after '10' unless the values are converted first.
            SQL = SQL & " drl_mmse VARCHAR(10) NOT NULL, "
            SQL = SQL & " drl_cdr VARCHAR(10) NOT NULL, "
            SQL = SQL & " drl_gds VARCHAR(10) NOT NULL, "

            SQL = SQL & " drl_nurse VARCHAR(50) NOT NULL, "

            SQL = SQL & " drl_dc VARCHAR(1) NOT NULL DEFAULT '0', "

            SQL = SQL & " drl_indate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " drl_update VARCHAR(20) DEFAULT '', "
            SQL = SQL & " drl_dcdate VARCHAR(20) DEFAULT '', "
            SQL = SQL & " drl_inuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " drl_upuser VARCHAR(20) DEFAULT '', "
            SQL = SQL & " drl_dcuser VARCHAR(20) DEFAULT '', "

            SQL = SQL & " drl_insign MEDIUMBLOB, "
            SQL = SQL & " drl_upsign MEDIUMBLOB, "
            SQL = SQL & " drl_dcsign MEDIUMBLOB, "
            SQL = SQL & " drl_incert TEXT, "
            SQL = SQL & " drl_upcert TEXT, "
            SQL = SQL & " drl_dccert TEXT, "

            SQL = SQL & " drl_etc1 VARCHAR(255) NOT NULL, "
            SQL = SQL & " drl_etc2 VARCHAR(255) NOT NULL, "
            SQL = SQL & " drl_etc3 VARCHAR(255) NOT NULL, "
            SQL = SQL & " drl_etc4 VARCHAR(255) NOT NULL, "
            SQL = SQL & " drl_etc5 VARCHAR(255) NOT NULL, "

            SQL = SQL & " PRIMARY KEY ( drl_auto  ), "
            ' Uses the same index name siIndex as stayOverListCreate, which is allowed per table.
            ' Here drl_chart leads, so it serves chart-based lookups directly.
            SQL = SQL & " INDEX siIndex ( drl_chart, drl_itauto, drl_jrauto, drl_saup, drl_ibymd, drl_symd, drl_eymd, drl_dc )) "

            If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub


#End Region

#Region "KMS_USER 담당자 관리테이블"
    ''' <summary>
    ''' Public, unlike most creators here. The statement names KMS_USER literally: tbName and DbName
    ''' only steer the existence check and DB_EXECUTE, and the table is created in the database the
    ''' connection is using.
    ''' </summary>
    Public Sub KMS_USER_Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then

            SQL = " CREATE TABLE IF NOT EXISTS KMS_USER ( "
            ' OBJECT_NO is neither AUTO_INCREMENT nor defaulted, so callers must provide a unique
            ' number for each row.
            SQL = SQL & " OBJECT_NO BIGINT NOT NULL, "
            SQL = SQL & " USER_ID VARCHAR(20) NOT NULL, "
            SQL = SQL & " SSN VARCHAR(14) DEFAULT '', "
            SQL = SQL & " USER_NAME VARCHAR(50) DEFAULT '', "
            SQL = SQL & " POSITIONS VARCHAR(50) DEFAULT '', "
            SQL = SQL & " DIVISIONS VARCHAR(100) DEFAULT '', "
            SQL = SQL & " PHONE VARCHAR(20) DEFAULT '', "
            SQL = SQL & " MOBILE VARCHAR(20) DEFAULT '', "
            SQL = SQL & " ADDRESS_N VARCHAR(10) DEFAULT '', "
            SQL = SQL & " ADDRESS_B VARCHAR(200) DEFAULT '', "
            SQL = SQL & " ADDRESS_D VARCHAR(255) DEFAULT '', "
            SQL = SQL & " EMAIL VARCHAR(200) DEFAULT '', "
            SQL = SQL & " PRIMARY KEY ( OBJECT_NO ), "
            ' USER_ID has a non-unique index, so the same id may appear in several rows, and
            ' lookups by it avoid a full scan.
            SQL = SQL & " INDEX IDX_KMS_USER_USERID ( USER_ID )) "

            If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "

            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub

#End Region

#Region "KMS_CERT 담당자 인증서 관리테이블"
    ''' <summary>
    ''' Follows the same pattern as KMS_USER_Create, with KMS_CERT named literally. USER_ID is
    ''' indexed but not part of the key, so one user id can have several certificate rows.
    ''' </summary>
    Public Sub KMS_CERT_Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then

            SQL = " CREATE TABLE IF NOT EXISTS KMS_CERT ( "
            SQL = SQL & " OBJECT_NO BIGINT NOT NULL, "
            SQL = SQL & " USER_ID VARCHAR(20) NOT NULL, "
            SQL = SQL & " DN VARCHAR(200) NOT NULL, "
            SQL = SQL & " SERIAL_NO VARCHAR(20) NOT NULL, "
            ' The DATETIME columns have no DEFAULT and are nullable, so a row can be stored
            ' without a validity period.
            SQL = SQL & " VALID_FROM DATETIME, "
            SQL = SQL & " VALID_TO DATETIME, "
            SQL = SQL & " CERT TEXT, "
            ' PFX is a plain BLOB, which caps each value at 65,535 bytes; larger data is rejected
            ' or truncated depending on the server's SQL mode.
            SQL = SQL & " PFX BLOB, "
            SQL = SQL & " PRIMARY KEY ( OBJECT_NO ), "
            SQL = SQL & " INDEX IDX_KMS_CERT_USERID ( USER_ID )) "

            If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "

            DB_EXECUTE(myCon, SQL, DbName)

        End If

    End Sub

#End Region

#Region "케어 입소일 처리"

    ''' <summary>
    ''' Create-only. The composite key lets one ci_saup/ci_key pair hold several rows as long as
    ''' each has a different ci_symd, while a second insert with all three values equal fails.
    ''' </summary>
    Private Sub careIlsu_Create(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " ci_saup VARCHAR(2) NOT NULL, "
            ' Every column is NOT NULL with no DEFAULT, so an insert must supply all fourteen
            ' values.
            SQL = SQL & " ci_key VARCHAR(13) NOT NULL, "
            SQL = SQL & " ci_symd VARCHAR(8) NOT NULL, "
            SQL = SQL & " ci_eymd VARCHAR(8) NOT NULL, "
            SQL = SQL & " ci_field1 VARCHAR(40) NOT NULL, "
            SQL = SQL & " ci_field2 VARCHAR(11) NOT NULL, "
            SQL = SQL & " ci_field3 VARCHAR(8) NOT NULL, "
            SQL = SQL & " ci_field4 VARCHAR(8) NOT NULL, "
            SQL = SQL & " ci_field5 VARCHAR(100) NOT NULL, "
            SQL = SQL & " ci_field6 VARCHAR(100) NOT NULL, "
            SQL = SQL & " ci_field7 VARCHAR(100) NOT NULL, "
            SQL = SQL & " ci_field8 VARCHAR(100) NOT NULL, "
            SQL = SQL & " ci_field9 VARCHAR(100) NOT NULL, "
            SQL = SQL & " ci_field10 VARCHAR(100) NOT NULL, "
            SQL = SQL & " PRIMARY KEY ( ci_saup, ci_key, ci_symd )) "

            If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "

            DB_EXECUTE(myCon, SQL, DbName)

        End If
    End Sub

#End Region

#Region "진료목록 테이블"
    ''' <summary>
    ''' Create-only. Only jl_gubun and jl_num lack a default; every other VARCHAR defaults to '' or
    ''' '0', and the blob and TEXT columns are nullable.
    ''' </summary>
    Private Sub jinListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL & " jl_gubun VARCHAR(10) NOT NULL , "
            SQL = SQL & " jl_num VARCHAR(10) NOT NULL , "
            SQL = SQL & " jl_ymd VARCHAR(8) DEFAULT '',"
            SQL = SQL & " jl_chart VARCHAR(8) DEFAULT '',"
            SQL = SQL & " jl_suname VARCHAR(50) DEFAULT '',"
            SQL = SQL & " jl_jinchal VARCHAR(2) DEFAULT '',"
            SQL = SQL & " jl_meonheo VARCHAR(30) DEFAULT '',"
            SQL = SQL & " jl_doctor VARCHAR(20) DEFAULT '',"
            SQL = SQL & " jl_saup VARCHAR(2) DEFAULT '',"
            SQL = SQL & " jl_yoyangkiho VARCHAR(8) DEFAULT '',"
            SQL = SQL & " jl_yoyangname VARCHAR(255) DEFAULT '',"
            SQL = SQL & " jl_dc VARCHAR(1) DEFAULT '0',"
            SQL = SQL & " jl_inuser VARCHAR(20) DEFAULT '',"
            SQL = SQL & " jl_upuser VARCHAR(20) DEFAULT '',"
            SQL = SQL & " jl_dcuser VARCHAR(20) DEFAULT '',"
            SQL = SQL & " jl_indate VARCHAR(20) DEFAULT '',"
            SQL = SQL & " jl_update VARCHAR(20) DEFAULT '',"
            SQL = SQL & " jl_dcdate VARCHAR(20) DEFAULT '',"

            SQL = SQL & " jl_insign MEDIUMBLOB, "
            SQL = SQL & " jl_upsign MEDIUMBLOB, "
            SQL = SQL & " jl_dcsign MEDIUMBLOB, "
            SQL = SQL & " jl_incert TEXT, "
            SQL = SQL & " jl_upcert TEXT, "
            SQL = SQL & " jl_dccert TEXT, "

            SQL = SQL & " jl_etc1 VARCHAR(255) DEFAULT '',"
            SQL = SQL & " jl_etc2 VARCHAR(255) DEFAULT '',"
            SQL = SQL & " jl_etc3 VARCHAR(255) DEFAULT '',"
            SQL = SQL & " jl_etc4 VARCHAR(255) DEFAULT '',"
            SQL = SQL & " jl_etc5 VARCHAR(255) DEFAULT '',"
            ' Rows are identified by the jl_gubun/jl_num pair, so the same jl_num may appear under
            ' different jl_gubun values.
            SQL = SQL & " PRIMARY KEY ( jl_gubun, jl_num )) "
            If WSREC.DBEtc = "4" Then SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SQL, DbName)
        End If
    End Sub
#End Region

End Class
