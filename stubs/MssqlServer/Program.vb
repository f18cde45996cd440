' Stand-in for Microsoft SQL Server: the other vendors' databases that screens 3-6, 8-12 and 14 read
' through System.Data.SqlClient cannot be had here. This console program listens on 127.0.0.1 and
' speaks as much TDS 7.4 as Mono's SqlClient uses: pre-login without encryption, login (any user and
' password; the database given at login or by USE is selected), SQL batches, sp_executesql with
' nvarchar parameters, attention, pooled-connection reset. Each batch runs on this machine's MariaDB,
' in the database of the same name, as the user csuser; every row comes from MariaDB.
'   mono MssqlServer.exe [port] [MariaDB connection string]      (port 1433 by default)
Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading

Namespace MssqlServer

    ''' <summary>
    ''' Gives each accepted connection its own background thread and Session, with session ids
    ''' counting up from 51. Each session opens its own MariaDB connection at login. A session
    ''' handles its messages one at a time, flushing each reply after its message and each row as it
    ''' is written. It keeps the database name it last reported, so that login, USE and connection
    ''' resets stay in step with the MariaDB connection.
    ''' </summary>
    Module Program

        Friend MariaDb As String = "Server=127.0.0.1;Port=3306;User Id=csuser;Password=<DB_PASSWORD>"

        Function Main(args As String()) As Integer
            Dim port As Integer = If(args.Length > 0, CInt(args(0)), 1433)
            If args.Length > 1 Then MariaDb = args(1)
            Dim listener As New TcpListener(IPAddress.Loopback, port)
            listener.Start()
            Console.WriteLine("MssqlServer: listening on 127.0.0.1:" & port & ", batches run on MariaDB")
            Dim spid As Integer = 50
            Do
                Dim client As TcpClient = listener.AcceptTcpClient()
                spid += 1
                Dim session As New Session(client, spid)
                Call New Thread(AddressOf session.Run) With {.IsBackground = True}.Start()
            Loop
        End Function

    End Module

    ''' <summary>One client connection and its MariaDB connection.</summary>
    Friend Class Session

        Private ReadOnly client As TcpClient
        Private ReadOnly stream As Stream
        Private ReadOnly reply As TdsReply
        Private db As MySqlConnection
        Private loginDatabase As String = ""
        Private database As String = "master"

        ' Korean_Wansung_CI_AS: LCID &H412, case-, kana- and width-insensitive; every text goes out as nvarchar.
        Private Shared ReadOnly Collation As Byte() = {&H12, &H4, &HD0, 0, 0}

        Public Sub New(client As TcpClient, spid As Integer)
            Me.client = client
            stream = client.GetStream()
            reply = New TdsReply(stream, spid)
        End Sub

        Public Sub Run()
            Try
                Do
                    Dim msg As TdsMessage = TdsMessage.Read(stream)
                    If msg Is Nothing Then Exit Do
                    ' Both reset bits lead to the same step, which only goes back to the login's
                    ' database. SQL Server's reset also drops temporary tables and restores
                    ' session settings, which this MariaDB connection keeps.
                    If (msg.Status And &H18) <> 0 Then ResetConnection()
                    Select Case msg.Type
                        Case &H12
                            PreLogin()
                        Case &H10
                            If Not Login(msg.Data) Then Exit Do
                        Case &H1
                            Batch(msg.Data)
                        Case &H3
                            Rpc(msg.Data)
                        Case &H6
                            ' Attention is acknowledged at once with the attention bit. A batch
                            ' runs to its end before the next message is read, so nothing is left
                            ' to cancel, unlike SQL Server, which stops the running batch.
                            reply.Done(&HFD, &H20, 0)
                        Case Else
                            reply.Message(40000, 16, "The SQL Server stand-in does not take TDS messages of type " & msg.Type & ".")
                            reply.Done(&HFD, 2, 0)
                    End Select
                    reply.Send(True)
                Loop
            Catch ex As IOException
            Catch ex As Exception
                Console.WriteLine("MssqlServer: " & ex.ToString())
            Finally
                If db IsNot Nothing Then db.Dispose()
                client.Close()
            End Try
        End Sub

        ' Answers the pre-login: version 11.0 (SQL Server 2012), encryption not supported, no instance, no MARS.
        Private Sub PreLogin()
            Dim options As Integer()() = {New Integer() {0, 6}, New Integer() {1, 1}, New Integer() {2, 1}, New Integer() {3, 0}, New Integer() {4, 1}}
            Dim at As Integer = options.Length * 5 + 1
            For Each o As Integer() In options
                reply.Byte(o(0))
                reply.Byte(at >> 8)
                reply.Byte(at And &HFF)
                reply.Byte(0)
                reply.Byte(o(1))
                at += o(1)
            Next
            reply.Byte(&HFF)
            reply.Bytes(New Byte() {11, 0, 0, 0, 0, 0})
            reply.Bytes(New Byte() {2, 0, 0})
        End Sub

        ' LOGIN7: takes any user and password and opens MariaDB in the database asked for.
        Private Function Login(data As Byte()) As Boolean
            Dim packetSize As Integer = BitConverter.ToInt32(data, 8)
            Dim user As String = Field(data, 40)
            loginDatabase = Field(data, 68)
            Try
                Dim cs As New MySqlConnectionStringBuilder(MariaDb) With {.CharacterSet = "utf8mb4", .SslMode = MySqlSslMode.None,
                    .AllowUserVariables = True, .ConvertZeroDateTime = True, .TreatTinyAsBoolean = False, .DefaultCommandTimeout = 0}
                db = New MySqlConnection(cs.ConnectionString)
                db.Open()
                ' With no database in the login, MariaDB stays without one, unless the connection
                ' string names one, while the client is told master. Statements then need a USE or
                ' qualified names.
                If loginDatabase <> "" Then db.ChangeDatabase(loginDatabase)
                ' T-SQL takes a backslash in a string as it stands.
                Call New MySqlCommand("SET SESSION sql_mode = CONCAT(@@sql_mode, ',NO_BACKSLASH_ESCAPES')", db).ExecuteNonQuery()
            Catch ex As MySqlException
                If ex.Number = 1049 Then
                    reply.Message(4060, 11, "Cannot open database """ & loginDatabase & """ requested by the login. The login failed.")
                Else
                    reply.Message(18456, 14, ex.Message)
                End If
                reply.Message(18456, 14, "Login failed for user '" & user & "'.")
                reply.Done(&HFD, 2, 0)
                reply.Send(True)
                Return False
            End Try
            If loginDatabase <> "" Then database = loginDatabase
            reply.EnvChange(1, database, "master")
            reply.Token(&HE3, Sub(t)
                                  t.Byte(7)
                                  t.Byte(Collation.Length)
                                  t.Bytes(Collation)
                                  t.Byte(0)
                              End Sub)
            reply.Token(&HAD, Sub(t)
                                  t.Byte(1)
                                  t.Bytes(New Byte() {&H74, 0, 0, 4})
                                  t.BVarChar("Microsoft SQL Server")
                                  t.Bytes(New Byte() {11, 0, 0, 0})
                              End Sub)
            reply.EnvChange(4, CStr(packetSize), "4096")
            reply.Done(&HFD, 0, 0)
            Return True
        End Function

        ' A text field of LOGIN7: offset and length in characters at pos.
        Private Shared Function Field(data As Byte(), pos As Integer) As String
            Return New TdsReader(data, BitConverter.ToUInt16(data, pos)).Text(BitConverter.ToUInt16(data, pos + 2))
        End Function

        ' A pooled connection handed out again: back to the login's database.
        Private Sub ResetConnection()
            If loginDatabase <> "" AndAlso database <> loginDatabase Then
                db.ChangeDatabase(loginDatabase)
                database = loginDatabase
            End If
        End Sub

        Private Sub Batch(data As Byte())
            Dim r As New TdsReader(data)
            r.SkipHeaders()
            Dim sql As String = r.Text((data.Length - r.Pos) \ 2)
            Dim use As Match = Regex.Match(sql, "^\s*use\s+(\[(?<db>([^\]]|\]\])+)\]|(?<db>[^\s;]+))\s*;?\s*$", RegexOptions.IgnoreCase)
            ' Only a batch that is nothing but a USE statement switches here and sends an
            ' ENVCHANGE. SQL Server also reports a USE that sits inside a longer batch.
            If use.Success Then
                UseDatabase(use.Groups("db").Value.Replace("]]", "]"))
            Else
                Execute(sql, Nothing, False)
            End If
        End Sub

        Private Sub UseDatabase(name As String)
            Try
                db.ChangeDatabase(name)
            Catch ex As MySqlException
                reply.Message(911, 16, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
                reply.Done(&HFD, 2, 0)
                Return
            End Try
            reply.EnvChange(1, name, database)
            database = name
            reply.Done(&HFD, 0, 0)
        End Sub

        ' An RPC request: sp_executesql with its statement, its declarations and the values.
        Private Sub Rpc(data As Byte())
            Dim r As New TdsReader(data)
            r.SkipHeaders()
            Dim nameLength As Integer = r.Word()
            Dim proc As String = If(nameLength = &HFFFF, "#" & r.Word(), r.Text(nameLength))
            r.Word()
            Dim values As New List(Of KeyValuePair(Of String, Object))
            Try
                Do Until r.AtEnd
                    Dim name As String = r.Text(r.Byte())
                    r.Byte()
                    values.Add(New KeyValuePair(Of String, Object)(name, Value(r)))
                Loop
            Catch ex As NotSupportedException
                Failed(ex.Message, 50000, True)
                Return
            End Try
            ' #10 is the numeric id that SqlClient may send in place of the name sp_executesql;
            ' any other procedure is refused, unlike SQL Server.
            If proc <> "#10" AndAlso Not String.Equals(proc, "sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                Failed("Could not find stored procedure '" & proc & "'.", 2812, True)
                Return
            End If
            ' The second value, the parameter declaration text, is dropped. Each parameter reaches
            ' MariaDB as the string it arrived as, so typed comparisons rely on MariaDB's own
            ' conversions.
            Execute(CStr(values(0).Value), values.Skip(2), True)
        End Sub

        ' A parameter's value: the nvarchar and nchar types that SqlClient sends for strings.
        Private Shared Function Value(r As TdsReader) As Object
            Dim type As Byte = r.Byte()
            If type <> &HE7 AndAlso type <> &HEF Then Throw New NotSupportedException("The SQL Server stand-in takes only nvarchar parameters, not type " & type & ".")
            Dim max As Integer = r.Word()
            r.Bytes(5)
            Dim raw As Byte()
            If max = &HFFFF Then
                raw = r.Plp()
            Else
                Dim length As Integer = r.Word()
                raw = If(length = &HFFFF, Nothing, r.Bytes(length))
            End If
            Return If(raw Is Nothing, CObj(DBNull.Value), Encoding.Unicode.GetString(raw))
        End Function

        Private Sub Failed(text As String, number As Integer, rpc As Boolean)
            reply.Message(number, 16, text)
            If rpc Then
                reply.Done(&HFF, 3, 0)
                reply.Done(&HFE, 2, 0)
            Else
                reply.Done(&HFD, 2, 0)
            End If
        End Sub

        ' Runs T-SQL on MariaDB and sends each result set; the last DONE waits until it is known to be the last.
        Private Sub Execute(sql As String, parameters As IEnumerable(Of KeyValuePair(Of String, Object)), rpc As Boolean)
            Dim doneToken As Integer = If(rpc, &HFF, &HFD)
            Dim status As Integer = &H10
            Dim count As Long = 0
            Dim results As Integer = 0
            Try
                Dim text As String = TSql.ToMariaDb(sql)
                If text.Contains("+") Then text = TSql.Concatenations(text, TextColumns())
                Using cmd As New MySqlCommand(text, db)
                    If parameters IsNot Nothing Then
                        For Each p As KeyValuePair(Of String, Object) In parameters
                            cmd.Parameters.AddWithValue(p.Key, p.Value)
                        Next
                        ' Sent apart from the statement, so that no escaping meets NO_BACKSLASH_ESCAPES.
                        cmd.Prepare()
                    End If
                    Using rd As MySqlDataReader = cmd.ExecuteReader()
                        Do
                            If rd.FieldCount > 0 Then
                                If results > 0 Then reply.Done(doneToken, status Or 1, count)
                                Dim columns As Column() = Describe(rd)
                                count = 0
                                Do While rd.Read()
                                    WriteRow(rd, columns)
                                    count += 1
                                    reply.Send(False)
                                Loop
                                results += 1
                            End If
                        Loop While rd.NextResult()
                        If results = 0 Then count = Math.Max(rd.RecordsAffected, 0)
                    End Using
                End Using
            Catch ex As Exception When Not TypeOf ex Is IOException
                If results > 0 Then reply.Done(doneToken, status Or 1, count)
                ' The client sees MariaDB's error number rather than SQL Server's number for the
                ' same fault, always at severity 16.
                reply.Message(If(TypeOf ex Is MySqlException, CType(ex, MySqlException).Number, 50000), 16, ex.Message)
                status = 2
                count = 0
            End Try
            If rpc Then
                reply.Done(&HFF, status Or 1, count)
                reply.Byte(&H79)
                reply.Int(If(status = 2, -6, 0))
                reply.Done(&HFE, status And 2, 0)
            Else
                reply.Done(&HFD, status, count)
            End If
        End Sub

        ' The names of the text columns in the database in use.
        Private Function TextColumns() As HashSet(Of String)
            Dim names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Using cmd As New MySqlCommand("SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND DATA_TYPE IN ('char', 'varchar', 'tinytext', 'text', 'mediumtext', 'longtext')", db)
                Using rd As MySqlDataReader = cmd.ExecuteReader()
                    Do While rd.Read()
                        names.Add(rd.GetString(0))
                    Loop
                End Using
            End Using
            Return names
        End Function

        ''' <summary>A column of a result: Kind I integer, B bit, F float, D decimal, T datetime, S nvarchar, X varbinary.</summary>
        Private Class Column
            Public Kind As Char
            Public Size As Integer
            Public Precision As Integer
            Public Scale As Integer
        End Class

        ' Sends COLMETADATA with the SQL Server type nearest to each MariaDB column.
        Private Function Describe(rd As MySqlDataReader) As Column()
            Dim schema As DataTable = rd.GetSchemaTable()
            Dim columns(rd.FieldCount - 1) As Column
            reply.Byte(&H81)
            reply.Word(rd.FieldCount)
            For i As Integer = 0 To rd.FieldCount - 1
                Dim c As New Column
                Dim t As Type = rd.GetFieldType(i)
                Dim size As Long = Val(schema.Rows(i)("ColumnSize") & "")
                ' Unsigned types move to the next wider signed type, since only SQL Server's
                ' one-byte integer is unsigned. For example, a UInt16 up to 65535 goes as a
                ' four-byte int, and a UInt64 goes as decimal(20,0).
                Select Case Type.GetTypeCode(t)
                    Case TypeCode.Byte
                        c.Kind = "I"c : c.Size = 1
                    Case TypeCode.SByte, TypeCode.Int16
                        c.Kind = "I"c : c.Size = 2
                    Case TypeCode.UInt16, TypeCode.Int32
                        c.Kind = "I"c : c.Size = 4
                    Case TypeCode.UInt32, TypeCode.Int64
                        c.Kind = "I"c : c.Size = 8
                    Case TypeCode.Boolean
                        c.Kind = "B"c : c.Size = 1
                    Case TypeCode.Single
                        c.Kind = "F"c : c.Size = 4
                    Case TypeCode.Double
                        c.Kind = "F"c : c.Size = 8
                    Case TypeCode.Decimal
                        c.Kind = "D"c
                        c.Precision = CInt(Math.Min(38, Math.Max(1, Val(schema.Rows(i)("NumericPrecision") & ""))))
                        c.Scale = CInt(Math.Min(c.Precision, Val(schema.Rows(i)("NumericScale") & "")))
                    Case TypeCode.UInt64
                        c.Kind = "D"c : c.Precision = 20
                    Case TypeCode.DateTime
                        c.Kind = "T"c : c.Size = 8
                    Case Else
                        If t Is GetType(Byte()) Then
                            c.Kind = "X"c
                            c.Size = If(size > 0 AndAlso size <= 8000, CInt(size), 0)
                        Else
                            c.Kind = "S"c
                            ' Sizes are in bytes, two per UTF-16 character, so a 100-character
                            ' column is declared as 200. Over 4000 characters, or an unknown size,
                            ' becomes nvarchar(max), and its values go in PLP form.
                            c.Size = If(size > 0 AndAlso size <= 4000, CInt(size) * 2, 0)
                        End If
                End Select
                reply.Int(0)
                reply.Word(1)
                Select Case c.Kind
                    Case "I"c, "B"c, "F"c, "T"c
                        reply.Byte(If(c.Kind = "I"c, &H26, If(c.Kind = "B"c, &H68, If(c.Kind = "F"c, &H6D, &H6F))))
                        reply.Byte(c.Size)
                    Case "D"c
                        reply.Byte(&H6A)
                        reply.Byte(17)
                        reply.Byte(c.Precision)
                        reply.Byte(c.Scale)
                    Case "S"c
                        reply.Byte(&HE7)
                        reply.Word(If(c.Size = 0, &HFFFF, c.Size))
                        reply.Bytes(Collation)
                    Case "X"c
                        reply.Byte(&HA5)
                        reply.Word(If(c.Size = 0, &HFFFF, c.Size))
                End Select
                Dim name As String = rd.GetName(i)
                reply.BVarChar(If(name.Length > 128, name.Substring(0, 128), name))
                columns(i) = c
            Next
            Return columns
        End Function

        Private Shared ReadOnly Day1900 As New Date(1900, 1, 1)
        Private Shared ReadOnly Day1753 As New Date(1753, 1, 1)

        Private Sub WriteRow(rd As MySqlDataReader, columns As Column())
            ' All values are read first, so that a failing one leaves no half-sent row.
            Dim values(columns.Length - 1) As Object
            rd.GetValues(values)
            reply.Byte(&HD1)
            For i As Integer = 0 To columns.Length - 1
                Dim c As Column = columns(i)
                Dim v As Object = values(i)
                Dim isNull As Boolean = IsDBNull(v)
                Select Case c.Kind
                    Case "I"c, "B"c, "F"c
                        reply.Byte(If(isNull, 0, c.Size))
                        If isNull Then Continue For
                        Select Case If(c.Kind = "F"c, -c.Size, c.Size)
                            Case 1 : reply.Byte(If(c.Kind = "B"c, If(CBool(v), 1, 0), CInt(v)))
                            Case 2 : reply.Bytes(BitConverter.GetBytes(CShort(v)))
                            Case 4 : reply.Int(CInt(v))
                            Case 8 : reply.Int64(CLng(v))
                            Case -4 : reply.Bytes(BitConverter.GetBytes(CSng(v)))
                            Case -8 : reply.Bytes(BitConverter.GetBytes(CDbl(v)))
                        End Select
                    Case "D"c
                        reply.Byte(If(isNull, 0, 17))
                        If isNull Then Continue For
                        Dim d As Decimal = CDec(v)
                        Dim scaled As Decimal = Math.Abs(d)
                        For k As Integer = 1 To c.Scale
                            scaled *= 10D
                        Next
                        ' Dividing by one leaves the whole number without trailing zeros, so its bits are the unscaled value.
                        Dim bits As Integer() = Decimal.GetBits(Decimal.Round(scaled, 0, MidpointRounding.AwayFromZero) / 1D)
                        reply.Byte(If(d < 0, 0, 1))
                        reply.Int(bits(0))
                        reply.Int(bits(1))
                        reply.Int(bits(2))
                        reply.Int(0)
                    Case "T"c
                        ' datetime: days since 1900-01-01 and three-hundredths of a second; zero dates go as NULL.
                        If isNull OrElse CDate(v) < Day1753 Then
                            reply.Byte(0)
                            Continue For
                        End If
                        Dim dt As Date = CDate(v)
                        ' At 12:00, the 43,200,000 milliseconds give 12,960,000 ticks. At
                        ' 23:59:59.999, rounding gives 25,920,000, a whole day, which the division
                        ' below moves into the day count, leaving zero ticks.
                        Dim ticks As Long = CLng(Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3))
                        reply.Byte(8)
                        reply.Int((dt.Date - Day1900).Days + CInt(ticks \ 25920000))
                        reply.Int(CInt(ticks Mod 25920000))
                    Case "S"c, "X"c
                        Dim raw As Byte() = Nothing
                        If Not isNull Then raw = If(c.Kind = "X"c, CType(v, Byte()), Encoding.Unicode.GetBytes(Convert.ToString(v, CultureInfo.InvariantCulture)))
                        If c.Size = 0 Then
                            reply.Plp(raw)
                        ElseIf raw Is Nothing Then
                            reply.Word(&HFFFF)
                        Else
                            reply.Word(raw.Length)
                            reply.Bytes(raw)
                        End If
                End Select
            Next
        End Sub

    End Class

End Namespace
