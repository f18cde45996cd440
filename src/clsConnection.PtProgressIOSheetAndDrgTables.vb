' Creates and upgrades MySQL or MariaDB tables by building DDL text and running it through
' DB_EXECUTE on the caller's connection. Every method starts the same way: it reads the table's
' schema with TableSchema_SetDataTable, and when that returns no rows it issues a CREATE TABLE
' named DbName.tbName. ptProgressCreate, nsIOSheetCreate, DRGReportCreate and DaegiInfoCreate also
' upgrade a table that already exists. They test for a marker column or index with FieldExist or
' IndexExist and run ALTER TABLE only when it is missing, so calling them again does nothing. The
' shared WSREC.DBEtc flag decides whether an Aria engine clause is appended, so it must be set
' before any of these run.
Imports MySql.Data.MySqlClient
Partial Public Class clsConnection


    ''' <summary>
    ''' Creates the table only, with no upgrade branch, so a table that already exists is left
    ''' untouched whatever its columns. IF NOT EXISTS is a second guard: if the table appears
    ''' between the schema lookup and the execute, the statement does nothing instead of failing.
    ''' </summary>
    Private Sub CounselCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            ' DbName and tbName are joined in unquoted, so both must be plain identifiers. A name
            ' that needs backquotes would break the statement.
            Query = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
            Query += " cs_auto DOUBLE NOT NULL AUTO_INCREMENT, "
            Query += " cs_ymd VARCHAR(8) NOT NULL, "
            Query += " cs_dup INTEGER DEFAULT 0, "
            Query += " cs_chart VARCHAR(8) NOT NULL, "
            Query += " cs_suname VARCHAR(50) NOT NULL, "
            Query += " cs_sex VARCHAR(13) NOT NULL, "
            Query += " cs_nai VARCHAR(13) NOT NULL, "
            Query += " cs_neayong TEXT, "
            Query += " cs_rtf TEXT, "
            ' cs_dc defaults to '0'. Every _dc column created in this class (cs, pp, io, drr, ps)
            ' has that same default.
            Query += " cs_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            Query += " cs_username VARCHAR(50) DEFAULT '', "
            Query += " cs_indate VARCHAR(20) DEFAULT '', "
            Query += " cs_inuser VARCHAR(50) DEFAULT '', "
            Query += " cs_insign VARCHAR(20) DEFAULT '', "
            Query += " cs_update VARCHAR(20) DEFAULT '', "
            Query += " cs_upuser VARCHAR(50) DEFAULT '', "
            Query += " cs_upsign VARCHAR(20) DEFAULT '', "
            Query += " cs_dcdate VARCHAR(20) DEFAULT '', "
            Query += " cs_dcuser VARCHAR(50) DEFAULT '', "
            Query += " cs_dcsign VARCHAR(20) DEFAULT '', "

            ' These NOT NULL columns have no DEFAULT. Under strict SQL mode every INSERT must
            ' supply them; outside strict mode the server fills in an empty string.
            Query += " cs_etc1 VARCHAR(255) NOT NULL, "
            Query += " cs_etc2 VARCHAR(255) NOT NULL, "
            Query += " cs_etc3 VARCHAR(255) NOT NULL, "
            Query += " cs_etc4 VARCHAR(255) NOT NULL, "
            Query += " cs_etc5 VARCHAR(255) NOT NULL, "

            Query += " PRIMARY KEY ( cs_auto ), "
            ' The column list closes on this line, so the ENGINE and COMMENT table options must be
            ' appended after it. The index leads with cs_chart, so it serves lookups by chart
            ' alone or by chart plus cs_ymd, with cs_dup last.
            Query += " INDEX consultindex ( cs_chart, cs_ymd, cs_dup )) "

            ' When WSREC.DBEtc is "4" the MariaDB Aria engine with Transactional=0 is requested.
            ' Otherwise no ENGINE clause is sent and the server's default engine is used.
            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Query += " COMMENT = '사회사업실 상담기록' "

            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub
    ''' <summary>
    ''' On an existing table this runs two independent upgrades, each guarded so that a table
    ''' already current gets no statement. It is the only method here that also checks for an index.
    ''' Both checks read the same schema table fetched once at the start; they test different
    ''' things, so not re-reading it after the first ALTER doesn't change the outcome.
    ''' </summary>
    Public Sub ptProgressCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            '수정 2023-07-27 추가
            If FieldExist(dt, "pp_saup") = False Then
                ' pp_saup is the marker for the whole group. If it is missing, all five columns
                ' and EMRPPIndex3 are added in one statement, so the statement assumes none of
                ' them exists yet.
                Query = " ALTER TABLE " + DbName + "." + tbName + " " '환자경과기록 수정 TABLE
                ' ADD clauses that share an AFTER target are applied in order, each landing
                ' directly after pp_psauto. pp_weibgu goes in first and pp_saup is then placed
                ' ahead of it, giving pp_psauto, pp_saup, pp_weibgu, the order of the CREATE
                ' branch. Existing rows get an empty string for these NOT NULL columns.
                Query += " ADD pp_weibgu VARCHAR(1) NOT NULL AFTER pp_psauto, "
                Query += " ADD pp_saup VARCHAR(2) NOT NULL AFTER pp_psauto, "
                Query += " ADD pp_jcode VARCHAR(2) NOT NULL AFTER pp_chart, "
                ' Same reversed listing: pp_opername goes after pp_etcname, then pp_operator is
                ' placed between them. The result is pp_etcname, pp_operator, pp_opername, as in
                ' the CREATE branch.
                Query += " ADD pp_opername VARCHAR(50) NOT NULL AFTER pp_etcname, "
                Query += " ADD pp_operator VARCHAR(20) NOT NULL AFTER pp_etcname, "
                ' The index can name columns added earlier in the same ALTER. Keeping it in this
                ' statement means it is never attempted before its columns exist.
                Query += " ADD INDEX EMRPPIndex3 ( pp_jcode, pp_saup, pp_weibgu, pp_chart, pp_ymd, pp_plauto ) "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If

            '수정 2023-08-31 추가
            If IndexExist(dt, "EMRPPIndex4") = False Then
                ' This index is checked separately from the pp_saup upgrade, so a table that
                ' already has the new columns still gets it once. Leading with pp_chart then
                ' pp_dc, it suits queries that filter one chart's rows by pp_dc before narrowing
                ' by date.
                Query = "ALTER TABLE ptprogress ADD INDEX EMRPPIndex4(pp_chart, pp_dc, pp_ymd, pp_plauto)"
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
        Else

            ' EMRPPIndex4 is not part of this statement. A table created here gets that index from
            ' the upgrade branch on the next call, once the table exists.
            Query = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
            Query += " pp_auto BIGINT NOT NULL AUTO_INCREMENT, "
            Query += " pp_ymd VARCHAR(8) NOT NULL, "
            Query += " pp_chauto BIGINT NOT NULL, "
            Query += " pp_plauto BIGINT NOT NULL, "
            Query += " pp_psauto BIGINT NOT NULL, "
            Query += " pp_saup VARCHAR(2) NOT NULL, "
            Query += " pp_weibgu VARCHAR(1) NOT NULL, "
            Query += " pp_chart VARCHAR(8) NOT NULL, "
            Query += " pp_jcode VARCHAR(2) NOT NULL, "
            Query += " pp_progress TEXT, "
            Query += " pp_progressrtf TEXT, "
            Query += " pp_yscode VARCHAR(8) NOT NULL, "
            Query += " pp_ysmyung VARCHAR(255) NOT NULL, "
            Query += " pp_base VARCHAR(20) NOT NULL, "
            Query += " pp_basename VARCHAR(255) NOT NULL, "
            Query += " pp_baseetc VARCHAR(20) NOT NULL, "
            Query += " pp_etcname VARCHAR(255) NOT NULL, "
            Query += " pp_operator VARCHAR(20) NOT NULL, "
            Query += " pp_opername VARCHAR(50) NOT NULL, "
            Query += " pp_suname VARCHAR(50) DEFAULT '', "
            Query += " pp_sex VARCHAR(1) DEFAULT '', "
            Query += " pp_age VARCHAR(3) DEFAULT '', "
            Query += " pp_bscode VARCHAR(20) DEFAULT '', "
            Query += " pp_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            ' Unlike the cs_ and io_ tables, these six audit date and user columns are NOT NULL
            ' with no default. Under strict mode, inserts must supply every one of them, including
            ' the dc pair.
            Query += " pp_indate VARCHAR(20) NOT NULL, "
            Query += " pp_update VARCHAR(20) NOT NULL, "
            Query += " pp_dcdate VARCHAR(20) NOT NULL, "
            Query += " pp_inuser VARCHAR(20) NOT NULL, "
            Query += " pp_upuser VARCHAR(20) NOT NULL, "
            Query += " pp_dcuser VARCHAR(20) NOT NULL, "
            ' The sign columns here are MEDIUMBLOB, while cs_ uses VARCHAR(20) and io_ uses TEXT.
            ' Code writing signatures must match each table's column type.
            Query += " pp_insign MEDIUMBLOB, "
            Query += " pp_upsign MEDIUMBLOB, "
            Query += " pp_dcsign MEDIUMBLOB, "
            Query += " pp_incert TEXT, "
            Query += " pp_upcert TEXT, "
            Query += " pp_dccert TEXT, "
            Query += " pp_etc1 VARCHAR(255) NOT NULL, "
            Query += " pp_etc2 VARCHAR(255) NOT NULL, "
            Query += " pp_etc3 VARCHAR(255) NOT NULL, "
            Query += " pp_etc4 VARCHAR(255) NOT NULL, "
            Query += " pp_etc5 VARCHAR(255) NOT NULL, "

            Query += " PRIMARY KEY ( pp_auto ), "
            ' EMRPPIndex and EMRPPIndex2 both lead with pp_ymd, and EMRPPIndex3 with pp_jcode. A
            ' query benefits from one of them only when it constrains that index's leading column.
            Query += " INDEX EMRPPIndex ( pp_ymd, pp_chauto, pp_plauto, pp_psauto, pp_chart, pp_dc ), "
            Query += " INDEX EMRPPIndex2 ( pp_ymd, pp_yscode, pp_base, pp_baseetc ), "
            Query += " INDEX EMRPPIndex3 ( pp_jcode, pp_saup, pp_weibgu, pp_chart, pp_ymd, pp_plauto )) "

            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, Query, DbName)

        End If
    End Sub
    ''' <summary>
    ''' Creates the table only. The composite key allows one row per yf_yscode for each yf_index
    ''' value. Because yf_index defaults to '0', rows inserted without it share that slot, and a
    ''' second such row for the same yf_yscode fails as a duplicate key.
    ''' </summary>
    Private Sub ysFormulaCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
            Query += " yf_index VARCHAR(1) NOT NULL DEFAULT '0', "
            ' yf_yscode is nine characters wide, one more than pp_yscode's eight, so a full-width
            ' code from here does not fit that column.
            Query += " yf_yscode VARCHAR(9) NOT NULL, "
            Query += " yf_fixed DOUBLE NOT NULL, "
            Query += " yf_basedose DOUBLE NOT NULL, "
            Query += " yf_formula VARCHAR(255) NOT NULL, "

            Query += " yf_etc1 VARCHAR(255) NOT NULL, "
            Query += " yf_etc2 VARCHAR(255) NOT NULL, "
            Query += " yf_etc3 VARCHAR(255) NOT NULL, "
            Query += " yf_etc4 VARCHAR(255) NOT NULL, "
            Query += " yf_etc5 VARCHAR(255) NOT NULL, "

            Query += " PRIMARY KEY ( yf_index, yf_yscode )) "

            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Query += " COMMENT = '약수가수식' "

            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub
    ''' <summary>
    ''' On an existing table this applies two upgrade steps in sequence, each guarded by its own
    ''' marker column. An old table missing both gets both in a single call; a current table gets
    ''' none. Both checks use the schema read before the first ALTER, which is enough because they
    ''' test different columns.
    ''' </summary>
    Public Sub nsIOSheetCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            '수정 2024-10-22 추가
            If FieldExist(dt, "io_in_index") = False Then
                Query = " ALTER TABLE " + DbName + "." + tbName + " "
                ' The three ADDs anchor on io_batchtime, io_in_water and io_in_fluidtime, which
                ' must already exist. Existing rows receive '0' for io_in_index from its DEFAULT,
                ' an empty string for io_in_etc and 0 for the DOUBLE io_in_fluidcc.
                Query += " ADD io_in_index VARCHAR(1) NOT NULL DEFAULT '0' AFTER io_batchtime, "
                Query += " ADD io_in_etc VARCHAR(50) NOT NULL AFTER io_in_water, "
                Query += " ADD io_in_fluidcc DOUBLE NOT NULL AFTER io_in_fluidtime "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If

            '수정 2024-11-11 추가
            If FieldExist(dt, "io_in_fluidname") = False Then
                ' The second step anchors io_in_fluidname on io_in_etccal and io_out_urinefreq on
                ' io_in_spare5. Existing rows get an empty string and 0 respectively.
                Query = " ALTER TABLE " + DbName + "." + tbName + " "
                Query += " ADD io_in_fluidname VARCHAR(50) NOT NULL AFTER io_in_etccal, "
                Query += " ADD io_out_urinefreq INTEGER NOT NULL AFTER io_in_spare5 "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If

        Else

            ' This layout already holds every column the two upgrades add, at the positions their
            ' AFTER clauses give. For example, io_in_index directly follows io_batchtime and
            ' io_out_urinefreq follows io_in_spare5, so created and upgraded tables line up.
            Query = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
            Query += " io_auto BIGINT NOT NULL AUTO_INCREMENT, "
            Query += " io_itauto BIGINT NOT NULL, "
            Query += " io_ibymd VARCHAR(8) NOT NULL, "
            Query += " io_ymd VARCHAR(8) NOT NULL, "
            Query += " io_check VARCHAR(1) NOT NULL, "
            Query += " io_saup VARCHAR(2) NOT NULL, "
            Query += " io_chart VARCHAR(8) NOT NULL, "
            ' CHAR(2) is fixed width. Shorter values are padded with spaces when stored and the
            ' padding is stripped on read, so comparisons with VARCHAR codes still match.
            Query += " io_yuhyung CHAR(2) NOT NULL, "
            Query += " io_jinchal VARCHAR(2) NOT NULL, "
            Query += " io_bscode VARCHAR(13) NOT NULL, "
            Query += " io_suname VARCHAR(50) NOT NULL, "
            Query += " io_nai VARCHAR(3) NOT NULL, "
            Query += " io_sex VARCHAR(1) NOT NULL, "
            Query += " io_jumin VARCHAR(48) NOT NULL, "
            Query += " io_ibterm INTEGER NOT NULL, "
            Query += " io_shift VARCHAR(1) NOT NULL DEFAULT '0', "
            Query += " io_time VARCHAR(20) NOT NULL, "
            Query += " io_nurse VARCHAR(50) NOT NULL, "
            Query += " io_batch VARCHAR(1) NOT NULL DEFAULT '0', "
            Query += " io_batchtime VARCHAR(20) NOT NULL, "
            Query += " io_in_index VARCHAR(1) NOT NULL DEFAULT '0', "
            Query += " io_in_dietg DOUBLE NOT NULL, "
            Query += " io_in_dietcal DOUBLE NOT NULL, "
            Query += " io_in_water DOUBLE NOT NULL, "
            Query += " io_in_etc VARCHAR(50) NOT NULL, "
            Query += " io_in_etccc DOUBLE NOT NULL, "
            Query += " io_in_etccal DOUBLE NOT NULL, "
            Query += " io_in_fluidname VARCHAR(50) NOT NULL, "
            Query += " io_in_fluidtime VARCHAR(20) NOT NULL, "
            Query += " io_in_fluidcc DOUBLE NOT NULL, "
            Query += " io_in_fluid DOUBLE NOT NULL, "
            Query += " io_in_totalcc DOUBLE NOT NULL, "
            Query += " io_in_totalcal DOUBLE NOT NULL, "
            Query += " io_in_spare1 DOUBLE NOT NULL, "
            Query += " io_in_spare2 DOUBLE NOT NULL, "
            Query += " io_in_spare3 DOUBLE NOT NULL, "
            Query += " io_in_spare4 DOUBLE NOT NULL, "
            Query += " io_in_spare5 DOUBLE NOT NULL, "
            Query += " io_out_urinefreq INTEGER NOT NULL, "
            Query += " io_out_urine DOUBLE NOT NULL, "
            Query += " io_out_stool DOUBLE NOT NULL, "
            Query += " io_out_vomit DOUBLE NOT NULL, "
            Query += " io_out_etc DOUBLE NOT NULL, "
            Query += " io_out_total DOUBLE NOT NULL, "
            Query += " io_out_spare1 DOUBLE NOT NULL, "
            Query += " io_out_spare2 DOUBLE NOT NULL, "
            Query += " io_out_spare3 DOUBLE NOT NULL, "
            Query += " io_out_spare4 DOUBLE NOT NULL, "
            Query += " io_out_spare5 DOUBLE NOT NULL, "
            Query += " io_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            Query += " io_indate VARCHAR(20) DEFAULT '', "
            Query += " io_update VARCHAR(20) DEFAULT '', "
            Query += " io_dcdate VARCHAR(20) DEFAULT '', "
            Query += " io_inuser VARCHAR(20) DEFAULT '', "
            Query += " io_upuser VARCHAR(20) DEFAULT '', "
            Query += " io_dcuser VARCHAR(20) DEFAULT '', "
            Query += " io_insign TEXT, "
            Query += " io_upsign TEXT, "
            Query += " io_dcsign TEXT, "
            Query += " io_incert TEXT, "
            Query += " io_upcert TEXT, "
            Query += " io_dccert TEXT, "
            Query += " io_etc1 VARCHAR(255) DEFAULT '', "
            Query += " io_etc2 VARCHAR(255) DEFAULT '', "
            Query += " io_etc3 VARCHAR(255) DEFAULT '', "
            Query += " io_etc4 VARCHAR(255) DEFAULT '', "
            Query += " io_etc5 VARCHAR(255) DEFAULT '', "
            Query += " PRIMARY KEY ( io_auto ), "
            ' emrioindex leads with io_itauto, for fetching rows that share one io_itauto by date
            ' and check flag. emrioindex2 leads with io_ymd then io_chart, for scans of one day
            ' per chart.
            Query += " INDEX emrioindex ( io_itauto, io_ibymd, io_ymd, io_check, io_time, io_dc ), "
            Query += " INDEX emrioindex2 ( io_ymd, io_chart, io_saup, io_yuhyung, io_jinchal, io_shift, io_time, io_batch, io_batchtime )) "

            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub
    ''' <summary>
    ''' On an existing table, drr_addcode1 is the single marker for a nine-column upgrade plus
    ''' emrdrrindex. If it is absent, all of them are added in one statement, which assumes neither
    ''' those columns nor that index exists yet.
    ''' </summary>
    Private Sub DRGReportCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            Dim tckResult = FieldExist(dt, "drr_addcode1")
            If tckResult = False Then
                Query = " ALTER TABLE " + DbName + "." + tbName + " "
                ' drr_optime anchors on drr_opymd, the same place it takes in the CREATE layout.
                Query += " ADD drr_optime VARCHAR(5) NOT NULL AFTER drr_opymd, "
                ' These eight ADDs all anchor on drr_nurse and are listed in reverse; each new one
                ' is placed directly after drr_nurse and pushes the earlier ones down. The final
                ' order is drr_nurse, drr_drgcode, drr_addcode1 to drr_addcode5, drr_weight,
                ' drr_respiration, as in the CREATE branch.
                Query += " ADD drr_respiration VARCHAR(5) NOT NULL AFTER drr_nurse, "
                Query += " ADD drr_weight VARCHAR(5) NOT NULL AFTER drr_nurse, "
                Query += " ADD drr_addcode5 VARCHAR(5) NOT NULL AFTER drr_nurse, "
                Query += " ADD drr_addcode4 VARCHAR(5) NOT NULL AFTER drr_nurse, "
                Query += " ADD drr_addcode3 VARCHAR(5) NOT NULL AFTER drr_nurse, "
                Query += " ADD drr_addcode2 VARCHAR(5) NOT NULL AFTER drr_nurse, "
                Query += " ADD drr_addcode1 VARCHAR(5) NOT NULL AFTER drr_nurse, "
                Query += " ADD drr_drgcode VARCHAR(9) NOT NULL AFTER drr_nurse, "
                ' Adding the index in the same ALTER as its columns guarantees the columns exist
                ' when it is built.
                Query += " ADD INDEX emrdrrindex ( drr_saup, drr_chart, drr_yuhyung, drr_ibymd, drr_startymd, drr_dc ) "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
        Else

            Query = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
            Query += " drr_auto BIGINT NOT NULL AUTO_INCREMENT, "
            Query += " drr_ymd VARCHAR(8) NOT NULL, "
            Query += " drr_saup VARCHAR(2) NOT NULL, "
            Query += " drr_chart VARCHAR(8) NOT NULL, "
            Query += " drr_yuhyung VARCHAR(2) NOT NULL, "
            Query += " drr_fibymd VARCHAR(8) NOT NULL, "
            Query += " drr_ibymd VARCHAR(8) NOT NULL, "
            Query += " drr_teymd VARCHAR(8) NOT NULL, "
            Query += " drr_startymd VARCHAR(8) NOT NULL, "
            Query += " drr_yoyangkiho VARCHAR(8) NOT NULL, "
            Query += " drr_suname VARCHAR(50) NOT NULL, "
            Query += " drr_sex VARCHAR(1) NOT NULL, "
            Query += " drr_nai VARCHAR(3) NOT NULL, "
            Query += " drr_jumin VARCHAR(48) NOT NULL, "
            Query += " drr_byungsil VARCHAR(15) NOT NULL, "
            Query += " drr_opymd VARCHAR(8) NOT NULL, "
            Query += " drr_optime VARCHAR(5) NOT NULL, "

            Query += " drr_skcode VARCHAR(8) NOT NULL, "
            Query += " drr_skcode1 VARCHAR(8) NOT NULL, "
            Query += " drr_skcode2 VARCHAR(8) NOT NULL, "
            Query += " drr_skcode3 VARCHAR(8) NOT NULL, "

            ' The numbered TINYINT columns hold small signed integers from -128 to 127.
            ' drr_2_1_4_1 is the one exception: a one-character string.
            Query += " drr_1_1 TINYINT NOT NULL ,"
            Query += " drr_1_1_1 TINYINT NOT NULL, "
            Query += " drr_2_1_1 TINYINT NOT NULL, "
            Query += " drr_2_1_2 TINYINT NOT NULL, "
            Query += " drr_2_1_3 TINYINT NOT NULL, "
            Query += " drr_2_1_4 TINYINT NOT NULL, "
            Query += " drr_2_1_4_1 VARCHAR(1) NOT NULL, "
            Query += " drr_2_1_4_2 TINYINT NOT NULL, "
            Query += " drr_2_2 TINYINT NOT NULL, "
            Query += " drr_2_3 TINYINT NOT NULL, "
            Query += " drr_2_3_1 TINYINT NOT NULL, "
            Query += " drr_2_3_2 TINYINT NOT NULL, "
            Query += " drr_2_4 TINYINT NOT NULL, "

            Query += " drr_3_1 TINYINT NOT NULL, "
            Query += " drr_3_1_1 TINYINT NOT NULL, "
            Query += " drr_3_2_1 TINYINT NOT NULL, "
            Query += " drr_3_2_2 TINYINT NOT NULL, "
            Query += " drr_3_2_3 TINYINT NOT NULL, "
            Query += " drr_3_2_4 TINYINT NOT NULL, "
            Query += " drr_3_2_5 TINYINT NOT NULL, "
            Query += " drr_3_2_6 TINYINT NOT NULL, "

            Query += " drr_nurse VARCHAR(20) NOT NULL, "
            Query += " drr_drgcode VARCHAR(9) NOT NULL, "
            Query += " drr_addcode1 VARCHAR(5) NOT NULL, "
            Query += " drr_addcode2 VARCHAR(5) NOT NULL, "
            Query += " drr_addcode3 VARCHAR(5) NOT NULL, "
            Query += " drr_addcode4 VARCHAR(5) NOT NULL, "
            Query += " drr_addcode5 VARCHAR(5) NOT NULL, "
            Query += " drr_weight VARCHAR(5) NOT NULL, "
            Query += " drr_respiration VARCHAR(5) NOT NULL, "

            Query += " drr_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            Query += " drr_indate VARCHAR(20) DEFAULT '', "
            Query += " drr_update VARCHAR(20) DEFAULT '', "
            Query += " drr_dcdate VARCHAR(20) DEFAULT '', "
            Query += " drr_inuser VARCHAR(20) NOT NULL, "
            Query += " drr_upuser VARCHAR(20) NOT NULL, "
            Query += " drr_dcuser VARCHAR(20) NOT NULL, "
            Query += " drr_insign MEDIUMBLOB, "
            Query += " drr_upsign MEDIUMBLOB, "
            Query += " drr_dcsign MEDIUMBLOB, "
            Query += " drr_incert TEXT, "
            Query += " drr_upcert TEXT, "
            Query += " drr_dccert TEXT, "

            Query += " drr_mt036 TEXT, "

            Query += " drr_etc1 VARCHAR(255) NOT NULL, "
            Query += " drr_etc2 VARCHAR(255) NOT NULL, "
            Query += " drr_etc3 VARCHAR(255) NOT NULL, "
            Query += " drr_etc4 VARCHAR(255) NOT NULL, "
            Query += " drr_etc5 VARCHAR(255) NOT NULL, "

            Query += " PRIMARY KEY ( drr_auto ), "
            Query += " INDEX emrdrrindex ( drr_saup, drr_chart, drr_yuhyung, drr_ibymd, drr_startymd, drr_dc )) "

            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, Query, DbName)

        End If
    End Sub
    ''' <summary>
    ''' The upgrade runs as two statements, and their order is required: di_computer must exist
    ''' before the primary key can include it.
    ''' </summary>
    Private Sub DaegiInfoCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then
            Dim tckResult = FieldExist(dt, "di_computer")
            If tckResult = False Then
                Query = " ALTER TABLE " + DbName + "." + tbName + " "
                ' FIRST puts the new column at the start. NOT NULL with no default gives every
                ' existing row an empty string, so after this step all old rows share one
                ' di_computer value.
                Query += " ADD di_computer VARCHAR(40)  NOT NULL FIRST "
                Call DB_EXECUTE(myCon, Query, DbName)

                Query = " ALTER TABLE " + DbName + "." + tbName + " "
                ' Dropping and re-adding the key in one ALTER means the table never sits without a
                ' primary key between the two steps. The new key builds only if the existing rows,
                ' which now share one di_computer, are distinct on (di_code, di_index); otherwise
                ' this statement fails.
                Query += " DROP PRIMARY KEY, "
                Query += " ADD PRIMARY KEY ( di_computer,di_code,di_index ) "
                Call DB_EXECUTE(myCon, Query, DbName)
            End If
        Else
            ' With this composite key each di_computer value can hold one row per (di_code,
            ' di_index) pair.
            Query = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
            Query += " di_computer VARCHAR(40) NOT NULL, "
            Query += " di_code VARCHAR(8) NOT NULL, "
            Query += " di_index INTEGER NOT NULL, "
            Query += " di_value1 INTEGER DEFAULT 0, "
            Query += " di_value2 TEXT, "
            Query += " PRIMARY KEY( di_computer, di_code, di_index )) "

            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Query += " COMMENT = '대기자설정' "

            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Creates the table only. nh_noticeimage is a MEDIUMBLOB, which caps each stored image at
    ''' 16,777,215 bytes.
    ''' </summary>
    Private Sub NoticeHospCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
            Query += " nh_auto BIGINT NOT NULL AUTO_INCREMENT, "
            Query += " nh_ymd VARCHAR(8) NOT NULL, "
            Query += " nh_date VARCHAR(20) NOT NULL, "
            Query += " nh_title VARCHAR(255) NOT NULL, "
            Query += " nh_notice TEXT, "
            Query += " nh_noticertf TEXT, "
            Query += " nh_noticeimage MEDIUMBLOB, "
            Query += " nh_file1 VARCHAR(255) NOT NULL, "
            Query += " nh_file2 VARCHAR(255) NOT NULL, "
            Query += " nh_file3 VARCHAR(255) NOT NULL, "
            Query += " nh_etc1 VARCHAR(255) NOT NULL, "
            Query += " nh_etc2 VARCHAR(255) NOT NULL, "
            Query += " nh_etc3 VARCHAR(255) NOT NULL, "
            Query += " PRIMARY KEY ( nh_auto ), "
            ' ncindex leads with nh_ymd, so listing notices by date or date range can use it, with
            ' nh_title as the second column.
            Query += " INDEX ncindex ( nh_ymd , nh_title )) "

            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Query += " COMMENT = '병원공지사항' "

            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Creates the table only, with no COMMENT clause. pi_seq is the primary key without
    ''' AUTO_INCREMENT, so callers must give each row a distinct pi_seq themselves.
    ''' </summary>
    Private Sub pInfoCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "

            Query += " pi_seq INTEGER NOT NULL, "
            Query += " pi_type VARCHAR(1) NOT NULL, "
            Query += " pi_name VARCHAR(255) NOT NULL, "
            Query += " pi_form VARCHAR(100) NOT NULL, "
            Query += " pi_formname VARCHAR(255) NOT NULL, "
            Query += " pi_attr1 VARCHAR(100) NOT NULL, "
            Query += " pi_attr2 VARCHAR(100) NOT NULL, "
            Query += " pi_attr3 VARCHAR(100) NOT NULL, "
            ' Each pi_attrN is paired with a one-character pi_attrtypeN and a pi_attrnameN, giving
            ' three parallel attribute slots per row.
            Query += " pi_attrtype1 VARCHAR(1) NOT NULL, "
            Query += " pi_attrtype2 VARCHAR(1) NOT NULL, "
            Query += " pi_attrtype3 VARCHAR(1) NOT NULL, "
            Query += " pi_attrname1 VARCHAR(255) NOT NULL, "
            Query += " pi_attrname2 VARCHAR(255) NOT NULL, "
            Query += " pi_attrname3 VARCHAR(255) NOT NULL, "
            Query += " pi_etc1 VARCHAR(255) NOT NULL, "
            Query += " pi_etc2 VARCHAR(255) NOT NULL, "
            Query += " pi_etc3 VARCHAR(255) NOT NULL, "
            Query += " PRIMARY KEY ( pi_seq )) "

            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub
    ''' <summary>
    ''' Creates the table only. The three-column key allows many rows per pii_piseq, told apart by
    ''' pii_attr and then pii_seq. No foreign key is declared, so the schema itself does not tie
    ''' pii_piseq to pi_seq.
    ''' </summary>
    Private Sub pInfoItemsCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "

            Query += " pii_piseq INTEGER NOT NULL, "
            Query += " pii_attr VARCHAR(100) NOT NULL, "
            Query += " pii_seq INTEGER NOT NULL, "
            Query += " pii_name VARCHAR(100) NOT NULL, "
            ' pii_min and pii_max are independent DOUBLE columns; nothing in the schema requires
            ' pii_min to be at most pii_max.
            Query += " pii_min DOUBLE NOT NULL, "
            Query += " pii_max DOUBLE NOT NULL, "
            Query += " pii_format VARCHAR(100) NOT NULL, "
            Query += " pii_forecolor VARCHAR(50) NOT NULL, "
            Query += " pii_backcolor VARCHAR(50) NOT NULL, "
            Query += " pii_etc1 VARCHAR(255) NOT NULL, "
            Query += " pii_etc2 VARCHAR(255) NOT NULL, "
            Query += " pii_etc3 VARCHAR(255) NOT NULL, "
            Query += " PRIMARY KEY ( pii_piseq, pii_attr, pii_seq )) "

            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the table only, like the counsel, formula, notice and pInfo creators; an existing
    ''' table is never altered.
    ''' </summary>
    Private Sub pStatusCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String = ""
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " + DbName + "." + tbName + " ( "
            Query += " ps_auto BIGINT NOT NULL AUTO_INCREMENT, "
            Query += " ps_index VARCHAR(10) NOT NULL, "
            Query += " ps_chart VARCHAR(8) NOT NULL, "
            Query += " ps_status VARCHAR(10) NOT NULL, "
            Query += " ps_sdate VARCHAR(20) NOT NULL, "
            Query += " ps_edate VARCHAR(20) NOT NULL, "
            Query += " ps_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            Query += " ps_indate VARCHAR(20) DEFAULT '', "
            Query += " ps_update VARCHAR(20) DEFAULT '', "
            Query += " ps_dcdate VARCHAR(20) DEFAULT '', "
            Query += " ps_inuser VARCHAR(20) NOT NULL, "
            Query += " ps_upuser VARCHAR(20) NOT NULL, "
            Query += " ps_dcuser VARCHAR(20) NOT NULL, "
            Query += " ps_insign MEDIUMBLOB, "
            Query += " ps_upsign MEDIUMBLOB, "
            Query += " ps_dcsign MEDIUMBLOB, "
            Query += " ps_incert TEXT, "
            Query += " ps_upcert TEXT, "
            Query += " ps_dccert TEXT, "
            Query += " ps_etc1 VARCHAR(255) NOT NULL, "
            Query += " ps_etc2 VARCHAR(255) NOT NULL, "
            Query += " ps_etc3 VARCHAR(255) NOT NULL, "
            Query += " PRIMARY KEY ( ps_auto ), "
            ' ncindex is also the index name in the notice table, which is allowed because index
            ' names are scoped to their table. Leading with ps_index then ps_chart, it serves
            ' lookups of one chart's rows under one ps_index value, narrowed by ps_status and
            ' dates.
            Query += " INDEX ncindex ( ps_index , ps_chart, ps_status, ps_sdate, ps_edate, ps_dc )) "

            If WSREC.DBEtc = "4" Then
                Query += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            Query += " COMMENT = '환자상태정보' "

            Call DB_EXECUTE(myCon, Query, DbName)
        End If
    End Sub
End Class
