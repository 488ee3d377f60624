' Stand-in for SQL Server (stubs/SqlServer), not the real server: this part carries the T-SQL that
' the program sends onto SQLite (Mono.Data.Sqlite) and runs it there. It answers nothing of its own.
Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>What one statement gave: a result set (Columns and Rows) or a count of rows changed.</summary>
Public Class StatementResult
    Public Columns As New List(Of String)
    Public FieldTypes As New List(Of Type)
    Public Rows As New List(Of Object())
    Public RecordsAffected As Integer
End Class

Public Module TSql
    ''' <summary>How datetime values stand in SQLite, so that text order is time order.</summary>
    Public Const DateFormat As String = "yyyy-MM-dd HH:mm:ss.fff"
    ''' <summary>
    ''' Date text with no time part, or with a T before the time, fits none of these forms and stays
    ''' plain text, which SQLite then compares as text, where SQL Server would convert it to
    ''' datetime.
    ''' </summary>
    ReadOnly DateForms() As String = {"d MMM yyyy H:m:s", "yyyy/M/d H:m:s", "yyyy-M-d H:m:s", "yyyy-M-d H:m:s.fff"}
    ReadOnly StatementStarts() As String = {"insert", "delete", "update", "alter", "create", "drop"}

    Public Function Open(file As String) As SqliteConnection
        SqliteFunction.RegisterFunction(GetType(GetDateFunction))
        SqliteFunction.RegisterFunction(GetType(DateDiffFunction))
        Dim conn As New SqliteConnection("Data Source=" & file)
        conn.Open()
        Return conn
    End Function

    ''' <summary>Date text such as '15 Dec 2026 08:00:00' or '2026/12/15 08:00:00' as SQLite keeps datetimes; other text unchanged.</summary>
    Public Function AsDate(text As String) As String
        Dim d As DateTime
        If ParseDate(text, d) Then Return d.ToString(DateFormat, CultureInfo.InvariantCulture)
        Return text
    End Function

    Public Function ParseDate(text As String, ByRef d As DateTime) As Boolean
        Return DateTime.TryParseExact(text.Trim(), DateForms, CultureInfo.InvariantCulture, DateTimeStyles.None, d)
    End Function

    ''' <summary>Splits T-SQL into words, string literals, white space and single marks.</summary>
    Function Tokens(sql As String) As List(Of String)
        Dim list As New List(Of String)
        Dim i As Integer = 0
        While i < sql.Length
            Dim c As Char = sql(i)
            Dim j As Integer = i + 1
            If Char.IsWhiteSpace(c) Then
                While j < sql.Length AndAlso Char.IsWhiteSpace(sql(j))
                    j += 1
                End While
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso j < sql.Length AndAlso sql(j) = "'"c) Then
                If c <> "'"c Then j += 1
                Do
                    Dim k As Integer = sql.IndexOf("'"c, j)
                    j = If(k < 0, sql.Length, k + 1)
                    If k < 0 OrElse j >= sql.Length OrElse sql(j) <> "'"c Then Exit Do
                    j += 1
                Loop
            ElseIf c = "["c Then
                j = sql.IndexOf("]"c, i) + 1
                If j = 0 Then j = sql.Length
            ElseIf c = "-"c AndAlso j < sql.Length AndAlso sql(j) = "-"c Then
                j = sql.IndexOf(vbLf, i)
                If j < 0 Then j = sql.Length
                list.Add(" ")
                i = j
                Continue While
            ElseIf Char.IsLetterOrDigit(c) OrElse "_@#$".IndexOf(c) >= 0 Then
                While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse "_@#$".IndexOf(sql(j)) >= 0)
                    j += 1
                End While
            End If
            list.Add(sql.Substring(i, j - i))
            i = j
        End While
        Return list
    End Function

    Function IsSpace(token As String) As Boolean
        Return token.Trim() = ""
    End Function

    Function IsText(token As String) As Boolean
        Return token.EndsWith("'") AndAlso token.Length > 1
    End Function

    ''' <summary>
    ''' One batch as SQLite statements: split where T-SQL starts a new statement without a
    ''' separator, then each carried onto SQLite's syntax.
    ''' </summary>
    Public Function Statements(batch As String) As List(Of String)
        Dim result As New List(Of String)
        Dim current As New List(Of String)
        Dim depth As Integer = 0
        Dim first As String = ""
        Dim previous As String = ""
        For Each token In Tokens(batch)
            Dim word As String = token.ToLowerInvariant()
            If token = "(" Then depth += 1
            If token = ")" Then depth -= 1
            If depth = 0 AndAlso first <> "" AndAlso (token = ";" OrElse Array.IndexOf(StatementStarts, word) >= 0 OrElse
                (word = "select" AndAlso first <> "insert" AndAlso first <> "create" AndAlso Array.IndexOf({"union", "all", "except", "intersect"}, previous) < 0)) Then
                result.Add(ToSqlite(current))
                current = New List(Of String)
                first = ""
            End If
            If token = ";" Then Continue For
            current.Add(token)
            If Not IsSpace(token) Then
                If first = "" Then first = word
                previous = word
            End If
        Next
        If first <> "" Then result.Add(ToSqlite(current))
        Return result
    End Function

    Function ToSqlite(tokens As List(Of String)) As String
        Dim words As New List(Of Integer)
        For n As Integer = 0 To tokens.Count - 1
            If Not IsSpace(tokens(n)) Then words.Add(n)
        Next
        Dim limit As String = ""
        For n As Integer = 0 To words.Count - 1
            Dim token As String = tokens(words(n))
            Dim word As String = token.ToLowerInvariant()
            Dim following As String = If(n + 1 < words.Count, tokens(words(n + 1)).ToLowerInvariant(), "")
            If word = "dbo" AndAlso following = "." Then
                tokens(words(n)) = "" : tokens(words(n + 1)) = ""
            ElseIf IsText(token) Then
                If token.StartsWith("N", StringComparison.OrdinalIgnoreCase) Then token = token.Substring(1)
                ' Every literal that parses as a date is rewritten in DateFormat, even one bound
                ' for an nvarchar column, which SQL Server would store as typed.
                tokens(words(n)) = "'" & AsDate(token.Substring(1, token.Length - 2)) & "'"
            ElseIf word = "+" AndAlso ((n > 0 AndAlso IsText(tokens(words(n - 1)))) OrElse IsText(following)) Then
                ' Only a + next to a literal becomes ||, and between two text columns it stays +,
                ' which SQLite treats as numeric addition: for columns holding 'ab' and 'cd'
                ' SQLite gives 0 where SQL Server gives 'abcd'.
                tokens(words(n)) = "||"
            ElseIf n = 0 AndAlso word = "delete" AndAlso following <> "from" Then
                tokens(words(n)) = "delete from"
            ElseIf n = 1 AndAlso word = "top" AndAlso tokens(words(0)).ToLowerInvariant() = "select" Then
                limit = " limit " & following
                tokens(words(n)) = "" : tokens(words(n + 1)) = ""
            ElseIf word = "datediff" AndAlso following = "(" AndAlso n + 2 < words.Count Then
                tokens(words(n + 2)) = "'" & tokens(words(n + 2)) & "'"
            End If
        Next
        Dim sql As String = String.Concat(tokens).Trim() & limit
        Return Regex.Replace(sql, "\bint\s+identity\s*\(\s*\d+\s*,\s*\d+\s*\)(\s+not\s+null)?\s+primary\s+key", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>Runs one SQLite statement with those of the parameters that it names.</summary>
    Public Function Execute(conn As SqliteConnection, statement As String, parameters As Dictionary(Of String, Object)) As StatementResult
        Dim result As New StatementResult
        Using cmd As New SqliteCommand(statement, conn)
            For Each p In parameters
                If Regex.IsMatch(statement, Regex.Escape(p.Key) & "(?![\w@#$])", RegexOptions.IgnoreCase) Then
                    Dim value As Object = p.Value
                    If TypeOf value Is String Then value = AsDate(value)
                    If TypeOf value Is DateTime Then value = CDate(value).ToString(DateFormat, CultureInfo.InvariantCulture)
                    cmd.Parameters.AddWithValue(p.Key, value)
                End If
            Next
            Using reader = cmd.ExecuteReader()
                For i As Integer = 0 To reader.FieldCount - 1
                    result.Columns.Add(reader.GetName(i))
                    result.FieldTypes.Add(reader.GetFieldType(i))
                Next
                While reader.Read()
                    Dim row(reader.FieldCount - 1) As Object
                    For i As Integer = 0 To reader.FieldCount - 1
                        Try
                            row(i) = reader.GetValue(i)
                        Catch ex As FormatException
                            row(i) = reader.GetString(i)
                        End Try
                    Next
                    result.Rows.Add(row)
                End While
                result.RecordsAffected = reader.RecordsAffected
            End Using
        End Using
        Return result
    End Function

    ''' <summary>A T-SQL script: batches between GO lines, each run statement by statement.</summary>
    Public Sub RunScript(conn As SqliteConnection, script As String)
        For Each batch In Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
            For Each statement In Statements(batch)
                Execute(conn, statement, New Dictionary(Of String, Object))
            Next
        Next
    End Sub
End Module

''' <summary>T-SQL getdate(): the local time, as datetimes stand in SQLite.</summary>
<SqliteFunction(Name:="getdate", Arguments:=0, FuncType:=FunctionType.Scalar)>
Public Class GetDateFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(args() As Object) As Object
        Return Now.ToString(TSql.DateFormat, CultureInfo.InvariantCulture)
    End Function
End Class

''' <summary>T-SQL datediff(second, a, b): the second boundaries crossed from a to b.</summary>
<SqliteFunction(Name:="datediff", Arguments:=3, FuncType:=FunctionType.Scalar)>
Public Class DateDiffFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(args() As Object) As Object
        If args(1) Is Nothing OrElse args(2) Is Nothing OrElse IsDBNull(args(1)) OrElse IsDBNull(args(2)) Then Return DBNull.Value
        ' Only the second unit works here, and datediff with minute, hour, day or any other unit
        ' throws, where SQL Server accepts them.
        If args(0).ToString().ToLowerInvariant() <> "second" Then Throw New NotSupportedException("datediff " & args(0).ToString())
        Dim a, b As DateTime
        If Not TSql.ParseDate(args(1).ToString(), a) OrElse Not TSql.ParseDate(args(2).ToString(), b) Then Return DBNull.Value
        Return CLng(Math.Floor(b.Ticks / TimeSpan.TicksPerSecond) - Math.Floor(a.Ticks / TimeSpan.TicksPerSecond))
    End Function
End Class
