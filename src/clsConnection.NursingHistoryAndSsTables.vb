' Creates eight MySQL-family tables, one public Sub per table, each taking an open
' MySqlConnection, a database name and a table name. Every Sub follows the same path: it calls
' TableSchema_SetDataTable for the target, and only when that returns zero rows does it build one
' CREATE TABLE string from its column list, keys and indexes. It then appends Aria table options
' when WSREC.DBEtc equals "4" and passes the text to DB_EXECUTE. The Subs share no state besides
' WSREC, and since none of these statements declares a foreign key, they can be called in any
' order.
Option Strict Off
Option Explicit On
Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' Builds the nnh_ table: an auto-incremented BIGINT key followed by many optional string
    ''' columns, one MEDIUMBLOB and two indexes. Nothing is returned, so the caller learns only what
    ''' DB_EXECUTE reports or raises.
    ''' </summary>
    Public Sub NsNHCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        ' SQL stays empty when the check below finds rows, and in that case nothing is sent.
        Dim SQL As String = ""

        ' The statement is built only when this call returns a DataTable with zero rows; any row
        ' skips the whole block. Because of this, editing the column list here never changes a
        ' table that is already present, and such a change needs its own ALTER statement.
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            ' Names are joined unquoted as DbName.tbName, so they must be plain identifiers;
            ' DbName "db1" and tbName "t1" give " CREATE TABLE IF NOT EXISTS db1.t1 ( ". IF NOT
            ' EXISTS keeps the statement harmless if the table appears between the check above and
            ' the execute.
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' AUTO_INCREMENT requires the column to be indexed, which the PRIMARY KEY clause at
            ' the end supplies, so the two must stay together.
            SQL = SQL + " nnh_auto BIGINT NOT NULL AUTO_INCREMENT, "
            ' NOT NULL with no DEFAULT, like the two columns after it, so every insert has to
            ' provide a value for it.
            SQL = SQL + " nnh_itauto BIGINT NOT NULL, "
            SQL = SQL + " nnh_ibymd VARCHAR(8) NOT NULL, "
            SQL = SQL + " nnh_ymd VARCHAR(8) NOT NULL, "
            ' Optional columns default to an empty string rather than NULL, so a reader can treat
            ' an omitted value as ''.
            SQL = SQL + " nnh_check VARCHAR(1) DEFAULT '', "
            SQL = SQL + " nnh_saup VARCHAR(2) DEFAULT '', "
            SQL = SQL + " nnh_chart VARCHAR(8) DEFAULT '', "
            SQL = SQL + " nnh_yuhyung CHAR(2) DEFAULT '', "
            SQL = SQL + " nnh_jinchal VARCHAR(2) DEFAULT '', "
            SQL = SQL + " nnh_bscode VARCHAR(13) DEFAULT '', "
            SQL = SQL + " nnh_suname VARCHAR(50) DEFAULT '', "
            SQL = SQL + " nnh_nai VARCHAR(3) DEFAULT '', "
            SQL = SQL + " nnh_sex VARCHAR(1) DEFAULT '', "
            SQL = SQL + " nnh_jumin VARCHAR(48) DEFAULT '', "
            SQL = SQL + " nnh_tel VARCHAR(13) DEFAULT '', "
            SQL = SQL + " nnh_juso VARCHAR(100) DEFAULT '', "
            ' In flag/text pairs such as this one, the one-character flag defaults to '0' and its
            ' text column defaults to '', so an untouched row reads as '0' with empty text.
            SQL = SQL + " nnh_gyungro VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_gyungrotext VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_bohoja VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_bohojatext VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_occupation VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_background VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_religion VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_hobby VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_married VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_riches VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_sleep VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_intake VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_outtake VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_likes VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_kita VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_bp VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_temperature VARCHAR(10) DEFAULT '', "
            SQL = SQL + " nnh_pulse VARCHAR(10) DEFAULT '', "
            SQL = SQL + " nnh_weight VARCHAR(10) DEFAULT '', "
            SQL = SQL + " nnh_height VARCHAR(10) DEFAULT '', "
            SQL = SQL + " nnh_cause VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_sgigan VARCHAR(8) DEFAULT '', "
            SQL = SQL + " nnh_egigan VARCHAR(8) DEFAULT '', "
            SQL = SQL + " nnh_outtreat VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_inhospital VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_incount VARCHAR(5) DEFAULT '', "
            SQL = SQL + " nnh_yoyang VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_yocount VARCHAR(5) DEFAULT '', "
            SQL = SQL + " nnh_hsk VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_skmyung VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_diathesis VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_diathesistext VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_familyhis VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_familyhistext VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_forecharacter VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_familyrelation VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_sanitation VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_sanitationtext VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_conduct VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_conducttext VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_posture VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_posturetext VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_emotion VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_emotiontext VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_friendship VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_friendshiptext VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_purpose VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_purposetext VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_delution VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_delutiontext VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_auditory VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_auditorytext VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_recognize VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_recognizetext VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_actuality VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_actualitytext VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_prognosis VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_prognosistext VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_protector VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_protectortext VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_skrecognize VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_skrecognizetext VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_future VARCHAR(255) DEFAULT '', "
            ' Ten one-character columns numbered 0 to 9, each defaulting to '0'.
            SQL = SQL + " nnh_incheck0 VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_incheck1 VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_incheck2 VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_incheck3 VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_incheck4 VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_incheck5 VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_incheck6 VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_incheck7 VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_incheck8 VARCHAR(1) DEFAULT '0', "
            SQL = SQL + " nnh_incheck9 VARCHAR(1) DEFAULT '0', "
            ' The a to d groups have four VARCHAR(20) columns each, while the e group below also
            ' has an unnumbered nnh_echeck, giving it five.
            SQL = SQL + " nnh_acheck1 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_acheck2 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_acheck3 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_acheck4 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_bcheck1 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_bcheck2 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_bcheck3 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_bcheck4 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_ccheck1 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_ccheck2 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_ccheck3 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_ccheck4 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_dcheck1 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_dcheck2 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_dcheck3 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_dcheck4 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_echeck VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_echeck1 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_echeck2 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_echeck3 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_echeck4 VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_bohojasign VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_nurse VARCHAR(20) DEFAULT '', "
            ' With no NOT NULL and no DEFAULT, an insert that omits this column stores NULL;
            ' MEDIUMBLOB holds up to 16,777,215 bytes.
            SQL = SQL + " nnh_nursesign MEDIUMBLOB, "
            SQL = SQL + " nnh_username VARCHAR(20) DEFAULT '', "
            SQL = SQL + " nnh_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " nnh_etc5 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " PRIMARY KEY ( nnh_auto ), "
            ' A composite index serves lookups on its leftmost columns. A filter on nnh_itauto, or
            ' on nnh_itauto plus nnh_ibymd, can use it; a filter on nnh_ymd alone cannot.
            SQL = SQL + " INDEX ibnsindex ( nnh_itauto, nnh_ibymd, nnh_ymd, nnh_check ), "
            ' The closing "))" ends both the index and the column list. The engine options below
            ' must come after it, because anything appended before it would be read as part of the
            ' column list.
            SQL = SQL + " INDEX nnhindex ( nnh_saup, nnh_chart, nnh_yuhyung, nnh_jinchal, nnh_suname, nnh_jumin )) "

            ' When DBEtc equals "4", the table is made with MariaDB's Aria engine and
            ' TRANSACTIONAL=0, which turns off Aria's crash-safe mode. In every other case the
            ' server's default engine is used.
            If WSREC.DBEtc = "4" Then
                SQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            ' DbName is passed along with the connection even though the statement already names
            ' the database.
            DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Builds the pet_ table. It repeats the leading column set also used by the gan_, fam_ and
    ''' aad_ tables, from _itauto through _ibymd, followed by three TEXT columns and signature and
    ''' name fields.
    ''' </summary>
    Public Sub SspetCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        ' Same guard as the other Subs: any returned row means the table is left untouched, even
        ' if its columns differ from this list.
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL + " pet_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL = SQL + " pet_itauto BIGINT NOT NULL, "
            ' pet_ymd is VARCHAR(8) while pet_ibymd below is VARCHAR(13), so values moved from the
            ' wider column into the narrower one must fit in 8 characters.
            SQL = SQL + " pet_ymd VARCHAR(8) NOT NULL, "
            ' pet_chart, pet_yuhyung and pet_suname are NOT NULL with no default here, unlike the
            ' nnh_ table, where the matching columns default to ''.
            SQL = SQL + " pet_chart VARCHAR(8) NOT NULL, "
            SQL = SQL + " pet_yuhyung CHAR(2) NOT NULL, "
            SQL = SQL + " pet_suname VARCHAR(50) NOT NULL, "
            SQL = SQL + " pet_check CHAR(1) DEFAULT '', "
            SQL = SQL + " pet_nai VARCHAR(3) DEFAULT '', "
            SQL = SQL + " pet_sex VARCHAR(1) DEFAULT '', "
            SQL = SQL + " pet_jumin VARCHAR(48) DEFAULT '', "
            SQL = SQL + " pet_jinchal VARCHAR(2) DEFAULT '', "
            SQL = SQL + " pet_tel VARCHAR(13) DEFAULT '', "
            SQL = SQL + " pet_bs VARCHAR(13) DEFAULT '', "
            SQL = SQL + " pet_juso VARCHAR(100) DEFAULT '', "
            SQL = SQL + " pet_ibymd VARCHAR(13) DEFAULT '', "
            ' TEXT columns are declared with no DEFAULT and stay nullable, so an omitted value
            ' becomes NULL, not ''; readers must handle both.
            SQL = SQL + " pet_jindan TEXT , "
            SQL = SQL + " pet_Jungsang TEXT , "
            SQL = SQL + " pet_sayu TEXT , "
            ' This VARCHAR has no DEFAULT either, so it also reads NULL when omitted, unlike the
            ' other short strings, which read ''.
            SQL = SQL + " pet_ctime VARCHAR(8) , "
            SQL = SQL + " pet_jisija VARCHAR(50) DEFAULT '', "
            SQL = SQL + " pet_suhengja VARCHAR(50) DEFAULT '', "
            SQL = SQL + " pet_username VARCHAR(20) DEFAULT '', "
            SQL = SQL + " pet_sign VARCHAR(100) DEFAULT '', "
            SQL = SQL + " pet_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " pet_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " pet_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " pet_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " pet_etc5 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " PRIMARY KEY ( pet_auto ), "
            ' This index has seven columns led by pet_ymd, so queries that filter on pet_chart
            ' without pet_ymd cannot seek on it.
            SQL = SQL + " INDEX petindex ( pet_ymd, pet_chart, pet_yuhyung, pet_suname, pet_jumin, pet_jinchal,  pet_ibymd ))"

            ' Same optional Aria clause, appended after the closing parenthesis of the column
            ' list.
            If WSREC.DBEtc = "4" Then
                SQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If


            DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Builds the ss_ table, the only one here without an auto-increment column; rows are
    ''' identified by the pair ss_gubun and ss_code.
    ''' </summary>
    Public Sub SsCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL + " ss_gubun VARCHAR(2) NOT NULL, "
            SQL = SQL + " ss_gubunmyung VARCHAR(255) DEFAULT '', "
            SQL = SQL + " ss_code VARCHAR(8) NOT NULL, "
            ' ss_myung is TEXT with no default, so a row inserted with only its key columns has
            ' NULL here.
            SQL = SQL + " ss_myung TEXT , "
            ' ss_username is VARCHAR(8), while the matching username columns in the other tables
            ' are VARCHAR(20).
            SQL = SQL + " ss_username VARCHAR(8) DEFAULT '', "
            SQL = SQL + " ss_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " ss_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " ss_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " ss_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " ss_etc5 VARCHAR(255) DEFAULT '', "
            ' The composite primary key rejects a repeated pair: inserting ('01','A') twice fails
            ' with a duplicate-key error, while ('01','A') and ('02','A') can both be stored.
            SQL = SQL + " PRIMARY KEY ( ss_gubun, ss_code )) "

            If WSREC.DBEtc = "4" Then
                SQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            ' Executed only on the zero-row path; a present table keeps whatever key it already
            ' has.
            DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Builds the gan_ table, with the same leading columns and index shape as pet_ but with three
    ''' TEXT columns and no time, signature or person fields.
    ''' </summary>
    Public Sub SsganCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL + " gan_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL = SQL + " gan_itauto BIGINT NOT NULL, "
            SQL = SQL + " gan_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL + " gan_chart VARCHAR(8) NOT NULL, "
            SQL = SQL + " gan_yuhyung CHAR(2) NOT NULL, "
            SQL = SQL + " gan_suname VARCHAR(50) NOT NULL, "
            SQL = SQL + " gan_check CHAR(1) DEFAULT '', "
            SQL = SQL + " gan_nai VARCHAR(3) DEFAULT '', "
            SQL = SQL + " gan_sex VARCHAR(1) DEFAULT '', "
            SQL = SQL + " gan_jumin VARCHAR(48) DEFAULT '', "
            SQL = SQL + " gan_jinchal VARCHAR(2) DEFAULT '', "
            SQL = SQL + " gan_tel VARCHAR(13) DEFAULT '', "
            SQL = SQL + " gan_bs VARCHAR(13) DEFAULT '', "
            SQL = SQL + " gan_juso VARCHAR(100) DEFAULT '', "
            SQL = SQL + " gan_ibymd VARCHAR(13) DEFAULT '', "
            ' gan_sang, gan_kyung and gan_iya are nullable TEXT, so each is NULL when an insert
            ' leaves it out.
            SQL = SQL + " gan_sang TEXT , "
            SQL = SQL + " gan_kyung TEXT , "
            SQL = SQL + " gan_iya TEXT , "
            SQL = SQL + " gan_username VARCHAR(20) DEFAULT '', "
            SQL = SQL + " gan_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " gan_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " gan_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " gan_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " gan_etc5 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " PRIMARY KEY ( gan_auto ), "
            ' The index column order matches pet_, fam_ and aad_, so the same filters can use the
            ' index on any of those tables.
            SQL = SQL + " INDEX ganindex ( gan_ymd, gan_chart, gan_yuhyung, gan_suname, gan_jumin, gan_jinchal,  gan_ibymd ))"

            If WSREC.DBEtc = "4" Then
                SQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            ' Runs the assembled statement, with or without the Aria suffix.
            DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Builds the fam_ table: the same leading columns as gan_ and two TEXT columns.
    ''' </summary>
    Public Sub SsfamCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL + " fam_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL = SQL + " fam_itauto BIGINT NOT NULL, "
            SQL = SQL + " fam_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL + " fam_chart VARCHAR(8) NOT NULL, "
            SQL = SQL + " fam_yuhyung CHAR(2) NOT NULL, "
            SQL = SQL + " fam_suname VARCHAR(50) NOT NULL, "
            SQL = SQL + " fam_check CHAR(1) DEFAULT '', "
            SQL = SQL + " fam_nai VARCHAR(3) DEFAULT '', "
            SQL = SQL + " fam_sex VARCHAR(1) DEFAULT '', "
            SQL = SQL + " fam_jumin VARCHAR(48) DEFAULT '', "
            SQL = SQL + " fam_jinchal VARCHAR(2) DEFAULT '', "
            SQL = SQL + " fam_tel VARCHAR(13) DEFAULT '', "
            SQL = SQL + " fam_bs VARCHAR(13) DEFAULT '', "
            SQL = SQL + " fam_juso VARCHAR(100) DEFAULT '', "
            SQL = SQL + " fam_ibymd VARCHAR(13) DEFAULT '', "
            ' fam_cham and fam_chi are nullable TEXT with no default.
            SQL = SQL + " fam_cham TEXT , "
            SQL = SQL + " fam_chi TEXT , "
            SQL = SQL + " fam_username VARCHAR(20) DEFAULT '', "
            SQL = SQL + " fam_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " fam_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " fam_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " fam_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " fam_etc5 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " PRIMARY KEY ( fam_auto ), "
            ' Led by fam_ymd, like the sibling tables' indexes.
            SQL = SQL + " INDEX famindex ( fam_ymd, fam_chart, fam_yuhyung, fam_suname, fam_jumin, fam_jinchal,  fam_ibymd ))"

            If WSREC.DBEtc = "4" Then
                SQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            ' Same execute step as the other Subs, reached only when the check returned no rows.
            DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Builds the jip_ table, whose shape differs from the others: jip_jinchal is VARCHAR(50)
    ''' instead of VARCHAR(2), jip_chart is TEXT, and the leading column set is absent.
    ''' </summary>
    Public Sub SsjipCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL + " jip_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL = SQL + " jip_itauto BIGINT NOT NULL, "
            ' Five NOT NULL columns with no defaults follow the key, from jip_jinchal through
            ' jip_dymd, and each insert must supply all of them.
            SQL = SQL + " jip_jinchal VARCHAR(50) NOT NULL, "
            SQL = SQL + " jip_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL + " jip_bd VARCHAR(255) NOT NULL, "
            SQL = SQL + " jip_dymd VARCHAR(8) NOT NULL, "
            ' jip_time is VARCHAR(4) defaulting to '', so a missing value reads as '', not NULL.
            SQL = SQL + " jip_time VARCHAR(4) DEFAULT '', "
            ' jip_jangso, jip_cham, jip_chart and jip_neyong are nullable TEXT with no default.
            SQL = SQL + " jip_jangso TEXT , "
            SQL = SQL + " jip_cham TEXT , "
            SQL = SQL + " jip_chart TEXT , "
            SQL = SQL + " jip_neyong TEXT , "
            SQL = SQL + " jip_check CHAR(1) DEFAULT '', "
            SQL = SQL + " jip_username VARCHAR(20) DEFAULT '', "
            SQL = SQL + " jip_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " jip_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " jip_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " jip_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " jip_etc5 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " PRIMARY KEY ( jip_auto ), "
            ' This three-column index serves filters on jip_ymd, or on jip_ymd plus jip_jinchal,
            ' but not on jip_bd alone.
            SQL = SQL + " INDEX jipindex ( jip_ymd, jip_jinchal, jip_bd))"

            If WSREC.DBEtc = "4" Then
                SQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            ' Executes only when the zero-row check passed.
            DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Builds the jak_ table: a date and a jinchal key, then five groups, each with a _jo and a
    ''' _chart VARCHAR(255) plus a _ne TEXT column.
    ''' </summary>
    Public Sub SsjakCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL + " jak_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL = SQL + " jak_itauto BIGINT NOT NULL, "
            SQL = SQL + " jak_ymd VARCHAR(8) NOT NULL, "
            ' jak_jinchal is NOT NULL VARCHAR(50), the same width as in jip_.
            SQL = SQL + " jak_jinchal VARCHAR(50) NOT NULL, "
            SQL = SQL + " jak_nurse VARCHAR(50) DEFAULT '' , "
            ' In each group the two VARCHAR columns default to '' while the TEXT column defaults
            ' to NULL, so a group left empty reads as '', '' and NULL.
            SQL = SQL + " jak_wonjo VARCHAR(255) DEFAULT '', "
            SQL = SQL + " jak_wonchart VARCHAR(255) DEFAULT '' , "
            SQL = SQL + " jak_wonne TEXT , "
            SQL = SQL + " jak_mijo VARCHAR(255) DEFAULT '', "
            SQL = SQL + " jak_michart VARCHAR(255) DEFAULT '' , "
            SQL = SQL + " jak_mine TEXT , "
            SQL = SQL + " jak_bejo VARCHAR(255) DEFAULT '', "
            SQL = SQL + " jak_bechart VARCHAR(255) DEFAULT '' , "
            SQL = SQL + " jak_bene TEXT , "
            SQL = SQL + " jak_chijo VARCHAR(255) DEFAULT '', "
            SQL = SQL + " jak_chichart VARCHAR(255) DEFAULT '' , "
            SQL = SQL + " jak_chine TEXT , "
            SQL = SQL + " jak_exjo VARCHAR(255) DEFAULT '', "
            SQL = SQL + " jak_exchart VARCHAR(255) DEFAULT '' , "
            SQL = SQL + " jak_exne TEXT , "
            SQL = SQL + " jak_check CHAR(1) DEFAULT '', "
            SQL = SQL + " jak_username VARCHAR(20) DEFAULT '', "
            SQL = SQL + " jak_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " jak_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " jak_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " jak_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " jak_etc5 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " PRIMARY KEY ( jak_auto ), "
            ' The index covers only jak_ymd and jak_jinchal, so lookups by any group column scan
            ' the table.
            SQL = SQL + " INDEX jakindex ( jak_ymd, jak_jinchal))"

            If WSREC.DBEtc = "4" Then
                SQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            ' Sent through DB_EXECUTE with the same connection and database name.
            DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

    ''' <summary>
    ''' Builds the aad_ table: the shared leading columns, then numbered code/name pairs, a long run
    ''' of CHAR(1) flags, and several date and name columns.
    ''' </summary>
    Public Sub SsAadCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SQL As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            SQL = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SQL = SQL + " aad_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SQL = SQL + " aad_itauto BIGINT NOT NULL, "
            SQL = SQL + " aad_ymd VARCHAR(8) NOT NULL, "
            SQL = SQL + " aad_chart VARCHAR(8) NOT NULL, "
            SQL = SQL + " aad_yuhyung CHAR(2) NOT NULL, "
            SQL = SQL + " aad_suname VARCHAR(50) NOT NULL, "
            SQL = SQL + " aad_check CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_nai VARCHAR(3) DEFAULT '', "
            SQL = SQL + " aad_sex VARCHAR(1) DEFAULT '', "
            SQL = SQL + " aad_jumin VARCHAR(48) DEFAULT '', "
            SQL = SQL + " aad_jinchal VARCHAR(2) DEFAULT '', "
            SQL = SQL + " aad_tel VARCHAR(13) DEFAULT '', "
            SQL = SQL + " aad_bs VARCHAR(13) DEFAULT '', "
            SQL = SQL + " aad_juso VARCHAR(100) DEFAULT '', "
            SQL = SQL + " aad_ibymd VARCHAR(13) DEFAULT '', "
            ' aad_jaeib and the flags below are CHAR(1) defaulting to ''. MySQL strips trailing
            ' pad spaces on retrieval, so an unset flag reads back as ''.
            SQL = SQL + " aad_jaeib CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_teymd VARCHAR(13) DEFAULT '', "
            SQL = SQL + " aad_ilsu VARCHAR(5) DEFAULT '', "
            ' Dates and jinchal values come in numbered pairs: junymd1 goes with junjin1, and
            ' junymd2 with junjin2.
            SQL = SQL + " aad_junymd1 VARCHAR(13) DEFAULT '', "
            SQL = SQL + " aad_junjin1 VARCHAR(2) DEFAULT '', "
            SQL = SQL + " aad_junymd2 VARCHAR(13) DEFAULT '', "
            SQL = SQL + " aad_junjin2 VARCHAR(2) DEFAULT '', "
            SQL = SQL + " aad_boname VARCHAR(50) DEFAULT '', "
            SQL = SQL + " aad_bojuso VARCHAR(255) DEFAULT '', "
            SQL = SQL + " aad_botel VARCHAR(13) DEFAULT '', "
            ' Four codes, skcode1 to skcode4, line up by number with skmyung1 to skmyung4. sucode1
            ' and sucode2 pair with sumyung1 and sumyung2 in the same way.
            SQL = SQL + " aad_skcode1 VARCHAR(13) DEFAULT '', "
            SQL = SQL + " aad_skcode2 VARCHAR(13) DEFAULT '', "
            SQL = SQL + " aad_skcode3 VARCHAR(13) DEFAULT '', "
            SQL = SQL + " aad_skcode4 VARCHAR(13) DEFAULT '', "
            SQL = SQL + " aad_skmyung1 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " aad_skmyung2 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " aad_skmyung3 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " aad_skmyung4 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " aad_sucode1 VARCHAR(13) DEFAULT '', "
            SQL = SQL + " aad_sucode2 VARCHAR(13) DEFAULT '', "
            SQL = SQL + " aad_sumyung1 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " aad_sumyung2 VARCHAR(255) DEFAULT '', "
            ' Unlike nnh_, where flags default to '0', these flags default to '', so code that
            ' reads both tables must treat '' as unset here.
            SQL = SQL + " aad_recov CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_impro CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_notimpro CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_nottrea CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_disagain CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_dismori CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_infehos CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_post CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_infeadmi CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_under48 CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_over48 CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_neon CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_mater CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_within CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_anest CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_after CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_autopsy CHAR(1) DEFAULT '', "
            SQL = SQL + " aad_yesno CHAR(1) DEFAULT '', "
            ' aad_folymd and aad_recymd are VARCHAR(8), narrower than the VARCHAR(13) date-like
            ' columns above.
            SQL = SQL + " aad_folymd VARCHAR(8) DEFAULT '', "
            SQL = SQL + " aad_recymd VARCHAR(8) DEFAULT '', "
            SQL = SQL + " aad_resi VARCHAR(50) DEFAULT '', "
            SQL = SQL + " aad_staff VARCHAR(50) DEFAULT '', "
            SQL = SQL + " aad_rra VARCHAR(50) DEFAULT '', "
            SQL = SQL + " aad_username VARCHAR(20) DEFAULT '', "
            SQL = SQL + " aad_etc1 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " aad_etc2 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " aad_etc3 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " aad_etc4 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " aad_etc5 VARCHAR(255) DEFAULT '', "
            SQL = SQL + " PRIMARY KEY ( aad_auto ), "
            ' Same seven-column order as the pet_, gan_ and fam_ indexes, led by aad_ymd.
            SQL = SQL + " INDEX aadindex ( aad_ymd, aad_chart, aad_yuhyung, aad_suname, aad_jumin, aad_jinchal,  aad_ibymd ))"

            ' The Aria suffix applies here exactly as in the other seven Subs.
            If WSREC.DBEtc = "4" Then
                SQL += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            ' Final step: the finished statement is executed only on the path where the table
            ' check found no rows.
            DB_EXECUTE(myCon, SQL, DbName)
        End If

    End Sub

End Class
