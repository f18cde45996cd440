' Makes sure a set of MySQL tables exist with the expected columns, with one method per table; the
' caller passes in the connection, the database name and the table name. Every method first loads
' the table's schema through TableSchema_SetDataTable and treats a result with no rows as a
' missing table, which it then builds with CREATE TABLE IF NOT EXISTS. Three methods instead
' upgrade an existing table when FieldExist reports that a marker column is absent. Statements are
' built by string concatenation and run through DB_EXECUTE on the caller's connection. The shared
' WSREC field decides, through its DBEtc value, whether each CREATE gets engine options appended.
Partial Public Class clsConnection

    ''' <summary>
    ''' Only its DBEtc member is used here, and only read: when it equals "4", each CREATE statement
    ''' in this file gets the Aria table options appended, while the ALTER statements never do.
    ''' </summary>
    Private WSREC As cspVarSetup.clsVarSetup.SuRec
    ''' <summary>
    ''' Creates the table under the given name or upgrades an older copy of it; this is the only
    ''' Public method in this file, the rest being Private.
    ''' </summary>
    Public Sub nMessage4InCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""
        ' The method branches on the row count of this schema table: zero rows leads to the CREATE
        ' branch, and any rows lead to the upgrade check.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
            If dt.Rows.Count > 0 Then
                ' msg4_enctype acts as the upgrade marker: once the ALTER below has added it,
                ' later calls find it and skip the ALTER, so a successful upgrade is not repeated.
                If FieldExist(dt, "msg4_enctype") = False Then
                    ' With tbName = "t1" this builds " ALTER TABLE t1  ADD msg4_enctype VARCHAR(1)
                    ' DEFAULT 'Y',  MODIFY msg4_jumin VARCHAR(48) NOT NULL ", a single statement
                    ' that makes both changes.
                    SqlQuery = " ALTER TABLE " & tbName & " "
                    ' Existing rows receive the DEFAULT 'Y' when the column is added, the same
                    ' value a newly created table gives by default.
                    SqlQuery &= " ADD msg4_enctype VARCHAR(1) DEFAULT 'Y', "
                ' Widens msg4_jumin to 48 characters, the same width the CREATE branch uses. This
                ' branch declares it NOT NULL, while the CREATE branch gives it a default instead.
                SqlQuery &= " MODIFY msg4_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SqlQuery, DbName)
                End If
            Else
                ' IF NOT EXISTS keeps the statement from failing if the table exists even though
                ' the schema lookup returned no rows. Each column clause ends in a comma so that
                ' the key clauses can follow.
                SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' msg4_auto is the surrogate key filled by AUTO_INCREMENT; the columns below are
            ' indexed but not declared unique, so duplicate combinations of them are accepted.
            SqlQuery &= " msg4_auto BIGINT NOT NULL AUTO_INCREMENT, "
                SqlQuery &= " msg4_saup VARCHAR(2) NOT NULL, "
                SqlQuery &= " msg4_weibgu VARCHAR(1) NOT NULL, "
                SqlQuery &= " msg4_chart VARCHAR(8) NOT NULL, "
                SqlQuery &= " msg4_yuhyung VARCHAR(2) NOT NULL, "
                SqlQuery &= " msg4_ibymd VARCHAR(8) NOT NULL, "
                SqlQuery &= " msg4_chymd VARCHAR(8) NOT NULL, "
                SqlQuery &= " msg4_teymd VARCHAR(8) NOT NULL, "
                SqlQuery &= " msg4_jabo VARCHAR(1) NOT NULL, "
                SqlQuery &= " msg4_kwamok VARCHAR(4) DEFAULT '', "
                SqlQuery &= " msg4_gubun VARCHAR(1) DEFAULT '0', "
            SqlQuery &= " msg4_jumin VARCHAR(48) DEFAULT '', "
                SqlQuery &= " msg4_suname VARCHAR(50) DEFAULT '', "
                SqlQuery &= " msg4_jongbl VARCHAR(1) DEFAULT '', "
                SqlQuery &= " msg4_ilsu INTEGER DEFAULT 0, "
                SqlQuery &= " msg4_toyakilsu INTEGER DEFAULT 0, "
                SqlQuery &= " msg4_bonkumak DOUBLE DEFAULT 0, "
                SqlQuery &= " msg4_dmdkumak DOUBLE DEFAULT 0, "
                SqlQuery &= " msg4_chungkumak DOUBLE DEFAULT 0, "
                SqlQuery &= " msg4_dmdrest DOUBLE DEFAULT 0, "
                SqlQuery &= " msg4_skcode VARCHAR(5) DEFAULT '', "
                SqlQuery &= " msg4_outykiho VARCHAR(8) DEFAULT '', "
                SqlQuery &= " msg4_ingubun VARCHAR(1) DEFAULT '1', "
                SqlQuery &= " msg4_gyobuyn VARCHAR(1) DEFAULT 'N', "
                SqlQuery &= " msg4_gyobu VARCHAR(13) DEFAULT '', "
                SqlQuery &= " msg4_disnumber VARCHAR(23) DEFAULT '', "
                SqlQuery &= " msg4_specialcode VARCHAR(4) DEFAULT '', "
                SqlQuery &= " msg4_requestyn VARCHAR(1) DEFAULT '', "
                SqlQuery &= " msg4_clientinfo VARCHAR(50) DEFAULT '', "
                SqlQuery &= " msg4_clientjumin VARCHAR(13) DEFAULT '', "
                SqlQuery &= " msg4_senddate VARCHAR(14) DEFAULT '', "
                SqlQuery &= " msg4_admtype VARCHAR(2) DEFAULT '', "
                SqlQuery &= " msg4_admnumber VARCHAR(23) DEFAULT '', "
                SqlQuery &= " msg4_admilsu INTEGER DEFAULT 0, "
                SqlQuery &= " msg4_admtoyakilsu INTEGER DEFAULT 0, "
                SqlQuery &= " msg4_admbonkumak DOUBLE DEFAULT 0, "
                SqlQuery &= " msg4_admdmdkumak DOUBLE DEFAULT 0, "
                SqlQuery &= " msg4_admchungkumak DOUBLE DEFAULT 0, "
                SqlQuery &= " msg4_admdmdrest DOUBLE DEFAULT 0, "
                SqlQuery &= " msg4_admskcode VARCHAR(5) DEFAULT '', "
                SqlQuery &= " msg4_admingubun VARCHAR(1) DEFAULT '1', "
                SqlQuery &= " msg4_admgyobuyn VARCHAR(1) DEFAULT 'N', "
                SqlQuery &= " msg4_admgyobu VARCHAR(13) DEFAULT '', "
                SqlQuery &= " msg4_admdisnumber VARCHAR(23) DEFAULT '', "
                SqlQuery &= " msg4_admspecialcode VARCHAR(4) DEFAULT '', "
                SqlQuery &= " msg4_admdate VARCHAR(14) DEFAULT '', "
                SqlQuery &= " msg4_admprogram VARCHAR(30) DEFAULT '', "
                SqlQuery &= " msg4_cantype VARCHAR(2) DEFAULT '', "
                SqlQuery &= " msg4_candmdrest DOUBLE DEFAULT 0, "
                SqlQuery &= " msg4_candate VARCHAR(14) DEFAULT '', "
                SqlQuery &= " msg4_canclientinfo VARCHAR(50) DEFAULT '', "
                SqlQuery &= " msg4_canclientjumin VARCHAR(13) DEFAULT '', "
                SqlQuery &= " msg4_etc1 VARCHAR(255) DEFAULT '', "
                SqlQuery &= " msg4_etc2 VARCHAR(255) DEFAULT '', "
                SqlQuery &= " msg4_etc3 VARCHAR(255) DEFAULT '', "
                SqlQuery &= " msg4_etc4 VARCHAR(255) DEFAULT '', "
                SqlQuery &= " msg4_etc5 VARCHAR(255) DEFAULT '', "
                'v4
                SqlQuery &= " msg4_pregyn VARCHAR(1) DEFAULT '0', "
                SqlQuery &= " msg4_pregkumak DOUBLE DEFAULT 0, "
                SqlQuery &= " msg4_pregbigup DOUBLE DEFAULT 0, "
                SqlQuery &= " msg4_pregrest DOUBLE DEFAULT 0, "
                SqlQuery &= " msg4_admpregyn VARCHAR(1) DEFAULT '0', "
                SqlQuery &= " msg4_admpregkumak DOUBLE DEFAULT 0, "
                SqlQuery &= " msg4_admpregbigup DOUBLE DEFAULT 0, "
                SqlQuery &= " msg4_admpregrest DOUBLE DEFAULT 0, "
                SqlQuery &= " msg4_canpregrest DOUBLE DEFAULT 0, "
                '이번것은 항상 입력됨 : 아니오자료 아님
                SqlQuery &= " msg4_enctype VARCHAR(1) DEFAULT 'Y', "

                SqlQuery &= " PRIMARY KEY ( msg4_auto ), "
                ' The double closing parenthesis ends both the index column list and the table
                ' definition; the engine options, when added, must come after it.
                SqlQuery &= " INDEX msg4index ( msg4_saup, msg4_weibgu, msg4_chart, msg4_yuhyung, msg4_ibymd, msg4_chymd, msg4_teymd, msg4_jabo )) "
                ' Only the CREATE path reads DBEtc, so an upgraded table keeps whatever engine it
                ' already had.
                If WSREC.DBEtc = "4" Then
                    SqlQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
                End If
                DB_EXECUTE(myCon, SqlQuery, DbName)

            End If
    End Sub
    ''' <summary>
    ''' Follows the same create-or-upgrade pattern as nMessage4InCreate, with ur_enctype as the
    ''' marker; here the upgrade widens two columns instead of one.
    ''' </summary>
    Private Sub UrclientCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count > 0 Then
            If FieldExist(dt, "ur_enctype") = False Then
                SqlQuery = " ALTER TABLE " & tbName & " "
                SqlQuery &= " ADD ur_enctype VARCHAR(1) DEFAULT 'Y', "
                ' Both jumin columns go to VARCHAR(48) in one ALTER; the trailing comma here, and
                ' its absence on the next line, keep the clause list valid SQL.
                SqlQuery &= " MODIFY ur_hostjumin VARCHAR(48) NOT NULL, "
                SqlQuery &= " MODIFY ur_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
        Else
            ' ur_num alone is the primary key, so each value of it can appear in only one row.
            SqlQuery = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & "("
            SqlQuery &= " ur_num VARCHAR(10) NOT NULL, "
            SqlQuery &= " ur_chartnum VARCHAR(8) DEFAULT '', "
            SqlQuery &= " ur_yuhyung VARCHAR(2) DEFAULT '', "
            SqlQuery &= " ur_ymd VARCHAR(8) DEFAULT '', "
            SqlQuery &= " ur_saupkiho VARCHAR(2) DEFAULT '', "
            SqlQuery &= " ur_jinchal VARCHAR(2) DEFAULT '', "
            SqlQuery &= " ur_bokiho VARCHAR(8) DEFAULT '', "
            SqlQuery &= " ur_hostname VARCHAR(10) DEFAULT '', "
            SqlQuery &= " ur_hostjumin VARCHAR(48) DEFAULT '', "
            SqlQuery &= " ur_suname VARCHAR(50) DEFAULT '', "
            SqlQuery &= " ur_jumin VARCHAR(48) DEFAULT '', "
            SqlQuery &= " ur_juso VARCHAR(255) DEFAULT '', "
            SqlQuery &= " ur_skmyung VARCHAR(100) DEFAULT '', "
            SqlQuery &= " ur_skcode VARCHAR(8) DEFAULT '', "
            SqlQuery &= " ur_startymd VARCHAR(8) DEFAULT '', "
            SqlQuery &= " ur_endymd VARCHAR(8) DEFAULT '', "
            SqlQuery &= " ur_weibgu CHAR(1) DEFAULT '', "
            SqlQuery &= " ur_uremyung VARCHAR(100) DEFAULT '', "
            SqlQuery &= " ur_urejuso VARCHAR(255) DEFAULT '', "
            ' ur_neyong has no DEFAULT, so rows inserted without it hold NULL.
            SqlQuery &= " ur_neyong TEXT, "
            SqlQuery &= " ur_balymd VARCHAR(8) DEFAULT '', "
            SqlQuery &= " ur_doctor VARCHAR(10) DEFAULT '', "
            SqlQuery &= " ur_username VARCHAR(20) DEFAULT '', "
            SqlQuery &= " ur_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery &= " ur_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery &= " ur_etc3 VARCHAR(255) DEFAULT '', "
            SqlQuery &= " ur_etc4 VARCHAR(255) DEFAULT '', "
            SqlQuery &= " ur_etc5 VARCHAR(255) DEFAULT '', "
            SqlQuery &= " ur_enctype VARCHAR(1) DEFAULT 'Y', "
            SqlQuery &= " PRIMARY KEY ( ur_num ), "
            ' The secondary index is literally named name. Because ur_num is already unique
            ' through the primary key, each (ur_num, ur_chartnum) pair in this index is unique
            ' too.
            SqlQuery &= " INDEX name(ur_num,ur_chartnum)) "
            If WSREC.DBEtc = "4" Then
                SqlQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlQuery, DbName)

        End If

    End Sub

    ''' <summary>
    ''' Creates the table only when it is missing. There is no upgrade branch, so an existing table
    ''' is left as it is, whatever its columns.
    ''' </summary>
    Private Sub HmSetCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlQuery = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & "("
            SqlQuery &= " hm_hcode VARCHAR(2) NOT NULL, "
            SqlQuery &= " hm_mcode VARCHAR(2) NOT NULL, "
            SqlQuery &= " hm_gubun VARCHAR(2) NOT NULL, "
            ' The columns after the three key columns have no NOT NULL or DEFAULT, so omitted
            ' values are stored as NULL.
            SqlQuery &= " hm_shang VARCHAR(2), "
            SqlQuery &= " hm_smok VARCHAR(2), "
            SqlQuery &= " hm_dhang VARCHAR(2), "
            SqlQuery &= " hm_dmok VARCHAR(2), "
            SqlQuery &= " hm_ehang VARCHAR(2), "
            SqlQuery &= " hm_emok VARCHAR(2), "
            SqlQuery &= " hm_etc1 VARCHAR(255) , "
            SqlQuery &= " hm_etc2 VARCHAR(255) , "
            SqlQuery &= " hm_etc3 VARCHAR(255) , "
            SqlQuery &= " hm_etc4 VARCHAR(255) , "
            SqlQuery &= " hm_etc5 VARCHAR(255) , "
            ' The key is the triple (hm_hcode, hm_mcode, hm_gubun); inserting a second row with
            ' the same triple fails.
            SqlQuery &= " PRIMARY KEY(hm_hcode, hm_mcode, hm_gubun)) "
            If WSREC.DBEtc = "4" Then
                SqlQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlQuery, DbName)

        End If
    End Sub
    ''' <summary>
    ''' Create-or-upgrade with eil_gubun as the marker. Here the upgrade also rebuilds the primary
    ''' key, because the new column is part of it.
    ''' </summary>
    Private Sub EdiIlyunCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            If FieldExist(dt, "eil_gubun") = False Then
                ' Unlike the other ALTER statements in this file, this one qualifies the table
                ' name with DbName.
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Dropping the key, adding the column and adding the new key all happen in one
                ' ALTER, so the table is never left without a primary key between separate
                ' statements. The new key lists the same columns in the same order as the CREATE
                ' branch, so upgraded and new tables end up with the same key.
                SqlQuery &= " DROP PRIMARY KEY, "
                ' AFTER eil_ym places the new column second, the same position it has in the
                ' CREATE branch.
                SqlQuery &= " ADD eil_gubun VARCHAR(1) NOT NULL AFTER eil_ym, "
                SqlQuery &= " ADD PRIMARY KEY ( eil_ym, eil_gubun, eil_chasu, eil_chunggu, eil_week, eil_saup, eil_weibgu, eil_chart, eil_yuhyung, eil_ackgubun, eil_inymd, eil_dup ) "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
        Else
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery &= " eil_ym VARCHAR(8) NOT NULL, "
            SqlQuery &= " eil_gubun VARCHAR(1) NOT NULL, "
            SqlQuery &= " eil_chasu VARCHAR(1) NOT NULL, "
            SqlQuery &= " eil_chunggu VARCHAR(1) NOT NULL, "
            SqlQuery &= " eil_week VARCHAR(1) NOT NULL, "
            SqlQuery &= " eil_saup VARCHAR(2) NOT NULL, "
            SqlQuery &= " eil_weibgu VARCHAR(1) NOT NULL, "
            SqlQuery &= " eil_chart VARCHAR(8) NOT NULL, "
            SqlQuery &= " eil_yuhyung VARCHAR(2) NOT NULL, "
            SqlQuery &= " eil_ackgubun VARCHAR(1) NOT NULL, "
            SqlQuery &= " eil_inymd VARCHAR(8) NOT NULL, "
            ' eil_dup is the last key column, so rows that agree on all eleven other key columns
            ' can coexist as long as this number differs.
            SqlQuery &= " eil_dup INTEGER NOT NULL, "
            SqlQuery &= " eil_ibymd VARCHAR(8) DEFAULT '', "
            SqlQuery &= " eil_chymd VARCHAR(8) DEFAULT '', "
            SqlQuery &= " eil_teymd VARCHAR(8) DEFAULT '', "
            SqlQuery &= " eil_ilyun VARCHAR(5) DEFAULT '', "
            SqlQuery &= " eil_jupsuno VARCHAR(8) DEFAULT '', "
            SqlQuery &= " eil_chunggubun VARCHAR(1) DEFAULT '', "
            SqlQuery &= " eil_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery &= " eil_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery &= " eil_etc3 VARCHAR(255) DEFAULT '', "
            SqlQuery &= " eil_etc4 VARCHAR(255) DEFAULT '', "
            SqlQuery &= " eil_etc5 VARCHAR(255) DEFAULT '', "
            SqlQuery &= " PRIMARY KEY ( eil_ym, eil_gubun, eil_chasu, eil_chunggu, eil_week, eil_saup, eil_weibgu, eil_chart, eil_yuhyung, eil_ackgubun, eil_inymd, eil_dup )) "
            If WSREC.DBEtc = "4" Then
                SqlQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Create-only, like HmSetCreate: an existing table is left untouched.
    ''' </summary>
    Private Sub DoublePresCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
            If dt.Rows.Count = 0 Then
                SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
                SqlQuery &= " dpres_lycode VARCHAR(9) NOT NULL, "
                SqlQuery &= " dpres_hycode VARCHAR(9) NOT NULL, "
                SqlQuery &= " dpres_ymd VARCHAR(8) NOT NULL, "
                SqlQuery &= " dpres_lname VARCHAR(255) DEFAULT '', "
                SqlQuery &= " dpres_lcontent VARCHAR(50) DEFAULT '', "
                SqlQuery &= " dpres_lfixed VARCHAR(50) DEFAULT '', "
                SqlQuery &= " dpres_lunit VARCHAR(50) DEFAULT '', "
                ' dpres_ldanga and dpres_hdanga are FLOAT, a single-precision type, unlike the
                ' DOUBLE amounts in the msg4 table.
                SqlQuery &= " dpres_ldanga FLOAT DEFAULT 0, "
                SqlQuery &= " dpres_hname VARCHAR(255) DEFAULT '', "
                SqlQuery &= " dpres_hcontent VARCHAR(50) DEFAULT '', "
                SqlQuery &= " dpres_hfixed VARCHAR(50) DEFAULT '', "
                SqlQuery &= " dpres_hunit VARCHAR(50) DEFAULT '', "
                SqlQuery &= " dpres_hdanga FLOAT DEFAULT 0, "
                SqlQuery &= " dpres_site VARCHAR(255) DEFAULT '', "
                SqlQuery &= " dpres_doubles INTEGER DEFAULT 0, "
                SqlQuery &= " dpres_gubun VARCHAR(1) DEFAULT '0', "
                SqlQuery &= " dpres_bigo VARCHAR(255) DEFAULT '', "
                SqlQuery &= " dpres_jungji VARCHAR(8) DEFAULT '', "
                SqlQuery &= " dpres_inymd VARCHAR(8) DEFAULT '', "
                SqlQuery &= " dpres_etc1 VARCHAR(255) DEFAULT '', "
                SqlQuery &= " dpres_etc2 VARCHAR(255) DEFAULT '', "
                SqlQuery &= " dpres_etc3 VARCHAR(255) DEFAULT '', "
                SqlQuery &= " dpres_etc4 VARCHAR(255) DEFAULT '', "
                SqlQuery &= " dpres_etc5 VARCHAR(255) DEFAULT '', "

                ' Rows are unique per (dpres_lycode, dpres_hycode, dpres_ymd), so the same code
                ' pair can be stored once for each dpres_ymd value.
                SqlQuery &= " PRIMARY KEY ( dpres_lycode, dpres_hycode, dpres_ymd )) "
                If WSREC.DBEtc = "4" Then
                    SqlQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
                End If
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
    End Sub

    ''' <summary>
    ''' Create-only. The key (as_ymd, as_username, as_dtime) allows one row per user name for each
    ''' date and time value.
    ''' </summary>
    Private Sub AsContractCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlQuery As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery &= " as_ymd CHAR(8) NOT NULL, "
            SqlQuery &= " as_username VARCHAR(50) NOT NULL, "
            ' as_ymd and as_dtime are fixed-width CHAR, so MySQL pads shorter values with spaces
            ' when storing them and strips the padding again on retrieval.
            SqlQuery &= " as_dtime CHAR(4) NOT  NULL , "
            SqlQuery &= " as_userid VARCHAR(10) DEFAULT '', "
            SqlQuery &= " as_startymd VARCHAR(8) DEFAULT '', "
            SqlQuery &= " as_endymd VARCHAR(8) DEFAULT '', "
            SqlQuery &= " as_chamgo TEXT, "
            ' as_image is MEDIUMBLOB and, like as_chamgo, has no DEFAULT, so it holds NULL unless
            ' a value is written.
            SqlQuery &= " as_image MEDIUMBLOB,  "
            SqlQuery &= " as_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery &= " as_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery &= " as_etc3 VARCHAR(255) DEFAULT '', "
            SqlQuery &= " as_etc4 VARCHAR(255) DEFAULT '', "
            SqlQuery &= " as_etc5 VARCHAR(255) DEFAULT '', "
            SqlQuery &= " PRIMARY KEY ( as_ymd, as_username, as_dtime )) "
            If WSREC.DBEtc = "4" Then
                SqlQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub


End Class
