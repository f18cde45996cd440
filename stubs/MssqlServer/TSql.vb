' Stand-in for Microsoft SQL Server: the T-SQL that the screens send and MariaDB reads otherwise,
' rewritten for MariaDB. Only these: TOP n, CONVERT(VARCHAR[(n)], x[, 23]), ISNULL(a, b), LEN(x),
' [bracketed names], db.dbo.table and db..table, + between text columns. Everything else goes to MariaDB as it is.
Imports System.Text.RegularExpressions

Namespace MssqlServer

    Friend Module TSql

        Public Function ToMariaDb(sql As String) As String
            Dim out As New StringBuilder
            Dim limit As String = Nothing
            Dim lastWord As String = ""
            Dim i As Integer = 0
            Do While i < sql.Length
                Dim c As Char = sql(i)
                If c = "'"c OrElse c = """"c OrElse c = "`"c Then
                    Dim j As Integer = EndOfQuoted(sql, i)
                    out.Append(sql, i, j - i)
                    i = j
                ElseIf c = "-"c AndAlso At(sql, i + 1) = "-"c Then
                    Dim j As Integer = sql.IndexOf(vbLf, i)
                    If j < 0 Then j = sql.Length
                    out.Append(sql, i, j - i)
                    i = j
                ElseIf c = "["c AndAlso sql.IndexOf("]"c, i) > i Then
                    Dim j As Integer = sql.IndexOf("]"c, i)
                    out.Append("`").Append(sql.Substring(i + 1, j - i - 1).Replace("`", "``")).Append("`")
                    i = j + 1
                ElseIf c = "("c Then
                    Dim j As Integer = Closing(sql, i)
                    out.Append("(").Append(ToMariaDb(sql.Substring(i + 1, j - i - 1))).Append(")")
                    i = Math.Min(j + 1, sql.Length)
                ElseIf c = "."c AndAlso At(sql, i + 1) = "."c Then
                    out.Append(".")
                    i += 2
                ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "#"c Then
                    Dim j As Integer = i
                    Do While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse "_@#$".IndexOf(sql(j)) >= 0)
                        j += 1
                    Loop
                    Dim word As String = sql.Substring(i, j - i)
                    Dim upper As String = word.ToUpperInvariant()
                    Dim k As Integer = j
                    Do While k < sql.Length AndAlso Char.IsWhiteSpace(sql(k))
                        k += 1
                    Loop
                    Dim isCall As Boolean = At(sql, k) = "("c
                    If upper = "DBO" AndAlso At(sql, j) = "."c Then
                        ' db.dbo.table and dbo.table: MariaDB has no schemas inside a database.
                        j += 1
                    ElseIf upper = "TOP" AndAlso (lastWord = "SELECT" OrElse lastWord = "DISTINCT" OrElse lastWord = "ALL") AndAlso Regex.IsMatch(sql.Substring(j), "^\s*(\(\s*\d+\s*\)|\d+)") Then
                        Dim m As Match = Regex.Match(sql.Substring(j), "^\s*(\(\s*(\d+)\s*\)|(\d+))")
                        limit = m.Groups(2).Value & m.Groups(3).Value
                        j += m.Length
                    ElseIf isCall AndAlso (upper = "ISNULL" OrElse upper = "LEN" OrElse upper = "CONVERT") Then
                        Dim close As Integer = Closing(sql, k)
                        Dim args As List(Of String) = Arguments(sql.Substring(k + 1, close - k - 1))
                        out.Append(CallOf(upper, args))
                        j = Math.Min(close + 1, sql.Length)
                    Else
                        out.Append(word)
                    End If
                    lastWord = upper
                    i = j
                Else
                    out.Append(c)
                    i += 1
                End If
            Loop
            Dim result As String = out.ToString()
            If limit Is Nothing Then Return result
            Dim tail As Match = Regex.Match(result, "[\s;]*$")
            Return result.Substring(0, tail.Index) & " LIMIT " & limit & tail.Value
        End Function

        ' The T-SQL functions that MariaDB lacks or reads otherwise.
        Private Function CallOf(name As String, args As List(Of String)) As String
            Select Case name
                Case "ISNULL"
                    ' SQL Server's ISNULL gives the type of its first argument and cuts a longer
                    ' replacement to fit it; IFNULL does not.
                    Return "IFNULL(" & String.Join(",", args) & ")"
                Case "LEN"
                    Return "CHAR_LENGTH(RTRIM(" & args(0) & "))"
                Case Else
                    Dim type As Match = Regex.Match(args(0), "^\s*n?(var)?char\s*(\(\s*(\d+)\s*\))?\s*$", RegexOptions.IgnoreCase)
                    If Not type.Success OrElse args.Count < 2 Then Return "CONVERT(" & String.Join(",", args) & ")"
                    Dim size As String = type.Groups(3).Value
                    If args.Count > 2 AndAlso args(2).Trim() = "23" Then
                        Dim ymd As String = "DATE_FORMAT(" & args(1) & ", '%Y-%m-%d')"
                        Return If(size = "", ymd, "LEFT(" & ymd & ", " & size & ")")
                    End If
                    ' A style other than 23 is dropped here, where SQL Server would format by it.
                    ' A VARCHAR without a length is also not cut to 30 characters, as SQL Server's
                    ' CONVERT would cut it.
                    Return "CAST(" & args(1) & " AS CHAR" & If(size = "", "", "(" & size & ")") & ")"
            End Select
        End Function

        ' The arguments of a call, each rewritten.
        Private Function Arguments(inner As String) As List(Of String)
            Dim args As New List(Of String)
            Dim start As Integer = 0
            Dim i As Integer = 0
            Do While i <= inner.Length
                If i = inner.Length OrElse inner(i) = ","c Then
                    args.Add(ToMariaDb(inner.Substring(start, i - start)))
                    start = i + 1
                    i += 1
                ElseIf inner(i) = "'"c OrElse inner(i) = """"c OrElse inner(i) = "`"c Then
                    i = EndOfQuoted(inner, i)
                ElseIf inner(i) = "("c Then
                    i = Closing(inner, i) + 1
                Else
                    i += 1
                End If
            Loop
            Return args
        End Function

        Private Function At(s As String, i As Integer) As Char
            Return If(i < s.Length, s(i), ChrW(0))
        End Function

        ' The index after a quoted string or name ('it''s' counts as one).
        Private Function EndOfQuoted(s As String, i As Integer) As Integer
            Dim q As Char = s(i)
            Dim j As Integer = i + 1
            Do While j < s.Length
                If s(j) = q Then
                    If At(s, j + 1) <> q Then Return j + 1
                    j += 1
                End If
                j += 1
            Loop
            Return s.Length
        End Function

        ' The index of the parenthesis that closes the one at i (the end of s when none does).
        Private Function Closing(s As String, i As Integer) As Integer
            Dim depth As Integer = 0
            Dim j As Integer = i
            Do While j < s.Length
                Select Case s(j)
                    Case "'"c, """"c, "`"c
                        j = EndOfQuoted(s, j) - 1
                    Case "("c
                        depth += 1
                    Case ")"c
                        depth -= 1
                        If depth = 0 Then Return j
                End Select
                j += 1
            Loop
            Return s.Length
        End Function

        ' T-SQL joins texts with +, where MariaDB adds numbers: a chain a + b + c of names that are all
        ' text columns of the database (texts) is written CONCAT(a, b, c); quoted strings are left alone.
        Public Function Concatenations(sql As String, texts As ICollection(Of String)) As String
            Dim name As String = "(`[^`]+`|[\p{L}_][\p{L}\p{N}_$#@]*)"
            Dim chain As New Regex("(?<![\p{L}\p{N}_$#@.`])" & name & "(\s*\+\s*" & name & ")+(?![\p{L}\p{N}_$#@.`(])")
            Dim parts As String() = Regex.Split(sql, "('(?:[^']|'')*')")
            For i As Integer = 0 To parts.Length - 1 Step 2
                parts(i) = chain.Replace(parts(i), Function(m As Match)
                                                       Dim names As String() = m.Value.Split("+"c).Select(Function(n) n.Trim()).ToArray()
                                                       If Not names.All(Function(n) texts.Contains(n.Trim("`"c))) Then Return m.Value
                                                       Return "CONCAT(" & String.Join(", ", names) & ")"
                                                   End Function)
            Next
            Return String.Join("", parts)
        End Function

    End Module

End Namespace
