' Part of the SQL Server stand-in: one client connection, spoken in TDS 7.4. It answers pre-login
' without encryption, accepts any login, and runs SQL batches and sp_executesql calls through
' SqlEngine, sending back result sets, row counts and errors.

Imports System.Net.Sockets

Public Class TdsSession

    Private Const PacketSqlBatch As Byte = 1
    Private Const PacketRpc As Byte = 3
    Private Const PacketReply As Byte = 4
    Private Const PacketAttention As Byte = 6
    Private Const PacketLogin7 As Byte = 16
    Private Const PacketPreLogin As Byte = 18

    Private Const DoneMore As Short = &H1
    Private Const DoneError As Short = &H2
    Private Const DoneCount As Short = &H10
    Private Const DoneAttention As Short = &H20

    ''' <summary>SQL_Latin1_General_CP1_CI_AS</summary>
    Private Shared ReadOnly Collation() As Byte = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly SqlEpoch As New DateTime(1900, 1, 1)

    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly databaseFile As String
    Private engine As SqlEngine
    Private packetSize As Integer = 4096

    Public Sub New(client As TcpClient, databaseFile As String)
        Me.client = client
        Me.stream = client.GetStream()
        Me.databaseFile = databaseFile
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim message() As Byte = ReadMessage(type)
                If message Is Nothing Then Exit Do
                Select Case type
                    Case PacketPreLogin : Send(PreLoginReply())
                    Case PacketLogin7 : Send(LoginReply(message))
                    Case PacketSqlBatch : Send(BatchReply(message))
                    Case PacketRpc : Send(RpcReply(message))
                    Case PacketAttention : Send(Done(&HFD, DoneAttention, 0))
                    Case Else : Send(ErrorReply("Unsupported TDS message type " & type & "."))
                End Select
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Finally
            If engine IsNot Nothing Then engine.Dispose()
            client.Close()
        End Try
    End Sub

    ''' <summary>Reads packets up to the end of a message; Nothing when the client has gone.</summary>
    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim message As New MemoryStream()
        Do
            Dim header() As Byte = ReadExactly(8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim length As Integer = header(2) * 256 + header(3)
            Dim body() As Byte = ReadExactly(length - 8)
            If body Is Nothing Then Return Nothing
            message.Write(body, 0, body.Length)
            If (header(1) And 1) = 1 Then Return message.ToArray()
        Loop
    End Function

    Private Function ReadExactly(count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim done As Integer = 0
        Do While done < count
            Dim n As Integer = stream.Read(buffer, done, count - done)
            If n <= 0 Then Return Nothing
            done += n
        Loop
        Return buffer
    End Function

    ''' <summary>Sends a reply, split into packets of the agreed size.</summary>
    Private Sub Send(data() As Byte)
        Dim offset As Integer = 0
        Dim packetId As Byte = 1
        Do
            Dim chunk As Integer = Math.Min(packetSize - 8, data.Length - offset)
            Dim last As Boolean = offset + chunk >= data.Length
            Dim packet(chunk + 7) As Byte
            packet(0) = PacketReply
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((chunk + 8) >> 8)
            packet(3) = CByte((chunk + 8) And &HFF)
            ' Only the packet ID is set. The SPID bytes stay zero, whereas SQL Server fills them
            ' with the session's process ID.
            packet(6) = packetId
            Array.Copy(data, offset, packet, 8, chunk)
            stream.Write(packet, 0, packet.Length)
            offset += chunk
            packetId = CByte((packetId + 1) Mod 256)
            If last Then Exit Do
        Loop
    End Sub

    Private Shared Function PreLoginReply() As Byte()
        ' Options: VERSION (6 bytes), ENCRYPTION (1: not supported), INSTOPT (1), THREADID (4), MARS (1).
        Dim options As New MemoryStream()
        Dim data As New MemoryStream()
        ' The client's pre-login options are never read. Every reply reports the same fixed
        ' version, a zero thread ID and MARS off, whereas SQL Server reports its own version and
        ' thread.
        Dim values()() As Byte = {New Byte() {15, 0, 7, 208, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim offset As Integer = values.Length * 5 + 1
        For i As Integer = 0 To values.Length - 1
            options.WriteByte(CByte(i))
            options.WriteByte(CByte(offset >> 8)) : options.WriteByte(CByte(offset And &HFF))
            options.WriteByte(0) : options.WriteByte(CByte(values(i).Length))
            data.Write(values(i), 0, values(i).Length)
            offset += values(i).Length
        Next
        options.WriteByte(&HFF)
        data.WriteTo(options)
        Return options.ToArray()
    End Function

    Private Function LoginReply(login() As Byte) As Byte()
        Dim requestedSize As Integer = BitConverter.ToInt32(login, 8)
        If requestedSize >= 512 AndAlso requestedSize <= 32767 Then packetSize = requestedSize
        ' The database named in the login is only echoed back in the ENVCHANGE, and the engine
        ' always opens the one database file. SQL Server switches to the named database or refuses
        ' the login if it cannot.
        Dim database As String = LoginString(login, 68)
        engine = New SqlEngine(databaseFile)

        Dim reply As New TokenWriter()
        ' Only the database, collation and packet-size changes are sent. SQL Server also sends
        ' INFO messages about the changed database context and language.
        reply.EnvChange(1, If(database = "", "master", database), "master")
        reply.Write(CByte(&HE3)) : reply.Write(CShort(8)) : reply.Write(CByte(7)) : reply.Write(CByte(5)) : reply.Write(Collation) : reply.Write(CByte(0))
        reply.EnvChange(4, packetSize.ToString(), "4096")

        Dim ack As New TokenWriter()
        ack.Write(CByte(1))
        ack.Write(New Byte() {&H74, 0, 0, 4})
        ack.BVarChar("SQL Server stand-in")
        ack.Write(New Byte() {15, 0, 7, 208})
        reply.Write(CByte(&HAD)) : reply.Write(CShort(ack.Length)) : reply.Write(ack.ToArray())

        If (login(27) And &H10) <> 0 Then
            reply.Write(CByte(&HAE)) : reply.Write(CByte(&HFF))
        End If
        reply.Write(Done(&HFD, 0, 0))
        Return reply.ToArray()
    End Function

    Private Shared Function LoginString(login() As Byte, field As Integer) As String
        Dim offset As Integer = BitConverter.ToUInt16(login, field)
        Dim length As Integer = BitConverter.ToUInt16(login, field + 2)
        Return Encoding.Unicode.GetString(login, offset, length * 2)
    End Function

    Private Function BatchReply(message() As Byte) As Byte()
        Dim headersLength As Integer = BitConverter.ToInt32(message, 0)
        Dim sql As String = Encoding.Unicode.GetString(message, headersLength, message.Length - headersLength)
        Return Results(engine.Execute(sql, Nothing), False)
    End Function

    ''' <summary>
    ''' A remote procedure call: only sp_executesql, by its id (10) or its name.
    ''' </summary>
    Private Function RpcReply(message() As Byte) As Byte()
        Dim reader As New BinaryReader(New MemoryStream(message), Encoding.Unicode)
        reader.BaseStream.Position = BitConverter.ToInt32(message, 0)
        Dim nameLength As Integer = reader.ReadUInt16()
        Dim procedure As String
        If nameLength = &HFFFF Then
            procedure = If(reader.ReadUInt16() = 10, "sp_executesql", "procedure id")
        Else
            procedure = Encoding.Unicode.GetString(reader.ReadBytes(nameLength * 2))
        End If
        reader.ReadUInt16()
        If Not procedure.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            Return ErrorReply("Could not find stored procedure '" & procedure & "'.")
        End If

        Dim values As New List(Of KeyValuePair(Of String, Object))
        Do While reader.BaseStream.Position < reader.BaseStream.Length
            Dim name As String = Encoding.Unicode.GetString(reader.ReadBytes(reader.ReadByte() * 2))
            ' The parameter's status byte is read and dropped, so output parameters never come
            ' back as RETURNVALUE tokens as they do from SQL Server.
            reader.ReadByte()
            values.Add(New KeyValuePair(Of String, Object)(name, ReadParameterValue(reader)))
        Loop
        Dim parameters As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        ' The statement and its parameter declaration are taken by position as the first two
        ' values. The declaration is never checked against the values that follow, whereas SQL
        ' Server rejects a call whose values don't match it.
        For Each value In values.Skip(2)
            parameters(value.Key) = value.Value
        Next
        Dim reply As New TokenWriter()
        reply.Write(Results(engine.Execute(CStr(values(0).Value), parameters), True))
        reply.Write(CByte(&H79)) : reply.Write(0)
        reply.Write(Done(&HFE, 0, 0))
        Return reply.ToArray()
    End Function

    ''' <summary>Reads a parameter's TYPE_INFO and its value.</summary>
    Private Shared Function ReadParameterValue(reader As BinaryReader) As Object
        Dim type As Byte = reader.ReadByte()
        Select Case type
            Case &H26, &H68, &H6D, &H6F, &H24 ' INTN, BITN, FLTN, DATETIMN, GUID
                reader.ReadByte()
                Dim length As Integer = reader.ReadByte()
                If length = 0 Then Return Nothing
                Dim bytes() As Byte = reader.ReadBytes(length)
                Select Case type
                    Case &H68 : Return bytes(0) <> 0
                    Case &H6D : Return If(length = 4, CDbl(BitConverter.ToSingle(bytes, 0)), BitConverter.ToDouble(bytes, 0))
                    Case &H6F
                        If length = 4 Then Return SqlEpoch.AddDays(BitConverter.ToUInt16(bytes, 0)).AddMinutes(BitConverter.ToUInt16(bytes, 2))
                        Return SqlEpoch.AddDays(BitConverter.ToInt32(bytes, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(bytes, 4) * 10 / 3.0))
                    Case &H24 : Return New Guid(bytes).ToString()
                    Case Else
                        Select Case length
                            Case 1 : Return CInt(bytes(0))
                            Case 2 : Return CInt(BitConverter.ToInt16(bytes, 0))
                            Case 4 : Return BitConverter.ToInt32(bytes, 0)
                            Case Else : Return BitConverter.ToInt64(bytes, 0)
                        End Select
                End Select
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD ' NVARCHAR, VARCHAR, NCHAR, CHAR, VARBINARY, BINARY
                Dim maxLength As Integer = reader.ReadUInt16()
                Dim isText As Boolean = type <> &HA5 AndAlso type <> &HAD
                If isText Then reader.ReadBytes(5)
                Dim bytes() As Byte
                If maxLength = &HFFFF Then
                    bytes = ReadPlp(reader)
                Else
                    Dim length As Integer = reader.ReadUInt16()
                    bytes = If(length = &HFFFF, Nothing, reader.ReadBytes(length))
                End If
                If bytes Is Nothing Then Return Nothing
                If Not isText Then Return bytes
                ' VARCHAR and CHAR bytes are decoded with the process's default encoding, not with
                ' the code page of the collation skipped above, which SQL Server uses.
                Return If(type = &HE7 OrElse type = &HEF, Encoding.Unicode.GetString(bytes), Encoding.Default.GetString(bytes))
            Case &H63, &H23 ' NTEXT, TEXT
                reader.ReadInt32()
                reader.ReadBytes(5)
                Dim length As Integer = reader.ReadInt32()
                If length = -1 Then Return Nothing
                Dim bytes() As Byte = reader.ReadBytes(length)
                Return If(type = &H63, Encoding.Unicode.GetString(bytes), Encoding.Default.GetString(bytes))
            ' Types not handled above, such as decimal, date or datetime2, throw here, whereas SQL
            ' Server accepts them as parameters.
            Case Else
                Throw New NotSupportedException("Unsupported parameter type 0x" & type.ToString("X2") & ".")
        End Select
    End Function

    Private Shared Function ReadPlp(reader As BinaryReader) As Byte()
        Dim total As ULong = reader.ReadUInt64()
        If total = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim bytes As New MemoryStream()
        Do
            Dim chunk As Integer = reader.ReadInt32()
            If chunk = 0 Then Exit Do
            bytes.Write(reader.ReadBytes(chunk), 0, chunk)
        Loop
        Return bytes.ToArray()
    End Function

    ''' <summary>
    ''' The tokens of a batch's results: a result set for each statement that has one, a DONE (or
    ''' DONEINPROC inside a call) for each statement, and an ERROR for a statement that failed.
    ''' </summary>
    Private Shared Function Results(statementResults As List(Of StatementResult), inProcedure As Boolean) As Byte()
        Dim reply As New TokenWriter()
        Dim doneToken As Byte = If(inProcedure, CByte(&HFF), CByte(&HFD))
        If statementResults.Count = 0 Then reply.Write(Done(doneToken, 0, 0))
        For i As Integer = 0 To statementResults.Count - 1
            Dim result As StatementResult = statementResults(i)
            Dim more As Short = If(i < statementResults.Count - 1 OrElse inProcedure, DoneMore, CShort(0))
            If result.ErrorMessage IsNot Nothing Then
                reply.ErrorToken(result.ErrorMessage)
                reply.Write(Done(doneToken, more Or DoneError, 0))
                Continue For
            End If
            If result.Columns IsNot Nothing Then reply.ResultSet(result)
            reply.Write(Done(doneToken, If(result.RowCount >= 0, more Or DoneCount, more), Math.Max(result.RowCount, 0)))
        Next
        Return reply.ToArray()
    End Function

    Private Shared Function ErrorReply(text As String) As Byte()
        Dim reply As New TokenWriter()
        reply.ErrorToken(text)
        reply.Write(Done(&HFD, DoneError, 0))
        Return reply.ToArray()
    End Function

    Private Shared Function Done(token As Byte, status As Short, rowCount As Long) As Byte()
        Dim w As New TokenWriter()
        w.Write(token) : w.Write(status) : w.Write(CShort(0)) : w.Write(rowCount)
        Return w.ToArray()
    End Function

    ''' <summary>Writes TDS tokens, little-endian.</summary>
    Private Class TokenWriter
        Inherits BinaryWriter

        Public Sub New()
            MyBase.New(New MemoryStream(), Encoding.Unicode)
        End Sub

        Public ReadOnly Property Length As Integer
            Get
                Return CInt(BaseStream.Length)
            End Get
        End Property

        Public Function ToArray() As Byte()
            Return CType(BaseStream, MemoryStream).ToArray()
        End Function

        Public Sub BVarChar(text As String)
            Write(CByte(text.Length)) : Write(Encoding.Unicode.GetBytes(text))
        End Sub

        Public Sub EnvChange(type As Byte, newValue As String, oldValue As String)
            Write(CByte(&HE3)) : Write(CShort(3 + 2 * (newValue.Length + oldValue.Length)))
            Write(type) : BVarChar(newValue) : BVarChar(oldValue)
        End Sub

        Public Sub ErrorToken(text As String)
            Dim serverName As String = "stand-in"
            Write(CByte(&HAA))
            Write(CShort(4 + 1 + 1 + 2 + text.Length * 2 + 1 + serverName.Length * 2 + 1 + 4))
            Write(50000) : Write(CByte(1)) : Write(CByte(16))
            Write(CShort(text.Length)) : Write(Encoding.Unicode.GetBytes(text))
            BVarChar(serverName) : Write(CByte(0)) : Write(1)
        End Sub

        Public Sub ResultSet(result As StatementResult)
            ' A text column whose values all fit in nvarchar(4000) is sent as that, else as nvarchar(max).
            Dim longText(result.Columns.Count - 1) As Boolean
            For c As Integer = 0 To result.Columns.Count - 1
                Dim index As Integer = c
                longText(c) = result.Columns(c).Kind = ColumnKind.Text AndAlso result.Rows.Any(Function(r) r(index) IsNot Nothing AndAlso Convert.ToString(r(index)).Length > 4000)
            Next
            Write(CByte(&H81)) : Write(CShort(result.Columns.Count))
            For c As Integer = 0 To result.Columns.Count - 1
                ' Every column goes out with user type 0 and flags 1, marking it nullable, whereas
                ' SQL Server reports each column's own nullability.
                Write(0) : Write(CShort(1))
                Select Case result.Columns(c).Kind
                    Case ColumnKind.Bit : Write(CByte(&H68)) : Write(CByte(1))
                    Case ColumnKind.Int : Write(CByte(&H26)) : Write(CByte(4))
                    Case ColumnKind.BigInt : Write(CByte(&H26)) : Write(CByte(8))
                    Case ColumnKind.Float : Write(CByte(&H6D)) : Write(CByte(8))
                    Case ColumnKind.DateTime : Write(CByte(&H6F)) : Write(CByte(8))
                    Case Else : Write(CByte(&HE7)) : Write(If(longText(c), CUShort(&HFFFF), CUShort(8000))) : Write(Collation)
                End Select
                BVarChar(result.Columns(c).Name)
            Next
            For Each row As Object() In result.Rows
                Write(CByte(&HD1))
                For c As Integer = 0 To result.Columns.Count - 1
                    WriteValue(result.Columns(c).Kind, longText(c), row(c))
                Next
            Next
        End Sub

        Private Sub WriteValue(kind As ColumnKind, plp As Boolean, value As Object)
            If value Is Nothing Then
                If kind <> ColumnKind.Text Then
                    Write(CByte(0))
                ElseIf plp Then
                    Write(&HFFFFFFFFFFFFFFFFUL)
                Else
                    Write(CUShort(&HFFFF))
                End If
                Return
            End If
            Select Case kind
                Case ColumnKind.Bit : Write(CByte(1)) : Write(If(Convert.ToBoolean(value), CByte(1), CByte(0)))
                Case ColumnKind.Int : Write(CByte(4)) : Write(Convert.ToInt32(value))
                Case ColumnKind.BigInt : Write(CByte(8)) : Write(Convert.ToInt64(value))
                Case ColumnKind.Float : Write(CByte(8)) : Write(Convert.ToDouble(value))
                Case ColumnKind.DateTime
                    Dim d As DateTime = Convert.ToDateTime(value)
                    Write(CByte(8))
                    Write(CInt((d.Date - SqlEpoch).TotalDays))
                    Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 3 / 10)))
                Case Else
                    Dim bytes() As Byte = Encoding.Unicode.GetBytes(Convert.ToString(value))
                    If plp Then
                        Write(CULng(bytes.Length))
                        If bytes.Length > 0 Then Write(bytes.Length) : Write(bytes)
                        Write(0)
                    Else
                        Write(CUShort(bytes.Length)) : Write(bytes)
                    End If
            End Select
        End Sub
    End Class

End Class
