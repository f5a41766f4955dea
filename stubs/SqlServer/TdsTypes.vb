' Part of the SQL Server stand-in: TDS TYPE_INFO and values, read from RPC parameters and bulk loads
' and written for result columns and output parameters.
Imports System.Globalization
Imports System.Numerics
Imports System.Text

''' <summary>
''' Decodes the client's type headers and values, and picks and writes the wire type and values of
''' outgoing columns. TdsTypeInfo.Read must run first, because SqlTypeName and ReadValue both work
''' from the fields it fills in. On the way out, TdsColumnFormat.Choose sees every value of a column
''' before WriteTypeInfo and WriteValue run. Those two then use the same Kind and Scale, and
''' TdsValues does the conversions for both directions.
''' </summary>
Friend NotInheritable Class TdsType
    ' Fixed-length types.
    Public Const NullType As Byte = &H1F
    Public Const Int1 As Byte = &H30
    Public Const Bit As Byte = &H32
    Public Const Int2 As Byte = &H34
    Public Const Int4 As Byte = &H38
    Public Const DateTim4 As Byte = &H3A
    Public Const Flt4 As Byte = &H3B
    Public Const Money As Byte = &H3C
    Public Const DateTime As Byte = &H3D
    Public Const Flt8 As Byte = &H3E
    Public Const Money4 As Byte = &H7A
    Public Const Int8 As Byte = &H7F
    ' Types with a one-byte length.
    Public Const Guid As Byte = &H24
    Public Const IntN As Byte = &H26
    Public Const BitN As Byte = &H68
    Public Const DecimalN As Byte = &H6A
    Public Const NumericN As Byte = &H6C
    Public Const FltN As Byte = &H6D
    Public Const MoneyN As Byte = &H6E
    Public Const DateTimeN As Byte = &H6F
    Public Const DateN As Byte = &H28
    Public Const TimeN As Byte = &H29
    Public Const DateTime2N As Byte = &H2A
    Public Const DateTimeOffsetN As Byte = &H2B
    Public Const OldDecimal As Byte = &H37
    Public Const OldNumeric As Byte = &H3F
    Public Const OldChar As Byte = &H2F
    Public Const OldVarChar As Byte = &H27
    Public Const OldBinary As Byte = &H2D
    Public Const OldVarBinary As Byte = &H25
    ' Types with a two-byte length (0xFFFF: PLP, the (max) types).
    Public Const BigVarBinary As Byte = &HA5
    Public Const BigVarChar As Byte = &HA7
    Public Const BigBinary As Byte = &HAD
    Public Const BigChar As Byte = &HAF
    Public Const NVarChar As Byte = &HE7
    Public Const NChar As Byte = &HEF
    ' Types with a four-byte length.
    Public Const Text As Byte = &H23
    Public Const Image As Byte = &H22
    Public Const NText As Byte = &H63
    Public Const SqlVariant As Byte = &H62
    Public Const Xml As Byte = &HF1
    Public Const Udt As Byte = &HF0
    Public Const Tvp As Byte = &HF3

    ''' <summary>The collation sent with every character column and in the login's ENVCHANGE:
    ''' Latin1_General_CI_AS (LCID 1033, case-, kana- and width-insensitive).</summary>
    Public Shared ReadOnly DefaultCollation As Byte() = {&H9, &H4, &HD0, &H0, &H0}
    Public Const DefaultCollationName As String = "Latin1_General_CI_AS"

    Public Shared ReadOnly SqlEpoch As New Date(1900, 1, 1)

    Shared Sub New()
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
    End Sub

    ''' <summary>The code page of a collation's LCID (for varchar/char/text values).</summary>
    Public Shared Function CollationEncoding(collation As Byte()) As Encoding
        Dim lcid = 1033
        If collation IsNot Nothing AndAlso collation.Length >= 4 Then
            lcid = collation(0) Or (CInt(collation(1)) << 8) Or ((CInt(collation(2)) And &HF) << 16)
        End If
        Try
            Dim codePage = CultureInfo.GetCultureInfo(lcid).TextInfo.ANSICodePage
            If codePage <= 0 Then codePage = If((lcid And &H3FF) = 8, 1253, 1252)
            Return Encoding.GetEncoding(codePage)
        Catch
            Return Encoding.GetEncoding(If((lcid And &H3FF) = 8, 1253, 1252))
        End Try
    End Function
End Class

