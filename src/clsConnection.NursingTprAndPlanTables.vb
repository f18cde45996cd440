' Creates a set of MySQL tables inside the database named by the caller. Each method first reads
' the table's schema through TableSchema_SetDataTable and treats an empty result as a missing
' table. Only then does it send DDL through DB_EXECUTE. InsCreate, NtpCreate, NtpsCreate and
' NtpCodeCreate only create a missing table and leave an existing one untouched, while nsTPRCreate
' also upgrades an existing table with columns and indexes it lacks. Every CREATE statement shares
' one tail: when WSREC.DBEtc equals "4", Aria engine options are appended after the closing
' parenthesis. No foreign keys are declared, so any link between ntp, ntps and ntpc rows is kept
' by the code that writes them.
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Builds one CREATE TABLE statement and runs it only when the schema lookup returns no rows.
    ''' An existing table is never altered, so a column added to this list reaches only databases
    ''' where the table is created fresh.
    ''' </summary>
    Public Sub InsCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String = ""
        ' The row count of this schema result chooses the branch: zero rows means the table is
        ' taken to be absent.
        Dim tb As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If tb.Rows.Count = 0 Then
            ' DbName and tbName are concatenated unquoted into the DDL, so both must be plain
            ' identifiers. IF NOT EXISTS makes the statement do nothing if the table appears
            ' between the schema check and execution.
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' The server numbers ins_auto itself. ins_itauto is NOT NULL with no default, so every
            ' insert must supply it.
            SqlStr = SqlStr & " ins_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SqlStr = SqlStr & " ins_itauto BIGINT NOT NULL, "

            ' ins_ymd through ins_suname are NOT NULL with no default and must be given on insert.
            ' Most columns after them default to an empty string.
            SqlStr = SqlStr & " ins_ymd VARCHAR(8) NOT NULL, "
            SqlStr = SqlStr & " ins_chart VARCHAR(8) NOT NULL, "
            SqlStr = SqlStr & " ins_yuhyung CHAR(2) NOT NULL, "
            SqlStr = SqlStr & " ins_suname VARCHAR(50) NOT NULL, "
            SqlStr = SqlStr & " ins_check CHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ins_nai VARCHAR(3) DEFAULT '', "
            SqlStr = SqlStr & " ins_sex VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ins_jumin VARCHAR(48) DEFAULT '', "
            SqlStr = SqlStr & " ins_jinchal VARCHAR(2) DEFAULT '', "
            SqlStr = SqlStr & " ins_tel VARCHAR(13) DEFAULT '', "
            SqlStr = SqlStr & " ins_bs VARCHAR(13) DEFAULT '', "
            SqlStr = SqlStr & " ins_juso VARCHAR(100) DEFAULT '', "
            SqlStr = SqlStr & " ins_ibymd VARCHAR(13) DEFAULT '', "
            SqlStr = SqlStr & " ins_marry CHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ins_edu CHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ins_ibkyung CHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ins_ibtahos VARCHAR(50) DEFAULT '', "
            SqlStr = SqlStr & " ins_webufilm CHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ins_ibbang CHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ins_balymd VARCHAR(8) DEFAULT '', "
            ' TEXT columns here have no DEFAULT clause, so a row that omits ins_jujung stores NULL
            ' rather than the empty string its neighbours get.
            SqlStr = SqlStr & " ins_jujung TEXT, "
            SqlStr = SqlStr & " ins_tuyak CHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ins_tuyakjong VARCHAR(50) DEFAULT '', "
            SqlStr = SqlStr & " ins_kwa VARCHAR(7) DEFAULT '', "
            SqlStr = SqlStr & " ins_family CHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ins_familykwa VARCHAR(50) DEFAULT '', "
            SqlStr = SqlStr & " ins_allergy CHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ins_besul VARCHAR(4) DEFAULT '', "
            SqlStr = SqlStr & " ins_besulbojo VARCHAR(50) DEFAULT '', "
            SqlStr = SqlStr & " ins_lastbesul VARCHAR(8) DEFAULT '', "
            SqlStr = SqlStr & " ins_benyo VARCHAR(6) DEFAULT '', "
            SqlStr = SqlStr & " ins_benyofr VARCHAR(50) DEFAULT '', "
            SqlStr = SqlStr & " ins_sleep CHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ins_sleepbojo VARCHAR(50) DEFAULT '', "
            SqlStr = SqlStr & " ins_sikdan CHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ins_sikdanymd VARCHAR(8) DEFAULT '', "
            SqlStr = SqlStr & " ins_drink CHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ins_drinksu VARCHAR(20) DEFAULT '', "
            SqlStr = SqlStr & " ins_smoke CHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ins_smokesu VARCHAR(20) DEFAULT '', "
            SqlStr = SqlStr & " ins_hyulab VARCHAR(10) DEFAULT '', "
            SqlStr = SqlStr & " ins_mekbak VARCHAR(10) DEFAULT '', "
            SqlStr = SqlStr & " ins_hohb VARCHAR(10) DEFAULT '', "
            SqlStr = SqlStr & " ins_cheon VARCHAR(10) DEFAULT '', "
            SqlStr = SqlStr & " ins_height VARCHAR(10) DEFAULT '', "
            SqlStr = SqlStr & " ins_weight VARCHAR(10) DEFAULT '', "
            SqlStr = SqlStr & " ins_youngyang CHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ins_usik VARCHAR(4) DEFAULT '', "
            SqlStr = SqlStr & " ins_sojang VARCHAR(9) DEFAULT '', "
            SqlStr = SqlStr & " ins_sojangkita VARCHAR(50) DEFAULT '', "
            SqlStr = SqlStr & " ins_hojang VARCHAR(6) DEFAULT '', "
            SqlStr = SqlStr & " ins_hojangkita VARCHAR(50) DEFAULT '', "
            SqlStr = SqlStr & " ins_mabi VARCHAR(7) DEFAULT '', "
            ' Like ins_jujung, ins_hbumwi is TEXT without a default and reads back as NULL when
            ' not written.
            SqlStr = SqlStr & " ins_hbumwi TEXT, "
            SqlStr = SqlStr & " ins_bogigu VARCHAR(5) DEFAULT '', "
            SqlStr = SqlStr & " ins_bogigukita VARCHAR(50) DEFAULT '', "
            SqlStr = SqlStr & " ins_yokchang CHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ins_yokchangbu VARCHAR(50) DEFAULT '', "
            SqlStr = SqlStr & " ins_yokchangc VARCHAR(50) DEFAULT '', "
            SqlStr = SqlStr & " ins_anjun VARCHAR(6) DEFAULT '', "
            SqlStr = SqlStr & " ins_anjunkita VARCHAR(50) DEFAULT '', "

            ' ins_username and ins_etc1 to ins_etc5 form the same trailing block that every table
            ' in this file ends with.
            SqlStr = SqlStr & " ins_username VARCHAR(20) DEFAULT '', "
            SqlStr = SqlStr & " ins_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ins_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ins_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ins_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ins_etc5 VARCHAR(255) DEFAULT '', "

            ' The key and index clauses close the column list, and the extra parenthesis on the
            ' INDEX line closes the whole body. New columns must therefore go above these two
            ' lines.
            SqlStr = SqlStr & " PRIMARY KEY ( ins_auto ), "
            ' The index leads with ins_ymd. A lookup on ins_ymd, or on ins_ymd plus ins_chart, can
            ' use its leftmost prefix, but a lookup on ins_chart alone cannot.
            SqlStr = SqlStr & " INDEX ibnsindex ( ins_ymd, ins_chart, ins_yuhyung, ins_suname, ins_jumin, ins_jinchal, ins_ibymd )) "

            ' When WSREC.DBEtc is "4", the table is created with the Aria engine, page row format
            ' and Transactional=0. Any other value leaves the server's default engine. The options
            ' follow the closing parenthesis because that is where table options go in the
            ' statement.
            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            ' Runs only in the missing-table branch, so calling InsCreate again after a successful
            ' create does nothing.
            DB_EXECUTE(myCon, SqlStr, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Has two branches. For an existing table, it applies up to three independent upgrade steps,
    ''' each guarded by a check against the schema read on entry. For a missing table, it creates
    ''' the full layout, which already contains every column and index those upgrade steps add.
    ''' </summary>
    Public Sub nsTPRCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String = ""
        ' tb is read once and not refreshed after the ALTERs below, so every check in the upgrade
        ' branch sees the schema as it was on entry.
        Dim tb As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If tb.Rows.Count <> 0 Then
            ' The presence of ntpr_tintubation2 acts as the marker for this whole batch. When it
            ' exists, the entire ALTER below is skipped.
            If FieldExist(tb, "ntpr_tintubation2") = False Then
                SqlStr = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The MODIFY of ntpr_tintubation travels in the same statement as the ADDs, so one
                ' ALTER carries the whole batch.
                SqlStr = SqlStr & " MODIFY ntpr_tintubation VARCHAR(100) NOT NULL, "
                ' These columns are NOT NULL without a default, matching their declarations in the
                ' CREATE branch. Inserts therefore treat upgraded and fresh tables alike.
                SqlStr = SqlStr & " ADD ntpr_stooltimes1 VARCHAR(10) NOT NULL, "
                SqlStr = SqlStr & " ADD ntpr_stooltimes2 VARCHAR(10) NOT NULL, "
                SqlStr = SqlStr & " ADD ntpr_stooltimes3 VARCHAR(10) NOT NULL, "
                SqlStr = SqlStr & " ADD ntpr_tintubation2 VARCHAR(100) NOT NULL, "
                SqlStr = SqlStr & " ADD ntpr_tintubation3 VARCHAR(100) NOT NULL, "
                SqlStr = SqlStr & " ADD ntpr_tintubation4 VARCHAR(100) NOT NULL, "
                SqlStr = SqlStr & " ADD ntpr_lintubation1 VARCHAR(100) NOT NULL, "
                SqlStr = SqlStr & " ADD ntpr_lintubation2 VARCHAR(100) NOT NULL, "
                SqlStr = SqlStr & " ADD ntpr_lintubation3 VARCHAR(100) NOT NULL, "
                SqlStr = SqlStr & " ADD ntpr_lintubation4 VARCHAR(100) NOT NULL, "
                SqlStr = SqlStr & " ADD ntpr_cintubation1 VARCHAR(100) NOT NULL, "
                SqlStr = SqlStr & " ADD ntpr_cintubation2 VARCHAR(100) NOT NULL, "
                SqlStr = SqlStr & " ADD ntpr_cintubation3 VARCHAR(100) NOT NULL, "
                SqlStr = SqlStr & " ADD ntpr_cintubation4 VARCHAR(100) NOT NULL, "
                SqlStr = SqlStr & " ADD ntpr_foley1 VARCHAR(100) NOT NULL, "
                SqlStr = SqlStr & " ADD ntpr_foley2 VARCHAR(100) NOT NULL, "
                SqlStr = SqlStr & " ADD ntpr_foley3 VARCHAR(100) NOT NULL, "
                ' The last ADD has no trailing comma because it ends the statement; adding one
                ' would make the ALTER fail to parse.
                SqlStr = SqlStr & " ADD ntpr_foley4 VARCHAR(100) NOT NULL "

                DB_EXECUTE(myCon, SqlStr, DbName)
            End If
            ' The guard tests ntprindex2, not ibnsindex. The DROP below therefore runs only
            ' together with the ADD, and neither runs once ntprindex2 exists.
            If IndexExist(tb, "ntprindex2") = False Then
                SqlStr = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Column order is chart, ibymd, ymd, check, gubun. Lookups by chart, by chart plus
                ' ibymd, or by a longer leading run of these columns can use the index.
                SqlStr = SqlStr & " ADD INDEX ntprindex2 ( ntpr_chart, ntpr_ibymd, ntpr_ymd, ntpr_check, ntpr_gubun ) "
                DB_EXECUTE(myCon, SqlStr, DbName)
                ' The new index is added first, and ibnsindex is dropped in a separate, later
                ' statement.
                SqlStr = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlStr = SqlStr & " DROP INDEX ibnsindex "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If
            ' Checked independently of ntprindex2, so a table that already has ntprindex2 still
            ' gains ntprindex3 here.
            If IndexExist(tb, "ntprindex3") = False Then
                SqlStr = " ALTER TABLE " & DbName & "." & tbName & " "
                ' This two-column index serves lookups by chart and ymd together. In ntprindex2,
                ' ntpr_ibymd sits between those two columns.
                SqlStr = SqlStr & " ADD INDEX ntprindex3 ( ntpr_chart, ntpr_ymd ) "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If

        Else
            ' On a fresh table, every ntpr column is NOT NULL with no default. An INSERT must
            ' therefore list all of them except ntpr_auto.
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr = SqlStr & " ntpr_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SqlStr = SqlStr & " ntpr_itauto BIGINT NOT NULL, "
            SqlStr = SqlStr & " ntpr_ibymd VARCHAR(8) NOT NULL, "
            SqlStr = SqlStr & " ntpr_ymd VARCHAR(8) NOT NULL, "
            SqlStr = SqlStr & " ntpr_check VARCHAR(1) NOT NULL, "
            SqlStr = SqlStr & " ntpr_gubun VARCHAR(1) NOT NULL, "
            SqlStr = SqlStr & " ntpr_saup VARCHAR(2) NOT NULL, "
            SqlStr = SqlStr & " ntpr_chart VARCHAR(8) NOT NULL, "
            SqlStr = SqlStr & " ntpr_yuhyung CHAR(2) NOT NULL, "
            SqlStr = SqlStr & " ntpr_jinchal VARCHAR(2) NOT NULL, "
            SqlStr = SqlStr & " ntpr_bscode VARCHAR(13) NOT NULL, "
            SqlStr = SqlStr & " ntpr_suname VARCHAR(50) NOT NULL, "
            SqlStr = SqlStr & " ntpr_nai VARCHAR(3) NOT NULL, "
            SqlStr = SqlStr & " ntpr_sex VARCHAR(1) NOT NULL, "
            SqlStr = SqlStr & " ntpr_jumin VARCHAR(48) NOT NULL, "
            ' ntpr_ibterm is the only INTEGER column besides the BIGINT keys; every measurement
            ' below is stored as text.
            SqlStr = SqlStr & " ntpr_ibterm INTEGER NOT NULL, "
            SqlStr = SqlStr & " ntpr_tel VARCHAR(13) NOT NULL, "
            SqlStr = SqlStr & " ntpr_juso VARCHAR(100) NOT NULL, "
            ' Temperature, pulse, respire, bplow, bphigh and glucose each have four numbered
            ' VARCHAR(4) slots. A five-character value such as 36.55 does not fit.
            SqlStr = SqlStr & " ntpr_temperature1 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_temperature2 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_temperature3 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_temperature4 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_pulse1 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_pulse2 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_pulse3 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_pulse4 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_respire1 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_respire2 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_respire3 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_respire4 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_bplow1 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_bplow2 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_bplow3 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_bplow4 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_bphigh1 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_bphigh2 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_bphigh3 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_bphigh4 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_glucose1 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_glucose2 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_glucose3 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_glucose4 VARCHAR(4) NOT NULL, "
            ' The oral-to-totaloutput groups have three numbered slots instead of four. oral
            ' through drainage are VARCHAR(10), while totaloutput is VARCHAR(4).
            SqlStr = SqlStr & " ntpr_oral1 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_oral2 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_oral3 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_parenteral1 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_parenteral2 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_parenteral3 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_totalintake1 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_totalintake2 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_totalintake3 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_urine1 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_urine2 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_urine3 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_stool1 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_stool2 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_stool3 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_drainage1 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_drainage2 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_drainage3 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_totaloutput1 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_totaloutput2 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_totaloutput3 VARCHAR(4) NOT NULL, "
            ' fluid and mixed allow 255 characters per slot, the same width as the erorder,
            ' nursesign and etc columns.
            SqlStr = SqlStr & " ntpr_fluid1 VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " ntpr_fluid2 VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " ntpr_fluid3 VARCHAR(255) NOT NULL, "

            SqlStr = SqlStr & " ntpr_mixed1 VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " ntpr_mixed2 VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " ntpr_mixed3 VARCHAR(255) NOT NULL, "

            SqlStr = SqlStr & " ntpr_breakfirst1 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_breakfirst2 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_breakfirst3 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_lunch1 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_lunch2 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_lunch3 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_dinner1 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_dinner2 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_dinner3 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_tube1 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_tube2 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_tube3 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_tubefeeding1 VARCHAR(60) NOT NULL, "
            SqlStr = SqlStr & " ntpr_tubefeeding2 VARCHAR(60) NOT NULL, "
            SqlStr = SqlStr & " ntpr_tubefeeding3 VARCHAR(60) NOT NULL, "
            ' The cpr, oxygen and artificial columns here are single values, not numbered slots.
            SqlStr = SqlStr & " ntpr_cprstart VARCHAR(20) NOT NULL, "
            SqlStr = SqlStr & " ntpr_cprend VARCHAR(20) NOT NULL, "
            SqlStr = SqlStr & " ntpr_oxygenkeep VARCHAR(20) NOT NULL, "
            SqlStr = SqlStr & " ntpr_oxygenout VARCHAR(20) NOT NULL, "
            SqlStr = SqlStr & " ntpr_oxygen VARCHAR(20) NOT NULL, "
            SqlStr = SqlStr & " ntpr_artificialkeep VARCHAR(20) NOT NULL, "
            SqlStr = SqlStr & " ntpr_artificialout VARCHAR(20) NOT NULL, "
            ' ntpr_tintubation is the unnumbered first slot of a group whose slots 2 to 4 are
            ' declared further down. Its width is the one the upgrade branch's MODIFY restates.
            SqlStr = SqlStr & " ntpr_tintubation VARCHAR(100) NOT NULL, "
            SqlStr = SqlStr & " ntpr_erorder1 VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " ntpr_erorder2 VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " ntpr_erorder3 VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " ntpr_erorder4 VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " ntpr_nursesign1 VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " ntpr_nursesign2 VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " ntpr_nursesign3 VARCHAR(255) NOT NULL, "

            ' These trailing columns mirror those of the other tables. Here they are NOT NULL
            ' without a default, whereas the ins, ntp, ntps and ntpc versions default to an empty
            ' string.
            SqlStr = SqlStr & " ntpr_username VARCHAR(20) NOT NULL, "
            SqlStr = SqlStr & " ntpr_etc1 VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " ntpr_etc2 VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " ntpr_etc3 VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " ntpr_etc4 VARCHAR(255) NOT NULL, "
            SqlStr = SqlStr & " ntpr_etc5 VARCHAR(255) NOT NULL, "

            SqlStr = SqlStr & " ntpr_glucosetime1 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_glucosetime2 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_glucosetime3 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_glucosetime4 VARCHAR(10) NOT NULL, "

            SqlStr = SqlStr & " ntpr_insulin1 VARCHAR(20) NOT NULL, "
            SqlStr = SqlStr & " ntpr_insulin2 VARCHAR(20) NOT NULL, "
            SqlStr = SqlStr & " ntpr_insulin3 VARCHAR(20) NOT NULL, "
            SqlStr = SqlStr & " ntpr_insulin4 VARCHAR(20) NOT NULL, "

            SqlStr = SqlStr & " ntpr_insulintime1 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_insulintime2 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_insulintime3 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_insulintime4 VARCHAR(10) NOT NULL, "

            ' ntpr_oxygen1 to ntpr_oxygen3 are separate from the single ntpr_oxygen column
            ' declared earlier; both exist in every row.
            SqlStr = SqlStr & " ntpr_oxygen1 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_oxygen2 VARCHAR(4) NOT NULL, "
            SqlStr = SqlStr & " ntpr_oxygen3 VARCHAR(4) NOT NULL, "

            SqlStr = SqlStr & " ntpr_vstime1 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_vstime2 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_vstime3 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_vstime4 VARCHAR(10) NOT NULL, "

            SqlStr = SqlStr & " ntpr_ninsulin1 VARCHAR(60) NOT NULL, "
            SqlStr = SqlStr & " ntpr_ninsulin2 VARCHAR(60) NOT NULL, "
            SqlStr = SqlStr & " ntpr_ninsulin3 VARCHAR(60) NOT NULL, "
            SqlStr = SqlStr & " ntpr_ninsulin4 VARCHAR(60) NOT NULL, "

            SqlStr = SqlStr & " ntpr_ekgstart VARCHAR(60) NOT NULL, "
            SqlStr = SqlStr & " ntpr_ekgend VARCHAR(60) NOT NULL, "
            SqlStr = SqlStr & " ntpr_ekgspo2 VARCHAR(60) NOT NULL, "

            ' From here to ntpr_foley4, the columns are exactly those the upgrade ALTER adds, so
            ' created and upgraded tables share this set.
            SqlStr = SqlStr & " ntpr_stooltimes1 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_stooltimes2 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_stooltimes3 VARCHAR(10) NOT NULL, "
            SqlStr = SqlStr & " ntpr_tintubation2 VARCHAR(100) NOT NULL, "
            SqlStr = SqlStr & " ntpr_tintubation3 VARCHAR(100) NOT NULL, "
            SqlStr = SqlStr & " ntpr_tintubation4 VARCHAR(100) NOT NULL, "
            SqlStr = SqlStr & " ntpr_lintubation1 VARCHAR(100) NOT NULL, "
            SqlStr = SqlStr & " ntpr_lintubation2 VARCHAR(100) NOT NULL, "
            SqlStr = SqlStr & " ntpr_lintubation3 VARCHAR(100) NOT NULL, "
            SqlStr = SqlStr & " ntpr_lintubation4 VARCHAR(100) NOT NULL, "
            SqlStr = SqlStr & " ntpr_cintubation1 VARCHAR(100) NOT NULL, "
            SqlStr = SqlStr & " ntpr_cintubation2 VARCHAR(100) NOT NULL, "
            SqlStr = SqlStr & " ntpr_cintubation3 VARCHAR(100) NOT NULL, "
            SqlStr = SqlStr & " ntpr_cintubation4 VARCHAR(100) NOT NULL, "
            SqlStr = SqlStr & " ntpr_foley1 VARCHAR(100) NOT NULL, "
            SqlStr = SqlStr & " ntpr_foley2 VARCHAR(100) NOT NULL, "
            SqlStr = SqlStr & " ntpr_foley3 VARCHAR(100) NOT NULL, "
            SqlStr = SqlStr & " ntpr_foley4 VARCHAR(100) NOT NULL, "


            ' The parenthesis after ntprindex3 ends the body, so new columns go above the PRIMARY
            ' KEY line.
            SqlStr = SqlStr & " PRIMARY KEY ( ntpr_auto ), "
            ' ntprindex exists only on tables created here; the upgrade branch neither checks for
            ' it nor adds it. It leads with ntpr_saup, so a lookup by chart alone cannot use it.
            SqlStr = SqlStr & " INDEX ntprindex ( ntpr_saup, ntpr_chart, ntpr_yuhyung, ntpr_jinchal, ntpr_suname, ntpr_jumin ), "
            SqlStr = SqlStr & " INDEX ntprindex2 ( ntpr_chart, ntpr_ibymd, ntpr_ymd, ntpr_check, ntpr_gubun ), "
            SqlStr = SqlStr & " INDEX ntprindex3 ( ntpr_chart, ntpr_ymd ) ) "

            ' Same Aria engine tail as the other creators.
            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            ' Reached only when the table is missing; the upgrade branch executes its own ALTERs
            ' instead.
            DB_EXECUTE(myCon, SqlStr, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Like InsCreate, this creates the table only when the schema lookup is empty and never alters
    ''' an existing one. ntp_itauto, ntp_ymd, ntp_shift, ntp_chart, ntp_yuhyung and ntp_suname must
    ''' be supplied. Every other column defaults to an empty string except ntp_nursesign.
    ''' </summary>
    Public Sub NtpCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String = ""
        Dim tb As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If tb.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr = SqlStr & " ntp_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SqlStr = SqlStr & " ntp_itauto BIGINT NOT NULL, "
            SqlStr = SqlStr & " ntp_ibymd VARCHAR(8) DEFAULT '', "
            SqlStr = SqlStr & " ntp_ymd VARCHAR(8) NOT NULL, "
            SqlStr = SqlStr & " ntp_shift VARCHAR(1) NOT NULL, "
            SqlStr = SqlStr & " ntp_saup VARCHAR(2) DEFAULT '', "
            SqlStr = SqlStr & " ntp_chart VARCHAR(8) NOT NULL, "
            SqlStr = SqlStr & " ntp_yuhyung CHAR(2) NOT NULL, "
            SqlStr = SqlStr & " ntp_suname VARCHAR(50) NOT NULL, "
            SqlStr = SqlStr & " ntp_check CHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ntp_nai VARCHAR(3) DEFAULT '', "
            SqlStr = SqlStr & " ntp_sex VARCHAR(1) DEFAULT '', "
            SqlStr = SqlStr & " ntp_jumin VARCHAR(48) DEFAULT '', "
            SqlStr = SqlStr & " ntp_jinchal VARCHAR(2) DEFAULT '', "
            SqlStr = SqlStr & " ntp_tel VARCHAR(13) DEFAULT '', "
            SqlStr = SqlStr & " ntp_juso VARCHAR(100) DEFAULT '', "
            SqlStr = SqlStr & " ntp_bscode VARCHAR(13) DEFAULT '', "
            SqlStr = SqlStr & " ntp_nurse VARCHAR(255) DEFAULT '', "
            ' ntp_nursesign is MEDIUMBLOB, the only binary column in this file. It takes raw bytes
            ' up to the MEDIUMBLOB limit of 16,777,215 and reads back NULL when not written.
            SqlStr = SqlStr & " ntp_nursesign MEDIUMBLOB, "
            SqlStr = SqlStr & " ntp_username VARCHAR(20) DEFAULT '', "
            SqlStr = SqlStr & " ntp_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ntp_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ntp_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ntp_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ntp_etc5 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " PRIMARY KEY ( ntp_auto ), "
            ' The name ibnsindex is also used by InsCreate and NtpsCreate. Index names are scoped
            ' per table, so they do not collide.
            SqlStr = SqlStr & " INDEX ibnsindex ( ntp_ymd, ntp_saup, ntp_chart, ntp_yuhyung, ntp_suname, ntp_jumin )) "

            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SqlStr, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the table only when absent. Besides ntps_ntpauto and ntps_shift, a row repeats the
    ''' ntpc column set (section, sectionname, code, myung, feedback, yscode, ysmyung) under ntps_
    ''' names, plus ntps_ntpcdup and ntps_ntpccount. A row can therefore hold those values itself
    ''' rather than reading them from the ntpc table.
    ''' </summary>
    Public Sub NtpsCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String = ""
        Dim tb As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If tb.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr = SqlStr & " ntps_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SqlStr = SqlStr & " ntps_ntpauto BIGINT NOT NULL, "
            SqlStr = SqlStr & " ntps_shift VARCHAR(1) NOT NULL, "
            ' ntps_dup is NOT NULL with no default and is the third index column, so inserts must
            ' supply it.
            SqlStr = SqlStr & " ntps_dup INTEGER NOT NULL, "
            ' ntps_check and ntps_feedback default to the string '0', not to an empty string, so a
            ' row that omits them reads '0'.
            SqlStr = SqlStr & " ntps_check VARCHAR(1) DEFAULT '0', "
            SqlStr = SqlStr & " ntps_time VARCHAR(6) DEFAULT '', "
            SqlStr = SqlStr & " ntps_section VARCHAR(2) DEFAULT '', "
            ' ntps_ntpcdup, ntps_ntpccount and ntps_jyauto default to numeric 0 rather than an
            ' empty string.
            SqlStr = SqlStr & " ntps_ntpcdup INTEGER DEFAULT 0, "
            SqlStr = SqlStr & " ntps_sectionname VARCHAR(80) DEFAULT '', "
            SqlStr = SqlStr & " ntps_code VARCHAR(8) DEFAULT '', "
            SqlStr = SqlStr & " ntps_myung VARCHAR(80) DEFAULT '', "
            SqlStr = SqlStr & " ntps_feedback VARCHAR(1) DEFAULT '0', "
            SqlStr = SqlStr & " ntps_yscode VARCHAR(8) DEFAULT '', "
            SqlStr = SqlStr & " ntps_ysmyung VARCHAR(80) DEFAULT '', "

            SqlStr = SqlStr & " ntps_ntpccount INTEGER DEFAULT 0, "
            SqlStr = SqlStr & " ntps_jyauto BIGINT DEFAULT 0, "

            SqlStr = SqlStr & " ntps_username VARCHAR(20) DEFAULT '', "
            SqlStr = SqlStr & " ntps_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ntps_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ntps_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ntps_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ntps_etc5 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " PRIMARY KEY ( ntps_auto ), "
            ' A query by ntps_ntpauto alone, or by ntpauto and shift, can use this index. A query
            ' by ntps_shift alone cannot.
            SqlStr = SqlStr & " INDEX ibnsindex ( ntps_ntpauto, ntps_shift, ntps_dup, ntps_check )) "

            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, SqlStr, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Creates the table only when absent and has no auto-increment column. Rows are identified by
    ''' the pair ntpc_section and ntpc_dup, so ('01', 1) and ('02', 1) can coexist, but a second
    ''' ('01', 1) fails with a duplicate-key error.
    ''' </summary>
    Public Sub NtpCodeCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlStr As String = ""
        Dim tb As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If tb.Rows.Count = 0 Then
            SqlStr = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlStr = SqlStr & " ntpc_section VARCHAR(2) NOT NULL, "
            SqlStr = SqlStr & " ntpc_dup INTEGER NOT NULL, "
            SqlStr = SqlStr & " ntpc_sectionname VARCHAR(80) DEFAULT '', "
            SqlStr = SqlStr & " ntpc_code VARCHAR(8) DEFAULT '', "
            SqlStr = SqlStr & " ntpc_myung VARCHAR(80) DEFAULT '', "
            ' ntpc_feedback defaults to the string '0', the same default ntps_feedback uses.
            SqlStr = SqlStr & " ntpc_feedback VARCHAR(1) DEFAULT '0', "
            SqlStr = SqlStr & " ntpc_yscode VARCHAR(8) DEFAULT '', "
            SqlStr = SqlStr & " ntpc_ysmyung VARCHAR(80) DEFAULT '', "
            SqlStr = SqlStr & " ntpc_count INTEGER DEFAULT 0, "

            SqlStr = SqlStr & " ntpc_username VARCHAR(20) DEFAULT '', "
            SqlStr = SqlStr & " ntpc_etc1 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ntpc_etc2 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ntpc_etc3 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ntpc_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr = SqlStr & " ntpc_etc5 VARCHAR(255) DEFAULT '', "
            ' This composite primary key is the table's only index, so lookups that do not start
            ' with ntpc_section scan the table.
            SqlStr = SqlStr & " PRIMARY KEY ( ntpc_section, ntpc_dup )) "

            ' Same Aria engine tail as the other creators.
            If WSREC.DBEtc = "4" Then
                SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            ' Executed only when the table was missing; an existing table is never changed by this
            ' method.
            DB_EXECUTE(myCon, SqlStr, DbName)
        End If

    End Sub

End Class
