Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.OracleClient
Imports pelnodexModCommon

Partial Module modOtherConversion
    ''' <summary>
    ''' Looks up the existing key first and writes it as in_auto, so that REPLACE INTO, which in
    ''' MySQL deletes any row with the same key before inserting, overwrites that entry instead of
    ''' adding a second one.
    ''' </summary>
    Public Sub inputTableInsert(ByVal inR As modOtherStructure.inputRecord)
        inR.Auto = inAutoSeek(inR)

        Dim SQL As String = " REPLACE INTO input "
        SQL = SQL & " ( in_auto, in_gubun, in_header, in_chart, in_ymd, in_time, in_dup, in_dc, in_rl, in_section, in_user, "
        SQL = SQL & " in_var1, in_var2, in_var3, in_var4, in_var5, in_var6, in_var7, in_var8, in_var9, in_var10, "
        SQL = SQL & " in_var11, in_var12, in_var13, in_var14, in_var15, in_var16, in_var17, in_var18, in_var19, in_var20, "
        SQL = SQL & " in_var21, in_var22, in_var23, in_var24, in_var25, in_var26, in_var27, in_var28, in_var29, in_var30, "
        SQL = SQL & " in_inuser, in_indate, in_upuser, in_update, in_dcuser, in_dcdate, "
        SQL = SQL & " in_etc1, in_etc2, in_etc3, in_etc4, in_etc5, in_etc6, in_etc7, in_etc8, in_etc9, in_etc10 ) "
        SQL = SQL & " VALUES ( "
        SQL = SQL & " " & inR.Auto & ", '" & inR.Gubun & "', '" & inR.Header & "', '" & inR.Chart & "', '" & inR.Ymd & "', '" & inR.Time & "', " & inR.Dup & ", '" & inR.Dc & "', "
        SQL = SQL & " '" & inR.RL & "', '" & inR.Section & "', '" & inR.User & "', "
        SQL = SQL & " '" & inR.Var(1) & "', '" & inR.Var(2) & "', '" & inR.Var(3) & "', '" & inR.Var(4) & "', '" & inR.Var(5) & "', '" & inR.Var(6) & "', '" & inR.Var(7) & "', "
        SQL = SQL & " '" & inR.Var(8) & "', '" & inR.Var(9) & "', '" & inR.Var(10) & "', "
        SQL = SQL & " '" & inR.Var(11) & "', '" & inR.Var(12) & "', '" & inR.Var(13) & "', '" & inR.Var(14) & "', '" & inR.Var(15) & "', '" & inR.Var(16) & "', '" & inR.Var(17) & "', "
        SQL = SQL & " '" & inR.Var(18) & "', '" & inR.Var(19) & "', '" & inR.Var(20) & "', "
        SQL = SQL & " '" & inR.Var(21) & "', '" & inR.Var(22) & "', '" & inR.Var(23) & "', '" & inR.Var(24) & "', '" & inR.Var(25) & "', '" & inR.Var(26) & "', '" & inR.Var(27) & "', "
        SQL = SQL & " '" & inR.Var(28) & "', '" & inR.Var(29) & "', '" & inR.Var(30) & "', "
        SQL = SQL & " '" & inR.inUser & "', '" & inR.inDate & "', '" & inR.upUser & "', '" & inR.upDate & "', '" & inR.dcuser & "', '" & inR.dcDate & "', "
        SQL = SQL & " '" & inR.Etc1 & "', '" & inR.Etc2 & "', '" & inR.Etc3 & "', '" & inR.Etc4 & "', '" & inR.Etc5 & "', '" & inR.Etc6 & "', '" & inR.Etc7 & "', "
        SQL = SQL & " '" & inR.Etc8 & "', '" & inR.Etc9 & "', '" & inR.Etc10 & "' ) "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Returns the ca_auto of the first live row matching chart, insurance type, date, gubun and
    ''' etc, or 0 when none matches. For example, a chart with one live row keyed 57 for those
    ''' values gives 57. With no ORDER BY, the row picked among several matches is not fixed.
    ''' </summary>
    Public Function caAutoSeek(ByVal caR As modOtherStructure.caRecord) As Double
        Dim nRecord As Double
        Dim nTable As DataTable = Nothing

        Dim SQL As String = ""
        SQL = " SELECT ca_auto FROM ca "
        SQL = SQL & " WHERE ca_chart = '" & SqlText(caR.Chart) & "' "
        SQL = SQL & " AND ca_yuhyung = '" & SqlText(caR.Yuhyung) & "' "
        SQL = SQL & " AND ca_ymd = '" & SqlText(caR.Ymd) & "' "
        SQL = SQL & " AND ca_gubun = '" & SqlText(caR.Gubun) & "' "
        SQL = SQL & " AND ca_etc = '" & SqlText(caR.Etc) & "' "
        ' Rows flagged '1' in ca_dc are ignored, so a record matching only a flagged row is
        ' inserted as a new row and the flagged one stays. A NULL ca_dc also fails this test under
        ' SQL comparison rules.
        SQL = SQL & " AND ca_dc <> '1' "
        nTable = My_SELECT(myCon, SQL, WSREC.DBDir)
        If nTable.Rows.Count < 1 Then
            nRecord = 0
        Else
            nRecord = nTable.Rows(0).Item("ca_auto")
        End If
        Return nRecord
    End Function

    ''' <summary>
    ''' caR is passed ByRef so the caller gets back the key used. The steps run in this order: seek,
    ''' replace, then seek again when the key was 0.
    ''' </summary>
    Public Sub caTableInsert(ByRef caR As modOtherStructure.caRecord)
        caR.Auto = caAutoSeek(caR)

        Dim SQL As String = " REPLACE INTO ca "
        SQL = SQL & "  ( ca_auto, ca_chart, ca_yuhyung, ca_ymd, ca_gubun, ca_etc, ca_chamgo, ca_username, ca_dc, ca_indate, ca_update, ca_dcdate, ca_inuser, "
        SQL = SQL & " ca_upuser, ca_dcuser, ca_etc1, ca_etc2, ca_etc3, ca_etc4, ca_etc5 ) "
        SQL = SQL & " VALUES ( "
        SQL = SQL & " " & caR.Auto & ", '" & SqlText(caR.Chart) & "', '" & SqlText(caR.Yuhyung) & "', '" & SqlText(caR.Ymd) & "', '" & SqlText(caR.Gubun) & "', '" & SqlText(caR.Etc) & "', '" & SqlText(caR.Chamgo) & "', '" & SqlText(caR.Username) & "', "
        SQL = SQL & " '" & SqlText(caR.Dc) & "', '" & SqlText(caR.inDate) & "', '" & SqlText(caR.upDate) & "', '" & SqlText(caR.dcDate) & "', '" & SqlText(caR.inUser) & "', '" & SqlText(caR.upUser) & "', '" & SqlText(caR.dcUser) & "', '', '', '', '', '' ) "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)

        ' A zero key means no live row matched before the insert. The same lookup then reads back
        ' the key the table stored for the new row, so caR.Auto is nonzero afterwards whenever
        ' that row can be found again.
        If caR.Auto = 0 Then
            caR.Auto = caAutoSeek(caR)
        End If
    End Sub

    ''' <summary>
    ''' The table name is a parameter, so one lookup serves any table with the cap_ columns. A row
    ''' is identified by its parent ca key plus cap_no, skipping rows flagged '1' in cap_dc.
    ''' </summary>
    Function capAutoSeek(ByVal capTbl As String, ByVal capR As modOtherStructure.capRecord) As Double
        Dim nRecord As Double
        Dim nTable As DataTable = Nothing

        Dim SQL As String = ""
        SQL = " SELECT cap_auto FROM " & capTbl & " "
        SQL = SQL & " WHERE cap_caauto = '" & capR.caAuto & "' "
        SQL = SQL & " AND cap_no = " & capR.No & " "
        SQL = SQL & " AND cap_dc <> '1' "
        nTable = My_SELECT(myCon, SQL, WSREC.DBDir)
        If nTable.Rows.Count < 1 Then
            nRecord = 0
        Else
            nRecord = nTable.Rows(0).Item("cap_auto")
        End If

        Return nRecord
    End Function

    ''' <summary>
    ''' capR is ByVal, so the key found here is not passed back to the caller. capR.caAuto should
    ''' already hold the parent key, which caTableInsert fills in.
    ''' </summary>
    Sub capTableInsert(ByVal capTbl As String, ByVal capR As modOtherStructure.capRecord)
        capR.Auto = capAutoSeek(capTbl, capR)

        Dim SQL As String = " REPLACE INTO " & capTbl & " "
        SQL = SQL & " ( cap_auto, cap_caauto, cap_chart, cap_yuhyung, cap_ymd, cap_gubun, cap_etc, cap_no, cap_path, cap_index, cap_image, cap_dc, cap_indate, cap_update, "
        SQL = SQL & " cap_dcdate, cap_inuser, cap_upuser, cap_dcuser, cap_etc1, cap_etc2, cap_etc3, cap_etc4, cap_etc5 ) "
        SQL = SQL & " VALUES ( "
        SQL = SQL & " " & capR.Auto & ", " & capR.caAuto & ", '" & SqlText(capR.Chart) & "', '" & SqlText(capR.Yuhyung) & "', '" & SqlText(capR.Ymd) & "', '" & SqlText(capR.Gubun) & "', '" & SqlText(capR.Etc) & "', " & capR.No & ", "
        ' ?1 marks where cap_image goes. The statement is not run by My_EXECUTE but is handed to
        ' byteToBlobField together with capR.imgBuffer.
        SQL = SQL & " '" & SqlText(capR.Path) & "', '" & SqlText(capR.Index) & "', ?1, '" & SqlText(capR.Dc) & "', '" & SqlText(capR.inDate) & "', '" & SqlText(capR.upDate) & "', '" & SqlText(capR.dcDate) & "', '" & SqlText(capR.inUser) & "', "
        SQL = SQL & " '" & SqlText(capR.upUser) & "', '" & SqlText(capR.dcUser) & "', '', '', '', '', '' ) "
        Call byteToBlobField(myCon, SQL, WSREC.DBDir, capR.imgBuffer)
    End Sub
