' Stand-in for SQL Server, for the SqlClient that Mono ships: it listens on a loopback port, speaks
' enough TDS (pre-login without encryption, login, SQL batches, sp_executesql calls, result sets,
' row counts and errors) and runs every statement on a SQLite database file.
'
' Usage: SqlServer.exe port database-file [schema.sql]
' The schema, T-SQL with GO between its batches, is run when the database file does not exist yet.

Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program

    Function Main(args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: SqlServer.exe port database-file [schema.sql]")
            Return 2
        End If
        Dim databaseFile As String = Path.GetFullPath(args(1))
        If args.Length > 2 AndAlso Not File.Exists(databaseFile) Then
            Using engine As New SqlEngine(databaseFile)
                For Each batch As String In Text.RegularExpressions.Regex.Split(File.ReadAllText(args(2)), "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.IgnoreCase)
                    For Each result As StatementResult In engine.Execute(batch, Nothing)
                        If result.ErrorMessage IsNot Nothing Then
                            Console.Error.WriteLine("schema: " & result.ErrorMessage)
                            File.Delete(databaseFile)
                            Return 1
                        End If
                    Next
                Next
            End Using
        End If

        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & args(0) & ", database " & databaseFile)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim session As New TdsSession(client, databaseFile)
            Dim worker As New Thread(AddressOf session.Run) With {.IsBackground = True}
            worker.Start()
        Loop
    End Function

End Module
