' Stand-in for Microsoft SQL Server: the TDS packets (MS-TDS, version 7.4 as Mono's SqlClient speaks
' it). TdsMessage is one request put together from its packets; TdsReply gathers the tokens of an
' answer and sends them in packets of at most 4096 bytes.
Imports System.Net.Sockets

Namespace MssqlServer

    Friend Class TdsMessage
        Public Type As Byte
        Public Status As Byte
        Public Data As Byte()

        ''' <summary>Reads one message (packets up to the one marked end of message); Nothing when the client has gone.</summary>
        Public Shared Function Read(stream As Stream) As TdsMessage
            Dim msg As New TdsMessage
            Dim body As New MemoryStream
            Dim header(7) As Byte
            Do
                If Not Fill(stream, header) Then Return Nothing
                msg.Type = header(0)
                msg.Status = msg.Status Or header(1)
                Dim part(header(2) * 256 + header(3) - 9) As Byte
                If Not Fill(stream, part) Then Return Nothing
                body.Write(part, 0, part.Length)
            Loop Until (header(1) And 1) <> 0
            msg.Data = body.ToArray()
            Return msg
        End Function

        Private Shared Function Fill(stream As Stream, buffer As Byte()) As Boolean
            Dim got As Integer = 0
            Do While got < buffer.Length
                Dim n As Integer = stream.Read(buffer, got, buffer.Length - got)
                If n = 0 Then Return False
                got += n
            Loop
            Return True
        End Function
    End Class

    ''' <summary>Reads the values of a request in TDS order (little-endian, UCS-2 text).</summary>
    Friend Class TdsReader
        Private ReadOnly data As Byte()
        Public Pos As Integer

        Public Sub New(data As Byte(), Optional pos As Integer = 0)
            Me.data = data
            Me.Pos = pos
        End Sub

        Public ReadOnly Property AtEnd As Boolean
            Get
                Return Pos >= data.Length
            End Get
        End Property

        Public Function [Byte]() As Byte
            Pos += 1
            Return data(Pos - 1)
        End Function

        Public Function Word() As Integer
            Pos += 2
            Return BitConverter.ToUInt16(data, Pos - 2)
        End Function

        Public Function UInt() As Long
            Pos += 4
            Return BitConverter.ToUInt32(data, Pos - 4)
        End Function

        Public Function Bytes(count As Integer) As Byte()
            Dim b(count - 1) As Byte
            Array.Copy(data, Pos, b, 0, count)
            Pos += count
            Return b
        End Function

        Public Function Text(chars As Integer) As String
            Pos += chars * 2
            Return Encoding.Unicode.GetString(data, Pos - chars * 2, chars * 2)
        End Function

        ''' <summary>A value in partly-length-prefixed chunks (the (max) types); Nothing for NULL.</summary>
        Public Function Plp() As Byte()
            Dim total As ULong = BitConverter.ToUInt64(data, Pos)
            Pos += 8
            If total = ULong.MaxValue Then Return Nothing
            Dim value As New MemoryStream
            Do
                Dim chunk As Integer = CInt(UInt())
                If chunk = 0 Then Exit Do
                value.Write(Bytes(chunk), 0, chunk)
            Loop
            Return value.ToArray()
        End Function

        ''' <summary>Skips ALL_HEADERS at the start of a batch or RPC request.</summary>
        Public Sub SkipHeaders()
            If data.Length >= 4 AndAlso BitConverter.ToUInt32(data, 0) <= data.Length AndAlso BitConverter.ToUInt32(data, 0) >= 4 Then Pos = CInt(BitConverter.ToUInt32(data, 0))
        End Sub
    End Class

    Friend Class TdsReply
        Private Const PacketSize As Integer = 4096
        Private ReadOnly stream As Stream
        Private ReadOnly spid As Integer
        Private ReadOnly buffer As New MemoryStream
        Private packetId As Byte = 1

        Public Sub New(stream As Stream, spid As Integer)
            Me.stream = stream
            Me.spid = spid
        End Sub

        Public Sub [Byte](value As Integer)
            buffer.WriteByte(CByte(value And &HFF))
        End Sub

        Public Sub Word(value As Integer)
            Bytes(BitConverter.GetBytes(CUShort(value And &HFFFF)))
        End Sub

        Public Sub Int(value As Integer)
            Bytes(BitConverter.GetBytes(value))
        End Sub

        Public Sub Int64(value As Long)
            Bytes(BitConverter.GetBytes(value))
        End Sub

        Public Sub Bytes(value As Byte())
            buffer.Write(value, 0, value.Length)
        End Sub

        ''' <summary>Text with a one-byte length in characters.</summary>
        Public Sub BVarChar(value As String)
            [Byte](value.Length)
            Bytes(Encoding.Unicode.GetBytes(value))
        End Sub

        ''' <summary>Text with a two-byte length in characters.</summary>
        Public Sub UsVarChar(value As String)
            Word(value.Length)
            Bytes(Encoding.Unicode.GetBytes(value))
        End Sub

        ''' <summary>A value of a (max) type: total length, one chunk, terminator; NULL when value is Nothing.</summary>
        Public Sub Plp(value As Byte())
            If value Is Nothing Then
                Int64(-1)
                Return
            End If
            Int64(value.Length)
            If value.Length > 0 Then
                Int(value.Length)
                Bytes(value)
            End If
            Int(0)
        End Sub

        ''' <summary>A token whose two-byte length comes before its body (ENVCHANGE, LOGINACK, ERROR, INFO).</summary>
        Public Sub Token(type As Integer, body As Action(Of TdsReply))
            Dim part As New TdsReply(Nothing, 0)
            body(part)
            [Byte](type)
            Word(CInt(part.buffer.Length))
            part.buffer.WriteTo(buffer)
        End Sub

        Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
            Token(&HE3, Sub(t)
                            t.Byte(type)
                            t.BVarChar(newValue)
                            t.BVarChar(oldValue)
                        End Sub)
        End Sub

        ''' <summary>An ERROR (class above 10) or INFO token.</summary>
        Public Sub Message(number As Integer, cls As Integer, text As String)
            Token(If(cls > 10, &HAA, &HAB), Sub(t)
                                                 t.Int(number)
                                                 t.Byte(1)
                                                 t.Byte(cls)
                                                 t.UsVarChar(text)
                                                 t.BVarChar("localhost")
                                                 t.BVarChar("")
                                                 t.Int(1)
                                             End Sub)
        End Sub

        ''' <summary>DONE (&amp;HFD), DONEPROC (&amp;HFE) or DONEINPROC (&amp;HFF): status 1 more, 2 error, &amp;H10 count, &amp;H20 attention.</summary>
        Public Sub Done(token As Integer, status As Integer, count As Long)
            [Byte](token)
            Word(status)
            Word(&HC1)
            Int64(count)
        End Sub

        ''' <summary>Sends full packets as they fill; with last, sends the rest marked end of message.</summary>
        Public Sub Send(last As Boolean)
            If Not last AndAlso buffer.Length < PacketSize Then Return
            Dim data As Byte() = buffer.ToArray()
            Dim at As Integer = 0
            Do While data.Length - at > PacketSize - 8 OrElse (last AndAlso at < data.Length) OrElse (last AndAlso data.Length = 0 AndAlso at = 0)
                Dim size As Integer = Math.Min(PacketSize - 8, data.Length - at)
                Dim eom As Boolean = last AndAlso at + size = data.Length
                Dim packet(size + 7) As Byte
                packet(0) = 4
                packet(1) = If(eom, CByte(1), CByte(0))
                packet(2) = CByte((size + 8) >> 8)
                packet(3) = CByte((size + 8) And &HFF)
                packet(4) = CByte(spid >> 8)
                packet(5) = CByte(spid And &HFF)
                packet(6) = packetId
                Array.Copy(data, at, packet, 8, size)
                stream.Write(packet, 0, packet.Length)
                packetId = CByte((packetId + 1) Mod 256)
                at += size
                If eom Then Exit Do
            Loop
            buffer.SetLength(0)
            buffer.Write(data, at, data.Length - at)
            If last Then
                stream.Flush()
                packetId = 1
            End If
        End Sub
    End Class

End Namespace
