' Part of the SQL Server stand-in: runs T-SQL on a SQLite database file. Statements go to SQLite
' as they are, with these pieces of T-SQL that SQLite lacks carried out here:
' IF condition statement [ELSE statement], OBJECT_ID(name[, type]), int IDENTITY(seed, step)
' and (max) lengths.

Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>The SQL Server type that a column is sent as.</summary>
Public Enum ColumnKind
    Bit
    Int
    BigInt
    Float
    DateTime
    Text
End Enum

Public Class ColumnInfo
    Public Name As String
    Public Kind As ColumnKind
End Class

''' <summary>What one statement gave: its rows, if it has a result set, or its row count, or its
''' error.</summary>
Public Class StatementResult
    Public Columns As List(Of ColumnInfo)
    Public Rows As New List(Of Object())
    Public RowCount As Integer = -1
    Public ErrorMessage As String
End Class

Public Class SqlEngine
    Implements IDisposable

    Private ReadOnly connection As SqliteConnection

    Private Shared ReadOnly StatementKeyword As New Regex("^(SELECT|INSERT|UPDATE|DELETE|ALTER|CREATE|DROP|EXEC|EXECUTE|SET|PRINT)$", RegexOptions.IgnoreCase)
    Private Shared ReadOnly ObjectIdCall As New Regex("OBJECT_ID\s*\(\s*N?'([^']*)'\s*(?:,\s*N?'([^']*)'\s*)?\)", RegexOptions.IgnoreCase)
    Private Shared ReadOnly IdentityColumn As New Regex("\bint\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)", RegexOptions.IgnoreCase)
    Private Shared ReadOnly MaxLength As New Regex("\(\s*max\s*\)", RegexOptions.IgnoreCase)

    Public Sub New(databaseFile As String)
        connection = New SqliteConnection("Data Source=" & databaseFile & ";Version=3;Default Timeout=30")
        connection.Open()
    End Sub

    ''' <summary>
    ''' Runs a batch, statement by statement, and stops at the first error.
    ''' </summary>
    Public Function Execute(batch As String, parameters As Dictionary(Of String, Object)) As List(Of StatementResult)
        Dim results As New List(Of StatementResult)
        For Each statement As String In SplitStatements(batch)
            Dim result As StatementResult
            Try
                result = ExecuteStatement(statement, parameters)
            Catch ex As Exception
                ' SQLite's own words stand on the message's last line.
                result = New StatementResult With {.ErrorMessage = ex.Message.Split(ChrW(10)).Last(Function(line) line.Trim() <> "").Trim()}
            End Try
            If result IsNot Nothing Then results.Add(result)
            If result IsNot Nothing AndAlso result.ErrorMessage IsNot Nothing Then Exit For
        Next
        Return results
    End Function

    Private Function ExecuteStatement(statement As String, parameters As Dictionary(Of String, Object)) As StatementResult
        Dim words As List(Of Word) = TopLevelWords(statement)
        If words.Count = 0 Then Return Nothing
        If words(0).Text.Equals("IF", StringComparison.OrdinalIgnoreCase) Then
            ' Only a single statement may follow IF or ELSE here. BEGIN is not a statement
            ' keyword, so a BEGIN ... END block, which SQL Server accepts, ends up in the
            ' condition and fails.
            Dim thenWord As Word = words.Skip(1).FirstOrDefault(Function(w) StatementKeyword.IsMatch(w.Text))
            If thenWord Is Nothing Then Throw New InvalidOperationException("Incorrect syntax near 'IF'.")
            Dim elseWord As Word = words.FirstOrDefault(Function(w) w.Start > thenWord.Start AndAlso w.Text.Equals("ELSE", StringComparison.OrdinalIgnoreCase))
            Dim condition As String = statement.Substring(words(0).Start + 2, thenWord.Start - words(0).Start - 2)
            Dim thenEnd As Integer = If(elseWord Is Nothing, statement.Length, elseWord.Start)
            Dim test As StatementResult = RunOnSqlite("SELECT CASE WHEN " & condition & " THEN 1 ELSE 0 END", parameters)
            If Convert.ToInt32(test.Rows(0)(0)) = 1 Then
                Return ExecuteStatement(statement.Substring(thenWord.Start, thenEnd - thenWord.Start), parameters)
            ElseIf elseWord IsNot Nothing Then
                Return ExecuteStatement(statement.Substring(elseWord.Start + 4), parameters)
            End If
            Return New StatementResult()
        End If
        Return RunOnSqlite(statement, parameters)
    End Function

    Private Function RunOnSqlite(statement As String, parameters As Dictionary(Of String, Object)) As StatementResult
        Dim sql As String = ObjectIdCall.Replace(statement, AddressOf ObjectIdQuery)
        ' The seed and step are dropped. As an INTEGER primary key in SQLite, the column numbers a
        ' new row one past the largest present, whereas SQL Server starts at the seed and adds the
        ' step.
        sql = IdentityColumn.Replace(sql, "INTEGER")
        ' SQLite keeps no declared length, so a column such as nvarchar(255) stores longer text
        ' too, where SQL Server would refuse it as truncated.
        sql = MaxLength.Replace(sql, "")
        Using cmd As New SqliteCommand(sql, connection)
            If parameters IsNot Nothing Then
                For Each parameter In parameters
                    If sql.IndexOf(parameter.Key, StringComparison.OrdinalIgnoreCase) >= 0 Then
                        cmd.Parameters.AddWithValue(parameter.Key, If(parameter.Value, DBNull.Value))
                    End If
                Next
            End If
            Using reader As SqliteDataReader = cmd.ExecuteReader()
                Dim result As New StatementResult()
                If reader.FieldCount = 0 Then
                    ' A definition statement has no row count; the others count the rows they changed.
                    If Not Regex.IsMatch(sql, "^\s*(ALTER|CREATE|DROP)\b", RegexOptions.IgnoreCase) Then result.RowCount = Math.Max(reader.RecordsAffected, 0)
                    Return result
                End If
                Dim declaredTypes(reader.FieldCount - 1) As String
                result.Columns = New List(Of ColumnInfo)
                For i As Integer = 0 To reader.FieldCount - 1
                    declaredTypes(i) = reader.GetDataTypeName(i)
                    result.Columns.Add(New ColumnInfo With {.Name = reader.GetName(i)})
                Next
                Do While reader.Read()
                    Dim row(reader.FieldCount - 1) As Object
                    For i As Integer = 0 To reader.FieldCount - 1
                        row(i) = If(reader.IsDBNull(i), Nothing, reader.GetValue(i))
                    Next
                    result.Rows.Add(row)
                Loop
                For i As Integer = 0 To result.Columns.Count - 1
                    result.Columns(i).Kind = KindOf(declaredTypes(i), result.Rows, i)
                Next
                result.RowCount = result.Rows.Count
                Return result
            End Using
        End Using
    End Function

    ''' <summary>
    ''' OBJECT_ID becomes a query that gives 1 when SQLite holds an object of that name and type,
    ''' else NULL. SQLite has no stored procedures, so type P is never found.
    ''' </summary>
    Private Shared Function ObjectIdQuery(m As Match) As String
        Dim name As String = m.Groups(1).Value.Split("."c).Last().Trim("["c, "]"c).Replace("'", "''")
        Dim types As String
        Select Case m.Groups(2).Value.Trim().ToUpperInvariant()
            Case "U" : types = "'table'"
            Case "V" : types = "'view'"
            Case "TR" : types = "'trigger'"
            Case "" : types = "'table', 'view', 'trigger'"
            Case Else : Return "NULL"
        End Select
        ' This gives 1 for any match, not the object id that OBJECT_ID returns on SQL Server, so
        ' only IS NULL and IS NOT NULL tests behave alike. The schema part of the name is ignored.
        Return "(SELECT 1 FROM sqlite_master WHERE type IN (" & types & ") AND name = '" & name & "' COLLATE NOCASE)"
    End Function

    ''' <summary>
    ''' The type that a column is sent as: from its declared type, or, for an expression, from the
    ''' values it holds.
    ''' </summary>
    Private Shared Function KindOf(declaredType As String, rows As List(Of Object()), column As Integer) As ColumnKind
        Dim t As String = If(declaredType, "").ToUpperInvariant()
        If t.Contains("BIT") OrElse t.Contains("BOOL") Then Return ColumnKind.Bit
        If t.Contains("BIGINT") Then Return ColumnKind.BigInt
        If t.Contains("INT") Then Return ColumnKind.Int
        If t.Contains("DATE") OrElse t.Contains("TIME") Then Return ColumnKind.DateTime
        If t.Contains("REAL") OrElse t.Contains("FLOA") OrElse t.Contains("DOUB") OrElse t.Contains("DEC") OrElse t.Contains("NUM") OrElse t.Contains("MONEY") Then Return ColumnKind.Float
        If t.Contains("CHAR") OrElse t.Contains("TEXT") OrElse t.Contains("CLOB") Then Return ColumnKind.Text
        Dim sample As Object = rows.Select(Function(r) r(column)).FirstOrDefault(Function(v) v IsNot Nothing)
        If TypeOf sample Is Long OrElse TypeOf sample Is Integer Then
            Dim values = rows.Select(Function(r) r(column)).Where(Function(v) v IsNot Nothing).Select(Function(v) Convert.ToInt64(v))
            Return If(values.All(Function(v) v >= Integer.MinValue AndAlso v <= Integer.MaxValue), ColumnKind.Int, ColumnKind.BigInt)
        End If
        If TypeOf sample Is Double Then Return ColumnKind.Float
        If TypeOf sample Is Boolean Then Return ColumnKind.Bit
        If TypeOf sample Is Date Then Return ColumnKind.DateTime
        If sample Is Nothing Then Return ColumnKind.Int
        Return ColumnKind.Text
    End Function

    Private Class Word
        Public Text As String
        Public Start As Integer
    End Class

    ''' <summary>
    ''' The words of a statement that stand outside quotes, brackets and parentheses.
    ''' </summary>
    Private Shared Function TopLevelWords(statement As String) As List(Of Word)
        Dim words As New List(Of Word)
        Dim depth As Integer = 0
        Dim i As Integer = 0
        Do While i < statement.Length
            Dim c As Char = statement(i)
            If c = "'"c OrElse c = """"c OrElse c = "["c Then
                i = EndOfQuoted(statement, i)
            ElseIf c = "("c Then
                depth += 1 : i += 1
            ElseIf c = ")"c Then
                depth -= 1 : i += 1
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "@"c Then
                Dim start As Integer = i
                Do While i < statement.Length AndAlso (Char.IsLetterOrDigit(statement(i)) OrElse statement(i) = "_"c OrElse statement(i) = "@"c)
                    i += 1
                Loop
                If depth = 0 Then words.Add(New Word With {.Text = statement.Substring(start, i - start), .Start = start})
            Else
                i += 1
            End If
        Loop
        Return words
    End Function

    ''' <summary>
    ''' Splits a batch at the semicolons that stand outside quotes and brackets.
    ''' </summary>
    Private Shared Function SplitStatements(batch As String) As List(Of String)
        Dim statements As New List(Of String)
        Dim start As Integer = 0
        Dim i As Integer = 0
        Do While i < batch.Length
            Dim c As Char = batch(i)
            If c = "'"c OrElse c = """"c OrElse c = "["c Then
                i = EndOfQuoted(batch, i)
            ElseIf c = "-"c AndAlso i + 1 < batch.Length AndAlso batch(i + 1) = "-"c Then
                Dim lineEnd As Integer = batch.IndexOf(vbLf, i)
                If lineEnd < 0 Then lineEnd = batch.Length
                batch = batch.Remove(i, lineEnd - i)
            ElseIf c = ";"c Then
                statements.Add(batch.Substring(start, i - start))
                i += 1
                start = i
            Else
                i += 1
            End If
        Loop
        statements.Add(batch.Substring(start))
        Return statements.Where(Function(s) s.Trim() <> "").Select(Function(s) s.Trim()).ToList()
    End Function

    Private Shared Function EndOfQuoted(text As String, start As Integer) As Integer
        Dim closing As Char = If(text(start) = "["c, "]"c, text(start))
        Dim i As Integer = start + 1
        Do While i < text.Length
            If text(i) = closing Then
                If i + 1 < text.Length AndAlso text(i + 1) = closing Then
                    i += 2
                Else
                    Return i + 1
                End If
            Else
                i += 1
            End If
        Loop
        Return i
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        connection.Dispose()
    End Sub

End Class