End Module

Module modOtherDatabaseConnect
    ''' <summary>
    ''' Builds an Oracle descriptor from the record, with host from Server, SID from Database and
    ''' the port fixed at 1521. Returns True once Open succeeds. On failure it shows the exception
    ''' message and returns False, but orCon still holds the unopened connection object.
    ''' </summary>
    Public Function oracleConnect(ByVal selR As modOtherStructure.selectRecord, ByRef orCon As OracleConnection) As Boolean
        Dim ConnectPath As String = ""

        ConnectPath = "Data Source= (DESCRIPTION = "
        ConnectPath = ConnectPath & " (ADDRESS_LIST = (ADDRESS = (PROTOCOL = TCP)(HOST = " & selR.Server & ")(PORT = 1521)))"
        ConnectPath = ConnectPath & " (CONNECT_DATA = (SID = " & selR.Database & ")(SERVER = DEDICATED))) ; "
        ConnectPath = ConnectPath & "User id= " & selR.ID & ";"
        ConnectPath = ConnectPath & "Password= " & selR.Password & ";"

        orCon = New OracleClient.OracleConnection(ConnectPath)
        Try
            orCon.Open()
            oracleConnect = True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            oracleConnect = False
        End Try
    End Function

    ''' <summary>
    ''' DataAdapter.Fill opens a closed connection itself and restores its state afterwards, so this
    ''' works whether or not tCon is open. The query text is run exactly as given.
    ''' </summary>
    Public Function or_Select(ByVal tCon As OracleClient.OracleConnection, ByVal SQuery As String) As DataTable
        Dim nTable As New DataTable
        Dim DAdapter As New OracleClient.OracleDataAdapter
        Dim comm As New OracleClient.OracleCommand

        comm = New OracleClient.OracleCommand(SQuery, tCon)
        DAdapter.SelectCommand = comm
        DAdapter.Fill(nTable)
        or_Select = nTable
    End Function

    ''' <summary>
    ''' ExecuteNonQuery needs an open connection, so tCon should come from a successful
    ''' oracleConnect. Errors are not caught here and reach the caller.
    ''' </summary>
    Public Sub or_Execute(ByVal tCon As OracleClient.OracleConnection, ByVal SQuery As String)
        Dim comm As New OracleClient.OracleCommand

        comm = New OracleClient.OracleCommand(SQuery, tCon)
        comm.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Opens a Jet 4.0 OLE DB connection to the file at dbPath and returns it through mbCon. Unlike
    ''' oracleConnect, a failure to open is not caught, so the exception reaches the caller.
    ''' </summary>
    Friend Sub mbLoad(ByRef mbCon As OleDb.OleDbConnection, ByVal dbPath As String)
        Dim oledbString As String

        mbCon = New OleDb.OleDbConnection
        oledbString = "Provider=MicroSoft.Jet.OLEDB.4.0;"
        oledbString = oledbString & "Data Source=" & dbPath & ";"

        mbCon.ConnectionString = oledbString
        mbCon.Open()
    End Sub

    ''' <summary>
    ''' Fills a new DataTable from the query on tCon. An empty result gives a table with columns but
    ''' no rows.
    ''' </summary>
    Friend Function mbSelect(ByVal tCon As OleDb.OleDbConnection, ByVal SQL As String) As DataTable
        Dim nTable As New DataTable
        Dim nAdapter As New OleDb.OleDbDataAdapter
        Dim nCommand As OleDb.OleDbCommand

        nCommand = New OleDb.OleDbCommand(SQL, tCon)
        nAdapter.SelectCommand = nCommand
        nAdapter.Fill(nTable)

        mbSelect = nTable
    End Function

    ''' <summary>
    ''' Expects the connection that mbLoad opened. The statement runs as given, and its affected-row
    ''' count is discarded.
    ''' </summary>
    Friend Sub mbExecute(ByVal tCon As OleDb.OleDbConnection, ByVal SQL As String)
        Dim tComm As New OleDb.OleDbCommand(SQL, tCon)
        tComm.ExecuteNonQuery()
    End Sub
End Module
