' Makes a Win32 .res file that holds one string resource, type 0xEBB and id 101: the one that a
' generated ASP.NET page reads its static markup from, in pieces of fixed lengths by offset.
'
' Usage: StringResource.exe source lengths output
' The source holds the markup with a server expression (<%= ... %>) where the page writes
' something of its own between two pieces. Each piece is padded with spaces, before its last
' line break, to its length in the comma-separated lengths.

Imports System.Text.RegularExpressions

Module StringResource

    Function Main(args() As String) As Integer
        Dim pieces() As String = Regex.Split(File.ReadAllText(args(0)), "<%=[^%]*%>")
        Dim lengths() As String = args(1).Split(","c)
        If pieces.Length <> lengths.Length Then
            Console.Error.WriteLine(args(0) & ": error: " & pieces.Length & " pieces, not " & lengths.Length & ".")
            Return 1
        End If
        Dim data As New MemoryStream()
        For i As Integer = 0 To pieces.Length - 1
            Dim piece As String = pieces(i)
            Dim length As Integer = CInt(lengths(i))
            If piece.Length > length OrElse piece.IndexOf(vbLf) < 0 Then
                Console.Error.WriteLine(args(0) & ": error: piece " & (i + 1) & " is " & piece.Length & " characters long, over " & length & ", or has no line break.")
                Return 1
            End If
            piece = piece.Insert(piece.LastIndexOf(vbLf), New String(" "c, length - piece.Length))
            Dim bytes() As Byte = Encoding.ASCII.GetBytes(piece)
            data.Write(bytes, 0, bytes.Length)
        Next
        Using res As New BinaryWriter(File.Create(args(2)))
            ' A .res file opens with an empty entry: size 0, header 32 bytes, type 0 and name 0.
            res.Write(0) : res.Write(32) : res.Write(&HFFFF) : res.Write(&HFFFF)
            res.Write(0) : res.Write(0) : res.Write(0) : res.Write(0)
            ' The string resource: its header, then its data padded to four bytes.
            res.Write(CInt(data.Length)) : res.Write(32)
            res.Write(CUShort(&HFFFF)) : res.Write(CUShort(&HEBB)) : res.Write(CUShort(&HFFFF)) : res.Write(CUShort(101))
            res.Write(0) : res.Write(CUShort(&H30)) : res.Write(CUShort(0)) : res.Write(0) : res.Write(0)
            res.Write(data.ToArray())
            res.Write(New Byte(2) {}, 0, CInt((4 - data.Length Mod 4) Mod 4))
        End Using
        Return 0
    End Function

End Module
