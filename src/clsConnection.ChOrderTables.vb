' Creates or upgrades MySQL tables for several order and record tables. Each private routine asks
' TableSchema_SetDataTable for the current schema of DbName.tbName and treats zero rows as a
' missing table. It then either sends one CREATE TABLE or applies ALTER TABLE steps gated by
' FieldExist, FieldTypeExist and IndexExist. Every statement goes through DB_EXECUTE on the
' caller's open connection, and the schema is read once per routine, so later checks in the same
' call see the table as it was before any ALTER ran. When WSREC.DBEtc is "4", each CREATE adds
' Aria engine options; three routines only create and never alter an existing table.
Partial Public Class clsConnection

    ''' <summary>
    ''' Builds the ibwhakin_ table when it is missing, or adds the enctype column and widens
    ''' ibwhakin_sujumin when an existing table lacks enctype.
    ''' </summary>
    Private Sub ibWhakinCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim iDt As DataTable
        Dim qrystr As String

        Query = ""

        ' The schema is read once: zero rows leads to the CREATE, and any other count leads to the
        ' upgrade check.
        iDt = TableSchema_SetDataTable(myCon, DbName, tbName)

        If iDt.Rows.Count = 0 Then
            ' IF NOT EXISTS keeps the CREATE from failing if the table exists even though the
            ' schema lookup returned no rows.
            Query = "CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' ibwhakin_num is the only NOT NULL column and the primary key, so every insert must
            ' supply a distinct value of up to 10 characters.
            Query = Query & " ibwhakin_num VARCHAR(10) NOT NULL, "
            Query = Query & " ibwhakin_chartnum VARCHAR(8) DEFAULT '', "
            Query = Query & " ibwhakin_ymd VARCHAR(8) DEFAULT '', "
            Query = Query & " ibwhakin_saupkiho VARCHAR(2) DEFAULT '', "
            Query = Query & " ibwhakin_suname VARCHAR(50) DEFAULT '', "
            ' New tables get enctype below, so the Else branch, which runs only when enctype is
            ' absent, never reaches them: sujumin is made 48 wide here, as it sets.
            Query = Query & " ibwhakin_sujumin VARCHAR(48) DEFAULT '', "
            Query = Query & " ibwhakin_sutel VARCHAR(15) DEFAULT '', "
            Query = Query & " ibwhakin_supost VARCHAR(6) DEFAULT '', "
            Query = Query & " ibwhakin_subunji VARCHAR(100) DEFAULT '', "
            Query = Query & " ibwhakin_check VARCHAR(1) DEFAULT '', "
            ' The TEXT columns carry no DEFAULT clause, unlike the VARCHAR columns around them, so
            ' they hold NULL when an insert omits them.
            Query = Query & " ibwhakin_byongname TEXT, "
            Query = Query & " ibwhakin_chiryo TEXT, "
            Query = Query & " ibwhakin_fromib VARCHAR(8) DEFAULT '', "
            Query = Query & " ibwhakin_toib VARCHAR(8) DEFAULT '', "
            Query = Query & " ibwhakin_fromtong VARCHAR(8) DEFAULT '', "
            Query = Query & " ibwhakin_totong VARCHAR(8) DEFAULT '', "
            Query = Query & " ibwhakin_bigo VARCHAR(240) DEFAULT '', "
            Query = Query & " ibwhakin_gubun VARCHAR(1) DEFAULT '', "
            Query = Query & " ibwhakin_balhang VARCHAR(8) DEFAULT '', "
            Query = Query & " ibwhakin_meonheo VARCHAR(10) DEFAULT '', "
            Query = Query & " ibwhakin_doctorname VARCHAR(10) DEFAULT '', "
            Query = Query & " ibwhakin_username VARCHAR(20) DEFAULT '', "
            Query = Query & " ibwhakin_yuhyung VARCHAR(2) DEFAULT '', "
            Query = Query & " ibwhakin_skcode1 VARCHAR(10) DEFAULT '', "
            Query = Query & " ibwhakin_skcode2 VARCHAR(10) DEFAULT '', "
            Query = Query & " ibwhakin_skcode3 VARCHAR(10) DEFAULT '', "
            Query = Query & " ibwhakin_skcode4 VARCHAR(10) DEFAULT '', "
            Query = Query & " ibwhakin_skcode5 VARCHAR(10) DEFAULT '', "
            Query = Query & " ibwhakin_skcode6 VARCHAR(10) DEFAULT '', "
            Query = Query & " ibwhakin_skcode7 VARCHAR(10) DEFAULT '', "
            Query = Query & " ibwhakin_skcode8 VARCHAR(10) DEFAULT '', "
            Query = Query & " ibwhakin_skcode9 VARCHAR(10) DEFAULT '', "
            Query = Query & " ibwhakin_skcode10 VARCHAR(10) DEFAULT '', "
            ' Rows inserted without naming enctype get 'Y' from this default.
            Query = Query & " ibwhakin_enctype VARCHAR(1) DEFAULT 'Y', "
            Query = Query & " PRIMARY KEY ( ibwhakin_num ), "
            ' The secondary index is literally named name; it leads with the primary key column,
            ' followed by ibwhakin_chartnum.
            Query = Query & " INDEX name ( ibwhakin_num, ibwhakin_chartnum )) "
            ' Only the value "4" adds the Aria engine options; any other value leaves the engine
            ' to the server default.
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            qrystr = Query
            DB_EXECUTE(myCon, qrystr, DbName)
        Else
            ' ibwhakin_enctype is the marker for this upgrade: once the column exists, every later
            ' call skips the ALTER.
            If Not FieldExist(iDt, "ibwhakin_enctype") Then
                ' Unlike the CREATE, this statement names the table without DbName, so MySQL
                ' resolves it against the connection's current database.
                Query = " ALTER TABLE " & tbName & " "
                ' Adding the column with DEFAULT 'Y' fills every existing row with 'Y' in the same
                ' statement.
                Query = Query & " ADD ibwhakin_enctype VARCHAR(1) DEFAULT 'Y', "
                ' MODIFY replaces the whole column definition, so afterwards only what is written
                ' here holds (width 48, NOT NULL); any attribute that must stay has to be restated
                ' in this clause.
                Query = Query & " MODIFY ibwhakin_sujumin VARCHAR(48) NOT NULL "
                qrystr = Query
                DB_EXECUTE(myCon, qrystr, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the table with unprefixed columns such as num, chartnum, hostjumin and ilsu, or
    ''' upgrades an existing one in two independent steps: widening juso and adding enctype.
    ''' </summary>
    Private Sub IlsuOrderCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim qrystr As String
        Query = ""
        Dim iDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If iDt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' num is the only NOT NULL column and the primary key, so each insert must supply a
            ' distinct value of up to 9 characters.
            Query = Query & " num VARCHAR(9) NOT NULL, "
            Query = Query & " chartnum VARCHAR(8) DEFAULT '', "
            Query = Query & " saupkiho VARCHAR(2) DEFAULT '', "
            Query = Query & " hostname VARCHAR(10) DEFAULT '', "
            Query = Query & " hostjumin VARCHAR(48) DEFAULT '', "
            Query = Query & " suname VARCHAR(50) DEFAULT '', "
            Query = Query & " sujumin VARCHAR(48) DEFAULT '', "
            Query = Query & " juso VARCHAR(255) DEFAULT '', "
            Query = Query & " gubun VARCHAR(1) DEFAULT '', "
            Query = Query & " byungmyung VARCHAR(40) DEFAULT '', "
            Query = Query & " jinryonal VARCHAR(8) DEFAULT '', "
            ' ilsu is the only integer column and has no default, so rows inserted without it hold
            ' NULL.
            Query = Query & " ilsu INTEGER, "
            Query = Query & " jungsang TEXT, "
            Query = Query & " sayu TEXT, "
            Query = Query & " doctorname VARCHAR(10) DEFAULT '', "
            Query = Query & " meonheo VARCHAR(10) DEFAULT '', "
            Query = Query & " sinchungnal VARCHAR(8) DEFAULT '', "
            Query = Query & " sinchungin VARCHAR(10) DEFAULT '', "
            Query = Query & " gigwanmyung VARCHAR(20) DEFAULT '', "
            Query = Query & " deapyo VARCHAR(10) DEFAULT '', "
            Query = Query & " gigwanjuso VARCHAR(40) DEFAULT '', "
            Query = Query & " username VARCHAR(20) DEFAULT '', "
            ' New tables get enctype here, so the upgrade below, which runs only when enctype is
            ' absent, never reaches them: hostjumin and sujumin are made 48 wide above, as it sets.
            Query = Query & " enctype VARCHAR(1) DEFAULT 'Y', "
            Query = Query & " PRIMARY KEY ( num ), "
            Query = Query & " INDEX name ( num, chartnum )) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            qrystr = Query
            DB_EXECUTE(myCon, qrystr, DbName)
        Else
            ' FieldTypeExist compares juso against the type text "VARCHAR(255)". Any other
            ' recorded type, for instance VARCHAR(100), triggers the MODIFY, which restates the
            ' empty-string default so it is kept.
            If Not FieldTypeExist(iDt, "juso", "VARCHAR(255)") Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " MODIFY juso VARCHAR(255) DEFAULT '' "
                qrystr = Query
                DB_EXECUTE(myCon, qrystr, DbName)
            End If

            ' This check does not depend on the juso step, so one call may apply both upgrades,
            ' one of them or neither.
            If Not FieldExist(iDt, "enctype") Then
                ' This ALTER names only tbName, while the juso ALTER above qualifies it with
                ' DbName, so this one acts on the connection's current database.
                Query = " ALTER TABLE " & tbName & " "
                Query = Query & " ADD enctype VARCHAR(1) DEFAULT 'Y', "
                ' hostjumin and sujumin are set to width 48 and NOT NULL in the same statement
                ' that adds enctype, so existing rows are marked 'Y' and both columns change
                ' together.
                Query = Query & " MODIFY hostjumin VARCHAR(48) NOT NULL, "
                Query = Query & " MODIFY sujumin VARCHAR(48) NOT NULL "
                qrystr = Query
                DB_EXECUTE(myCon, qrystr, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the chprt_ table only when the schema lookup finds nothing; an existing table is
    ''' left as it is, whatever its columns.
    ''' </summary>
    Private Sub ChPrtCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim qrystr As String

        Query = ""

        Dim iDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If iDt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " chprt_saup VARCHAR(2) NOT NULL, "
            Query = Query & " chprt_weibgu VARCHAR(1) NOT NULL, "
            Query = Query & " chprt_chart VARCHAR(8) NOT NULL, "
            Query = Query & " chprt_yuhyung VARCHAR(2) NOT NULL, "
            Query = Query & " chprt_jinchal VARCHAR(2) NOT NULL, "
            Query = Query & " chprt_ymd VARCHAR(8) NOT NULL, "
            Query = Query & " chprt_gubun VARCHAR(2) NOT NULL, "
            Query = Query & " chprt_dup INTEGER NOT NULL, "
            Query = Query & " chprt_yscode VARCHAR(8) DEFAULT '', "
            Query = Query & " chprt_chk VARCHAR(1) DEFAULT '', "
            Query = Query & " chprt_myung VARCHAR(60) DEFAULT '', "
            Query = Query & " chprt_ilto VARCHAR(8) DEFAULT '', "
            Query = Query & " chprt_chongto VARCHAR(3) DEFAULT '', "
            Query = Query & " chprt_haesu VARCHAR(1) DEFAULT '', "
            Query = Query & " chprt_chamgo VARCHAR(60) DEFAULT '', "
            Query = Query & " chprt_suname VARCHAR(50) DEFAULT '', "
            Query = Query & " chprt_jumin VARCHAR(48) DEFAULT '', "
            Query = Query & " chprt_kwamok VARCHAR(20) DEFAULT '', "
            Query = Query & " chprt_bscode VARCHAR(9) DEFAULT '', "
            Query = Query & " chprt_etc1 VARCHAR(100) DEFAULT '', "
            Query = Query & " chprt_etc2 VARCHAR(100) DEFAULT '', "
            Query = Query & " chprt_etc3 VARCHAR(100) DEFAULT '', "
            Query = Query & " chprt_etc4 VARCHAR(100) DEFAULT '', "
            Query = Query & " chprt_etc5 VARCHAR(100) DEFAULT '', "
            ' The eight NOT NULL columns form the primary key. chprt_dup lets rows that agree on
            ' the other seven values coexist; a second row matching all eight is rejected as a
            ' duplicate key.
            Query = Query & " PRIMARY KEY ( chprt_saup, chprt_weibgu, chprt_chart, chprt_yuhyung, chprt_jinchal, chprt_ymd, chprt_dup, chprt_gubun ), "
            ' ChIndex leads with chprt_chart and chprt_ymd, so lookups by chart and date can use
            ' it without the leading chprt_saup that the primary key needs.
            Query = Query & " INDEX ChIndex ( chprt_chart, chprt_ymd, chprt_gubun, chprt_weibgu ))  "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            qrystr = Query
            DB_EXECUTE(myCon, qrystr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates a chprt_ table like the one above, but without chprt_ymd and chprt_chk and without a
    ''' secondary index; it only creates and never alters.
    ''' </summary>
    Private Sub ChPrt1Create(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim qrystr As String

        Query = ""

        Dim iDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If iDt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " chprt_saup VARCHAR(2) NOT NULL, "
            Query = Query & " chprt_weibgu VARCHAR(1) NOT NULL, "
            Query = Query & " chprt_chart VARCHAR(8) NOT NULL, "
            Query = Query & " chprt_yuhyung VARCHAR(2) NOT NULL, "
            Query = Query & " chprt_jinchal VARCHAR(2) NOT NULL, "
            Query = Query & " chprt_gubun VARCHAR(2) NOT NULL, "
            Query = Query & " chprt_dup INTEGER NOT NULL, "
            Query = Query & " chprt_yscode VARCHAR(8) DEFAULT '', "
            Query = Query & " chprt_myung VARCHAR(60) DEFAULT '', "
            Query = Query & " chprt_ilto VARCHAR(8) DEFAULT '', "
            Query = Query & " chprt_chongto VARCHAR(3) DEFAULT '', "
            Query = Query & " chprt_haesu VARCHAR(1) DEFAULT '', "
            Query = Query & " chprt_chamgo VARCHAR(60) DEFAULT '', "
            Query = Query & " chprt_suname VARCHAR(50) DEFAULT '', "
            Query = Query & " chprt_jumin VARCHAR(48) DEFAULT '', "
            Query = Query & " chprt_kwamok VARCHAR(20) DEFAULT '', "
            Query = Query & " chprt_bscode VARCHAR(9) DEFAULT '', "
            Query = Query & " chprt_etc1 VARCHAR(100) DEFAULT '', "
            Query = Query & " chprt_etc2 VARCHAR(100) DEFAULT '', "
            Query = Query & " chprt_etc3 VARCHAR(100) DEFAULT '', "
            Query = Query & " chprt_etc4 VARCHAR(100) DEFAULT '', "
            Query = Query & " chprt_etc5 VarChar(100) DEFAULT '', "
            ' With no date column, the seven-part key allows one row per saup, weibgu, chart,
            ' yuhyung, jinchal, dup and gubun, whatever the day.
            Query = Query & " PRIMARY KEY ( chprt_saup, chprt_weibgu, chprt_chart, chprt_yuhyung, chprt_jinchal, chprt_dup, chprt_gubun )) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            qrystr = Query
            DB_EXECUTE(myCon, qrystr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Here the upgrade path comes first and the create path is in Else, the reverse of the
    ''' routines above. An existing ch_ table is brought forward through four stages; a missing one
    ''' is created in its final shape.
    ''' </summary>
    Private Sub ChCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim qrystr As String
        Query = ""

        Dim iDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' Each stage is gated on one marker checked against the snapshot in iDt: ch_dc,
        ' ch_ordernumber, ch_addorder and index emrchindex5. A table at any earlier stage runs
        ' only the stages whose marker is missing. For example, a table that already has ch_dc
        ' skips the first block and continues with the ch_ordernumber check.
        If iDt.Rows.Count <> 0 Then
            If Not FieldExist(iDt, "ch_dc") Then
                ' The three indexes are dropped first because the ALTER below adds indexes with
                ' the same names and new column lists, and MySQL rejects an ADD INDEX whose name
                ' already exists on the table.
                If IndexExist(iDt, "emrchindex1") Then
                    qrystr = " ALTER TABLE " & DbName & "." & tbName & " "
                    qrystr = qrystr & " DROP INDEX emrchindex1 "
                    DB_EXECUTE(myCon, qrystr, DbName)
                End If

                If IndexExist(iDt, "emrchindex2") Then
                    qrystr = " ALTER TABLE " & DbName & "." & tbName & " "
                    qrystr = qrystr & " DROP INDEX emrchindex2 "
                    DB_EXECUTE(myCon, qrystr, DbName)
                End If

                If IndexExist(iDt, "emrchindex3") Then
                    qrystr = " ALTER TABLE " & DbName & "." & tbName & " "
                    qrystr = qrystr & " DROP INDEX emrchindex3 "
                    DB_EXECUTE(myCon, qrystr, DbName)
                End If


                ' All columns and the three indexes go in one ALTER; emrchindex1 can list ch_dc
                ' because MySQL accepts a column added earlier in the same statement.
                qrystr = " ALTER TABLE " & DbName & "." & tbName & " "
                ' Because ch_dc is NOT NULL DEFAULT '0', every existing row becomes '0', so the
                ' later ch_dc <> '1' test in the backfill never meets NULL.
                qrystr = qrystr & " ADD ch_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                qrystr = qrystr & " ADD ch_orderday VARCHAR(20) DEFAULT '', "
                qrystr = qrystr & " ADD ch_orderchongto INTEGER DEFAULT 0, "
                qrystr = qrystr & " ADD ch_oilto DOUBLE DEFAULT 0, "
                qrystr = qrystr & " ADD ch_ohaesu INTEGER DEFAULT 0, "
                qrystr = qrystr & " ADD ch_ochongto INTEGER DEFAULT 0, "
                qrystr = qrystr & " ADD ch_oyongbup VARCHAR(255) DEFAULT '', "
                qrystr = qrystr & " ADD ch_osutak VARCHAR(1) DEFAULT '0', "
                qrystr = qrystr & " ADD ch_progress TEXT, "
                qrystr = qrystr & " ADD ch_progressrtf TEXT, "
                qrystr = qrystr & " ADD ch_indate VARCHAR(20) DEFAULT '', "
                qrystr = qrystr & " ADD ch_acdate VARCHAR(20) DEFAULT '', "
                qrystr = qrystr & " ADD ch_opdate VARCHAR(20) DEFAULT '', "
                qrystr = qrystr & " ADD ch_acuser VARCHAR(20) DEFAULT '', "
                qrystr = qrystr & " ADD ch_opuser VARCHAR(20) DEFAULT '', "
                qrystr = qrystr & " ADD ch_acsign MEDIUMBLOB, "
                qrystr = qrystr & " ADD ch_opsign MEDIUMBLOB, "
                qrystr = qrystr & " ADD ch_accert TEXT, "
                qrystr = qrystr & " ADD ch_opcert TEXT, "
                qrystr = qrystr & " ADD ch_etc1 VARCHAR(255) DEFAULT '', "
                qrystr = qrystr & " ADD ch_etc2 VARCHAR(255) DEFAULT '', "
                qrystr = qrystr & " ADD ch_etc3 VARCHAR(255) DEFAULT '', "
                qrystr = qrystr & " ADD ch_etc4 VARCHAR(255) DEFAULT '', "
                qrystr = qrystr & " ADD ch_etc5 VARCHAR(255) DEFAULT '', "
                qrystr = qrystr & " ADD ch_etc6 VARCHAR(255) DEFAULT '', "
                qrystr = qrystr & " ADD ch_etc7 VARCHAR(255) DEFAULT '', "
                qrystr = qrystr & " ADD ch_etc8 VARCHAR(255) DEFAULT '', "
                qrystr = qrystr & " ADD ch_etc9 VARCHAR(255) DEFAULT '', "
                qrystr = qrystr & " ADD ch_etc10 VARCHAR(255) DEFAULT '', "
                qrystr = qrystr & " ADD INDEX emrchindex1 ( ch_saup, ch_weibgu, ch_chart, ch_yuhyung, ch_jinchal, ch_ymd, ch_gubun, ch_sebugubun, ch_dup1, ch_dup, ch_dc ), "
                qrystr = qrystr & " ADD INDEX emrchindex2 ( ch_jrauto, ch_jyauto, ch_gubun ), "
                qrystr = qrystr & " ADD INDEX emrchindex3 ( ch_jyauto, ch_saup, ch_ymd ) "
                DB_EXECUTE(myCon, qrystr, DbName)
            End If


            ' This stage adds nine columns and no indexes. Its ALTER names only tbName, so it acts
            ' on the connection's current database.
            If Not FieldExist(iDt, "ch_ordernumber") Then
                Query = " ALTER TABLE " & tbName & " "
                Query = Query & " ADD ch_ordernumber VARCHAR(30) DEFAULT '', "
                Query = Query & " ADD ch_durnumber VARCHAR(20) DEFAULT '', "
                Query = Query & " ADD ch_psymedi VARCHAR(1) DEFAULT '0', "
                Query = Query & " ADD ch_dursend VARCHAR(1) DEFAULT '0', "
                Query = Query & " ADD ch_etc11 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD ch_etc12 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD ch_etc13 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD ch_etc14 VARCHAR(255) DEFAULT '', "
                Query = Query & " ADD ch_etc15 VARCHAR(255) DEFAULT '' "
                qrystr = Query
                DB_EXECUTE(myCon, qrystr, DbName)
            End If

            If Not FieldExist(iDt, "ch_addorder") Then

                ' emrchindex4 is dropped if present for the same reason as in the first stage: the
                ' statement below adds an index under that name.
                If IndexExist(iDt, "emrchindex4") Then
                    qrystr = " ALTER TABLE " & DbName & "." & tbName & " "
                    qrystr = qrystr & " DROP INDEX emrchindex4 "
                    DB_EXECUTE(myCon, qrystr, DbName)
                End If

                Query = " ALTER TABLE " & tbName & " "
                ' The four new columns are NOT NULL with defaults, so existing rows get '' for
                ' ch_addorder and ch_hcode and 0 for ch_outage and ch_joje.
                Query = Query & " ADD ch_addorder CHAR(1) NOT NULL DEFAULT '', "
                Query = Query & " ADD ch_hcode VARCHAR(2) NOT NULL DEFAULT '', "
                Query = Query & " ADD ch_outage INT(1) NOT NULL DEFAULT 0, "
                Query = Query & " ADD ch_joje INT(1) NOT NULL DEFAULT 0, "
                Query = Query & " ADD INDEX emrchindex4 ( ch_gubun, ch_ymd, ch_chart, ch_weibgu, ch_saup  ) "
                qrystr = Query
                DB_EXECUTE(myCon, qrystr, DbName)

                ' The backfill runs only in the call that added ch_joje, right after that ALTER,
                ' since the column must exist first. For example, a row with ch_gubun '01', ch_chk
                ' '1' and ch_dc '0' becomes ch_joje 1, while a row with ch_dc '1' or ch_chk '0'
                ' stays 0.
                qrystr = " UPDATE " & tbName & " SET ch_joje = 1 "
                qrystr = qrystr & " WHERE ch_gubun = '01' "
                qrystr = qrystr & " AND ch_dc <> '1' "
                qrystr = qrystr & " AND ch_chk = '1' "
                DB_EXECUTE(myCon, qrystr, DbName)
            End If

            ' emrchindex5 is checked on its own, so it is added whether or not any earlier stage
            ' ran in this call.
            If Not IndexExist(iDt, "emrchindex5") Then
                Query = " ALTER TABLE " & tbName
                Query = Query & " ADD INDEX emrchindex5(ch_saup, ch_gubun, ch_yscode, ch_ymd, ch_dc, ch_chk) "
                qrystr = Query
                DB_EXECUTE(myCon, qrystr, DbName)
            End If
        Else
            ' A new table gets every column and index that the four stages would add, so none of
            ' the upgrade steps has anything to do on a later call.
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' ch_auto is the auto-increment primary key. Every other index is non-unique, so
            ' repeated values in ch_dup1, ch_dup or the other NOT NULL columns are allowed.
            Query = Query & " ch_auto BIGINT NOT NULL AUTO_INCREMENT, "
            Query = Query & " ch_gdauto BIGINT DEFAULT 0, "
            Query = Query & " ch_jrauto BIGINT DEFAULT 0, "
            Query = Query & " ch_jyauto BIGINT DEFAULT 0, "
            Query = Query & " ch_saup VARCHAR(2) NOT NULL, "
            Query = Query & " ch_weibgu VARCHAR(1) NOT NULL, "
            Query = Query & " ch_chart VARCHAR(8) NOT NULL, "
            Query = Query & " ch_yuhyung VARCHAR(2) NOT NULL, "
            Query = Query & " ch_jinchal VARCHAR(2) NOT NULL, "
            Query = Query & " ch_ymd VARCHAR(8) NOT NULL, "
            Query = Query & " ch_gubun VARCHAR(2) NOT NULL, "
            Query = Query & " ch_sebugubun VARCHAR(2) NOT NULL, "
            Query = Query & " ch_jupymd VARCHAR(8) DEFAULT '', "
            Query = Query & " ch_dup1 INTEGER NOT NULL, "
            Query = Query & " ch_dup INTEGER NOT NULL, "
            Query = Query & " ch_yscode VARCHAR(8) DEFAULT '', "
            Query = Query & " ch_chk VARCHAR(1) DEFAULT '0', "
            Query = Query & " ch_myung VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_ilto VARCHAR(8) DEFAULT '', "
            Query = Query & " ch_chongto VARCHAR(3) DEFAULT '', "
            Query = Query & " ch_haesu VARCHAR(1) DEFAULT '', "
            Query = Query & " ch_gumymd VARCHAR(8) DEFAULT '', "
            Query = Query & " ch_subcode VARCHAR(8) DEFAULT '', "
            Query = Query & " ch_submyung VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_sutakchk VARCHAR(1) DEFAULT '', "
            Query = Query & " ch_jungsang TEXT, "
            Query = Query & " ch_values TEXT, "
            Query = Query & " ch_mcodegubun VARCHAR(1) DEFAULT '', "
            Query = Query & " ch_savechk VARCHAR(1) DEFAULT '', "
            Query = Query & " ch_yongbup VARCHAR(100) DEFAULT '', "
            Query = Query & " ch_chamgo VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_username VARCHAR(20) DEFAULT '', "
            Query = Query & " ch_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            Query = Query & " ch_orderday VARCHAR(20) DEFAULT '', "
            Query = Query & " ch_orderchongto INTEGER DEFAULT 0, "
            Query = Query & " ch_oilto DOUBLE DEFAULT 0, "
            Query = Query & " ch_ohaesu INTEGER DEFAULT 0, "
            Query = Query & " ch_ochongto INTEGER DEFAULT 0, "
            Query = Query & " ch_oyongbup VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_osutak VARCHAR(1) DEFAULT '0', "
            Query = Query & " ch_progress TEXT, "
            Query = Query & " ch_progressrtf TEXT, "
            Query = Query & " ch_indate VARCHAR(20) DEFAULT '', "
            Query = Query & " ch_acdate VARCHAR(20) DEFAULT '', "
            Query = Query & " ch_opdate VARCHAR(20) DEFAULT '', "
            Query = Query & " ch_acuser VARCHAR(20) DEFAULT '', "
            Query = Query & " ch_opuser VARCHAR(20) DEFAULT '', "
            Query = Query & " ch_acsign MEDIUMBLOB, "
            Query = Query & " ch_opsign MEDIUMBLOB, "
            Query = Query & " ch_accert TEXT, "
            Query = Query & " ch_opcert TEXT, "
            Query = Query & " ch_etc1 VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_etc2 VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_etc3 VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_etc4 VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_etc5 VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_etc6 VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_etc7 VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_etc8 VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_etc9 VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_etc10 VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_ordernumber VARCHAR(30) DEFAULT '', "
            Query = Query & " ch_durnumber VARCHAR(20) DEFAULT '', "
            Query = Query & " ch_psymedi VARCHAR(1) DEFAULT '0', "
            Query = Query & " ch_dursend VARCHAR(1) DEFAULT '0', "
            Query = Query & " ch_etc11 VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_etc12 VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_etc13 VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_etc14 VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_etc15 VARCHAR(255) DEFAULT '', "
            Query = Query & " ch_addorder CHAR(1) NOT NULL DEFAULT '', "
            Query = Query & " ch_hcode VARCHAR(2) NOT NULL DEFAULT '', "
            Query = Query & " ch_outage INT(1) NOT NULL DEFAULT 0, "
            Query = Query & " ch_joje INT(1) NOT NULL DEFAULT 0, "
            Query = Query & " PRIMARY KEY ( ch_auto ), "
            Query = Query & " INDEX emrchindex ( ch_gdauto, ch_jrauto, ch_jyauto ), "
            Query = Query & " INDEX emrchindex1 ( ch_saup, ch_weibgu, ch_chart, ch_yuhyung, ch_jinchal, ch_ymd, ch_gubun, ch_sebugubun, ch_dup1, ch_dup, ch_dc ),"
            Query = Query & " INDEX emrchindex2 ( ch_jrauto, ch_jyauto, ch_gubun ), "
            Query = Query & " INDEX emrchindex3 ( ch_jyauto, ch_saup, ch_ymd ), "
            Query = Query & " INDEX emrchindex4 ( ch_gubun, ch_ymd, ch_chart, ch_weibgu, ch_saup ), "
            Query = Query & " INDEX emrchindex5 (ch_saup, ch_gubun, ch_yscode, ch_ymd, ch_dc, ch_chk)) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            qrystr = Query
            DB_EXECUTE(myCon, qrystr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the pl_ table, or upgrades an existing one in two independent stages: renaming its
    ''' index and adding the pl_auto key with three more columns.
    ''' </summary>
    Private Sub PTListCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim Query As String
        Dim qrystr As String

        Query = ""

        Dim iDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If iDt.Rows.Count <> 0 Then
            If Not IndexExist(iDt, "emrplindex") Then
                '  인덱스명 emrmuindex 가 emrplindex로 변경되면서 데이타 양이 많을 경우
                '  인덱스 변경시 시간이 너무 많이 소요되는 문제로 위와같이 변경함.
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " DROP INDEX emrmuindex, "
                ' The new index has the same column list as emrplindex in the create path below,
                ' leading with pl_chauto and then pl_ymd.
                Query = Query & " ADD INDEX emrplindex ( pl_chauto, pl_ymd, pl_dup, pl_chk, pl_dc ) "
                qrystr = Query
                DB_EXECUTE(myCon, qrystr, DbName)
            End If

            ' pl_auto marks this stage. The old primary key is dropped and pl_auto becomes the key
            ' in the same statement, because MySQL requires an AUTO_INCREMENT column to be part of
            ' a key; existing rows receive sequential values as the column is added.
            If Not FieldExist(iDt, "pl_auto") Then
                Query = " ALTER TABLE " & DbName & "." & tbName & " "
                Query = Query & " DROP PRIMARY KEY, "
                Query = Query & " ADD pl_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                ' pl_psauto and pl_opdate are NOT NULL with no default, so existing rows get the
                ' type's implicit value: 0 for pl_psauto and '' for pl_opdate. The AFTER clauses
                ' need pl_chauto, pl_etime and pl_progressrtf to exist already.
                Query = Query & " ADD pl_psauto BIGINT NOT NULL AFTER pl_chauto, "
                Query = Query & " ADD pl_pchk VARCHAR(1) NOT NULL DEFAULT '0' AFTER pl_etime, "
                Query = Query & " ADD pl_opdate VARCHAR(20) NOT NULL AFTER pl_progressrtf, "
                Query = Query & " ADD PRIMARY KEY ( pl_auto ), "
                Query = Query & " ADD INDEX emrplindex2 ( pl_ymd, pl_chauto, pl_psauto, pl_dup, pl_chk, pl_pchk, pl_dc ) "
                qrystr = Query
                DB_EXECUTE(myCon, qrystr, DbName)
            End If
        Else
            ' New tables are created with emrplindex and pl_auto, which are the markers of the two
            ' stages above, so neither stage runs for them afterwards.
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " pl_auto BIGINT NOT NULL AUTO_INCREMENT, "
            Query = Query & " pl_ymd VARCHAR(8) NOT NULL, "
            Query = Query & " pl_chauto BIGINT NOT NULL, "
            Query = Query & " pl_psauto BIGINT NOT NULL, "
            Query = Query & " pl_dup INTEGER NOT NULL, "
            Query = Query & " pl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            Query = Query & " pl_chk VARCHAR(1) DEFAULT '0', "
            Query = Query & " pl_yscode VARCHAR(8) DEFAULT '', "
            Query = Query & " pl_myung VARCHAR(255) DEFAULT '', "
            Query = Query & " pl_stime VARCHAR(20) DEFAULT '', "
            Query = Query & " pl_etime VARCHAR(20) DEFAULT '', "
            Query = Query & " pl_pchk VARCHAR(1) NOT NULL DEFAULT '0', "
            Query = Query & " pl_progress TEXT, "
            Query = Query & " pl_progressrtf TEXT, "
            Query = Query & " pl_opdate VARCHAR(20) DEFAULT '', "
            Query = Query & " pl_opuser VARCHAR(20) DEFAULT '', "
            Query = Query & " pl_opsign MEDIUMBLOB, "
            Query = Query & " pl_opcert TEXT, "
            Query = Query & " pl_etc1 VARCHAR(255) DEFAULT '', "
            Query = Query & " pl_etc2 VARCHAR(255) DEFAULT '', "
            Query = Query & " pl_etc3 VARCHAR(255) DEFAULT '', "
            Query = Query & " pl_etc4 VARCHAR(255) DEFAULT '', "
            Query = Query & " pl_etc5 VARCHAR(255) DEFAULT '', "
            Query = Query & " PRIMARY KEY ( pl_auto ), "
            Query = Query & " INDEX emrplindex ( pl_chauto, pl_ymd, pl_dup, pl_chk, pl_dc ), "
            Query = Query & " INDEX emrplindex2 ( pl_ymd, pl_chauto, pl_psauto, pl_dup, pl_chk, pl_pchk, pl_dc )) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            qrystr = Query
            DB_EXECUTE(myCon, qrystr, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the bang_ table only when the schema lookup finds nothing; an existing table is
    ''' never altered.
    ''' </summary>
    Private Sub BANGCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim Query As String
        Dim qrystr As String
        Query = ""

        Dim iDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If iDt.Rows.Count = 0 Then
            Query = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            Query = Query & " bang_saup VARCHAR(2) NOT NULL, "
            Query = Query & " bang_weibgu VARCHAR(1) NOT NULL, "
            Query = Query & " bang_chart VARCHAR(8) NOT NULL, "
            Query = Query & " bang_yuhyung VARCHAR(2) NOT NULL, "
            Query = Query & " bang_jinchal VARCHAR(2) NOT NULL, "
            Query = Query & " bang_ymd VARCHAR(8) NOT NULL, "
            Query = Query & " bang_sebugubun VARCHAR(2) NOT NULL, "
            Query = Query & " bang_dup1 INTEGER NOT NULL, "
            Query = Query & " bang_dup INTEGER NOT NULL, "
            Query = Query & " bang_yscode VARCHAR(8) DEFAULT '', "
            Query = Query & " bang_chk VARCHAR(1) DEFAULT '', "
            Query = Query & " bang_myung VARCHAR(60) DEFAULT '', "
            Query = Query & " bang_ilto VARCHAR(8) DEFAULT '', "
            Query = Query & " bang_chongto VARCHAR(3) DEFAULT '', "
            Query = Query & " bang_haesu VARCHAR(1) DEFAULT '', "
            Query = Query & " bang_suname VARCHAR(50) DEFAULT '', "
            Query = Query & " bang_sex VARCHAR(2) DEFAULT '', "
            Query = Query & " bang_nai VARCHAR(5) DEFAULT '', "
            Query = Query & " bang_bscode VARCHAR(9) DEFAULT '', "
            Query = Query & " bang_mcodegubun VARCHAR(1) DEFAULT '', "
            Query = Query & " bang_buwi VARCHAR(2) DEFAULT '', "
            Query = Query & " bang_jangbi VARCHAR(4) DEFAULT '', "
            Query = Query & " bang_etc1 VARCHAR(100) DEFAULT '', "
            Query = Query & " bang_etc2 VARCHAR(100) DEFAULT '', "
            Query = Query & " bang_etc3 VARCHAR(100) DEFAULT '', "
            ' The nine-part key places bang_dup, bang_sebugubun and bang_dup1 after bang_ymd, so
            ' rows for the same chart and day must differ in at least one of those three.
            Query = Query & " PRIMARY KEY ( bang_saup, bang_weibgu, bang_chart, bang_yuhyung, bang_jinchal, bang_ymd, bang_dup, bang_sebugubun, bang_dup1 ), "
            ' The index name ChIndex is also used by the chprt_ table; MySQL index names only need
            ' to be unique within one table, so the two do not clash.
            Query = Query & " INDEX ChIndex ( bang_chart, bang_ymd, bang_sebugubun, bang_weibgu )) "
            If WSREC.DBEtc = "4" Then
                Query = Query & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            qrystr = Query
            DB_EXECUTE(myCon, qrystr, DbName)
        End If
    End Sub

End Class
