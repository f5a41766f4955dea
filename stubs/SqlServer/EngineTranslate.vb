' Part of the SQL Server stand-in: translates T-SQL expressions and queries (ScriptDom's tree) into SQLite SQL with SQL Server's meaning and types.
Option Strict Off
Option Explicit On
Option Infer On

Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Text
Imports Microsoft.SqlServer.TransactSql.ScriptDom

''' <summary>A translated scalar expression.</summary>
Friend Class TExpr
    Public Sql As String
    Public Type As TType
    ''' <summary>The column, when the expression is a plain column reference.</summary>
    Public Column As ColumnInfo
    ''' <summary>The column's table, when the expression is a plain reference to a base table column.</summary>
    Public Table As TableInfo
    ''' <summary>The name a result column takes when not aliased (a column reference's name), or Nothing.</summary>
    Public Name As String
    Public IsNullLiteral As Boolean
    Public IsConstant As Boolean

    Public Sub New(sql As String, type As TType)
        Me.Sql = sql
        Me.Type = If(type, TType.Unknown)
    End Sub
End Class

''' <summary>A column that a query or table source puts out.</summary>
Friend Class OutCol
    Public Name As String
    Public Type As TType
    ''' <summary>The name SQLite knows it by within its source.</summary>
    Public SqlName As String
    Public Column As ColumnInfo
    Public Table As TableInfo
    ''' <summary>For SELECT @v = ...: the variable assigned, and how.</summary>
    Public AssignVar As String
    Public AssignKind As AssignmentKind
End Class

''' <summary>A table source in a FROM clause.</summary>
Friend Class QSource
    Public ExposedName As String
    Public SqlAlias As String
    Public Columns As New List(Of OutCol)
    Public Table As TableInfo

    Public Function Find(name As String) As OutCol
        For Each c In Columns
            If String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase) Then Return c
        Next
        Return Nothing
    End Function
End Class

Friend Class CteInfo
    Public Name As String
    Public SqlName As String
    Public Columns As New List(Of OutCol)
End Class

''' <summary>The names visible at one level of a query.</summary>
Friend Class QScope
    Public Parent As QScope
    Public Sources As New List(Of QSource)
    Public Ctes As New Dictionary(Of String, CteInfo)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>Aggregate and window functions allowed here.</summary>
    Public Sub New(parent As QScope)
        Me.Parent = parent
    End Sub

    Public Function FindCte(name As String) As CteInfo
        Dim s = Me
        While s IsNot Nothing
            Dim c As CteInfo = Nothing
            If s.Ctes.TryGetValue(name, c) Then Return c
            s = s.Parent
        End While
        Return Nothing
    End Function
End Class

''' <summary>A translated query.</summary>
Friend Class TQuery
    Public Sql As String
    Public Columns As New List(Of OutCol)
    ''' <summary>True when the query reads one base table alone (so SELECT INTO keeps its identity).</summary>
    Public SingleTable As TableInfo
    ''' <summary>A UNION, EXCEPT or INTERSECT (kept whole when it is the right operand of another).</summary>
    Public IsCompound As Boolean
End Class

