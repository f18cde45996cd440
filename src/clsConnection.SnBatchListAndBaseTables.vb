' Creates or upgrades five MySQL tables whose database and table names are passed in, and
' back-fills end dates in one of them. Each create routine reads the table's column list with
' TableSchema_SetDataTable. An empty result leads to a CREATE TABLE. Otherwise the routine probes
' for marker columns with FieldExist or FieldTypeExist and issues ALTER TABLE only for the column
' groups that are still missing. All SQL is built as concatenated strings and run through
' DB_EXECUTE, and when WSREC.DBEtc is "4" new tables get an Aria engine clause. snBaseConv works
' on stored rows: it walks snbaseinfo newest-first per key and sets each entry's sinfo_lastymd
' from the entry that follows it in time, so it needs the sinfo_lastymd column that
' snBaseInfoCreate adds.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Partial Public Class clsConnection

    '...........................................................................
    Private Sub snBatchListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sql As String = ""
        Dim dTbl As DataTable
        ' The schema rows are read once here and reused by both FieldExist checks below. Columns
        ' added by the first ALTER are therefore not visible to the second check, which probes a
        ' column that the first ALTER never adds.
        dTbl = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' A non-empty schema result is treated as an existing table, which is only upgraded. Zero
        ' rows means the table is built from scratch in the Else branch.
        If dTbl.Rows.Count <> 0 Then
            ' The presence of snbl_carecashkumak alone is taken to mean that all ten columns added
            ' by this ALTER exist, so the whole group is added or skipped as one.
            If FieldExist(dTbl, "snbl_carecashkumak") = False Then
                sql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Each ADD is chained with AFTER to the column added just before it, so the group
                ' lands in the same order and position as in the CREATE TABLE branch. The columns
                ' are NOT NULL with no default, so existing rows receive MySQL's implicit numeric
                ' value of 0.
                sql = sql & " ADD snbl_carecashkumak DOUBLE NOT NULL AFTER snbl_depositrest, "
                sql = sql & " ADD snbl_carecardkumak DOUBLE NOT NULL AFTER snbl_carecashkumak, "
                sql = sql & " ADD snbl_caredckumak DOUBLE NOT NULL AFTER snbl_carecardkumak, "
                sql = sql & " ADD snbl_daipercashkumak DOUBLE NOT NULL AFTER snbl_caredckumak, "
                sql = sql & " ADD snbl_daipercardkumak DOUBLE NOT NULL AFTER snbl_daipercashkumak, "
                sql = sql & " ADD snbl_daiperdckumak DOUBLE NOT NULL AFTER snbl_daipercardkumak, "
                sql = sql & " ADD snbl_etccashkumak DOUBLE NOT NULL AFTER snbl_daiperdckumak, "
                sql = sql & " ADD snbl_etccardkumak DOUBLE NOT NULL AFTER snbl_etccashkumak, "
                sql = sql & " ADD snbl_etcdckumak DOUBLE NOT NULL AFTER snbl_etccardkumak, "
                sql = sql & " ADD snbl_sdckumak DOUBLE NOT NULL AFTER snbl_etcdckumak "
                DB_EXECUTE(myCon, sql, DbName)
            End If

            ' This group is placed AFTER snbl_sdckumak, which exists only once the first group has
            ' been added. These two blocks must therefore keep this order.
            If FieldExist(dTbl, "snbl_caresdckumak") = False Then
                sql = " ALTER TABLE " & DbName & "." & tbName & " "
                sql = sql & " ADD snbl_caresdckumak DOUBLE NOT NULL AFTER snbl_sdckumak, "
                sql = sql & " ADD snbl_daipersdckumak DOUBLE NOT NULL AFTER snbl_caresdckumak, "
                sql = sql & " ADD snbl_etcsdckumak DOUBLE NOT NULL AFTER snbl_daipersdckumak "
                DB_EXECUTE(myCon, sql, DbName)
            End If
        Else
            ' IF NOT EXISTS makes this statement a no-op if the schema lookup came back empty for
            ' a table that does exist.
            sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sql = sql & " snbl_auto BIGINT NOT NULL AUTO_INCREMENT, "
            sql = sql & " snbl_snbauto BIGINT NOT NULL, "
            sql = sql & " snbl_section VARCHAR(1) NOT NULL DEFAULT '0', "
            sql = sql & " snbl_seq INT NOT NULL, "
            sql = sql & " snbl_snauto BIGINT NOT NULL, "
            sql = sql & " snbl_snymd VARCHAR(8) NOT NULL, "
            sql = sql & " snbl_check VARCHAR(1) NOT NULL DEFAULT '0', "
            sql = sql & " snbl_carecheck VARCHAR(1) NOT NULL DEFAULT '0', "
            sql = sql & " snbl_sunapgu VARCHAR(1) NOT NULL DEFAULT '0', "
            sql = sql & " snbl_tongyn VARCHAR(1) NOT NULL DEFAULT 'N', "
            sql = sql & " snbl_cashkumak DOUBLE NOT NULL, "
            sql = sql & " snbl_cardkumak DOUBLE NOT NULL, "
            sql = sql & " snbl_cashyongkumak DOUBLE NOT NULL, "
            sql = sql & " snbl_dckumak DOUBLE NOT NULL, "
            sql = sql & " snbl_misukumak DOUBLE NOT NULL, "
            sql = sql & " snbl_restkumak DOUBLE NOT NULL, "
            sql = sql & " snbl_carekumak DOUBLE NOT NULL, "
            sql = sql & " snbl_daiperkumak DOUBLE NOT NULL, "
            sql = sql & " snbl_etckumak DOUBLE NOT NULL, "
            sql = sql & " snbl_caretotal DOUBLE NOT NULL, "
            sql = sql & " snbl_carerest DOUBLE NOT NULL, "
            sql = sql & " snbl_daiperrest DOUBLE NOT NULL, "
            sql = sql & " snbl_etcrest DOUBLE NOT NULL, "
            sql = sql & " snbl_depositkumak DOUBLE NOT NULL, "
            sql = sql & " snbl_depositrest DOUBLE NOT NULL, "

            ' These thirteen columns appear in the same order that the two ALTER blocks above
            ' produce, so freshly created and upgraded tables share one layout. A new column added
            ' later must be added in both places to keep that true.
            sql = sql & " snbl_carecashkumak DOUBLE NOT NULL, "
            sql = sql & " snbl_carecardkumak DOUBLE NOT NULL, "
            sql = sql & " snbl_caredckumak DOUBLE NOT NULL, "
            sql = sql & " snbl_daipercashkumak DOUBLE NOT NULL, "
            sql = sql & " snbl_daipercardkumak DOUBLE NOT NULL, "
            sql = sql & " snbl_daiperdckumak DOUBLE NOT NULL, "
            sql = sql & " snbl_etccashkumak DOUBLE NOT NULL, "
            sql = sql & " snbl_etccardkumak DOUBLE NOT NULL, "
            sql = sql & " snbl_etcdckumak DOUBLE NOT NULL, "
            sql = sql & " snbl_sdckumak DOUBLE NOT NULL, "
            sql = sql & " snbl_caresdckumak DOUBLE NOT NULL, "
            sql = sql & " snbl_daipersdckumak DOUBLE NOT NULL, "
            sql = sql & " snbl_etcsdckumak DOUBLE NOT NULL, "

            sql = sql & " snbl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            sql = sql & " snbl_inuser VARCHAR(20) NOT NULL, "
            sql = sql & " snbl_dcuser VARCHAR(20) NOT NULL, "
            sql = sql & " snbl_indate VARCHAR(20) NOT NULL, "
            sql = sql & " snbl_dcdate VARCHAR(20) NOT NULL, "
            sql = sql & " snbl_etc1 VARCHAR(255) NOT NULL, "
            sql = sql & " snbl_etc2 VARCHAR(255) NOT NULL, "
            sql = sql & " snbl_etc3 VARCHAR(255) NOT NULL, "
            sql = sql & " snbl_etc4 VARCHAR(255) NOT NULL, "
            sql = sql & " snbl_etc5 VARCHAR(255) NOT NULL, "
            sql = sql & " PRIMARY KEY ( snbl_auto ), "
            ' The secondary index is ordered snbl_snbauto, snbl_section, snbl_seq. Lookups that
            ' filter on snbl_snbauto alone, or on it plus the following columns, can use the
            ' index.
            sql = sql & " INDEX snblindex ( snbl_snbauto, snbl_section, snbl_seq )) "
            ' The engine clause is appended after the closing parenthesis of the column list.
            ' Without it the server's default engine is used.
            If WSREC.DBEtc = "4" Then
                sql = sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sql, DbName)
        End If
    End Sub
    '...........................................................................
    Private Sub snBatchMoneyCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sql As String = ""
        Dim dTbl As DataTable
        ' The same pattern applies here: an empty schema result means the table is created, and
        ' any other result means it is only checked for missing columns.
        dTbl = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dTbl.Rows.Count <> 0 Then
            ' Only snbm_snbmauto is probed. Its presence is taken to mean snbm_seq is there too,
            ' since the single ALTER below adds both together.
            If FieldExist(dTbl, "snbm_snbmauto") = False Then
                sql = " ALTER TABLE " & DbName & "." & tbName & " "
                ' snbm_snbmauto goes right after snbm_chart and snbm_seq right after it, which
                ' matches the column order of the CREATE branch. Existing rows get 0 in both,
                ' because they are NOT NULL with no default.
                sql = sql & " ADD snbm_snbmauto BIGINT NOT NULL AFTER snbm_chart, "
                sql = sql & " ADD snbm_seq INT NOT NULL AFTER snbm_snbmauto "
                DB_EXECUTE(myCon, sql, DbName)
            End If
        Else
            sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sql = sql & " snbm_auto BIGINT NOT NULL AUTO_INCREMENT, "
            sql = sql & " snbm_section VARCHAR(1) NOT NULL DEFAULT '0', "
            sql = sql & " snbm_kind VARCHAR(1) NOT NULL DEFAULT '0', "
            sql = sql & " snbm_itauto BIGINT NOT NULL, "
            sql = sql & " snbm_chart VARCHAR(8) NOT NULL, "
            sql = sql & " snbm_snbmauto BIGINT NOT NULL, "
            sql = sql & " snbm_seq INT NOT NULL, "
            sql = sql & " snbm_snblauto BIGINT NOT NULL, "
            sql = sql & " snbm_ymd VARCHAR(8) NOT NULL, "
            sql = sql & " snbm_check VARCHAR(1) NOT NULL DEFAULT '0', "
            sql = sql & " snbm_depositkumak DOUBLE NOT NULL, "
            sql = sql & " snbm_depositrest DOUBLE NOT NULL, "
            sql = sql & " snbm_name VARCHAR(50) NOT NULL, "
            sql = sql & " snbm_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            sql = sql & " snbm_inuser VARCHAR(20) NOT NULL, "
            sql = sql & " snbm_dcuser VARCHAR(20) NOT NULL, "
            sql = sql & " snbm_indate VARCHAR(20) NOT NULL, "
            sql = sql & " snbm_dcdate VARCHAR(20) NOT NULL, "
            sql = sql & " snbm_etc1 VARCHAR(255) NOT NULL, "
            sql = sql & " snbm_etc2 VARCHAR(255) NOT NULL, "
            sql = sql & " snbm_etc3 VARCHAR(255) NOT NULL, "
            sql = sql & " snbm_etc4 VARCHAR(255) NOT NULL, "
            sql = sql & " snbm_etc5 VARCHAR(255) NOT NULL, "
            ' snbm_auto is the only key. Unlike the list table, no secondary index is created
            ' here.
            sql = sql & " PRIMARY KEY ( snbm_auto )) "
            If WSREC.DBEtc = "4" Then
                sql = sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sql, DbName)
        End If
    End Sub
    '...........................................................................
    Private Sub stBatchCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sql As String = ""
        Dim dTbl As DataTable
        dTbl = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' The Then branch is empty, so an existing table is left exactly as it is. Columns added
        ' to the CREATE statement later reach only tables created after that change.
        If dTbl.Rows.Count <> 0 Then
        Else
            ' Unlike the other tables here, these value columns are nullable DOUBLE with DEFAULT
            ' 0. The columns from stb_gjin through stb_bchong come in groups of four sharing one
            ' stem: a g-prefixed value, its chung and all variants, and a b-prefixed value.
            sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sql = sql & " stb_snbauto BIGINT NOT NULL, "
            sql = sql & " stb_gjin DOUBLE DEFAULT 0, "
            sql = sql & " stb_gjinchung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gjinall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bjin DOUBLE DEFAULT 0, "
            sql = sql & " stb_gib DOUBLE DEFAULT 0, "
            sql = sql & " stb_gibchung DOUBLE DEFAULT 0, "
            sql = sql & " stb_giball DOUBLE DEFAULT 0, "
            sql = sql & " stb_bib DOUBLE DEFAULT 0, "
            sql = sql & " stb_gdiet DOUBLE DEFAULT 0, "
            sql = sql & " stb_gdietchung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gdietall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bdiet DOUBLE DEFAULT 0, "
            sql = sql & " stb_gtoyak1 DOUBLE DEFAULT 0, "
            sql = sql & " stb_gtoyak1chung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gtoyak1all DOUBLE DEFAULT 0, "
            sql = sql & " stb_btoyak1 DOUBLE DEFAULT 0, "
            sql = sql & " stb_gtoyak2 DOUBLE DEFAULT 0, "
            sql = sql & " stb_gtoyak2chung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gtoyak2all DOUBLE DEFAULT 0, "
            sql = sql & " stb_btoyak2 DOUBLE DEFAULT 0, "
            sql = sql & " stb_gjusa1 DOUBLE DEFAULT 0, "
            sql = sql & " stb_gjusa1chung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gjusa1all DOUBLE DEFAULT 0, "
            sql = sql & " stb_bjusa1 DOUBLE DEFAULT 0, "
            sql = sql & " stb_gjusa2 DOUBLE DEFAULT 0, "
            sql = sql & " stb_gjusa2chung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gjusa2all DOUBLE DEFAULT 0, "
            sql = sql & " stb_bjusa2 DOUBLE DEFAULT 0, "
            sql = sql & " stb_gmachi DOUBLE DEFAULT 0, "
            sql = sql & " stb_gmachichung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gmachiall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bmachi DOUBLE DEFAULT 0, "
            sql = sql & " stb_gsusul DOUBLE DEFAULT 0, "
            sql = sql & " stb_gsusulchung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gsusulall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bsusul DOUBLE DEFAULT 0, "
            sql = sql & " stb_glab DOUBLE DEFAULT 0, "
            sql = sql & " stb_glabchung DOUBLE DEFAULT 0, "
            sql = sql & " stb_glaball DOUBLE DEFAULT 0, "
            sql = sql & " stb_blab DOUBLE DEFAULT 0, "
            sql = sql & " stb_gxray DOUBLE DEFAULT 0, "
            sql = sql & " stb_gxraychung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gxrayall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bxray DOUBLE DEFAULT 0, "
            sql = sql & " stb_gxraychiryo DOUBLE DEFAULT 0, "
            sql = sql & " stb_gxraychiryochung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gxraychiryoall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bxraychiryo DOUBLE DEFAULT 0, "
            sql = sql & " stb_gjaeryo DOUBLE DEFAULT 0, "
            sql = sql & " stb_gjaeryochung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gjaeryoall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bjaeryo DOUBLE DEFAULT 0, "
            sql = sql & " stb_gihak DOUBLE DEFAULT 0, "
            sql = sql & " stb_gihakchung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gihakall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bihak DOUBLE DEFAULT 0, "
            sql = sql & " stb_gjong DOUBLE DEFAULT 0, "
            sql = sql & " stb_gjongchung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gjongall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bjong DOUBLE DEFAULT 0, "
            sql = sql & " stb_gblood DOUBLE DEFAULT 0, "
            sql = sql & " stb_gbloodchung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gbloodall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bblood DOUBLE DEFAULT 0, "
            sql = sql & " stb_gct DOUBLE DEFAULT 0, "
            sql = sql & " stb_gctchung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gctall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bct DOUBLE DEFAULT 0, "
            sql = sql & " stb_gmri DOUBLE DEFAULT 0, "
            sql = sql & " stb_gmrichung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gmriall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bmri DOUBLE DEFAULT 0, "
            sql = sql & " stb_gpet DOUBLE DEFAULT 0, "
            sql = sql & " stb_gpetchung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gpetall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bpet DOUBLE DEFAULT 0, "
            sql = sql & " stb_gsono DOUBLE DEFAULT 0, "
            sql = sql & " stb_gsonochung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gsonoall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bsono DOUBLE DEFAULT 0, "
            sql = sql & " stb_gbo DOUBLE DEFAULT 0, "
            sql = sql & " stb_gbochung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gboall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bbo DOUBLE DEFAULT 0, "
            sql = sql & " stb_gkita DOUBLE DEFAULT 0, "
            sql = sql & " stb_gkitachung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gkitaall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bkita DOUBLE DEFAULT 0, "
            sql = sql & " stb_gldrg DOUBLE DEFAULT 0, "
            sql = sql & " stb_gldrgchung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gldrgall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bldrg DOUBLE DEFAULT 0, "
            sql = sql & " stb_ghansisul DOUBLE DEFAULT 0, "
            sql = sql & " stb_ghansisulchung DOUBLE DEFAULT 0, "
            sql = sql & " stb_ghansisulall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bhansisul DOUBLE DEFAULT 0, "
            sql = sql & " stb_ghanmulri DOUBLE DEFAULT 0, "
            sql = sql & " stb_ghanmulrichung DOUBLE DEFAULT 0, "
            sql = sql & " stb_ghanmulriall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bhanmulri DOUBLE DEFAULT 0, "
            sql = sql & " stb_ghanchupyak DOUBLE DEFAULT 0, "
            sql = sql & " stb_ghanchupyakchung DOUBLE DEFAULT 0, "
            sql = sql & " stb_ghanchupyakall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bhanchupyak DOUBLE DEFAULT 0, "
            sql = sql & " stb_gnp DOUBLE DEFAULT 0, "
            sql = sql & " stb_gnpchung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gnpall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bnp DOUBLE DEFAULT 0, "
            sql = sql & " stb_gldrgChong DOUBLE  DEFAULT 0, "
            sql = sql & " stb_gldrgChongchung  DOUBLE DEFAULT 0, "
            sql = sql & " stb_gldrgChongall  DOUBLE DEFAULT 0, "
            sql = sql & " stb_bldrgChong  DOUBLE DEFAULT 0, "
            sql = sql & " stb_gdrg DOUBLE DEFAULT 0, "
            sql = sql & " stb_gdrgchung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gdrgall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bdrg DOUBLE DEFAULT 0, "
            sql = sql & " stb_gchong DOUBLE DEFAULT 0, "
            sql = sql & " stb_gchongchung DOUBLE DEFAULT 0, "
            sql = sql & " stb_gchongall DOUBLE DEFAULT 0, "
            sql = sql & " stb_bchong DOUBLE DEFAULT 0, "
            ' After the grouped columns, single summary columns follow. stb_bonindex is the only
            ' text column and stb_ilsu the only integer.
            sql = sql & " stb_bonindex VARCHAR(2) DEFAULT '0', "
            sql = sql & " stb_ilsu INTEGER DEFAULT 0, "
            sql = sql & " stb_schong DOUBLE DEFAULT 0, "
            sql = sql & " stb_chongkumak DOUBLE DEFAULT 0, "
            sql = sql & " stb_bonkumak DOUBLE DEFAULT 0, "
            sql = sql & " stb_chungkumak DOUBLE DEFAULT 0, "
            sql = sql & " stb_bigupkumak DOUBLE DEFAULT 0, "
            sql = sql & " stb_jangkumak DOUBLE DEFAULT 0, "
            sql = sql & " stb_jiwonkumak DOUBLE DEFAULT 0, "
            sql = sql & " stb_allkumak DOUBLE DEFAULT 0, "
            sql = sql & " stb_allchongkumak DOUBLE DEFAULT 0, "
            sql = sql & " stb_achongkumak DOUBLE DEFAULT 0, "
            sql = sql & " stb_bchongkumak DOUBLE DEFAULT 0, "
            sql = sql & " stb_bchungkumak DOUBLE DEFAULT 0, "
            sql = sql & " stb_pregkumak DOUBLE DEFAULT 0, "
            sql = sql & " stb_pregbigup DOUBLE DEFAULT 0, "
            sql = sql & " stb_daebulkumak DOUBLE DEFAULT 0, "
            sql = sql & " stb_sangkumak DOUBLE DEFAULT 0, "
            sql = sql & " stb_drugmargin DOUBLE DEFAULT 0, "
            ' stb_snbauto alone is the primary key, so the table holds at most one row per snbauto
            ' value. A second insert for the same value is rejected by the server.
            sql = sql & " PRIMARY KEY ( stb_snbauto ))  "
            If WSREC.DBEtc = "4" Then
                sql = sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sql, DbName)
        End If
    End Sub
    '...........................................................................
    Private Sub slBatchCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sql As String = ""
        Dim dTbl As DataTable
        dTbl = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dTbl.Rows.Count <> 0 Then
            ' FieldTypeExist compares slb_ysmyung with the type text VARCHAR(200). When it reports
            ' no match, MODIFY redefines the column as VARCHAR(200) NOT NULL, whatever its earlier
            ' definition was.
            If FieldTypeExist(dTbl, "slb_ysmyung", "VARCHAR(200)") = False Then
                ' Unlike the other routines, this method does not qualify the table name with
                ' DbName. Every statement here therefore acts on the table in whichever database
                ' is current when DB_EXECUTE runs it.
                sql = " ALTER TABLE " & tbName & " "
                sql = sql & " MODIFY slb_ysmyung VARCHAR(200) NOT NULL "
                DB_EXECUTE(myCon, sql, DbName)
            End If

            ' slb_addcode has no AFTER clause, so on an upgraded table it becomes the last column.
            ' That is also its position in the CREATE branch. Existing rows take its default '0'.
            If FieldExist(dTbl, "slb_addcode") = False Then
                sql = " ALTER TABLE " & tbName & " "
                sql = sql & " ADD slb_addcode VARCHAR(1) NOT NULL DEFAULT '0' "
                DB_EXECUTE(myCon, sql, DbName)
            End If
        Else
            ' This CREATE has no IF NOT EXISTS. If the schema lookup comes back empty for a table
            ' that exists, the server rejects the statement rather than skipping it.
            sql = " CREATE TABLE " & tbName & " ( "
            sql = sql & " slb_snbauto BIGINT NOT NULL, "
            sql = sql & " slb_seq INTEGER NOT NULL, "
            sql = sql & " slb_yscode VARCHAR(20) NOT NULL, "
            sql = sql & " slb_ycode VARCHAR(9) NOT NULL, "
            sql = sql & " slb_ysmyung VARCHAR(200) NOT NULL, "
            sql = sql & " slb_yakgu VARCHAR(1) NOT NULL, "
            sql = sql & " slb_hcode VARCHAR(2) NOT NULL, "
            sql = sql & " slb_mcode VARCHAR(2) NOT NULL, "
            sql = sql & " slb_gasan VARCHAR(1) NOT NULL, "
            sql = sql & " slb_ysgu VARCHAR(1) NOT NULL, "
            sql = sql & " slb_gu VARCHAR(1) NOT NULL, "
            sql = sql & " slb_wecode VARCHAR(2) NOT NULL, "
            sql = sql & " slb_ilto DOUBLE NOT NULL, "
            sql = sql & " slb_haesu INTEGER NOT NULL, "
            sql = sql & " slb_chongto INTEGER NOT NULL, "
            sql = sql & " slb_htoyak DOUBLE NOT NULL, "
            sql = sql & " slb_danga DOUBLE NOT NULL, "
            sql = sql & " slb_kumak DOUBLE NOT NULL, "
            sql = sql & " slb_mdanga DOUBLE NOT NULL, "
            sql = sql & " slb_cdanga DOUBLE NOT NULL, "
            sql = sql & " slb_drugmargin DOUBLE NOT NULL, "
            sql = sql & " slb_addcode VARCHAR(1) NOT NULL DEFAULT '0', "
            ' The composite key slb_snbauto plus slb_seq allows many numbered rows per snbauto
            ' value. This contrasts with the one-row-per-snbauto key of the stBatchCreate table.
            sql = sql & " PRIMARY KEY ( slb_snbauto, slb_seq ), "
            ' slIndex leads with slb_hcode and slb_mcode, so it serves lookups that filter on
            ' those codes first. Its key also includes the 200-character slb_ysmyung.
            sql = sql & " INDEX slIndex ( slb_hcode, slb_mcode, slb_yscode, slb_ysmyung ) )"
            If WSREC.DBEtc = "4" Then
                sql = sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sql, DbName)
        End If
    End Sub
    '...........................................................................
    Private Sub snBaseConv(ByVal myCon As MySqlConnection)
        Dim sql As String = ""

        ' Reads every row of snbaseinfo from the fixed database cs2002, since this method takes no
        ' database or table parameters. Rows are sorted by chart and itauto with the newest
        ' sinfo_ymd first, so the rows of one chart and itauto are visited from the latest start
        ' date backwards.
        sql = "SELECT * FROM snbaseinfo "
        sql = sql & " ORDER BY sinfo_chart, sinfo_itauto, sinfo_ymd DESC "
        Dim wTbl As DataTable = DB_SELECT(myCon, sql, "cs2002")
        ' With no rows there is nothing to convert, and the method returns before any UPDATE.
        If wTbl.Rows.Count = 0 Then
            wTbl = Nothing
            Exit Sub
        End If

        Dim wItAuto As Double
        Dim wChart As String
        Dim wIbymd As String
        Dim wInfoYmd As String
        ' wLastYmd carries the day before the start date of the row visited just before, which is
        ' the next-later entry of the same key. It is cleared whenever a new key begins.
        Dim wLastYmd As String = ""

        Dim wTrimKey As String
        Dim wPrevKey As String = ""
        For Each wrow As DataRow In wTbl.Rows
            ' With Option Strict Off, the Object value read from the row converts to Double
            ' implicitly here.
            wItAuto = wrow.Item("sinfo_itauto")
            wChart = Trim(wrow.Item("sinfo_chart") & "")
            wIbymd = Trim(wrow.Item("sinfo_ibymd") & "")
            wInfoYmd = Trim(wrow.Item("sinfo_ymd") & "")

            ' The key joins chart, sinfo_ibymd and itauto as text with no separator. For example,
            ' chart "A1", an sinfo_ibymd of "X" and itauto 5 give "A1X5". Consecutive rows with
            ' equal keys are treated as one history.
            wTrimKey = Trim(wChart) & Trim(wIbymd) & CStr(wItAuto)

            ' On a new key the carried date is cleared. The first and newest row of each key is
            ' therefore never updated and keeps its stored sinfo_lastymd, which is '99991231' when
            ' it came from the column default.
            If Trim(wPrevKey) <> Trim(wTrimKey) Then
                wLastYmd = ""
                wPrevKey = Trim(wTrimKey)
            End If
            ' Each later row of the same key gets its end date set to the day before the start of
            ' the next-later row, so the entries of one key form back-to-back periods.
            If Trim(wLastYmd) <> "" Then
                sql = " UPDATE snbaseinfo SET "
                sql = sql & " sinfo_lastymd = '" & MySqlHelper.EscapeString(wLastYmd) & "' "
                ' The WHERE clause names all four primary key columns that snBaseInfoCreate gives
                ' this table, so each UPDATE changes one row. The text values are escaped with
                ' MySqlHelper.EscapeString, while wItAuto is appended as a number without quotes.
                sql = sql & " WHERE sinfo_itauto = " & wItAuto & " "
                sql = sql & " AND sinfo_chart = '" & MySqlHelper.EscapeString(wChart) & "' "
                sql = sql & " AND sinfo_ibymd = '" & MySqlHelper.EscapeString(wIbymd) & "' "
                sql = sql & " AND sinfo_ymd = '" & MySqlHelper.EscapeString(wInfoYmd) & "' "
                DB_EXECUTE(myCon, sql, "cs2002")
            End If

            ' Val turns the eight-digit text into a number, and the "0000-00-00" pattern inserts
            ' dashes to give a yyyy-MM-dd string that IsDate can test. An empty value gives Val 0
            ' and the string 0000-00-00, which is not a date. In that case and for impossible
            ' dates, wLastYmd is not recomputed and keeps its previous value.
            If IsDate(Format(Val(wInfoYmd), "0000-00-00")) Then
                ' DateAdd subtracts one calendar day and the result is written back as yyyyMMdd,
                ' so month and year boundaries are handled. For example, a start on the first of
                ' March gives the last day of February, which is the 29th in a leap year.
                wLastYmd = Format(DateAdd(DateInterval.Day, -1, CDate(Format(Val(wInfoYmd), "0000-00-00"))), "yyyyMMdd")
            End If
        Next
    End Sub
    '...........................................................................
    Private Sub snBaseInfoCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim sql As String = ""
        Dim dTbl As DataTable
        dTbl = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dTbl.Rows.Count <> 0 Then
            ' sinfo_dccareper is the probe for three discount columns. They are added together
            ' after sinfo_dcbigupper, in the same order the CREATE branch uses, and existing rows
            ' get 0 in each.
            If FieldExist(dTbl, "sinfo_dccareper") = False Then
                sql = " ALTER TABLE " & DbName & "." & tbName & " "
                sql = sql & " ADD sinfo_dccareper INTEGER NOT NULL AFTER sinfo_dcbigupper, "
                sql = sql & " ADD sinfo_dcdaiperper INTEGER NOT NULL AFTER sinfo_dccareper, "
                sql = sql & " ADD sinfo_dcetcper INTEGER NOT NULL AFTER sinfo_dcdaiperper "
                DB_EXECUTE(myCon, sql, DbName)
            End If

            ' Adding sinfo_lastymd with default '99991231' gives every existing row that value.
            ' Running snBaseConv afterwards replaces it on every row except the newest of each
            ' key.
            If FieldExist(dTbl, "sinfo_lastymd") = False Then
                sql = " ALTER TABLE " & DbName & "." & tbName & " "
                sql = sql & " ADD sinfo_lastymd VARCHAR(8) NOT NULL DEFAULT '99991231' AFTER sinfo_ymd "
                DB_EXECUTE(myCon, sql, DbName)
            End If
        Else
            sql = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            sql = sql & " sinfo_itauto BIGINT NOT NULL, "
            sql = sql & " sinfo_chart VARCHAR(8) NOT NULL, "
            sql = sql & " sinfo_ibymd VARCHAR(8) NOT NULL, "
            sql = sql & " sinfo_ymd VARCHAR(8) NOT NULL, "
            ' New rows default sinfo_lastymd to '99991231', the same value snBaseConv leaves on
            ' the newest entry of each key.
            sql = sql & " sinfo_lastymd VARCHAR(8) NOT NULL DEFAULT '99991231', "
            sql = sql & " sinfo_kind VARCHAR(1) NOT NULL DEFAULT '0', "
            sql = sql & " sinfo_engagekumak DOUBLE NOT NULL, "
            sql = sql & " sinfo_engagedaykumak DOUBLE NOT NULL, "
            sql = sql & " sinfo_calmethod VARCHAR(1) NOT NULL DEFAULT '1', "
            sql = sql & " sinfo_calday VARCHAR(2) NOT NULL DEFAULT '00', "
            sql = sql & " sinfo_snday VARCHAR(2) NOT NULL DEFAULT '00', "
            sql = sql & " sinfo_notcalculate VARCHAR(1) NOT NULL DEFAULT '0', "
            sql = sql & " sinfo_addbigup VARCHAR(1) NOT NULL DEFAULT '0', "
            sql = sql & " sinfo_carekumak DOUBLE NOT NULL, "
            sql = sql & " sinfo_caredaykumak DOUBLE NOT NULL, "
            sql = sql & " sinfo_daiperkumak DOUBLE NOT NULL, "
            sql = sql & " sinfo_daiperdaykumak DOUBLE NOT NULL, "
            sql = sql & " sinfo_etckumak DOUBLE NOT NULL, "
            sql = sql & " sinfo_etcdaykumak DOUBLE NOT NULL, "
            sql = sql & " sinfo_guardianname VARCHAR(50) NOT NULL, "
            sql = sql & " sinfo_guardiantel VARCHAR(30) NOT NULL, "
            sql = sql & " sinfo_guardianname2 VARCHAR(50) NOT NULL, "
            sql = sql & " sinfo_guardiantel2 VARCHAR(30) NOT NULL, "
            sql = sql & " sinfo_dcper INTEGER NOT NULL, "
            sql = sql & " sinfo_dcbigupper INTEGER NOT NULL, "
            sql = sql & " sinfo_dccareper INTEGER NOT NULL, "
            sql = sql & " sinfo_dcdaiperper INTEGER NOT NULL, "
            sql = sql & " sinfo_dcetcper INTEGER NOT NULL, "
            ' sinfo_chamgo is the only nullable column in this table. Every other column is
            ' declared NOT NULL.
            sql = sql & " sinfo_chamgo TEXT, "
            sql = sql & " sinfo_etc1 VARCHAR(255) NOT NULL, "
            sql = sql & " sinfo_etc2 VARCHAR(255) NOT NULL, "
            sql = sql & " sinfo_etc3 VARCHAR(255) NOT NULL, "
            sql = sql & " sinfo_etc4 VARCHAR(255) NOT NULL, "
            sql = sql & " sinfo_etc5 VARCHAR(255) NOT NULL, "
            ' The four-column primary key allows several rows per chart and itauto, as long as
            ' sinfo_ibymd or sinfo_ymd differs. The UPDATE in snBaseConv matches on exactly these
            ' four columns.
            sql = sql & " PRIMARY KEY ( sinfo_itauto, sinfo_chart, sinfo_ibymd, sinfo_ymd ))"
            If WSREC.DBEtc = "4" Then
                sql = sql & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, sql, DbName)
        End If
    End Sub
End Class