''' <summary>A TYPE_INFO as read from the client (RPC parameter or bulk load column).</summary>
Friend Class TdsTypeInfo
    Public TypeCode As Byte
    Public MaxLength As Integer
    Public Precision As Byte
    Public Scale As Byte
    Public Collation As Byte()
    Public IsPlp As Boolean

    Public Shared Function Read(r As TdsReader) As TdsTypeInfo
        Dim t As New TdsTypeInfo With {.TypeCode = r.ReadByte()}
        Select Case t.TypeCode
            Case TdsType.NullType
                t.MaxLength = 0
            Case TdsType.Int1, TdsType.Bit
                t.MaxLength = 1
            Case TdsType.Int2
                t.MaxLength = 2
            Case TdsType.Int4, TdsType.DateTim4, TdsType.Flt4, TdsType.Money4
                t.MaxLength = 4
            Case TdsType.Money, TdsType.DateTime, TdsType.Flt8, TdsType.Int8
                t.MaxLength = 8
            Case TdsType.Guid, TdsType.IntN, TdsType.BitN, TdsType.FltN, TdsType.MoneyN, TdsType.DateTimeN,
                 TdsType.OldBinary, TdsType.OldVarBinary
                t.MaxLength = r.ReadByte()
            Case TdsType.OldChar, TdsType.OldVarChar
                t.MaxLength = r.ReadByte()
                t.Collation = TdsType.DefaultCollation
            Case TdsType.DecimalN, TdsType.NumericN, TdsType.OldDecimal, TdsType.OldNumeric
                t.MaxLength = r.ReadByte()
                t.Precision = r.ReadByte()
                t.Scale = r.ReadByte()
            Case TdsType.DateN
                t.MaxLength = 3
            Case TdsType.TimeN, TdsType.DateTime2N, TdsType.DateTimeOffsetN
                t.Scale = r.ReadByte()
            Case TdsType.BigVarBinary, TdsType.BigBinary
                t.MaxLength = r.ReadUInt16()
                t.IsPlp = (t.MaxLength = &HFFFF)
            Case TdsType.BigVarChar, TdsType.BigChar, TdsType.NVarChar, TdsType.NChar
                t.MaxLength = r.ReadUInt16()
                t.IsPlp = (t.MaxLength = &HFFFF)
                t.Collation = r.ReadBytes(5)
            Case TdsType.Text, TdsType.NText
                t.MaxLength = r.ReadInt32()
                t.Collation = r.ReadBytes(5)
            Case TdsType.Image
                t.MaxLength = r.ReadInt32()
            Case TdsType.Xml
                t.IsPlp = True
                Dim schemaPresent = r.ReadByte()
                If schemaPresent <> 0 Then
                    r.ReadBVarChar()
                    r.ReadBVarChar()
                    r.ReadUsVarChar()
                End If
            Case Else
                ' The SqlVariant, Udt and Tvp type codes are rejected here with error 8009 in this
                ' stub. SQL Server accepts sql_variant, user-defined type and table-valued
                ' parameters.
                Throw New SqlServerError(8009, String.Format(CultureInfo.InvariantCulture,
                    "The incoming tabular data stream (TDS) remote procedure call (RPC) protocol stream is incorrect. Data type 0x{0:X2} is unknown.", t.TypeCode))
        End Select
        Return t
    End Function

    ''' <summary>The SQL Server type this TYPE_INFO stands for, as T-SQL writes it (e.g. nvarchar(4000),
    ''' decimal(28,6)); the engine is given it when no declaration names the parameter's type.</summary>
    Public Function SqlTypeName() As String
        Dim inv = CultureInfo.InvariantCulture
        Select Case TypeCode
            Case TdsType.Int1 : Return "tinyint"
            Case TdsType.Int2 : Return "smallint"
            Case TdsType.Int4 : Return "int"
            Case TdsType.Int8 : Return "bigint"
            Case TdsType.IntN
                Select Case MaxLength
                    Case 1 : Return "tinyint"
                    Case 2 : Return "smallint"
                    Case 8 : Return "bigint"
                    Case Else : Return "int"
                End Select
            Case TdsType.Bit, TdsType.BitN : Return "bit"
            Case TdsType.Flt4 : Return "real"
            Case TdsType.Flt8 : Return "float"
            Case TdsType.FltN : Return If(MaxLength = 4, "real", "float")
            Case TdsType.Money : Return "money"
            Case TdsType.Money4 : Return "smallmoney"
            Case TdsType.MoneyN : Return If(MaxLength = 4, "smallmoney", "money")
            Case TdsType.DecimalN, TdsType.NumericN, TdsType.OldDecimal, TdsType.OldNumeric
                Return String.Format(inv, "decimal({0},{1})", Math.Max(CInt(Precision), 1), Scale)
            Case TdsType.DateTime : Return "datetime"
            Case TdsType.DateTim4 : Return "smalldatetime"
            Case TdsType.DateTimeN : Return If(MaxLength = 4, "smalldatetime", "datetime")
            Case TdsType.DateTime2N : Return String.Format(inv, "datetime2({0})", Scale)
            Case TdsType.DateTimeOffsetN : Return String.Format(inv, "datetimeoffset({0})", Scale)
            Case TdsType.DateN : Return "date"
            Case TdsType.TimeN : Return String.Format(inv, "time({0})", Scale)
            Case TdsType.Guid : Return "uniqueidentifier"
            Case TdsType.NVarChar : Return If(IsPlp, "nvarchar(max)", String.Format(inv, "nvarchar({0})", Math.Max(1, MaxLength \ 2)))
            Case TdsType.NChar : Return String.Format(inv, "nchar({0})", Math.Max(1, MaxLength \ 2))
            Case TdsType.BigVarChar, TdsType.OldVarChar : Return If(IsPlp, "varchar(max)", String.Format(inv, "varchar({0})", Math.Max(1, MaxLength)))
            Case TdsType.BigChar, TdsType.OldChar : Return String.Format(inv, "char({0})", Math.Max(1, MaxLength))
            Case TdsType.Text : Return "text"
            Case TdsType.NText : Return "ntext"
            Case TdsType.Xml : Return "xml"
            Case TdsType.BigVarBinary, TdsType.OldVarBinary : Return If(IsPlp, "varbinary(max)", String.Format(inv, "varbinary({0})", Math.Max(1, MaxLength)))
            Case TdsType.BigBinary, TdsType.OldBinary : Return String.Format(inv, "binary({0})", Math.Max(1, MaxLength))
            Case TdsType.Image : Return "image"
            Case Else : Return "nvarchar(max)"
        End Select
    End Function

    ''' <summary>Reads one value of this type: an RPC parameter's value or a bulk load row's column.
    ''' Returns DBNull.Value for NULL.</summary>
    Public Function ReadValue(r As TdsReader, inBulkRow As Boolean) As Object
        Select Case TypeCode
            Case TdsType.NullType : Return DBNull.Value
            Case TdsType.Int1 : Return r.ReadByte()
            Case TdsType.Bit : Return r.ReadByte() <> 0
            Case TdsType.Int2 : Return r.ReadInt16()
            Case TdsType.Int4 : Return r.ReadInt32()
            Case TdsType.Int8 : Return r.ReadInt64()
            Case TdsType.Flt4 : Return r.ReadSingle()
            Case TdsType.Flt8 : Return r.ReadDouble()
            Case TdsType.Money4 : Return CDec(r.ReadInt32()) / 10000D
            Case TdsType.Money : Return ReadMoney8(r)
            Case TdsType.DateTime : Return ReadDateTime8(r)
            Case TdsType.DateTim4 : Return ReadDateTime4(r)
        End Select

        Select Case TypeCode
            Case TdsType.Guid, TdsType.IntN, TdsType.BitN, TdsType.FltN, TdsType.MoneyN, TdsType.DateTimeN,
                 TdsType.DecimalN, TdsType.NumericN, TdsType.OldDecimal, TdsType.OldNumeric,
                 TdsType.DateN, TdsType.TimeN, TdsType.DateTime2N, TdsType.DateTimeOffsetN
                Dim len As Integer = r.ReadByte()
                If len = 0 Then Return DBNull.Value
                Select Case TypeCode
                    Case TdsType.Guid : Return New System.Guid(r.ReadBytes(16))
                    Case TdsType.IntN
                        Select Case len
                            Case 1 : Return r.ReadByte()
                            Case 2 : Return r.ReadInt16()
                            Case 4 : Return r.ReadInt32()
                            Case Else : Return r.ReadInt64()
                        End Select
                    Case TdsType.BitN : Return r.ReadByte() <> 0
                    Case TdsType.FltN : Return If(len = 4, CObj(r.ReadSingle()), CObj(r.ReadDouble()))
                    Case TdsType.MoneyN : Return If(len = 4, CDec(r.ReadInt32()) / 10000D, ReadMoney8(r))
                    Case TdsType.DateTimeN : Return If(len = 4, ReadDateTime4(r), ReadDateTime8(r))
                    Case TdsType.DateN : Return ReadDate3(r)
                    Case TdsType.TimeN : Return ReadTime(r, len)
                    Case TdsType.DateTime2N
                        Dim time = ReadTime(r, len - 3)
                        Return ReadDate3(r).Add(time)
                    Case TdsType.DateTimeOffsetN
                        Dim time = ReadTime(r, len - 5)
                        Dim utc = ReadDate3(r).Add(time)
                        Dim offsetMinutes = r.ReadInt16()
                        ' The offset is folded into a wall-clock Date and then dropped in this
                        ' stub. SQL Server keeps a datetimeoffset value together with its offset.
                        Return DateTime.SpecifyKind(utc.AddMinutes(offsetMinutes), DateTimeKind.Unspecified)
                    Case Else
                        Return ReadDecimal(r, len, Scale)
                End Select
            Case TdsType.OldChar, TdsType.OldVarChar
                Dim len As Integer = r.ReadByte()
                If len = 0 AndAlso Not inBulkRow Then Return DBNull.Value
                Return TdsType.CollationEncoding(Collation).GetString(r.ReadBytes(len))
            Case TdsType.OldBinary, TdsType.OldVarBinary
                Dim len As Integer = r.ReadByte()
                If len = 0 AndAlso Not inBulkRow Then Return DBNull.Value
                Return r.ReadBytes(len)
        End Select

        Dim bytes As Byte()
        If IsPlp Then
            bytes = ReadPlp(r)
        ElseIf TypeCode = TdsType.Text OrElse TypeCode = TdsType.NText OrElse TypeCode = TdsType.Image Then
            If inBulkRow Then
                ' In a bulk load row a text value is preceded by a text pointer (0 for NULL) and a timestamp.
                Dim ptrLen = r.ReadByte()
                If ptrLen = 0 Then Return DBNull.Value
                r.Skip(ptrLen + 8)
            End If
            Dim len = r.ReadInt32()
            If len = -1 Then Return DBNull.Value
            bytes = r.ReadBytes(len)
        Else
            Dim len As Integer = r.ReadUInt16()
            If len = &HFFFF Then Return DBNull.Value
            bytes = r.ReadBytes(len)
        End If
        If bytes Is Nothing Then Return DBNull.Value

        Select Case TypeCode
            Case TdsType.NChar
                ' char(n) and nchar(n) parameters are padded with spaces to their declared length.
                Dim s = Encoding.Unicode.GetString(bytes)
                Return If(IsPlp, s, s.PadRight(MaxLength \ 2))
            Case TdsType.BigChar
                Dim s = TdsType.CollationEncoding(Collation).GetString(bytes)
                Return If(IsPlp, s, s.PadRight(MaxLength))
            Case TdsType.NVarChar, TdsType.NText, TdsType.Xml
                Return Encoding.Unicode.GetString(bytes)
            Case TdsType.BigVarChar, TdsType.Text
                Return TdsType.CollationEncoding(Collation).GetString(bytes)
            Case Else
                Return bytes
        End Select
    End Function

    ''' <summary>Reads a PLP value (the (max) types): Nothing for NULL.</summary>
    Public Shared Function ReadPlp(r As TdsReader) As Byte()
        Dim total = r.ReadUInt64()
        If total = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim ms As New IO.MemoryStream()
        Do
            Dim chunk = r.ReadUInt32()
            If chunk = 0 Then Exit Do
            Dim part = r.ReadBytes(CInt(chunk))
            ms.Write(part, 0, part.Length)
        Loop
        Return ms.ToArray()
    End Function

    Private Shared Function ReadMoney8(r As TdsReader) As Decimal
        Dim hi As Long = r.ReadInt32()
        Dim lo As Long = r.ReadUInt32()
        Return CDec((hi << 32) Or lo) / 10000D
    End Function

    Private Shared Function ReadDateTime8(r As TdsReader) As Date
        Dim days = r.ReadInt32()
        Dim ticks300 = r.ReadUInt32()
        Return TdsType.SqlEpoch.AddDays(days).AddTicks(CLng(Math.Round(ticks300 * 10000000.0R / 300.0R)))
    End Function

    Private Shared Function ReadDateTime4(r As TdsReader) As Date
        Dim days = r.ReadUInt16()
        Dim minutes = r.ReadUInt16()
        Return TdsType.SqlEpoch.AddDays(days).AddMinutes(minutes)
    End Function

    Private Shared Function ReadDate3(r As TdsReader) As Date
        Dim b = r.ReadBytes(3)
        Dim days = b(0) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16)
        Return Date.MinValue.AddDays(days)
    End Function

    Private Function ReadTime(r As TdsReader, len As Integer) As TimeSpan
        Dim b = r.ReadBytes(len)
        Dim units As Long = 0
        For i = len - 1 To 0 Step -1
            units = (units << 8) Or b(i)
        Next
        For i = Scale To 6
            units *= 10
        Next
        Return TimeSpan.FromTicks(units)
    End Function

    Private Shared Function ReadDecimal(r As TdsReader, len As Integer, scale As Byte) As Decimal
        Dim sign = r.ReadByte()
        Dim magnitude = r.ReadBytes(len - 1)
        Dim unsigned(magnitude.Length) As Byte
        Array.Copy(magnitude, unsigned, magnitude.Length)
        Dim value As New BigInteger(unsigned)
        If sign = 0 Then value = -value
        Return TdsValues.BigToDecimal(value, scale)
    End Function
