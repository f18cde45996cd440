' Creates or upgrades a set of MySQL tables: a card transaction log, records keyed by chart and
' date that share a four-character vcncode with several small code tables and a lot-number table,
' a per-date list with a memo, two long patient-document tables, and a header-and-forms pair
' linked by a BIGINT id. Every method follows the same pattern. It reads the table's schema
' through TableSchema_SetDataTable, builds and runs a CREATE TABLE IF NOT EXISTS when that result
' has no rows, and otherwise may run ALTER statements gated on FieldExist, IndexExist or
' FieldTypeExist. Each CREATE gets the Aria engine options only when WSREC.DBEtc is "4", and every
' statement goes through DB_EXECUTE with the same connection and DbName. The methods share no
' state with each other, so they can run in any order.
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the card log table when it is missing. For an existing table without ca_enctype, it
    ''' adds that column and widens the card-number, expiry and track-data columns in a single
    ''' ALTER.
    ''' </summary>
    Private Sub CardLogCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String = ""
        ' Schema rows for tbName in DbName; an empty result is the only thing that sends control
        ' to the CREATE path.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            ' The table name is qualified with the database, so DbName "db1" and tbName "cardlog"
            ' give "CREATE TABLE IF NOT EXISTS db1.cardlog ( ". IF NOT EXISTS keeps the statement
            ' harmless if the table appears between the schema read and this call.
            strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strQuery += " ca_van VARCHAR(2) NOT NULL, "
            strQuery += " ca_ymd VARCHAR(8) NOT NULL, "
            strQuery += " ca_number DOUBLE NOT NULL, "
            strQuery += " ca_cancel VARCHAR(1) NOT NULL, "
            strQuery += " ca_sunapgu VARCHAR(1) NOT NULL, "
            strQuery += " ca_saup VARCHAR(2), "
            strQuery += " ca_weibgu VARCHAR(2), "
            strQuery += " ca_chart VARCHAR(8) NOT NULL, "
            strQuery += " ca_yuhyung VARCHAR(2), "
            strQuery += " ca_jinchal VARCHAR(2), "
            strQuery += " ca_suname VARCHAR(50), "
            strQuery += " ca_amount DOUBLE, "
            strQuery += " ca_authdate VARCHAR(14), "
            strQuery += " ca_authnum VARCHAR(15) NOT NULL, "
            strQuery += " ca_vat DOUBLE, "
            strQuery += " ca_svckumak DOUBLE, "
            strQuery += " ca_cardno VARCHAR(96), "
            strQuery += " ca_endterm VARCHAR(48), "
            strQuery += " ca_halbu VARCHAR(2), "
            strQuery += " ca_membernum VARCHAR(20), "
            strQuery += " ca_ddcflag VARCHAR(1), "
            strQuery += " ca_ddcnumber VARCHAR(10), "
            strQuery += " ca_resmsg VARCHAR(40), "
            strQuery += " ca_cardnm VARCHAR(40), "
            strQuery += " ca_balgub VARCHAR(2), "
            strQuery += " ca_balgubmyung VARCHAR(8), "
            strQuery += " ca_meaib VARCHAR(2), "
            strQuery += " ca_meaibmyung VARCHAR(8), "
            strQuery += " ca_notice VARCHAR(20), "
            strQuery += " ca_ocbrescode VARCHAR(4), "
            strQuery += " ca_boradmsg VARCHAR(120), "
            strQuery += " ca_prevauthnum VARCHAR(15), "
            strQuery += " ca_prevokymd VARCHAR(14), "
            strQuery += " ca_username VARCHAR(20), "
            strQuery += " ca_etc1 VARCHAR(20), "
            strQuery += " ca_etc2 VARCHAR(20), "
            strQuery += " ca_etc3 VARCHAR(20), "
            strQuery += " ca_etc4 VARCHAR(20), "
            strQuery += " ca_etc5 VARCHAR(20), "
            ' Columns from here on default to an empty string, so inserts that name only the
            ' earlier columns still succeed.
            strQuery += " ca_accttype VARCHAR(1) DEFAULT '', "
            strQuery += " ca_smcode VARCHAR(2) DEFAULT '', "
            strQuery += " ca_custid VARCHAR(2) DEFAULT '', "
            strQuery += " ca_draft VARCHAR(1) DEFAULT '', "
            strQuery += " ca_tax VARCHAR(10) DEFAULT '', "
            strQuery += " ca_servfee VARCHAR(10) DEFAULT '', "
            strQuery += " ca_track21 VARCHAR(39) DEFAULT '', "
            strQuery += " ca_track22 VARCHAR(39) DEFAULT '', "
            strQuery += " ca_cardinfo VARCHAR(24) DEFAULT '', "
            strQuery += " ca_msg1 VARCHAR(50) DEFAULT '', "
            strQuery += " ca_customname VARCHAR(20) DEFAULT '', "
            strQuery += " ca_msg2 VARCHAR(50) DEFAULT '', "
            strQuery += " ca_junmun VARCHAR(3) DEFAULT '', "
            strQuery += " ca_trackdata VARCHAR(96) DEFAULT '', "
            strQuery += " ca_gift VARCHAR(40) DEFAULT '',  "
            strQuery += " ca_sysdate VARCHAR(14) DEFAULT '', "
            strQuery += " ca_comname VARCHAR(50) DEFAULT '', "
            ' New rows that omit ca_enctype store 'Y'. The existence of this column is also what
            ' the upgrade branch checks before running its ALTER.
            strQuery += " ca_enctype VARCHAR(1) DEFAULT 'Y', "
            ' The five-column key lets rows that share a date, number and approval number coexist
            ' when they differ only in ca_cancel or ca_sunapgu.
            strQuery += " PRIMARY KEY ( ca_ymd , ca_number, ca_cancel, ca_sunapgu, ca_authnum ), "
            ' The second closing parenthesis ends the column list, so any table options appended
            ' after it become valid trailing clauses of the CREATE.
            strQuery += " INDEX SnIndex (ca_saup, ca_weibgu, ca_chart, ca_yuhyung, ca_jinchal, ca_number, ca_authnum ))  "

            ' Aria with Transactional=0 is requested only for this DBEtc value; every other value
            ' keeps the server's default engine.
            If WSREC.DBEtc = "4" Then
                strQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strQuery, DbName)

        Else
            ' The missing column is taken as the sign of an older table layout, and every change
            ' in this branch hangs on that one check.
            If FieldExist(dt, "ca_enctype") = False Then
                strQuery = " ALTER TABLE " & tbName & " "
                ' In MySQL, adding a column with a DEFAULT fills every existing row with that
                ' value, so old rows read back 'Y' here as well.
                strQuery += " ADD ca_enctype VARCHAR(1) DEFAULT 'Y', "

                ' A table made by the CREATE above already has ca_enctype. This branch never runs
                ' for it, and its card columns already have these widths from the CREATE.
                strQuery += " MODIFY ca_cardno VARCHAR(96) DEFAULT '', "
                strQuery += " MODIFY ca_endterm VARCHAR(48) DEFAULT '', "
                ' This is the last clause, so it has no trailing comma; a clause added after it
                ' needs a comma placed before it.
                strQuery += " MODIFY ca_trackdata VARCHAR(96) DEFAULT '' "

                DB_EXECUTE(myCon, strQuery, DbName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the record table only when it is missing. It has no upgrade branch, so an existing
    ''' table is left exactly as it is, whatever its columns.
    ''' </summary>
    Private Sub IrinfoCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then

            ' The same qualified-name CREATE pattern as the card log.
            strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

            strQuery += " Chart VARCHAR(8) NOT NULL, "
            strQuery += " jDate VARCHAR(8) NOT NULL, "
            strQuery += " Jinchal VARCHAR(2) NOT NULL, "
            strQuery += " pperid VARCHAR(13) NOT NULL, "
            strQuery += " pname VARCHAR(20) NOT NULL, "
            strQuery += " babygubun VARCHAR(1) NOT NULL, "
            strQuery += " hperid VARCHAR(13) , "
            strQuery += " hname VARCHAR(20) , "
            strQuery += " rela VARCHAR(10) , "
            strQuery += " ptelno1 VARCHAR(4) , "
            strQuery += " ptelno2 VARCHAR(4) , "
            strQuery += " ptelno3 VARCHAR(4) , "
            strQuery += " plno VARCHAR(6) , "
            strQuery += " padd1 VARCHAR(100) , "
            strQuery += " padd2 VARCHAR(50) , "
            strQuery += " email VARCHAR(50) , "
            strQuery += " write_gcode VARCHAR(8) , "
            strQuery += " mphone1 VARCHAR(3) , "
            strQuery += " mphone2 VARCHAR(4) , "
            strQuery += " mphone3 VARCHAR(4) , "
            strQuery += " hospi_name VARCHAR(50) , "
            strQuery += " birthday VARCHAR(8) , "
            strQuery += " last_update VARCHAR(8) , "
            strQuery += " pinfousedyon VARCHAR(1) , "
            strQuery += " aname VARCHAR(20) , "
            strQuery += " doctor_name VARCHAR(50) , "
            ' vcncode, vdate and vkind are NOT NULL because they belong to the primary key below;
            ' vcncode has the same VARCHAR(4) type as the vcncode column in the code tables this
            ' file creates.
            strQuery += " vcncode VARCHAR(4) NOT NULL, "
            strQuery += " vdate VARCHAR(8) NOT NULL, "
            strQuery += " vkind VARCHAR(20) NOT NULL, "
            strQuery += " vacode VARCHAR(3) , "
            strQuery += " vendorcode VARCHAR(8) , "
            strQuery += " lotno VARCHAR(30) , "
            strQuery += " lopperid VARCHAR(8) , "
            strQuery += " amethod VARCHAR(20) , "
            strQuery += " apart VARCHAR(20) , "
            ' SQL keywords are case-insensitive, so FlOAT is read as FLOAT.
            strQuery += " volumn FlOAT , "
            strQuery += " p_age INT , "
            strQuery += " p_month INT , "
            strQuery += " billyon VARCHAR(1) , "
            strQuery += " vaname VARCHAR(50) , "
            strQuery += " vendorname VARCHAR(50) , "
            strQuery += " unit VARCHAR(50) , "
            strQuery += " sendyon VARCHAR(1) , "
            strQuery += " revcnyon VARCHAR(1) , "
            ' These prev_ columns mirror pperid, babygubun and hperid with matching widths, but
            ' none of them is part of the key.
            strQuery += " prev_pperid VARCHAR(13), "
            strQuery += " prev_babygubun VARCHAR(1), "
            strQuery += " prev_hperid VARCHAR(13) , "
            strQuery += " Gubun VARCHAR(1), "
            strQuery += " IUD_ymd VARCHAR(14), "
            strQuery += " IUD_user VARCHAR(255), "
            strQuery += " etc1 VARCHAR(255) DEFAULT '', "
            strQuery += " etc2 VARCHAR(255) DEFAULT '', "
            strQuery += " etc3 VARCHAR(255) DEFAULT '', "
            strQuery += " etc4 INT DEFAULT 0, "
            strQuery += " etc5 INT DEFAULT 0, "
            ' The eight-column key lets one chart, date and value of Jinchal hold several rows
            ' that differ in person, baby flag, code, date or kind.
            strQuery += " PRIMARY KEY ( Chart, jDate, Jinchal, pperid, babygubun, vcncode, vdate, vkind ) )"

            ' The option is appended after the closing parenthesis of the column list, as in every
            ' other table here.
            If WSREC.DBEtc = "4" Then
                strQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates a code table whose key (vcncode, vcntime) allows several rows per code, one for each
    ''' vcntime value. It is create-only, with no upgrade branch.
    ''' </summary>
    Private Sub IRPcKindCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then

            strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

            strQuery += " vcncode VARCHAR(4) NOT NULL, "
            strQuery += " vcnname VARCHAR(30) NOT NULL, "
            strQuery += " vcntime INT NOT NULL, "
            strQuery += " vcntmename VARCHAR(70) NOT NULL, "
            ' Every column is NOT NULL, so inserts must supply all four values.
            strQuery += " PRIMARY KEY ( vcncode, vcntime) )"

            If WSREC.DBEtc = "4" Then
                strQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates a code table with one row per (vcncode, vcnrotcode) pair, so a single code can list
    ''' many vcnrotcode values.
    ''' </summary>
    Private Sub IRPcRootCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then

            strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

            strQuery += " vcncode VARCHAR(4) NOT NULL, "
            strQuery += " vcnrotcode VARCHAR(40) NOT NULL, "
            ' With both columns in the key, a duplicate pair is rejected rather than stored twice.
            strQuery += " PRIMARY KEY ( vcncode, vcnrotcode) )"

            If WSREC.DBEtc = "4" Then
                strQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates a code table that stores an integer sttage/endage pair for each (vcncode,
    ''' vcnprtcode). It is create-only.
    ''' </summary>
    Private Sub IRPcPartCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then

            strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

            strQuery += " vcncode VARCHAR(4) NOT NULL, "
            strQuery += " vcnprtcode VARCHAR(40) NOT NULL, "
            ' The two INT columns are required for every row; the code stores them as-is and does
            ' not check that sttage is not above endage.
            strQuery += " sttage INT NOT NULL, "
            strQuery += " endage INT NOT NULL, "
            ' Only one sttage/endage pair can exist per code and part, because the range columns
            ' are not in the key.
            strQuery += " PRIMARY KEY ( vcncode, vcnprtcode) )"

            If WSREC.DBEtc = "4" Then
                strQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' The same shape as the part table, but keyed on vcnvolm instead of vcnprtcode.
    ''' </summary>
    Private Sub IRPcVolmCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then

            strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

            strQuery += " vcncode VARCHAR(4) NOT NULL, "
            strQuery += " vcnvolm VARCHAR(40) NOT NULL, "
            strQuery += " sttage INT NOT NULL, "
            strQuery += " endage INT NOT NULL, "
            ' This key allows one sttage/endage pair per code and vcnvolm value.
            strQuery += " PRIMARY KEY ( vcncode, vcnvolm) )"

            If WSREC.DBEtc = "4" Then
                strQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the lot table. If an existing table lacks the index ilindex, it rebuilds the key and
    ''' adds that index.
    ''' </summary>
    Private Sub IRLotnoCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        If dt.Rows.Count = 0 Then
            strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

            strQuery += " usrcode VARCHAR(8) NOT NULL, "
            strQuery += " vcncode VARCHAR(4) NOT NULL, "
            strQuery += " lotno VARCHAR(30) NOT NULL, "
            strQuery += " vacode VARCHAR(3) NOT NULL, "
            strQuery += " vendorcode VARCHAR(8) NOT NULL, "
            strQuery += " lopperid VARCHAR(8) , "
            strQuery += " vaname VARCHAR(50) , "
            strQuery += " vendorname VARCHAR(50) , "
            strQuery += " unit VARCHAR(50) , "
            ' The key is usrcode plus lotno, so the same lotno can appear under different usrcode
            ' values but only once within one usrcode.
            strQuery += " PRIMARY KEY ( usrcode, lotno ),"
            ' Because usrcode and vcncode lead this index, lookups by usrcode and vcncode can use
            ' it even though vcncode is not in the primary key.
            strQuery += " INDEX ilindex ( usrcode, vcncode, lotno )) "

            If WSREC.DBEtc = "4" Then
                strQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strQuery, DbName)

        Else
            ' The index's absence is the only trigger, so a table that already has ilindex keeps
            ' whatever primary key it has.
            If IndexExist(dt, "ilindex") = False Then
                strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                ' The key drop, the new key and the new index are all clauses of one ALTER
                ' statement, so they are applied together as a single change.
                strQuery += " DROP PRIMARY KEY, "
                strQuery += " ADD PRIMARY KEY ( usrcode, lotno ), "
                strQuery += " ADD INDEX ilindex ( usrcode, vcncode, lotno ) "
                DB_EXECUTE(myCon, strQuery, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a table that holds one row per (pl_saup, pl_chart, pl_ymd). It is create-only, so an
    ''' existing table is never altered here.
    ''' </summary>
    Private Sub PainListCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            strQuery += " pl_saup VARCHAR(2) NOT NULL, "
            strQuery += " pl_chart VARCHAR(8) NOT NULL, "
            strQuery += " pl_ymd VARCHAR(8) NOT NULL, "
            strQuery += " pl_ibymd VARCHAR(8) DEFAULT '', "
            strQuery += " pl_suname VARCHAR(50) DEFAULT '', "
            strQuery += " pl_bscode VARCHAR(10) DEFAULT '', "
            ' The default is the string '0', not a number, because the column is VARCHAR.
            strQuery += " pl_pain VARCHAR(2) DEFAULT '0', "
            ' The TEXT column has no DEFAULT clause, unlike the VARCHAR columns; many MySQL
            ' versions reject a literal default on TEXT.
            strQuery += " pl_memo TEXT, "
            strQuery += " pl_username VARCHAR(20) DEFAULT '', "
            strQuery += " pl_indate VARCHAR(20) DEFAULT '', "
            strQuery += " pl_etc1 VARCHAR(255) DEFAULT '', "
            strQuery += " pl_etc2 VARCHAR(255) DEFAULT '', "
            strQuery += " pl_etc3 VARCHAR(255) DEFAULT '', "
            ' A second insert for the same saup, chart and date fails on this key rather than
            ' adding a row.
            strQuery += " PRIMARY KEY ( pl_saup, pl_chart, pl_ymd ) )"

            If WSREC.DBEtc = "4" Then
                strQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strQuery, DbName)
        End If
    End Sub

    ''' <summary>
    ''' Creates the first document table with jjd_num as its sole key. For an older table without
    ''' jjd_enctype, it adds that column and widens jjd_sujumin.
    ''' </summary>
    Private Sub JangJindanCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then

            ' Unlike most CREATE strings here, there is no space before "(", which MySQL accepts.
            strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & "( "

            strQuery += " jjd_num VARCHAR(10) NOT NULL, "
            strQuery += " jjd_chartnum VARCHAR(8) NOT NULL, "
            strQuery += " jjd_saupkiho VARCHAR(2) NOT NULL, "

            strQuery += " jjd_suname VARCHAR(50) DEFAULT '', "
            ' This column is created at the 48 width that the upgrade branch also sets.
            strQuery += " jjd_sujumin VARCHAR(48) DEFAULT '', "
            strQuery += " jjd_supost VARCHAR(6) DEFAULT '', "
            strQuery += " jjd_subunji VARCHAR(200) DEFAULT '', "
            strQuery += " jjd_sutel VARCHAR(15) DEFAULT '', "
            strQuery += " jjd_jin1 VARCHAR(8) DEFAULT '', "
            strQuery += " jjd_jin2 VARCHAR(8) DEFAULT '', "
            strQuery += " jjd_ryo1 VARCHAR(8) DEFAULT '', "
            strQuery += " jjd_ryo2 VARCHAR(8) DEFAULT '', "
            strQuery += " jjd_hosname1 VARCHAR(20) DEFAULT '', "
            strQuery += " jjd_hosname2 VARCHAR(20) DEFAULT '', "
            strQuery += " jjd_doctorname1 VARCHAR(10) DEFAULT '', "
            strQuery += " jjd_doctorname2 VARCHAR(10) DEFAULT '', "
            ' jjd_views and jjd_Neyong1 are TEXT without defaults, so rows inserted without them
            ' hold NULL there.
            strQuery += " jjd_views TEXT, "
            strQuery += " jjd_jangae VARCHAR(30) DEFAULT '', "
            strQuery += " jjd_jangaegb VARCHAR(2) DEFAULT '', "
            strQuery += " jjd_jangaeho VARCHAR(2) DEFAULT '', "
            strQuery += " jjd_feelsayou VARCHAR(30) DEFAULT '', "
            strQuery += " jjd_jaepanjung VARCHAR(8) DEFAULT '', "
            strQuery += " jjd_balhang VARCHAR(8) DEFAULT '', "
            strQuery += " jjd_meonheo VARCHAR(10) DEFAULT '', "
            strQuery += " jjd_hosname3 VARCHAR(20) DEFAULT '', "
            strQuery += " jjd_jinryo VARCHAR(20) DEFAULT '', "
            strQuery += " jjd_doctorname VARCHAR(10) DEFAULT '', "
            strQuery += " jjd_username VARCHAR(20) DEFAULT '', "
            strQuery += " jjd_yuhyung VARCHAR(2) DEFAULT '', "
            strQuery += " jjd_ha VARCHAR(20) DEFAULT '', "
            strQuery += " jjd_start VARCHAR(8) DEFAULT '', "
            strQuery += " jjd_wonin VARCHAR(50) DEFAULT '', "
            strQuery += " jjd_Neyong1 TEXT, "
            strQuery += " jjd_yuhyung1 VARCHAR(255), "
            strQuery += " jjd_yuhyung2 VARCHAR(255), "
            strQuery += " jjd_yuhyung3 VARCHAR(255), "
            strQuery += " jjd_enctype VARCHAR(1) DEFAULT 'Y', "
            ' jjd_num alone is unique, so each jjd_num value can appear only once, whatever its
            ' chart number.
            strQuery += " PRIMARY KEY ( jjd_num ), "
            ' The index is literally named NAME; it leads with jjd_num, followed by jjd_chartnum.
            strQuery += " INDEX NAME ( jjd_num, jjd_chartnum )) "

            If WSREC.DBEtc = "4" Then
                strQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strQuery, DbName)
        Else
            ' The presence of jjd_enctype marks both changes as done: the new column and the
            ' widened jjd_sujumin. A freshly created table already has the column, and its
            ' jjd_sujumin is already 48 wide from the CREATE.
            If FieldExist(dt, "jjd_enctype") = False Then
                ' Unlike the CREATE, this statement names tbName without the DbName prefix.
                strQuery = " ALTER TABLE " & tbName & " "
                strQuery += " ADD jjd_enctype VARCHAR(1) DEFAULT 'Y', "
                ' This MODIFY also makes jjd_sujumin NOT NULL, although the CREATE path leaves it
                ' nullable with an empty-string default.
                strQuery += " MODIFY jjd_sujumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, strQuery, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the second document table. For an existing table, it runs up to four independent
    ''' upgrades, each gated on its own check against the same schema snapshot.
    ''' </summary>
    Private Sub JangsuCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String = ""

        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & "( "

            strQuery += " js_num VARCHAR(10) NOT NULL, "
            strQuery += " js_chartnum VARCHAR(8) NOT NULL, "
            strQuery += " js_sangho VARCHAR(100) DEFAULT '', "
            strQuery += " js_saupkiho VARCHAR(12) DEFAULT '', "
            strQuery += " js_daepyo VARCHAR(20) DEFAULT '', "
            strQuery += " js_hosjuso VARCHAR(200) DEFAULT '', "
            strQuery += " js_suname VARCHAR(8) DEFAULT '', "
            ' Both resident-number style columns, js_sujumin and js_jangjumin, are created at
            ' width 48, which matches the widths the upgrade branch sets.
            strQuery += " js_sujumin VARCHAR(48) DEFAULT '', "
            strQuery += " js_supost VARCHAR(6) DEFAULT '', "
            strQuery += " js_sujuso VARCHAR(200) DEFAULT '', "
            strQuery += " js_jangsung VARCHAR(8) DEFAULT '', "
            strQuery += " js_jangjumin VARCHAR(48) DEFAULT '', "
            strQuery += " js_so VARCHAR(8) DEFAULT '', "
            strQuery += " js_ja VARCHAR(4) DEFAULT '', "
            strQuery += " js_yongdo VARCHAR(20) DEFAULT '', "
            strQuery += " js_jangyong VARCHAR(1) DEFAULT '', "
            strQuery += " js_balhang VARCHAR(8) DEFAULT '', "
            strQuery += " js_jinryoja VARCHAR(8) DEFAULT '', "
            strQuery += " js_balhangja VARCHAR(100) DEFAULT '', "
            strQuery += " js_yuhyung VARCHAR(2) DEFAULT '', "
            strQuery += " js_jinryosil VARCHAR(2) DEFAULT '', "
            strQuery += " js_username VARCHAR(10) DEFAULT '', "
            strQuery += " js_gigancheck VARCHAR(6) DEFAULT '', "
            strQuery += " js_gigans VARCHAR(8) DEFAULT '', "
            strQuery += " js_gigane VARCHAR(4) DEFAULT '', "
            strQuery += " js_Ha VARCHAR(20) DEFAULT '', "
            strQuery += " js_enctype VARCHAR(1) DEFAULT 'Y', "
            strQuery += " js_eymd VARCHAR(8) DEFAULT '', "
            ' A new table's default matches the one the js_eymd upgrade applies below, so rows in
            ' old and new tables get the same value when js_version is omitted.
            strQuery += " js_version VARCHAR(8) DEFAULT '20150101', "
            strQuery += " PRIMARY KEY ( js_num ), "
            strQuery += " INDEX NAME ( js_num, js_chartnum )) "

            If WSREC.DBEtc = "4" Then
                strQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strQuery, DbName)
        Else
            ' dt was read once before any ALTER, so these four checks all see the table as it was
            ' when the method started, and one upgrade's changes do not affect a later check.
            If FieldTypeExist(dt, "js_sangho", "VARCHAR(100)") = False Then
                strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                strQuery += " MODIFY COLUMN js_sangho  VARCHAR(100) "
                ' js_balhangja is widened together with js_sangho, but only the type of js_sangho
                ' decides whether this runs.
                strQuery += " ,MODIFY COLUMN js_balhangja  VARCHAR(100) "
                DB_EXECUTE(myCon, strQuery, DbName)
            End If
            ' A freshly created table already has js_enctype, and its js_sujumin is already 48
            ' wide from the CREATE.
            If FieldExist(dt, "js_enctype") = False Then
                ' The table name here is unqualified, the same as in the other enctype upgrades in
                ' this file.
                strQuery = " ALTER TABLE " & tbName & " "
                strQuery += " ADD js_enctype VARCHAR(1) DEFAULT 'Y', "
                strQuery += " MODIFY js_sujumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, strQuery, DbName)
            End If

            ' This check does not depend on js_enctype. An older table with js_jangjumin at
            ' VARCHAR(13) is widened here; one created above is already 48 wide.
            If FieldTypeExist(dt, "js_jangjumin", "VARCHAR(48)") = False Then
                strQuery = " ALTER TABLE " & tbName & " "
                strQuery += " MODIFY js_jangjumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, strQuery, DbName)
            End If

            ' js_eymd and js_version are added together and gated only on js_eymd, so a table that
            ' has js_eymd but not js_version is left unchanged.
            If FieldExist(dt, "js_eymd") = False Then
                strQuery = " ALTER TABLE " & tbName & " "
                strQuery += " ADD js_eymd VARCHAR(8) DEFAULT '', "
                ' The new column takes this default for every existing row, which is the same
                ' value the CREATE path gives.
                strQuery += " ADD js_version VARCHAR(8) DEFAULT '20150101' "
                DB_EXECUTE(myCon, strQuery, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the header table with an auto-increment key. For an older table without vkl_hdauto,
    ''' it adds that column and an index that begins with it.
    ''' </summary>
    Private Sub VKDLISTCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' MySQL requires an AUTO_INCREMENT column to be indexed, and this column is the
            ' primary key.
            strQuery += " vkl_auto BIGINT NOT NULL AUTO_INCREMENT, "
            ' NOT NULL here applies only to new tables; the upgrade branch adds the column as a
            ' nullable BIGINT.
            strQuery += " vkl_hdauto BIGINT NOT NULL, "
            strQuery += " vkl_saup VARCHAR(2) NOT NULL, "
            strQuery += " vkl_chart VARCHAR(8) NOT NULL, "
            strQuery += " vkl_yuhyung VARCHAR(2) NOT NULL, "
            strQuery += " vkl_ymd VARCHAR(8) NOT NULL, "
            strQuery += " vkl_section VARCHAR(1) NOT NULL, "
            strQuery += " vkl_send VARCHAR(1) DEFAULT '0', "
            strQuery += " vkl_suname VARCHAR(50) DEFAULT '', "
            strQuery += " vkl_jumin VARCHAR(48) DEFAULT '', "
            strQuery += " vkl_sex VARCHAR(1) DEFAULT '', "
            strQuery += " vkl_nai VARCHAR(3) DEFAULT '', "
            strQuery += " vkl_birth VARCHAR(8) DEFAULT '', "
            strQuery += " vkl_bscode VARCHAR(9) DEFAULT '', "
            strQuery += " vkl_post VARCHAR(7) DEFAULT '', "
            strQuery += " vkl_juso VARCHAR(255) DEFAULT '', "
            strQuery += " vkl_tel VARCHAR(20) DEFAULT '', "
            strQuery += " vkl_hptel VARCHAR(20) DEFAULT '', "
            strQuery += " vkl_username VARCHAR(20) DEFAULT '', "
            strQuery += " vkl_updateuser VARCHAR(20) DEFAULT '', "
            strQuery += " vkl_senduser VARCHAR(20) DEFAULT '', "
            strQuery += " vkl_insertdate VARCHAR(20) DEFAULT '', "
            strQuery += " vkl_updatedate VARCHAR(20) DEFAULT '', "
            strQuery += " vkl_senddate VARCHAR(20) DEFAULT '', "
            strQuery += " vkl_etc1 VARCHAR(255) DEFAULT '', "
            strQuery += " vkl_etc2 VARCHAR(255) DEFAULT '', "
            strQuery += " vkl_etc3 VARCHAR(255) DEFAULT '', "
            strQuery += " vkl_etc4 VARCHAR(255) DEFAULT '', "
            strQuery += " vkl_etc5 VARCHAR(255) DEFAULT '', "
            strQuery += " PRIMARY KEY ( vkl_auto ), "
            ' Because vkl_hdauto is the leftmost column, queries filtering on vkl_hdauto alone, or
            ' on vkl_hdauto plus the following columns, can use this index.
            strQuery += " INDEX vklindex ( vkl_hdauto, vkl_saup, vkl_chart, vkl_yuhyung, vkl_ymd, vkl_section )) "

            If WSREC.DBEtc = "4" Then
                strQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, strQuery, DbName)

        Else
            ' The missing column is the only trigger, so all three clauses below run together or
            ' not at all.
            If FieldExist(dt, "vkl_hdauto") = False Then
                strQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                strQuery += " DROP INDEX indexname, "
                ' AFTER places the new column right after vkl_auto, which matches the column order
                ' a fresh CREATE produces.
                strQuery += " ADD vkl_hdauto BIGINT AFTER vkl_auto, "
                strQuery += " ADD INDEX vklindex ( vkl_hdauto, vkl_saup, vkl_chart, vkl_yuhyung, vkl_ymd, vkl_section ) "
                DB_EXECUTE(myCon, strQuery, DbName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the forms table. It is create-only, with no upgrade branch.
    ''' </summary>
    Private Sub VKDFormsCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim strQuery As String = ""
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then
            strQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' This column has the same BIGINT type as vkl_auto in the header table; no foreign key
            ' is declared, so the database does not enforce the link.
            strQuery += " vkf_vklauto BIGINT NOT NULL, "
            strQuery += " vkf_dup INTEGER NOT NULL, "
            strQuery += " vkf_section VARCHAR(1) NOT NULL, "
            strQuery += " vkf_send VARCHAR(1) DEFAULT '0', "
            strQuery += " vkf_chart VARCHAR(8) NOT NULL, "
            strQuery += " vkf_yuhyung VARCHAR(2) NOT NULL, "
            strQuery += " vkf_ymd VARCHAR(8) NOT NULL, "
            strQuery += " vkf_pymd VARCHAR(8) DEFAULT '', "
            strQuery += " vkf_key VARCHAR(100) DEFAULT '', "
            strQuery += " vkf_forms VARCHAR(20) DEFAULT '', "
            strQuery += " vkf_formname VARCHAR(50) DEFAULT '', "
            strQuery += " vkf_formtext TEXT, "
            strQuery += " vkf_jinchal VARCHAR(2) DEFAULT '', "
            strQuery += " vkf_meonheo VARCHAR(50) DEFAULT '', "
            strQuery += " vkf_doctorname VARCHAR(100) DEFAULT '', "
            strQuery += " vkf_username VARCHAR(20) DEFAULT '', "
            strQuery += " vkf_updateuser VARCHAR(20) DEFAULT '', "
            strQuery += " vkf_senduser VARCHAR(20) DEFAULT '', "
            strQuery += " vkf_insertdate VARCHAR(20) DEFAULT '', "
            strQuery += " vkf_updatedate VARCHAR(20) DEFAULT '', "
            strQuery += " vkf_senddate VARCHAR(20) DEFAULT '', "
            strQuery += " vkf_etc1 VARCHAR(255) DEFAULT '', "
            strQuery += " vkf_etc2 VARCHAR(255) DEFAULT '', "
            strQuery += " vkf_etc3 VARCHAR(255) DEFAULT '', "
            strQuery += " vkf_etc4 VARCHAR(255) DEFAULT '', "
            strQuery += " vkf_etc5 VARCHAR(255) DEFAULT '', "
            ' vkf_dup tells apart several form rows that share one vkf_vklauto value.
            strQuery += " PRIMARY KEY ( vkf_vklauto, vkf_dup ), "
            ' This index name is local to this table; the name indexname is also the one the
            ' header upgrade drops from its own table.
            strQuery += " INDEX indexname ( vkf_chart, vkf_yuhyung, vkf_ymd, vkf_section ), "
            ' This index supports lookups by vkf_pymd alone or by vkf_pymd together with vkf_key.
            strQuery += " INDEX indexname1 ( vkf_pymd, vkf_key )) "

            If WSREC.DBEtc = "4" Then
                strQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            ' As in every method here, the statement runs once through DB_EXECUTE with the
            ' caller's connection and DbName.
            DB_EXECUTE(myCon, strQuery, DbName)
        End If
    End Sub

End Class
