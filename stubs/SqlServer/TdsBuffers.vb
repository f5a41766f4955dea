' Part of the SQL Server stand-in: byte readers and writers for TDS messages (little-endian, UCS-2 text).
Imports System.IO
Imports System.Text

''' <summary>Reads the payload of one TDS message (all its packets joined).</summary>
Friend Class TdsReader
    Private ReadOnly data As Byte()
    Private pos As Integer

    Public Sub New(data As Byte(), Optional start As Integer = 0)
        Me.data = data
        Me.pos = start
    End Sub

    Public Property Position As Integer
        Get
            Return pos
        End Get
        Set(value As Integer)
            pos = value
        End Set
    End Property

    Public ReadOnly Property Length As Integer
        Get
            Return data.Length
        End Get
    End Property

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return pos >= data.Length
        End Get
    End Property

    Private Sub Need(count As Integer)
        If count < 0 OrElse pos + count > data.Length Then
            Throw New TdsProtocolException("The TDS message ends too early.")
        End If
    End Sub

    Public Function PeekByte() As Byte
        Need(1)
        Return data(pos)
    End Function

    Public Function ReadByte() As Byte
        Need(1)
        pos += 1
        Return data(pos - 1)
    End Function

    Public Function ReadBytes(count As Integer) As Byte()
        Need(count)
        Dim result(count - 1) As Byte
        Array.Copy(data, pos, result, 0, count)
        pos += count
        Return result
    End Function

    Public Sub Skip(count As Integer)
        Need(count)
        pos += count
    End Sub

    Public Function ReadUInt16() As UShort
        Need(2)
        Dim v = BitConverter.ToUInt16(data, pos)
        pos += 2
        Return v
    End Function

    Public Function ReadInt16() As Short
        Need(2)
        Dim v = BitConverter.ToInt16(data, pos)
        pos += 2
        Return v
    End Function

    Public Function ReadUInt16BE() As UShort
        Need(2)
        Dim v = CUShort((CInt(data(pos)) << 8) Or data(pos + 1))
        pos += 2
        Return v
    End Function

    Public Function ReadInt32() As Integer
        Need(4)
        Dim v = BitConverter.ToInt32(data, pos)
        pos += 4
        Return v
    End Function

    Public Function ReadUInt32() As UInteger
        Need(4)
        Dim v = BitConverter.ToUInt32(data, pos)
        pos += 4
        Return v
    End Function

    Public Function ReadInt64() As Long
        Need(8)
        Dim v = BitConverter.ToInt64(data, pos)
        pos += 8
        Return v
    End Function

    Public Function ReadUInt64() As ULong
        Need(8)
        Dim v = BitConverter.ToUInt64(data, pos)
        pos += 8
        Return v
    End Function

    Public Function ReadSingle() As Single
        Need(4)
        Dim v = BitConverter.ToSingle(data, pos)
        pos += 4
        Return v
    End Function

    Public Function ReadDouble() As Double
        Need(8)
        Dim v = BitConverter.ToDouble(data, pos)
        pos += 8
        Return v
    End Function

    ''' <summary>Reads count UCS-2 characters.</summary>
    Public Function ReadUnicode(chars As Integer) As String
        Need(chars * 2)
        Dim s = Encoding.Unicode.GetString(data, pos, chars * 2)
        pos += chars * 2
        Return s
    End Function

    ''' <summary>B_VARCHAR: a length byte (in characters), then UCS-2 text.</summary>
    Public Function ReadBVarChar() As String
        Return ReadUnicode(ReadByte())
    End Function

    ''' <summary>US_VARCHAR: a two-byte length (in characters), then UCS-2 text.</summary>
    Public Function ReadUsVarChar() As String
        Return ReadUnicode(ReadUInt16())
    End Function

    ''' <summary>The rest of the message as UCS-2 text.</summary>
    Public Function ReadRestAsUnicode() As String
        Dim chars = (data.Length - pos) \ 2
        Return ReadUnicode(chars)
    End Function

    ''' <summary>Skips ALL_HEADERS (TDS 7.2 and later) at the start of a SQL batch, RPC or
    ''' transaction manager request, and returns the transaction descriptor it carried (0 if none).</summary>
    Public Function SkipAllHeaders() As Long
        Dim start = pos
        If data.Length - pos < 4 Then Return 0
        Dim total = BitConverter.ToInt32(data, pos)
        ' A batch sent without ALL_HEADERS starts with text; a header length is small and at least 4.
        If total < 4 OrElse total > data.Length - pos Then Return 0
        Dim transactionId As Long = 0
        pos += 4
        Do While pos < start + total
            Dim headerLength = ReadInt32()
            Dim headerType = ReadUInt16()
            If headerType = 2 AndAlso headerLength >= 14 Then
                transactionId = BitConverter.ToInt64(data, pos)
            End If
            pos += headerLength - 6
        Loop
        pos = start + total
        Return transactionId
    End Function
End Class

''' <summary>Builds the payload of a TDS message.</summary>
Friend Class TdsWriter
    Private ReadOnly buffer As New MemoryStream()

    Public ReadOnly Property Length As Long
        Get
            Return buffer.Length
        End Get
    End Property

    Public Function ToArray() As Byte()
        Return buffer.ToArray()
    End Function

    Public Sub Clear()
        buffer.SetLength(0)
    End Sub

    ''' <summary>Drops what was written after the given length (a token that could not be finished).</summary>
    Public Sub Truncate(length As Long)
        buffer.SetLength(length)
        buffer.Position = length
    End Sub

    Public Sub WriteByte(v As Byte)
        buffer.WriteByte(v)
    End Sub

    Public Sub WriteBytes(v As Byte())
        buffer.Write(v, 0, v.Length)
    End Sub

    Public Sub WriteUInt16(v As UShort)
        WriteBytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub WriteInt16(v As Short)
        WriteBytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub WriteUInt16BE(v As UShort)
        buffer.WriteByte(CByte(v >> 8))
        buffer.WriteByte(CByte(v And &HFF))
    End Sub

    Public Sub WriteInt32(v As Integer)
        WriteBytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub WriteUInt32(v As UInteger)
        WriteBytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub WriteInt64(v As Long)
        WriteBytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub WriteUInt64(v As ULong)
        WriteBytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub WriteSingle(v As Single)
        WriteBytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub WriteDouble(v As Double)
        WriteBytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub WriteUnicode(s As String)
        WriteBytes(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>B_VARCHAR: a length byte (in characters, at most 255), then UCS-2 text.</summary>
    Public Sub WriteBVarChar(s As String)
        If s Is Nothing Then s = ""
        If s.Length > 255 Then s = s.Substring(0, 255)
        WriteByte(CByte(s.Length))
        WriteUnicode(s)
    End Sub

    ''' <summary>US_VARCHAR: a two-byte length (in characters), then UCS-2 text.</summary>
    Public Sub WriteUsVarChar(s As String)
        If s Is Nothing Then s = ""
        If s.Length > 65535 Then s = s.Substring(0, 65535)
        WriteUInt16(CUShort(s.Length))
        WriteUnicode(s)
    End Sub
End Class

''' <summary>The client broke the TDS protocol; the connection is closed.</summary>
Friend Class TdsProtocolException
    Inherits Exception
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class
