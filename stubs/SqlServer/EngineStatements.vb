' Part of the SQL Server stand-in: the T-SQL statements that read and change data (SELECT, INSERT, UPDATE, DELETE, SELECT INTO) and EXEC.
Option Strict Off
Option Explicit On
Option Infer On

Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Text
Imports Microsoft.SqlServer.TransactSql.ScriptDom

''' <summary>An argument of a procedure call (EXEC or RPC).</summary>
Friend Class ProcArg
    Public Name As String
    Public Value As Object = DBNull.Value
    Public Type As TType
    Public IsOutput As Boolean
    Public IsDefault As Boolean
    ''' <summary>The caller's variable that receives an OUTPUT value.</summary>
    Public OutVar As VarInfo
    ''' <summary>The procedure parameter's type, once it ran (for output values).</summary>
    Public OutType As TType
    ''' <summary>The procedure parameter this argument went to.</summary>
    Public OutParamName As String
End Class

Partial Public Class SqlEngine

    ' ---- SELECT -----------------------------------------------------------------------------------

    Private Sub ExecSelect(s As SelectStatement, f As Frame)
        If s.Into IsNot Nothing Then
            SelectInto(s, f)
            Return
        End If
        Dim tr As New Translator(Me, f)
        Dim sc As New QScope(Nothing)
        Dim prefix = tr.Ctes(s.WithCtesAndXmlNamespaces, sc)
        Dim q = tr.Query(s.QueryExpression, sc, True)
        Dim assigns = q.Columns.Where(Function(c) c.AssignVar IsNot Nothing).Count()
        If assigns > 0 AndAlso assigns <> q.Columns.Count Then
            Throw New SqlServerError(141, "A SELECT statement that assigns a value to a variable must not be combined with data-retrieval operations.")
        End If
        If f.State.FmtOnly AndAlso assigns = 0 Then
            f.Emit(MakeOutcome(q.Columns, New List(Of Object())))
            Return
        End If
        Dim rows = RunQuery(tr.Cat, prefix & q.Sql, tr.Params, f)
        If assigns > 0 Then
            For Each r In rows
                For i = 0 To q.Columns.Count - 1
                    Dim c = q.Columns(i)
                    AssignVar(f.GetVar(c.AssignVar), r(i), c.Type, c.AssignKind, f)
                Next
            Next
            f.RowCount = rows.Count
            Return
        End If
        f.RowCount = rows.Count
        f.Emit(MakeOutcome(q.Columns, rows))
    End Sub

    Private Sub SelectInto(s As SelectStatement, f As Frame)
        Dim tr As New Translator(Me, f)
        Dim sc As New QScope(Nothing)
        Dim prefix = tr.Ctes(s.WithCtesAndXmlNamespaces, sc)
        Dim q = tr.Query(s.QueryExpression, sc, True)
        If q.Columns.Any(Function(c) c.AssignVar IsNot Nothing) Then Throw New SqlServerError(102, "Incorrect syntax near 'INTO'.")
        Dim parts = s.Into.Identifiers.Select(Function(x) x.Value).ToList()
        Dim name = parts.Last()
        Dim cat = If(parts.Count >= 3 AndAlso parts(parts.Count - 3) <> "", GetCatalog(parts(parts.Count - 3)), tr.Cat)
        If cat Is Nothing Then Throw New SqlServerError(2702, "Database '" & parts(parts.Count - 3) & "' does not exist.")
        Dim t As New TableInfo With {.Name = name}
        Dim identCol As ColumnInfo = Nothing
        Dim identSrc As ColumnInfo = Nothing
        Dim seen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each oc In q.Columns
            If String.IsNullOrEmpty(oc.Name) Then Throw New SqlServerError(1038, "An object or column name is missing or empty. For SELECT INTO statements, verify each column has a name. For other statements, look for empty alias names. Aliases defined as """" or [] are not allowed. Change the alias to a valid name.")
            If Not seen.Add(oc.Name) Then Throw New SqlServerError(2705, "Column names in each table must be unique. Column name '" & oc.Name & "' in table '" & name & "' is specified more than once.")
            Dim ty = If(oc.Type.IsUnknown, TType.Int(), oc.Type.Clone())
            Dim col As New ColumnInfo With {.Name = oc.Name, .Type = ty, .Nullable = True}
            If oc.Column IsNot Nothing Then col.Nullable = oc.Column.Nullable OrElse oc.Column.IsIdentity
            If oc.Column IsNot Nothing AndAlso oc.Column.IsIdentity AndAlso q.SingleTable IsNot Nothing AndAlso identSrc Is Nothing AndAlso oc.Table Is q.SingleTable Then
                col.IsIdentity = True
                col.Nullable = False
                col.Seed = oc.Column.Seed
                col.Increment = oc.Column.Increment
                identCol = col
                identSrc = oc.Column
            ElseIf oc.Column IsNot Nothing AndAlso oc.Column.IsIdentity Then
                col.Nullable = False
            End If
            t.Columns.Add(col)
        Next
        CreateTableObject(t, cat, f)
        If f.State.FmtOnly Then Return
        Dim insert = "INSERT INTO " & t.SqlRef & " (" & String.Join(", ", t.Columns.Select(Function(c) QI(c.Name))) & ") " & prefix & q.Sql
        Dim n = RunNonQuery(cat, insert, tr.Params, f)
        If identCol IsNot Nothing Then
            Dim mx = cat.Scalar("SELECT max(" & QI(identCol.Name) & ") FROM " & t.SqlRef)
            If IsNull(mx) Then
                t.IdentCurrent = identCol.Seed
                t.IdentUsed = False
            Else
                t.IdentCurrent = CLng(mx)
                t.IdentUsed = True
            End If
            cat.SaveIdentity(t)
            If t.IdentUsed Then
                f.Session.LastIdentity = t.IdentCurrent
                f.ScopeIdentity = t.IdentCurrent
            End If
        ElseIf Not t.IsTemp Then
            f.Session.LastIdentity = DBNull.Value
            f.ScopeIdentity = DBNull.Value
        End If
        EmitCount(f, n)
    End Sub

    ' ---- table variables ---------------------------------------------------------------------------

    Private Sub DeclareTableVar(s As DeclareTableVariableStatement, f As Frame)
        Dim name = s.Body.VariableName.Value
        Dim existing As VarInfo = Nothing
        ' A table variable declared in a loop is declared once, as in SQL Server.
        If f.Vars.TryGetValue(name, existing) AndAlso existing.IsTable Then Return
        Dim t = TableFromDefinition(name, s.Body.Definition, f)
        t.IsTemp = True
        t.Catalog = CatalogOf(f)
        t.ObjectId = NewTempId()
        t.SqlRef = "temp." & QI(name & "~" & t.ObjectId)
        t.Catalog.Exec(TableDdl(t, t.SqlRef))
        f.OwnedTables.Add(t)
        f.Vars(name) = New VarInfo With {.Name = name, .IsTable = True, .Table = t, .Type = TType.Unknown}
    End Sub

    ' ---- INSERT ---------------------------------------------------------------------------------------

    ''' <summary>The table a DML statement targets (a table, #temp table, table variable, or an alias of the FROM clause).</summary>
    Private Function TargetTable(target As TableReference, f As Frame) As TableInfo
        Dim vt = TryCast(target, VariableTableReference)
        If vt IsNot Nothing Then
            Dim v = f.GetVar(vt.Variable.Name)
            If Not v.IsTable Then Throw New SqlServerError(1087, "Must declare the table variable """ & vt.Variable.Name & """.")
            Return v.Table
        End If
        Dim nt = TryCast(target, NamedTableReference)
        If nt Is Nothing Then Throw Unsupported("DML target " & target.GetType().Name)
        Dim so = nt.SchemaObject
        If so.SchemaIdentifier IsNot Nothing AndAlso (so.SchemaIdentifier.Value.Equals("sys", StringComparison.OrdinalIgnoreCase) OrElse so.SchemaIdentifier.Value.Equals("INFORMATION_SCHEMA", StringComparison.OrdinalIgnoreCase)) Then
            Throw New SqlServerError(259, "Ad hoc updates to system catalogs are not allowed.")
        End If
        Dim t = FindTable(f, so.Identifiers.Select(Function(x) x.Value).ToList())
        If t Is Nothing Then Throw New SqlServerError(208, "Invalid object name '" & String.Join(".", so.Identifiers.Select(Function(x) x.Value)) & "'.")
        Return t
    End Function

    Private Sub ExecInsert(s As InsertStatement, f As Frame)
        Dim spec = s.InsertSpecification
        ' Any OUTPUT or OUTPUT INTO clause on an INSERT is refused as unsupported in this stub,
        ' unlike SQL Server, which returns or stores the inserted rows.
        If spec.OutputClause IsNot Nothing OrElse spec.OutputIntoClause IsNot Nothing Then Throw Unsupported("OUTPUT")
        Dim t = TargetTable(spec.Target, f)
        Dim cols As New List(Of ColumnInfo)
        Dim explicitIdentity = False
        If spec.Columns IsNot Nothing AndAlso spec.Columns.Count > 0 Then
            For Each c As ColumnReferenceExpression In spec.Columns
                Dim nm = c.MultiPartIdentifier.Identifiers.Last().Value
                Dim col = t.FindColumn(nm)
                If col Is Nothing Then Throw New SqlServerError(207, "Invalid column name '" & nm & "'.")
                If cols.Contains(col) Then Throw New SqlServerError(264, "The column name '" & col.Name & "' is specified more than once in the SET clause or column list of an INSERT. A column cannot be assigned more than one value in the same clause.")
                If col.IsIdentity Then explicitIdentity = True
                cols.Add(col)
            Next
        Else
            For Each col In t.Columns
                If col.IsIdentity AndAlso f.State.IdentityInsert IsNot t Then Continue For
                If col.IsIdentity Then explicitIdentity = True
                cols.Add(col)
            Next
        End If
        If explicitIdentity AndAlso f.State.IdentityInsert IsNot t Then
            Throw New SqlServerError(544, "Cannot insert explicit value for identity column in table '" & t.Name & "' when IDENTITY_INSERT is set to OFF.")
        End If
        If f.State.IdentityInsert Is t AndAlso t.IdentityColumn IsNot Nothing AndAlso Not explicitIdentity Then
            Throw New SqlServerError(545, "Explicit value must be specified for identity column in table '" & t.Name & "' either when IDENTITY_INSERT is set to ON or when a replication user is inserting into a NOT FOR REPLICATION identity column.")
        End If
        Dim rows As New List(Of Object())
        Dim types As New List(Of TType)
        Dim src = spec.InsertSource
        Select Case True
            Case TypeOf src Is ValuesInsertSource
                Dim vs = DirectCast(src, ValuesInsertSource)
                If vs.IsDefaultValues Then
                    cols.Clear()
                    rows.Add(New Object() {})
                Else
                    Dim tr As New Translator(Me, f)
                    Dim sels As New List(Of String)
                    Dim defaults As New List(Of Boolean())
                    For Each rv As RowValue In vs.RowValues
                        If rv.ColumnValues.Count <> cols.Count Then
                            If rv.ColumnValues.Count > cols.Count Then Throw New SqlServerError(110, "There are fewer columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.")
                            Throw New SqlServerError(109, "There are more columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.")
                        End If
                        Dim items As New List(Of String)
                        Dim defs(cols.Count - 1) As Boolean
                        For i = 0 To cols.Count - 1
                            Dim v = rv.ColumnValues(i)
                            If TypeOf v Is DefaultLiteral Then
                                defs(i) = True
                                items.Add("NULL")
                                If types.Count <= i Then types.Add(TType.Unknown)
                                Continue For
                            End If
                            Dim x = tr.Expr(v, New QScope(Nothing))
                            items.Add(x.Sql)
                            If types.Count <= i Then
                                types.Add(x.Type)
                            ElseIf types(i).IsUnknown Then
                                types(i) = x.Type
                            End If
                        Next
                        sels.Add("SELECT " & String.Join(", ", items))
                        defaults.Add(defs)
                    Next
                    ' Values are evaluated in chunks (one SQLite statement per 200 rows).
                    For start = 0 To sels.Count - 1 Step 200
                        Dim chunk = sels.Skip(start).Take(200).ToList()
                        rows.AddRange(RunQuery(tr.Cat, String.Join(" UNION ALL ", chunk), tr.Params, f))
                    Next
                    If defaults.Any(Function(d) d.Any(Function(x) x)) Then
                        For r = 0 To rows.Count - 1
                            For i = 0 To cols.Count - 1
                                If defaults(r)(i) Then rows(r)(i) = DefaultMarker
                            Next
                        Next
                    End If
                End If
            Case TypeOf src Is SelectInsertSource
                Dim tr As New Translator(Me, f)
                Dim sc As New QScope(Nothing)
                Dim prefix = tr.Ctes(s.WithCtesAndXmlNamespaces, sc)
                Dim q = tr.Query(DirectCast(src, SelectInsertSource).Select, sc, False)
                If q.Columns.Count <> cols.Count Then
                    Throw New SqlServerError(121, "The select list for the INSERT statement contains " & If(q.Columns.Count > cols.Count, "more", "fewer") & " items than the insert list. The number of SELECT values must match the number of INSERT columns.")
                End If
                rows = RunQuery(tr.Cat, prefix & q.Sql, tr.Params, f)
                types = q.Columns.Select(Function(c) c.Type).ToList()
            Case TypeOf src Is ExecuteInsertSource
                Dim captured As New List(Of SqlOutcome)
                Dim child = f.Child(f.Text)
                child.Vars = f.Vars
                child.Emit = Sub(o)
                                 If o.Columns IsNot Nothing Then captured.Add(o)
                             End Sub
                child.Depth = f.Depth
                ExecSpec(DirectCast(src, ExecuteInsertSource).Execute, child)
                For Each o In captured
                    If o.Columns.Count <> cols.Count Then Throw New SqlServerError(213, "Column name or number of supplied values does not match table definition.")
                    If types.Count = 0 Then types = o.Columns.Select(Function(c) TType.Parse(c.SqlType)).ToList()
                    For Each r In o.Rows
                        rows.Add(r.Select(Function(v) ToStorage(v)).ToArray())
                    Next
                Next
                If types.Count = 0 Then types = cols.Select(Function(c) TType.Unknown).ToList()
            Case Else
                Throw Unsupported("INSERT source " & src.GetType().Name)
        End Select
        If spec.TopRowFilter IsNot Nothing Then
            Dim top = EvalScalar(spec.TopRowFilter.Expression, f)
            Dim n = CInt(CLng(ConvertValue(top.Value, top.Type, TType.BigInt(), Nothing, "mdy")))
            If rows.Count > n Then rows = rows.Take(n).ToList()
        End If
        If f.State.FmtOnly Then Return
        Dim count = InsertRows(t, cols, rows, types, f, explicitIdentity)
        EmitCount(f, count)
    End Sub

    ''' <summary>Marks a VALUES item written as DEFAULT.</summary>
    Private Shared ReadOnly DefaultMarker As New Object()

    ''' <summary>Inserts rows (stored values of the given source types) into the columns; fills identity and defaults;
    ''' converts and checks each value as SQL Server does. Returns the number of rows.</summary>
    Friend Function InsertRows(t As TableInfo, cols As List(Of ColumnInfo), rows As List(Of Object()), types As List(Of TType), f As Frame, explicitIdentity As Boolean) As Integer
        Dim ident = t.IdentityColumn
        If ident Is Nothing AndAlso Not t.IsTemp Then
            ' An insert into a table without identity leaves @@IDENTITY and SCOPE_IDENTITY() NULL, as in SQL Server.
            f.Session.LastIdentity = DBNull.Value
            f.ScopeIdentity = DBNull.Value
        End If
        If rows.Count = 0 Then Return 0
        Dim cat = t.Catalog
        Dim genIdentity = ident IsNot Nothing AndAlso Not cols.Contains(ident)
        ' Defaults of the columns not given.
        Dim others = t.Columns.Where(Function(c) Not cols.Contains(c) AndAlso Not c.IsIdentity).ToList()
        Dim defaultVals As New Dictionary(Of ColumnInfo, Object)
        For Each c In others
            defaultVals(c) = EvalDefault(t, c, f)
        Next
        Dim allCols As New List(Of ColumnInfo)(cols)
        If genIdentity Then allCols.Add(ident)
        allCols.AddRange(others)
        Dim sql = "INSERT INTO " & t.SqlRef & " (" & String.Join(", ", allCols.Select(Function(c) QI(c.Name))) & ") VALUES (" &
                  String.Join(", ", allCols.Select(Function(c, i) "@v" & i)) & ")"
        Dim inTran = f.State.TranCount > 0
        Dim lastIdent As Object = DBNull.Value
        Dim savedCurrent = t.IdentCurrent, savedUsed = t.IdentUsed
        Try
            cat.Exec("SAVEPOINT ins")
        Catch ex As Exception
        End Try
        Try
            Using cmd = cat.Conn.CreateCommand()
                cmd.CommandText = sql
                Dim ps As New List(Of Microsoft.Data.Sqlite.SqliteParameter)
                For i = 0 To allCols.Count - 1
                    ps.Add(cmd.Parameters.Add("@v" & i, Microsoft.Data.Sqlite.SqliteType.Text))
                Next
                For Each r In rows
                    For i = 0 To allCols.Count - 1
                        Dim c = allCols(i)
                        Dim v As Object
                        If i < cols.Count Then
                            v = r(i)
                            If v Is DefaultMarker Then
                                v = If(c.IsIdentity, DBNull.Value, EvalDefault(t, c, f))
                            Else
                                v = StoreValue(v, If(i < types.Count, types(i), TType.Unknown), c.Type, f.State.DateFormat, t.Name, c.Name)
                            End If
                        ElseIf c Is ident AndAlso genIdentity Then
                            Dim nextId = t.PeekIdentity()
                            t.IdentCurrent = nextId
                            t.IdentUsed = True
                            v = nextId
                            lastIdent = nextId
                        Else
                            v = defaultVals(c)
                        End If
                        If IsNull(v) AndAlso Not c.Nullable Then
                            Throw New SqlServerError(515, "Cannot insert the value NULL into column '" & c.Name & "', table '" & cat.Name & ".dbo." & t.Name & "'; column does not allow nulls. INSERT fails.")
                        End If
                        ps(i).Value = If(v, DBNull.Value)
                        ps(i).SqliteType = If(TypeOf v Is Long, Microsoft.Data.Sqlite.SqliteType.Integer, If(TypeOf v Is Double, Microsoft.Data.Sqlite.SqliteType.Real, If(TypeOf v Is Byte(), Microsoft.Data.Sqlite.SqliteType.Blob, Microsoft.Data.Sqlite.SqliteType.Text)))
                    Next
                    If explicitIdentity AndAlso ident IsNot Nothing Then
                        Dim k = cols.IndexOf(ident)
                        If k >= 0 AndAlso Not IsNull(ps(k).Value) Then
                            Dim iv = CLng(ps(k).Value)
                            If Not t.IdentUsed OrElse (ident.Increment > 0 AndAlso iv > t.IdentCurrent) OrElse (ident.Increment < 0 AndAlso iv < t.IdentCurrent) Then
                                t.IdentCurrent = iv
                                t.IdentUsed = True
                            End If
                            lastIdent = iv
                        End If
                    End If
                    Try
                        cmd.ExecuteNonQuery()
                    Catch e As Microsoft.Data.Sqlite.SqliteException
                        Throw Translate(e, f)
                    End Try
                Next
            End Using
            Try
                cat.Exec("RELEASE ins")
            Catch ex As Exception
            End Try
        Catch
            Try
                cat.Exec("ROLLBACK TO ins")
                cat.Exec("RELEASE ins")
            Catch ex As Exception
            End Try
            ' As in SQL Server, identity values taken by a failed insert stay taken.
            cat.SaveIdentity(t)
            Throw
        End Try
        If ident IsNot Nothing Then
            cat.SaveIdentity(t)
            If Not IsNull(lastIdent) Then
                f.Session.LastIdentity = lastIdent
                f.ScopeIdentity = lastIdent
            End If
        End If
        Return rows.Count
    End Function

    ''' <summary>The stored value of a column's default (NULL when it has none).</summary>
    Private Function EvalDefault(t As TableInfo, c As ColumnInfo, f As Frame) As Object
        If c.DefaultSql Is Nothing Then Return DBNull.Value
        Dim script = Parse("SELECT " & c.DefaultSql, cache:=True)
        Dim sel = DirectCast(script.Batches(0).Statements(0), SelectStatement)
        Dim qs = DirectCast(sel.QueryExpression, QuerySpecification)
        Dim e = DirectCast(qs.SelectElements(0), SelectScalarExpression).Expression
        Dim r = EvalScalar(e, f)
        Return StoreValue(r.Value, r.Type, c.Type, f.State.DateFormat, t.Name, c.Name)
    End Function

    ' ---- UPDATE -----------------------------------------------------------------------------------------

    ''' <summary>Finds the FROM clause's source that an UPDATE or DELETE targets (by alias or table name), or Nothing.</summary>
    Private Function TargetSource(target As TableReference, sc As QScope) As QSource
        Dim nt = TryCast(target, NamedTableReference)
        Dim name As String
        If nt IsNot Nothing Then
            If nt.SchemaObject.SchemaIdentifier IsNot Nothing Then
                name = nt.SchemaObject.BaseIdentifier.Value
            Else
                name = nt.SchemaObject.BaseIdentifier.Value
            End If
        Else
            Dim vt = TryCast(target, VariableTableReference)
            If vt Is Nothing Then Return Nothing
            name = vt.Variable.Name
        End If
        For Each src In sc.Sources
            If String.Equals(src.ExposedName, name, StringComparison.OrdinalIgnoreCase) AndAlso src.Table IsNot Nothing Then Return src
        Next
        ' A table that the FROM clause names once, under an alias, is the target too (SQL Server binds it so).
        Dim once = sc.Sources.Where(Function(src) src.Table IsNot Nothing AndAlso String.Equals(src.Table.Name, name, StringComparison.OrdinalIgnoreCase)).ToList()
        If once.Count = 1 Then Return once(0)
        Return Nothing
    End Function

    Private Function SetValueSql(tr As Translator, t As TableInfo, col As ColumnInfo, x As TExpr) As String
        If x.IsNullLiteral Then Return "NULL"
        Dim ct = col.Type
        Dim same = (ct.IsNumeric AndAlso x.Type.IsNumeric AndAlso Not (ct.IsInteger AndAlso Not x.Type.IsInteger) AndAlso Not ct.IsBit) OrElse
                   (ct.IsDateTime AndAlso x.Type.Name = ct.Name) OrElse
                   (ct.IsText AndAlso x.Type.IsText AndAlso (ct.Length <= 0 OrElse (x.Type.Length > 0 AndAlso x.Type.Length <= ct.Length))) OrElse
                   (ct.IsBinary AndAlso x.Type.IsBinary AndAlso ct.Length <= 0)
        If same Then Return x.Sql
        Return "ts_store(" & x.Sql & ", " & Lit(x.Type.ToSql()) & ", " & Lit(ct.ToSql()) & ", " & Lit(t.Name) & ", " & Lit(col.Name) & ")"
    End Function

    Private Sub ExecUpdate(s As UpdateStatement, f As Frame)
        Dim spec = s.UpdateSpecification
        ' Any OUTPUT or OUTPUT INTO clause on an UPDATE is refused here, unlike SQL Server, which
        ' returns the deleted and inserted row images.
        If spec.OutputClause IsNot Nothing OrElse spec.OutputIntoClause IsNot Nothing Then Throw Unsupported("OUTPUT")
        Dim tr As New Translator(Me, f)
        Dim sc As New QScope(Nothing)
        Dim prefix = tr.Ctes(s.WithCtesAndXmlNamespaces, sc)
        Dim sql As String
        Dim t As TableInfo
        Dim fromSql As String = Nothing
        Dim tsrc As QSource = Nothing
        If spec.FromClause IsNot Nothing Then
            fromSql = String.Join(", ", spec.FromClause.TableReferences.Select(Function(r) tr.TableRef(r, sc)))
            tsrc = TargetSource(spec.Target, sc)
        End If
        Dim targetAlias As String
        If tsrc IsNot Nothing Then
            t = tsrc.Table
            targetAlias = "_u"
        Else
            t = TargetTable(spec.Target, f)
            Dim nt = TryCast(spec.Target, NamedTableReference)
            targetAlias = If(nt IsNot Nothing, If(nt.Alias IsNot Nothing, nt.Alias.Value, nt.SchemaObject.BaseIdentifier.Value), DirectCast(spec.Target, VariableTableReference).Variable.Name)
            ' The target is a source of its own (SQLite's UPDATE ... FROM joins the other sources to it).
            Dim own As New QScope(Nothing)
            tr.AddTableSource(t, targetAlias, own)
            sc.Sources.Insert(0, own.Sources(0))
        End If
        Dim cat = t.Catalog
        ' Updating a table of another database is refused in this stub, unlike SQL Server, which
        ' accepts a three-part target name.
        If cat IsNot tr.Cat Then Throw Unsupported("UPDATE of another database's table")
        Dim setCols As New List(Of String)
        Dim setVals As New List(Of String)
        Dim varSets As New List(Of AssignmentSetClause)
        For Each clause In spec.SetClauses
            Dim a = TryCast(clause, AssignmentSetClause)
            ' Set clauses other than plain assignments are refused here, unlike SQL Server, which
            ' also accepts forms such as column.WRITE(...) and method calls on a column.
            If a Is Nothing Then Throw Unsupported("SET " & clause.GetType().Name)
            ' SET @variable = expression inside an UPDATE is refused in this stub, unlike SQL
            ' Server, which assigns the variable while updating.
            If a.Variable IsNot Nothing Then Throw Unsupported("SET @variable in UPDATE")
            Dim nm = a.Column.MultiPartIdentifier.Identifiers.Last().Value
            Dim col = t.FindColumn(nm)
            If col Is Nothing Then Throw New SqlServerError(207, "Invalid column name '" & nm & "'.")
            If col.IsIdentity Then Throw New SqlServerError(8102, "Cannot update identity column '" & col.Name & "'.")
            Dim x As TExpr
            If TypeOf a.NewValue Is DefaultLiteral Then
                x = New TExpr(LitValue(EvalDefault(t, col, f)), col.Type)
            Else
                x = tr.Expr(a.NewValue, sc)
            End If
            If a.AssignmentKind <> AssignmentKind.Equals Then
                Dim cur = New TExpr(QI(If(tsrc IsNot Nothing, tsrc.SqlAlias, targetAlias)) & "." & QI(col.Name), col.Type)
                Dim op = ""
                Select Case a.AssignmentKind
                    Case AssignmentKind.AddEquals : op = If(col.Type.IsText, "||", "+")
                    Case AssignmentKind.SubtractEquals : op = "-"
                    Case AssignmentKind.MultiplyEquals : op = "*"
                    Case AssignmentKind.DivideEquals : op = "/"
                    Case AssignmentKind.ModEquals : op = "%"
                    Case Else : Throw Unsupported("compound assignment")
                End Select
                x = New TExpr("(" & cur.Sql & " " & op & " " & x.Sql & ")", col.Type)
            End If
            If col.Nullable = False AndAlso x.IsNullLiteral Then
                Throw New SqlServerError(515, "Cannot insert the value NULL into column '" & col.Name & "', table '" & cat.Name & ".dbo." & t.Name & "'; column does not allow nulls. UPDATE fails.")
            End If
            setCols.Add(QI(col.Name))
            setVals.Add(SetValueSql(tr, t, col, x))
        Next
        Dim where = If(spec.WhereClause IsNot Nothing, tr.Pred(spec.WhereClause.SearchCondition, sc), Nothing)
        Dim top = ""
        If spec.TopRowFilter IsNot Nothing Then top = " LIMIT " & tr.Expr(spec.TopRowFilter.Expression, New QScope(Nothing)).Sql
        If tsrc IsNot Nothing Then
            ' The target is one of the FROM clause's sources: each target row takes the values of its joined row.
            Dim key = QI(tsrc.SqlAlias) & ".rowid"
            sql = prefix & "UPDATE " & t.SqlRef & " AS " & QI(targetAlias) & " SET (" & String.Join(", ", setCols) & ") = (SELECT " & String.Join(", ", setVals) &
                  " FROM " & fromSql & " WHERE " & key & " = " & QI(targetAlias) & ".rowid" & If(where Is Nothing, "", " AND " & where) & " LIMIT 1)" &
                  " WHERE " & QI(targetAlias) & ".rowid IN (SELECT " & key & " FROM " & fromSql & If(where Is Nothing, "", " WHERE " & where) & top & ")"
        ElseIf fromSql IsNot Nothing Then
            sql = prefix & "UPDATE " & t.SqlRef & " AS " & QI(targetAlias) & " SET " & String.Join(", ", setCols.Select(Function(c, i) c & " = " & setVals(i))) &
                  " FROM " & fromSql & If(where Is Nothing, "", " WHERE " & where)
            ' UPDATE TOP (n) combined with a FROM clause is refused here, unlike SQL Server, which
            ' accepts TOP with FROM.
            If top <> "" Then Throw Unsupported("UPDATE TOP with FROM")
        Else
            sql = prefix & "UPDATE " & t.SqlRef & " AS " & QI(targetAlias) & " SET " & String.Join(", ", setCols.Select(Function(c, i) c & " = " & setVals(i)))
            If top <> "" Then
                sql &= " WHERE rowid IN (SELECT " & QI(targetAlias) & ".rowid FROM " & t.SqlRef & " AS " & QI(targetAlias) & If(where Is Nothing, "", " WHERE " & where) & top & ")"
            ElseIf where IsNot Nothing Then
                sql &= " WHERE " & where
            End If
        End If
        If f.State.FmtOnly Then Return
        Dim n = RunNonQuery(cat, sql, tr.Params, f)
        EmitCount(f, n)
    End Sub

    ' ---- DELETE -----------------------------------------------------------------------------------------

    Private Sub ExecDelete(s As DeleteStatement, f As Frame)
        Dim spec = s.DeleteSpecification
        ' Any OUTPUT or OUTPUT INTO clause on a DELETE is refused in this stub, unlike SQL Server,
        ' which returns the deleted rows.
        If spec.OutputClause IsNot Nothing OrElse spec.OutputIntoClause IsNot Nothing Then Throw Unsupported("OUTPUT")
        Dim tr As New Translator(Me, f)
        Dim sc As New QScope(Nothing)
        Dim prefix = tr.Ctes(s.WithCtesAndXmlNamespaces, sc)
        Dim t As TableInfo
        Dim sql As String
        Dim top = ""
        If spec.TopRowFilter IsNot Nothing Then top = " LIMIT " & tr.Expr(spec.TopRowFilter.Expression, New QScope(Nothing)).Sql
        Dim tsrc As QSource = Nothing
        Dim fromSql As String = Nothing
        If spec.FromClause IsNot Nothing Then
            fromSql = String.Join(", ", spec.FromClause.TableReferences.Select(Function(r) tr.TableRef(r, sc)))
            tsrc = TargetSource(spec.Target, sc)
        End If
        If tsrc IsNot Nothing Then
            t = tsrc.Table
            Dim where = If(spec.WhereClause IsNot Nothing, tr.Pred(spec.WhereClause.SearchCondition, sc), Nothing)
            sql = prefix & "DELETE FROM " & t.SqlRef & " WHERE rowid IN (SELECT " & QI(tsrc.SqlAlias) & ".rowid FROM " & fromSql & If(where Is Nothing, "", " WHERE " & where) & top & ")"
        Else
            t = TargetTable(spec.Target, f)
            Dim nt = TryCast(spec.Target, NamedTableReference)
            Dim targetAlias = If(nt IsNot Nothing, If(nt.Alias IsNot Nothing, nt.Alias.Value, nt.SchemaObject.BaseIdentifier.Value), DirectCast(spec.Target, VariableTableReference).Variable.Name)
            Dim own As New QScope(Nothing)
            tr.AddTableSource(t, targetAlias, own)
            sc.Sources.Insert(0, own.Sources(0))
            Dim where = If(spec.WhereClause IsNot Nothing, tr.Pred(spec.WhereClause.SearchCondition, sc), Nothing)
            If fromSql IsNot Nothing Then
                ' The target is not in the FROM clause: its rows that have a match there go.
                Dim inner As New QScope(Nothing)
                sql = prefix & "DELETE FROM " & t.SqlRef & " AS " & QI(targetAlias) & " WHERE EXISTS (SELECT 1 FROM " & fromSql & If(where Is Nothing, "", " WHERE " & where) & ")"
                ' DELETE TOP (n) combined with a second FROM clause is refused here, unlike SQL
                ' Server, which accepts it.
                If top <> "" Then Throw Unsupported("DELETE TOP with FROM")
            ElseIf top <> "" Then
                sql = prefix & "DELETE FROM " & t.SqlRef & " WHERE rowid IN (SELECT " & QI(targetAlias) & ".rowid FROM " & t.SqlRef & " AS " & QI(targetAlias) & If(where Is Nothing, "", " WHERE " & where) & top & ")"
            Else
                sql = prefix & "DELETE FROM " & t.SqlRef & " AS " & QI(targetAlias) & If(where Is Nothing, "", " WHERE " & where)
            End If
        End If
        ' Deleting from a table of another database is refused in this stub, unlike SQL Server,
        ' which accepts a three-part target name.
        If t.Catalog IsNot tr.Cat Then Throw Unsupported("DELETE from another database's table")
        If f.State.FmtOnly Then Return
        Dim n = RunNonQuery(t.Catalog, sql, tr.Params, f)
        EmitCount(f, n)
    End Sub

    ' ---- EXEC -------------------------------------------------------------------------------------------

    Private Sub ExecExecute(s As ExecuteStatement, f As Frame)
        ExecSpec(s.ExecuteSpecification, f)
    End Sub

    Private Sub ExecSpec(spec As ExecuteSpecification, f As Frame)
        ' EXEC ... AT a linked server is refused here, unlike SQL Server, which sends the command
        ' to that server.
        If spec.LinkedServer IsNot Nothing Then Throw Unsupported("EXEC AT linked server")
        Dim ent = spec.ExecutableEntity
        If TypeOf ent Is ExecutableStringList Then
            Dim sl = DirectCast(ent, ExecutableStringList)
            Dim sb As New StringBuilder()
            For Each v In sl.Strings
                Dim r = EvalScalar(v, f)
                If Not IsNull(r.Value) Then sb.Append(ToText(r.Value, r.Type, 0))
            Next
            Dim child = f.Child(sb.ToString())
            Try
                RunText(sb.ToString(), child)
            Finally
                f.RowCount = child.RowCount
                If Not IsNull(child.ScopeIdentity) Then f.ScopeIdentity = child.ScopeIdentity
                EndFrame(child)
            End Try
            Return
        End If
        Dim pr = DirectCast(ent, ExecutableProcedureReference)
        Dim nameParts As List(Of String)
        If pr.ProcedureReference.ProcedureVariable IsNot Nothing Then
            Dim r = EvalScalar(pr.ProcedureReference.ProcedureVariable, f)
            nameParts = ParseMultiPart(ToText(r.Value, r.Type, 0))
        Else
            nameParts = pr.ProcedureReference.ProcedureReference.Name.Identifiers.Select(Function(x) x.Value).ToList()
        End If
        Dim args As New List(Of ProcArg)
        If pr.Parameters IsNot Nothing Then
            For Each p As ExecuteParameter In pr.Parameters
                Dim a As New ProcArg With {.Name = If(p.Variable IsNot Nothing, p.Variable.Name, Nothing), .IsOutput = p.IsOutput}
                If TypeOf p.ParameterValue Is DefaultLiteral Then
                    a.IsDefault = True
                Else
                    Dim colRef = TryCast(p.ParameterValue, ColumnReferenceExpression)
                    If colRef IsNot Nothing AndAlso colRef.MultiPartIdentifier IsNot Nothing AndAlso colRef.MultiPartIdentifier.Count = 1 Then
                        ' A bare word is a string argument (EXEC proc abc).
                        a.Value = colRef.MultiPartIdentifier.Identifiers(0).Value
                        a.Type = TType.NVarChar(128)
                    ElseIf TypeOf p.ParameterValue Is IdentifierLiteral Then
                        a.Value = DirectCast(p.ParameterValue, IdentifierLiteral).Value
                        a.Type = TType.NVarChar(128)
                    Else
                        Dim r = EvalScalar(p.ParameterValue, f)
                        a.Value = r.Value
                        a.Type = r.Type
                    End If
                    If p.IsOutput Then
                        Dim vr = TryCast(p.ParameterValue, VariableReference)
                        If vr IsNot Nothing Then a.OutVar = f.GetVar(vr.Name)
                    End If
                End If
                args.Add(a)
            Next
        End If
        Dim rc = CallProcedure(nameParts, args, f)
        For Each a In args
            If a.OutVar IsNot Nothing AndAlso a.OutType IsNot Nothing Then
                a.OutVar.Value = ConvertValue(a.Value, a.OutType, a.OutVar.Type, Nothing, f.State.DateFormat)
            End If
        Next
        If spec.Variable IsNot Nothing Then
            f.GetVar(spec.Variable.Name).Value = CLng(rc)
        End If
    End Sub

    ''' <summary>Calls a stored procedure (system or stored in the catalog); returns its return code.</summary>
    Friend Function CallProcedure(nameParts As List(Of String), args As List(Of ProcArg), f As Frame) As Integer
        Dim baseName = nameParts.Last()
        Dim sys = SystemProcedure(baseName, args, f)
        If sys.HasValue Then Return sys.Value
        Dim db = If(nameParts.Count >= 3, nameParts(nameParts.Count - 3), "")
        Dim cat = If(db = "", CatalogOf(f), GetCatalog(db))
        If cat Is Nothing Then Throw New SqlServerError(2812, "Could not find stored procedure '" & String.Join(".", nameParts) & "'.")
        Dim m As ModuleInfo = Nothing
        If Not cat.Modules.TryGetValue(baseName, m) OrElse m.Type <> "P" Then
            Throw New SqlServerError(2812, "Could not find stored procedure '" & String.Join(".", nameParts.Where(Function(x) x <> "")) & "'.")
        End If
        Dim body = TryCast(ParseModule(m), ProcedureStatementBody)
        If body Is Nothing Then Throw New SqlServerError(2812, "Could not find stored procedure '" & baseName & "'.")
        Dim child = f.Child(m.Definition)
        child.ProcName = m.Name
        Dim savedDb = f.Session.Database
        Dim savedNoCount = f.Session.NoCount
        If db <> "" Then f.Session.Database = cat.Name
        Try
            BindParameters(m.Name, body.Parameters, args, child)
            ExecList(body.StatementList, child)
            For Each a In args
                Dim pv As VarInfo = Nothing
                If a.IsOutput AndAlso a.OutParamName IsNot Nothing AndAlso child.Vars.TryGetValue(a.OutParamName, pv) Then
                    a.Value = pv.Value
                    a.OutType = pv.Type
                End If
            Next
            Return child.ReturnValue
        Finally
            f.Session.Database = savedDb
            f.Session.NoCount = savedNoCount
            f.RowCount = child.RowCount
            EndFrame(child)
        End Try
    End Function

    ''' <summary>Binds call arguments to a procedure's parameters (by name or position, with defaults) as variables of the frame.</summary>
    Private Sub BindParameters(procName As String, ps As IList(Of ProcedureParameter), args As List(Of ProcArg), child As Frame)
        Dim positional = 0
        Dim usedNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim byName As New Dictionary(Of String, ProcArg)(StringComparer.OrdinalIgnoreCase)
        Dim seenNamed = False
        Dim posArgs As New List(Of ProcArg)
        For Each a In args
            If a.Name IsNot Nothing Then
                seenNamed = True
                If Not ps.Any(Function(p) String.Equals(p.VariableName.Value, a.Name, StringComparison.OrdinalIgnoreCase)) Then
                    Throw New SqlServerError(8145, a.Name & " is not a parameter for procedure " & procName & ".")
                End If
                byName(a.Name) = a
            Else
                If seenNamed Then Throw New SqlServerError(119, "Must pass parameter number " & (posArgs.Count + byName.Count + 1) & " and subsequent parameters as '@name = value'. After the form '@name = value' has been used, all subsequent parameters must be passed in the form '@name = value'.")
                posArgs.Add(a)
            End If
        Next
        If posArgs.Count > ps.Count Then Throw New SqlServerError(8144, "Procedure or function " & procName & " has too many arguments specified.")
        For i = 0 To ps.Count - 1
            Dim p = ps(i)
            Dim nm = p.VariableName.Value
            Dim t = TType.FromRef(p.DataType)
            Dim v As New VarInfo With {.Name = nm, .Type = t}
            Dim a As ProcArg = Nothing
            If i < posArgs.Count Then a = posArgs(i) Else byName.TryGetValue(nm, a)
            If a IsNot Nothing AndAlso Not a.IsDefault Then
                v.Value = ConvertValue(a.Value, If(a.Type, TType.Unknown), t, Nothing, child.State.DateFormat)
                a.OutParamName = nm
            ElseIf p.Value IsNot Nothing Then
                Dim r = EvalScalar(p.Value, child)
                v.Value = ConvertValue(r.Value, r.Type, t, Nothing, child.State.DateFormat)
                If a IsNot Nothing Then a.OutParamName = nm
            Else
                Throw New SqlServerError(201, "Procedure or function '" & procName & "' expects parameter '" & nm & "', which was not supplied.")
            End If
            child.Vars(nm) = v
        Next
    End Sub

    ' ---- system procedures --------------------------------------------------------------------------------

    Private Function ArgText(args As List(Of ProcArg), i As Integer, Optional name As String = Nothing) As String
        Dim a As ProcArg = Nothing
        If name IsNot Nothing Then a = args.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
        If a Is Nothing AndAlso i < args.Count AndAlso (args(i).Name Is Nothing OrElse name Is Nothing) Then a = args(i)
        If a Is Nothing OrElse IsNull(a.Value) Then Return Nothing
        Return ToText(a.Value, If(a.Type, TType.Unknown), 0)
    End Function

    ''' <summary>The system procedures the stand-in knows; Nothing when the name is not one.</summary>
    Private Function SystemProcedure(name As String, args As List(Of ProcArg), f As Frame) As Integer?
        Select Case name.ToLowerInvariant()
            Case "sp_executesql"
                SpExecuteSql(args, f)
                Return 0
            Case "sp_addrolemember"
                Dim role = ArgText(args, 0, "@rolename"), member = ArgText(args, 1, "@membername")
                Dim cat = CatalogOf(f)
                If IsNull(cat.Scalar("SELECT role FROM __rolemembers WHERE role=@a0 AND member=@a1", role, member)) Then
                    cat.Exec("INSERT INTO __rolemembers (role, member) VALUES (@a0, @a1)", role, member)
                End If
                Return 0
            Case "sp_droprolemember"
                CatalogOf(f).Exec("DELETE FROM __rolemembers WHERE role=@a0 AND member=@a1", ArgText(args, 0, "@rolename"), ArgText(args, 1, "@membername"))
                Return 0
            ' Each of these procedures returns 0 and changes nothing in this stub, unlike SQL
            ' Server, where for example sp_addrole creates a role, sp_configure changes a server
            ' option and sp_rename-like effects or statistics updates really happen.
            Case "sp_addrole", "sp_grantdbaccess", "sp_grantlogin", "sp_defaultdb", "sp_defaultlanguage", "sp_configure", "sp_changedbowner", "sp_set_session_context", "sp_updatestats", "sp_recompile", "sp_refreshview", "sp_addsrvrolemember", "sp_dboption", "sp_reset_connection"
                Return 0
            Case "sp_rename"
                SpRename(ArgText(args, 0, "@objname"), ArgText(args, 1, "@newname"), ArgText(args, 2, "@objtype"), f)
                Return 0
            Case "sp_helptext"
                Dim cat = CatalogOf(f)
                Dim m As ModuleInfo = Nothing
                If Not cat.Modules.TryGetValue(ParseMultiPart(ArgText(args, 0, "@objname")).Last(), m) Then Throw New SqlServerError(15009, "The object '" & ArgText(args, 0) & "' does not exist in database '" & cat.Name & "' or is invalid for this operation.")
                Dim lines = m.Definition.Replace(vbCrLf, vbLf).Split(vbLf(0)).Select(Function(l) New Object() {l & vbCrLf}).ToList()
                f.Emit(MakeOutcome(New List(Of OutCol) From {New OutCol With {.Name = "Text", .Type = TType.NVarChar(255)}}, lines))
                Return 0
            Case "sp_tablecollations_100", "sp_tablecollations_90", "sp_tablecollations"
                Dim t = FindTable(f, ParseMultiPart(ArgText(args, 0, "@object")))
                Dim rows As New List(Of Object())
                If t IsNot Nothing Then
                    Dim i = 0
                    For Each c In t.Columns
                        i += 1
                        Dim isStr = c.Type.IsString
                        Dim coll As Object = If(isStr, CObj(New Byte() {&H8, &H4, &HD0, &H0, &H0}), DBNull.Value)
                        ' Every string column is reported with the same fixed collation name and
                        ' bytes in this stub, unlike SQL Server, which reports each column's own
                        ' collation.
                        Dim collName As Object = If(isStr, CObj("Greek_CI_AS"), DBNull.Value)
                        rows.Add(New Object() {CLng(i), c.Name, coll, coll, coll, collName, collName, collName})
                    Next
                End If
                Dim cols As New List(Of OutCol) From {
                    New OutCol With {.Name = "colid", .Type = TType.Int()}, New OutCol With {.Name = "name", .Type = TType.NVarChar(128)},
                    New OutCol With {.Name = "tds_collation_100", .Type = New TType("binary", 5)}, New OutCol With {.Name = "tds_collation_90", .Type = New TType("binary", 5)},
                    New OutCol With {.Name = "tds_collation_80", .Type = New TType("binary", 5)}, New OutCol With {.Name = "collation_100", .Type = TType.NVarChar(128)},
                    New OutCol With {.Name = "collation_90", .Type = TType.NVarChar(128)}, New OutCol With {.Name = "collation_80", .Type = TType.NVarChar(128)}}
                If name.ToLowerInvariant() = "sp_tablecollations_90" Then
                    cols.RemoveAt(2) : cols.RemoveAt(4)
                    rows = rows.Select(Function(r) New Object() {r(0), r(1), r(3), r(4), r(6), r(7)}).ToList()
                End If
                f.Emit(MakeOutcome(cols, rows))
                Return 0
            ' Only the value names BackupDirectory, DefaultData and DefaultLog give a result here,
            ' all built from the engine's data folder, unlike SQL Server, which reads the
            ' requested registry key and value.
            Case "xp_instance_regread", "xp_regread"
                Dim valueName = ArgText(args, 2)
                Dim result As String = Nothing
                Select Case If(valueName, "").ToLowerInvariant()
                    Case "backupdirectory" : result = Path.Combine(_dataFolder, "Backup")
                    Case "defaultdata", "defaultlog" : result = _dataFolder
                End Select
                ' Reading BackupDirectory also creates that folder in this stub; SQL Server's
                ' registry read creates no folder.
                If result IsNot Nothing AndAlso valueName.Equals("BackupDirectory", StringComparison.OrdinalIgnoreCase) Then IO.Directory.CreateDirectory(result)
                If args.Count > 3 AndAlso args(3).IsOutput Then
                    args(3).Value = If(result, CObj(DBNull.Value))
                    args(3).OutType = TType.NVarChar(4000)
                Else
                    f.Emit(MakeOutcome(New List(Of OutCol) From {New OutCol With {.Name = "Value", .Type = TType.NVarChar(128)}, New OutCol With {.Name = "Data", .Type = TType.NVarChar(4000)}},
                                       New List(Of Object()) From {New Object() {valueName, If(result, CObj(DBNull.Value))}}))
                End If
                Return 0
            Case "xp_dirtree"
                Dim dir = HostPath(ArgText(args, 0, "@path"))
                Dim depth = If(args.Count > 1, CInt(CLng(ConvertValue(args(1).Value, args(1).Type, TType.Int(), Nothing, "mdy"))), 0)
                Dim withFiles = args.Count > 2 AndAlso CLng(ConvertValue(args(2).Value, args(2).Type, TType.Int(), Nothing, "mdy")) <> 0
                Dim rows As New List(Of Object())
                If IO.Directory.Exists(dir) Then
                    DirTree(dir, 1, If(depth <= 0, Integer.MaxValue, depth), withFiles, rows)
                End If
                Dim cols As New List(Of OutCol) From {New OutCol With {.Name = "subdirectory", .Type = TType.NVarChar(512)}, New OutCol With {.Name = "depth", .Type = TType.Int()}}
                If withFiles Then cols.Add(New OutCol With {.Name = "file", .Type = TType.Int()})
                If Not withFiles Then rows = rows.Select(Function(r) New Object() {r(0), r(1)}).ToList()
                f.Emit(MakeOutcome(cols, rows))
                Return 0
            Case "xp_delete_file"
                ' xp_delete_file type, folder, extension, date[, subfolders]: deletes backup files older than the date;
                ' xp_delete_file type, file: deletes that one backup file.
                Dim folder = HostPath(ArgText(args, 1))
                If args.Count = 2 AndAlso IO.File.Exists(folder) Then
                    IO.File.Delete(folder)
                    Return 0
                End If
                Dim ext = If(ArgText(args, 2), "bak").TrimStart("."c)
                Dim before = If(args.Count > 3, Udfs.Dt(args(3).Value), DateTime.MaxValue)
                If IO.Directory.Exists(folder) Then
                    For Each fl In IO.Directory.GetFiles(folder, "*." & ext)
                        If IO.File.GetLastWriteTime(fl) < before Then IO.File.Delete(fl)
                    Next
                End If
                Return 0
            ' These informational procedures are refused as unsupported here, unlike SQL Server,
            ' which returns their result sets.
            Case "sp_who", "sp_who2", "sp_lock", "sp_spaceused", "sp_helpdb", "sp_help", "sp_columns", "sp_tables", "sp_databases"
                Throw Unsupported(name)
        End Select
        Return Nothing
    End Function

    Private Sub DirTree(dir As String, level As Integer, maxDepth As Integer, withFiles As Boolean, rows As List(Of Object()))
        For Each d In IO.Directory.GetDirectories(dir).OrderBy(Function(x) x)
            rows.Add(New Object() {IO.Path.GetFileName(d), CLng(level), 0L})
            If level < maxDepth Then DirTree(d, level + 1, maxDepth, withFiles, rows)
        Next
        If withFiles Then
            For Each fl In IO.Directory.GetFiles(dir).OrderBy(Function(x) x)
                rows.Add(New Object() {IO.Path.GetFileName(fl), CLng(level), 1L})
            Next
        End If
    End Sub

    ''' <summary>sp_executesql: the statement, the parameter declarations, then the values.</summary>
    Private Sub SpExecuteSql(args As List(Of ProcArg), f As Frame)
        Dim stmtArg = args.FirstOrDefault(Function(a) String.Equals(a.Name, "@stmt", StringComparison.OrdinalIgnoreCase))
        If stmtArg Is Nothing AndAlso args.Count > 0 Then stmtArg = args(0)
        If stmtArg Is Nothing Then Throw New SqlServerError(201, "Procedure or function 'sp_executesql' expects parameter '@statement', which was not supplied.")
        Dim text = ToText(stmtArg.Value, If(stmtArg.Type, TType.Unknown), 0)
        Dim rest = args.Where(Function(a) a IsNot stmtArg).ToList()
        Dim declArg = rest.FirstOrDefault(Function(a) String.Equals(a.Name, "@params", StringComparison.OrdinalIgnoreCase))
        If declArg Is Nothing AndAlso rest.Count > 0 AndAlso rest(0).Name Is Nothing Then declArg = rest(0)
        If declArg IsNot Nothing Then rest.Remove(declArg)
        Dim child = f.Child(text)
        Dim decls As New List(Of Tuple(Of String, TType, Boolean))
        If declArg IsNot Nothing AndAlso Not IsNull(declArg.Value) Then
            For Each part In SplitTopLevel(ToText(declArg.Value, TType.Unknown, 0))
                Dim m = System.Text.RegularExpressions.Regex.Match(part.Trim(), "^(@\S+)\s+(?:AS\s+)?(.+?)(\s*=\s*.+?)?(\s+(OUTPUT|OUT))?(\s+READONLY)?$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                If Not m.Success Then Throw New SqlServerError(102, "Incorrect syntax near '" & part.Trim() & "'.")
                decls.Add(Tuple.Create(m.Groups(1).Value, TType.Parse(m.Groups(2).Value), m.Groups(4).Success))
            Next
        End If
        For i = 0 To decls.Count - 1
            Dim d = decls(i)
            Dim a = rest.FirstOrDefault(Function(x) String.Equals(x.Name, d.Item1, StringComparison.OrdinalIgnoreCase))
            If a Is Nothing AndAlso i < rest.Count AndAlso rest(i).Name Is Nothing Then a = rest(i)
            Dim v As New VarInfo With {.Name = d.Item1, .Type = d.Item2}
            If a IsNot Nothing Then
                v.Value = ConvertValue(a.Value, If(a.Type, TType.Unknown), d.Item2, Nothing, f.State.DateFormat)
                a.OutParamName = d.Item1
            ElseIf Not d.Item3 Then
                Throw New SqlServerError(8178, "The parameterized query '(" & ToText(declArg.Value, TType.Unknown, 0) & ")' expects the parameter '" & d.Item1 & "', which was not supplied.")
            End If
            child.Vars(d.Item1) = v
        Next
        Try
            RunText(text, child)
            For Each a In args
                If a.IsOutput AndAlso a.OutParamName IsNot Nothing Then
                    Dim v = child.Vars(a.OutParamName)
                    a.Value = v.Value
                    a.OutType = v.Type
                End If
            Next
        Finally
            f.RowCount = child.RowCount
            EndFrame(child)
        End Try
    End Sub

    ''' <summary>Splits a comma list at the commas outside parentheses.</summary>
    Friend Shared Function SplitTopLevel(s As String) As List(Of String)
        Dim res As New List(Of String)
        Dim depth = 0
        Dim sb As New StringBuilder()
        For Each c In s
            If c = "("c Then depth += 1
            If c = ")"c Then depth -= 1
            If c = ","c AndAlso depth = 0 Then
                If sb.ToString().Trim() <> "" Then res.Add(sb.ToString())
                sb.Clear()
            Else
                sb.Append(c)
            End If
        Next
        If sb.ToString().Trim() <> "" Then res.Add(sb.ToString())
        Return res
    End Function
End Class
