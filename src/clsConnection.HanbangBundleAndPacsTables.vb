' Makes sure each of a set of MySQL tables exists with a fixed column layout, one private routine
' per table, given an open connection, a database name and a table name. Each routine reads the
' table's schema with TableSchema_SetDataTable and treats an empty result as a missing table. It
' then builds a CREATE TABLE statement by string concatenation and passes it to DB_EXECUTE. Four
' routines (hySkCreate, hMcCreate, hMceCreate, YsChCreate) also upgrade an existing table: they
' test for a marker column or type and issue ALTER TABLE only when it is not found. The only
' shared state read is WSREC.DBEtc, which decides whether Aria engine options are appended. DbName
' and tbName are spliced into the SQL unquoted, so they must be valid plain identifiers.
Option Strict Off
Option Explicit On

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates or upgrades the table keyed on hy_code, hy_index and hy_skcode. A fresh table gets
    ''' all seven columns at once. An existing table that lacks hy_index receives hy_index, hy_seq
    ''' and the three hy_etc columns in one ALTER. An existing table that already has hy_index is
    ''' left untouched, whatever its other columns are.
    ''' </summary>
    Private Sub hySkCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim myDt As DataTable

        Query = ""
        ' Every decision below rests on these schema rows: zero rows is read as "table absent".
        ' The same DataTable is then given to FieldExist to probe single columns, so it shows the
        ' table as it stood before any statement in this call ran.
        myDt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If myDt.Rows.Count = 0 Then
            ' For DbName "db1" and tbName "t1" the statement starts as " CREATE TABLE IF NOT
            ' EXISTS db1.t1 ( ". IF NOT EXISTS keeps the statement from failing if the table
            ' already exists when it runs.
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " hy_code VARCHAR(9) NOT NULL, "
            Query = Query & " hy_index VARCHAR(1) NOT NULL DEFAULT '0', "
            Query = Query & " hy_skcode VARCHAR(6) NOT NULL, "
            Query = Query & " hy_seq INTEGER NOT NULL DEFAULT 0, "
            Query = Query & " hy_etc1 VARCHAR(255) NOT NULL, "
            Query = Query & " hy_etc2 VARCHAR(255) NOT NULL, "
            Query = Query & " hy_etc3 VARCHAR(255) NOT NULL, "
            ' The doubled closing parenthesis ends both the key list and the column list, so
            ' anything appended after this line must be a table option, not a column.
            Query = Query & " PRIMARY KEY ( hy_code, hy_index, hy_skcode )) "
            ' The Aria engine options are added only when WSREC.DBEtc equals the string "4"; any
            ' other value leaves the engine to the server default. The leading space keeps the
            ' option apart from the closing parenthesis.
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' COMMENT follows the optional engine clause. MySQL accepts table options separated by
            ' spaces, so the statement is valid whether or not the Aria options were appended.
            Query = Query & " COMMENT = '한방경혈코드' "
            DB_EXECUTE(myCon, Query, DbName)
        Else
            ' hy_index is the marker for the upgraded layout: its absence triggers the whole
            ' migration and its presence skips it, so once this ALTER succeeds later calls issue
            ' nothing.
            If Not FieldExist(myDt, "hy_index") Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The old primary key is dropped in the same ALTER that re-adds one including
                ' hy_index. Every existing row receives hy_index '0' from the default, so for
                ' those rows the new key is unique only if their hy_code and hy_skcode pairs
                ' already were.
                Query = Query & " DROP PRIMARY KEY, "
                ' AFTER places hy_index right after hy_code and hy_seq right after hy_skcode, so
                ' the key columns keep the same relative order as in the CREATE branch. The etc
                ' columns have no AFTER and are appended at the end.
                Query = Query & " ADD hy_index VARCHAR(1) NOT NULL DEFAULT '0' AFTER hy_code, "
                Query = Query & " ADD hy_seq INTEGER NOT NULL DEFAULT 0 AFTER hy_skcode, "
                Query = Query & " ADD hy_etc1 VARCHAR(255) NOT NULL, "
                Query = Query & " ADD hy_etc2 VARCHAR(255) NOT NULL, "
                Query = Query & " ADD hy_etc3 VARCHAR(255) NOT NULL, "
                Query = Query & " ADD PRIMARY KEY ( hy_code, hy_index, hy_skcode )"

                DB_EXECUTE(myCon, Query, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the table keyed on cc_mccode, cc_gubun and cc_dup when it is missing, and does
    ''' nothing to an existing one. cc_dup is INTEGER NOT NULL with no default, so every insert must
    ''' supply it. The same code and gubun can appear once per cc_dup value; for example ('A', '1',
    ''' 1) and ('A', '1', 2) can coexist.
    ''' </summary>
    Private Sub HMccCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim myDt As DataTable

        Query = ""
        myDt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If myDt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
            Query = Query & " cc_mccode  VARCHAR(8)   NOT NULL  , "
            Query = Query & " cc_gubun VARCHAR(1) NOT NULL , "
            Query = Query & " cc_dup INTEGER  NOT NULL  , "
            ' cc_myung has neither NOT NULL nor a default, so a row inserted without it holds NULL
            ' there.
            Query = Query & " cc_myung VARCHAR(255) , "
            Query = Query & " PRIMARY KEY ( cc_mccode, cc_gubun, cc_dup )) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates or upgrades the table keyed on mc_code alone. Both CREATE and ALTER name tbName
    ''' without DbName, so they resolve against the database the connection currently has selected.
    ''' DbName is still passed to TableSchema_SetDataTable and DB_EXECUTE. The CREATE has no IF NOT
    ''' EXISTS and relies entirely on the schema check above.
    ''' </summary>
    Private Sub hMcCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim myDt As DataTable

        Query = ""
        myDt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If myDt.Rows.Count = 0 Then
            ' For tbName "t2" this begins " CREATE TABLE t2 ( ", with no database prefix.
            Query = " CREATE TABLE " & tbName & " ( "
            Query = Query & " mc_code VARCHAR(8) NOT NULL, "
            Query = Query & " mc_jinchal VARCHAR(2) DEFAULT '', "
            Query = Query & " mc_hmcode VARCHAR(6) DEFAULT '', "
            Query = Query & " mc_jungji VARCHAR(8) DEFAULT '', "
            Query = Query & " mc_myung VARCHAR(60) DEFAULT '', "
            Query = Query & " mc_username VARCHAR(20) DEFAULT '', "
            Query = Query & " mc_chk VARCHAR(1) DEFAULT '', "
            Query = Query & " mc_bu VARCHAR(2) DEFAULT '', "
            Query = Query & " mc_etc1 VARCHAR(255) DEFAULT '', "
            Query = Query & " mc_etc2 VARCHAR(255) DEFAULT '', "
            Query = Query & " mc_etc3 VARCHAR(255) DEFAULT '', "
            ' The columns from mc_grpcheck through mc_etc6 are the ones the upgrade branch below
            ' adds. Their order here is the order that the AFTER chain rebuilds on an older table.
            Query = Query & " mc_grpcheck CHAR(1) DEFAULT '0', "
            Query = Query & " mc_lgroup VARCHAR(100) DEFAULT '', "
            Query = Query & " mc_lgroupname VARCHAR(100) DEFAULT '', "
            Query = Query & " mc_mgroup VARCHAR(100) DEFAULT '', "
            Query = Query & " mc_mgroupname VARCHAR(100) DEFAULT '', "
            Query = Query & " mc_sgroup VARCHAR(100) DEFAULT '', "
            Query = Query & " mc_sgroupname VARCHAR(100) DEFAULT '', "
            Query = Query & " mc_chejil VARCHAR(100) DEFAULT '', "
            Query = Query & " mc_bigo TEXT, "
            Query = Query & " mc_etc4 VARCHAR(255) DEFAULT '', "
            Query = Query & " mc_etc5 VARCHAR(255) DEFAULT '', "
            Query = Query & " mc_etc6 VARCHAR(255) DEFAULT '', "
            Query = Query & " PRIMARY KEY ( mc_code ))  "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Query, DbName)
        Else
            ' mc_lgroup marks the newer layout. If it is missing, one ALTER adds the group
            ' columns, mc_chejil, mc_bigo and mc_etc4 to mc_etc6. If it is present but mc_bigo is
            ' not, only the rename further down runs. A table that has both columns gets no
            ' statement.
            If Not FieldExist(myDt, "mc_lgroup") Then
                Query = " ALTER TABLE " & tbName & " "
                ' Each AFTER names the column placed by the clause before it (mc_lgroup after
                ' mc_grpcheck, and so on), so these clauses depend on their order. mc_etc3 must
                ' already exist for the first one.
                Query = Query & " ADD mc_grpcheck CHAR(1) DEFAULT '0' AFTER mc_etc3, "
                Query = Query & " ADD mc_lgroup VARCHAR(100) DEFAULT '' AFTER mc_grpcheck, "
                Query = Query & " ADD mc_lgroupname VARCHAR(100) DEFAULT '' AFTER mc_lgroup, "
                Query = Query & " ADD mc_mgroup VARCHAR(100) DEFAULT '' AFTER mc_lgroupname, "
                Query = Query & " ADD mc_mgroupname VARCHAR(100) DEFAULT '' AFTER mc_mgroup, "
                Query = Query & " ADD mc_sgroup VARCHAR(100) DEFAULT '' AFTER mc_mgroupname, "
                Query = Query & " ADD mc_sgroupname VARCHAR(100) DEFAULT '' AFTER mc_sgroup, "
                Query = Query & " ADD mc_chejil VARCHAR(100) DEFAULT '' AFTER mc_sgroupname, "
                ' A table that still has mc_chamgo has it renamed to mc_bigo and turned into TEXT
                ' inside the same ALTER, which keeps its contents. Only a table without mc_chamgo
                ' gets a new, empty mc_bigo. Either way, mc_etc4 can then be placed AFTER mc_bigo.
                If FieldExist(myDt, "mc_chamgo") Then
                    Query = Query & " CHANGE mc_chamgo mc_bigo TEXT AFTER mc_chejil, "
                Else
                    Query = Query & " ADD mc_bigo TEXT AFTER mc_chejil, "
                End If
                Query = Query & " ADD mc_etc4 VARCHAR(255) DEFAULT '' AFTER mc_bigo , "
                Query = Query & " ADD mc_etc5 VARCHAR(255) DEFAULT '' AFTER mc_etc4, "
                ' This clause has no trailing comma because it ends the ALTER; every earlier
                ' clause ends with one.
                Query = Query & " ADD mc_etc6 VARCHAR(255) DEFAULT '' AFTER mc_etc5 "
                DB_EXECUTE(myCon, Query, DbName)

                ' Renames the older mc_chamgo column to mc_bigo as TEXT and keeps its data, when
                ' the ALTER above did not. CHANGE needs mc_chamgo to be present.
            ElseIf Not FieldExist(myDt, "mc_bigo") Then
                Query = " ALTER TABLE " & tbName & " "
                Query = Query & " CHANGE mc_chamgo mc_bigo TEXT "
                DB_EXECUTE(myCon, Query, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the table keyed on the pair mcm_hcode and mcm_mcode if it is absent. An existing
    ''' table is never altered, so column changes made here reach only tables created from now on.
    ''' </summary>
    Private Sub hMcmCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim myDt As DataTable

        Query = ""
        myDt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If myDt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " mcm_hcode VARCHAR(2)  NOT NULL , "
            Query = Query & " mcm_mcode  VARCHAR(4)  NOT NULL , "
            Query = Query & " mcm_myung VARCHAR(20) DEFAULT '', "
            Query = Query & " mcm_username VARCHAR(20) DEFAULT '', "
            Query = Query & " PRIMARY KEY ( mcm_hcode ,  mcm_mcode ))  "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates or upgrades the table keyed on mce_code, mce_index, mce_yscode and mce_dup. An
    ''' existing table can receive two separate ALTERs: one adds mce_chamgo and mce_etc4 to
    ''' mce_etc6, and the other retypes mce_haesu. Each is decided on its own, so either, both or
    ''' neither may run.
    ''' </summary>
    Private Sub hMceCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim myDt As DataTable

        Query = ""
        myDt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If myDt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " mce_code  VARCHAR(8)  NOT NULL, "
            Query = Query & " mce_index VARCHAR(1) NOT NULL, "
            Query = Query & " mce_yscode VARCHAR(8) NOT NULL, "
            Query = Query & " mce_dup INTEGER NOT NULL, "
            Query = Query & " mce_basis VARCHAR(1) DEFAULT '', "
            Query = Query & " mce_secode VARCHAR(8) DEFAULT '', "
            Query = Query & " mce_yewe VARCHAR(2) DEFAULT '', "
            Query = Query & " mce_gupyeo VARCHAR(1) DEFAULT '', "
            ' mce_ilto, mce_chongto and mce_haesu are character columns whose default is the text
            ' '0', not a number. mce_chongto and mce_haesu hold at most three characters, so a
            ' value such as '1000' exceeds their width.
            Query = Query & " mce_ilto VARCHAR(8) DEFAULT '0',  "
            Query = Query & " mce_chongto VARCHAR(3) DEFAULT '0', "
            Query = Query & " mce_haesu VARCHAR(3) DEFAULT '0', "
            Query = Query & " mce_yongbup VARCHAR(100) DEFAULT '', "
            Query = Query & " mce_chim VARCHAR(1) DEFAULT '', "
            Query = Query & " mce_hyul1 VARCHAR(9) DEFAULT '', "
            Query = Query & " mce_hyul2 VARCHAR(9) DEFAULT '', "
            Query = Query & " mce_hyul3 VARCHAR(9) DEFAULT '', "
            Query = Query & " mce_username VARCHAR(20) DEFAULT '', "
            Query = Query & " mce_etc1 VARCHAR(255) DEFAULT '', "
            Query = Query & " mce_etc2 VARCHAR(255) DEFAULT '', "
            Query = Query & " mce_etc3 VARCHAR(255) DEFAULT '', "
            Query = Query & " mce_chamgo TEXT, "
            Query = Query & " mce_etc4 VARCHAR(255) DEFAULT '', "
            Query = Query & " mce_etc5 VARCHAR(255) DEFAULT '', "
            Query = Query & " mce_etc6 VARCHAR(255) DEFAULT '', "
            Query = Query & " PRIMARY KEY ( mce_code, mce_index, mce_yscode, mce_dup ))  "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Query, DbName)
        Else
            ' mce_chamgo is the marker for the four newer columns. They are added without AFTER,
            ' so they land at the end of the table, which is also where the CREATE branch puts
            ' them.
            If Not FieldExist(myDt, "mce_chamgo") Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " ADD mce_chamgo TEXT, "
                Query = Query & " ADD mce_etc4 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD mce_etc5 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD mce_etc6 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, Query, DbName)
            End If

            ' This check reuses the myDt read before the ALTER above, which is sound because that
            ' ALTER does not touch mce_haesu. MODIFY replaces the whole column definition, so it
            ' sets VARCHAR(3) and also restates DEFAULT '0'.
            If Not FieldTypeExist(myDt, "mce_haesu", "VARCHAR(3)") Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " MODIFY mce_haesu  VARCHAR(3) DEFAULT '0' "
                DB_EXECUTE(myCon, Query, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the table keyed on mch_code and mch_yscode when it is missing; existing tables are
    ''' left as they are. Each mch_code can hold one row per mch_yscode, and mch_hcode and
    ''' mch_hmyung default to empty strings.
    ''' </summary>
    Private Sub HMchCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim myDt As DataTable

        Query = ""
        myDt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If myDt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " mch_code  VARCHAR(8)  NOT NULL, "
            Query = Query & " mch_yscode VARCHAR(8) NOT NULL, "
            Query = Query & " mch_hcode VARCHAR(9) DEFAULT '', "
            Query = Query & " mch_hmyung VARCHAR(60) DEFAULT '', "
            Query = Query & " PRIMARY KEY ( mch_code, mch_yscode ))  "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table keyed on nt_ymd and nt_time when it is missing, and never alters it.
    ''' Because the key is a date string plus a time string, two rows with the same eight-character
    ''' date and time values collide on insert.
    ''' </summary>
    Private Sub NoticeCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim myDt As DataTable

        Query = ""
        myDt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If myDt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " nt_ymd VARCHAR(8) NOT NULL, "
            Query = Query & " nt_time VARCHAR(8) NOT NULL, "
            Query = Query & " nt_title VARCHAR(255) DEFAULT '', "
            Query = Query & " nt_neyong TEXT, "
            Query = Query & " nt_gubun VARCHAR(1) DEFAULT '', "
            Query = Query & " nt_exe VARCHAR(60) DEFAULT '', "
            Query = Query & " nt_notice TEXT, "
            Query = Query & " nt_idnex VARCHAR(1) DEFAULT '0', "
            Query = Query & " nt_filename VARCHAR(255) DEFAULT '', "
            Query = Query & " nt_fileetc VARCHAR(255) DEFAULT '', "
            ' Like the TEXT columns nt_neyong and nt_notice, nt_etc1 to nt_etc3 have neither NOT
            ' NULL nor a default, so they hold NULL when an insert omits them. The other optional
            ' columns default to strings.
            Query = Query & " nt_etc1 VARCHAR(60), "
            Query = Query & " nt_etc2 VARCHAR(60), "
            Query = Query & " nt_etc3 VARCHAR(60), "
            Query = Query & " PRIMARY KEY ( nt_ymd , nt_time )) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates or upgrades a table whose primary key spans the eight columns from ysch_cymd through
    ''' ysch_yscode, so a row is unique only in the combination of all eight. An existing table that
    ''' lacks ysch_bogu receives the nine columns from ysch_sungbun to ysch_nbogu in one ALTER.
    ''' </summary>
    Private Sub YsChCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim myDt As DataTable

        Query = ""
        myDt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If myDt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' This method joins strings with + instead of &. Every operand here is a String, so +
            ' concatenates the same way; under Option Strict Off a non-string operand would
            ' instead trigger numeric conversion.
            Query = Query + " ysch_cymd VARCHAR(8) NOT NULL, "
            Query = Query + " ysch_startym VARCHAR(8) NOT NULL, "
            Query = Query + " ysch_endym VARCHAR(8) NOT NULL, "
            Query = Query + " ysch_datagubun VARCHAR(1) NOT NULL, "
            Query = Query + " ysch_gubun VARCHAR(1) NOT NULL, "
            Query = Query + " ysch_cnt VARCHAR(3) NOT NULL, "
            Query = Query + " ysch_jogun VARCHAR(1) NOT NULL, "
            Query = Query + " ysch_yscode VARCHAR(8) NOT NULL, "
            Query = Query + " ysch_ycode VARCHAR(9) DEFAULT '', "
            Query = Query + " ysch_kormyung VARCHAR(60) DEFAULT '', "
            Query = Query + " ysch_hmcode VARCHAR(4) DEFAULT '', "
            Query = Query + " ysch_yakgu VARCHAR(1) DEFAULT '', "
            Query = Query + " ysch_ymd VARCHAR(8) DEFAULT '', "
            ' ysch_bodanga through ysch_tejang store their values as text up to 20 characters. The
            ' later columns ysch_nbodanga to ysch_ntejang are DOUBLE with default 0. These are
            ' separate columns, and nothing here copies values between them.
            Query = Query + " ysch_bodanga VARCHAR(20 ) DEFAULT '', "
            Query = Query + " ysch_jbdanga VARCHAR(20) DEFAULT '', "
            Query = Query + " ysch_ildanga VARCHAR(20) DEFAULT '', "
            Query = Query + " ysch_tejang VARCHAR(20) DEFAULT '', "
            Query = Query + " ysch_yewe VARCHAR(2) DEFAULT '', "
            Query = Query + " ysch_bogasan VARCHAR(1) DEFAULT '', "
            Query = Query + " ysch_jbgasan VARCHAR(1) DEFAULT '', "
            Query = Query + " ysch_sjgasan VARCHAR(1) DEFAULT '', "
            Query = Query + " ysch_bunryu VARCHAR(10) DEFAULT '', "
            Query = Query + " ysch_dur VARCHAR(1) DEFAULT '', "
            Query = Query + " ysch_nai VARCHAR(10) DEFAULT '', "
            Query = Query + " ysch_naidanwi VARCHAR(3) DEFAULT '', "
            Query = Query + " ysch_etc1 VARCHAR(60) DEFAULT '', "
            Query = Query + " ysch_etc2 VARCHAR(60) DEFAULT '', "
            Query = Query + " ysch_etc3 VARCHAR(60) DEFAULT '', "
            Query = Query + " ysch_etc4 VARCHAR(60) DEFAULT '', "
            Query = Query + " ysch_etc5 VARCHAR(60) DEFAULT '', "
            Query = Query + " ysch_sungbun VARCHAR(9) DEFAULT '', "
            Query = Query + " ysch_bogu VARCHAR(1) DEFAULT '', "
            Query = Query + " ysch_nymd VARCHAR(8) DEFAULT '', "
            Query = Query + " ysch_nbodanga DOUBLE DEFAULT 0, "
            Query = Query + " ysch_njbdanga DOUBLE DEFAULT 0, "
            Query = Query + " ysch_nildanga DOUBLE DEFAULT 0, "
            Query = Query + " ysch_ntejang DOUBLE DEFAULT 0, "
            Query = Query + " ysch_nyewe VARCHAR(2) DEFAULT '', "
            Query = Query + " ysch_nbogu VARCHAR(1) DEFAULT '', "
            Query = Query + " PRIMARY KEY ( ysch_cymd, ysch_startym, ysch_endym, ysch_datagubun, ysch_gubun, ysch_cnt, ysch_jogun, ysch_yscode )) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, Query, DbName)
        Else
            ' ysch_bogu marks the upgraded layout. The nine added columns carry no AFTER and are
            ' appended in the order listed, which matches their place at the end of the CREATE
            ' column list.
            If Not FieldExist(myDt, "ysch_bogu") Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " ADD ysch_sungbun VARCHAR(9) DEFAULT '', "
                Query = Query & " ADD ysch_bogu VARCHAR(1) DEFAULT '', "
                Query = Query & " ADD ysch_nymd VARCHAR(8) DEFAULT '', "
                Query = Query & " ADD ysch_nbodanga DOUBLE DEFAULT 0, "
                Query = Query & " ADD ysch_njbdanga DOUBLE DEFAULT 0, "
                Query = Query & " ADD ysch_nildanga DOUBLE DEFAULT 0, "
                Query = Query & " ADD ysch_ntejang DOUBLE DEFAULT 0, "
                Query = Query & " ADD ysch_nyewe VARCHAR(2) DEFAULT '', "
                Query = Query & " ADD ysch_nbogu VARCHAR(1) DEFAULT '' "
                DB_EXECUTE(myCon, Query, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the table keyed on the self-numbering ak_auto when it is missing; no existing table
    ''' is altered. Inserts can omit ak_auto and let the server assign the next value. Two secondary
    ''' indexes support lookups by the ak_jrauto and ak_jyauto pair and by the seven-column group.
    ''' </summary>
    Private Sub AKCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim myDt As DataTable

        Query = ""
        myDt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If myDt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS  " & DbName & "." & tbName & " ( "
            Query = Query & " ak_auto BIGINT NOT NULL AUTO_INCREMENT, "
            Query = Query & " ak_jrauto BIGINT DEFAULT 0, "
            Query = Query & " ak_jyauto BIGINT DEFAULT 0, "
            Query = Query & " ak_AccessNumber VARCHAR(16) DEFAULT '', "
            Query = Query & " ak_saup VARCHAR(2) DEFAULT '', "
            Query = Query & " ak_weibgu VARCHAR(1) DEFAULT '', "
            Query = Query & " ak_chart VARCHAR(8) DEFAULT '', "
            Query = Query & " ak_yuhyung VARCHAR(2) DEFAULT '', "
            Query = Query & " ak_jinchal VARCHAR(2) DEFAULT '', "
            Query = Query & " ak_ymd VARCHAR(8) DEFAULT '', "
            Query = Query & " ak_dup VARCHAR(3) DEFAULT '', "
            Query = Query & " ak_linknumber VARCHAR(10) DEFAULT '', "
            Query = Query & " ak_etc1 VARCHAR(255) DEFAULT '', "
            Query = Query & " ak_etc2 VARCHAR(255) DEFAULT '', "
            Query = Query & " ak_etc3 VARCHAR(255) DEFAULT '', "
            Query = Query & " ak_etc4 VARCHAR(255) DEFAULT '', "
            Query = Query & " ak_etc5 VARCHAR(255) DEFAULT '', "
            ' AUTO_INCREMENT requires ak_auto to be indexed, which this PRIMARY KEY satisfies.
            Query = Query & " PRIMARY KEY ( ak_auto ), "
            Query = Query & " INDEX emrakindex ( ak_jrauto, ak_jyauto ), "
            ' emrakindex1 serves filters that start at ak_saup and follow the listed column order.
            ' A lookup by ak_chart alone cannot use it, because an index is searched only by its
            ' leftmost columns.
            Query = Query & " INDEX emrakindex1 ( ak_saup, ak_weibgu, ak_chart, ak_yuhyung, ak_jinchal, ak_ymd, ak_dup )) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table when it is missing, keyed on HISORDERID and EVENTTYPE, so each order id
    ''' can appear once per event type and a second row with the same pair fails to insert. Apart
    ''' from the key and QUEUEID, FLAG and PATID, every column accepts NULL.
    ''' </summary>
    Private Sub OrderQueueCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim myDt As DataTable

        Query = ""
        myDt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If myDt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " QUEUEID VARCHAR(18) NOT NULL, "
            Query = Query & " FLAG VARCHAR(1) NOT NULL, "
            Query = Query & " WORKTIME VARCHAR(8), "
            Query = Query & " PATID VARCHAR(20) NOT NULL, "
            Query = Query & " PATID2 VARCHAR(20), "
            Query = Query & " PATID3 VARCHAR(20), "
            Query = Query & " EVENTTYPE VARCHAR(2) NOT NULL, "
            Query = Query & " HISORDERID VARCHAR(128) NOT NULL, "
            Query = Query & " ACCESSIONNO VARCHAR(10), "
            Query = Query & " EMERGENCY VARCHAR(1), "
            Query = Query & " EXAMDATE VARCHAR(8), "
            Query = Query & " EXAMTIME VARCHAR(8), "
            Query = Query & " EXAMROOM VARCHAR(20), "
            Query = Query & " EXAMROOMID VARCHAR(10), "
            Query = Query & " EXAMCODE VARCHAR(15), "
            Query = Query & " EXAMNAME VARCHAR(128), "
            Query = Query & " ORDERDOC VARCHAR(20), "
            Query = Query & " DISEASE TEXT, "
            Query = Query & " REQUESTMEMO TEXT, "
            Query = Query & " OPDEPT VARCHAR(30), "
            Query = Query & " OPDEPTID VARCHAR(10), "
            Query = Query & " OPDOC VARCHAR(20), "
            Query = Query & " OPTECH VARCHAR(20), "
            Query = Query & " ORDERFROM VARCHAR(10), "
            Query = Query & " ORDERFROMID VARCHAR(30), "
            Query = Query & " RECPTDATE VARCHAR(8), "
            Query = Query & " RECPTTIME VARCHAR(6), "
            Query = Query & " SPECIALREADING VARCHAR(20), "
            Query = Query & " PATNAME VARCHAR(50), "
            Query = Query & " PATNAME2 VARCHAR(50), "
            Query = Query & " PATPERSONALID VARCHAR(14), "
            Query = Query & " PATBIRTHDAY VARCHAR(8), "
            Query = Query & " PATZIP VARCHAR(20), "
            Query = Query & " PATADDRESS1 VARCHAR(100), "
            Query = Query & " PATADDRESS2 VARCHAR(100), "
            Query = Query & " PATTELNO1 VARCHAR(20), "
            Query = Query & " PATTELNO2 VARCHAR(20), "
            Query = Query & " PATATTENDDOC VARCHAR(12), "
            Query = Query & " PATREFERDOC VARCHAR(20), "
            Query = Query & " PATSEX VARCHAR(1), "
            Query = Query & " PATDEPT VARCHAR(30), "
            Query = Query & " PATDEPTID VARCHAR(10), "
            Query = Query & " PATTYPE VARCHAR(1), "
            Query = Query & " PATWARD VARCHAR(30), "
            Query = Query & " PATWARDID VARCHAR(10), "
            Query = Query & " PATROOMNO VARCHAR(30), "
            Query = Query & " PATROOMNOID VARCHAR(10), "
            Query = Query & " PRIMARY KEY ( HISORDERID, EVENTTYPE )) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table when it is missing, keyed on QUEUEID, FLAG, WORKTIME, READSTATUS and
    ''' HISORDERID. The same HISORDERID can hold several rows as long as one of the other four key
    ''' values differs, for example one row per READSTATUS. All five key columns and PATID are NOT
    ''' NULL.
    ''' </summary>
    Private Sub REPORTQueueCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim myDt As DataTable

        Query = ""
        myDt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If myDt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " QUEUEID VARCHAR(18) NOT NULL, "
            Query = Query & " FLAG VARCHAR(1) NOT NULL, "
            Query = Query & " WORKTIME VARCHAR(8) NOT NULL, "
            Query = Query & " READSTATUS VARCHAR(1) NOT NULL, "
            Query = Query & " HISORDERID VARCHAR(128) NOT NULL, "
            Query = Query & " PATID VARCHAR(20) NOT NULL, "
            Query = Query & " CONCLUSION TEXT, "
            Query = Query & " READTEXT TEXT, "
            Query = Query & " RECOMMAND TEXT, "
            Query = Query & " ADDENDUM TEXT, "
            Query = Query & " CONFDATE VARCHAR(8), "
            Query = Query & " CONFTIME  VARCHAR(6), "
            Query = Query & " CONFDR1 VARCHAR(12), "
            Query = Query & " CONFDR2 VARCHAR(12), "
            Query = Query & " CONFDR3 VARCHAR(12), "
            Query = Query & " CONFDR4 VARCHAR(12), "
            Query = Query & " READDR1 VARCHAR(12), "
            Query = Query & " READDR2 VARCHAR(12), "
            Query = Query & " READDR3 VARCHAR(12), "
            Query = Query & " READDR4 VARCHAR(12), "
            Query = Query & " TYPISTID VARCHAR(12), "
            Query = Query & " EXTEND1 VARCHAR(30), "
            Query = Query & " EXTEND2 VARCHAR(30), "
            Query = Query & " EXTEND3 VARCHAR(30), "
            Query = Query & " PRIMARY KEY ( QUEUEID, FLAG, WORKTIME, READSTATUS, HISORDERID )) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table when it is missing, keyed on OrderClass, PatientID and AccessNumber; an
    ''' existing table is not altered. The same AccessNumber may repeat for a patient under a
    ''' different OrderClass.
    ''' </summary>
    Private Sub ResOrderTabCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim myDt As DataTable

        Query = ""
        myDt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If myDt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " OrderClass VARCHAR(3) NOT NULL, "
            Query = Query & " PatientID VARCHAR(64) NOT NULL, "
            Query = Query & " AccessNumber VARCHAR(16) NOT NULL, "
            Query = Query & " KPatientName VARCHAR(64), "
            Query = Query & " EPatientName VARCHAR(64), "
            Query = Query & " DateOfBirth VARCHAR(8),  "
            Query = Query & " PatientSex VARCHAR(3), "
            Query = Query & " PatientClass VARCHAR(1), "
            Query = Query & " Modality VARCHAR(16), "
            Query = Query & " ModalityCode VARCHAR(16), "
            Query = Query & " ExamCode VARCHAR(16), "
            Query = Query & " ExamDescription VARCHAR(200), "
            Query = Query & " StationAE VARCHAR(16), "
            Query = Query & " ReqPhysicianID VARCHAR(16) , "
            Query = Query & " ReqPhysicianName VARCHAR(16), "
            Query = Query & " PhysicianID VARCHAR(16), "
            Query = Query & " PhysicianName VARCHAR(16), "
            Query = Query & " OrderDept VARCHAR(16), "
            Query = Query & " OrderWard VARCHAR(16), "
            Query = Query & " InsertDate VARCHAR(14), "
            Query = Query & " Orderdate VARCHAR(14), "
            Query = Query & " StudyDate VARCHAR(14), "
            Query = Query & " AdmitDate VARCHAR(14), "
            Query = Query & " DisCHARgeDate VARCHAR(14), "
            Query = Query & " SicknessName VARCHAR(200), "
            Query = Query & " SicknessCode VARCHAR(16), "
            Query = Query & " ClinicalComment VARCHAR(200), "
            Query = Query & " ExamReason VARCHAR(200), "
            Query = Query & " ProcDesc VARCHAR(64), "
            Query = Query & " ReadCompTime VARCHAR(14) , "
            Query = Query & " ResStatus VARCHAR(1), "
            Query = Query & " ResStatusPolling VARCHAR(1), "
            Query = Query & " PRIMARY KEY( OrderClass , PatientID ,  AccessNumber ))   "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table when it is missing, keyed on PatientID and AccessNumber only, so each
    ''' patient holds at most one row per AccessNumber; unlike the table from ResOrderTabCreate, it
    ''' has no OrderClass column. Opinion and Result are TEXT and not limited to a VARCHAR width,
    ''' and every column outside the key may be NULL.
    ''' </summary>
    Private Sub ResResultTabCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim myDt As DataTable

        Query = ""
        myDt = TableSchema_SetDataTable(myCon, DbName, tbName)
        If myDt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " PatientID VARCHAR(64) NOT NULL, "
            Query = Query & " AccessNumber VARCHAR(16) NOT NULL, "
            Query = Query & " KPatientName VARCHAR(64), "
            Query = Query & " EPatientName VARCHAR(64), "
            Query = Query & " DateOfBirth VARCHAR(8),  "
            Query = Query & " PatientSex VARCHAR(3), "
            Query = Query & " PatientClass VARCHAR(1), "
            Query = Query & " Modality VARCHAR(16), "
            Query = Query & " ModalityCode VARCHAR(16), "
            Query = Query & " ExamCode VARCHAR(16), "
            Query = Query & " ExamDescription VARCHAR(200), "
            Query = Query & " ReqPhysicianID VARCHAR(16), "
            Query = Query & " ReqPhysicianName VARCHAR(16), "
            Query = Query & " PhysicianID VARCHAR(16), "
            Query = Query & " PhysicianName VARCHAR(16), "
            Query = Query & " OrderDept VARCHAR(16), "
            Query = Query & " OrderWard VARCHAR(16), "
            Query = Query & " InsertDate VARCHAR(14), "
            Query = Query & " Orderdate VARCHAR(14), "
            Query = Query & " StudyDate VARCHAR(14), "
            Query = Query & " AdmitDate VARCHAR(14), "
            Query = Query & " DisCHARgeDate VARCHAR(14), "
            Query = Query & " ResultStatus VARCHAR(8), "
            Query = Query & " ReadingDate VARCHAR(14),  "
            Query = Query & " ReadingDoctor1 VARCHAR(16), "
            Query = Query & " ReadingDoctor2 VARCHAR(16), "
            Query = Query & " ConfirmDate VARCHAR(14), "
            Query = Query & " SectionCode VARCHAR(8), "
            Query = Query & " ReadingCode VARCHAR(8), "
            Query = Query & " Opinion TEXT, "
            Query = Query & " Result TEXT, "
            Query = Query & " ResInsID VARCHAR(16), "
            Query = Query & " ResInsName VARCHAR(16), "
            Query = Query & " ResWorkID VARCHAR(16), "
            Query = Query & " ResWorkName VARCHAR(16), "
            Query = Query & " ResManagerCode VARCHAR(14), "
            Query = Query & " ReadCompTime VARCHAR(14),  "
            Query = Query & " ResStatus VARCHAR(1), "
            Query = Query & " ResStatusPolling VARCHAR(1), "
            Query = Query & " PRIMARY KEY( PatientID, AccessNumber )) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

End Class
