' Creates the hcheop group of tables on first use. Each method asks TableSchema_SetDataTable for
' the schema of tbName in DbName. Only when that returns no rows does it build a CREATE TABLE
' statement and run it through DB_EXECUTE on the given connection. tbName drives only the
' existence check, and every method creates a fixed table name, so a caller must pass the matching
' name or the check and the create refer to different tables. IF NOT EXISTS makes a repeated
' create a no-op on the server.
Imports MySql.Data.MySqlClient
Imports cspVarSetup
Imports cspCalculateStructure
Imports cspModCommon

Partial Public Class clsConnection

    ''' <summary>
    ''' Unlike the other tables, hcheopdatalist gets no primary key, only the non-unique cdlindex1
    ''' on cdl_cdauto, so duplicate rows are accepted.
    ''' </summary>
    Private Sub hCheopDataListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim otDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If otDt.Rows.Count = 0 Then
            Dim SqlTxt As String = " CREATE TABLE IF NOT EXISTS hcheopdatalist( "
            SqlTxt += " cdl_cdauto INT NOT NULL DEFAULT 0, "
            SqlTxt += " cdl_code VARCHAR(20) NOT NULL DEFAULT '', "
            SqlTxt += " cdl_yakje VARCHAR(255) NOT NULL DEFAULT 0, "
            SqlTxt += " cdl_volumn INT NOT NULL DEFAULT 0, "
            SqlTxt += " cdl_danwi VARCHAR(10) NOT NULL DEFAULT '',"
            SqlTxt += " cdl_dup INT(3) NOT NULL DEFAULT 0, "
            SqlTxt += " INDEX cdlindex1(cdl_cdauto))"

            ' The engine options are appended after the closing parenthesis, where table options
            ' must go. This table gets the MariaDB Aria engine only when WSREC.DBEtc is "4";
            ' otherwise the server's default engine is used.
            If WSREC.DBEtc = "4" Then
                SqlTxt += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            DB_EXECUTE(myCon, SqlTxt, DbName)
        End If
    End Sub

    Private Sub hCheopCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim otDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If otDt.Rows.Count = 0 Then
            Dim SqlTxt As String = " CREATE TABLE IF NOT EXISTS hcheop("
            SqlTxt += " ch_gubun VARCHAR(10) NOT NULL DEFAULT '',"
            SqlTxt += " ch_code VARCHAR(20) NOT NULL DEFAULT '',"
            SqlTxt += " ch_myung VARCHAR(100) NOT NULL DEFAULT '',"
            SqlTxt += " ch_hanja VARCHAR(100) NOT NULL DEFAULT '', "
            SqlTxt += " ch_chejil VARCHAR(100) NOT NULL DEFAULT '', "
            SqlTxt += " ch_page VARCHAR(10) NOT NULL DEFAULT '', "
            SqlTxt += " ch_chamgo TEXT NOT NULL DEFAULT '',"
            ' The key pairs ch_gubun with ch_code, so the same ch_code may appear once under each
            ' ch_gubun value.
            SqlTxt += " PRIMARY KEY(ch_gubun, ch_code), "
            SqlTxt += " INDEX cheopidx1(ch_myung), "
            SqlTxt += " INDEX cheopidx2(ch_chejil) "
            SqlTxt += " ) "
            SqlTxt += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlTxt, DbName)
        End If
    End Sub

    Private Sub hCheopBunryuCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim otDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If otDt.Rows.Count = 0 Then
            Dim SqlTxt As String = " CREATE TABLE IF NOT EXISTS hcheopbunryu("
            SqlTxt += " chb_chcode VARCHAR(20) NOT NULL DEFAULT '', "
            SqlTxt += " chb_bunryu1 VARCHAR(50) NOT NULL DEFAULT '', "
            SqlTxt += " chb_bunryu2 VARCHAR(50) NOT NULL DEFAULT '', "
            SqlTxt += " chb_bunryu3 VARCHAR(50) NOT NULL DEFAULT '', "
            SqlTxt += " chb_memo TEXT NOT NULL DEFAULT '', "
            ' chb_bunryu3 is outside the key, so two rows for one code that differ only in
            ' chb_bunryu3 collide on insert.
            SqlTxt += " PRIMARY KEY(chb_chcode, chb_bunryu1, chb_bunryu2), "
            ' chbidx1 also serves lookups on chb_bunryu1 alone as its leftmost prefix, while
            ' chbidx2 covers chb_bunryu2 by itself.
            SqlTxt += " INDEX chbidx1(chb_bunryu1, chb_bunryu2), "
            SqlTxt += " INDEX chbidx2(chb_bunryu2), "
            SqlTxt += " INDEX chbidx3(chb_bunryu3) "
            SqlTxt += " ) "
            SqlTxt += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlTxt, DbName)
        End If
    End Sub

    Private Sub hCheopListCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim otDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If otDt.Rows.Count = 0 Then
            Dim SqlTxt As String = " CREATE TABLE IF NOT EXISTS hcheoplist("
            SqlTxt += " chl_chcode VARCHAR(20) NOT NULL DEFAULT '', "
            SqlTxt += " chl_yakjecode VARCHAR(8) NOT NULL DEFAULT '', "
            SqlTxt += " chl_yakje VARCHAR(30) NOT NULL DEFAULT '', "
            SqlTxt += " chl_volumn INT(11) NOT NULL DEFAULT 0, "
            SqlTxt += " chl_danwi VARCHAR(10) NOT NULL DEFAULT '', "
            ' There is at most one row per chl_yakjecode within a given chl_chcode. chlidx1
            ' supports lookup from a chl_yakjecode value back to every chl_chcode row that uses
            ' it.
            SqlTxt += " PRIMARY KEY(chl_chcode, chl_yakjecode), "
            SqlTxt += " INDEX chlidx1(chl_yakjecode) "
            SqlTxt += " ) "
            SqlTxt += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlTxt, DbName)
        End If
    End Sub
    Private Sub hCheopSymptomCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim otDt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If otDt.Rows.Count = 0 Then
            Dim SqlTxt As String = " CREATE TABLE IF NOT EXISTS hcheopsymptom("
            SqlTxt += " chs_chcode VARCHAR(20) NOT NULL DEFAULT '', "
            SqlTxt += " chs_symptom VARCHAR(255) NOT NULL DEFAULT '', "
            SqlTxt += " chs_symptomhanja VARCHAR(255) NOT NULL DEFAULT '', "
            ' Each symptom text is stored once per chs_chcode, and chsidx1 lets a symptom be
            ' searched across all codes.
            SqlTxt += " PRIMARY KEY(chs_chcode, chs_symptom), "
            SqlTxt += " INDEX chsidx1(chs_symptom) "
            SqlTxt += " ) "
            SqlTxt += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlTxt, DbName)
        End If
    End Sub


End Class