''' <summary>Translates T-SQL into SQLite SQL for one statement's run; values of variables and constants go in as parameters.</summary>
Friend Class Translator
    Public ReadOnly Eng As SqlEngine
    Public ReadOnly Frame As Frame
    Public ReadOnly Cat As Catalog
    Public ReadOnly Params As New List(Of KeyValuePair(Of String, Object))
    Private _alias As Integer
    Private ReadOnly _ctePrefix As New List(Of String)

    Public Sub New(eng As SqlEngine, frame As Frame)
        Me.Eng = eng
        Me.Frame = frame
        Me.Cat = eng.CatalogOf(frame)
    End Sub

    Public Function Param(v As Object) As String
        Dim name = "@p" & Params.Count
        Params.Add(New KeyValuePair(Of String, Object)(name, If(v, DBNull.Value)))
        Return name
    End Function

    Public Function NewAlias() As String
        _alias += 1
        Return "_t" & _alias
    End Function

    Public Shared Function QI(name As String) As String
        Return SqlEngine.QI(name)
    End Function

    Private Shared Function Unsupported(what As String) As SqlServerError
        Return SqlEngine.Unsupported(what)
    End Function

    ' ---- conversions used by comparisons and operators --------------------------------------

    ''' <summary>SQL giving the expression converted to text as T-SQL's implicit conversion does.</summary>
    Public Function AsText(e As TExpr) As String
        If e.Type.IsText OrElse e.Type.IsUnknown Then Return e.Sql
        Return "ts_str(" & e.Sql & ", " & SqlEngine.Lit(e.Type.ToSql()) & ")"
    End Function

    ''' <summary>SQL giving the expression converted to the type (implicit conversion for comparisons and the like).</summary>
    Public Function CoerceTo(e As TExpr, target As TType) As String
        If e.IsNullLiteral OrElse target Is Nothing OrElse target.IsUnknown Then Return e.Sql
        If target.IsDateTime AndAlso Not e.Type.IsDateTime Then Return "ts_todt(" & e.Sql & ")"
        If target.IsBit AndAlso (e.Type.IsText OrElse e.Type.IsUnknown) Then Return "ts_bit(" & e.Sql & ")"
        If target.IsNumeric AndAlso (e.Type.IsText OrElse e.Type.IsUnknown) Then Return "ts_num(" & e.Sql & ")"
        If target.IsText AndAlso Not (e.Type.IsText OrElse e.Type.IsUnknown) Then Return AsText(e)
        Return e.Sql
    End Function

    Public Function Compare(l As TExpr, r As TExpr, op As String) As String
        Dim t = TType.Higher(l.Type, r.Type)
        Dim ls = CoerceTo(l, t), rs = CoerceTo(r, t)
        If t.IsText OrElse t.IsUnknown Then
            Return "(" & ls & " " & op & " " & rs & " COLLATE CI)"
        End If
        Return "(" & ls & " " & op & " " & rs & ")"
    End Function

    ' ---- scalar expressions ---------------------------------------------------------------------

    Public Function Expr(e As ScalarExpression, sc As QScope) As TExpr
        Dim r = Expr0(e, sc)
        Dim pe = TryCast(e, PrimaryExpression)
        If pe IsNot Nothing AndAlso pe.Collation IsNot Nothing Then
            r = New TExpr(r.Sql & " COLLATE CI", r.Type)
        End If
        Return r
    End Function

    Private Function Expr0(e As ScalarExpression, sc As QScope) As TExpr
        Select Case True
            Case TypeOf e Is ColumnReferenceExpression
                Return ColumnRef(DirectCast(e, ColumnReferenceExpression), sc)
            Case TypeOf e Is Literal
                Return LiteralExpr(DirectCast(e, Literal))
            Case TypeOf e Is VariableReference
                Dim v = Frame.GetVar(DirectCast(e, VariableReference).Name)
                If v.IsTable Then Throw New SqlServerError(137, "Must declare the scalar variable """ & v.Name & """.")
                Return New TExpr(Param(v.Value), v.Type) With {.IsConstant = True}
            Case TypeOf e Is GlobalVariableExpression
                Return GlobalVar(DirectCast(e, GlobalVariableExpression).Name)
            Case TypeOf e Is ParenthesisExpression
                Dim x = Expr(DirectCast(e, ParenthesisExpression).Expression, sc)
                Return New TExpr("(" & x.Sql & ")", x.Type) With {.IsNullLiteral = x.IsNullLiteral, .IsConstant = x.IsConstant, .Name = x.Name, .Column = x.Column, .Table = x.Table}
            Case TypeOf e Is BinaryExpression
                Return Binary(DirectCast(e, BinaryExpression), sc)
            Case TypeOf e Is UnaryExpression
                Dim u = DirectCast(e, UnaryExpression)
                Dim x = Expr(u.Expression, sc)
                Dim s = If(x.Type.IsText, "ts_numx(" & x.Sql & ")", x.Sql)
                Select Case u.UnaryExpressionType
                    Case UnaryExpressionType.Negative : Return New TExpr("(-" & s & ")", x.Type) With {.IsConstant = x.IsConstant}
                    Case UnaryExpressionType.Positive : Return x
                    Case Else : Return New TExpr("(~" & s & ")", x.Type)
                End Select
            Case TypeOf e Is FunctionCall
                Return FuncCall(DirectCast(e, FunctionCall), sc)
            Case TypeOf e Is LeftFunctionCall
                Dim ps = DirectCast(e, LeftFunctionCall).Parameters
                If ps.Count <> 2 Then Throw New SqlServerError(174, "The left function requires 2 argument(s).")
                Dim a = Expr(ps(0), sc)
                Return New TExpr("ts_left(" & AsText(a) & ", " & Expr(ps(1), sc).Sql & ")", StrResult(a))
            Case TypeOf e Is RightFunctionCall
                Dim ps = DirectCast(e, RightFunctionCall).Parameters
                If ps.Count <> 2 Then Throw New SqlServerError(174, "The right function requires 2 argument(s).")
                Dim a = Expr(ps(0), sc)
                Return New TExpr("ts_right(" & AsText(a) & ", " & Expr(ps(1), sc).Sql & ")", StrResult(a))
            Case TypeOf e Is CastCall
                Dim c = DirectCast(e, CastCall)
                Return Convert(Expr(c.Parameter, sc), CastType(c.DataType), Nothing, False)
            Case TypeOf e Is ConvertCall
                Dim c = DirectCast(e, ConvertCall)
                Return Convert(Expr(c.Parameter, sc), CastType(c.DataType), If(c.Style Is Nothing, Nothing, Expr(c.Style, sc)), False)
            Case TypeOf e Is TryCastCall
                Dim c = DirectCast(e, TryCastCall)
                Return Convert(Expr(c.Parameter, sc), CastType(c.DataType), Nothing, True)
            Case TypeOf e Is TryConvertCall
                Dim c = DirectCast(e, TryConvertCall)
                Return Convert(Expr(c.Parameter, sc), CastType(c.DataType), If(c.Style Is Nothing, Nothing, Expr(c.Style, sc)), True)
            Case TypeOf e Is ParseCall, TypeOf e Is TryParseCall
                Dim sv As ScalarExpression, dt As DataTypeReference
                If TypeOf e Is ParseCall Then
                    sv = DirectCast(e, ParseCall).StringValue : dt = DirectCast(e, ParseCall).DataType
                Else
                    sv = DirectCast(e, TryParseCall).StringValue : dt = DirectCast(e, TryParseCall).DataType
                End If
                Return Convert(Expr(sv, sc), CastType(dt), Nothing, TypeOf e Is TryParseCall)
            Case TypeOf e Is IIfCall
                Dim c = DirectCast(e, IIfCall)
                Dim a = Expr(c.ThenExpression, sc), b = Expr(c.ElseExpression, sc)
                Dim t = TType.Higher(a.Type, b.Type)
                Return New TExpr("(CASE WHEN " & Pred(c.Predicate, sc) & " THEN " & CoerceTo(a, t) & " ELSE " & CoerceTo(b, t) & " END)", t)
            Case TypeOf e Is SearchedCaseExpression
                Dim c = DirectCast(e, SearchedCaseExpression)
                Dim parts As New List(Of Tuple(Of String, TExpr))
                Dim t = TType.Unknown
                For Each w As SearchedWhenClause In c.WhenClauses
                    Dim th = Expr(w.ThenExpression, sc)
                    t = TType.Higher(t, th.Type)
                    parts.Add(Tuple.Create(Pred(w.WhenExpression, sc), th))
                Next
                Dim el = If(c.ElseExpression Is Nothing, Nothing, Expr(c.ElseExpression, sc))
                If el IsNot Nothing Then t = TType.Higher(t, el.Type)
                Dim sb As New StringBuilder("(CASE")
                For Each p In parts
                    sb.Append(" WHEN ").Append(p.Item1).Append(" THEN ").Append(CoerceTo(p.Item2, t))
                Next
                If el IsNot Nothing Then sb.Append(" ELSE ").Append(CoerceTo(el, t))
                sb.Append(" END)")
                Return New TExpr(sb.ToString(), t)
            Case TypeOf e Is SimpleCaseExpression
                Dim c = DirectCast(e, SimpleCaseExpression)
                Dim inp = Expr(c.InputExpression, sc)
                Dim parts As New List(Of Tuple(Of String, TExpr))
                Dim t = TType.Unknown
                For Each w As SimpleWhenClause In c.WhenClauses
                    Dim th = Expr(w.ThenExpression, sc)
                    t = TType.Higher(t, th.Type)
                    parts.Add(Tuple.Create(Compare(inp, Expr(w.WhenExpression, sc), "="), th))
                Next
                Dim el = If(c.ElseExpression Is Nothing, Nothing, Expr(c.ElseExpression, sc))
                If el IsNot Nothing Then t = TType.Higher(t, el.Type)
                Dim sb As New StringBuilder("(CASE")
                For Each p In parts
                    sb.Append(" WHEN ").Append(p.Item1).Append(" THEN ").Append(CoerceTo(p.Item2, t))
                Next
                If el IsNot Nothing Then sb.Append(" ELSE ").Append(CoerceTo(el, t))
                sb.Append(" END)")
                Return New TExpr(sb.ToString(), t)
            Case TypeOf e Is CoalesceExpression
                Dim xs = DirectCast(e, CoalesceExpression).Expressions.Select(Function(x) Expr(x, sc)).ToList()
                Dim t = TType.Unknown
                For Each x In xs
                    t = TType.Higher(t, x.Type)
                Next
                Return New TExpr("coalesce(" & String.Join(", ", xs.Select(Function(x) CoerceTo(x, t))) & ")", t)
            Case TypeOf e Is NullIfExpression
                Dim c = DirectCast(e, NullIfExpression)
                Dim a = Expr(c.FirstExpression, sc), b = Expr(c.SecondExpression, sc)
                Dim t = TType.Higher(a.Type, b.Type)
                Return New TExpr("ts_nullif(" & CoerceTo(a, t) & ", " & CoerceTo(b, t) & ")", a.Type)
            Case TypeOf e Is ScalarSubquery
                Dim q = Query(DirectCast(e, ScalarSubquery).QueryExpression, sc, False)
                If q.Columns.Count <> 1 Then Throw New SqlServerError(116, "Only one expression can be specified in the select list when the subquery is not introduced with EXISTS.")
                Return New TExpr("(" & q.Sql & ")", q.Columns(0).Type)
            Case TypeOf e Is ParameterlessCall
                Select Case DirectCast(e, ParameterlessCall).ParameterlessCallType
                    Case ParameterlessCallType.CurrentTimestamp : Return New TExpr("ts_getdate()", TType.DateTimeT())
                    Case ParameterlessCallType.CurrentDate : Return New TExpr("ts_conv(ts_getdate(), 'datetime', 'date', NULL)", New TType("date"))
                    Case ParameterlessCallType.SystemUser : Return New TExpr(Param(Frame.Session.Login), TType.NVarChar(128))
                    ' Other parameterless calls, such as SESSION_USER and USER, give 'dbo' here
                    ' whatever the session's user, while SQL Server reports the actual database
                    ' user.
                    Case Else : Return New TExpr(Param("dbo"), TType.NVarChar(128))
                End Select
            Case TypeOf e Is AtTimeZoneCall
                ' AT TIME ZONE returns the date value unchanged and ignores the zone here, while
                ' SQL Server converts it to a datetimeoffset in that zone.
                Return Expr(DirectCast(e, AtTimeZoneCall).DateValue, sc)
        End Select
        Throw Unsupported(e.GetType().Name.Replace("Expression", "").Replace("Call", ""))
    End Function

    Private Shared Function StrResult(a As TExpr) As TType
        If a.Type.IsString Then Return New TType(If(a.Type.IsUnicode, "nvarchar", "varchar"), If(a.Type.Name = "text" OrElse a.Type.Name = "ntext", -1, a.Type.Length))
        Return TType.VarChar(8000)
    End Function

    Private Function LiteralExpr(l As Literal) As TExpr
        Select Case True
            Case TypeOf l Is StringLiteral
                Dim s = DirectCast(l, StringLiteral)
                Return New TExpr(SqlEngine.Lit(s.Value), New TType(If(s.IsNational, "nvarchar", "varchar"), Math.Max(1, s.Value.Length))) With {.IsConstant = True}
            Case TypeOf l Is IntegerLiteral
                Dim v As Long
                If Long.TryParse(l.Value, v) Then
                    Return New TExpr(v.ToString(Inv), If(v > Integer.MaxValue OrElse v < Integer.MinValue, New TType("decimal", 0, 19, 0), TType.Int())) With {.IsConstant = True}
                End If
                Return New TExpr(l.Value & ".0", New TType("decimal", 0, 38, 0)) With {.IsConstant = True}
            Case TypeOf l Is NumericLiteral
                Dim txt = l.Value
                Dim dot = txt.IndexOf("."c)
                Dim scale = If(dot < 0, 0, txt.Length - dot - 1)
                Dim prec = Math.Max(1, txt.Replace(".", "").TrimStart("0"c).Length)
                Dim sqlText = If(txt.StartsWith("."), "0" & txt, txt)
                If sqlText.EndsWith(".") Then sqlText &= "0"
                Return New TExpr(sqlText, New TType("decimal", 0, Math.Max(prec, scale), scale)) With {.IsConstant = True}
            Case TypeOf l Is RealLiteral
                Dim r = Double.Parse(l.Value, Inv).ToString("R", Inv)
                If Not (r.Contains(".") OrElse r.Contains("E")) Then r &= ".0"
                Return New TExpr(r, TType.Float()) With {.IsConstant = True}
            Case TypeOf l Is MoneyLiteral
                Return New TExpr(Double.Parse(l.Value.TrimStart("$"c), Inv).ToString("R", Inv), New TType("money")) With {.IsConstant = True}
            Case TypeOf l Is BinaryLiteral
                Dim hex = l.Value
                If hex.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then hex = hex.Substring(2)
                If hex.Length Mod 2 = 1 Then hex = "0" & hex
                Return New TExpr("X'" & hex & "'", New TType("varbinary", Math.Max(1, hex.Length \ 2))) With {.IsConstant = True}
            Case TypeOf l Is NullLiteral
                Return New TExpr("NULL", TType.Unknown) With {.IsNullLiteral = True, .IsConstant = True}
            Case TypeOf l Is DefaultLiteral
                Throw New SqlServerError(156, "Incorrect syntax near the keyword 'DEFAULT'.")
            Case TypeOf l Is OdbcLiteral
                Return New TExpr(SqlEngine.Lit(l.Value), TType.DateTimeT())
        End Select
        Throw Unsupported("literal " & l.Value)
    End Function

    Private Function GlobalVar(name As String) As TExpr
        Select Case name.ToUpperInvariant()
            Case "@@IDENTITY"
                Return New TExpr(Param(If(IsNull(Frame.Session.LastIdentity), DBNull.Value, CObj(System.Convert.ToDouble(Frame.Session.LastIdentity)))), New TType("numeric", 0, 38, 0))
            Case "@@ROWCOUNT" : Return New TExpr(Param(Frame.RowCount), TType.Int())
            Case "@@ERROR" : Return New TExpr(Param(CLng(Frame.LastErrorNumber)), TType.Int())
            Case "@@TRANCOUNT" : Return New TExpr(Param(CLng(Frame.State.TranCount)), TType.Int())
            Case "@@VERSION" : Return New TExpr(Param(SqlEngine.VersionText), TType.NVarChar(300))
            ' @@SERVERNAME is the machine name plus a fixed SQLEXPRESS instance name here,
            ' whatever instance is actually meant.
            Case "@@SERVERNAME" : Return New TExpr(Param(Environment.MachineName.ToUpperInvariant() & "\SQLEXPRESS"), TType.NVarChar(128))
            Case "@@SERVICENAME" : Return New TExpr(Param("SQLEXPRESS"), TType.NVarChar(128))
            ' @@SPID is taken from the session state's Id here, not from a server process as in
            ' SQL Server.
            Case "@@SPID" : Return New TExpr(Param(CLng(Frame.State.Id + 50)), New TType("smallint"))
            Case "@@LANGUAGE" : Return New TExpr(Param(Frame.State.Language), TType.NVarChar(128))
            ' @@DATEFIRST is always 7 here, while in SQL Server SET DATEFIRST and the session
            ' language change it.
            Case "@@DATEFIRST" : Return New TExpr("7", New TType("tinyint"))
            ' @@FETCH_STATUS is always -1 here, while SQL Server reports the outcome of the
            ' connection's last cursor FETCH.
            Case "@@FETCH_STATUS" : Return New TExpr("-1", TType.Int())
            Case "@@NESTLEVEL" : Return New TExpr(Param(CLng(Frame.Depth)), TType.Int())
            Case "@@MAX_PRECISION" : Return New TExpr("38", New TType("tinyint"))
            ' @@OPTIONS is a fixed number here, while SQL Server builds it from the session's
            ' current SET options.
            Case "@@OPTIONS" : Return New TExpr("5496", TType.Int())
            ' @@PROCID is always 0 here, while SQL Server gives the object ID of the running
            ' module.
            Case "@@PROCID" : Return New TExpr("0", TType.Int())
        End Select
        Throw Unsupported(name)
    End Function

    Private Function ColumnRef(c As ColumnReferenceExpression, sc As QScope) As TExpr
        If c.ColumnType = ColumnType.Wildcard Then Throw New SqlServerError(102, "Incorrect syntax near '*'.")
        If c.MultiPartIdentifier Is Nothing Then Throw Unsupported("column " & c.ColumnType.ToString())
        Dim ids = c.MultiPartIdentifier.Identifiers
        Dim r = Resolve(ids, sc)
        If r Is Nothing Then
            Dim full = String.Join(".", ids.Select(Function(i) i.Value))
            If ids.Count = 1 Then Throw New SqlServerError(207, "Invalid column name '" & ids(0).Value & "'.")
            Throw New SqlServerError(4104, "The multi-part identifier """ & full & """ could not be bound.")
        End If
        Return r
    End Function

    ''' <summary>Finds a column by its (possibly qualified) name in the scopes; Nothing when not found.</summary>
    Public Function Resolve(ids As IList(Of Identifier), sc As QScope) As TExpr
        Dim colName = ids(ids.Count - 1).Value
        Dim s = sc
        If ids.Count = 1 Then
            While s IsNot Nothing
                Dim found As QSource = Nothing
                Dim col As OutCol = Nothing
                For Each src In s.Sources
                    Dim oc = src.Find(colName)
                    If oc IsNot Nothing Then
                        If found IsNot Nothing Then Throw New SqlServerError(209, "Ambiguous column name '" & colName & "'.")
                        found = src : col = oc
                    End If
                Next
                If found IsNot Nothing Then Return ColExpr(found, col)
                s = s.Parent
            End While
            Return Nothing
        End If
        Dim qual = ids(ids.Count - 2).Value
        While s IsNot Nothing
            For Each src In s.Sources
                If String.Equals(src.ExposedName, qual, StringComparison.OrdinalIgnoreCase) Then
                    Dim oc = src.Find(colName)
                    If oc Is Nothing Then Throw New SqlServerError(207, "Invalid column name '" & colName & "'.")
                    Return ColExpr(src, oc)
                End If
            Next
            s = s.Parent
        End While
        Return Nothing
    End Function

    Private Shared Function ColExpr(src As QSource, oc As OutCol) As TExpr
        Return New TExpr(QI(src.SqlAlias) & "." & QI(oc.SqlName), oc.Type) With {.Column = oc.Column, .Table = oc.Table, .Name = oc.Name}
    End Function

    Private Function Binary(b As BinaryExpression, sc As QScope) As TExpr
        Dim l = Expr(b.FirstExpression, sc), r = Expr(b.SecondExpression, sc)
        Dim lt = l.Type, rt = r.Type
        Dim konst = l.IsConstant AndAlso r.IsConstant
        Select Case b.BinaryExpressionType
            Case BinaryExpressionType.Add, BinaryExpressionType.Concat
                If l.IsNullLiteral OrElse r.IsNullLiteral Then Return New TExpr("NULL", If(l.IsNullLiteral, rt, lt)) With {.IsNullLiteral = True}
                If lt.IsText AndAlso rt.IsText Then
                    Dim len = If(lt.Length = -1 OrElse rt.Length = -1, -1, Math.Min(8000, lt.Length + rt.Length))
                    Return New TExpr("(" & l.Sql & " || " & r.Sql & ")", New TType(If(lt.IsUnicode OrElse rt.IsUnicode, "nvarchar", "varchar"), len)) With {.IsConstant = konst}
                End If
                If lt.IsDateTime AndAlso (rt.IsNumeric OrElse rt.IsText) Then Return New TExpr("ts_dateadd('day', " & CoerceTo(r, TType.Float()) & ", " & l.Sql & ")", lt)
                If rt.IsDateTime AndAlso (lt.IsNumeric OrElse lt.IsText) Then Return New TExpr("ts_dateadd('day', " & CoerceTo(l, TType.Float()) & ", " & r.Sql & ")", rt)
                If lt.IsNumeric AndAlso rt.IsNumeric Then Return New TExpr("(" & l.Sql & " + " & r.Sql & ")", ArithType(lt, rt, "+")) With {.IsConstant = konst}
                If lt.IsNumeric AndAlso rt.IsText Then Return New TExpr("(" & l.Sql & " + ts_numx(" & r.Sql & "))", lt)
                If rt.IsNumeric AndAlso lt.IsText Then Return New TExpr("(ts_numx(" & l.Sql & ") + " & r.Sql & ")", rt)
                Dim t = TType.Higher(lt, rt)
                Return New TExpr("ts_add(" & l.Sql & ", " & r.Sql & ")", t) With {.IsConstant = konst}
            Case BinaryExpressionType.Subtract
                If lt.IsDateTime AndAlso Not rt.IsDateTime Then Return New TExpr("ts_dateadd('day', -(" & CoerceTo(r, TType.Float()) & "), " & l.Sql & ")", lt)
                If lt.IsDateTime AndAlso rt.IsDateTime Then
                    Return New TExpr("ts_dateadd('millisecond', CAST(round((julianday(" & l.Sql & ") - julianday(" & r.Sql & ")) * 86400000) AS INTEGER), '1900-01-01 00:00:00.000')", TType.DateTimeT())
                End If
                Return New TExpr("(" & Num(l) & " - " & Num(r) & ")", ArithType(lt, rt, "-")) With {.IsConstant = konst}
            Case BinaryExpressionType.Multiply
                Return New TExpr("(" & Num(l) & " * " & Num(r) & ")", ArithType(lt, rt, "*")) With {.IsConstant = konst}
            Case BinaryExpressionType.Divide
                Dim t = ArithType(lt, rt, "/")
                Return New TExpr("(" & Num(l) & " / ts_nz(" & Num(r) & "))", t) With {.IsConstant = konst}
            Case BinaryExpressionType.Modulo
                Return New TExpr("(" & Num(l) & " % ts_nz(" & Num(r) & "))", ArithType(lt, rt, "%"))
            Case BinaryExpressionType.BitwiseAnd
                Return New TExpr("(" & Num(l) & " & " & Num(r) & ")", TType.Higher(lt, rt))
            Case BinaryExpressionType.BitwiseOr
                Return New TExpr("(" & Num(l) & " | " & Num(r) & ")", TType.Higher(lt, rt))
            Case BinaryExpressionType.BitwiseXor
                Return New TExpr("((" & Num(l) & " | " & Num(r) & ") - (" & Num(l) & " & " & Num(r) & "))", TType.Higher(lt, rt))
        End Select
        Throw Unsupported("operator " & b.BinaryExpressionType.ToString())
    End Function

    Private Function Num(e As TExpr) As String
        If e.Type.IsText Then Return "ts_numx(" & e.Sql & ")"
        If e.Type.IsDateTime Then Return "ts_conv(" & e.Sql & ", 'datetime', 'float', NULL)"
        Return e.Sql
    End Function

    Private Shared Function ArithType(a As TType, b As TType, op As String) As TType
        If a.IsText Then a = TType.Unknown
        If b.IsText Then b = TType.Unknown
        If a.IsBit Then a = TType.Int()
        If b.IsBit Then b = TType.Int()
        If a.IsUnknown AndAlso b.IsUnknown Then Return TType.Unknown
        If a.IsExact AndAlso b.IsExact Then
            Select Case op
                Case "*"
                    Return New TType("decimal", 0, Math.Min(38, a.Precision + b.Precision + 1), Math.Min(38, a.Scale + b.Scale))
                Case "/"
                    Dim sc = Math.Max(6, a.Scale + b.Precision + 1)
                    Return New TType("decimal", 0, 38, Math.Min(sc, 20))
            End Select
            Return TType.Higher(a, b)
        End If
        If a.IsExact AndAlso b.IsInteger Then
            If op = "/" Then Return New TType("decimal", 0, 38, Math.Max(6, a.Scale + 11))
            Return a
        End If
        If b.IsExact AndAlso a.IsInteger Then
            If op = "/" Then Return New TType("decimal", 0, 38, Math.Max(6, b.Scale + 1))
            Return b
        End If
        Return TType.Higher(a, b)
    End Function

    ''' <summary>CAST and CONVERT (TRY_ variants with tryIt).</summary>
    Public Function Convert(x As TExpr, target As TType, style As TExpr, tryIt As Boolean) As TExpr
        Dim fn = If(tryIt, "ts_tryconv", "ts_conv")
        Dim from = x.Type
        If x.IsNullLiteral Then Return New TExpr("NULL", target) With {.IsNullLiteral = True}
        ' A type written without length in CAST/CONVERT is 30 characters long.
        Return New TExpr(fn & "(" & x.Sql & ", " & SqlEngine.Lit(from.ToSql()) & ", " & SqlEngine.Lit(target.ToSql()) & ", " & If(style Is Nothing, "NULL", style.Sql) & ")", target)
    End Function

    ''' <summary>The type of CAST and CONVERT: a character or binary type written without length is 30 long there.</summary>
    Public Shared Function CastType(dt As DataTypeReference) As TType
        Dim t = TType.FromRef(dt)
        Dim sq = TryCast(dt, SqlDataTypeReference)
        If sq IsNot Nothing AndAlso (sq.Parameters Is Nothing OrElse sq.Parameters.Count = 0) AndAlso (t.IsString OrElse t.IsBinary) AndAlso t.Name <> "text" AndAlso t.Name <> "ntext" AndAlso t.Name <> "image" Then
            t.Length = 30
        End If
        Return t
    End Function

    ''' <summary>The datepart argument of DATEADD, DATEDIFF, DATEPART, DATENAME (written as a bare word).</summary>
    Private Function DatePartArg(e As ScalarExpression) As String
        Dim c = TryCast(e, ColumnReferenceExpression)
        If c IsNot Nothing AndAlso c.MultiPartIdentifier IsNot Nothing AndAlso c.MultiPartIdentifier.Count = 1 Then
            Return Udfs.DatePartName(c.MultiPartIdentifier.Identifiers(0).Value)
        End If
        Dim il = TryCast(e, IdentifierLiteral)
        If il IsNot Nothing Then Return Udfs.DatePartName(il.Value)
        Dim s = TryCast(e, StringLiteral)
        If s IsNot Nothing Then Return Udfs.DatePartName(s.Value)
        Throw New SqlServerError(1023, "Invalid parameter 1 specified for datepart.")
    End Function

    Private Shared Function IsAggregateName(n As String) As Boolean
        Select Case n
            Case "COUNT", "COUNT_BIG", "SUM", "AVG", "MIN", "MAX", "STDEV", "STDEVP", "VAR", "VARP", "STRING_AGG", "CHECKSUM_AGG", "GROUPING"
                Return True
        End Select
        Return False
    End Function

    Private Function OverSql(o As OverClause, sc As QScope) As String
        If o Is Nothing Then Return ""
        Dim parts As New List(Of String)
        If o.Partitions IsNot Nothing AndAlso o.Partitions.Count > 0 Then
            parts.Add("PARTITION BY " & String.Join(", ", o.Partitions.Select(Function(p)
                                                                                 Dim x = Expr(p, sc)
                                                                                 Return x.Sql & If(x.Type.IsText, " COLLATE CI", "")
                                                                             End Function)))
        End If
        If o.OrderByClause IsNot Nothing Then parts.Add(OrderList(o.OrderByClause, sc))
        ' Window frames (ROWS or RANGE) throw as unsupported here, while SQL Server accepts them.
        If o.WindowFrameClause IsNot Nothing Then Throw Unsupported("window frame (ROWS/RANGE)")
        Return " OVER (" & String.Join(" ", parts) & ")"
    End Function

    Private Function OrderList(ob As OrderByClause, sc As QScope) As String
        Return "ORDER BY " & String.Join(", ", ob.OrderByElements.Select(Function(el As ExpressionWithSortOrder)
                                                                             Dim x = Expr(el.Expression, sc)
                                                                             Return x.Sql & If(x.Type.IsText, " COLLATE CI", "") & If(el.SortOrder = SortOrder.Descending, " DESC", "")
                                                                         End Function))
    End Function

    Private Function FuncCall(f As FunctionCall, sc As QScope) As TExpr
        If f.CallTarget IsNot Nothing Then Throw Unsupported("method call " & f.FunctionName.Value)
        Dim name = f.FunctionName.Value.ToUpperInvariant()
        Dim ps = f.Parameters
        Dim A = Function(i As Integer) Expr(ps(i), sc)
        Dim argc = If(ps Is Nothing, 0, ps.Count)
        Dim need = Sub(n As Integer)
                       If argc <> n Then Throw New SqlServerError(174, "The " & f.FunctionName.Value.ToLowerInvariant() & " function requires " & n & " argument(s).")
                   End Sub
        Dim needRange = Sub(lo As Integer, hi As Integer)
                            If argc < lo OrElse argc > hi Then Throw New SqlServerError(174, "The " & f.FunctionName.Value.ToLowerInvariant() & " function requires " & lo & " to " & hi & " arguments.")
                        End Sub

        If IsAggregateName(name) Then Return Aggregate(f, name, sc)
        Select Case name
            Case "ROW_NUMBER" : Return New TExpr("row_number()" & OverSql(f.OverClause, sc), TType.BigInt())
            Case "RANK" : Return New TExpr("rank()" & OverSql(f.OverClause, sc), TType.BigInt())
            Case "DENSE_RANK" : Return New TExpr("dense_rank()" & OverSql(f.OverClause, sc), TType.BigInt())
            Case "NTILE" : Return New TExpr("ntile(" & A(0).Sql & ")" & OverSql(f.OverClause, sc), TType.BigInt())
            Case "LAG", "LEAD", "FIRST_VALUE", "LAST_VALUE"
                Dim x = A(0)
                Dim rest = String.Concat(Enumerable.Range(1, argc - 1).Select(Function(i) ", " & A(i).Sql))
                Return New TExpr(name.ToLowerInvariant() & "(" & x.Sql & rest & ")" & OverSql(f.OverClause, sc), x.Type)
            Case "ISNULL"
                need(2)
                Dim a0 = A(0), a1 = A(1)
                Dim t = If(a0.Type.IsUnknown, a1.Type, a0.Type)
                Return New TExpr("coalesce(" & a0.Sql & ", " & CoerceTo(a1, t) & ")", t)
            Case "LEN"
                need(1)
                Return New TExpr("ts_len(" & AsText(A(0)) & ")", TType.Int())
            Case "DATALENGTH"
                need(1)
                Dim x = A(0)
                Return New TExpr("ts_datalength(" & x.Sql & ", " & SqlEngine.Lit(x.Type.ToSql()) & ")", TType.Int())
            Case "CHARINDEX"
                needRange(2, 3)
                Return New TExpr("ts_charindex(" & AsText(A(0)) & ", " & AsText(A(1)) & ", " & If(argc > 2, A(2).Sql, "NULL") & ")", TType.Int())
            Case "PATINDEX"
                need(2)
                Return New TExpr("ts_patindex(" & AsText(A(0)) & ", " & AsText(A(1)) & ")", TType.Int())
            Case "SUBSTRING"
                need(3)
                Dim x = A(0)
                If x.Type.IsBinary Then Return New TExpr("ts_substring(" & x.Sql & ", " & A(1).Sql & ", " & A(2).Sql & ")", x.Type)
                Return New TExpr("ts_substring(" & AsText(x) & ", " & A(1).Sql & ", " & A(2).Sql & ")", StrResult(x))
            Case "REPLACE"
                need(3)
                Dim x = A(0)
                Return New TExpr("ts_replace(" & AsText(x) & ", " & AsText(A(1)) & ", " & AsText(A(2)) & ")", StrResult(x))
            Case "UPPER", "LOWER", "LTRIM", "RTRIM", "REVERSE"
                need(1)
                Dim x = A(0)
                Return New TExpr("ts_" & name.ToLowerInvariant() & "(" & AsText(x) & ")", StrResult(x))
            Case "TRIM"
                Dim x = A(argc - 1)
                If argc = 2 Then Return New TExpr("ts_trim(" & AsText(A(0)) & ", " & AsText(x) & ")", StrResult(x))
                Return New TExpr("ts_trim(" & AsText(x) & ")", StrResult(x))
            Case "REPLICATE"
                need(2)
                Dim x = A(0)
                Return New TExpr("ts_replicate(" & AsText(x) & ", " & A(1).Sql & ")", New TType(If(x.Type.IsUnicode, "nvarchar", "varchar"), -1))
            Case "SPACE"
                need(1)
                Return New TExpr("ts_space(" & A(0).Sql & ")", TType.VarChar(8000))
            Case "STUFF"
                need(4)
                Dim x = A(0)
                Return New TExpr("ts_stuff(" & AsText(x) & ", " & A(1).Sql & ", " & A(2).Sql & ", " & AsText(A(3)) & ")", StrResult(x))
            Case "QUOTENAME"
                needRange(1, 2)
                Return New TExpr("ts_quotename(" & AsText(A(0)) & ", " & If(argc > 1, A(1).Sql, "NULL") & ")", TType.NVarChar(258))
            Case "STR"
                needRange(1, 3)
                Return New TExpr("ts_strfn(" & Num(A(0)) & ", " & If(argc > 1, A(1).Sql, "NULL") & ", " & If(argc > 2, A(2).Sql, "NULL") & ")", TType.VarChar(8000))
            Case "CHAR"
                need(1)
                Return New TExpr("ts_char(" & A(0).Sql & ")", New TType("char", 1))
            Case "NCHAR"
                need(1)
                Return New TExpr("ts_nchar(" & A(0).Sql & ")", New TType("nchar", 1))
            Case "ASCII", "UNICODE"
                need(1)
                Return New TExpr("ts_" & name.ToLowerInvariant() & "(" & AsText(A(0)) & ")", TType.Int())
            Case "CONCAT"
                If argc < 2 Then Throw New SqlServerError(189, "The concat function requires 2 to 254 arguments.")
                Dim xs = Enumerable.Range(0, argc).Select(Function(i) A(i)).ToList()
                Dim uni = xs.Any(Function(x) x.Type.IsUnicode)
                Return New TExpr("ts_concat(" & String.Join(", ", xs.Select(Function(x) AsText(x))) & ")", New TType(If(uni, "nvarchar", "varchar"), -1))
            Case "CONCAT_WS"
                Dim xs = Enumerable.Range(0, argc).Select(Function(i) A(i)).ToList()
                Return New TExpr("ts_concat_ws(" & String.Join(", ", xs.Select(Function(x) AsText(x))) & ")", TType.NVarChar(-1))
            Case "FORMAT"
                needRange(2, 3)
                Dim x = A(0)
                Return New TExpr("ts_format(" & x.Sql & ", " & A(1).Sql & ", " & If(argc > 2, A(2).Sql, "NULL") & ", " & SqlEngine.Lit(x.Type.ToSql()) & ")", TType.NVarChar(4000))
            Case "ISNUMERIC"
                need(1)
                Return New TExpr("ts_isnumeric(" & A(0).Sql & ")", TType.Int())
            Case "ISDATE"
                need(1)
                Dim x = A(0)
                If x.Type.IsDateTime Then Return New TExpr("(" & x.Sql & " IS NOT NULL)", TType.Int())
                Return New TExpr("ts_isdate(" & x.Sql & ")", TType.Int())
            Case "GETDATE", "CURRENT_TIMESTAMP"
                Return New TExpr("ts_getdate()", TType.DateTimeT())
            Case "SYSDATETIME", "SYSDATETIMEOFFSET"
                ' SYSDATETIMEOFFSET shares SYSDATETIME's translation and is typed datetime2 with
                ' no offset, while SQL Server returns a datetimeoffset.
                Return New TExpr("ts_getdate()", New TType("datetime2"))
            Case "GETUTCDATE", "SYSUTCDATETIME"
                ' SYSUTCDATETIME is typed datetime here, while SQL Server returns datetime2.
                Return New TExpr("ts_getutcdate()", TType.DateTimeT())
            Case "NEWID", "NEWSEQUENTIALID"
                ' NEWSEQUENTIALID shares NEWID's translation here, so its values are not generated
                ' in increasing order as SQL Server's are.
                Return New TExpr("ts_newid()", New TType("uniqueidentifier"))
            Case "RAND"
                Return New TExpr("ts_rand(" & If(argc > 0, A(0).Sql, "NULL") & ")", TType.Float())
            Case "DATEDIFF", "DATEDIFF_BIG"
                need(3)
                Dim p = DatePartArg(ps(0))
                Return New TExpr("ts_datediff(" & SqlEngine.Lit(p) & ", " & A(1).Sql & ", " & A(2).Sql & ")", If(name = "DATEDIFF", TType.Int(), TType.BigInt()))
            Case "DATEADD"
                need(3)
                Dim p = DatePartArg(ps(0))
                Dim d = A(2)
                Dim t = If(d.Type.IsDateTime, d.Type, TType.DateTimeT())
                Dim r = "ts_dateadd(" & SqlEngine.Lit(p) & ", " & A(1).Sql & ", " & d.Sql & ")"
                If t.Name = "date" Then r = "ts_conv(" & r & ", 'datetime', 'date', NULL)"
                Return New TExpr(r, t)
            Case "DATEPART"
                need(2)
                Return New TExpr("ts_datepart(" & SqlEngine.Lit(DatePartArg(ps(0))) & ", " & A(1).Sql & ")", TType.Int())
            Case "DATENAME"
                need(2)
                Return New TExpr("ts_datename(" & SqlEngine.Lit(DatePartArg(ps(0))) & ", " & A(1).Sql & ")", TType.NVarChar(30))
            Case "YEAR", "MONTH", "DAY"
                need(1)
                Return New TExpr("ts_datepart(" & SqlEngine.Lit(name.ToLowerInvariant()) & ", " & A(0).Sql & ")", TType.Int())
            Case "EOMONTH"
                needRange(1, 2)
                Return New TExpr("ts_eomonth(" & A(0).Sql & ", " & If(argc > 1, A(1).Sql, "NULL") & ")", New TType("date"))
            Case "DATEFROMPARTS"
                need(3)
                Return New TExpr("ts_datefromparts(" & A(0).Sql & ", " & A(1).Sql & ", " & A(2).Sql & ")", New TType("date"))
            Case "DATETIMEFROMPARTS"
                need(7)
                Return New TExpr("ts_datetimefromparts(" & String.Join(", ", Enumerable.Range(0, 7).Select(Function(i) A(i).Sql)) & ")", TType.DateTimeT())
            Case "ABS"
                need(1)
                Dim x = A(0)
                Return New TExpr("ts_abs(" & Num(x) & ")", If(x.Type.IsText, TType.Float(), x.Type))
            Case "ROUND"
                needRange(2, 3)
                Dim x = A(0)
                Return New TExpr("ts_round(" & Num(x) & ", " & A(1).Sql & ", " & If(argc > 2, A(2).Sql, "NULL") & ")", If(x.Type.IsText OrElse x.Type.IsUnknown, TType.Float(), x.Type))
            Case "CEILING", "FLOOR"
                need(1)
                Dim x = A(0)
                Dim t = If(x.Type.IsExact, New TType("decimal", 0, x.Type.Precision, 0), If(x.Type.IsText OrElse x.Type.IsUnknown, TType.Float(), x.Type))
                Return New TExpr("ts_" & name.ToLowerInvariant() & "(" & Num(x) & ")", t)
            Case "POWER"
                need(2)
                Dim x = A(0)
                Return New TExpr("ts_power(" & Num(x) & ", " & Num(A(1)) & ")", If(x.Type.IsNumeric, x.Type, TType.Float()))
            Case "SQRT", "SQUARE", "LOG10", "EXP", "SIN", "COS", "TAN", "ATAN"
                need(1)
                Return New TExpr("ts_" & name.ToLowerInvariant() & "(" & Num(A(0)) & ")", TType.Float())
            Case "LOG"
                needRange(1, 2)
                Return New TExpr("ts_log(" & Num(A(0)) & If(argc > 1, ", " & Num(A(1)), "") & ")", TType.Float())
            Case "SIGN"
                need(1)
                Dim x = A(0)
                Return New TExpr("ts_sign(" & Num(x) & ")", x.Type)
            Case "PI"
                Return New TExpr(Math.PI.ToString("R", Inv), TType.Float())
            Case "CHOOSE"
                Dim xs = Enumerable.Range(0, argc).Select(Function(i) A(i)).ToList()
                Dim t = TType.Unknown
                For i = 1 To xs.Count - 1
                    t = TType.Higher(t, xs(i).Type)
                Next
                Return New TExpr("ts_choose(" & String.Join(", ", xs.Select(Function(x) x.Sql)) & ")", t)
            Case "OBJECT_ID"
                needRange(1, 2)
                Dim x = A(0)
                Dim tp = If(argc > 1, A(1).Sql, "NULL")
                Return New TExpr("ts_object_id(" & x.Sql & ", " & tp & ")", TType.Int())
            Case "OBJECT_NAME"
                needRange(1, 2)
                ' OBJECT_NAME ignores its second argument (a database ID) here and looks up only
                ' the first.
                Return New TExpr("ts_object_name(" & A(0).Sql & ")", TType.NVarChar(128))
            Case "COL_LENGTH"
                need(2)
                Return New TExpr("ts_col_length(" & A(0).Sql & ", " & A(1).Sql & ")", New TType("smallint"))
            Case "IDENT_CURRENT"
                need(1)
                Return New TExpr("ts_ident_current(" & A(0).Sql & ")", New TType("numeric", 0, 38, 0))
            Case "IDENT_SEED", "IDENT_INCR"
                need(1)
                ' IDENT_SEED and IDENT_INCR are always 1 here and never read the named table,
                ' while SQL Server gives that table's identity seed or increment and NULL for a
                ' table without an identity column.
                Return New TExpr("1", New TType("numeric", 0, 38, 0))
            Case "SCOPE_IDENTITY"
                Return New TExpr(Param(If(IsNull(Frame.ScopeIdentity), DBNull.Value, CObj(System.Convert.ToDouble(Frame.ScopeIdentity)))), New TType("numeric", 0, 38, 0))
            Case "DB_NAME"
                If argc > 0 Then Return New TExpr("ts_db_name(" & A(0).Sql & ")", TType.NVarChar(128))
                Return New TExpr(Param(Cat.Name), TType.NVarChar(128))
            Case "DB_ID"
                If argc > 0 Then Return New TExpr("ts_db_id(" & AsText(A(0)) & ")", New TType("smallint"))
                Return New TExpr(Param(CLng(Eng.DatabaseId(Cat.Name))), New TType("smallint"))
            ' SCHEMA_NAME is always 'dbo' here and ignores any schema ID argument, while SQL
            ' Server looks up the schema with that ID.
            Case "SCHEMA_NAME" : Return New TExpr("'dbo'", TType.NVarChar(128))
            ' SCHEMA_ID is always 1 here and ignores any schema name argument.
            Case "SCHEMA_ID" : Return New TExpr("1", TType.Int())
            ' USER_NAME and CURRENT_USER are always 'dbo' here, and any user ID argument is
            ' ignored.
            Case "USER_NAME", "CURRENT_USER" : Return New TExpr("'dbo'", TType.NVarChar(128))
            Case "SUSER_SNAME", "SUSER_NAME", "SYSTEM_USER", "ORIGINAL_LOGIN"
                Return New TExpr(Param(Frame.Session.Login), TType.NVarChar(128))
            Case "HOST_NAME" : Return New TExpr(Param(Environment.MachineName), TType.NVarChar(128))
            ' APP_NAME is an empty string here, while SQL Server returns the application name the
            ' client connection set.
            Case "APP_NAME" : Return New TExpr("''", TType.NVarChar(128))
            ' These are always 1 here without checking any membership or access, while SQL Server
            ' can return 0 or NULL.
            Case "IS_MEMBER", "IS_SRVROLEMEMBER", "HAS_DBACCESS" : Return New TExpr("1", TType.Int())
            Case "SERVERPROPERTY"
                need(1)
                Return New TExpr(Param(Eng.ServerProperty(Frame, ps(0))), TType.NVarChar(128))
            Case "ERROR_MESSAGE" : Return New TExpr(Param(If(Frame.CaughtError Is Nothing, DBNull.Value, CObj(Frame.CaughtError.Message))), TType.NVarChar(4000))
            Case "ERROR_NUMBER" : Return New TExpr(Param(If(Frame.CaughtError Is Nothing, DBNull.Value, CObj(CLng(Frame.CaughtError.Number)))), TType.Int())
            Case "ERROR_SEVERITY" : Return New TExpr(Param(If(Frame.CaughtError Is Nothing, DBNull.Value, CObj(CLng(Frame.CaughtError.Severity)))), TType.Int())
            ' ERROR_STATE is 1 for every caught error here, while SQL Server returns the state the
            ' error was raised with.
            Case "ERROR_STATE" : Return New TExpr(Param(If(Frame.CaughtError Is Nothing, DBNull.Value, CObj(1L))), TType.Int())
            ' ERROR_LINE is 1 for every caught error here, while SQL Server returns the line where
            ' the error occurred.
            Case "ERROR_LINE" : Return New TExpr(Param(If(Frame.CaughtError Is Nothing, DBNull.Value, CObj(1L))), TType.Int())
            ' ERROR_PROCEDURE is always NULL here, even when the error came from a procedure or
            ' trigger.
            Case "ERROR_PROCEDURE" : Return New TExpr("NULL", TType.NVarChar(128))
            ' XACT_STATE is always 0 here, even inside a transaction, where SQL Server returns 1,
            ' or -1 when the transaction cannot be committed.
            Case "XACT_STATE" : Return New TExpr("0", New TType("smallint"))
            Case "CHECKSUM", "BINARY_CHECKSUM"
                ' CHECKSUM and BINARY_CHECKSUM add the lengths of their arguments' values here
                ' rather than hashing them, so ('ab') and ('cd') give the same result, while SQL
                ' Server computes a hash over the values.
                Return New TExpr("(" & String.Join(" + ", Enumerable.Range(0, argc).Select(Function(i) "length(coalesce(" & A(i).Sql & ", ''))")) & ")", TType.Int())
        End Select
        Throw New SqlServerError(195, "'" & f.FunctionName.Value & "' is not a recognized built-in function name.")
    End Function

    Private Function Aggregate(f As FunctionCall, name As String, sc As QScope) As TExpr
        Dim distinct = If(f.UniqueRowFilter = UniqueRowFilter.Distinct, "DISTINCT ", "")
        Dim over = OverSql(f.OverClause, sc)
        Dim ps = f.Parameters
        Select Case name
            Case "COUNT", "COUNT_BIG"
                Dim t = If(name = "COUNT", TType.Int(), TType.BigInt())
                Dim c = TryCast(ps(0), ColumnReferenceExpression)
                If c IsNot Nothing AndAlso c.ColumnType = ColumnType.Wildcard Then Return New TExpr("count(*)" & over, t)
                Dim x = Expr(ps(0), sc)
                Return New TExpr("count(" & distinct & x.Sql & If(distinct <> "" AndAlso x.Type.IsText, " COLLATE CI", "") & ")" & over, t)
            Case "SUM", "AVG"
                Dim x = Expr(ps(0), sc)
                Dim t = x.Type
                If t.IsText Then Throw New SqlServerError(8117, "Operand data type " & t.Name & " is invalid for " & name.ToLowerInvariant() & " operator.")
                If t.IsBit Then Throw New SqlServerError(8117, "Operand data type bit is invalid for " & name.ToLowerInvariant() & " operator.")
                If t.Name = "tinyint" OrElse t.Name = "smallint" Then t = TType.Int()
                If t.IsExact Then t = New TType("decimal", 0, 38, If(name = "AVG", Math.Max(6, t.Scale), t.Scale))
                If t.Name = "real" Then t = TType.Float()
                Dim s = If(name = "SUM", "sum", "avg") & "(" & distinct & x.Sql & ")" & over
                If name = "AVG" AndAlso t.IsInteger Then s = "CAST(" & s & " AS INTEGER)"
                Return New TExpr(s, t)
            Case "MIN", "MAX"
                Dim x = Expr(ps(0), sc)
                Return New TExpr(name.ToLowerInvariant() & "(" & x.Sql & If(x.Type.IsText AndAlso x.Column Is Nothing, " COLLATE CI", "") & ")" & over, x.Type)
            Case "STDEV", "STDEVP", "VAR", "VARP"
                Dim x = Expr(ps(0), sc)
                Return New TExpr("ts_" & name.ToLowerInvariant() & "(" & distinct & Num(x) & ")" & over, TType.Float())
            Case "STRING_AGG"
                Dim x = Expr(ps(0), sc)
                Dim sep = Expr(ps(1), sc)
                Dim ord = ""
                If f.WithinGroupClause IsNot Nothing AndAlso f.WithinGroupClause.OrderByClause IsNot Nothing Then ord = " " & OrderList(f.WithinGroupClause.OrderByClause, sc)
                Return New TExpr("group_concat(" & AsText(x) & ", " & AsText(sep) & ord & ")" & over, New TType(If(x.Type.IsUnicode, "nvarchar", "varchar"), -1))
            Case "CHECKSUM_AGG"
                Dim x = Expr(ps(0), sc)
                ' CHECKSUM_AGG is a plain SUM of the values here, while SQL Server computes a
                ' checksum over them.
                Return New TExpr("sum(" & x.Sql & ")" & over, TType.Int())
            Case "GROUPING"
                ' GROUPING is always 0 here, while SQL Server returns 1 on rows that ROLLUP, CUBE
                ' or GROUPING SETS aggregated; those groupings throw as unsupported in GROUP BY
                ' anyway.
                Return New TExpr("0", New TType("tinyint"))
        End Select
        Throw Unsupported(name)
    End Function

    ' ---- predicates -----------------------------------------------------------------------------

    Public Function Pred(b As BooleanExpression, sc As QScope) As String
        Select Case True
            Case TypeOf b Is BooleanComparisonExpression
                Dim c = DirectCast(b, BooleanComparisonExpression)
                Return Compare(Expr(c.FirstExpression, sc), Expr(c.SecondExpression, sc), CompareOp(c.ComparisonType))
            Case TypeOf b Is BooleanBinaryExpression
                Dim c = DirectCast(b, BooleanBinaryExpression)
                Return "(" & Pred(c.FirstExpression, sc) & If(c.BinaryExpressionType = BooleanBinaryExpressionType.And, " AND ", " OR ") & Pred(c.SecondExpression, sc) & ")"
            Case TypeOf b Is BooleanNotExpression
                Return "(NOT " & Pred(DirectCast(b, BooleanNotExpression).Expression, sc) & ")"
            Case TypeOf b Is BooleanParenthesisExpression
                Return "(" & Pred(DirectCast(b, BooleanParenthesisExpression).Expression, sc) & ")"
            Case TypeOf b Is BooleanIsNullExpression
                Dim c = DirectCast(b, BooleanIsNullExpression)
                Return "(" & Expr(c.Expression, sc).Sql & If(c.IsNot, " IS NOT NULL)", " IS NULL)")
            Case TypeOf b Is InPredicate
                Dim c = DirectCast(b, InPredicate)
                Dim x = Expr(c.Expression, sc)
                Dim notS = If(c.NotDefined, " NOT IN ", " IN ")
                If c.Subquery IsNot Nothing Then
                    Dim q = Query(c.Subquery.QueryExpression, sc, False)
                    If q.Columns.Count <> 1 Then Throw New SqlServerError(116, "Only one expression can be specified in the select list when the subquery is not introduced with EXISTS.")
                    Dim t = TType.Higher(x.Type, q.Columns(0).Type)
                    Dim inner = q.Sql
                    If Not SameFamily(t, q.Columns(0).Type) Then
                        Dim a = NewAlias()
                        inner = "SELECT " & CoerceTo(New TExpr(QI(a) & "." & QI(q.Columns(0).SqlName), q.Columns(0).Type), t) & " FROM (" & q.Sql & ") AS " & QI(a)
                    End If
                    Return "(" & CoerceTo(x, t) & If(t.IsText, " COLLATE CI", "") & notS & "(" & inner & "))"
                End If
                Dim vals = c.Values.Select(Function(v) Expr(v, sc)).ToList()
                Dim tt = x.Type
                For Each v In vals
                    tt = TType.Higher(tt, v.Type)
                Next
                Return "(" & CoerceTo(x, tt) & If(tt.IsText OrElse tt.IsUnknown, " COLLATE CI", "") & notS & "(" & String.Join(", ", vals.Select(Function(v) CoerceTo(v, tt))) & "))"
            Case TypeOf b Is LikePredicate
                Dim c = DirectCast(b, LikePredicate)
                Dim x = Expr(c.FirstExpression, sc), p = Expr(c.SecondExpression, sc)
                Dim s = "ts_like(" & AsText(x) & ", " & AsText(p) & If(c.EscapeExpression IsNot Nothing, ", " & Expr(c.EscapeExpression, sc).Sql, "") & ")"
                Return If(c.NotDefined, "(NOT " & s & ")", s)
            Case TypeOf b Is BooleanTernaryExpression
                Dim c = DirectCast(b, BooleanTernaryExpression)
                Dim x = Expr(c.FirstExpression, sc), lo = Expr(c.SecondExpression, sc), hi = Expr(c.ThirdExpression, sc)
                Dim t = TType.Higher(TType.Higher(x.Type, lo.Type), hi.Type)
                Dim coll = If(t.IsText, " COLLATE CI", "")
                Return "(" & CoerceTo(x, t) & coll & If(c.TernaryExpressionType = BooleanTernaryExpressionType.NotBetween, " NOT BETWEEN ", " BETWEEN ") & CoerceTo(lo, t) & " AND " & CoerceTo(hi, t) & ")"
            Case TypeOf b Is ExistsPredicate
                Dim q = Query(DirectCast(b, ExistsPredicate).Subquery.QueryExpression, sc, False)
                Return "(EXISTS (" & q.Sql & "))"
            Case TypeOf b Is SubqueryComparisonPredicate
                Dim c = DirectCast(b, SubqueryComparisonPredicate)
                Dim x = Expr(c.Expression, sc)
                Dim q = Query(c.Subquery.QueryExpression, sc, False)
                Dim a = NewAlias()
                Dim col = New TExpr(QI(a) & "." & QI(q.Columns(0).SqlName), q.Columns(0).Type)
                Dim cmp = Compare(x, col, CompareOp(c.ComparisonType))
                If c.SubqueryComparisonPredicateType = SubqueryComparisonPredicateType.All Then
                    Return "(NOT EXISTS (SELECT 1 FROM (" & q.Sql & ") AS " & QI(a) & " WHERE NOT coalesce(" & cmp & ", 0)))"
                End If
                Return "(EXISTS (SELECT 1 FROM (" & q.Sql & ") AS " & QI(a) & " WHERE " & cmp & "))"
        End Select
        Throw Unsupported(b.GetType().Name)
    End Function

    Private Shared Function SameFamily(a As TType, b As TType) As Boolean
        If a.IsUnknown OrElse b.IsUnknown Then Return True
        If a.IsText AndAlso b.IsText Then Return True
        If a.IsDateTime AndAlso b.IsDateTime Then Return True
        If a.IsNumeric AndAlso b.IsNumeric Then Return True
        Return a.Name = b.Name
    End Function

    Private Shared Function CompareOp(t As BooleanComparisonType) As String
        Select Case t
            Case BooleanComparisonType.Equals : Return "="
            Case BooleanComparisonType.GreaterThan : Return ">"
            Case BooleanComparisonType.LessThan : Return "<"
            Case BooleanComparisonType.GreaterThanOrEqualTo, BooleanComparisonType.NotLessThan : Return ">="
            Case BooleanComparisonType.LessThanOrEqualTo, BooleanComparisonType.NotGreaterThan : Return "<="
            Case BooleanComparisonType.NotEqualToBrackets, BooleanComparisonType.NotEqualToExclamation : Return "<>"
            Case BooleanComparisonType.IsDistinctFrom : Return "IS NOT"
            Case BooleanComparisonType.IsNotDistinctFrom : Return "IS"
        End Select
        Throw Unsupported("comparison " & t.ToString())
    End Function

    ' ---- queries --------------------------------------------------------------------------------

    ''' <summary>Adds WITH clauses (common table expressions) to the scope; returns the SQLite WITH prefix.</summary>
    Public Function Ctes(w As WithCtesAndXmlNamespaces, sc As QScope) As String
        If w Is Nothing OrElse w.CommonTableExpressions Is Nothing OrElse w.CommonTableExpressions.Count = 0 Then Return ""
        Dim parts As New List(Of String)
        For Each cte As CommonTableExpression In w.CommonTableExpressions
            Dim info As New CteInfo With {.Name = cte.ExpressionName.Value, .SqlName = "cte_" & cte.ExpressionName.Value}
            ' The anchor part gives the columns of a recursive CTE before the recursive part is read.
            Dim anchor = cte.QueryExpression
            While TypeOf anchor Is BinaryQueryExpression
                anchor = DirectCast(anchor, BinaryQueryExpression).FirstQueryExpression
            End While
            Dim aq = Query(anchor, sc, False)
            SetCteColumns(info, cte, aq)
            sc.Ctes(info.Name) = info
            Dim fq = Query(cte.QueryExpression, sc, False)
            SetCteColumns(info, cte, fq)
            parts.Add(QI(info.SqlName) & "(" & String.Join(", ", info.Columns.Select(Function(c) QI(c.SqlName))) & ") AS (" & fq.Sql & ")")
        Next
        Return "WITH RECURSIVE " & String.Join(", ", parts) & " "
    End Function

    Private Sub SetCteColumns(info As CteInfo, cte As CommonTableExpression, q As TQuery)
        info.Columns.Clear()
        For i = 0 To q.Columns.Count - 1
            Dim name = q.Columns(i).Name
            If cte.Columns IsNot Nothing AndAlso cte.Columns.Count > i Then name = cte.Columns(i).Value
            info.Columns.Add(New OutCol With {.Name = name, .Type = q.Columns(i).Type, .SqlName = "_c" & (i + 1)})
        Next
    End Sub

    ''' <summary>Translates a query. topLevel: the statement's own query (its ORDER BY and names go to the client).</summary>
    Public Function Query(q As QueryExpression, outer As QScope, topLevel As Boolean) As TQuery
        ' FOR XML and FOR JSON clauses throw as unsupported here, while SQL Server formats the
        ' result as XML or JSON.
        If q.ForClause IsNot Nothing Then
            Dim kind = q.ForClause.GetType().Name.Replace("ForClause", "").ToUpperInvariant()
            Throw Unsupported("FOR " & If(kind = "", "XML", kind))
        End If
        Select Case True
            Case TypeOf q Is QuerySpecification
                Return Spec(DirectCast(q, QuerySpecification), outer)
            Case TypeOf q Is QueryParenthesisExpression
                Dim inner = Query(DirectCast(q, QueryParenthesisExpression).QueryExpression, outer, topLevel)
                If q.OrderByClause IsNot Nothing OrElse q.OffsetClause IsNot Nothing Then
                    Return Wrap(inner, q)
                End If
                Return inner
            Case TypeOf q Is BinaryQueryExpression
                Dim b = DirectCast(q, BinaryQueryExpression)
                Dim l = Query(b.FirstQueryExpression, outer, False)
                Dim r = Query(b.SecondQueryExpression, outer, False)
                If l.Columns.Count <> r.Columns.Count Then
                    Throw New SqlServerError(205, "All queries combined using a UNION, INTERSECT or EXCEPT operator must have an equal number of expressions in their target lists.")
                End If
                Dim op As String
                Select Case b.BinaryQueryExpressionType
                    Case BinaryQueryExpressionType.Union : op = If(b.All, " UNION ALL ", " UNION ")
                    Case BinaryQueryExpressionType.Except : op = " EXCEPT "
                    Case Else : op = " INTERSECT "
                End Select
                Dim res As New TQuery
                For i = 0 To l.Columns.Count - 1
                    res.Columns.Add(New OutCol With {.Name = l.Columns(i).Name, .SqlName = l.Columns(i).SqlName, .Type = TType.Higher(l.Columns(i).Type, r.Columns(i).Type), .Column = l.Columns(i).Column})
                Next
                ' SQLite names a compound's columns after the first part; the second part's aliases must not matter.
                Dim rs = Member(r)
                If r.IsCompound AndAlso rs = r.Sql Then rs = "SELECT * FROM (" & r.Sql & ")"
                Dim sql = Converted(l, res, Member(l)) & op & Converted(r, res, rs)
                If b.OrderByClause IsNot Nothing OrElse b.OffsetClause IsNot Nothing Then
                    ' SQLite cannot match an ORDER BY term with COLLATE to the columns of a compound whose
                    ' members group ("no such column"), so the compound is ordered as a subquery.
                    sql = "SELECT * FROM (" & sql & ")" & CompoundOrder(b, res)
                End If
                res.Sql = sql
                res.IsCompound = True
                Return res
        End Select
        Throw Unsupported(q.GetType().Name)
    End Function

    ''' <summary>
    ''' A member of a compound whose columns SQL Server converts to the compound's types (the type of
    ''' higher precedence), so that 8801 and '8801' are one value there; sql as it is when none changes.
    ''' </summary>
    Private Function Converted(q As TQuery, res As TQuery, sql As String) As String
        Dim cols = q.Columns.Select(Function(c, i) CoerceTo(New TExpr(QI(c.SqlName), c.Type), res.Columns(i).Type)).ToList()
        If cols.Select(Function(c, i) c = QI(q.Columns(i).SqlName)).All(Function(same) same) Then Return sql
        Return "SELECT " & String.Join(", ", cols.Select(Function(c, i) c & If(res.Columns(i).Type.IsText, " COLLATE CI", "") & " AS " & QI(q.Columns(i).SqlName))) & " FROM (" & sql & ")"
    End Function

    Private Shared Function Member(q As TQuery) As String
        If q.Sql.Contains(" ORDER BY ") OrElse q.Sql.Contains(" LIMIT ") OrElse q.Sql.StartsWith("WITH") Then
            Return "SELECT * FROM (" & q.Sql & ")"
        End If
        Return q.Sql
    End Function

    Private Function Wrap(inner As TQuery, q As QueryExpression) As TQuery
        Dim res As New TQuery With {.Columns = inner.Columns}
        res.Sql = "SELECT * FROM (" & inner.Sql & ")" & CompoundOrder(q, res)
        Return res
    End Function

    ''' <summary>ORDER BY / OFFSET of a UNION: items name or number the result's columns.</summary>
    Private Function CompoundOrder(q As QueryExpression, res As TQuery) As String
        Dim sb As New StringBuilder()
        If q.OrderByClause IsNot Nothing Then
            Dim items As New List(Of String)
            For Each el As ExpressionWithSortOrder In q.OrderByClause.OrderByElements
                Dim idx = -1
                Dim il = TryCast(el.Expression, IntegerLiteral)
                If il IsNot Nothing Then
                    idx = CInt(il.Value) - 1
                Else
                    Dim c = TryCast(el.Expression, ColumnReferenceExpression)
                    If c IsNot Nothing AndAlso c.MultiPartIdentifier IsNot Nothing Then
                        Dim nm = c.MultiPartIdentifier.Identifiers.Last().Value
                        idx = res.Columns.FindIndex(Function(o) String.Equals(o.Name, nm, StringComparison.OrdinalIgnoreCase))
                        ' Also the column that a first-query item aliases.
                        If idx < 0 Then idx = res.Columns.FindIndex(Function(o) o.Column IsNot Nothing AndAlso String.Equals(o.Column.Name, nm, StringComparison.OrdinalIgnoreCase))
                    End If
                End If
                If idx < 0 OrElse idx >= res.Columns.Count Then
                    Throw New SqlServerError(104, "ORDER BY items must appear in the select list if the statement contains a UNION, INTERSECT or EXCEPT operator.")
                End If
                Dim oc = res.Columns(idx)
                items.Add(QI(oc.SqlName) & If(oc.Type.IsText OrElse oc.Type.IsUnknown, " COLLATE CI", "") & If(el.SortOrder = SortOrder.Descending, " DESC", ""))
            Next
            sb.Append(" ORDER BY ").Append(String.Join(", ", items))
        End If
        If q.OffsetClause IsNot Nothing Then
            Dim sc As New QScope(Nothing)
            sb.Append(" LIMIT ").Append(If(q.OffsetClause.FetchExpression Is Nothing, "-1", Expr(q.OffsetClause.FetchExpression, sc).Sql))
            sb.Append(" OFFSET ").Append(Expr(q.OffsetClause.OffsetExpression, sc).Sql)
        End If
        Return sb.ToString()
    End Function

    Private Function Spec(qs As QuerySpecification, outer As QScope) As TQuery
        Dim sc As New QScope(outer)
        Dim res As New TQuery
        Dim fromSql As String = Nothing
        If qs.FromClause IsNot Nothing Then
            Dim parts As New List(Of String)
            For Each tr In qs.FromClause.TableReferences
                parts.Add(TableRef(tr, sc))
            Next
            fromSql = String.Join(", ", parts)
            If sc.Sources.Count = 1 AndAlso sc.Sources(0).Table IsNot Nothing AndAlso qs.FromClause.TableReferences.Count = 1 AndAlso TypeOf qs.FromClause.TableReferences(0) Is NamedTableReference Then
                res.SingleTable = sc.Sources(0).Table
            End If
        End If
        ' Select list.
        Dim items As New List(Of String)
        Dim n = 0
        For Each el In qs.SelectElements
            Select Case True
                Case TypeOf el Is SelectStarExpression
                    Dim st = DirectCast(el, SelectStarExpression)
                    Dim srcs As IEnumerable(Of QSource) = sc.Sources
                    If st.Qualifier IsNot Nothing Then
                        Dim qual = st.Qualifier.Identifiers.Last().Value
                        srcs = sc.Sources.Where(Function(s) String.Equals(s.ExposedName, qual, StringComparison.OrdinalIgnoreCase)).ToList()
                        If Not srcs.Any() Then Throw New SqlServerError(107, "The column prefix '" & String.Join(".", st.Qualifier.Identifiers.Select(Function(i) i.Value)) & "' does not match with a table name or alias name used in the query.")
                    ElseIf sc.Sources.Count = 0 Then
                        Throw New SqlServerError(263, "Must specify table to select from.")
                    End If
                    For Each s In srcs
                        For Each c In s.Columns
                            n += 1
                            Dim colAlias = "_c" & n
                            items.Add(QI(s.SqlAlias) & "." & QI(c.SqlName) & " AS " & QI(colAlias))
                            res.Columns.Add(New OutCol With {.Name = c.Name, .Type = c.Type, .SqlName = colAlias, .Column = c.Column, .Table = c.Table})
                        Next
                    Next
                Case TypeOf el Is SelectScalarExpression
                    Dim se = DirectCast(el, SelectScalarExpression)
                    Dim x = Expr(se.Expression, sc)
                    n += 1
                    Dim colAlias = "_c" & n
                    Dim nm = If(se.ColumnName IsNot Nothing, If(se.ColumnName.Identifier IsNot Nothing, se.ColumnName.Identifier.Value, se.ColumnName.Value), x.Name)
                    items.Add(x.Sql & If(x.Type.IsText AndAlso x.Column Is Nothing, " COLLATE CI", "") & " AS " & QI(colAlias))
                    res.Columns.Add(New OutCol With {.Name = If(nm, ""), .Type = x.Type, .SqlName = colAlias, .Column = x.Column, .Table = x.Table})
                Case TypeOf el Is SelectSetVariable
                    Dim sv = DirectCast(el, SelectSetVariable)
                    Dim v = Frame.GetVar(sv.Variable.Name)
                    Dim x = Expr(sv.Expression, sc)
                    n += 1
                    Dim colAlias = "_c" & n
                    items.Add(x.Sql & " AS " & QI(colAlias))
                    res.Columns.Add(New OutCol With {.Name = "", .Type = x.Type, .SqlName = colAlias, .AssignVar = v.Name, .AssignKind = sv.AssignmentKind})
                Case Else
                    Throw Unsupported(el.GetType().Name)
            End Select
        Next
        Dim sb As New StringBuilder("SELECT ")
        If qs.UniqueRowFilter = UniqueRowFilter.Distinct Then sb.Append("DISTINCT ")
        sb.Append(String.Join(", ", items))
        If fromSql IsNot Nothing Then sb.Append(" FROM ").Append(fromSql)
        If qs.WhereClause IsNot Nothing Then
            If qs.WhereClause.SearchCondition Is Nothing Then Throw Unsupported("WHERE CURRENT OF")
            sb.Append(" WHERE ").Append(Pred(qs.WhereClause.SearchCondition, sc))
        End If
        If qs.GroupByClause IsNot Nothing Then
            Dim gs As New List(Of String)
            For Each g In qs.GroupByClause.GroupingSpecifications
                Dim eg = TryCast(g, ExpressionGroupingSpecification)
                ' GROUP BY ROLLUP, CUBE and GROUPING SETS throw as unsupported here; only plain
                ' expressions are grouped.
                If eg Is Nothing Then Throw Unsupported("GROUP BY " & g.GetType().Name.Replace("GroupingSpecification", "").ToUpperInvariant())
                Dim x = Expr(eg.Expression, sc)
                gs.Add(x.Sql & If(x.Type.IsText AndAlso x.Column Is Nothing, " COLLATE CI", ""))
            Next
            sb.Append(" GROUP BY ").Append(String.Join(", ", gs))
        End If
        If qs.HavingClause IsNot Nothing Then sb.Append(" HAVING ").Append(Pred(qs.HavingClause.SearchCondition, sc))
        If qs.OrderByClause IsNot Nothing Then
            Dim os As New List(Of String)
            For Each el As ExpressionWithSortOrder In qs.OrderByClause.OrderByElements
                os.Add(OrderItem(el, sc, res) & If(el.SortOrder = SortOrder.Descending, " DESC", ""))
            Next
            sb.Append(" ORDER BY ").Append(String.Join(", ", os))
        End If
        If qs.TopRowFilter IsNot Nothing Then
            If qs.TopRowFilter.Percent Then
                Dim p = Expr(qs.TopRowFilter.Expression, sc)
                Dim inner = sb.ToString()
                sb.Append(" LIMIT (SELECT CAST(ceil(count(*) * (" & p.Sql & ") / 100.0) AS INTEGER) FROM (" & inner & "))")
            Else
                sb.Append(" LIMIT ").Append(Expr(qs.TopRowFilter.Expression, New QScope(Nothing)).Sql)
            End If
        End If
        If qs.OffsetClause IsNot Nothing Then
            If qs.TopRowFilter Is Nothing Then sb.Append(" LIMIT ").Append(If(qs.OffsetClause.FetchExpression Is Nothing, "-1", Expr(qs.OffsetClause.FetchExpression, sc).Sql))
            sb.Append(" OFFSET ").Append(Expr(qs.OffsetClause.OffsetExpression, sc).Sql)
        End If
        res.Sql = sb.ToString()
        Return res
    End Function

    Private Function OrderItem(el As ExpressionWithSortOrder, sc As QScope, res As TQuery) As String
        Dim il = TryCast(el.Expression, IntegerLiteral)
        If il IsNot Nothing Then
            Dim k = CInt(il.Value)
            If k < 1 OrElse k > res.Columns.Count Then Throw New SqlServerError(108, "The ORDER BY position number " & k & " is out of range of the number of items in the select list.")
            Dim oc = res.Columns(k - 1)
            Return QI(oc.SqlName) & If(oc.Type.IsText, " COLLATE CI", "")
        End If
        Dim c = TryCast(el.Expression, ColumnReferenceExpression)
        If c IsNot Nothing AndAlso c.MultiPartIdentifier IsNot Nothing AndAlso c.MultiPartIdentifier.Count = 1 Then
            Dim nm = c.MultiPartIdentifier.Identifiers(0).Value
            Dim matches = res.Columns.Where(Function(o) o.AssignVar Is Nothing AndAlso String.Equals(o.Name, nm, StringComparison.OrdinalIgnoreCase)).ToList()
            If matches.Count >= 1 Then
                Dim oc = matches(0)
                Return QI(oc.SqlName) & If(oc.Type.IsText, " COLLATE CI", "")
            End If
        End If
        Dim x = Expr(el.Expression, sc)
        Return x.Sql & If(x.Type.IsText, " COLLATE CI", "")
    End Function

    ' ---- table sources --------------------------------------------------------------------------

    Public Function TableRef(tr As TableReference, sc As QScope) As String
        Select Case True
            Case TypeOf tr Is NamedTableReference
                Return NamedTable(DirectCast(tr, NamedTableReference), sc)
            Case TypeOf tr Is QualifiedJoin
                Dim j = DirectCast(tr, QualifiedJoin)
                Dim l = TableRef(j.FirstTableReference, sc)
                Dim r = TableRef(j.SecondTableReference, sc)
                Dim kind As String
                Select Case j.QualifiedJoinType
                    Case QualifiedJoinType.Inner : kind = " INNER JOIN "
                    Case QualifiedJoinType.LeftOuter : kind = " LEFT JOIN "
                    Case QualifiedJoinType.RightOuter : kind = " RIGHT JOIN "
                    Case Else : kind = " FULL JOIN "
                End Select
                Return l & kind & r & " ON " & Pred(j.SearchCondition, sc)
            Case TypeOf tr Is UnqualifiedJoin
                Dim j = DirectCast(tr, UnqualifiedJoin)
                ' CROSS APPLY and OUTER APPLY throw as unsupported here, while SQL Server accepts
                ' them.
                If j.UnqualifiedJoinType <> UnqualifiedJoinType.CrossJoin Then Throw Unsupported(If(j.UnqualifiedJoinType = UnqualifiedJoinType.CrossApply, "CROSS APPLY", "OUTER APPLY"))
                Dim l = TableRef(j.FirstTableReference, sc)
                Dim r = TableRef(j.SecondTableReference, sc)
                Return l & " CROSS JOIN " & r
            Case TypeOf tr Is JoinParenthesisTableReference
                Return "(" & TableRef(DirectCast(tr, JoinParenthesisTableReference).Join, sc) & ")"
            Case TypeOf tr Is QueryDerivedTable
                Dim d = DirectCast(tr, QueryDerivedTable)
                Dim q = Query(d.QueryExpression, sc.Parent, False)
                If d.Alias Is Nothing Then Throw New SqlServerError(102, "Incorrect syntax near ')'.")
                Dim src As New QSource With {.ExposedName = d.Alias.Value, .SqlAlias = d.Alias.Value}
                For i = 0 To q.Columns.Count - 1
                    Dim oc = q.Columns(i)
                    Dim nm = oc.Name
                    If d.Columns IsNot Nothing AndAlso d.Columns.Count > i Then nm = d.Columns(i).Value
                    If String.IsNullOrEmpty(nm) Then Throw New SqlServerError(8155, "No column name was specified for column " & (i + 1) & " of '" & d.Alias.Value & "'.")
                    src.Columns.Add(New OutCol With {.Name = nm, .Type = oc.Type, .SqlName = oc.SqlName, .Column = oc.Column, .Table = oc.Table})
                Next
                sc.Sources.Add(src)
                Return "(" & q.Sql & ") AS " & QI(src.SqlAlias)
            Case TypeOf tr Is InlineDerivedTable
                Dim d = DirectCast(tr, InlineDerivedTable)
                Dim rows As New List(Of String)
                Dim types As New List(Of TType)
                Dim first = True
                For Each rv As RowValue In d.RowValues
                    Dim xs = rv.ColumnValues.Select(Function(v) Expr(v, sc.Parent)).ToList()
                    If first Then
                        types = xs.Select(Function(x) x.Type).ToList()
                        rows.Add("SELECT " & String.Join(", ", xs.Select(Function(x, i) x.Sql & " AS " & QI("_c" & (i + 1)))))
                        first = False
                    Else
                        rows.Add("SELECT " & String.Join(", ", xs.Select(Function(x) x.Sql)))
                    End If
                Next
                Dim src As New QSource With {.ExposedName = d.Alias.Value, .SqlAlias = d.Alias.Value}
                For i = 0 To types.Count - 1
                    src.Columns.Add(New OutCol With {.Name = If(d.Columns IsNot Nothing AndAlso d.Columns.Count > i, d.Columns(i).Value, "_c" & (i + 1)), .Type = types(i), .SqlName = "_c" & (i + 1)})
                Next
                sc.Sources.Add(src)
                Return "(" & String.Join(" UNION ALL ", rows) & ") AS " & QI(src.SqlAlias)
            Case TypeOf tr Is VariableTableReference
                Dim vt = DirectCast(tr, VariableTableReference)
                Dim v = Frame.GetVar(vt.Variable.Name)
                If Not v.IsTable Then Throw New SqlServerError(1087, "Must declare the table variable """ & vt.Variable.Name & """.")
                Return AddTableSource(v.Table, If(vt.Alias IsNot Nothing, vt.Alias.Value, vt.Variable.Name), sc)
            Case TypeOf tr Is GlobalFunctionTableReference AndAlso DirectCast(tr, GlobalFunctionTableReference).Name.Value.Equals("STRING_SPLIT", StringComparison.OrdinalIgnoreCase)
                ' STRING_SPLIT(text, separator): one row per piece of the text, in a column named value.
                Dim g = DirectCast(tr, GlobalFunctionTableReference)
                ' STRING_SPLIT requires exactly two arguments here, so SQL Server's optional
                ' enable_ordinal argument, and the ordinal column it adds, are not available.
                If g.Parameters.Count <> 2 Then Throw New SqlServerError(174, "The STRING_SPLIT function requires 2 argument(s).")
                Dim txt = Expr(g.Parameters(0), sc), sep = AsText(Expr(g.Parameters(1), sc))
                Dim cte = NewAlias(), exposed = If(g.Alias IsNot Nothing, g.Alias.Value, "STRING_SPLIT")
                Dim src As New QSource With {.ExposedName = exposed, .SqlAlias = exposed}
                src.Columns.Add(New OutCol With {.Name = "value", .Type = If(txt.Type.IsText, txt.Type, TType.NVarChar()), .SqlName = "value"})
                sc.Sources.Add(src)
                Return "(WITH RECURSIVE " & QI(cte) & "(value, rest) AS (SELECT NULL, " & AsText(txt) & " || " & sep &
                    " UNION ALL SELECT substr(rest, 1, instr(rest, " & sep & ") - 1), substr(rest, instr(rest, " & sep & ") + length(" & sep & ")) FROM " & QI(cte) & " WHERE rest <> '')" &
                    " SELECT value FROM " & QI(cte) & " WHERE value IS NOT NULL) AS " & QI(exposed)
        End Select
        Throw Unsupported(tr.GetType().Name.Replace("TableReference", ""))
    End Function

    Public Function AddTableSource(t As TableInfo, exposed As String, sc As QScope) As String
        Dim src As New QSource With {.ExposedName = exposed, .SqlAlias = exposed, .Table = t}
        For Each c In t.Columns
            src.Columns.Add(New OutCol With {.Name = c.Name, .Type = c.Type, .SqlName = c.Name, .Column = c, .Table = t})
        Next
        sc.Sources.Add(src)
        Return t.SqlRef & " AS " & QI(exposed)
    End Function

    Private Function NamedTable(nt As NamedTableReference, sc As QScope) As String
        Dim so = nt.SchemaObject
        Dim baseName = so.BaseIdentifier.Value
        Dim schema = If(so.SchemaIdentifier Is Nothing, Nothing, so.SchemaIdentifier.Value)
        Dim db = If(so.DatabaseIdentifier Is Nothing, Nothing, so.DatabaseIdentifier.Value)
        Dim exposed = If(nt.Alias IsNot Nothing, nt.Alias.Value, baseName)
        If schema Is Nothing AndAlso db Is Nothing Then
            Dim cte = sc.FindCte(baseName)
            If cte IsNot Nothing Then
                Dim src As New QSource With {.ExposedName = exposed, .SqlAlias = exposed}
                For Each c In cte.Columns
                    src.Columns.Add(New OutCol With {.Name = c.Name, .Type = c.Type, .SqlName = c.SqlName})
                Next
                sc.Sources.Add(src)
                Return QI(cte.SqlName) & " AS " & QI(exposed)
            End If
        End If
        Dim tcat = Me.Cat
        If db IsNot Nothing AndAlso Not db.Equals("tempdb", StringComparison.OrdinalIgnoreCase) Then
            tcat = Eng.GetCatalog(db)
            If tcat Is Nothing Then Throw New SqlServerError(208, "Invalid object name '" & String.Join(".", so.Identifiers.Select(Function(i) i.Value)) & "'.")
        End If
        ' The old compatibility views (master.dbo.sysdatabases and the like).
        If schema IsNot Nothing AndAlso schema.Equals("dbo", StringComparison.OrdinalIgnoreCase) AndAlso baseName.StartsWith("sys", StringComparison.OrdinalIgnoreCase) AndAlso Not tcat.Tables.ContainsKey(baseName) Then
            Select Case baseName.ToLowerInvariant()
                Case "sysdatabases", "syslogins", "sysobjects", "syscolumns", "sysusers"
                    schema = "sys"
            End Select
        End If
        ' Catalog views.
        If schema IsNot Nothing AndAlso (schema.Equals("sys", StringComparison.OrdinalIgnoreCase) OrElse schema.Equals("INFORMATION_SCHEMA", StringComparison.OrdinalIgnoreCase)) Then
            Dim key = If(schema.Equals("sys", StringComparison.OrdinalIgnoreCase), "sys.", "INFORMATION_SCHEMA.") & baseName
            Dim sv As SysView = Nothing
            If Catalog.SysViews.TryGetValue(key, sv) Then
                Dim src As New QSource With {.ExposedName = exposed, .SqlAlias = exposed}
                For Each c In sv.Columns
                    src.Columns.Add(New OutCol With {.Name = c.Name, .Type = c.Type, .SqlName = c.Name})
                Next
                sc.Sources.Add(src)
                Return Eng.AttachedRef(Me.Cat, tcat) & QI(sv.Name) & " AS " & QI(exposed)
            End If
            Dim virt = Eng.VirtualView(key, Frame)
            If virt IsNot Nothing Then
                Dim src As New QSource With {.ExposedName = exposed, .SqlAlias = exposed}
                For Each c In virt.Columns
                    src.Columns.Add(New OutCol With {.Name = c.Name, .Type = c.Type, .SqlName = c.SqlName})
                Next
                sc.Sources.Add(src)
                Return "(" & virt.Sql & ") AS " & QI(exposed)
            End If
            Throw New SqlServerError(208, "Invalid object name '" & schema & "." & baseName & "'.")
        End If
        ' Temp tables.
        If baseName.StartsWith("#") Then
            Dim tt = Frame.State.FindTemp(baseName)
            If tt Is Nothing Then Throw New SqlServerError(208, "Invalid object name '" & baseName & "'.")
            Return AddTableSource(tt, exposed, sc)
        End If
        Dim t As TableInfo = Nothing
        If tcat.Tables.TryGetValue(baseName, t) Then
            Dim r = AddTableSource(t, exposed, sc)
            If tcat IsNot Me.Cat Then r = Eng.AttachedRef(Me.Cat, tcat) & r
            Return r
        End If
        Dim m As ModuleInfo = Nothing
        If tcat.Modules.TryGetValue(baseName, m) AndAlso m.Type = "V" Then
            Dim vs = Eng.ParseModule(m)
            Dim body = TryCast(vs, ViewStatementBody)
            Dim q = Query(body.SelectStatement.QueryExpression, New QScope(Nothing), False)
            Dim src As New QSource With {.ExposedName = exposed, .SqlAlias = exposed}
            For i = 0 To q.Columns.Count - 1
                Dim oc = q.Columns(i)
                Dim nm = If(body.Columns IsNot Nothing AndAlso body.Columns.Count > i, body.Columns(i).Value, oc.Name)
                src.Columns.Add(New OutCol With {.Name = nm, .Type = oc.Type, .SqlName = oc.SqlName, .Column = oc.Column, .Table = oc.Table})
            Next
            sc.Sources.Add(src)
            Return "(" & q.Sql & ") AS " & QI(exposed)
        End If
        Throw New SqlServerError(208, "Invalid object name '" & String.Join(".", so.Identifiers.Select(Function(i) i.Value)) & "'.")
    End Function
End Class
