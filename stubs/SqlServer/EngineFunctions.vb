' Part of the SQL Server stand-in: T-SQL's built-in functions, case-insensitive collation and LIKE, registered as SQLite functions.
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
Imports Microsoft.Data.Sqlite

''' <summary>The case-insensitive, accent-sensitive comparison of SQL Server's default collation (trailing spaces ignored).</summary>
Friend Module CiCollation
    Private ReadOnly Cmp As CompareInfo = GetCompare()

    Private Function GetCompare() As CompareInfo
        Try
            Return CultureInfo.GetCultureInfo("el-GR").CompareInfo
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function Compare(a As String, b As String) As Integer
        If a Is Nothing Then Return If(b Is Nothing, 0, -1)
        If b Is Nothing Then Return 1
        a = a.TrimEnd(" "c)
        b = b.TrimEnd(" "c)
        If String.Equals(a, b, StringComparison.OrdinalIgnoreCase) Then Return 0
        If Cmp IsNot Nothing Then
            Dim r = Cmp.Compare(a, b, CompareOptions.IgnoreCase Or CompareOptions.IgnoreKanaType Or CompareOptions.IgnoreWidth)
            If r <> 0 Then Return r
        End If
        Return String.Compare(a, b, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function EqualsCI(a As String, b As String) As Boolean
        Return Compare(a, b) = 0
    End Function
End Module

''' <summary>The SQLite functions that carry T-SQL's meaning. Each throws SqlServerError as SQL Server would; the
''' engine finds the error again after SQLite reports it (LastError).</summary>
Friend Module Udfs
    <ThreadStatic> Friend LastError As SqlServerError

    Private ReadOnly LikeCache As New Dictionary(Of String, Regex)
    Private ReadOnly Rnd As New Random()

    Private Function Fail(e As SqlServerError) As Exception
        LastError = e
        Return e
    End Function

    Friend Function DateFormat() As String
        Dim f = SqlEngine.CurrentFrame
        If f Is Nothing Then Return "mdy"
        Return f.State.DateFormat
    End Function

    ''' <summary>Runs a function body, keeping any SqlServerError for the engine.</summary>
    Private Function Guard(Of T)(f As Func(Of T)) As T
        Try
            Return f()
        Catch e As SqlServerError
            LastError = e
            Throw
        Catch e As OverflowException
            LastError = New SqlServerError(8115, "Arithmetic overflow error converting expression to data type int.")
            Throw LastError
        End Try
    End Function

    Private Function Nul(v As Object) As Boolean
        Return v Is Nothing OrElse TypeOf v Is DBNull
    End Function

    ''' <summary>A value as text for a string function (numbers as T-SQL prints them).</summary>
    Friend Function Txt(v As Object) As String
        If Nul(v) Then Return Nothing
        If TypeOf v Is String Then Return CStr(v)
        Return ToText(v, TType.Unknown, 0)
    End Function

    Private Function Lng(v As Object) As Long
        If TypeOf v Is Long Then Return CLng(v)
        If TypeOf v Is Double Then Return CLng(Math.Truncate(CDbl(v)))
        Return CLng(ConvertValue(v, TType.Unknown, TType.BigInt(), Nothing, "mdy"))
    End Function

    Private Function Dbl(v As Object) As Double
        If TypeOf v Is Double Then Return CDbl(v)
        If TypeOf v Is Long Then Return CDbl(CLng(v))
        Return CDbl(ConvertValue(v, TType.Unknown, TType.Float(), Nothing, "mdy"))
    End Function

    ''' <summary>A value as a date (stored text in any readable form, or a number of days since 1900-01-01).</summary>
    Friend Function Dt(v As Object) As DateTime
        If TypeOf v Is String Then
            Dim s = CStr(v)
            Dim d As DateTime
            If s.Length = 23 AndAlso DateTime.TryParseExact(s, CanonFormat, Inv, DateTimeStyles.None, d) Then Return d
            Dim r = ParseDateString(s, Nothing, DateFormat())
            If Not r.HasValue Then Throw New SqlServerError(241, "Conversion failed when converting date and/or time from character string.")
            Return r.Value
        End If
        If TypeOf v Is Long OrElse TypeOf v Is Double Then Return BaseDate.AddDays(Dbl(v))
        Throw New SqlServerError(206, "Operand type clash: varbinary is incompatible with datetime")
    End Function

    Friend Function LikeRegex(pattern As String, esc As String) As Regex
        Dim key = pattern & ChrW(0) & esc
        Dim rx As Regex = Nothing
        SyncLock LikeCache
            If LikeCache.TryGetValue(key, rx) Then Return rx
        End SyncLock
        Dim sb As New StringBuilder("^")
        Dim e As Char? = If(String.IsNullOrEmpty(esc), CType(Nothing, Char?), esc(0))
        Dim i = 0
        While i < pattern.Length
            Dim c = pattern(i)
            If e.HasValue AndAlso c = e.Value AndAlso i + 1 < pattern.Length Then
                sb.Append(Regex.Escape(pattern(i + 1).ToString()))
                i += 2
                Continue While
            End If
            Select Case c
                Case "%"c : sb.Append(".*")
                Case "_"c : sb.Append(".")
                Case "["c
                    Dim close = pattern.IndexOf("]"c, i + 1)
                    If close < 0 Then
                        sb.Append("\[")
                    Else
                        Dim inner = pattern.Substring(i + 1, close - i - 1)
                        Dim neg = inner.StartsWith("^")
                        If neg Then inner = inner.Substring(1)
                        Dim cls As New StringBuilder("[")
                        If neg Then cls.Append("^")
                        For Each ch In inner
                            If ch = "\"c OrElse ch = "["c OrElse ch = "]"c OrElse ch = "^"c Then cls.Append("\")
                            cls.Append(ch)
                        Next
                        cls.Append("]")
                        If inner = "" Then sb.Append("\[\]") Else sb.Append(cls.ToString())
                        i = close
                    End If
                Case Else
                    sb.Append(Regex.Escape(c.ToString()))
            End Select
            i += 1
        End While
        sb.Append("$")
        rx = New Regex(sb.ToString(), RegexOptions.IgnoreCase Or RegexOptions.Singleline Or RegexOptions.CultureInvariant)
        SyncLock LikeCache
            If LikeCache.Count > 5000 Then LikeCache.Clear()
            LikeCache(key) = rx
        End SyncLock
        Return rx
    End Function

    Friend Function LikeMatch(value As Object, pattern As Object, esc As Object) As Object
        If Nul(value) OrElse Nul(pattern) Then Return DBNull.Value
        Dim rx = LikeRegex(Txt(pattern), If(Nul(esc), Nothing, Txt(esc)))
        Return If(rx.IsMatch(Txt(value)), 1L, 0L)
    End Function

    Friend Function DatePartName(p As String) As String
        Select Case p.ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return "year"
            Case "quarter", "qq", "q" : Return "quarter"
            Case "month", "mm", "m" : Return "month"
            Case "dayofyear", "dy", "y" : Return "dayofyear"
            Case "day", "dd", "d" : Return "day"
            Case "week", "wk", "ww" : Return "week"
            Case "weekday", "dw", "w" : Return "weekday"
            Case "hour", "hh" : Return "hour"
            Case "minute", "mi", "n" : Return "minute"
            Case "second", "ss", "s" : Return "second"
            Case "millisecond", "ms" : Return "millisecond"
            Case "microsecond", "mcs" : Return "microsecond"
            Case "nanosecond", "ns" : Return "nanosecond"
            Case "iso_week", "isowk", "isoww" : Return "iso_week"
            Case "tzoffset", "tz" : Return "tzoffset"
        End Select
        Throw New SqlServerError(155, "'" & p & "' is not a recognized datepart option.")
    End Function

    ''' <summary>
    ''' Weeks always start on Sunday here, whatever the session's SET DATEFIRST. That matches SQL
    ''' Server for DATEDIFF week, which also ignores DATEFIRST, but not for DATEPART week, which
    ''' follows it there.
    ''' </summary>
    Private Function WeekStart(d As DateTime) As DateTime
        ' DATEFIRST 7: weeks start on Sunday.
        Return d.Date.AddDays(-CInt(d.DayOfWeek))
    End Function

    Friend Function DateDiff(part As String, a As DateTime, b As DateTime) As Long
        Select Case DatePartName(part)
            Case "year" : Return b.Year - a.Year
            Case "quarter" : Return (b.Year * 4 + (b.Month - 1) \ 3) - (a.Year * 4 + (a.Month - 1) \ 3)
            Case "month" : Return (b.Year * 12 + b.Month) - (a.Year * 12 + a.Month)
            Case "day", "dayofyear", "weekday" : Return CLng((b.Date - a.Date).TotalDays)
            Case "week" : Return CLng((WeekStart(b) - WeekStart(a)).TotalDays) \ 7
            Case "hour" : Return CLng(Math.Floor((b.Ticks \ TimeSpan.TicksPerHour) - (a.Ticks \ TimeSpan.TicksPerHour)))
            Case "minute" : Return (b.Ticks \ TimeSpan.TicksPerMinute) - (a.Ticks \ TimeSpan.TicksPerMinute)
            Case "second" : Return (b.Ticks \ TimeSpan.TicksPerSecond) - (a.Ticks \ TimeSpan.TicksPerSecond)
            Case "millisecond" : Return (b.Ticks \ TimeSpan.TicksPerMillisecond) - (a.Ticks \ TimeSpan.TicksPerMillisecond)
            Case "microsecond" : Return (b.Ticks \ 10) - (a.Ticks \ 10)
            Case "nanosecond" : Return (b.Ticks - a.Ticks) * 100
        End Select
        Throw New SqlServerError(9810, "The datepart " & part & " is not supported by date function datediff.")
    End Function

    Friend Function DateAdd(part As String, n As Long, d As DateTime) As DateTime
        Try
            Select Case DatePartName(part)
                Case "year" : Return d.AddYears(CInt(n))
                Case "quarter" : Return d.AddMonths(CInt(n * 3))
                Case "month" : Return d.AddMonths(CInt(n))
                Case "day", "dayofyear", "weekday" : Return d.AddDays(n)
                Case "week" : Return d.AddDays(n * 7)
                Case "hour" : Return d.AddHours(n)
                Case "minute" : Return d.AddMinutes(n)
                Case "second" : Return d.AddSeconds(n)
                Case "millisecond" : Return d.AddMilliseconds(n)
                Case "microsecond" : Return d.AddTicks(n * 10)
                Case "nanosecond" : Return d.AddTicks(n \ 100)
            End Select
        Catch ex As ArgumentOutOfRangeException
            Throw New SqlServerError(517, "Adding a value to a 'datetime' column caused an overflow.")
        End Try
        Throw New SqlServerError(9810, "The datepart " & part & " is not supported by date function dateadd.")
    End Function

    Friend Function DatePart(part As String, d As DateTime) As Long
        Select Case DatePartName(part)
            Case "year" : Return d.Year
            Case "quarter" : Return (d.Month - 1) \ 3 + 1
            Case "month" : Return d.Month
            Case "dayofyear" : Return d.DayOfYear
            Case "day" : Return d.Day
            ' Counts Sunday-started weeks from the week holding 1 January, so 1 January is always
            ' week 1. SQL Server would shift this boundary under a non-default SET DATEFIRST.
            Case "week" : Return CLng((WeekStart(d) - WeekStart(New DateTime(d.Year, 1, 1))).TotalDays) \ 7 + 1
            ' Sunday always gives 1 and Saturday 7 in this stub. SQL Server's DATEPART weekday
            ' depends on SET DATEFIRST, for example Monday is 1 under DATEFIRST 1.
            Case "weekday" : Return CInt(d.DayOfWeek) + 1
            Case "hour" : Return d.Hour
            Case "minute" : Return d.Minute
            Case "second" : Return d.Second
            Case "millisecond" : Return d.Millisecond
            Case "microsecond" : Return (d.Ticks Mod TimeSpan.TicksPerSecond) \ 10
            Case "nanosecond" : Return (d.Ticks Mod TimeSpan.TicksPerSecond) * 100
            Case "iso_week" : Return ISOWeek.GetWeekOfYear(d)
            Case "tzoffset" : Return 0
        End Select
        Return 0
    End Function

    Friend Function DateName(part As String, d As DateTime) As String
        Select Case DatePartName(part)
            Case "month" : Return MonthLong(d.Month - 1)
            ' Day names come from .NET's English DayOfWeek names whatever the session language.
            ' SQL Server's DATENAME weekday returns the name in the session's SET LANGUAGE.
            Case "weekday" : Return d.DayOfWeek.ToString()
        End Select
        Return DatePart(part, d).ToString(Inv)
    End Function

    Friend Function IsNumericText(v As Object) As Long
        If Nul(v) Then Return 0
        If TypeOf v Is Long OrElse TypeOf v Is Double Then Return 1
        Dim s = Txt(v).Trim()
        If s = "" Then Return 0
        If s = "." OrElse s = "-" OrElse s = "+" OrElse s = "$" Then Return 1
        Dim x As Double
        If Double.TryParse(s, NumberStyles.Float Or NumberStyles.AllowThousands Or NumberStyles.AllowCurrencySymbol, Inv, x) Then Return 1
        If s.StartsWith("$") AndAlso Double.TryParse(s.Substring(1), NumberStyles.Float Or NumberStyles.AllowThousands, Inv, x) Then Return 1
        Return 0
    End Function

    Friend Function RoundValue(x As Object, n As Long, f As Long) As Object
        If Nul(x) Then Return DBNull.Value
        If TypeOf x Is Long Then
            If n >= 0 Then Return x
            Dim p = CLng(Math.Pow(10, -n))
            Dim v = CLng(x)
            If f <> 0 Then Return (v \ p) * p
            Dim q = Math.Round(v / CDbl(p), MidpointRounding.AwayFromZero)
            Return CLng(q) * p
        End If
        Dim dv = Dbl(x)
        If n >= 0 Then
            Dim dec As Decimal
            Try
                dec = CDec(dv)
            Catch ex As OverflowException
                Return dv
            End Try
            If f <> 0 Then
                Dim p = CDec(Math.Pow(10, n))
                Return CDbl(Math.Truncate(dec * p) / p)
            End If
            Return CDbl(Math.Round(dec, CInt(Math.Min(n, 28)), MidpointRounding.AwayFromZero))
        End If
        Dim pw = Math.Pow(10, -n)
        If f <> 0 Then Return Math.Truncate(dv / pw) * pw
        Return Math.Round(dv / pw, MidpointRounding.AwayFromZero) * pw
    End Function

    Friend Function StrFn(x As Object, len As Long, dec As Long) As Object
        If Nul(x) Then Return DBNull.Value
        Dim v = Dbl(x)
        If dec > 16 Then dec = 16
        If dec < 0 Then dec = 0
        Dim s = Math.Round(CDec(v), CInt(dec), MidpointRounding.AwayFromZero).ToString("F" & dec, Inv)
        If s.Length > len Then
            ' Drops decimals to fit, else fills with stars.
            Dim whole = Math.Round(CDec(v), 0, MidpointRounding.AwayFromZero).ToString("F0", Inv)
            If whole.Length > len Then Return New String("*"c, CInt(len))
            Dim room = CInt(len) - whole.Length - 1
            s = If(room > 0, Math.Round(CDec(v), room, MidpointRounding.AwayFromZero).ToString("F" & room, Inv), whole)
        End If
        Return s.PadLeft(CInt(len))
    End Function

    Friend Function FormatFn(v As Object, fmt As Object, culture As Object, fromType As String) As Object
        If Nul(v) OrElse Nul(fmt) Then Return DBNull.Value
        Dim ci As CultureInfo
        Try
            ci = If(Nul(culture), CultureInfo.GetCultureInfo("en-US"), CultureInfo.GetCultureInfo(Txt(culture)))
        Catch ex As Exception
            ' An unknown culture gives NULL in this stub. SQL Server's FORMAT raises an error for
            ' a culture that is not valid, and returns NULL only for other failures such as a bad
            ' format string.
            Return DBNull.Value
        End Try
        Dim t = TType.Parse(fromType)
        Dim f = Txt(fmt)
        Try
            If t.IsDateTime Then
                Dim d = Dt(v)
                If t.Name = "time" Then Return d.TimeOfDay.ToString(f, ci)
                Return d.ToString(f, ci)
            End If
            If t.IsExact Then Return WithScale(CDec(Dbl(v)), t.Scale).ToString(f, ci)
            If TypeOf v Is Long Then Return CLng(v).ToString(f, ci)
            If TypeOf v Is Double Then Return CDbl(v).ToString(f, ci)
            If TypeOf v Is String AndAlso Not t.IsString Then
                Dim d = Dt(v)
                Return d.ToString(f, ci)
            End If
        Catch ex As FormatException
            Return DBNull.Value
        End Try
        Throw New SqlServerError(8116, "Argument data type " & If(t.IsUnknown, "varchar", t.Name) & " is invalid for argument 1 of format function.")
    End Function

    ''' <summary>T-SQL + when the operand types were not known beforehand.</summary>
    Friend Function AddValues(a As Object, b As Object) As Object
        If Nul(a) OrElse Nul(b) Then Return DBNull.Value
        Dim aText = TypeOf a Is String, bText = TypeOf b Is String
        If aText AndAlso bText Then Return CStr(a) & CStr(b)
        If aText Then a = ConvertValue(a, TType.VarChar(), If(TypeOf b Is Long, TType.BigInt(), TType.Float()), Nothing, "mdy")
        If bText Then b = ConvertValue(b, TType.VarChar(), If(TypeOf a Is Long, TType.BigInt(), TType.Float()), Nothing, "mdy")
        If TypeOf a Is Long AndAlso TypeOf b Is Long Then Return CLng(a) + CLng(b)
        Return Dbl(a) + Dbl(b)
    End Function

    Private Sub F0(c As SqliteConnection, name As String, f As Func(Of Object), Optional det As Boolean = True)
        c.CreateFunction(Of Object)(name, Function() Guard(f), det)
    End Sub
    Private Sub F1(c As SqliteConnection, name As String, f As Func(Of Object, Object), Optional det As Boolean = True)
        c.CreateFunction(Of Object, Object)(name, Function(a As Object) Guard(Function() f(a)), det)
    End Sub
    Private Sub F2(c As SqliteConnection, name As String, f As Func(Of Object, Object, Object), Optional det As Boolean = True)
        c.CreateFunction(Of Object, Object, Object)(name, Function(a As Object, b As Object) Guard(Function() f(a, b)), det)
    End Sub
    Private Sub F3(c As SqliteConnection, name As String, f As Func(Of Object, Object, Object, Object), Optional det As Boolean = True)
        c.CreateFunction(Of Object, Object, Object, Object)(name, Function(a As Object, b As Object, x As Object) Guard(Function() f(a, b, x)), det)
    End Sub
    Private Sub F4(c As SqliteConnection, name As String, f As Func(Of Object, Object, Object, Object, Object), Optional det As Boolean = True)
        c.CreateFunction(Of Object, Object, Object, Object, Object)(name, Function(a As Object, b As Object, x As Object, y As Object) Guard(Function() f(a, b, x, y)), det)
    End Sub
    Private Sub FV(c As SqliteConnection, name As String, f As Func(Of Object(), Object), Optional det As Boolean = True)
        c.CreateFunction(Of Object)(name, Function(args As Object()) Guard(Function() f(args)), det)
    End Sub

    Public Sub Register(c As SqliteConnection, cat As Catalog)
        c.CreateCollation("CI", Function(a As String, b As String) CiCollation.Compare(a, b))
        Dim NullV As Object = DBNull.Value

        F2(c, "ts_like", Function(v, p) LikeMatch(v, p, Nothing))
        F3(c, "ts_like", Function(v, p, e) LikeMatch(v, p, e))
        F2(c, "ts_eq", Function(a, b) If(Nul(a) OrElse Nul(b), NullV, If(CiCollation.EqualsCI(Txt(a), Txt(b)), 1L, 0L)))
        F1(c, "ts_todt", Function(v) If(Nul(v), NullV, CObj(Canon(Dt(v)))))
        F1(c, "ts_num", Function(v)
                            If Not TypeOf v Is String Then Return v
                            Dim s = CStr(v).Trim()
                            Dim l As Long, x As Double
                            If Long.TryParse(s, NumberStyles.AllowLeadingSign, Inv, l) Then Return l
                            If Double.TryParse(s, NumberStyles.Float, Inv, x) Then Return x
                            If s = "" Then Return 0L
                            Return v
                        End Function)
        ' Text in arithmetic: converted as SQL Server converts it, or error 245/8114.
        F1(c, "ts_numx", Function(v)
                             If Not TypeOf v Is String Then Return v
                             Dim s = CStr(v).Trim()
                             Dim l As Long, x As Double
                             If s = "" Then Return 0L
                             If Long.TryParse(s, NumberStyles.AllowLeadingSign, Inv, l) Then Return l
                             If Double.TryParse(s, NumberStyles.Float, Inv, x) Then Return x
                             Throw New SqlServerError(245, "Conversion failed when converting the varchar value '" & CStr(v) & "' to data type int.")
                         End Function)
        F1(c, "ts_bit", Function(v)
                            If Nul(v) Then Return NullV
                            Return ConvertValue(v, If(TypeOf v Is String, TType.VarChar(), TType.Unknown), TType.Bit(), Nothing, "mdy")
                        End Function)
        F4(c, "ts_conv", Function(v, fromT, toT, st) ConvertValue(v, TType.Parse(Txt(fromT)), TType.Parse(Txt(toT)), If(Nul(st), CType(Nothing, Integer?), CInt(Lng(st))), DateFormat()))
        F4(c, "ts_tryconv", Function(v, fromT, toT, st)
                                Try
                                    Return ConvertValue(v, TType.Parse(Txt(fromT)), TType.Parse(Txt(toT)), If(Nul(st), CType(Nothing, Integer?), CInt(Lng(st))), DateFormat())
                                Catch ex As SqlServerError
                                    Return NullV
                                Catch ex As FormatException
                                    Return NullV
                                End Try
                            End Function)
        ' Stores a value into a column: conversion, and the length check of SQL Server.
        FV(c, "ts_store", Function(a) StoreValue(a(0), TType.Parse(Txt(a(1))), TType.Parse(Txt(a(2))), DateFormat(), Txt(a(3)), Txt(a(4))))
        F2(c, "ts_str", Function(v, fromT) If(Nul(v), NullV, CObj(ToText(v, TType.Parse(Txt(fromT)), 0))))
        F1(c, "ts_nz", Function(v)
                           If Not Nul(v) AndAlso ((TypeOf v Is Long AndAlso CLng(v) = 0) OrElse (TypeOf v Is Double AndAlso CDbl(v) = 0)) Then Throw New SqlServerError(8134, "Divide by zero error encountered.")
                           Return v
                       End Function)
        F2(c, "ts_add", Function(a, b) AddValues(a, b))
        F1(c, "ts_len", Function(v) If(Nul(v), NullV, CObj(CLng(Txt(v).TrimEnd(" "c).Length))))
        F2(c, "ts_datalength", Function(v, fromT)
                                   If Nul(v) Then Return NullV
                                   If TypeOf v Is Byte() Then Return CLng(CType(v, Byte()).Length)
                                   Dim t = TType.Parse(Txt(fromT))
                                   If t.IsString Then Return CLng(Txt(v).Length * If(t.IsUnicode, 2, 1))
                                   If t.IsDateTime Then Return 8L
                                   If t.IsNumeric OrElse t.IsGuid Then Return CLng(Math.Max(1, t.MaxLengthBytes()))
                                   Return CLng(Txt(v).Length * 2)
                               End Function)
        F3(c, "ts_charindex", Function(f, v, st)
                                  If Nul(f) OrElse Nul(v) Then Return NullV
                                  Dim hay = Txt(v), needle = Txt(f)
                                  Dim start = If(Nul(st), 0, CInt(Math.Max(0, Lng(st) - 1)))
                                  If needle = "" OrElse start >= hay.Length Then Return 0L
                                  Return CLng(hay.IndexOf(needle, start, StringComparison.OrdinalIgnoreCase) + 1)
                              End Function)
        F2(c, "ts_left", Function(v, n)
                             If Nul(v) OrElse Nul(n) Then Return NullV
                             Dim k = Lng(n)
                             If k < 0 Then Throw New SqlServerError(536, "Invalid length parameter passed to the left function.")
                             Dim s = Txt(v)
                             Return If(k >= s.Length, s, s.Substring(0, CInt(k)))
                         End Function)
        F2(c, "ts_right", Function(v, n)
                              If Nul(v) OrElse Nul(n) Then Return NullV
                              Dim k = Lng(n)
                              If k < 0 Then Throw New SqlServerError(536, "Invalid length parameter passed to the right function.")
                              Dim s = Txt(v)
                              Return If(k >= s.Length, s, s.Substring(s.Length - CInt(k)))
                          End Function)
        F3(c, "ts_substring", Function(v, st, ln)
                                  If Nul(v) OrElse Nul(st) OrElse Nul(ln) Then Return NullV
                                  Dim l = Lng(ln)
                                  If l < 0 Then Throw New SqlServerError(537, "Invalid length parameter passed to the LEFT or SUBSTRING function.")
                                  If TypeOf v Is Byte() Then
                                      Dim b = CType(v, Byte())
                                      Dim f0 = Math.Max(Lng(st), 1), t0 = Math.Min(Lng(st) + l - 1, b.Length)
                                      If t0 < f0 Then Return New Byte() {}
                                      Return b.Skip(CInt(f0 - 1)).Take(CInt(t0 - f0 + 1)).ToArray()
                                  End If
                                  Dim s = Txt(v)
                                  Dim from0 = Math.Max(Lng(st), 1), to0 = Math.Min(Lng(st) + l - 1, s.Length)
                                  If to0 < from0 Then Return ""
                                  Return s.Substring(CInt(from0 - 1), CInt(to0 - from0 + 1))
                              End Function)
        F3(c, "ts_replace", Function(v, f, r)
                                If Nul(v) OrElse Nul(f) OrElse Nul(r) Then Return NullV
                                Dim s = Txt(v), find = Txt(f), repl = Txt(r)
                                If find = "" Then Return s
                                Dim sb As New StringBuilder()
                                Dim pos = 0
                                While True
                                    Dim k = s.IndexOf(find, pos, StringComparison.OrdinalIgnoreCase)
                                    If k < 0 Then Exit While
                                    sb.Append(s, pos, k - pos).Append(repl)
                                    pos = k + find.Length
                                End While
                                sb.Append(s, pos, s.Length - pos)
                                Return sb.ToString()
                            End Function)
        F1(c, "ts_upper", Function(v) If(Nul(v), NullV, CObj(Txt(v).ToUpperInvariant())))
        F1(c, "ts_lower", Function(v) If(Nul(v), NullV, CObj(Txt(v).ToLowerInvariant())))
        F1(c, "ts_ltrim", Function(v) If(Nul(v), NullV, CObj(Txt(v).TrimStart(" "c))))
        F1(c, "ts_rtrim", Function(v) If(Nul(v), NullV, CObj(Txt(v).TrimEnd(" "c))))
        F1(c, "ts_trim", Function(v) If(Nul(v), NullV, CObj(Txt(v).Trim(" "c))))
        F2(c, "ts_trim", Function(chars, v) If(Nul(v) OrElse Nul(chars), NullV, CObj(Txt(v).Trim(Txt(chars).ToCharArray()))))
        F1(c, "ts_reverse", Function(v)
                                If Nul(v) Then Return NullV
                                Dim a = Txt(v).ToCharArray()
                                Array.Reverse(a)
                                Return New String(a)
                            End Function)
        F2(c, "ts_replicate", Function(v, n)
                                  If Nul(v) OrElse Nul(n) Then Return NullV
                                  Dim k = Lng(n)
                                  If k < 0 Then Return NullV
                                  Return String.Concat(Enumerable.Repeat(Txt(v), CInt(k)))
                              End Function)
        F1(c, "ts_space", Function(n) If(Nul(n) OrElse Lng(n) < 0, NullV, CObj(New String(" "c, CInt(Lng(n))))))
        F4(c, "ts_stuff", Function(v, st, ln, r)
                              If Nul(v) OrElse Nul(st) OrElse Nul(ln) Then Return NullV
                              Dim s = Txt(v), a = Lng(st), l = Lng(ln)
                              If a < 1 OrElse a > s.Length OrElse l < 0 Then Return NullV
                              Dim tail = If(a - 1 + l >= s.Length, "", s.Substring(CInt(a - 1 + l)))
                              Return s.Substring(0, CInt(a - 1)) & If(Nul(r), "", Txt(r)) & tail
                          End Function)
        F2(c, "ts_patindex", Function(p, v)
                                 If Nul(p) OrElse Nul(v) Then Return NullV
                                 Dim pat = Txt(p), s = Txt(v)
                                 Dim core = pat
                                 Dim lead = core.StartsWith("%"), trail = core.EndsWith("%")
                                 If lead Then core = core.Substring(1)
                                 If trail AndAlso core.Length > 0 Then core = core.Substring(0, core.Length - 1)
                                 Dim rx = LikeRegex(core, Nothing)
                                 Dim body = rx.ToString()
                                 body = body.Substring(1, body.Length - 2)
                                 Dim rx2 = New Regex(If(lead, "", "^") & "(" & body & ")" & If(trail, "", "$"), RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                                 Dim m = rx2.Match(s)
                                 Return If(m.Success, CLng(m.Index + 1), 0L)
                             End Function)
        ' No length check is made on the input. SQL Server's QUOTENAME returns NULL for input
        ' longer than 128 characters.
        F2(c, "ts_quotename", Function(v, q)
                                  If Nul(v) Then Return NullV
                                  Dim qc = If(Nul(q), "[", Txt(q))
                                  Dim s = Txt(v)
                                  Select Case qc
                                      Case "[", "]" : Return "[" & s.Replace("]", "]]") & "]"
                                      Case "'" : Return "'" & s.Replace("'", "''") & "'"
                                      Case """" : Return """" & s.Replace("""", """""") & """"
                                  End Select
                                  Return NullV
                              End Function)
        F3(c, "ts_strfn", Function(v, l, dd) StrFn(v, If(Nul(l), 10, Lng(l)), If(Nul(dd), 0, Lng(dd))))
        F1(c, "ts_char", Function(v)
                             If Nul(v) Then Return NullV
                             Dim k = Lng(v)
                             If k < 0 OrElse k > 255 Then Return NullV
                             Return Encoding.GetEncoding(1253).GetString(New Byte() {CByte(k)})
                         End Function)
        ' ChrW throws outside -32768 to 65535 and maps negative inputs to high code points,
        ' instead of returning NULL. SQL Server's NCHAR returns NULL for integers outside its
        ' valid range, negatives included.
        F1(c, "ts_nchar", Function(v) If(Nul(v), NullV, CObj(ChrW(CInt(Lng(v))).ToString())))
        F1(c, "ts_ascii", Function(v)
                              If Nul(v) OrElse Txt(v) = "" Then Return NullV
                              Dim b = Encoding.GetEncoding(1253).GetBytes(Txt(v).Substring(0, 1))
                              Return CLng(b(0))
                          End Function)
        F1(c, "ts_unicode", Function(v) If(Nul(v) OrElse Txt(v) = "", NullV, CObj(CLng(AscW(Txt(v)(0))))))
        FV(c, "ts_concat", Function(a) String.Concat(a.Select(Function(x) If(Nul(x), "", Txt(x)))))
        FV(c, "ts_concat_ws", Function(a)
                                  If Nul(a(0)) Then Return NullV
                                  Return String.Join(Txt(a(0)), a.Skip(1).Where(Function(x) Not Nul(x)).Select(Function(x) Txt(x)))
                              End Function)
        F1(c, "ts_isnumeric", Function(v) IsNumericText(v))
        F1(c, "ts_isdate", Function(v)
                               If Nul(v) Then Return 0L
                               If Not TypeOf v Is String Then Return 0L
                               Return If(ParseDateString(Txt(v), Nothing, DateFormat()).HasValue, 1L, 0L)
                           End Function)
        F0(c, "ts_getdate", Function() Canon(DateTime.Now), False)
        F0(c, "ts_getutcdate", Function() Canon(DateTime.UtcNow), False)
        F0(c, "ts_newid", Function() Guid.NewGuid().ToString().ToUpperInvariant(), False)
        ' The seed argument is ignored and each call draws from one shared Random. SQL Server's
        ' RAND(seed) returns the same value each time for the same seed.
        F1(c, "ts_rand", Function(sd) Rnd.NextDouble(), False)
        F3(c, "ts_datediff", Function(p, a, b)
                                 If Nul(a) OrElse Nul(b) Then Return NullV
                                 Dim r = DateDiff(Txt(p), Dt(a), Dt(b))
                                 If r > Integer.MaxValue OrElse r < Integer.MinValue Then Throw New SqlServerError(535, "The datediff function resulted in an overflow. The number of dateparts separating two date/time instances is too large. Try to use datediff with a less precise datepart.")
                                 Return r
                             End Function)
        F3(c, "ts_dateadd", Function(p, n, v)
                                If Nul(n) OrElse Nul(v) Then Return NullV
                                Return Canon(DateAdd(Txt(p), Lng(n), Dt(v)))
                            End Function)
        F2(c, "ts_datepart", Function(p, v) If(Nul(v), NullV, CObj(DatePart(Txt(p), Dt(v)))))
        F2(c, "ts_datename", Function(p, v) If(Nul(v), NullV, CObj(DateName(Txt(p), Dt(v)))))
        F2(c, "ts_eomonth", Function(v, n)
                                If Nul(v) Then Return NullV
                                Dim d = Dt(v).Date.AddMonths(If(Nul(n), 0, CInt(Lng(n))))
                                Return Canon(New DateTime(d.Year, d.Month, DateTime.DaysInMonth(d.Year, d.Month)))
                            End Function)
        F3(c, "ts_datefromparts", Function(y, m, d)
                                      If Nul(y) OrElse Nul(m) OrElse Nul(d) Then Return NullV
                                      Try
                                          Return Canon(New DateTime(CInt(Lng(y)), CInt(Lng(m)), CInt(Lng(d))))
                                      Catch ex As ArgumentOutOfRangeException
                                          Throw New SqlServerError(289, "Cannot construct data type date, some of the arguments have values which are not valid.")
                                      End Try
                                  End Function)
        FV(c, "ts_datetimefromparts", Function(a)
                                          If a.Any(Function(x) Nul(x)) Then Return NullV
                                          Try
                                              Return Canon(New DateTime(CInt(Lng(a(0))), CInt(Lng(a(1))), CInt(Lng(a(2))), CInt(Lng(a(3))), CInt(Lng(a(4))), CInt(Lng(a(5))), CInt(Lng(a(6)))))
                                          Catch ex As ArgumentOutOfRangeException
                                              Throw New SqlServerError(289, "Cannot construct data type datetime, some of the arguments have values which are not valid.")
                                          End Try
                                      End Function)
        F4(c, "ts_format", Function(v, f, cu, t) FormatFn(v, f, cu, Txt(t)))
        F3(c, "ts_round", Function(x, n, f) If(Nul(n), NullV, RoundValue(x, Lng(n), If(Nul(f), 0, Lng(f)))))
        F1(c, "ts_ceiling", Function(x) If(Nul(x), NullV, If(TypeOf x Is Long, x, CObj(Math.Ceiling(Dbl(x))))))
        F1(c, "ts_floor", Function(x) If(Nul(x), NullV, If(TypeOf x Is Long, x, CObj(Math.Floor(Dbl(x))))))
        F2(c, "ts_power", Function(x, y)
                              If Nul(x) OrElse Nul(y) Then Return NullV
                              Dim r = Math.Pow(Dbl(x), Dbl(y))
                              If TypeOf x Is Long Then Return CLng(Math.Truncate(r))
                              Return r
                          End Function)
        ' A negative argument gives NaN here. SQL Server's SQRT raises an invalid floating point
        ' operation error.
        F1(c, "ts_sqrt", Function(x) If(Nul(x), NullV, CObj(Math.Sqrt(Dbl(x)))))
        F1(c, "ts_square", Function(x) If(Nul(x), NullV, CObj(Dbl(x) * Dbl(x))))
        F1(c, "ts_sign", Function(x) If(Nul(x), NullV, If(TypeOf x Is Long, CObj(CLng(Math.Sign(CLng(x)))), CObj(CDbl(Math.Sign(Dbl(x)))))))
        ' A zero or negative argument gives -Infinity or NaN here. SQL Server's LOG raises an
        ' invalid floating point operation error for such input; the same holds for the
        ' two-argument form and for ts_log10 below.
        F1(c, "ts_log", Function(x) If(Nul(x), NullV, CObj(Math.Log(Dbl(x)))))
        F2(c, "ts_log", Function(x, b) If(Nul(x) OrElse Nul(b), NullV, CObj(Math.Log(Dbl(x), Dbl(b)))))
        F1(c, "ts_log10", Function(x) If(Nul(x), NullV, CObj(Math.Log10(Dbl(x)))))
        F1(c, "ts_exp", Function(x) If(Nul(x), NullV, CObj(Math.Exp(Dbl(x)))))
        F1(c, "ts_abs", Function(x) If(Nul(x), NullV, If(TypeOf x Is Long, CObj(Math.Abs(CLng(x))), CObj(Math.Abs(Dbl(x))))))
        F1(c, "ts_sin", Function(x) If(Nul(x), NullV, CObj(Math.Sin(Dbl(x)))))
        F1(c, "ts_cos", Function(x) If(Nul(x), NullV, CObj(Math.Cos(Dbl(x)))))
        F1(c, "ts_tan", Function(x) If(Nul(x), NullV, CObj(Math.Tan(Dbl(x)))))
        F1(c, "ts_atan", Function(x) If(Nul(x), NullV, CObj(Math.Atan(Dbl(x)))))
        F2(c, "ts_nullif", Function(a, b)
                               If Nul(a) Then Return NullV
                               If Nul(b) Then Return a
                               If TypeOf a Is String AndAlso TypeOf b Is String Then Return If(CiCollation.EqualsCI(CStr(a), CStr(b)), NullV, a)
                               If (TypeOf a Is Long OrElse TypeOf a Is Double) AndAlso (TypeOf b Is Long OrElse TypeOf b Is Double) Then Return If(Dbl(a) = Dbl(b), NullV, a)
                               Return If(Equals(a, b), NullV, a)
                           End Function)
        FV(c, "ts_choose", Function(a)
                               If Nul(a(0)) Then Return NullV
                               Dim k = Lng(a(0))
                               If k < 1 OrElse k >= a.Length Then Return NullV
                               Return a(CInt(k))
                           End Function)
        F2(c, "ts_object_id", Function(nm, t)
                                  If Nul(nm) Then Return NullV
                                  Dim r = cat.Engine.ObjectIdOf(cat, Txt(nm), If(Nul(t), Nothing, Txt(t)))
                                  Return If(r.HasValue, CObj(CLng(r.Value)), NullV)
                              End Function, False)
        F1(c, "ts_db_id", Function(nm)
                              If Nul(nm) Then Return NullV
                              Dim id = cat.Engine.DatabaseId(Txt(nm))
                              Return If(id = 0, NullV, CObj(CLng(id)))
                          End Function, False)
        F1(c, "ts_db_name", Function(id)
                                If Nul(id) Then Return NullV
                                Dim nm = cat.Engine.DatabaseName(CInt(Lng(id)))
                                Return If(nm Is Nothing, NullV, CObj(nm))
                            End Function, False)
        F1(c, "ts_object_name", Function(id)
                                    If Nul(id) Then Return NullV
                                    Dim r = cat.ObjectName(Lng(id))
                                    Return If(r Is Nothing, NullV, CObj(r))
                                End Function, False)
        F2(c, "ts_col_length", Function(t, col)
                                   If Nul(t) OrElse Nul(col) Then Return NullV
                                   Dim tb = cat.Engine.FindTableByName(cat, Txt(t))
                                   If tb Is Nothing Then Return NullV
                                   Dim cc = tb.FindColumn(Txt(col))
                                   If cc Is Nothing Then Return NullV
                                   Return CLng(cc.Type.MaxLengthBytes())
                               End Function, False)
        F1(c, "ts_ident_current", Function(t)
                                      If Nul(t) Then Return NullV
                                      Dim tb = cat.Engine.FindTableByName(cat, Txt(t))
                                      If tb Is Nothing OrElse tb.IdentityColumn Is Nothing Then Return NullV
                                      Return CDbl(tb.IdentCurrent)
                                  End Function, False)

        c.CreateAggregate(Of Object, ValueTuple(Of Long, Double, Double), Object)("ts_stdev", New ValueTuple(Of Long, Double, Double)(0, 0, 0),
            Function(acc As ValueTuple(Of Long, Double, Double), x As Object) If(Nul(x), acc, New ValueTuple(Of Long, Double, Double)(acc.Item1 + 1, acc.Item2 + Dbl(x), acc.Item3 + Dbl(x) * Dbl(x))),
            Function(acc As ValueTuple(Of Long, Double, Double)) Variance(acc, False, True))
        c.CreateAggregate(Of Object, ValueTuple(Of Long, Double, Double), Object)("ts_stdevp", New ValueTuple(Of Long, Double, Double)(0, 0, 0),
            Function(acc As ValueTuple(Of Long, Double, Double), x As Object) If(Nul(x), acc, New ValueTuple(Of Long, Double, Double)(acc.Item1 + 1, acc.Item2 + Dbl(x), acc.Item3 + Dbl(x) * Dbl(x))),
            Function(acc As ValueTuple(Of Long, Double, Double)) Variance(acc, True, True))
        c.CreateAggregate(Of Object, ValueTuple(Of Long, Double, Double), Object)("ts_var", New ValueTuple(Of Long, Double, Double)(0, 0, 0),
            Function(acc As ValueTuple(Of Long, Double, Double), x As Object) If(Nul(x), acc, New ValueTuple(Of Long, Double, Double)(acc.Item1 + 1, acc.Item2 + Dbl(x), acc.Item3 + Dbl(x) * Dbl(x))),
            Function(acc As ValueTuple(Of Long, Double, Double)) Variance(acc, False, False))
        c.CreateAggregate(Of Object, ValueTuple(Of Long, Double, Double), Object)("ts_varp", New ValueTuple(Of Long, Double, Double)(0, 0, 0),
            Function(acc As ValueTuple(Of Long, Double, Double), x As Object) If(Nul(x), acc, New ValueTuple(Of Long, Double, Double)(acc.Item1 + 1, acc.Item2 + Dbl(x), acc.Item3 + Dbl(x) * Dbl(x))),
            Function(acc As ValueTuple(Of Long, Double, Double)) Variance(acc, True, False))
    End Sub

    Private Function Variance(acc As ValueTuple(Of Long, Double, Double), population As Boolean, root As Boolean) As Object
        Dim n = acc.Item1
        If n = 0 OrElse (Not population AndAlso n < 2) Then Return DBNull.Value
        Dim mean = acc.Item2 / n
        Dim v = (acc.Item3 - n * mean * mean) / If(population, n, n - 1)
        If v < 0 Then v = 0
        Return If(root, Math.Sqrt(v), v)
    End Function
End Module
