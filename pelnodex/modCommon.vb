Namespace pelnodexModCommon

    Partial Public Module modCommon

        ''' <summary>The program's folder; SuClient.ini is read from here.</summary>
        Public BasePath As String = ""

        ''' <summary>The one shared connection to the target MariaDB, opened by DbConLoad.</summary>
        Public myCon As MySqlConnection

        Public WSREC As pelnodexVarSetup.clsVarSetup.SuRec

        ''' <summary>Name of the database server's computer, offered as the source server on the screens.</summary>
        Public COMNAME As String = ""

        ''' <summary>The user written into the *_username columns of converted rows.</summary>
        Public USERNAME As String = ""

        ''' <summary>
        ''' Reads the setup from SuClient.ini and opens myCon through clsConnection.Connect.
        ''' Returns False when the server cannot be reached.
        ''' </summary>
        Public Function DbConLoad(Optional ByVal showMessage As Boolean = True) As Boolean

            ' The library cannot reference the program, so its clsConnection is made by ProgId.
            Dim cls As Object = CreateObject("clsConnection_NET.clsConnection")

            Dim server As String = Trim(cls.ClientSetupRead(BasePath, "0002", "101"))
            If server = "" Then server = "localhost"

            With WSREC
                .DBDir = Trim(cls.ClientSetupRead(BasePath, "0002", "102"))
                .JinryoDir = Trim(cls.ClientSetupRead(BasePath, "0002", "103"))
                .MisDir = Trim(cls.ClientSetupRead(BasePath, "0002", "104"))
                .DBEtc = Trim(cls.ClientSetupRead(BasePath, "0002", "105"))
                .Setup237 = Trim(cls.ClientSetupRead(BasePath, "0002", "107"))
                .JaboPer = Trim(cls.ClientSetupRead(BasePath, "0002", "108"))
                .IlbanPer = Trim(cls.ClientSetupRead(BasePath, "0002", "109"))
            End With

            cls.Connect("3", server, WSREC.DBDir)
            myCon = cls.Con

            If myCon Is Nothing OrElse myCon.State <> ConnectionState.Open Then
                If showMessage Then
                    MessageBox.Show("데이터베이스 서버(" & server & ")에 연결할 수 없습니다." & vbCrLf &
                                    "SuClient.ini의 서버와 포트를 확인하세요.", "milaVia", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                Return False
            End If

            myCon.ChangeDatabase(WSREC.DBDir)
            Return True

        End Function

        ''' <summary>COMNAME: the database server's name from SuClient.ini, else this computer's name.</summary>
        Public Sub ComNameSeek()
            Dim cls As Object = CreateObject("clsConnection_NET.clsConnection")
            COMNAME = Trim(cls.ClientSetupRead(BasePath, "0002", "101"))
            If COMNAME = "" Then COMNAME = Environment.MachineName
        End Sub

        ' One clsConnection serves the library's database calls; the library cannot reference the program,
        ' so it is made by its ProgId.
        Private mCls As Object

        Friend Function Cls() As Object
            If mCls Is Nothing Then mCls = CreateObject("clsConnection_NET.clsConnection")
            Return mCls
        End Function

        ''' <summary>Runs a query on database dbName (blank: WSREC.DBDir); never Nothing.</summary>
        Public Function My_SELECT(ByVal con As MySqlConnection, ByVal sql As String, Optional ByVal dbName As String = "") As DataTable
            If Trim(dbName) = "" Then dbName = WSREC.DBDir
            Return Cls().DB_SELECT(con, sql, dbName)
        End Function

        ''' <summary>Runs a statement on database dbName (blank: WSREC.DBDir); returns the rows affected, -1 on error.</summary>
        Public Function My_EXECUTE(ByVal con As MySqlConnection, ByVal sql As String, Optional ByVal dbName As String = "") As Integer
            Return My_EXECUTE(con, sql, dbName, New Object() {})
        End Function

        ''' <summary>My_EXECUTE with the values as parameters @p0, @p1, ...</summary>
        Public Function My_EXECUTE(ByVal con As MySqlConnection, ByVal sql As String, ByVal dbName As String, ByVal ParamArray values() As Object) As Integer
            If Trim(dbName) = "" Then dbName = WSREC.DBDir
            If UCase(con.Database) <> UCase(dbName) Then con.ChangeDatabase(dbName)
            Try
                Using cmd As New MySqlCommand(sql, con) With {.CommandTimeout = 600}
                    For i As Integer = 0 To values.Length - 1
                        cmd.Parameters.AddWithValue("@p" & i, values(i))
                    Next
                    Return cmd.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                Cls().ErrLog2(ex.Message & "/ Query => " & sql)
                Return -1
            End Try
        End Function

        ''' <summary>Runs a query on an open SQL Server connection (the source system), in dbName when one is given.</summary>
        Public Function MSSQL_SELECT(ByVal con As SqlClient.SqlConnection, ByVal sql As String, Optional ByVal dbName As String = "") As DataTable
            Dim dt As New DataTable
            If Trim(dbName) <> "" AndAlso UCase(con.Database) <> UCase(dbName) Then con.ChangeDatabase(dbName)
            Try
                Using cmd As New SqlClient.SqlCommand(sql, con) With {.CommandTimeout = 600}
                    Call New SqlClient.SqlDataAdapter(cmd).Fill(dt)
                End Using
            Catch ex As Exception
                Cls().ErrLog2(ex.Message & "/ Query => " & sql)
            End Try
            Return dt
        End Function

        ''' <summary>Key of the resident-number encryption, from SuClient.ini.</summary>
        Private Function EncKey() As String
            Return Trim(Cls().ClientSetupRead(BasePath, "0002", "110"))
        End Function

        ''' <summary>An SQL expression (not quoted) that stores value encrypted with MariaDB's AES.</summary>
        Public Function Encryptsql(ByVal value As String) As String
            Return "HEX(AES_ENCRYPT('" & MySqlHelper.EscapeString(value & "") & "', '" & MySqlHelper.EscapeString(EncKey()) & "'))"
        End Function

        ''' <summary>
        ''' An SQL expression that reads back a column written by Encryptsql, followed by "AS aliasName"
        ''' when an alias is given; also usable in a WHERE clause.
        ''' </summary>
        Public Function Decryptsql(ByVal column As String, Optional ByVal aliasName As String = "") As String
            Decryptsql = "CAST(AES_DECRYPT(UNHEX(" & column & "), '" & MySqlHelper.EscapeString(EncKey()) & "') AS CHAR)"
            If Trim(aliasName) <> "" Then Decryptsql = Decryptsql & " AS " & aliasName
        End Function

        ''' <summary>
        ''' A resident number as the caller holds it, with its encryption type. Values read through
        ''' Decryptsql are already plain, whatever their row's *_enctype ("Y", the setting 107 that the
        ''' writers copy there); only "H" marks a value still in the stored form of Encryptsql (the hex
        ''' text, as in an exported sheet), which MariaDB decrypts here.
        ''' </summary>
        Public Function DecryptValue(ByVal value As String, ByVal encType As String) As String
            If UCase(Trim(encType)) <> "H" Then Return value
            Using cmd As New MySqlCommand("SELECT CAST(AES_DECRYPT(UNHEX(@value), @key) AS CHAR)", myCon)
                cmd.Parameters.AddWithValue("@value", Trim(value))
                cmd.Parameters.AddWithValue("@key", EncKey())
                Return cmd.ExecuteScalar() & ""
            End Using
        End Function

        ''' <summary>
        ''' Whether table tableName exists in database dbName (blank: WSREC.DBDir). When it does not and
        ''' createIfMissing is set, clsConnection.TableCreate builds it from its layout for the data area
        ''' dataDir ("", "jinryo", "history", ...), and the result tells whether it exists now.
        ''' </summary>
        Public Function TableExist(ByVal con As MySqlConnection, ByVal dataDir As String, ByVal dbName As String, ByVal tableName As String, Optional ByVal createIfMissing As Boolean = False) As Boolean
            If Trim(dbName) = "" Then dbName = WSREC.DBDir
            If TableFound(con, dbName, tableName) Then Return True
            If Not createIfMissing Then Return False
            TableCreate(con, dataDir, dbName, tableName)
            Return TableFound(con, dbName, tableName)
        End Function

        ' TableCreate makes every name lower case, so the name is compared without case.
        Private Function TableFound(ByVal con As MySqlConnection, ByVal dbName As String, ByVal tableName As String) As Boolean
            Using cmd As New MySqlCommand("SELECT COUNT(*) FROM information_schema.TABLES WHERE TABLE_SCHEMA = @db AND LOWER(TABLE_NAME) = LOWER(@tbl)", con)
                cmd.Parameters.AddWithValue("@db", Trim(dbName))
                cmd.Parameters.AddWithValue("@tbl", Trim(tableName))
                Return CInt(cmd.ExecuteScalar()) > 0
            End Using
        End Function

        ''' <summary>Creates (or brings up to date) one table through clsConnection.TableCreate.</summary>
        Public Sub TableCreate(ByVal con As MySqlConnection, ByVal dataDir As String, ByVal dbName As String, ByVal tableName As String)
            Cls().TableCreate(WSREC, con, dbName, tableName, dataDir)
        End Sub

        ''' <summary>
        ''' Runs a statement whose binary values are written ?1, ?2, ... in its text: blobs(0) is ?1, and so on.
        ''' </summary>
        Public Sub byteToBlobField(ByVal con As MySqlConnection, ByVal sql As String, ByVal dbName As String, ByVal ParamArray blobs As Byte()())
            If Trim(dbName) = "" Then dbName = WSREC.DBDir
            If UCase(con.Database) <> UCase(dbName) Then con.ChangeDatabase(dbName)
            Try
                Using cmd As New MySqlCommand(sql, con) With {.CommandTimeout = 600}
                    For i As Integer = 0 To blobs.Length - 1
                        cmd.Parameters.Add("?" & (i + 1), MySqlDbType.MediumBlob).Value = If(blobs(i) Is Nothing, CObj(DBNull.Value), blobs(i))
                    Next
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                ErrLog2(ex.Message & "/ Query => " & sql)
            End Try
        End Sub

        ''' <summary>Appends message to the program's error log (clsConnection.ErrLog2).</summary>
        Public Sub ErrLog2(ByVal message As String, Optional ByVal flag As Boolean = False)
            Cls().ErrLog2(message)
        End Sub

        ''' <summary>The file's bytes, gzip-compressed, for a BLOB column.</summary>
        Public Function CompressByte(ByVal fileName As String) As Byte()
            Using packed As New IO.MemoryStream()
                Using zip As New IO.Compression.GZipStream(packed, IO.Compression.CompressionMode.Compress)
                    Dim data As Byte() = IO.File.ReadAllBytes(fileName)
                    zip.Write(data, 0, data.Length)
                End Using
                Return packed.ToArray()
            End Using
        End Function

    End Module

End Namespace
