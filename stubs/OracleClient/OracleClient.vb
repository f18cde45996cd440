' Stand-in for System.Data.OracleClient: Oracle's native client and an Oracle server cannot be had
' here. Only the members the program uses: the SQL runs on this machine's MariaDB, in the database
' named by the SID, with the session in sql_mode ORACLE. The Oracle host (and port) is looked up in
' SuClient.ini beside the program, section [OracleClient]: "HOST=server:port" points it at MariaDB.
Imports System.Text.RegularExpressions
Imports MySql.Data.MySqlClient

Namespace Global.System.Data.OracleClient

    Public Class OracleConnection
        Implements IDisposable

        Friend Inner As MySqlConnection

        Public Property ConnectionString As String = ""

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Inner Is Nothing, ConnectionState.Closed, Inner.State)
            End Get
        End Property

        ' A value of the connection string: "User id= x;" or "(HOST = x)" in the descriptor.
        Private Function Part(pattern As String) As String
            Dim m As Match = Regex.Match(ConnectionString, pattern, RegexOptions.IgnoreCase)
            Return If(m.Success, m.Groups(1).Value.Trim(), "")
        End Function

        Public Sub Open()
            Dim host As String = Part("\(\s*HOST\s*=\s*([^)]*)\)")
            Dim port As String = Part("\(\s*PORT\s*=\s*([^)]*)\)")
            Dim mapped As String = HostSetting(host)
            If mapped <> "" Then
                host = mapped.Split(":"c)(0)
                port = If(mapped.Contains(":"), mapped.Split(":"c)(1), port)
            End If
            Dim cs As New MySqlConnectionStringBuilder With {
                .Server = host,
                .Port = CUInt(Val(port)),
                .Database = Part("\(\s*SID\s*=\s*([^)]*)\)"),
                .UserID = Part("User\s*id\s*=([^;]*)"),
                .Password = Part("Password\s*=([^;]*)"),
                .SslMode = MySqlSslMode.None
            }
            Dim con As New MySqlConnection(cs.ConnectionString)
            Try
                con.Open()
            Catch ex As MySqlException
                Throw New OracleException(ex.Message, ex)
            End Try
            Call New MySqlCommand("SET SESSION sql_mode = 'ORACLE'", con).ExecuteNonQuery()
            Inner = con
        End Sub

        ' [OracleClient] HOST=server:port in SuClient.ini beside the program.
        Private Shared Function HostSetting(host As String) As String
            Dim ini As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SuClient.ini")
            If Not IO.File.Exists(ini) Then Return ""
            Dim inSection As Boolean = False
            For Each line As String In IO.File.ReadAllLines(ini)
                line = line.Trim()
                If line.StartsWith("[") Then
                    inSection = String.Equals(line, "[OracleClient]", StringComparison.OrdinalIgnoreCase)
                ElseIf inSection AndAlso line.Contains("=") AndAlso String.Equals(line.Split("="c)(0).Trim(), host, StringComparison.OrdinalIgnoreCase) Then
                    Return line.Substring(line.IndexOf("="c) + 1).Trim()
                End If
            Next
            Return ""
        End Function

        Public Sub Close()
            If Inner IsNot Nothing Then Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

    End Class

    ''' <summary>
    ''' Derives straight from Exception, whereas the library's OracleException derives from
    ''' DbException, so code that catches DbException does not catch it here.
    ''' </summary>
    Public Class OracleException
        Inherits Exception

        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub

    End Class

    Public Class OracleCommand

        Public Property CommandText As String
        Public Property Connection As OracleConnection

        Public Sub New()
        End Sub

        Public Sub New(commandText As String, connection As OracleConnection)
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub

        Public ReadOnly Property Parameters As New OracleParameterCollection

        ' Oracle's placeholders :name become MariaDB's @name.
        Friend Function Inner() As MySqlCommand
            Dim cmd As New MySqlCommand(CommandText, Connection.Inner)
            ' The library binds parameters by name itself; here each :name in the command text is
            ' rewritten to @name before MariaDB sees it.
            For Each p As OracleParameter In Parameters.Items
                Dim name As String = p.ParameterName.TrimStart(":"c)
                cmd.CommandText = Regex.Replace(cmd.CommandText, ":" & name & "\b", "@" & name)
                cmd.Parameters.AddWithValue("@" & name, p.Value)
            Next
            Return cmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Try
                Return Inner().ExecuteNonQuery()
            Catch ex As MySqlException
                Throw New OracleException(ex.Message, ex)
            End Try
        End Function

    End Class

    Public Class OracleParameter
        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    Public Class OracleParameterCollection
        Friend ReadOnly Items As New List(Of OracleParameter)

        Public Function AddWithValue(parameterName As String, value As Object) As OracleParameter
            Dim p As New OracleParameter With {.ParameterName = parameterName, .Value = value}
            Items.Add(p)
            Return p
        End Function
    End Class

    Public Class OracleDataAdapter

        Public Property SelectCommand As OracleCommand

        Public Function Fill(table As DataTable) As Integer
            Try
                Return New MySqlDataAdapter(SelectCommand.Inner()).Fill(table)
            Catch ex As MySqlException
                Throw New OracleException(ex.Message, ex)
            End Try
        End Function

    End Class

End Namespace
