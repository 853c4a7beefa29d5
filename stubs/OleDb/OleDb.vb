' Stand-in for OLE DB for SQL Server (the "Provider=SQLNCLI11;" connection strings), which Mono
' lacks. It sits in the global namespace OleDb, which Visual Basic binds before the page's
' Imports System.Data, and hands each call on to System.Data.SqlClient with the connection string
' less its Provider part.

Namespace OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Connection As SqlConnection

        Public Sub New(connectionString As String)
            Dim builder As New DbConnectionStringBuilder() With {.ConnectionString = connectionString}
            builder.Remove("Provider")
            Connection = New SqlConnection(builder.ConnectionString)
        End Sub

        Public Sub Open()
            Connection.Open()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Connection.Dispose()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Private ReadOnly command As SqlCommand

        Public Sub New(sql As String, connection As OleDbConnection)
            command = New SqlCommand(sql, connection.Connection)
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(command.ExecuteReader())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            command.Dispose()
        End Sub
    End Class

    Public Class OleDbDataReader
        Implements IDisposable

        Private ReadOnly reader As SqlDataReader

        Friend Sub New(reader As SqlDataReader)
            Me.reader = reader
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return reader.HasRows
            End Get
        End Property

        Public Function Read() As Boolean
            Return reader.Read()
        End Function

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return reader(name)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            reader.Dispose()
        End Sub
    End Class

End Namespace
