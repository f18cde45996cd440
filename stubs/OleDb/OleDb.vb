' Stand-in for System.Data.OleDb with the Jet 4.0 provider (Access .mdb files): Mono's OleDb throws
' NotImplementedException and Jet cannot be had here. Only the members the program uses. The .mdb
' named by "Data Source=" is an SQLite database file at that same path (the backslashes the program
' writes become this system's separator), opened through Mono.Data.Sqlite; the SQL runs there. Of
' the Jet SQL the program sends, only what SQLite reads otherwise is rewritten: LEFT(x, n). As Jet
' does, a column name that a SELECT returns twice comes back as "alias.name" (e.g. "a.챠트번호").
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection

        Friend Inner As SqliteConnection

        Public Property ConnectionString As String = ""

        Public Sub Open()
            Dim source As String = Regex.Match(ConnectionString, "Data Source\s*=([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value.Trim()
            Dim file As String = source.Replace("\"c, Path.DirectorySeparatorChar)
            ' Jet's own error for a missing file; SQLite would make an empty one.
            If Not IO.File.Exists(file) Then Throw New OleDbException("Could not find file '" & source & "'.", Nothing)
            Dim cs As New SqliteConnectionStringBuilder With {.DataSource = file, .FailIfMissing = True}
            Dim con As New SqliteConnection(cs.ConnectionString)
            Try
                con.Open()
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
            Inner = con
        End Sub

        Public Sub Close()
            If Inner IsNot Nothing Then Inner.Close()
        End Sub

    End Class

    Public Class OleDbException
        Inherits Common.DbException

        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub

    End Class

    Public Class OleDbCommand

        Friend ReadOnly CommandText As String
        Friend ReadOnly Connection As OleDbConnection

        Public Sub New(commandText As String, connection As OleDbConnection)
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub

        ' Jet's LEFT(x, n) is SQLite's substr(x, 1, n).
        Friend Function Inner() As SqliteCommand
            Dim sql As String = Regex.Replace(CommandText, "\bLEFT\s*\(\s*([^,()]+?)\s*,", "substr($1, 1,", RegexOptions.IgnoreCase)
            Return New SqliteCommand(sql, Connection.Inner)
        End Function

        Public Function ExecuteNonQuery() As Integer
            Try
                Return Inner().ExecuteNonQuery()
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

    End Class

    Public Class OleDbDataAdapter

        Public Property SelectCommand As OleDbCommand

        Public Function Fill(table As DataTable) As Integer
            Dim count As Integer = 0
            Try
                Using reader As SqliteDataReader = SelectCommand.Inner().ExecuteReader()
                    Dim names As New List(Of String)
                    For i As Integer = 0 To reader.FieldCount - 1
                        names.Add(reader.GetName(i))
                    Next
                    Dim schema As DataTable = reader.GetSchemaTable()
                    Dim aliases As Dictionary(Of String, String) = TableAliases(SelectCommand.CommandText)
                    For i As Integer = 0 To names.Count - 1
                        Dim name As String = names(i)
                        If names.FindAll(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase)).Count > 1 Then
                            Dim baseTable As String = schema.Rows(i)("BaseTableName") & ""
                            name = If(aliases.ContainsKey(baseTable), aliases(baseTable), baseTable) & "." & name
                        End If
                        table.Columns.Add(name, reader.GetFieldType(i))
                    Next
                    While reader.Read()
                        Dim values(reader.FieldCount - 1) As Object
                        reader.GetValues(values)
                        table.Rows.Add(values)
                        count += 1
                    End While
                End Using
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
            Return count
        End Function

        ' The alias each table has in the FROM list: "FROM 환자정보 a, 보험정보 b".
        Private Shared Function TableAliases(sql As String) As Dictionary(Of String, String)
            Dim aliases As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim from As String = Regex.Match(sql, "\bFROM\s+(.*?)(\bWHERE\b|\bORDER\b|\bGROUP\b|$)", RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value
            For Each item As String In from.Split(","c)
                Dim words As String() = item.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                If words.Length >= 2 Then aliases(words(0).Trim("["c, "]"c)) = words(words.Length - 1).Trim("["c, "]"c)
            Next
            Return aliases
        End Function

    End Class

End Namespace
