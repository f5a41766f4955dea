' Part of the SQL Server stand-in: SQL Server's data types and the conversions between stored SQLite values, T-SQL values and .NET values.
Option Strict Off
Option Explicit On
Option Infer On

Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.SqlServer.TransactSql.ScriptDom

''' <summary>A SQL Server data type. Values are stored in SQLite as: integers and bit as INTEGER, exact and
''' approximate numbers as REAL, date and time types as TEXT 'yyyy-MM-dd HH:mm:ss.fff', character types and
''' uniqueidentifier as TEXT, binary types as BLOB.</summary>
Friend Class TType
    Public Name As String
    ''' <summary>Declared length in characters (bytes for binary types); -1 for MAX; 0 when not given.</summary>
    Public Length As Integer
    Public Precision As Integer
    Public Scale As Integer

    Public Sub New(name As String, Optional length As Integer = 0, Optional precision As Integer = 0, Optional scale As Integer = 0)
        Me.Name = If(name, "").ToLowerInvariant()
        Me.Length = length
        Me.Precision = precision
        Me.Scale = scale
        If Me.Name = "sysname" Then Me.Name = "nvarchar" : Me.Length = 128
        If Me.Name = "rowversion" Then Me.Name = "timestamp"
        If (Me.Name = "decimal" OrElse Me.Name = "numeric") AndAlso Me.Precision = 0 Then Me.Precision = 18
        If Me.Name = "money" Then Me.Precision = 19 : Me.Scale = 4
        If Me.Name = "smallmoney" Then Me.Precision = 10 : Me.Scale = 4
    End Sub

    Public Shared ReadOnly Property Unknown As TType
        Get
            Return New TType("")
        End Get
    End Property
    Public Shared Function Int() As TType
        Return New TType("int")
    End Function
    Public Shared Function BigInt() As TType
        Return New TType("bigint")
    End Function
    Public Shared Function Bit() As TType
        Return New TType("bit")
    End Function
    Public Shared Function Float() As TType
        Return New TType("float")
    End Function
    Public Shared Function DateTimeT() As TType
        Return New TType("datetime")
    End Function
    Public Shared Function NVarChar(Optional length As Integer = 4000) As TType
        Return New TType("nvarchar", length)
    End Function
    Public Shared Function VarChar(Optional length As Integer = 8000) As TType
        Return New TType("varchar", length)
    End Function
    Public Shared Function Dec(precision As Integer, scale As Integer) As TType
        Return New TType("decimal", 0, precision, scale)
    End Function

    Public ReadOnly Property IsUnknown As Boolean
        Get
            Return Name = "" OrElse Name = "sql_variant"
        End Get
    End Property
    Public ReadOnly Property IsInteger As Boolean
        Get
            Return Name = "int" OrElse Name = "bigint" OrElse Name = "smallint" OrElse Name = "tinyint"
        End Get
    End Property
    Public ReadOnly Property IsBit As Boolean
        Get
            Return Name = "bit"
        End Get
    End Property
    Public ReadOnly Property IsExact As Boolean
        Get
            Return Name = "decimal" OrElse Name = "numeric" OrElse Name = "money" OrElse Name = "smallmoney"
        End Get
    End Property
    Public ReadOnly Property IsApprox As Boolean
        Get
            Return Name = "float" OrElse Name = "real"
        End Get
    End Property
    ''' <summary>Any number, bit included.</summary>
    Public ReadOnly Property IsNumeric As Boolean
        Get
            Return IsInteger OrElse IsBit OrElse IsExact OrElse IsApprox
        End Get
    End Property
    Public ReadOnly Property IsDateTime As Boolean
        Get
            Select Case Name
                Case "datetime", "datetime2", "smalldatetime", "date", "time", "datetimeoffset"
                    Return True
            End Select
            Return False
        End Get
    End Property
    Public ReadOnly Property IsString As Boolean
        Get
            Select Case Name
                Case "char", "varchar", "nchar", "nvarchar", "text", "ntext", "xml"
                    Return True
            End Select
            Return False
        End Get
    End Property
    Public ReadOnly Property IsUnicode As Boolean
        Get
            Return Name = "nchar" OrElse Name = "nvarchar" OrElse Name = "ntext" OrElse Name = "xml"
        End Get
    End Property
    Public ReadOnly Property IsBinary As Boolean
        Get
            Return Name = "binary" OrElse Name = "varbinary" OrElse Name = "image" OrElse Name = "timestamp"
        End Get
    End Property
    Public ReadOnly Property IsGuid As Boolean
        Get
            Return Name = "uniqueidentifier"
        End Get
    End Property
    ''' <summary>Types stored as SQLite TEXT and compared case-insensitively.</summary>
    Public ReadOnly Property IsText As Boolean
        Get
            Return IsString OrElse IsGuid
        End Get
    End Property

    ''' <summary>SQL Server's data type precedence: the higher wins an implicit conversion.</summary>
    Public ReadOnly Property Precedence As Integer
        Get
            Select Case Name
                Case "sql_variant" : Return 27
                Case "xml" : Return 26
                Case "datetimeoffset" : Return 25
                Case "datetime2" : Return 24
                Case "datetime" : Return 23
                Case "smalldatetime" : Return 22
                Case "date" : Return 21
                Case "time" : Return 20
                Case "float" : Return 19
                Case "real" : Return 18
                Case "decimal", "numeric" : Return 17
                Case "money" : Return 16
                Case "smallmoney" : Return 15
                Case "bigint" : Return 14
                Case "int" : Return 13
                Case "smallint" : Return 12
                Case "tinyint" : Return 11
                Case "bit" : Return 10
                Case "ntext" : Return 9
                Case "text" : Return 8
                Case "image" : Return 7
                Case "timestamp" : Return 6
                Case "uniqueidentifier" : Return 5
                Case "nvarchar" : Return 4
                Case "nchar" : Return 3
                Case "varchar" : Return 2
                Case "char" : Return 1
                Case "varbinary", "binary" : Return 0
            End Select
            Return -1
        End Get
    End Property

    ''' <summary>The type name that the listener knows (Contract.vb's SqlColumn.SqlType).</summary>
    Public Function ContractName() As String
        Select Case Name
            Case "int", "bigint", "smallint", "tinyint", "bit", "float", "real", "decimal", "money", "datetime", "date", "time", "uniqueidentifier"
                Return Name
            Case "numeric" : Return "decimal"
            Case "smallmoney" : Return "money"
            Case "datetime2", "smalldatetime", "datetimeoffset" : Return "datetime"
            Case "binary", "varbinary", "image", "timestamp" : Return "varbinary"
            Case Else : Return "nvarchar"
        End Select
    End Function

    ''' <summary>The column type that a SQLite table declares (its affinity and collation).</summary>
    Public Function SqliteDecl() As String
        If IsInteger OrElse IsBit Then Return "INT"
        If IsExact OrElse IsApprox Then Return "REAL"
        If IsDateTime Then Return "TEXT"
        If IsText Then Return "TEXT COLLATE CI"
        If IsBinary Then Return "BLOB"
        Return ""
    End Function

    ''' <summary>The type as T-SQL writes it, e.g. nvarchar(255), decimal(10,2).</summary>
    Public Function ToSql() As String
        Select Case Name
            Case "char", "varchar", "nchar", "nvarchar", "binary", "varbinary"
                If Length = -1 Then Return Name & "(max)"
                If Length > 0 Then Return Name & "(" & Length & ")"
                Return Name
            Case "decimal", "numeric"
                Return Name & "(" & Precision & "," & Scale & ")"
            Case ""
                Return "sql_variant"
        End Select
        Return Name
    End Function

    ''' <summary>sys.types' system_type_id.</summary>
    Public Function SystemTypeId() As Integer
        Select Case Name
            Case "image" : Return 34
            Case "text" : Return 35
            Case "uniqueidentifier" : Return 36
            Case "date" : Return 40
            Case "time" : Return 41
            Case "datetime2" : Return 42
            Case "datetimeoffset" : Return 43
            Case "tinyint" : Return 48
            Case "smallint" : Return 52
            Case "int" : Return 56
            Case "smalldatetime" : Return 58
            Case "real" : Return 59
            Case "money" : Return 60
            Case "datetime" : Return 61
            Case "float" : Return 62
            Case "sql_variant" : Return 98
            Case "ntext" : Return 99
            Case "bit" : Return 104
            Case "decimal" : Return 106
            Case "numeric" : Return 108
            Case "smallmoney" : Return 122
            Case "bigint" : Return 127
            Case "varbinary" : Return 165
            Case "varchar" : Return 167
            Case "binary" : Return 173
            Case "char" : Return 175
            Case "timestamp" : Return 189
            Case "nvarchar" : Return 231
            Case "nchar" : Return 239
            Case "xml" : Return 241
        End Select
        Return 0
    End Function

    ''' <summary>sys.columns' max_length in bytes.</summary>
    Public Function MaxLengthBytes() As Integer
        Select Case Name
            Case "nchar", "nvarchar"
                If Length = -1 Then Return -1
                Return If(Length > 0, Length, 1) * 2
            Case "char", "varchar", "binary", "varbinary"
                If Length = -1 Then Return -1
                Return If(Length > 0, Length, 1)
            ' xml reports 16 here. SQL Server's sys.columns gives max_length -1 for xml, as it
            ' does for the max types.
            Case "text", "ntext", "image", "xml" : Return 16
            Case "tinyint" : Return 1
            Case "smallint" : Return 2
            Case "int", "real", "smallmoney", "smalldatetime" : Return 4
            ' datetime2 reports 8 bytes here, and time (below) 5, whatever the scale. In SQL
            ' Server their max_length shrinks with the scale; datetime2(0), for example, is 6
            ' bytes.
            Case "bigint", "float", "money", "datetime", "timestamp", "datetime2" : Return 8
            Case "bit" : Return 1
            Case "decimal", "numeric" : Return If(Precision <= 9, 5, If(Precision <= 19, 9, If(Precision <= 28, 13, 17)))
            Case "date" : Return 3
            Case "time" : Return 5
            Case "datetimeoffset" : Return 10
            Case "uniqueidentifier" : Return 16
        End Select
        Return 0
    End Function

    Public Function Clone() As TType
        Return New TType(Name, Length, Precision, Scale)
    End Function

    Public Overrides Function ToString() As String
        Return ToSql()
    End Function

    ''' <summary>Parses a type as T-SQL writes it: "nvarchar(255)", "decimal(10, 2)", "int".</summary>
    Public Shared Function Parse(text As String) As TType
        If String.IsNullOrWhiteSpace(text) Then Return Unknown
        Dim m = Regex.Match(text.Trim(), "^\[?([A-Za-z_0-9 ]+?)\]?\s*(\(\s*(max|-?\d+)\s*(,\s*(\d+)\s*)?\))?$", RegexOptions.IgnoreCase)
        If Not m.Success Then Return Unknown
        Dim name = m.Groups(1).Value.Trim().ToLowerInvariant()
        Select Case name
            Case "national character varying", "national char varying" : name = "nvarchar"
            Case "character varying", "char varying" : name = "varchar"
            Case "integer" : name = "int"
            Case "double precision" : name = "float"
            Case "dec" : name = "decimal"
        End Select
        Dim t As New TType(name)
        If m.Groups(2).Success Then
            Dim a = m.Groups(3).Value
            Dim first = If(a.Equals("max", StringComparison.OrdinalIgnoreCase), -1, CInt(a))
            If t.Name = "decimal" OrElse t.Name = "numeric" Then
                t.Precision = first
                t.Scale = If(m.Groups(5).Success, CInt(m.Groups(5).Value), 0)
            ElseIf t.Name = "float" Then
                If first > 0 AndAlso first <= 24 Then t.Name = "real"
            ElseIf t.Name = "datetime2" OrElse t.Name = "time" OrElse t.Name = "datetimeoffset" Then
                t.Scale = first
            Else
                t.Length = first
            End If
        ElseIf t.Name = "char" OrElse t.Name = "nchar" OrElse t.Name = "binary" Then
            t.Length = 1
        End If
        Return t
    End Function

    ''' <summary>The type of a ScriptDom data type reference.</summary>
    Public Shared Function FromRef(dt As DataTypeReference) As TType
        If dt Is Nothing Then Return Unknown
        Dim name As String = dt.Name.BaseIdentifier.Value.ToLowerInvariant()
        Dim t As New TType(name)
        Dim sq = TryCast(dt, SqlDataTypeReference)
        If sq IsNot Nothing Then
            Select Case sq.SqlDataTypeOption
                Case SqlDataTypeOption.Int : t = New TType("int")
                Case SqlDataTypeOption.BigInt : t = New TType("bigint")
                Case SqlDataTypeOption.SmallInt : t = New TType("smallint")
                Case SqlDataTypeOption.TinyInt : t = New TType("tinyint")
                Case SqlDataTypeOption.Bit : t = New TType("bit")
                Case SqlDataTypeOption.Float : t = New TType("float")
                Case SqlDataTypeOption.Real : t = New TType("real")
                Case SqlDataTypeOption.Decimal : t = New TType("decimal")
                Case SqlDataTypeOption.Numeric : t = New TType("numeric")
                Case SqlDataTypeOption.Money : t = New TType("money")
                Case SqlDataTypeOption.SmallMoney : t = New TType("smallmoney")
                Case SqlDataTypeOption.DateTime : t = New TType("datetime")
                Case SqlDataTypeOption.DateTime2 : t = New TType("datetime2")
                Case SqlDataTypeOption.SmallDateTime : t = New TType("smalldatetime")
                Case SqlDataTypeOption.Date : t = New TType("date")
                Case SqlDataTypeOption.Time : t = New TType("time")
                Case SqlDataTypeOption.DateTimeOffset : t = New TType("datetimeoffset")
                Case SqlDataTypeOption.Char : t = New TType("char", 1)
                Case SqlDataTypeOption.VarChar : t = New TType("varchar", 1)
                Case SqlDataTypeOption.NChar : t = New TType("nchar", 1)
                Case SqlDataTypeOption.NVarChar : t = New TType("nvarchar", 1)
                Case SqlDataTypeOption.Text : t = New TType("text")
                Case SqlDataTypeOption.NText : t = New TType("ntext")
                Case SqlDataTypeOption.Binary : t = New TType("binary", 1)
                Case SqlDataTypeOption.VarBinary : t = New TType("varbinary", 1)
                Case SqlDataTypeOption.Image : t = New TType("image")
                Case SqlDataTypeOption.UniqueIdentifier : t = New TType("uniqueidentifier")
                Case SqlDataTypeOption.Sql_Variant : t = New TType("sql_variant")
                Case SqlDataTypeOption.Timestamp, SqlDataTypeOption.Rowversion : t = New TType("timestamp")
            End Select
            Dim ps = sq.Parameters
            If ps IsNot Nothing AndAlso ps.Count > 0 Then
                Dim first As Integer
                If TypeOf ps(0) Is MaxLiteral Then
                    first = -1
                Else
                    first = CInt(ps(0).Value)
                End If
                If t.Name = "decimal" OrElse t.Name = "numeric" Then
                    t.Precision = first
                    t.Scale = If(ps.Count > 1, CInt(ps(1).Value), 0)
                ElseIf t.Name = "float" Then
                    If first > 0 AndAlso first <= 24 Then t = New TType("real")
                ElseIf t.Name = "datetime2" OrElse t.Name = "time" OrElse t.Name = "datetimeoffset" Then
                    t.Scale = first
                Else
                    t.Length = first
                End If
            End If
            Return t
        End If
        If name = "sysname" Then Return New TType("nvarchar", 128)
        If TypeOf dt Is XmlDataTypeReference Then Return New TType("xml")
        Throw New SqlServerError(2715, "Column, parameter, or variable #1: Cannot find data type " & name & ".")
    End Function

    ''' <summary>The type of an expression that mixes two types, by precedence (first wins on a tie).</summary>
    Public Shared Function Higher(a As TType, b As TType) As TType
        If a Is Nothing OrElse a.IsUnknown Then Return If(b, Unknown)
        If b Is Nothing OrElse b.IsUnknown Then Return a
        If a.IsString AndAlso b.IsString Then
            Dim uni = a.IsUnicode OrElse b.IsUnicode
            Dim len = If(a.Length = -1 OrElse b.Length = -1, -1, Math.Max(a.Length, b.Length))
            Return New TType(If(uni, "nvarchar", "varchar"), len)
        End If
        If a.IsExact AndAlso b.IsExact Then
            Dim sc = Math.Max(a.Scale, b.Scale)
            Dim ip = Math.Max(a.Precision - a.Scale, b.Precision - b.Scale)
            Return New TType("decimal", 0, Math.Min(38, ip + sc), sc)
        End If
        If b.Precedence > a.Precedence Then Return b
        Return a
    End Function
End Class

''' <summary>Conversions between SQL Server values as SQLite stores them and .NET values, and T-SQL's CAST and CONVERT.</summary>
Friend Module TValues
    Friend ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    ''' <summary>
    ''' Stored date and time text keeps whole milliseconds in this stub. Unlike SQL Server,
    ''' datetime2, time and datetimeoffset lose the digits below a millisecond that SQL Server keeps
    ''' (up to seven). Plain datetime keeps every millisecond instead of rounding to SQL Server's
    ''' .000, .003 and .007 steps.
    ''' </summary>
    Friend Const CanonFormat As String = "yyyy-MM-dd HH:mm:ss.fff"
    Friend ReadOnly BaseDate As New DateTime(1900, 1, 1)

    ''' <summary>The language's month names (us_english).</summary>
    Friend ReadOnly MonthShort As String() = {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}
    Friend ReadOnly MonthLong As String() = {"January", "February", "March", "April", "May", "June", "July", "August", "September", "October", "November", "December"}

    Friend Function IsNull(v As Object) As Boolean
        Return v Is Nothing OrElse TypeOf v Is DBNull
    End Function

    Friend Function Canon(d As DateTime) As String
        Return d.ToString(CanonFormat, Inv)
    End Function

    ''' <summary>A stored date/time text back to a DateTime (any format this module reads).</summary>
    Friend Function ParseCanon(s As String) As DateTime
        Dim d As DateTime
        If s.Length >= 19 AndAlso DateTime.TryParseExact(s, {"yyyy-MM-dd HH:mm:ss.fff", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF"}, Inv, DateTimeStyles.None, d) Then Return d
        Dim r = ParseDateString(s, Nothing, "mdy")
        If r.HasValue Then Return r.Value
        Throw New SqlServerError(241, "Conversion failed when converting date and/or time from character string.")
    End Function

    ''' <summary>Reads a date/time string as SQL Server does (ISO, yyyy/MM/dd, yyyyMMdd, numeric dates in the
    ''' session's DATEFORMAT, month names, a time alone). Style: CONVERT's style, Nothing for none.</summary>
    Friend Function ParseDateString(s As String, style As Integer?, dateFormat As String) As DateTime?
        If s Is Nothing Then Return Nothing
        s = s.Trim()
        If s = "" Then Return BaseDate
        ' A datetimeoffset's offset (the stand-in keeps local times).
        Dim off = Regex.Match(s, "^(.*\d)\s*(Z|[+-]\d{2}:\d{2})$")
        If off.Success AndAlso off.Groups(1).Value.Contains(":") Then s = off.Groups(1).Value
        Dim timePart As String = Nothing
        Dim datePart As String = s
        Dim m As Match
        ' ISO 8601 with T.
        m = Regex.Match(s, "^(\d{4})-(\d{1,2})-(\d{1,2})T(\d{1,2}:\d{1,2}(:\d{1,2}(\.\d+)?)?)(Z|[+-]\d{2}:\d{2})?$")
        If m.Success Then
            Return Build(CInt(m.Groups(1).Value), CInt(m.Groups(2).Value), CInt(m.Groups(3).Value), m.Groups(4).Value)
        End If
        ' Split off a time part: the first token with a colon, or AM/PM.
        m = Regex.Match(s, "^(.*?)\s*(\d{1,2}:\d{1,2}(:\d{1,2}([.:]\d+)?)?\s*([AaPp][Mm])?|\d{1,2}\s*[AaPp][Mm])$")
        If m.Success Then
            datePart = m.Groups(1).Value.Trim()
            timePart = m.Groups(2).Value.Trim()
        End If
        Dim y, mo, d As Integer
        If datePart = "" Then
            If timePart Is Nothing Then Return Nothing
            Return Build(1900, 1, 1, timePart)
        End If
        m = Regex.Match(datePart, "^(\d{4})[-/.](\d{1,2})[-/.](\d{1,2})$")
        If m.Success Then
            y = CInt(m.Groups(1).Value) : mo = CInt(m.Groups(2).Value) : d = CInt(m.Groups(3).Value)
            ' yyyy-dd-MM when DATEFORMAT ydm.
            If dateFormat = "ydm" Then
                Dim t = mo
                mo = d
                d = t
            End If
            Return Build(y, mo, d, timePart)
        End If
        m = Regex.Match(datePart, "^(\d{4})(\d{2})(\d{2})$")
        If m.Success Then Return Build(CInt(m.Groups(1).Value), CInt(m.Groups(2).Value), CInt(m.Groups(3).Value), timePart)
        m = Regex.Match(datePart, "^(\d{2})(\d{2})(\d{2})$")
        If m.Success Then Return Build(TwoDigitYear(CInt(m.Groups(1).Value)), CInt(m.Groups(2).Value), CInt(m.Groups(3).Value), timePart)
        m = Regex.Match(datePart, "^(\d{1,2})[-/.](\d{1,2})[-/.](\d{2}|\d{4})$")
        If m.Success Then
            Dim a = CInt(m.Groups(1).Value), b = CInt(m.Groups(2).Value)
            y = CInt(m.Groups(3).Value)
            If m.Groups(3).Value.Length = 2 Then y = TwoDigitYear(y)
            Dim fmt = dateFormat
            If style.HasValue Then
                Select Case style.Value Mod 100
                    Case 3, 4, 5, 13 : fmt = "dmy"
                    Case 1, 10, 22 : fmt = "mdy"
                End Select
            End If
            If fmt = "dmy" OrElse fmt = "dym" Then
                Return Build(y, b, a, timePart)
            End If
            Return Build(y, a, b, timePart)
        End If
        ' yy/MM/dd (style 11) and yy.MM.dd (style 2).
        m = Regex.Match(datePart, "^(\d{2})[/.](\d{1,2})[/.](\d{1,2})$")
        If m.Success AndAlso style.HasValue AndAlso (style.Value = 11 OrElse style.Value = 2) Then
            Return Build(TwoDigitYear(CInt(m.Groups(1).Value)), CInt(m.Groups(2).Value), CInt(m.Groups(3).Value), timePart)
        End If
        ' Month names: "May 3 2024", "3 May 2024", "May 03, 2024".
        m = Regex.Match(datePart, "^([A-Za-z]+)\s+(\d{1,2}),?\s+(\d{2,4})$")
        If m.Success Then
            Dim mi = MonthIndex(m.Groups(1).Value)
            If mi > 0 Then Return Build(FullYear(m.Groups(3).Value), mi, CInt(m.Groups(2).Value), timePart)
        End If
        m = Regex.Match(datePart, "^(\d{1,2})\s+([A-Za-z]+),?\s+(\d{2,4})$")
        If m.Success Then
            Dim mi = MonthIndex(m.Groups(2).Value)
            If mi > 0 Then Return Build(FullYear(m.Groups(3).Value), mi, CInt(m.Groups(1).Value), timePart)
        End If
        Return Nothing
    End Function

    Private Function FullYear(s As String) As Integer
        Dim y = CInt(s)
        If s.Length <= 2 Then y = TwoDigitYear(y)
        Return y
    End Function

    Private Function TwoDigitYear(y As Integer) As Integer
        Return If(y < 50, 2000 + y, 1900 + y)
    End Function

    Private Function MonthIndex(name As String) As Integer
        For i = 0 To 11
            If MonthLong(i).StartsWith(name, StringComparison.OrdinalIgnoreCase) AndAlso name.Length >= 3 Then Return i + 1
        Next
        Return 0
    End Function

    Private Function Build(y As Integer, mo As Integer, d As Integer, timePart As String) As DateTime?
        If y < 1 OrElse y > 9999 OrElse mo < 1 OrElse mo > 12 OrElse d < 1 OrElse d > DateTime.DaysInMonth(y, mo) Then Return Nothing
        Dim dt As New DateTime(y, mo, d)
        If String.IsNullOrEmpty(timePart) Then Return dt
        Dim m = Regex.Match(timePart, "^(\d{1,2})(:(\d{1,2})(:(\d{1,2})([.:](\d+))?)?)?\s*([AaPp][Mm])?$")
        If Not m.Success Then Return Nothing
        Dim h = CInt(m.Groups(1).Value)
        Dim mi = If(m.Groups(3).Success, CInt(m.Groups(3).Value), 0)
        Dim se = If(m.Groups(5).Success, CInt(m.Groups(5).Value), 0)
        Dim frac As Double = 0
        If m.Groups(7).Success Then
            If m.Groups(6).Value = ":" Then
                frac = CInt(m.Groups(7).Value) / 1000.0
            Else
                frac = Double.Parse("0." & m.Groups(7).Value, Inv)
            End If
        End If
        If m.Groups(8).Success Then
            Dim pm = m.Groups(8).Value.ToUpperInvariant() = "PM"
            If h > 12 Then Return Nothing
            If pm AndAlso h < 12 Then h += 12
            If Not pm AndAlso h = 12 Then h = 0
        End If
        If h > 23 OrElse mi > 59 OrElse se > 59 Then Return Nothing
        Return dt.AddHours(h).AddMinutes(mi).AddSeconds(se).AddTicks(CLng(Math.Round(frac * 1000)) * TimeSpan.TicksPerMillisecond)
    End Function

    ''' <summary>T-SQL's CONVERT(varchar, date, style).</summary>
    Friend Function FormatDateStyle(d As DateTime, style As Integer, typeName As String) As String
        Dim hh12 = d.ToString("%h", Inv)
        Dim ampm = If(d.Hour < 12, "AM", "PM")
        Dim mon = MonthShort(d.Month - 1)
        Select Case style
            Case 0, 100
                Select Case typeName
                    Case "date" : Return d.ToString("yyyy-MM-dd", Inv)
                    Case "time" : Return d.ToString("HH:mm:ss.fffffff", Inv)
                    Case "datetime2" : Return d.ToString("yyyy-MM-dd HH:mm:ss.fffffff", Inv)
                    ' The offset is always written as +00:00 in this stub. SQL Server writes the
                    ' value's own offset.
                    Case "datetimeoffset" : Return d.ToString("yyyy-MM-dd HH:mm:ss.fffffff", Inv) & " +00:00"
                End Select
                Return mon & " " & d.Day.ToString(Inv).PadLeft(2) & " " & d.ToString("yyyy", Inv) & " " & hh12.PadLeft(2) & ":" & d.ToString("mm", Inv) & ampm
            Case 1 : Return d.ToString("MM/dd/yy", Inv)
            Case 101 : Return d.ToString("MM/dd/yyyy", Inv)
            Case 2 : Return d.ToString("yy.MM.dd", Inv)
            Case 102 : Return d.ToString("yyyy.MM.dd", Inv)
            Case 3 : Return d.ToString("dd/MM/yy", Inv)
            Case 103 : Return d.ToString("dd/MM/yyyy", Inv)
            Case 4 : Return d.ToString("dd.MM.yy", Inv)
            Case 104 : Return d.ToString("dd.MM.yyyy", Inv)
            Case 5 : Return d.ToString("dd-MM-yy", Inv)
            Case 105 : Return d.ToString("dd-MM-yyyy", Inv)
            Case 6 : Return d.ToString("dd ", Inv) & mon & d.ToString(" yy", Inv)
            Case 106 : Return d.ToString("dd ", Inv) & mon & d.ToString(" yyyy", Inv)
            Case 7 : Return mon & d.ToString(" dd, yy", Inv)
            Case 107 : Return mon & d.ToString(" dd, yyyy", Inv)
            Case 8, 108, 24 : Return d.ToString("HH:mm:ss", Inv)
            Case 9, 109 : Return mon & " " & d.Day.ToString(Inv).PadLeft(2) & " " & d.ToString("yyyy", Inv) & " " & hh12.PadLeft(2) & d.ToString(":mm:ss:fff", Inv) & ampm
            Case 10 : Return d.ToString("MM-dd-yy", Inv)
            Case 110 : Return d.ToString("MM-dd-yyyy", Inv)
            Case 11 : Return d.ToString("yy/MM/dd", Inv)
            Case 111 : Return d.ToString("yyyy/MM/dd", Inv)
            Case 12 : Return d.ToString("yyMMdd", Inv)
            Case 112 : Return d.ToString("yyyyMMdd", Inv)
            Case 13, 113 : Return d.ToString("dd ", Inv) & mon & d.ToString(" yyyy HH:mm:ss:fff", Inv)
            Case 14, 114 : Return d.ToString("HH:mm:ss:fff", Inv)
            Case 20, 120 : Return d.ToString("yyyy-MM-dd HH:mm:ss", Inv)
            Case 21, 25, 121 : Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
            Case 22 : Return d.ToString("MM/dd/yy ", Inv) & hh12.PadLeft(2) & d.ToString(":mm:ss ", Inv) & ampm
            Case 23 : Return d.ToString("yyyy-MM-dd", Inv)
            Case 126, 127
                If d.Millisecond = 0 Then Return d.ToString("yyyy-MM-ddTHH:mm:ss", Inv)
                Return d.ToString("yyyy-MM-ddTHH:mm:ss.fff", Inv)
        End Select
        Throw New SqlServerError(281, style & " is not a valid style number when converting from datetime to a character string.")
    End Function

    ''' <summary>A stored value read back as the .NET value of its SQL Server type.</summary>
    Friend Function ToClr(v As Object, t As TType) As Object
        If IsNull(v) Then Return DBNull.Value
        If t Is Nothing OrElse t.IsUnknown Then
            If TypeOf v Is Long Then
                Dim l = CLng(v)
                If l >= Integer.MinValue AndAlso l <= Integer.MaxValue Then Return CInt(l)
                Return l
            End If
            Return v
        End If
        Select Case t.Name
            Case "int" : Return CInt(ToLong(v, t))
            Case "bigint" : Return ToLong(v, t)
            Case "smallint" : Return CShort(ToLong(v, t))
            Case "tinyint" : Return CByte(ToLong(v, t))
            Case "bit" : Return If(TypeOf v Is Long, CLng(v), CLng(ConvertValue(v, TType.Unknown, t, Nothing, "mdy"))) <> 0
            Case "float" : Return ToDouble(v, t)
            Case "real" : Return CSng(ToDouble(v, t))
            Case "decimal", "numeric", "money", "smallmoney"
                ' Exact numbers arrive here as a Double, so digits beyond about 15 significant
                ' ones are already gone. SQL Server's decimal keeps up to 38 digits exactly.
                Dim dd = ToDouble(v, t)
                Dim dec As Decimal
                Try
                    dec = CDec(dd)
                Catch ex As OverflowException
                    Throw New SqlServerError(8115, "Arithmetic overflow error converting expression to data type numeric.")
                End Try
                Return WithScale(dec, t.Scale)
            Case "datetime", "datetime2", "smalldatetime", "datetimeoffset"
                Return ToDate(v, t)
            Case "date" : Return ToDate(v, t).Date
            Case "time" : Return ToDate(v, t).TimeOfDay
            Case "uniqueidentifier"
                If TypeOf v Is Byte() Then Return New Guid(CType(v, Byte()))
                Return Guid.Parse(CStr(v))
            Case "binary", "varbinary", "image", "timestamp"
                If TypeOf v Is Byte() Then Return v
                If TypeOf v Is String Then Return Encoding.Unicode.GetBytes(CStr(v))
                If TypeOf v Is Long Then
                    Dim b = BitConverter.GetBytes(CLng(v))
                    Array.Reverse(b)
                    Return b
                End If
                Return v
            Case Else
                Return ToText(v, TType.Unknown, 0)
        End Select
    End Function

    ''' <summary>A decimal rounded to the scale and written with exactly that many decimals.</summary>
    Friend Function WithScale(d As Decimal, scale As Integer) As Decimal
        If scale < 0 OrElse scale > 28 Then Return d
        d = Math.Round(d, scale, MidpointRounding.AwayFromZero)
        Return d + New Decimal(0, 0, 0, False, CByte(scale))
    End Function

    Private Function ToLong(v As Object, t As TType) As Long
        If TypeOf v Is Long Then Return CLng(v)
        Dim r = ConvertValue(v, TType.Unknown, New TType("bigint"), Nothing, "mdy")
        Return CLng(r)
    End Function

    Private Function ToDouble(v As Object, t As TType) As Double
        If TypeOf v Is Double Then Return CDbl(v)
        If TypeOf v Is Long Then Return CDbl(CLng(v))
        Dim r = ConvertValue(v, TType.Unknown, New TType("float"), Nothing, "mdy")
        Return CDbl(r)
    End Function

    Private Function ToDate(v As Object, t As TType) As DateTime
        If TypeOf v Is String Then Return ParseCanon(CStr(v))
        Dim r = ConvertValue(v, TType.Unknown, New TType("datetime"), Nothing, "mdy")
        Return ParseCanon(CStr(r))
    End Function

    ''' <summary>A .NET value (a parameter of an RPC call, a value the engine made) in the form SQLite stores.</summary>
    Friend Function ToStorage(v As Object) As Object
        If IsNull(v) Then Return DBNull.Value
        Select Case True
            Case TypeOf v Is DateTime : Return Canon(CDate(v))
            Case TypeOf v Is DateTimeOffset : Return Canon(CType(v, DateTimeOffset).DateTime)
            Case TypeOf v Is TimeSpan : Return Canon(BaseDate.Add(CType(v, TimeSpan)))
            Case TypeOf v Is Boolean : Return If(CBool(v), 1L, 0L)
            ' A Decimal is stored as a Double, so a value with more than about 15 significant
            ' digits loses the rest. SQL Server's decimal would hold them.
            Case TypeOf v Is Decimal : Return CDbl(CDec(v))
            Case TypeOf v Is Single : Return CDbl(CSng(v))
            Case TypeOf v Is Double : Return v
            Case TypeOf v Is Integer, TypeOf v Is Short, TypeOf v Is Byte, TypeOf v Is SByte, TypeOf v Is UShort, TypeOf v Is UInteger
                Return CLng(v)
            Case TypeOf v Is Long : Return v
            Case TypeOf v Is ULong : Return CLng(CULng(v))
            Case TypeOf v Is Guid : Return CType(v, Guid).ToString().ToUpperInvariant()
            Case TypeOf v Is Char : Return CStr(v)
            Case TypeOf v Is String, TypeOf v Is Byte() : Return v
        End Select
        Return v.ToString()
    End Function

    ''' <summary>The SQL Server type of a .NET value (for values that come with no declared type).</summary>
    Friend Function TypeOfClr(v As Object) As TType
        Select Case True
            Case IsNull(v) : Return TType.Unknown
            Case TypeOf v Is DateTime : Return New TType("datetime")
            Case TypeOf v Is TimeSpan : Return New TType("time")
            Case TypeOf v Is Boolean : Return New TType("bit")
            Case TypeOf v Is Decimal : Return New TType("decimal", 0, 38, Math.Min(10, CInt((Decimal.GetBits(CDec(v))(3) >> 16) And &HFF)))
            Case TypeOf v Is Double : Return New TType("float")
            Case TypeOf v Is Single : Return New TType("real")
            Case TypeOf v Is Long : Return New TType("bigint")
            Case TypeOf v Is Integer : Return New TType("int")
            Case TypeOf v Is Short : Return New TType("smallint")
            Case TypeOf v Is Byte : Return New TType("tinyint")
            Case TypeOf v Is Guid : Return New TType("uniqueidentifier")
            Case TypeOf v Is Byte() : Return New TType("varbinary", -1)
        End Select
        Return New TType("nvarchar", -1)
    End Function

    ''' <summary>The type of a value as SQLite returned it, when nothing better is known.</summary>
    Friend Function TypeOfStored(v As Object) As TType
        Select Case True
            Case IsNull(v) : Return TType.Unknown
            Case TypeOf v Is Long
                Dim l = CLng(v)
                Return If(l >= Integer.MinValue AndAlso l <= Integer.MaxValue, TType.Int(), TType.BigInt())
            Case TypeOf v Is Double : Return TType.Float()
            Case TypeOf v Is Byte() : Return New TType("varbinary", -1)
        End Select
        Return TType.NVarChar(-1)
    End Function

    ''' <summary>T-SQL's float to string (style 0: six significant digits, exponent as e+006).</summary>
    Friend Function FloatToString(d As Double, style As Integer) As String
        Dim digits = 6
        If style = 1 Then digits = 8
        If style = 2 Then digits = 16
        ' Style 3 gives .NET's shortest round-trip form here, which can have fewer digits. SQL
        ' Server's style 3 always writes 17 digits.
        If style = 3 Then Return d.ToString("R", Inv)
        If d = 0 Then Return "0"
        Dim s = d.ToString("G" & digits, Inv)
        If style <> 0 OrElse s.Contains("E") Then
            If Not s.Contains("E") Then s = d.ToString("0." & New String("0"c, digits - 1) & "E+000", Inv)
            Dim m = Regex.Match(s, "^(.*)E([+-])(\d+)$")
            If m.Success Then s = m.Groups(1).Value & "e" & m.Groups(2).Value & m.Groups(3).Value.PadLeft(3, "0"c)
        End If
        Return s
    End Function

    ''' <summary>A stored value as text, as T-SQL converts its type to varchar (style as CONVERT's).</summary>
    Friend Function ToText(v As Object, from As TType, style As Integer) As String
        If IsNull(v) Then Return Nothing
        If from Is Nothing Then from = TType.Unknown
        If from.IsDateTime Then
            Dim d = If(TypeOf v Is String, ParseCanon(CStr(v)), ParseCanon(CStr(ConvertValue(v, TType.Unknown, New TType("datetime"), Nothing, "mdy"))))
            If from.Name = "date" AndAlso (style = 0 OrElse style = 100) Then Return d.ToString("yyyy-MM-dd", Inv)
            If from.Name = "time" Then
                Select Case style
                    Case 0, 100 : Return d.ToString("HH:mm:ss.fffffff", Inv)
                End Select
            End If
            Return FormatDateStyle(d, style, from.Name)
        End If
        If TypeOf v Is Byte() Then
            Dim b = CType(v, Byte())
            If style = 1 Then Return "0x" & BitConverter.ToString(b).Replace("-", "")
            If style = 2 Then Return BitConverter.ToString(b).Replace("-", "")
            If from.Name = "uniqueidentifier" Then Return New Guid(b).ToString().ToUpperInvariant()
            Return Encoding.Unicode.GetString(b)
        End If
        If from.IsBit Then
            If TypeOf v Is String Then Return CStr(v)
            Return If(CDbl(v) <> 0, "1", "0")
        End If
        If TypeOf v Is Long Then Return CLng(v).ToString(Inv)
        If TypeOf v Is Double Then
            Dim d = CDbl(v)
            If from.IsExact Then
                Dim dec As Decimal = CDec(d)
                If from.Name = "money" OrElse from.Name = "smallmoney" Then
                    dec = Math.Round(dec, 2, MidpointRounding.AwayFromZero)
                    If style = 1 Then Return dec.ToString("#,0.00", Inv)
                    If style = 2 Then Return Math.Round(CDec(d), 4, MidpointRounding.AwayFromZero).ToString("0.0000", Inv)
                    Return dec.ToString("0.00", Inv)
                End If
                Return WithScale(dec, from.Scale).ToString(Inv)
            End If
            If from.IsInteger Then Return CLng(Math.Truncate(d)).ToString(Inv)
            If from.IsApprox Then Return FloatToString(d, style)
            ' Unknown: integral values print without decimals.
            If d = Math.Floor(d) AndAlso Math.Abs(d) < 1.0E+15 Then Return CLng(d).ToString(Inv)
            Return d.ToString("R", Inv)
        End If
        Return Convert.ToString(v, Inv)
    End Function

    ''' <summary>T-SQL's CAST/CONVERT on stored values. Returns the stored form of the result type. Throws SqlServerError
    ''' as SQL Server does when the value does not convert.</summary>
    Friend Function ConvertValue(v As Object, from As TType, target As TType, style As Integer?, dateFormat As String) As Object
        If IsNull(v) Then Return DBNull.Value
        If from Is Nothing Then from = TType.Unknown
        If target Is Nothing OrElse target.IsUnknown Then Return v
        Dim st = If(style, 0)
        If target.IsString Then
            Dim s = ToText(v, from, st)
            Dim max = target.Length
            If max = 0 Then max = 30
            If max > 0 AndAlso s.Length > max Then
                If from.IsNumeric AndAlso Not from.IsBit Then
                    If from.IsInteger OrElse (TypeOf v Is Long) Then
                        Return "*"
                    End If
                    Throw New SqlServerError(8115, "Arithmetic overflow error converting numeric to data type varchar.")
                End If
                s = s.Substring(0, max)
            End If
            ' A char or nchar target is not padded with spaces to its length here, and neither is
            ' a column in StoreValue. In SQL Server, CAST('ab' AS char(5)) gives 'ab' followed by
            ' three spaces.
            Return s
        End If
        If target.IsGuid Then
            If TypeOf v Is Byte() Then Return New Guid(CType(v, Byte())).ToString().ToUpperInvariant()
            Dim g As Guid
            If Guid.TryParse(CStr(ToText(v, from, 0)).Trim(), g) Then Return g.ToString().ToUpperInvariant()
            Throw New SqlServerError(8169, "Conversion failed when converting from a character string to uniqueidentifier.")
        End If
        If target.IsBinary Then
            ' The target length is not applied to binary results in this stub. SQL Server cuts a
            ' value to varbinary(n), and pads or cuts it to exactly n bytes for binary(n).
            If TypeOf v Is Byte() Then Return v
            If TypeOf v Is String Then
                Dim s = CStr(v)
                If st = 1 OrElse st = 2 Then
                    If s.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then s = s.Substring(2)
                    Return Convert.FromHexString(s)
                End If
                Return If(from.IsUnicode OrElse from.IsUnknown, Encoding.Unicode.GetBytes(s), Encoding.Latin1.GetBytes(s))
            End If
            If TypeOf v Is Long Then
                ' Every integer type except bigint gives 4 bytes here. In SQL Server, smallint
                ' converts to 2 bytes and tinyint to 1, so CAST(CAST(1 AS tinyint) AS varbinary)
                ' is 0x01.
                Dim b = BitConverter.GetBytes(CInt(CLng(v)))
                If from.Name = "bigint" Then b = BitConverter.GetBytes(CLng(v))
                Array.Reverse(b)
                Return b
            End If
            Return v
        End If
        If target.IsDateTime Then
            Dim d As DateTime
            If TypeOf v Is String Then
                If from.IsDateTime Then
                    d = ParseCanon(CStr(v))
                Else
                    Dim r = ParseDateString(CStr(v), style, dateFormat)
                    If Not r.HasValue Then Throw New SqlServerError(241, "Conversion failed when converting date and/or time from character string.")
                    d = r.Value
                End If
            ElseIf TypeOf v Is Long OrElse TypeOf v Is Double Then
                If target.Name <> "datetime" AndAlso target.Name <> "smalldatetime" Then
                    Throw New SqlServerError(529, "Explicit conversion from data type " & If(from.IsUnknown, "int", from.Name) & " to " & target.Name & " is not allowed.")
                End If
                d = BaseDate.AddDays(CDbl(v))
            Else
                Throw New SqlServerError(529, "Explicit conversion from data type varbinary to " & target.Name & " is not allowed.")
            End If
            Select Case target.Name
                Case "date" : d = d.Date
                Case "time" : d = BaseDate.Add(d.TimeOfDay)
                Case "smalldatetime" : d = New DateTime(d.Year, d.Month, d.Day, d.Hour, d.Minute, 0).AddMinutes(If(d.Second >= 30, 1, 0))
            End Select
            Return Canon(d)
        End If
        ' Numbers.
        Dim num As Double
        Dim isInt As Boolean = False
        Dim lng As Long
        If TypeOf v Is Long Then
            lng = CLng(v) : isInt = True : num = lng
        ElseIf TypeOf v Is Double Then
            num = CDbl(v)
        ElseIf TypeOf v Is String Then
            Dim s = CStr(v)
            If from.IsDateTime Then
                Dim d = ParseCanon(s)
                num = (d - BaseDate).TotalDays
                If target.IsInteger Then
                    ' datetime to int rounds to the nearest day.
                    lng = CLng(Math.Floor(num + 0.5)) : isInt = True : num = lng
                End If
            Else
                s = s.Trim()
                If target.IsBit Then
                    If s.Equals("true", StringComparison.OrdinalIgnoreCase) Then Return 1L
                    If s.Equals("false", StringComparison.OrdinalIgnoreCase) Then Return 0L
                End If
                If s = "" AndAlso (target.IsInteger OrElse target.IsBit OrElse target.IsApprox) Then
                    lng = 0 : isInt = True : num = 0
                ElseIf target.IsInteger OrElse target.IsBit Then
                    If Long.TryParse(s, NumberStyles.AllowLeadingSign Or NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite, Inv, lng) Then
                        isInt = True : num = lng
                    Else
                        Throw New SqlServerError(245, "Conversion failed when converting the " & If(from.IsUnicode, "nvarchar", "varchar") & " value '" & CStr(v) & "' to data type " & target.Name & ".")
                    End If
                Else
                    Dim s2 = s
                    If s2.StartsWith("$") Then s2 = s2.Substring(1)
                    If target.Name = "money" OrElse target.Name = "smallmoney" Then s2 = s2.Replace(",", "")
                    If Not Double.TryParse(s2, NumberStyles.Float, Inv, num) Then
                        Throw New SqlServerError(8114, "Error converting data type " & If(from.IsUnicode, "nvarchar", "varchar") & " to " & If(target.IsApprox, "float", "numeric") & ".")
                    End If
                End If
            End If
        ElseIf TypeOf v Is Byte() Then
            Dim b = CType(v, Byte())
            lng = 0
            For Each x In b
                lng = (lng << 8) Or x
            Next
            isInt = True : num = lng
        Else
            num = Convert.ToDouble(v, Inv)
        End If
        If target.IsBit Then Return If(num <> 0, 1L, 0L)
        If target.IsInteger Then
            Dim r As Long = If(isInt, lng, CLng(Math.Truncate(num)))
            If Not isInt AndAlso (num > Long.MaxValue OrElse num < Long.MinValue) Then Throw Overflow(target)
            Select Case target.Name
                Case "int" : If r > Integer.MaxValue OrElse r < Integer.MinValue Then Throw Overflow(target)
                Case "smallint" : If r > Short.MaxValue OrElse r < Short.MinValue Then Throw Overflow(target)
                Case "tinyint" : If r > 255 OrElse r < 0 Then Throw Overflow(target)
            End Select
            Return r
        End If
        If target.IsExact Then
            Dim sc = target.Scale
            Dim rounded = Math.Round(num, Math.Min(15, sc), MidpointRounding.AwayFromZero)
            ' The overflow check only runs when the type has fewer than 16 integer digits, and
            ' rounding stops at 15 decimals. So a decimal(38,0) or a scale above 15 never raises
            ' 8115 here. SQL Server raises it whenever the value exceeds the precision.
            If target.Precision > 0 AndAlso target.Precision - sc < 16 AndAlso Math.Abs(rounded) >= Math.Pow(10, target.Precision - sc) Then
                Throw New SqlServerError(8115, "Arithmetic overflow error converting " & If(from.IsUnknown, "expression", from.Name) & " to data type numeric.")
            End If
            Return rounded
        End If
        Return num
    End Function

    Private Function Overflow(t As TType) As SqlServerError
        Return New SqlServerError(8115, "Arithmetic overflow error converting expression to data type " & t.Name & ".")
    End Function

    ''' <summary>Stores a value into a column of the given type: converts it and checks length as SQL Server does.</summary>
    Friend Function StoreValue(v As Object, from As TType, target As TType, dateFormat As String, tableName As String, columnName As String) As Object
        If IsNull(v) Then Return DBNull.Value
        If target.IsString Then
            Dim s As String
            If TypeOf v Is String AndAlso (from.IsText OrElse from.IsUnknown) Then
                s = CStr(v)
            Else
                s = ToText(v, from, 0)
            End If
            If target.Length > 0 AndAlso s.Length > target.Length Then
                If s.TrimEnd(" "c).Length <= target.Length Then
                    s = s.Substring(0, target.Length)
                Else
                    Throw New SqlServerError(2628, "String or binary data would be truncated in table '" & tableName & "', column '" & columnName & "'. Truncated value: '" & s.Substring(0, target.Length) & "'.")
                End If
            End If
            Return s
        End If
        If target.IsDateTime AndAlso TypeOf v Is String AndAlso from.IsDateTime Then
            Return ConvertValue(v, from, target, Nothing, dateFormat)
        End If
        If (target.IsBinary) AndAlso TypeOf v Is String AndAlso Not from.IsBinary Then
            Throw New SqlServerError(257, "Implicit conversion from data type " & If(from.IsUnknown, "varchar", from.Name) & " to " & target.Name & " is not allowed. Use the CONVERT function to run this query.")
        End If
        If target.IsBinary AndAlso TypeOf v Is Byte() Then
            Dim b = CType(v, Byte())
            If target.Length > 0 AndAlso b.Length > target.Length Then
                Throw New SqlServerError(2628, "String or binary data would be truncated in table '" & tableName & "', column '" & columnName & "'.")
            End If
            Return b
        End If
        Return ConvertValue(v, from, target, Nothing, dateFormat)
    End Function
End Module