End Class

''' <summary>How one result column (or output parameter) travels: chosen from the engine's
''' SQL Server type name, checked against the values.</summary>
Friend Enum TdsKind
    Bit
    TinyInt
    SmallInt
    Int
    BigInt
    Real
    Float
    [Decimal]
    Money
    DateTime
    DateTime2
    [Date]
    Time
    NVarChar
    NVarCharMax
    VarBinary
    VarBinaryMax
    Guid
End Enum

Friend Class TdsColumnFormat
    Public Kind As TdsKind
    Public Scale As Byte

    ''' <summary>Chooses the wire type of a column from its declared type and its values; values
    ''' that do not fit the declared type make it travel as nvarchar.</summary>
    Public Shared Function Choose(sqlType As String, values As IEnumerable(Of Object), forceMax As Boolean) As TdsColumnFormat
        Dim f As New TdsColumnFormat()
        Dim declared = TdsColumnFormat.KindOfName(sqlType)
        If declared.HasValue Then
            f.Kind = declared.Value
        Else
            Dim sample = values.FirstOrDefault(Function(v) v IsNot Nothing AndAlso Not TypeOf v Is DBNull)
            f.Kind = If(sample Is Nothing, TdsKind.NVarChar, TdsColumnFormat.KindOfValue(sample))
        End If
        If f.Kind = TdsKind.VarBinaryMax Then f.Kind = TdsKind.VarBinary
        If f.Kind = TdsKind.NVarCharMax Then f.Kind = TdsKind.NVarChar

        ' Check every value against the declared type; widen where needed.
        Dim maxScale = 0
        Dim longest = 0
        Dim ok = True
        For Each v In values
            If v Is Nothing OrElse TypeOf v Is DBNull Then Continue For
            Dim c As Object
            Try
                c = TdsValues.Coerce(f.Kind, v)
            Catch
                ok = False
                Exit For
            End Try
            Select Case f.Kind
                Case TdsKind.Decimal
                    maxScale = Math.Max(maxScale, (Decimal.GetBits(CDec(c))(3) >> 16) And &HFF)
                Case TdsKind.DateTime
                    Dim d = CDate(c)
                    ' A column's wire type can change with its values here: a datetime before 1753
                    ' turns the column into datetime2. In SQL Server a result column's type is
                    ' fixed by the query, not by its rows.
                    If d < New Date(1753, 1, 1) Then f.Kind = TdsKind.DateTime2
                Case TdsKind.NVarChar
                    longest = Math.Max(longest, CStr(c).Length)
                Case TdsKind.VarBinary
                    longest = Math.Max(longest, CType(c, Byte()).Length)
            End Select
        Next
        ' A single value that fails coercion makes the whole column nvarchar in this stub. SQL
        ' Server would raise a conversion error instead of changing the column's type.
        If Not ok Then
            f.Kind = TdsKind.NVarChar
            longest = 0
            For Each v In values
                If v Is Nothing OrElse TypeOf v Is DBNull Then Continue For
                longest = Math.Max(longest, TdsValues.ToText(v).Length)
            Next
        End If
        If f.Kind = TdsKind.Decimal Then maxScale = Math.Max(maxScale, DeclaredScale(sqlType))
        f.Scale = CByte(Math.Min(maxScale, 28))
        If f.Kind = TdsKind.NVarChar AndAlso (forceMax OrElse longest > 4000) Then f.Kind = TdsKind.NVarCharMax
        If f.Kind = TdsKind.VarBinary AndAlso (forceMax OrElse longest > 8000) Then f.Kind = TdsKind.VarBinaryMax
        If f.Kind = TdsKind.Decimal AndAlso forceMax AndAlso (sqlType Is Nothing OrElse Not sqlType.Contains(",")) Then f.Scale = 10
        Return f
    End Function

    ''' <summary>The scale s of a declared "decimal(p,s)"; 0 when not given.</summary>
    Private Shared Function DeclaredScale(sqlType As String) As Integer
        If sqlType Is Nothing Then Return 0
        Dim m = System.Text.RegularExpressions.Regex.Match(sqlType, "\(\s*\d+\s*,\s*(\d+)\s*\)")
        If Not m.Success Then Return 0
        Return Math.Min(28, Integer.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture))
    End Function

    Public Shared Function KindOfName(sqlType As String) As TdsKind?
        If String.IsNullOrWhiteSpace(sqlType) Then Return Nothing
        Dim name = sqlType.Trim().ToLowerInvariant()
        Dim paren = name.IndexOf("("c)
        If paren >= 0 Then name = name.Substring(0, paren).Trim()
        Select Case name
            Case "bit" : Return TdsKind.Bit
            Case "tinyint" : Return TdsKind.TinyInt
            Case "smallint" : Return TdsKind.SmallInt
            Case "int", "integer" : Return TdsKind.Int
            Case "bigint" : Return TdsKind.BigInt
            Case "real" : Return TdsKind.Real
            Case "float", "double" : Return TdsKind.Float
            Case "decimal", "numeric" : Return TdsKind.Decimal
            ' smallmoney is sent as 8-byte money and smalldatetime as 8-byte datetime in this
            ' stub. SQL Server sends each as a 4-byte MONEYN or DATETIMEN.
            Case "money", "smallmoney" : Return TdsKind.Money
            Case "datetime", "smalldatetime" : Return TdsKind.DateTime
            ' A datetimeoffset column is sent as datetime2 in this stub, so its offset is lost.
            ' SQL Server sends such columns as DATETIMEOFFSETN.
            Case "datetime2", "datetimeoffset" : Return TdsKind.DateTime2
            Case "date" : Return TdsKind.Date
            Case "time" : Return TdsKind.Time
            ' Character types with a one-byte encoding (varchar, char, text) are sent as nvarchar
            ' in this stub, and so are xml and sql_variant. SQL Server sends each with its own
            ' type code, and the character types with their collation.
            Case "nvarchar", "varchar", "nchar", "char", "text", "ntext", "xml", "sysname", "sql_variant"
                Return TdsKind.NVarChar
            Case "varbinary", "binary", "image", "timestamp", "rowversion" : Return TdsKind.VarBinary
            Case "uniqueidentifier" : Return TdsKind.Guid
            Case Else : Return Nothing
        End Select
    End Function

    Public Shared Function KindOfValue(v As Object) As TdsKind
        Select Case True
            Case TypeOf v Is Boolean : Return TdsKind.Bit
            Case TypeOf v Is Byte : Return TdsKind.TinyInt
            Case TypeOf v Is Short, TypeOf v Is SByte : Return TdsKind.SmallInt
            Case TypeOf v Is Integer, TypeOf v Is UShort : Return TdsKind.Int
            Case TypeOf v Is Long, TypeOf v Is UInteger, TypeOf v Is ULong : Return TdsKind.BigInt
            Case TypeOf v Is Single : Return TdsKind.Real
            Case TypeOf v Is Double : Return TdsKind.Float
            Case TypeOf v Is Decimal : Return TdsKind.Decimal
            Case TypeOf v Is Date, TypeOf v Is DateTimeOffset : Return TdsKind.DateTime
            Case TypeOf v Is TimeSpan : Return TdsKind.Time
            Case TypeOf v Is Byte() : Return TdsKind.VarBinary
            Case TypeOf v Is System.Guid : Return TdsKind.Guid
            Case Else : Return TdsKind.NVarChar
        End Select
    End Function

    ''' <summary>Writes TYPE_INFO for this column.</summary>
    Public Sub WriteTypeInfo(w As TdsWriter)
        Select Case Kind
            Case TdsKind.Bit : w.WriteByte(TdsType.BitN) : w.WriteByte(1)
            Case TdsKind.TinyInt : w.WriteByte(TdsType.IntN) : w.WriteByte(1)
            Case TdsKind.SmallInt : w.WriteByte(TdsType.IntN) : w.WriteByte(2)
            Case TdsKind.Int : w.WriteByte(TdsType.IntN) : w.WriteByte(4)
            Case TdsKind.BigInt : w.WriteByte(TdsType.IntN) : w.WriteByte(8)
            Case TdsKind.Real : w.WriteByte(TdsType.FltN) : w.WriteByte(4)
            Case TdsKind.Float : w.WriteByte(TdsType.FltN) : w.WriteByte(8)
            Case TdsKind.Decimal
                ' Every decimal column is announced as precision 38 with length 17 in this stub,
                ' whatever its declared precision. SQL Server sends the column's declared
                ' precision and the length that goes with it.
                w.WriteByte(TdsType.DecimalN) : w.WriteByte(17) : w.WriteByte(38) : w.WriteByte(Scale)
            Case TdsKind.Money : w.WriteByte(TdsType.MoneyN) : w.WriteByte(8)
            Case TdsKind.DateTime : w.WriteByte(TdsType.DateTimeN) : w.WriteByte(8)
            ' datetime2 and time columns are always announced with scale 7 in this stub. SQL
            ' Server sends the column's declared fractional-second scale.
            Case TdsKind.DateTime2 : w.WriteByte(TdsType.DateTime2N) : w.WriteByte(7)
            Case TdsKind.Date : w.WriteByte(TdsType.DateN)
            Case TdsKind.Time : w.WriteByte(TdsType.TimeN) : w.WriteByte(7)
            Case TdsKind.NVarChar
                ' Every non-max nvarchar column is announced with an 8000-byte maximum in this
                ' stub, and varbinary does the same below. SQL Server sends the column's declared
                ' maximum length.
                w.WriteByte(TdsType.NVarChar) : w.WriteUInt16(8000) : w.WriteBytes(TdsType.DefaultCollation)
            Case TdsKind.NVarCharMax
                w.WriteByte(TdsType.NVarChar) : w.WriteUInt16(&HFFFF) : w.WriteBytes(TdsType.DefaultCollation)
            Case TdsKind.VarBinary : w.WriteByte(TdsType.BigVarBinary) : w.WriteUInt16(8000)
            Case TdsKind.VarBinaryMax : w.WriteByte(TdsType.BigVarBinary) : w.WriteUInt16(&HFFFF)
            Case TdsKind.Guid : w.WriteByte(TdsType.Guid) : w.WriteByte(16)
        End Select
    End Sub

    ''' <summary>Writes one value (with its length prefix) of this column; DBNull or Nothing as NULL.</summary>
    Public Sub WriteValue(w As TdsWriter, value As Object)
        Dim isNull = value Is Nothing OrElse TypeOf value Is DBNull
        Dim v As Object = Nothing
        If Not isNull Then
            Try
                v = TdsValues.Coerce(Kind, value)
            Catch
                ' For a non-text column, a value that cannot be coerced is sent as NULL in this
                ' stub. SQL Server would raise a conversion error rather than return the row.
                If Kind = TdsKind.NVarChar OrElse Kind = TdsKind.NVarCharMax Then v = TdsValues.ToText(value) Else isNull = True
            End Try
        End If
        Select Case Kind
            Case TdsKind.NVarChar
                If isNull Then
                    w.WriteUInt16(&HFFFF)
                Else
                    Dim s = CStr(v)
                    If s.Length > 4000 Then s = s.Substring(0, 4000)
                    w.WriteUInt16(CUShort(s.Length * 2))
                    w.WriteUnicode(s)
                End If
            Case TdsKind.NVarCharMax
                If isNull Then
                    w.WriteUInt64(&HFFFFFFFFFFFFFFFFUL)
                Else
                    TdsValues.WritePlp(w, Encoding.Unicode.GetBytes(CStr(v)))
                End If
            Case TdsKind.VarBinary
                If isNull Then
                    w.WriteUInt16(&HFFFF)
                Else
                    Dim b = CType(v, Byte())
                    If b.Length > 8000 Then ReDim Preserve b(7999)
                    w.WriteUInt16(CUShort(b.Length))
                    w.WriteBytes(b)
                End If
            Case TdsKind.VarBinaryMax
                If isNull Then
                    w.WriteUInt64(&HFFFFFFFFFFFFFFFFUL)
                Else
                    TdsValues.WritePlp(w, CType(v, Byte()))
                End If
            Case Else
                If isNull Then
                    w.WriteByte(0)
                    Return
                End If
                Select Case Kind
                    Case TdsKind.Bit : w.WriteByte(1) : w.WriteByte(If(CBool(v), CByte(1), CByte(0)))
                    Case TdsKind.TinyInt : w.WriteByte(1) : w.WriteByte(CByte(v))
                    Case TdsKind.SmallInt : w.WriteByte(2) : w.WriteInt16(CShort(v))
                    Case TdsKind.Int : w.WriteByte(4) : w.WriteInt32(CInt(v))
                    Case TdsKind.BigInt : w.WriteByte(8) : w.WriteInt64(CLng(v))
                    Case TdsKind.Real : w.WriteByte(4) : w.WriteSingle(CSng(v))
                    Case TdsKind.Float : w.WriteByte(8) : w.WriteDouble(CDbl(v))
                    Case TdsKind.Decimal : TdsValues.WriteDecimal(w, CDec(v), Scale)
                    Case TdsKind.Money
                        Dim units = CLng(Math.Round(CDec(v) * 10000D))
                        w.WriteByte(8)
                        w.WriteInt32(CInt(units >> 32))
                        w.WriteUInt32(CUInt(units And &HFFFFFFFFL))
                    Case TdsKind.DateTime
                        Dim d = CDate(v)
                        Dim days = CInt(Math.Floor((d.Date - TdsType.SqlEpoch).TotalDays))
                        Dim ticks300 = CLng(Math.Round(d.TimeOfDay.Ticks * 300.0R / TimeSpan.TicksPerSecond))
                        If ticks300 >= 300L * 86400L Then
                            days += 1
                            ticks300 = 0
                        End If
                        w.WriteByte(8)
                        w.WriteInt32(days)
                        w.WriteUInt32(CUInt(ticks300))
                    Case TdsKind.DateTime2
                        Dim d = CDate(v)
                        w.WriteByte(8)
                        TdsValues.WriteTime5(w, d.TimeOfDay)
                        TdsValues.WriteDate3(w, d)
                    Case TdsKind.Date
                        w.WriteByte(3)
                        TdsValues.WriteDate3(w, CDate(v))
                    Case TdsKind.Time
                        w.WriteByte(5)
                        TdsValues.WriteTime5(w, CType(v, TimeSpan))
                    Case TdsKind.Guid
                        w.WriteByte(16)
                        w.WriteBytes(CType(v, System.Guid).ToByteArray())
                End Select
        End Select
    End Sub
End Class

''' <summary>Conversions between the engine's values and the wire types.</summary>
Friend NotInheritable Class TdsValues
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>Converts a value to the .NET type that a column of this kind carries; throws if it does not fit.</summary>
    Public Shared Function Coerce(kind As TdsKind, v As Object) As Object
        Select Case kind
            Case TdsKind.Bit
                If TypeOf v Is String Then
                    Dim s = CStr(v).Trim()
                    If s.Equals("true", StringComparison.OrdinalIgnoreCase) Then Return True
                    If s.Equals("false", StringComparison.OrdinalIgnoreCase) Then Return False
                    Return Decimal.Parse(s, NumberStyles.Float, Inv) <> 0D
                End If
                Return Convert.ToDecimal(v, Inv) <> 0D
            Case TdsKind.TinyInt : Return Convert.ToByte(NumberOf(v), Inv)
            Case TdsKind.SmallInt : Return Convert.ToInt16(NumberOf(v), Inv)
            Case TdsKind.Int : Return Convert.ToInt32(NumberOf(v), Inv)
            Case TdsKind.BigInt : Return Convert.ToInt64(NumberOf(v), Inv)
            Case TdsKind.Real : Return Convert.ToSingle(NumberOf(v), Inv)
            Case TdsKind.Float : Return Convert.ToDouble(NumberOf(v), Inv)
            Case TdsKind.Decimal, TdsKind.Money
                If TypeOf v Is Double OrElse TypeOf v Is Single Then
                    Dim d = Convert.ToDouble(v, Inv)
                    If Double.IsNaN(d) OrElse Double.IsInfinity(d) Then Throw New InvalidCastException()
                    Return Decimal.Parse(d.ToString("R", Inv), NumberStyles.Float, Inv)
                End If
                Return Convert.ToDecimal(NumberOf(v), Inv)
            Case TdsKind.DateTime, TdsKind.DateTime2, TdsKind.Date
                Dim d As Date
                If TypeOf v Is Date Then
                    d = CDate(v)
                ElseIf TypeOf v Is DateTimeOffset Then
                    d = CType(v, DateTimeOffset).DateTime
                ElseIf TypeOf v Is String Then
                    d = ParseDate(CStr(v))
                Else
                    Throw New InvalidCastException()
                End If
                Return If(kind = TdsKind.Date, d.Date, d)
            Case TdsKind.Time
                If TypeOf v Is TimeSpan Then Return v
                If TypeOf v Is Date Then Return CDate(v).TimeOfDay
                If TypeOf v Is String Then
                    Dim t As TimeSpan
                    If TimeSpan.TryParse(CStr(v), Inv, t) Then Return t
                    Return ParseDate(CStr(v)).TimeOfDay
                End If
                Throw New InvalidCastException()
            Case TdsKind.NVarChar, TdsKind.NVarCharMax
                If TypeOf v Is Byte() Then Throw New InvalidCastException()
                Return ToText(v)
            Case TdsKind.VarBinary, TdsKind.VarBinaryMax
                If TypeOf v Is Byte() Then Return v
                Throw New InvalidCastException()
            Case TdsKind.Guid
                If TypeOf v Is Guid Then Return v
                If TypeOf v Is String Then Return Guid.Parse(CStr(v))
                If TypeOf v Is Byte() AndAlso CType(v, Byte()).Length = 16 Then Return New Guid(CType(v, Byte()))
                Throw New InvalidCastException()
        End Select
        Throw New InvalidCastException()
    End Function

    Private Shared Function NumberOf(v As Object) As Object
        If TypeOf v Is String Then
            Dim s = CStr(v).Trim()
            Dim l As Long
            If Long.TryParse(s, NumberStyles.Integer, Inv, l) Then Return l
            Return Decimal.Parse(s, NumberStyles.Float, Inv)
        End If
        If TypeOf v Is Date OrElse TypeOf v Is Byte() OrElse TypeOf v Is Guid OrElse TypeOf v Is TimeSpan Then
            Throw New InvalidCastException()
        End If
        Return v
    End Function

    Private Shared ReadOnly DateFormats As String() = {
        "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-dd", "yyyy/MM/dd HH:mm:ss.FFFFFFF",
        "yyyy/MM/dd", "yyyyMMdd", "yyyy-MM-dd HH:mm", "yyyy/MM/dd HH:mm"}

    Public Shared Function ParseDate(s As String) As Date
        Dim d As Date
        If Date.TryParseExact(s.Trim(), DateFormats, Inv, DateTimeStyles.AllowWhiteSpaces, d) Then Return d
        If Date.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, d) Then Return d
        Throw New InvalidCastException()
    End Function

    ''' <summary>A value as text, the way SQL Server would convert it to nvarchar.</summary>
    Public Shared Function ToText(v As Object) As String
        If TypeOf v Is String Then Return CStr(v)
        If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
        If TypeOf v Is Date Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
        If TypeOf v Is Byte() Then Return "0x" & Convert.ToHexString(CType(v, Byte()))
        If TypeOf v Is Double Then Return CDbl(v).ToString("R", Inv)
        Return Convert.ToString(v, Inv)
    End Function

    Public Shared Sub WritePlp(w As TdsWriter, bytes As Byte())
        w.WriteUInt64(CULng(bytes.Length))
        If bytes.Length > 0 Then
            w.WriteUInt32(CUInt(bytes.Length))
            w.WriteBytes(bytes)
        End If
        w.WriteUInt32(0)
    End Sub

    Public Shared Sub WriteDate3(w As TdsWriter, d As Date)
        Dim days = CInt((d.Date - Date.MinValue).TotalDays)
        w.WriteByte(CByte(days And &HFF))
        w.WriteByte(CByte((days >> 8) And &HFF))
        w.WriteByte(CByte((days >> 16) And &HFF))
    End Sub

    Public Shared Sub WriteTime5(w As TdsWriter, t As TimeSpan)
        Dim units = t.Ticks Mod TimeSpan.TicksPerDay
        If units < 0 Then units += TimeSpan.TicksPerDay
        For i = 0 To 4
            w.WriteByte(CByte(units And &HFF))
            units >>= 8
        Next
    End Sub

    ''' <summary>DECIMALN value of precision 38: length 17, sign, 16-byte magnitude scaled to the column's scale.</summary>
    Public Shared Sub WriteDecimal(w As TdsWriter, d As Decimal, scale As Byte)
        Dim bits = Decimal.GetBits(d)
        Dim valueScale = (bits(3) >> 16) And &HFF
        Dim negative = (bits(3) And &H80000000) <> 0
        Dim mag = New BigInteger(CLng(bits(2)) And &HFFFFFFFFL) << 64 Or New BigInteger(CLng(bits(1)) And &HFFFFFFFFL) << 32 Or New BigInteger(CLng(bits(0)) And &HFFFFFFFFL)
        If scale > valueScale Then
            mag *= BigInteger.Pow(10, scale - valueScale)
        ElseIf scale < valueScale Then
            Dim div = BigInteger.Pow(10, valueScale - scale)
            Dim remainder As BigInteger
            mag = BigInteger.DivRem(mag, div, remainder)
            If remainder * 2 >= div Then mag += 1
        End If
        w.WriteByte(17)
        w.WriteByte(If(negative AndAlso Not mag.IsZero, CByte(0), CByte(1)))
        Dim raw = mag.ToByteArray()
        Dim fixed(15) As Byte
        Array.Copy(raw, fixed, Math.Min(raw.Length, 16))
        w.WriteBytes(fixed)
    End Sub

    ''' <summary>A scaled integer as Decimal (value / 10^scale), reducing the scale if the integer is too big.</summary>
    Public Shared Function BigToDecimal(value As BigInteger, scale As Integer) As Decimal
        Dim negative = value.Sign < 0
        Dim mag = BigInteger.Abs(value)
        Dim limit = BigInteger.Pow(2, 96)
        ' Values wider than 96 bits lose scale digits here, and if they still do not fit they
        ' throw OverflowException. SQL Server's decimal holds up to 38 digits, so it takes such
        ' values without rounding.
        Do While (mag >= limit OrElse scale > 28) AndAlso scale > 0
            mag = BigInteger.Divide(mag + 5, 10)
            scale -= 1
        Loop
        If mag >= limit Then Throw New OverflowException()
        Dim bytes = mag.ToByteArray()
        Dim fixed(11) As Byte
        Array.Copy(bytes, fixed, Math.Min(bytes.Length, 12))
        Return New Decimal(BitConverter.ToInt32(fixed, 0), BitConverter.ToInt32(fixed, 4), BitConverter.ToInt32(fixed, 8), negative, CByte(scale))
    End Function
End Class
