Imports MySql.Data.MySqlClient

Partial Public Class clsConnection

    ''' <summary>
    ''' The capture header table "ca" of the "cap" area, with the columns that caTableInsert writes.
    ''' ca_auto numbers the headers; a row written with ca_auto 0 gets the next number.
    ''' </summary>
    Private Sub CaptureCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim idx As String = ""

        ' The table counts as missing only when the schema read returns no rows. An existing table
        ' is left untouched even if its columns differ, because this method has no upgrade branch.
        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            idx = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            ' MySQL requires an AUTO_INCREMENT column to be indexed; here it is the sole primary
            ' key, so rows sharing chart, date and type can still be stored as separate headers.
            idx = idx & " ca_auto BIGINT NOT NULL AUTO_INCREMENT, "
            idx = idx & " ca_chart VARCHAR(8) NOT NULL, "
            idx = idx & " ca_yuhyung VARCHAR(2) DEFAULT '', "
            idx = idx & " ca_ymd VARCHAR(8) NOT NULL, "
            idx = idx & " ca_gubun VARCHAR(1) DEFAULT '', "
            idx = idx & " ca_etc VARCHAR(20) DEFAULT '', "
            ' TEXT gets no DEFAULT here, so an insert that omits ca_chamgo leaves it NULL rather
            ' than empty.
            idx = idx & " ca_chamgo TEXT, "
            idx = idx & " ca_username VARCHAR(20) DEFAULT '', "
            idx = idx & " ca_dc VARCHAR(1) DEFAULT '', "
            idx = idx & " ca_indate VARCHAR(20) DEFAULT '', "
            idx = idx & " ca_update VARCHAR(20) DEFAULT '', "
            idx = idx & " ca_dcdate VARCHAR(20) DEFAULT '', "
            idx = idx & " ca_inuser VARCHAR(20) DEFAULT '', "
            idx = idx & " ca_upuser VARCHAR(20) DEFAULT '', "
            idx = idx & " ca_dcuser VARCHAR(20) DEFAULT '', "
            idx = idx & " ca_etc1 VARCHAR(255) DEFAULT '', "
            idx = idx & " ca_etc2 VARCHAR(255) DEFAULT '', "
            idx = idx & " ca_etc3 VARCHAR(255) DEFAULT '', "
            idx = idx & " ca_etc4 VARCHAR(255) DEFAULT '', "
            idx = idx & " ca_etc5 VARCHAR(255) DEFAULT '', "
            idx = idx & " PRIMARY KEY ( ca_auto ), "
            ' The index is usable from its leftmost columns, so a lookup by ca_chart alone, or by
            ' ca_chart and ca_yuhyung, can use it; a lookup by ca_ymd alone cannot.
            idx = idx & " INDEX caindex ( ca_chart, ca_yuhyung, ca_ymd, ca_gubun, ca_etc, ca_dc )) "

            ' Appended after the closing parenthesis of the column list, so the options apply to
            ' the whole table. Any other DBEtc value leaves the engine choice to the server.
            If WSREC.DBEtc = "4" Then
                idx = idx & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, idx, DbName)
        End If
    End Sub

    ''' <summary>
    ''' A yearly capture image table ("cap" plus the year) of the "cap" area, with the columns that
    ''' capTableInsert writes; cap_caauto is the ca_auto of the image's header.
    ''' </summary>
    Private Sub CaptureImageCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim idx As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            idx = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            idx = idx & " cap_auto BIGINT NOT NULL AUTO_INCREMENT, "
            ' Defaults to 0 when no header number is supplied, so an image row can exist without
            ' pointing at a header.
            idx = idx & " cap_caauto BIGINT NOT NULL DEFAULT 0, "
            idx = idx & " cap_chart VARCHAR(8) NOT NULL, "
            idx = idx & " cap_yuhyung VARCHAR(2) DEFAULT '', "
            idx = idx & " cap_ymd VARCHAR(8) NOT NULL, "
            idx = idx & " cap_gubun VARCHAR(1) DEFAULT '', "
            idx = idx & " cap_etc VARCHAR(20) DEFAULT '', "
            ' Together with cap_caauto this orders the images under one header, matching the first
            ' two columns of capindex.
            idx = idx & " cap_no INTEGER NOT NULL DEFAULT 0, "
            idx = idx & " cap_path VARCHAR(255) DEFAULT '', "
            idx = idx & " cap_index VARCHAR(1) DEFAULT '', "
            ' The image bytes are stored in the row itself; LONGBLOB allows up to 4 GB, and an
            ' insert that omits it leaves NULL.
            idx = idx & " cap_image LONGBLOB, "
            idx = idx & " cap_dc VARCHAR(1) DEFAULT '', "
            idx = idx & " cap_indate VARCHAR(20) DEFAULT '', "
            idx = idx & " cap_update VARCHAR(20) DEFAULT '', "
            idx = idx & " cap_dcdate VARCHAR(20) DEFAULT '', "
            idx = idx & " cap_inuser VARCHAR(20) DEFAULT '', "
            idx = idx & " cap_upuser VARCHAR(20) DEFAULT '', "
            idx = idx & " cap_dcuser VARCHAR(20) DEFAULT '', "
            idx = idx & " cap_etc1 VARCHAR(255) DEFAULT '', "
            idx = idx & " cap_etc2 VARCHAR(255) DEFAULT '', "
            idx = idx & " cap_etc3 VARCHAR(255) DEFAULT '', "
            idx = idx & " cap_etc4 VARCHAR(255) DEFAULT '', "
            idx = idx & " cap_etc5 VARCHAR(255) DEFAULT '', "
            idx = idx & " PRIMARY KEY ( cap_auto ), "
            ' Two separate indexes serve two access paths: images of one header in cap_no order,
            ' and images of one chart by date without going through the header table.
            idx = idx & " INDEX capindex ( cap_caauto, cap_no, cap_dc ), "
            idx = idx & " INDEX capchartindex ( cap_chart, cap_ymd )) "

            If WSREC.DBEtc = "4" Then
                idx = idx & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, idx, DbName)
        End If
    End Sub

    ''' <summary>
    ''' The screen-input table "input", with the columns that inputTableInsert writes (thirty values
    ''' in_var1 to in_var30 per row). in_auto numbers the rows.
    ''' </summary>
    Private Sub InputCreate(myCon As MySqlConnection, DbName As String, tbName As String)
        Dim idx As String = ""

        If TableSchema_SetDataTable(myCon, DbName, tbName).Rows.Count = 0 Then
            idx = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            idx = idx & " in_auto BIGINT NOT NULL AUTO_INCREMENT, "
            idx = idx & " in_gubun VARCHAR(2) DEFAULT '', "
            idx = idx & " in_header VARCHAR(2) DEFAULT '', "
            idx = idx & " in_chart VARCHAR(8) NOT NULL, "
            idx = idx & " in_ymd VARCHAR(8) NOT NULL, "
            idx = idx & " in_time VARCHAR(6) DEFAULT '', "
            ' Defaults to 0, so rows that do not set it all share in_dup 0 and are told apart only
            ' by in_auto.
            idx = idx & " in_dup INTEGER NOT NULL DEFAULT 0, "
            idx = idx & " in_dc VARCHAR(1) DEFAULT '0', "
            idx = idx & " in_rl VARCHAR(20) DEFAULT '', "
            idx = idx & " in_section VARCHAR(255) DEFAULT '', "
            idx = idx & " in_user VARCHAR(20) DEFAULT '', "
            ' Each pass appends one column, e.g. i = 3 gives " in_var3 VARCHAR(255) DEFAULT '', ".
            ' Every fragment ends in a comma because later columns and the key always follow.
            For i As Integer = 1 To 30
                idx = idx & " in_var" & i & " VARCHAR(255) DEFAULT '', "
            Next
            idx = idx & " in_inuser VARCHAR(20) DEFAULT '', "
            idx = idx & " in_indate VARCHAR(20) DEFAULT '', "
            idx = idx & " in_upuser VARCHAR(20) DEFAULT '', "
            idx = idx & " in_update VARCHAR(20) DEFAULT '', "
            idx = idx & " in_dcuser VARCHAR(20) DEFAULT '', "
            idx = idx & " in_dcdate VARCHAR(20) DEFAULT '', "
            ' Same pattern as the in_var loop, producing in_etc1 to in_etc10 after the audit
            ' columns.
            For i As Integer = 1 To 10
                idx = idx & " in_etc" & i & " VARCHAR(255) DEFAULT '', "
            Next
            idx = idx & " PRIMARY KEY ( in_auto ), "
            ' Column order puts in_gubun and in_header first, so queries must filter on those to
            ' benefit; a search by in_chart alone cannot use this index.
            idx = idx & " INDEX inindex ( in_gubun, in_header, in_chart, in_ymd, in_dup, in_dc )) "

            If WSREC.DBEtc = "4" Then
                idx = idx & " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If

            DB_EXECUTE(myCon, idx, DbName)
        End If
    End Sub

End Class
