' Makes sure a set of code tables exists in a MySQL or MariaDB schema, and brings older copies up
' to the current column layout. Each private routine reads the table's column list with
' TableSchema_SetDataTable. Zero rows is treated as "table absent" and leads to a CREATE TABLE.
' Any other count leads to ALTER statements, each guarded by FieldExist or FieldTypeExist checks
' against that one schema read. Every statement is built by string concatenation and run through
' DB_EXECUTE on the caller's connection and database name. When WSREC.DBEtc equals "4", MariaDB
' Aria engine options are appended to each CREATE.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports pelnodexModCommon.ModCommon
Imports pelnodexModCommon.ModuleApp
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection


    '2019-06-13

    Private Sub HSugaCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' Decides between a single column-type upgrade and a full create for this table. The key
        ' is su_code plus su_ymd, so one su_code can hold several rows as long as each has a
        ' different su_ymd value.
        Dim SqlStr As String = ""
        ' This one schema read drives every branch below: a row count of zero is taken as the
        ' table not existing yet, and any other count as an existing table that may need
        ' upgrading.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            ' Only the reported type of su_jumsu is checked. If it reports anything other than
            ' DOUBLE, it is converted in place to DOUBLE with default 0. If it already reports
            ' DOUBLE, no statement runs at all.
            If FieldTypeExist(dt, "su_jumsu", "DOUBLE") = False Then
                ' Every fragment begins and ends with spaces so the concatenated pieces never run
                ' together. The target here is qualified as DbName.tbName, so it does not depend
                ' on the connection's current database.
                SqlStr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlStr = SqlStr & " MODIFY su_jumsu DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If
        Else
            ' IF NOT EXISTS acts as a second guard. If the table is in fact present even though
            ' the schema read returned no rows, the statement does nothing instead of raising an
            ' error, and no upgrade is applied in that case.
            SqlStr = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
            SqlStr = SqlStr & " su_code VARCHAR(8) NOT NULL, "
            SqlStr = SqlStr & " su_ymd VARCHAR(8) NOT NULL, "
            SqlStr = SqlStr & " su_bunryu VARCHAR(100) DEFAULT '', "
            SqlStr = SqlStr & " su_kormyung VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " su_engmyung VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " su_gasan VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " su_susul VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " su_ldanga DOUBLE DEFAULT 0, "
            SqlStr = SqlStr & " su_danga DOUBLE DEFAULT 0, "
            SqlStr = SqlStr & " su_jumsu DOUBLE DEFAULT 0, "
            SqlStr = SqlStr & " su_sanmyung VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " su_jang VARCHAR(50) DEFAULT '', "
            SqlStr = SqlStr & " su_gu VARCHAR(1) DEFAULT '0', "
            SqlStr = SqlStr & " su_jungji VARCHAR(8) DEFAULT '', "
            ' Each column line ends with a comma so this PRIMARY KEY clause can close the list.
            ' The closing parenthesis here ends the column definition, so the table options that
            ' follow must be appended after it.
            SqlStr = SqlStr & " PRIMARY KEY ( su_code, su_ymd)) "
            ' The Aria options are MariaDB table options and are added only when WSREC.DBEtc is
            ' exactly "4". For any other value the server's default engine is used.
            ' Transactional=0 makes the Aria table non-transactional.
            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub


    ''' <summary>
    ''' Creates the table only when absent and has no upgrade path, so an existing table is left
    ''' exactly as found. The key pairs ys_jinchal with ys_code, so the same ys_code may appear once
    ''' for each ys_jinchal value.
    ''' </summary>
    Private Sub HYsqueryCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr = SqlStr & " ys_jinchal VARCHAR(2) NOT NULL, "
            SqlStr = SqlStr & " ys_code VARCHAR(8)  NOT NULL, "
            SqlStr = SqlStr & " ys_myung VARCHAR(40), "
            SqlStr = SqlStr & " ys_hmcode VARCHAR(4), "
            SqlStr = SqlStr & " PRIMARY KEY ( ys_jinchal, ys_code )) "
            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' COMMENT is appended after the optional ENGINE options. Both are table options, and
            ' MySQL accepts them in either order, which is why hYsCreate can put COMMENT first.
            SqlStr = SqlStr & " COMMENT = '한방진료실별약수가' "
            DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Create-only: allows one row per two-character doctor_code, and an existing table is never
    ''' altered, whatever columns it has.
    ''' </summary>
    Private Sub hDoctorCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr = SqlStr & " doctor_code VARCHAR(2) NOT NULL, "
            SqlStr = SqlStr & " doctor_name VARCHAR(50) DEFAULT '', "
            SqlStr = SqlStr & " doctor_meonheo VARCHAR(10) DEFAULT '', "
            SqlStr = SqlStr & " doctor_kwamok VARCHAR(4) DEFAULT '', "
            SqlStr = SqlStr & " doctor_jong VARCHAR(10) DEFAULT '', "
            SqlStr = SqlStr & " doctor_user VARCHAR(10) DEFAULT '', "

            SqlStr = SqlStr & " PRIMARY KEY ( doctor_code )) "
            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            SqlStr = SqlStr & " COMMENT = '한방의사코드' "
            DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Create-only, keyed by a four-character kt_code. An existing table is left untouched.
    ''' </summary>
    Private Sub hKtCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr = SqlStr & " kt_code  VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " kt_myung VARCHAR(100) DEFAULT '', "
            SqlStr = SqlStr & " kt_kita VARCHAR(4) DEFAULT '', "
            ' This default is a single space rather than the empty string used elsewhere, so a row
            ' inserted without kt_username stores ' '.
            SqlStr = SqlStr & " kt_username VARCHAR(20)DEFAULT ' ', "
            SqlStr = SqlStr & " PRIMARY KEY ( kt_code )) "
            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            SqlStr = SqlStr & " COMMENT = '한방기타코드' "
            DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Upgrades an existing table in three independent steps, each judged against the dt read once
    ''' at the start. No ALTER here touches a column that another step checks, so reading the schema
    ''' once is enough.
    ''' </summary>
    Private Sub hSkCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            ' sk_agemax is the only column checked for this pair. When it is missing, sk_agemax
            ' and sk_agemin are added in one statement, so the two columns are expected to be
            ' present or absent together.
            If FieldExist(dt, "sk_agemax") = False Then
                SqlStr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlStr = SqlStr & " ADD sk_agemax VARCHAR(3) DEFAULT '', "
                SqlStr = SqlStr & " ADD sk_agemin VARCHAR(3) DEFAULT '' "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If

            ' Either width counts as current. A table made by the CREATE branch below reports
            ' VARCHAR(255) and is skipped; one reporting, for example, VARCHAR(100) is changed to
            ' VARCHAR(200). sk_engmyung is changed alongside without a check of its own.
            If FieldTypeExist(dt, "sk_kormyung", "VARCHAR(200)") = False AndAlso FieldTypeExist(dt, "sk_kormyung", "VARCHAR(255)") = False Then
                ' This ALTER and the next name tbName without the DbName prefix, so they resolve
                ' against the connection's current database rather than naming DbName explicitly.
                SqlStr = " ALTER TABLE " & tbName & " "
                SqlStr = SqlStr & " MODIFY sk_kormyung VARCHAR(200) DEFAULT '', "
                SqlStr = SqlStr & " MODIFY sk_engmyung VARCHAR(200) DEFAULT '' "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If

            ' sk_notmain is the only column checked for the four columns added together in this
            ' statement.
            If FieldExist(dt, "sk_notmain") = False Then
                SqlStr = " ALTER TABLE " & tbName & " "
                SqlStr = SqlStr & " ADD sk_notmain VARCHAR(1) DEFAULT '0', "
                SqlStr = SqlStr & " ADD sk_etc4 VARCHAR(255) DEFAULT '', "
                SqlStr = SqlStr & " ADD sk_etc5 VARCHAR(255) DEFAULT '', "
                SqlStr = SqlStr & " ADD sk_etc6 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If
        Else
            ' The column list already includes every column the three upgrade steps add, so a
            ' table created here passes all three guards on the next run and gets no ALTER.
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr = SqlStr & " sk_code VARCHAR(6) NOT NULL, "
            SqlStr = SqlStr & " sk_ymd VARCHAR(8) NOT NULL, "
            SqlStr = SqlStr & " sk_kormyung VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " sk_engmyung VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " sk_chcode VARCHAR(6) DEFAULT '', "
            SqlStr = SqlStr & " sk_kwamok VARCHAR(2) DEFAULT '', "
            SqlStr = SqlStr & " sk_mansung VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " sk_jungji VARCHAR(8) DEFAULT '', "
            SqlStr = SqlStr & " sk_username VARCHAR(20) DEFAULT '', "
            SqlStr = SqlStr & " sk_imperfect VARCHAR(1) DEFAULT '0', "
            SqlStr = SqlStr & " sk_sex VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " sk_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " sk_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " sk_etc3 VARCHAR(255) DEFAULT '', "
            '2020-01-21
            SqlStr = SqlStr & " sk_agemax VARCHAR(3) DEFAULT '', "
            SqlStr = SqlStr & " sk_agemin VARCHAR(3) DEFAULT '', "
            '2020-01-22
            SqlStr = SqlStr & " sk_notmain VARCHAR(1) DEFAULT '0', "
            SqlStr = SqlStr & " sk_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " sk_etc5 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " sk_etc6 VARCHAR(255) DEFAULT '', "

            ' skIndex1 and skIndex2 start with sk_kormyung and sk_engmyung respectively, then
            ' carry the full primary key. A search filtering on either name column can use its
            ' index and read the key values directly from it.
            SqlStr = SqlStr & " PRIMARY KEY ( sk_code, sk_ymd ), "
            SqlStr = SqlStr & " INDEX skIndex1 ( sk_kormyung, sk_code, sk_ymd ), "
            SqlStr = SqlStr & " INDEX skIndex2 ( sk_engmyung, sk_code, sk_ymd )) "
            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            SqlStr = SqlStr & " COMMENT = '한방상병코드' "
            DB_EXECUTE(myCon, SqlStr, DbName)
        End If


    End Sub

    ''' <summary>
    ''' Create-only counterpart of hSkCreate, keyed by sk_code plus sk_jinchal instead of a date.
    ''' Its two secondary indexes follow the same layout, with sk_jinchal in place of sk_ymd.
    ''' </summary>
    Private Sub hSkQueryCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr = SqlStr & " sk_code VARCHAR(6) NOT NULL, "
            SqlStr = SqlStr & " sk_jinchal VARCHAR(2) NOT NULL, "
            SqlStr = SqlStr & " sk_kormyung VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " sk_engmyung VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " sk_chcode VARCHAR(6) DEFAULT '', "
            SqlStr = SqlStr & " sk_kwamok VARCHAR(2) DEFAULT '', "
            SqlStr = SqlStr & " sk_username VARCHAR(20) DEFAULT '', "

            SqlStr = SqlStr & " PRIMARY KEY ( sk_code, sk_jinchal ), "
            SqlStr = SqlStr & " INDEX skIndex1 ( sk_kormyung, sk_code, sk_jinchal ), "
            SqlStr = SqlStr & " INDEX skIndex2 ( sk_engmyung, sk_code, sk_jinchal )) "
            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            SqlStr = SqlStr & " COMMENT = '한방진료실별상병' "
            DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Either adds the single ya_sungbun column to an existing table or creates the full table.
    ''' Nothing else in an existing table is checked.
    ''' </summary>
    Private Sub hYakgaCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            If FieldExist(dt, "ya_sungbun") = False Then
                SqlStr = " ALTER TABLE " & tbName & " "
                ' AFTER ya_gubun places the new column where the CREATE branch puts it. The
                ' statement needs ya_gubun to exist in the current table, otherwise the server
                ' rejects it.
                SqlStr = SqlStr & " ADD ya_sungbun VARCHAR(9) DEFAULT '' AFTER ya_gubun "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If
        Else
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr = SqlStr & " ya_code VARCHAR(9) NOT NULL, "
            SqlStr = SqlStr & " ya_ymd VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ya_myung VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ya_sitecode VARCHAR(10) DEFAULT '', "
            SqlStr = SqlStr & " ya_site VARCHAR(100) DEFAULT '', "
            SqlStr = SqlStr & " ya_danwi VARCHAR(20) DEFAULT '', "
            SqlStr = SqlStr & " ya_content VARCHAR(10) DEFAULT '', "
            ' ya_danga is nullable and has no DEFAULT clause, so a row inserted without it stores
            ' NULL, while every other non-key column gets an empty string.
            SqlStr = SqlStr & " ya_danga DOUBLE, "
            SqlStr = SqlStr & " ya_ocode VARCHAR(9) DEFAULT '', "
            SqlStr = SqlStr & " ya_gubun VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ya_sungbun VARCHAR(9) DEFAULT '', "
            SqlStr = SqlStr & " ya_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ya_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ya_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ya_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ya_etc5 VARCHAR(255) DEFAULT '', "
            ' One row per ya_code and ya_ymd pair. The secondary index lists the same two columns
            ' in the same order.
            SqlStr = SqlStr & " PRIMARY KEY ( ya_code, ya_ymd ), "
            SqlStr = SqlStr & " INDEX name ( ya_code, ya_ymd )) "
            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            SqlStr = SqlStr & " COMMENT = '한방심평원약가' "
            DB_EXECUTE(myCon, SqlStr, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Either adds a block of seven columns to an existing table or creates the full table, which
    ''' already ends with those same seven columns.
    ''' </summary>
    Private Sub hYsCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            ' ys_acctdept is the only column checked for the block ys_acctdept through ys_etc10.
            ' The seven columns are therefore expected to be present or absent together.
            If FieldExist(dt, "ys_acctdept") = False Then
                SqlStr = " ALTER TABLE " & tbName & " "
                SqlStr = SqlStr & " ADD ys_acctdept VARCHAR(20) DEFAULT '', "
                SqlStr = SqlStr & " ADD ys_acctmyung VARCHAR(255) DEFAULT '', "
                SqlStr = SqlStr & " ADD ys_etc6 VARCHAR(255) DEFAULT '', "
                ' ys_etc7 is TEXT with no default, matching its definition in the CREATE branch.
                SqlStr = SqlStr & " ADD ys_etc7 TEXT, "

                SqlStr = SqlStr & " ADD ys_etc8 VARCHAR(255) DEFAULT'', "
                SqlStr = SqlStr & " ADD ys_etc9 VARCHAR(255) DEFAULT '', "
                SqlStr = SqlStr & " ADD ys_etc10 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If
        Else
            ' This is a plain CREATE TABLE with an unqualified tbName and no IF NOT EXISTS. It
            ' relies on the zero-row check alone and on the connection's current database. If the
            ' table did exist, the server would return an error instead of skipping.
            SqlStr = " CREATE TABLE " & tbName & " ( "
            SqlStr = SqlStr & " ys_code VARCHAR(8) NOT NULL, "
            SqlStr = SqlStr & " ys_hmcode VARCHAR(4) DEFAULT '', "
            SqlStr = SqlStr & " ys_yakgu VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ys_sutakgu VARCHAR(2) DEFAULT '', "
            SqlStr = SqlStr & " ys_yoyangno VARCHAR(8) DEFAULT '', "
            SqlStr = SqlStr & " ys_bunryu VARCHAR(30) DEFAULT '', "
            SqlStr = SqlStr & " ys_danwi VARCHAR(10) DEFAULT '', "
            SqlStr = SqlStr & " ys_dcode VARCHAR(8) DEFAULT '', "
            SqlStr = SqlStr & " ys_haesu VARCHAR(3) DEFAULT '0',  "
            SqlStr = SqlStr & " ys_ilto VARCHAR(8) DEFAULT '0', "
            SqlStr = SqlStr & " ys_day VARCHAR(3) DEFAULT '0', "
            SqlStr = SqlStr & " ys_bucode VARCHAR(2) DEFAULT '', "
            SqlStr = SqlStr & " ys_skcode VARCHAR(6) DEFAULT '', "
            SqlStr = SqlStr & " ys_jungji VARCHAR(8) DEFAULT '', "
            SqlStr = SqlStr & " ys_yewe VARCHAR(2) DEFAULT '', "
            SqlStr = SqlStr & " ys_gmcode VARCHAR(5) DEFAULT '', "
            SqlStr = SqlStr & " ys_amp VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ys_daycheck VARCHAR(2) DEFAULT '0', "
            SqlStr = SqlStr & " ys_haesucheck VARCHAR(2) DEFAULT '0', "
            SqlStr = SqlStr & " ys_yongbup VARCHAR(10) DEFAULT '', "
            SqlStr = SqlStr & " ys_jobang VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ys_chamgo VARCHAR(255) DEFAULT '', "
            '2020-04-29
            SqlStr = SqlStr & " ys_sungbun VARCHAR(9) DEFAULT '', "
            SqlStr = SqlStr & " ys_username VARCHAR(20) DEFAULT '', "
            SqlStr = SqlStr & " ys_minwg VARCHAR(3) DEFAULT '0', "
            SqlStr = SqlStr & " ys_maxwg VARCHAR(3) DEFAULT '0', "
            SqlStr = SqlStr & " ys_addwg VARCHAR(3) DEFAULT '0', "
            SqlStr = SqlStr & " ys_minilto VARCHAR(8) DEFAULT '0', "
            SqlStr = SqlStr & " ys_addilto VARCHAR(8) DEFAULT '0', "
            SqlStr = SqlStr & " ys_wechk VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ys_spcode VARCHAR(10) DEFAULT '', "
            SqlStr = SqlStr & " ys_hchk VARCHAR(1) DEFAULT '0', "
            SqlStr = SqlStr & " ys_notldrg VARCHAR(1) DEFAULT '0', "
            SqlStr = SqlStr & " ys_bigup VARCHAR(1) DEFAULT '0', "
            SqlStr = SqlStr & " ys_bohoon VARCHAR(1) DEFAULT '0', "
            SqlStr = SqlStr & " ys_jinchal VARCHAR(2) DEFAULT '', "
            ' ys_maxilto and the four ys_childilto columns are FLOAT with numeric defaults, while
            ' ys_ilto, ys_minilto and ys_addilto are VARCHAR holding the string '0'. Code reading
            ' them gets two different kinds of value.
            SqlStr = SqlStr & " ys_maxilto FLOAT DEFAULT 0, "
            SqlStr = SqlStr & " ys_notjumsu VARCHAR(1) DEFAULT '0', "
            '2019-10-31
            SqlStr = SqlStr & " ys_childilto1 FLOAT DEFAULT 0, "
            SqlStr = SqlStr & " ys_childilto2 FLOAT DEFAULT 0, "
            SqlStr = SqlStr & " ys_childilto3 FLOAT DEFAULT 0, "
            SqlStr = SqlStr & " ys_childilto4 FLOAT DEFAULT 0, "
            '2019-11-20
            SqlStr = SqlStr & " ys_subchk VARCHAR(1) DEFAULT '0', "

            '2021-01-26
            SqlStr = SqlStr & " ys_basis VARCHAR(1) DEFAULT '', "

            SqlStr = SqlStr & " ys_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ys_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ys_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ys_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ys_etc5 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ys_acctdept VARCHAR(20) DEFAULT '', "
            SqlStr = SqlStr & " ys_acctmyung VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ys_etc6 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ys_etc7 TEXT, "

            SqlStr = SqlStr & " ys_etc8 VARCHAR(255) DEFAULT'', "
            SqlStr = SqlStr & " ys_etc9 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ys_etc10 VARCHAR(255) DEFAULT '', "
            ' One row per ys_code. The secondary index also starts with ys_code and, by the
            ' leftmost-prefix rule, serves lookups that filter on ys_code and then on the later
            ' columns in the order listed.
            SqlStr = SqlStr & " PRIMARY KEY (ys_code), "
            SqlStr = SqlStr & " INDEX name ( ys_code, ys_hmcode, ys_yakgu, ys_dcode, ys_bucode, ys_skcode, ys_jungji, ys_gmcode)) "
            ' COMMENT comes before the ENGINE options here, which MySQL accepts because table
            ' options may appear in any order.
            SqlStr = SqlStr & " COMMENT = '한방약수가코드' "
            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Runs two independent checks against the same schema read, then falls back to a full create
    ''' when the table is absent.
    ''' </summary>
    Private Sub hYjCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            ' Only VARCHAR(200) counts as current here, unlike hSkCreate, which also accepts
            ' VARCHAR(255). A jk_kormyung reporting any other type, including VARCHAR(255), is
            ' modified to VARCHAR(200).
            If FieldTypeExist(dt, "jk_kormyung", "VARCHAR(200)") = False Then
                SqlStr = " ALTER TABLE " & tbName & " "
                SqlStr = SqlStr & " MODIFY jk_kormyung VARCHAR(200) DEFAULT '' "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If
            If FieldExist(dt, "jk_bogu") = False Then
                ' No trailing space follows tbName; the next fragment starts with a space, so the
                ' words stay separate.
                SqlStr = " ALTER TABLE " & tbName
                ' AFTER ys_yewe matches the position jk_bogu has in the CREATE branch and requires
                ' ys_yewe to exist in the current table.
                SqlStr = SqlStr & " ADD COLUMN jk_bogu VARCHAR(1) DEFAULT '' AFTER ys_yewe "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If
        Else
            ' As in hYsCreate, the name is unqualified and there is no IF NOT EXISTS, so the
            ' zero-row check and the connection's current database decide where and whether this
            ' runs.
            SqlStr = " CREATE TABLE " & tbName & " ( "
            SqlStr = SqlStr & " ys_code VARCHAR(8) NOT NULL, "
            SqlStr = SqlStr & " jk_ycode VARCHAR(9) DEFAULT '', "
            SqlStr = SqlStr & " jk_kormyung VARCHAR(200) DEFAULT '', "
            SqlStr = SqlStr & " ys_hcode VARCHAR(2) DEFAULT '', "
            SqlStr = SqlStr & " ys_mcode VARCHAR(2) DEFAULT '', "
            SqlStr = SqlStr & " jk_bodanga VARCHAR(10) DEFAULT '0', "
            SqlStr = SqlStr & " jk_tejang VARCHAR(10) DEFAULT '0', "
            SqlStr = SqlStr & " ys_yewe VARCHAR(2) DEFAULT '', "
            SqlStr = SqlStr & " jk_bogu VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " jk_bogasan VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " jk_ymd VARCHAR(8) DEFAULT '', "
            SqlStr = SqlStr & " ys_jungji VARCHAR(8) DEFAULT '', "
            SqlStr = SqlStr & " ys_bunryu VARCHAR(15) DEFAULT '', "
            SqlStr = SqlStr & " ys_yakgu VARCHAR(1) DEFAULT '',  "
            SqlStr = SqlStr & " ys_wechk VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ys_hchk VARCHAR(1) DEFAULT '0', "
            SqlStr = SqlStr & " ys_notldrg VARCHAR(1) DEFAULT '0', "
            SqlStr = SqlStr & " ys_bigup VARCHAR(1) DEFAULT '0', "
            SqlStr = SqlStr & " ys_bohoon VARCHAR(1) DEFAULT '0', "
            SqlStr = SqlStr & " ys_jinchal VARCHAR(2) DEFAULT '', "
            SqlStr = SqlStr & " ys_notjumsu VARCHAR(1) DEFAULT '0', "

            SqlStr = SqlStr & " ys_basis VARCHAR(1) DEFAULT '', "

            SqlStr = SqlStr & " ys_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ys_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ys_etc3 VARCHAR(255) DEFAULT '', "
            ' Keyed by ys_code alone, so there is one row per code even though the table also
            ' carries jk_ columns.
            SqlStr = SqlStr & " PRIMARY KEY (ys_code), "
            SqlStr = SqlStr & " INDEX name ( ys_code, jk_ycode, ys_hcode, ys_mcode, ys_bunryu )) "
            SqlStr = SqlStr & " COMMENT = '한방약수가조회명단' "
            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlStr, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Create-only, with no upgrade path for an existing table. The key is jk_code plus jk_ymd, so
    ''' one code can hold a separate row, with its own price columns, for each jk_ymd value.
    ''' </summary>
    Private Sub hJkCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
            SqlStr = SqlStr & " jk_code VARCHAR(8) NOT NULL, "
            SqlStr = SqlStr & " jk_ymd VARCHAR(8) NOT NULL, "
            SqlStr = SqlStr & " jk_ycode VARCHAR(9) DEFAULT '', "
            SqlStr = SqlStr & " jk_kormyung VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " jk_engmyung VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " jk_tejang VARCHAR(10) DEFAULT '0', "
            SqlStr = SqlStr & " jk_bogu VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " jk_bogasan VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " jk_jbgu VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " jk_jbgasan VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " jk_sjgu VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " jk_sjgasan VARCHAR(1) DEFAULT '', "
            '2016-04-01
            SqlStr = SqlStr & " jk_gHcheck VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " jk_smcheck VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " jk_naicheck VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " jk_xraycheck VARCHAR(1) DEFAULT '', "
            '2018-06-22
            SqlStr = SqlStr & " jk_macheck VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " jk_ycodecheck VARCHAR(1) DEFAULT '', "

            ' The danga columns are VARCHAR strings defaulting to '0', not numeric columns, so any
            ' arithmetic on them needs a conversion from text wherever they are read.
            SqlStr = SqlStr & " jk_bodanga VARCHAR(10) DEFAULT '0', "
            SqlStr = SqlStr & " jk_bokdanga VARCHAR(10) DEFAULT '0', "
            SqlStr = SqlStr & " jk_bosdanga VARCHAR(10) DEFAULT '0', "
            SqlStr = SqlStr & " jk_jbdanga VARCHAR(10) DEFAULT '0', "
            SqlStr = SqlStr & " jk_jbkdanga VARCHAR(10) DEFAULT '0', "
            SqlStr = SqlStr & " jk_jbsdanga VARCHAR(10) DEFAULT '0', "
            '2018-06-22
            SqlStr = SqlStr & " jk_ildanga VARCHAR(10) DEFAULT '0', "

            '신환여부, 연장여부, 대체여부 2015-04-08
            SqlStr = SqlStr & " jk_noincheck VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " jk_extend VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " jk_daeche VARCHAR(1) DEFAULT '',  "
            SqlStr = SqlStr & " jk_username VARCHAR(20) DEFAULT '', "
            SqlStr = SqlStr & " jk_addPct VARCHAR(3) DEFAULT '0', "
            SqlStr = SqlStr & " jk_minusPct VARCHAR(3) DEFAULT '0', "
            '2019-01-04 지속여부
            SqlStr = SqlStr & " jk_dur VARCHAR(1) DEFAULT '', "
            '2019-01-15
            SqlStr = SqlStr & " jk_age VARCHAR(3) DEFAULT '', "
            SqlStr = SqlStr & " jk_agedanwi VARCHAR(1) DEFAULT '', "

            SqlStr = SqlStr & " jk_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " jk_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " jk_etc3 VARCHAR(255) DEFAULT '', "
            '2019-02-22
            SqlStr = SqlStr & " PRIMARY KEY (jk_code,jk_ymd), "
            ' The index starts with both key columns, then adds jk_ycode, jk_kormyung and
            ' jk_bogasan. A query on jk_code and jk_ymd that needs only these five columns can be
            ' answered from the index without reading the table row.
            SqlStr = SqlStr & " INDEX jkemrindex ( jk_code, jk_ymd, jk_ycode, jk_kormyung, jk_bogasan )) "
            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            SqlStr = SqlStr & " COMMENT = '한방약수가적용일자별단가' "
            DB_EXECUTE(myCon, SqlStr, DbName)
        End If


    End Sub
    Private Sub hYhCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            ' When yh_seq is missing, it is added after yh_ycode as NOT NULL DEFAULT '0', which
            ' the server stores as integer 0 in every existing row. The same statement also makes
            ' yh_kormyung and yh_hmyung NOT NULL.
            If FieldExist(dt, "yh_seq") = False Then
                SqlStr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlStr = SqlStr & " ADD yh_seq INTEGER NOT NULL DEFAULT '0' AFTER yh_ycode, "
                SqlStr = SqlStr & " MODIFY yh_kormyung VARCHAR(255) NOT NULL, "
                SqlStr = SqlStr & " MODIFY yh_hmyung VARCHAR(255) NOT NULL "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If
            ' This check runs whether or not the previous ALTER ran, because that statement never
            ' touches yh_code. A yh_code reporting another type, for example VARCHAR(8), is
            ' widened to VARCHAR(9).
            If FieldTypeExist(dt, "yh_code", "VARCHAR(9)") = False Then
                SqlStr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlStr = SqlStr & " MODIFY yh_code VARCHAR(9) NOT NULL "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If
        Else
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr = SqlStr & " yh_code VARCHAR(9) NOT NULL, "
            SqlStr = SqlStr & " yh_gubun VARCHAR(1) NOT NULL, "
            SqlStr = SqlStr & " yh_hcode VARCHAR(9) NOT NULL, "
            SqlStr = SqlStr & " yh_ycode VARCHAR(9) NOT NULL, "
            ' A fresh table declares yh_seq with no DEFAULT clause, while the upgrade path above
            ' declares DEFAULT '0'.
            SqlStr = SqlStr & " yh_seq INTEGER NOT NULL, "
            SqlStr = SqlStr & " yh_kormyung VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " yh_hmyung VARCHAR(255) NOT NULL, "
            ' yh_ycode and yh_seq are outside the key, so two rows that share yh_code, yh_gubun
            ' and yh_hcode but differ only in yh_seq or yh_ycode count as duplicates.
            SqlStr = SqlStr & " PRIMARY KEY ( yh_code, yh_gubun, yh_hcode )) "
            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            SqlStr = SqlStr & " COMMENT = '한방약수가별상병경혈' "
            DB_EXECUTE(myCon, SqlStr, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Create-only: one row per combination of syh_skcode, syh_ycode and syh_hycode. syh_hcode is
    ''' required but is not part of that key.
    ''' </summary>
    Private Sub hSyhCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr = SqlStr & " syh_skcode VARCHAR(6) NOT NULL, "
            SqlStr = SqlStr & " syh_ycode VARCHAR(9) NOT NULL, "
            SqlStr = SqlStr & " syh_hycode VARCHAR(9) NOT NULL, "
            SqlStr = SqlStr & " syh_hcode VARCHAR(2) NOT NULL, "
            SqlStr = SqlStr & " syh_skmyung VARCHAR(100) DEFAULT '', "
            SqlStr = SqlStr & " syh_ysmyung VARCHAR(100) DEFAULT '', "
            SqlStr = SqlStr & " syh_hymyung VARCHAR(100) DEFAULT '', "
            SqlStr = SqlStr & " syh_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " syh_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " syh_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " PRIMARY KEY ( syh_skcode, syh_ycode, syh_hycode )) "
            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            SqlStr = SqlStr & " COMMENT = '한방상병별약수가경혈' "
            DB_EXECUTE(myCon, SqlStr, DbName)
        End If


    End Sub


    ''' <summary>
    ''' Upgrades an existing table in two guarded steps, or creates it with the final layout when
    ''' the schema read returns no rows.
    ''' </summary>
    Private Sub hHyCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            ' hy_index is the only column checked for a combined change: it adds hy_index and
            ' three etc columns and redefines hy_myung, all in one statement.
            If FieldExist(dt, "hy_index") = False Then
                SqlStr = " ALTER TABLE " & DbName & "." & tbName & " "
                ' AFTER hy_code makes hy_index the second column, as in the CREATE branch. The etc
                ' columns have no AFTER clause, so they are appended at the end.
                SqlStr = SqlStr & " ADD hy_index VARCHAR(1) NOT NULL DEFAULT '0' AFTER hy_code, "
                SqlStr = SqlStr & " ADD hy_etc1 VARCHAR(255) NOT NULL, "
                SqlStr = SqlStr & " ADD hy_etc2 VARCHAR(255) NOT NULL, "
                SqlStr = SqlStr & " ADD hy_etc3 VARCHAR(255) NOT NULL, "
                SqlStr = SqlStr & " MODIFY hy_myung VARCHAR(255) NOT NULL "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If
            ' Both ADD clauses say AFTER hy_myung and are applied in order. hy_groupname goes in
            ' right after hy_myung, then hy_group is inserted between them, giving hy_myung,
            ' hy_group, hy_groupname, the same order as the CREATE branch.
            If FieldExist(dt, "hy_group") = False Then
                SqlStr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlStr = SqlStr & " ADD hy_groupname VARCHAR(255) NOT NULL AFTER hy_myung, "
                SqlStr = SqlStr & " ADD hy_group VARCHAR(20) NOT NULL AFTER hy_myung "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If
        Else
            ' The column order here is the order the two upgrade steps produce, so a new table and
            ' a fully upgraded one have the same layout.
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr = SqlStr & " hy_code VARCHAR(9) NOT NULL, "
            SqlStr = SqlStr & " hy_index VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlStr = SqlStr & " hy_myung VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " hy_group VARCHAR(20) NOT NULL, "
            SqlStr = SqlStr & " hy_groupname VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " hy_etc1 VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " hy_etc2 VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " hy_etc3 VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " PRIMARY KEY ( hy_code )) "
            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            SqlStr = SqlStr & " COMMENT = '한방경혈코드' "
            DB_EXECUTE(myCon, SqlStr, DbName)
        End If

    End Sub

End Class
