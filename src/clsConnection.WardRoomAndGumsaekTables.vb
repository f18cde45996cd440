' Creates or upgrades a set of MySQL tables on demand. Each create method reads the table's column
' schema through TableSchema_SetDataTable and issues CREATE TABLE when no columns come back;
' otherwise it runs ALTER statements only for the columns or types that FieldExist or
' FieldTypeExist report as absent. When WSREC.DBEtc is "4", every new table gets an Aria engine
' clause. bsBaseCreate is the only method that also writes data: right after creating bsbase it
' calls bsConv, which builds station and ward rows from the distinct ward codes in bs and names
' them through StationNameSeek.
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports System.Data
Imports MySql.Data
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection
    ''' <summary>
    ''' An empty schema result is taken to mean the table does not exist, so the full CREATE runs.
    ''' Otherwise, the only upgrade checked is the later-added nsd_value column.
    ''' </summary>
    Private Sub NsDrgCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""
        Dim SubTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If SubTable.Rows.Count = 0 Then
            sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sQuery &= " nsd_auto BIGINT NOT NULL AUTO_INCREMENT, "
            sQuery &= " nsd_nsauto BIGINT NOT NULL, "
            sQuery &= " nsd_ymd VARCHAR(8) NOT NULL, "
            sQuery &= " nsd_chart VARCHAR(8) NOT NULL, "
            sQuery &= " nsd_suname VARCHAR(20) DEFAULT '', "
            sQuery &= " nsd_sex VARCHAR(1) DEFAULT '', "
            sQuery &= " nsd_nai VARCHAR(3) DEFAULT '', "
            sQuery &= " nsd_bscode VARCHAR(9) DEFAULT '', "
            sQuery &= " nsd_code VARCHAR(20) NOT NULL, "
            sQuery &= " nsd_neyong VARCHAR(100) DEFAULT '', "
            sQuery &= " nsd_chk CHAR(1) DEFAULT '', "
            sQuery &= " nsd_value VARCHAR(255) DEFAULT '', "
            sQuery &= " nsd_bigo VARCHAR(100)DEFAULT '', "
            sQuery &= " nsd_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            sQuery &= " nsd_indate VARCHAR(20) DEFAULT '', "
            sQuery &= " nsd_update VARCHAR(20) DEFAULT '', "
            sQuery &= " nsd_dcdate VARCHAR(20) DEFAULT '', "
            sQuery &= " nsd_inuser VARCHAR(20) DEFAULT '', "
            sQuery &= " nsd_upuser VARCHAR(20) DEFAULT '', "
            sQuery &= " nsd_dcuser VARCHAR(20) DEFAULT '', "
            sQuery &= " nsd_insign MEDIUMBLOB, "
            sQuery &= " nsd_upsign MEDIUMBLOB, "
            sQuery &= " nsd_dcsign MEDIUMBLOB, "
            sQuery &= " nsd_incert TEXT, "
            sQuery &= " nsd_upcert TEXT, "
            sQuery &= " nsd_dccert TEXT, "
            sQuery &= " nsd_comname  VARCHAR(255), "
            sQuery &= " nsd_etc1 VARCHAR(255) DEFAULT '', "
            sQuery &= " nsd_etc2 VARCHAR(255) DEFAULT '', "
            sQuery &= " nsd_etc3 VARCHAR(255) DEFAULT '', "
            sQuery &= " nsd_etc4 VARCHAR(255) DEFAULT '', "
            sQuery &= " nsd_etc5 VARCHAR(255) DEFAULT '', "
            ' The AUTO_INCREMENT column leads the composite primary key, which meets MySQL's rule
            ' that an auto-increment column must be indexed. The other four columns make the key
            ' wider without adding uniqueness, because nsd_auto alone is already unique.
            sQuery &= " PRIMARY KEY ( nsd_auto, nsd_nsauto, nsd_chart, nsd_ymd, nsd_code ), "
            ' Queries that filter on nsd_nsauto and chart without knowing nsd_auto cannot use the
            ' primary key's leading column, so this secondary index covers them. It also covers
            ' the nsd_chk and nsd_dc filters.
            sQuery &= " INDEX nsdindex ( nsd_nsauto, nsd_chart, nsd_ymd, nsd_code, nsd_chk, nsd_dc )) "
            ' The engine options are appended after the column list's closing parenthesis, so they
            ' act as table options. Other DBEtc values leave the server's default engine in place.
            If WSREC.DBEtc = "4" Then
                sQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sQuery, DbName)
        Else
            ' Only nsd_value is repaired on an existing table. It is placed after nsd_chk so that
            ' the column order matches a freshly created table.
            If FieldExist(SubTable, "nsd_value") = False Then
                    sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                    sQuery &= " ADD nsd_value VARCHAR(255) DEFAULT '' AFTER nsd_chk "
                    DB_EXECUTE(myCon, sQuery, DbName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' This is the only public create method here. Callers outside the class can create or upgrade
    ''' the bs table directly, without going through bsBaseCreate.
    ''' </summary>
    Public Sub bsCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""
        Dim SubTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If SubTable.Rows.Count = 0 Then
            sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sQuery &= " bs_dong VARCHAR(3) NOT NULL, "
            sQuery &= " bs_sil VARCHAR(4) NOT NULL, "
            sQuery &= " bs_symd VARCHAR(8) NOT NULL, "
            ' Rows inserted without an end date get the far-future value '99991231' instead of an
            ' empty string.
            sQuery &= " bs_eymd VARCHAR(8) NOT NULL DEFAULT '99991231', "
            sQuery &= " bs_bed VARCHAR(3) NOT NULL, "
            sQuery &= " bs_sex VARCHAR(1) NOT NULL, "
            sQuery &= " bs_chamgo VARCHAR(255) NOT NULL, "
            sQuery &= " bs_username VARCHAR(20) NOT NULL, "
            sQuery &= " bs_gubun VARCHAR(1) NOT NULL, "
            sQuery &= " bs_yewe VARCHAR(1) NOT NULL, "
            sQuery &= " bs_yscode VARCHAR(8) NOT NULL, "
            sQuery &= " bs_etc1 VARCHAR(10) NOT NULL, "
            sQuery &= " bs_etc2 VARCHAR(10) NOT NULL, "
            sQuery &= " bs_etc3 VARCHAR(10) NOT NULL, "
            ' Because bs_symd is part of the key, one dong and sil pair can hold several rows that
            ' differ only by start date.
            sQuery &= " PRIMARY KEY ( bs_dong, bs_sil, bs_symd )) "
            If WSREC.DBEtc = "4" Then
                sQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sQuery, DbName)
        Else
            ' A missing bs_symd marks a table from before the date-ranged layout. The key is
            ' dropped and re-added in the same statement because the new key includes a column
            ' that this statement creates. Both ADDs use AFTER bs_sil, and the later one lands
            ' directly after bs_sil, so the final order is bs_sil, bs_symd, bs_eymd. Existing rows
            ' all receive the start date '19950101'.
            If FieldExist(SubTable, "bs_symd") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery &= " DROP PRIMARY KEY, "
                sQuery &= " ADD bs_eymd VARCHAR(8) NOT NULL DEFAULT '99991231' AFTER bs_sil, "
                sQuery &= " ADD bs_symd VARCHAR(8) NOT NULL DEFAULT '19950101' AFTER bs_sil, "
                sQuery &= " MODIFY bs_bed VARCHAR(3) NOT NULL, "
                sQuery &= " MODIFY bs_chamgo VARCHAR(255) NOT NULL, "
                sQuery &= " MODIFY bs_username VARCHAR(20) NOT NULL, "
                sQuery &= " ADD PRIMARY KEY ( bs_dong, bs_sil, bs_symd ) "
                DB_EXECUTE(myCon, sQuery, DbName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs only from bsBaseCreate, immediately after bsbase is first created, so this data
    ''' conversion happens once per database.
    ''' </summary>
    Private Sub bsConv(ByVal myCon As MySqlConnection, ByVal DbName As String)
        Dim Mdt As DataTable
        Dim sQuery As String = ""

        ' For members with user_bu '11', a two-character user_jinchal keeps its second character
        ' and gets '0' in front; for example, '35' becomes '05'. The LENGTH check leaves values of
        ' any other length untouched.
        sQuery = " UPDATE member SET "
        sQuery &= " user_jinchal = CONCAT('0', MID(user_jinchal, 2, 1)) "
        sQuery &= " WHERE user_bu = '11' "
        sQuery &= " AND LENGTH(user_jinchal) = 2 "
        DB_EXECUTE(myCon, sQuery, DbName)
        '병동에 병동명과 역 추가
        sQuery = "SELECT DISTINCT bs_dong FROM bs "
        ' The ascending sort puts wards that share a first character next to each other. The
        ' grouping by sPrevCord below depends on that order.
        sQuery &= " ORDER BY bs_dong ASC "
        Mdt = DB_SELECT(myCon, sQuery, DbName)
        If Mdt.Rows.Count > 0 Then
            Dim sDong As String
            Dim sCord As String
            Dim sPrevCord As String = ""
            Dim iSeq As Integer
            Dim sCordName As String
            For Each dr As DataRow In Mdt.Rows
                sDong = Trim(dr("bs_dong") & "")
                ' The station code is the ward's first character, converted to a number and padded
                ' to two digits. For example, ward '301' gives '3', then 3, then '03'. An empty
                ' code or a non-digit first character makes Val return 0, so the result is '00'.
                sCord = Format(Val(Microsoft.VisualBasic.Left(sDong, 1)), "00")
                ' The name lookup runs once for every ward, so wards in the same station repeat
                ' the same query.
                sCordName = StationNameSeek(myCon, sCord)
                'station base
                sQuery = " REPLACE INTO bsbase "
                sQuery &= " ( bsb_index, bsb_station, bsb_dup, bsb_ward, bsb_stationname, bsb_wardname, bsb_etc1, bsb_etc2, bsb_etc3 ) "
                sQuery &= " VALUES ( "
                ' The index '0' row is keyed by the ward code itself with dup 0. REPLACE
                ' overwrites any row that has the same key, so a rerun does not add duplicates.
                sQuery &= " '0', '" & MySqlHelper.EscapeString(sDong) & "', 0, '', '" & MySqlHelper.EscapeString(sCordName) & "', '', '', '', '' ) "
                DB_EXECUTE(myCon, sQuery, DbName)
                ' The station row with index '1' is written once, when the first ward of a new
                ' station appears. The per-station ward counter restarts at that point.
                If Trim(sPrevCord) <> Trim(sCord) Then
                    'cord base
                    sQuery = " REPLACE INTO bsbase "
                    sQuery &= " ( bsb_index, bsb_station, bsb_dup, bsb_ward, bsb_stationname, bsb_wardname, bsb_etc1, bsb_etc2, bsb_etc3 ) "
                    sQuery &= " VALUES ( "
                    sQuery &= " '1', '" & MySqlHelper.EscapeString(sCord) & "', 0, '', '" & MySqlHelper.EscapeString(sCordName) & "', '', '', '', '' ) "
                    DB_EXECUTE(myCon, sQuery, DbName)
                    iSeq = 0
                    sPrevCord = Trim(sCord)
                End If
                ' The counter numbers wards from 1 within each station. For example, wards 301,
                ' 302 and 401 become rows ('03',1), ('03',2) and ('04',1) with index '2'.
                iSeq += 1
                'Dong
                sQuery = " REPLACE INTO bsbase "
                sQuery &= " ( bsb_index, bsb_station, bsb_dup, bsb_ward, bsb_stationname, bsb_wardname, bsb_etc1, bsb_etc2, bsb_etc3 ) "
                sQuery &= " VALUES ( "
                sQuery &= " '2', '" & MySqlHelper.EscapeString(sCord) & "', " & iSeq & ", '" & MySqlHelper.EscapeString(sDong) & "', '" & MySqlHelper.EscapeString(sCordName) & "', '" & MySqlHelper.EscapeString(sCordName) & "', '', '', '' ) "
                DB_EXECUTE(myCon, sQuery, DbName)
            Next
        End If

        sQuery = "SELECT * FROM computer "
        ' Only computers whose remark begins with '11' are selected. This SELECT passes an empty
        ' database name, unlike the bs query above.
        sQuery &= " WHERE LEFT(computer_bigo, 2) = '11' "
        sQuery &= " ORDER BY computer_name ASC "
        Mdt = DB_SELECT(myCon, sQuery, "")
        If Mdt.Rows.Count > 0 Then
            Dim sKind As String
            Dim sWard As String
            For Each dr As DataRow In Mdt.Rows
                sKind = Trim(dr!computer_name & "")
                sWard = Trim(dr!computer_bigo & "")
                sQuery = " UPDATE computer SET "
                sQuery &= " computer_bigo = '" & MySqlHelper.EscapeString(sWard) & "' "
                sQuery &= " WHERE computer_name = '" & MySqlHelper.EscapeString(sKind) & "' "
                ' Each selected row's remark is written back after Trim, keyed by computer name.
                ' The stored value therefore loses any leading or trailing spaces, and every row
                ' sharing that name is updated.
                DB_EXECUTE(myCon, sQuery, DbName)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Station is declared ByRef but is never assigned. Val turns '03' into 3, which is compared
    ''' with the fourth character of kt_code. A code that becomes two digits, such as '12', can
    ''' never equal a single character, so it finds no row and returns an empty string. When several
    ''' rows match, only the first row's kt_myung is used, passed through GetStr with a counter that
    ''' starts at 0.
    ''' </summary>
    Private Function StationNameSeek(ByVal myCon As MySqlConnection, ByRef Station As String) As String
        Dim SqlStr As String = ""
        Dim Mdt As DataTable
        SqlStr = "SELECT kt_myung FROM kt "
        SqlStr &= " WHERE LEFT(kt_code, 2) = '19' "
        SqlStr &= " AND MID(kt_code, 4, 1) = '" & Val(Station) & "' "
        SqlStr &= " AND kt_kita = '11' "
        Mdt = DB_SELECT(myCon, SqlStr, "")
        If Mdt.Rows.Count = 0 Then
            Return ""
        Else
            Dim sData As String = Trim(Mdt.Rows(0)("kt_myung") & "")
            Dim iSeq As Int16 = 0
            Return GetStr(sData, iSeq)
        End If
    End Function
    ''' <summary>
    ''' Unlike the other create methods, this one has no upgrade branch. If bsbase already exists,
    ''' nothing happens, and bsConv does not run again.
    ''' </summary>
    Private Sub bsBaseCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""
        Dim SubTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If SubTable.Rows.Count = 0 Then
            sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sQuery &= " bsb_index VARCHAR(1) NOT NULL, "
            sQuery &= " bsb_station VARCHAR(8) NOT NULL, "
            sQuery &= " bsb_dup INTEGER NOT NULL, "
            sQuery &= " bsb_ward VARCHAR(8) NOT NULL, "
            sQuery &= " bsb_stationname VARCHAR(255) NOT NULL, "
            sQuery &= " bsb_wardname VARCHAR(255) NOT NULL, "
            sQuery &= " bsb_etc1 VARCHAR(255) NOT NULL, "
            sQuery &= " bsb_etc2 VARCHAR(255) NOT NULL, "
            sQuery &= " bsb_etc3 VARCHAR(255) NOT NULL, "
            ' The key lets one station code appear under all three bsb_index kinds. Within index
            ' '2', bsb_dup tells apart the wards of one station.
            sQuery &= " PRIMARY KEY ( bsb_index, bsb_station, bsb_dup )) "
            If WSREC.DBEtc = "4" Then
                sQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sQuery, DbName)
            bsConv(myCon, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Each upgrade check below is tested against the schema read before any ALTER runs. A table
    ''' missing several parts therefore receives the three independent ALTERs in turn.
    ''' </summary>
    Private Sub GnCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""
        Dim SubTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If SubTable.Rows.Count = 0 Then
            sQuery = "  CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sQuery &= " gn_week VARCHAR(1) NOT NULL, "
            sQuery &= " gn_section VARCHAR(2) NOT NULL DEFAULT '0', "
            sQuery &= " gn_saup VARCHAR(2) NOT NULL, "
            sQuery &= " gn_weibgu VARCHAR(1) NOT NULL, "
            sQuery &= " gn_chart VARCHAR(8) NOT NULL, "
            sQuery &= " gn_yuhyung VARCHAR(2) NOT NULL, "
            sQuery &= " gn_ackgubun VARCHAR(3) NOT NULL, "
            sQuery &= " gn_inymd VARCHAR(8) NOT NULL, "
            sQuery &= " gn_gidup INTEGER NOT NULL, "
            sQuery &= " gn_dup INTEGER NOT NULL, "
            sQuery &= " gn_saupkiho VARCHAR(11) DEFAULT '', "
            sQuery &= " gn_yscode VARCHAR(8) DEFAULT '', "
            sQuery &= " gn_myung VARCHAR(100) DEFAULT '', "
            sQuery &= " gn_hcode VARCHAR(2) DEFAULT '', "
            sQuery &= " gn_mcode VARCHAR(2) DEFAULT '', "
            sQuery &= " gn_yakgu VARCHAR(1) DEFAULT '', "
            sQuery &= " gn_kumak1 DOUBLE DEFAULT 0, "
            sQuery &= " gn_kumak2 DOUBLE DEFAULT 0, "
            sQuery &= " gn_ycode VARCHAR(9) DEFAULT '', "
            sQuery &= " gn_gasangu VARCHAR(1) DEFAULT '', "
            sQuery &= " gn_danga DOUBLE DEFAULT 0, "
            sQuery &= " gn_ilto DOUBLE DEFAULT 0, "
            sQuery &= " gn_chongto INTEGER DEFAULT 0, "
            sQuery &= " gn_kumak DOUBLE DEFAULT 0, "
            sQuery &= " gn_ymd VARCHAR(8) DEFAULT '', "
            sQuery &= " gn_wecode VARCHAR(2) DEFAULT '', "
            sQuery &= " gn_toyak DOUBLE DEFAULT 0, "
            sQuery &= " gn_haesu INTEGER DEFAULT 0, "
            sQuery &= " gn_sutakgu VARCHAR(1) DEFAULT '', "
            sQuery &= " gn_gumymd VARCHAR(8) DEFAULT '', "
            sQuery &= " gn_yoyangno VARCHAR(8) DEFAULT '', "
            sQuery &= " gn_yewe VARCHAR(2) DEFAULT '', "
            sQuery &= " gn_whakcode VARCHAR(50) DEFAULT '', "
            sQuery &= " gn_junyong VARCHAR(140) DEFAULT '', "
            sQuery &= " gn_yulaek VARCHAR(1) DEFAULT '', "
            sQuery &= " gn_sutak VARCHAR(2) DEFAULT '', "
            sQuery &= " gn_symd VARCHAR(8) DEFAULT '', "
            sQuery &= " gn_eymd VARCHAR(8) DEFAULT '', "
            sQuery &= " gn_etc1 VARCHAR(255) DEFAULT '', "
            sQuery &= " gn_etc2 VARCHAR(255) DEFAULT '', "
            sQuery &= " gn_etc3 VARCHAR(255) DEFAULT '', "
            sQuery &= " gn_shcode VARCHAR(2) DEFAULT '', "
            sQuery &= " gn_smcode VARCHAR(2) DEFAULT '', "
            sQuery &= " gn_ehcode VARCHAR(2) DEFAULT '', "
            sQuery &= " gn_emcode VARCHAR(2) DEFAULT '', "
            sQuery &= " gn_etc4 VARCHAR(255) DEFAULT '', "
            sQuery &= " gn_etc5 VARCHAR(255) DEFAULT '', "
            sQuery &= " gn_etc6 VARCHAR(255) DEFAULT '', "
            sQuery &= " gn_etc7 VARCHAR(255) DEFAULT '', "
            sQuery &= " gn_etc8 VARCHAR(255) DEFAULT '', "
            sQuery &= " gn_mdanga DOUBLE DEFAULT 0, "
            sQuery &= " gn_cdanga DOUBLE DEFAULT 0, "
            sQuery &= " gn_drugmargin DOUBLE DEFAULT 0, "
            sQuery &= " PRIMARY KEY ( gn_week, gn_section, gn_saup, gn_weibgu, gn_chart, gn_yuhyung, gn_ackgubun, gn_inymd, gn_gidup, gn_dup )) "
            If WSREC.DBEtc = "4" Then
                sQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sQuery, DbName)
        Else
            ' The presence of gn_mdanga alone decides whether all three price columns are added.
            ' The three are added together in one statement.
            If FieldExist(SubTable, "gn_mdanga") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery &= " ADD gn_mdanga DOUBLE DEFAULT 0, "
                sQuery &= " ADD gn_cdanga DOUBLE DEFAULT 0, "
                sQuery &= " ADD gn_drugmargin DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, sQuery, DbName)
            End If
            ' Adding gn_section changes the primary key, so the old key is dropped and rebuilt in
            ' the same statement. Existing rows get section '0'.
            If FieldExist(SubTable, "gn_section") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery &= " DROP PRIMARY KEY,"
                sQuery &= " ADD gn_section VARCHAR(2) NOT NULL DEFAULT '0' AFTER gn_week, "
                sQuery &= " ADD PRIMARY KEY ( gn_week, gn_section, gn_saup, gn_weibgu, gn_chart, gn_yuhyung, gn_ackgubun, gn_inymd, gn_gidup, gn_dup ) "
                DB_EXECUTE(myCon, sQuery, DbName)
            End If
            ' If gn_ackgubun is not already VARCHAR(3), it is redefined with that length and an
            ' empty default. This statement names the table without the database prefix used by
            ' the other ALTERs.
            If FieldTypeExist(SubTable, "gn_ackgubun", "VARCHAR(3)") = False Then
                sQuery = " ALTER TABLE " & tbName & " "
                sQuery &= " CHANGE gn_ackgubun  gn_ackgubun VARCHAR(3) DEFAULT '' "
                DB_EXECUTE(myCon, sQuery, DbName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Follows the same create-or-upgrade pattern as GnCreate, with the same ten-column key. Here
    ''' gs_week is VARCHAR(2), and there is no price-column upgrade.
    ''' </summary>
    Private Sub GSCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""
        Dim SubTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If SubTable.Rows.Count = 0 Then
            sQuery = "  CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sQuery &= " gs_week VARCHAR(2) NOT NULL, "
            sQuery &= " gs_section VARCHAR(2) NOT NULL DEFAULT '0', "
            sQuery &= " gs_saup VARCHAR(2) NOT NULL, "
            sQuery &= " gs_weibgu VARCHAR(1) NOT NULL, "
            sQuery &= " gs_chart VARCHAR(8) NOT NULL, "
            sQuery &= " gs_yuhyung VARCHAR(2) NOT NULL, "
            sQuery &= " gs_ackgubun VARCHAR(3) NOT NULL, "
            sQuery &= " gs_inymd VARCHAR(8) NOT NULL, "
            sQuery &= " gs_gidup INTEGER NOT NULL, "
            sQuery &= " gs_dup INTEGER NOT NULL, "
            sQuery &= " gs_skcode VARCHAR(6) DEFAULT '', "
            sQuery &= " gs_specialcode VARCHAR(4) DEFAULT '', "
            sQuery &= " gs_sanghae VARCHAR(1) DEFAULT '', "
            sQuery &= " gs_skgubun VARCHAR(1) DEFAULT '', "
            sQuery &= " gs_susul VARCHAR(1) DEFAULT '', "
            sQuery &= " gs_kwamok VARCHAR(2) DEFAULT '', "
            sQuery &= " gs_ymd VARCHAR(8) DEFAULT '', "
            sQuery &= " gs_chakgyungro VARCHAR(1) DEFAULT '', "
            sQuery &= " gs_ibgyungro VARCHAR(1) DEFAULT '', "
            sQuery &= " gs_result VARCHAR(1) DEFAULT '', "
            sQuery &= " gs_yulaek VARCHAR(1) DEFAULT '', "
            sQuery &= " gs_sutak VARCHAR(2) DEFAULT '', "
            sQuery &= " gs_etc1 VARCHAR(255) DEFAULT '', "
            sQuery &= " gs_etc2 VARCHAR(255) DEFAULT '', "
            sQuery &= " gs_etc3 VARCHAR(255) DEFAULT '', "
            sQuery &= " gs_etc4 VARCHAR(255) DEFAULT '', "
            sQuery &= " gs_etc5 VARCHAR(255) DEFAULT '', "
            sQuery &= " PRIMARY KEY ( gs_week, gs_section, gs_saup, gs_weibgu, gs_chart, gs_yuhyung, gs_ackgubun, gs_inymd, gs_gidup, gs_dup )) "
            If WSREC.DBEtc = "4" Then
                sQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sQuery, DbName)
        Else
            ' The missing-section upgrade rebuilds the primary key in one statement, and existing
            ' rows get section '0'.
            If FieldExist(SubTable, "gs_section") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery &= " DROP PRIMARY KEY,"
                sQuery &= " ADD gs_section VARCHAR(2) NOT NULL DEFAULT '0' AFTER gs_week, "
                sQuery &= " ADD PRIMARY KEY ( gs_week, gs_section, gs_saup, gs_weibgu, gs_chart, gs_yuhyung, gs_ackgubun, gs_inymd, gs_gidup, gs_dup ) "
                DB_EXECUTE(myCon, sQuery, DbName)
            End If
            ' Widens or retypes gs_ackgubun to VARCHAR(3) when the stored type differs. Like
            ' GnCreate, it omits the database prefix.
            If FieldTypeExist(SubTable, "gs_ackgubun", "VARCHAR(3)") = False Then
                sQuery = " ALTER TABLE " & tbName & " "
                sQuery &= " CHANGE gs_ackgubun gs_ackgubun VARCHAR(3) DEFAULT '' "
                DB_EXECUTE(myCon, sQuery, DbName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the same create-or-upgrade pattern and ten-column key shape as GnCreate and GSCreate,
    ''' with gc_week as VARCHAR(1).
    ''' </summary>
    Private Sub GcCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sQuery As String = ""
        Dim SubTable As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If SubTable.Rows.Count = 0 Then
            sQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sQuery &= " gc_week VARCHAR(1) NOT NULL, "
            sQuery &= " gc_section VARCHAR(2) NOT NULL DEFAULT '0', "
            sQuery &= " gc_saup VARCHAR(2) NOT NULL, "
            sQuery &= " gc_weibgu VARCHAR(1) NOT NULL, "
            sQuery &= " gc_chart VARCHAR(8) NOT NULL, "
            sQuery &= " gc_yuhyung VARCHAR(2) NOT NULL, "
            sQuery &= " gc_ackgubun VARCHAR(3) NOT NULL, "
            sQuery &= " gc_inymd VARCHAR(8) NOT NULL, "
            sQuery &= " gc_gidup INTEGER NOT NULL, "
            sQuery &= " gc_dup INTEGER NOT NULL, "
            sQuery &= " gc_spgubun VARCHAR(1) DEFAULT '', "
            sQuery &= " gc_spcode VARCHAR(8) DEFAULT '', "
            sQuery &= " gc_gndup INTEGER DEFAULT 0, "
            sQuery &= " gc_ymd VARCHAR(8) DEFAULT '', "
            sQuery &= " gc_chamgo TEXT, "
            sQuery &= " gc_yulaek VARCHAR(1) DEFAULT '', "
            sQuery &= " gc_sutak  VARCHAR(2) DEFAULT '', "
            sQuery &= " gc_etc1 VARCHAR(255) DEFAULT '', "
            sQuery &= " gc_etc2 VARCHAR(255) DEFAULT '', "
            sQuery &= " gc_etc3 VARCHAR(255) DEFAULT '', "
            sQuery &= " gc_etc4 VARCHAR(255) DEFAULT '', "
            sQuery &= " gc_etc5 VARCHAR(255) DEFAULT '', "
            sQuery &= " PRIMARY KEY ( gc_week, gc_section, gc_saup, gc_weibgu, gc_chart, gc_yuhyung, gc_ackgubun, gc_inymd, gc_gidup, gc_dup ))  "
            If WSREC.DBEtc = "4" Then
                sQuery &= " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sQuery, DbName)
        Else
            ' Adding gc_section forces the key to be dropped and rebuilt in the same ALTER.
            ' Existing rows get section '0'.
            If FieldExist(SubTable, "gc_section") = False Then
                sQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                sQuery &= " DROP PRIMARY KEY,"
                sQuery &= " ADD gc_section VARCHAR(2) NOT NULL DEFAULT '0' AFTER gc_week, "
                sQuery &= " ADD PRIMARY KEY ( gc_week, gc_section, gc_saup, gc_weibgu, gc_chart, gc_yuhyung, gc_ackgubun, gc_inymd, gc_gidup, gc_dup ) "
                DB_EXECUTE(myCon, sQuery, DbName)
            End If
            ' Retypes gc_ackgubun to VARCHAR(3) with an empty default whenever FieldTypeExist does
            ' not report that exact type.
            If FieldTypeExist(SubTable, "gc_ackgubun", "VARCHAR(3)") = False Then
                sQuery = " ALTER TABLE " & tbName & " "
                sQuery &= "CHANGE gc_ackgubun gc_ackgubun VARCHAR(3) DEFAULT '' "
                DB_EXECUTE(myCon, sQuery, DbName)
            End If
        End If
    End Sub
End Class
