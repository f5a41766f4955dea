' Part of the SQL Server stand-in: T-SQL data definition and administration (tables, procedures, views, databases, BACKUP/RESTORE, logins, DBCC).
Option Strict Off
Option Explicit On
Option Infer On

Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Text
Imports Microsoft.SqlServer.TransactSql.ScriptDom

''' <summary>A catalog view made from the engine's own state (logins, databases, services).</summary>
Friend Class VirtualTable
    Public Sql As String
    Public Columns As New List(Of OutCol)
End Class

Partial Public Class SqlEngine

    Private Function ExecOther(st As TSqlStatement, f As Frame) As Flow
        Select Case True
            Case TypeOf st Is CreateTableStatement
                Dim s = DirectCast(st, CreateTableStatement)
                If s.SelectStatement IsNot Nothing OrElse s.Definition Is Nothing Then Throw Unsupported("CREATE TABLE AS SELECT")
                Dim parts = s.SchemaObjectName.Identifiers.Select(Function(x) x.Value).ToList()
                Dim cat = If(parts.Count >= 3 AndAlso parts(parts.Count - 3) <> "" AndAlso Not parts(parts.Count - 3).Equals("tempdb", StringComparison.OrdinalIgnoreCase), GetCatalog(parts(parts.Count - 3)), CatalogOf(f))
                If cat Is Nothing Then Throw New SqlServerError(2702, "Database '" & parts(parts.Count - 3) & "' does not exist.")
                Dim t = TableFromDefinition(parts.Last(), s.Definition, f)
                CreateTableObject(t, cat, f)
            Case TypeOf st Is AlterTableAddTableElementStatement
                AlterAdd(DirectCast(st, AlterTableAddTableElementStatement), f)
            Case TypeOf st Is AlterTableAlterColumnStatement
                AlterColumn(DirectCast(st, AlterTableAlterColumnStatement), f)
            Case TypeOf st Is AlterTableDropTableElementStatement
                AlterDrop(DirectCast(st, AlterTableDropTableElementStatement), f)
            Case TypeOf st Is AlterTableConstraintModificationStatement, TypeOf st Is AlterTableSetStatement, TypeOf st Is AlterTableTriggerModificationStatement
                ' Only checks that the table exists; unlike SQL Server, adding or changing
                ' constraints, enabling or disabling triggers or constraints, and ALTER TABLE SET
                ' options change nothing in this stub.
                RequireTable(DirectCast(st, AlterTableStatement).SchemaObjectName, f)
            Case TypeOf st Is DropTableStatement
                Dim s = DirectCast(st, DropTableStatement)
                For Each so In s.Objects
                    Dim t = FindTable(f, so.Identifiers.Select(Function(x) x.Value).ToList())
                    If t Is Nothing Then
                        If s.IsIfExists Then Continue For
                        Throw New SqlServerError(3701, "Cannot drop the table '" & String.Join(".", so.Identifiers.Select(Function(x) x.Value)) & "', because it does not exist or you do not have permission.", 11)
                    End If
                    DropTableObject(t, f)
                Next
            Case TypeOf st Is TruncateTableStatement
                Dim t = RequireTable(DirectCast(st, TruncateTableStatement).TableName, f)
                t.Catalog.Exec("DELETE FROM " & t.SqlRef)
                If t.IdentityColumn IsNot Nothing Then
                    t.IdentCurrent = t.IdentityColumn.Seed
                    t.IdentUsed = False
                    t.Catalog.SaveIdentity(t)
                End If
            Case TypeOf st Is CreateIndexStatement
                Dim s = DirectCast(st, CreateIndexStatement)
                Dim t = RequireTable(s.OnName, f)
                Dim cols = s.Columns.Select(Function(c As ColumnWithSortOrder)
                                                Dim nm = c.Column.MultiPartIdentifier.Identifiers.Last().Value
                                                Dim col = t.FindColumn(nm)
                                                If col Is Nothing Then Throw New SqlServerError(1911, "Column name '" & nm & "' does not exist in the target table or view.")
                                                Return QI(col.Name)
                                            End Function).ToList()
                Dim idx = If(t.IsTemp, "temp.", "") & QI("ix~" & t.Name & "~" & s.Name.Value)
                ' IF NOT EXISTS makes a second CREATE INDEX with a name already used on the table
                ' a silent no-op, where SQL Server raises error 1913.
                RunNonQuery(t.Catalog, "CREATE " & If(s.Unique, "UNIQUE ", "") & "INDEX IF NOT EXISTS " & idx & " ON " & If(t.IsTemp, QI(t.SqlRef.Substring(5).Trim(""""c)), t.SqlRef) & " (" & String.Join(", ", cols) & ")", Nothing, f)
            Case TypeOf st Is DropIndexStatement
                For Each c In DirectCast(st, DropIndexStatement).DropIndexClauses
                    Dim dc = TryCast(c, DropIndexClause)
                    If dc IsNot Nothing AndAlso dc.Object IsNot Nothing Then
                        Dim t = FindTable(f, dc.Object.Identifiers.Select(Function(x) x.Value).ToList())
                        ' A DROP INDEX whose table or index is not found does nothing here, where
                        ' SQL Server raises error 3701.
                        If t IsNot Nothing Then t.Catalog.Exec("DROP INDEX IF EXISTS " & If(t.IsTemp, "temp.", "") & QI("ix~" & t.Name & "~" & dc.Index.Value))
                    End If
                Next
            Case TypeOf st Is AlterIndexStatement, TypeOf st Is CreateStatisticsStatement, TypeOf st Is UpdateStatisticsStatement, TypeOf st Is DropStatisticsStatement
                ' Nothing to keep.
            Case TypeOf st Is ProcedureStatementBody
                DefineModule(DirectCast(st, ProcedureStatementBody), f)
            Case TypeOf st Is ViewStatementBody
                DefineView(DirectCast(st, ViewStatementBody), f)
            Case TypeOf st Is DropProcedureStatement, TypeOf st Is DropViewStatement
                Dim s = DirectCast(st, DropObjectsStatement)
                Dim isProc = TypeOf st Is DropProcedureStatement
                For Each so In s.Objects
                    Dim cat = CatalogOf(f)
                    Dim m As ModuleInfo = Nothing
                    ' Looks only at the current database and the base name, so any database or
                    ' schema part of the name is ignored, unlike SQL Server.
                    If Not cat.Modules.TryGetValue(so.BaseIdentifier.Value, m) OrElse m.Type <> If(isProc, "P", "V") Then
                        If s.IsIfExists Then Continue For
                        Throw New SqlServerError(3701, "Cannot drop the " & If(isProc, "procedure", "view") & " '" & so.BaseIdentifier.Value & "', because it does not exist or you do not have permission.", 11)
                    End If
                    cat.Modules.Remove(m.Name)
                    cat.DeleteObject(m.ObjectId)
                Next
            Case TypeOf st Is CreateDatabaseStatement
                ' Only the name is used; file specifications, LOG ON, COLLATE and other options of
                ' CREATE DATABASE are ignored in this stub.
                CreateDatabase(DirectCast(st, CreateDatabaseStatement).DatabaseName.Value)
            Case TypeOf st Is DropDatabaseStatement
                Dim s = DirectCast(st, DropDatabaseStatement)
                For Each d In s.Databases
                    DropDatabase(d.Value, s.IsIfExists, f)
                Next
            Case TypeOf st Is AlterDatabaseStatement
                Dim s = DirectCast(st, AlterDatabaseStatement)
                ' Only checks that the database exists; unlike SQL Server, no ALTER DATABASE
                ' option takes effect, and sys.databases keeps reporting its fixed values.
                If s.DatabaseName IsNot Nothing AndAlso GetCatalog(s.DatabaseName.Value) Is Nothing Then
                    Throw New SqlServerError(5011, "User does not have permission to alter database '" & s.DatabaseName.Value & "', the database does not exist, or the database is not in a state that allows access checks.")
                End If
            Case TypeOf st Is BackupDatabaseStatement
                BackupDatabase(DirectCast(st, BackupDatabaseStatement), f)
            Case TypeOf st Is BackupTransactionLogStatement
                ' The stand-in keeps no transaction log.
            Case TypeOf st Is RestoreStatement
                RestoreDatabase(DirectCast(st, RestoreStatement), f)
            Case TypeOf st Is CreateLoginStatement
                CreateLogin(DirectCast(st, CreateLoginStatement), f)
            Case TypeOf st Is AlterLoginOptionsStatement
                Dim s = DirectCast(st, AlterLoginOptionsStatement)
                Dim master = GetCatalog("master")
                For Each o In s.Options
                    Dim pw = TryCast(o, PasswordAlterPrincipalOption)
                    ' Unlike SQL Server, no error is raised for a login that does not exist; the
                    ' UPDATE simply matches no row, and OLD_PASSWORD and other options are
                    ' ignored.
                    If pw IsNot Nothing Then master.Exec("UPDATE __principals SET password=@a1 WHERE kind='S' AND name=@a0", s.Name.Value, pw.Password.Value)
                Next
            Case TypeOf st Is AlterLoginStatement
                ' Enable, disable and the like: accepted.
            Case TypeOf st Is DropLoginStatement
                Dim s = DirectCast(st, DropLoginStatement)
                Dim master = GetCatalog("master")
                If IsNull(master.Scalar("SELECT name FROM __principals WHERE kind='S' AND name=@a0", s.Name.Value)) Then
                    If Not s.IsIfExists Then Throw New SqlServerError(15151, "Cannot drop the login '" & s.Name.Value & "', because it does not exist or you do not have permission.")
                Else
                    master.Exec("DELETE FROM __principals WHERE kind='S' AND name=@a0", s.Name.Value)
                End If
            Case TypeOf st Is CreateUserStatement
                Dim s = DirectCast(st, CreateUserStatement)
                Dim cat = CatalogOf(f)
                ' The login named with FOR LOGIN is not checked to exist here, where SQL Server
                ' raises error 15007 for an unknown login.
                If Not IsNull(cat.Scalar("SELECT name FROM __principals WHERE name=@a0", s.Name.Value)) OrElse {"dbo", "guest", "public", "sys", "INFORMATION_SCHEMA"}.Contains(s.Name.Value, StringComparer.OrdinalIgnoreCase) Then
                    Throw New SqlServerError(15023, "User, group, or role '" & s.Name.Value & "' already exists in the current database.")
                End If
                Dim login = If(s.UserLoginOption IsNot Nothing AndAlso s.UserLoginOption.Identifier IsNot Nothing, s.UserLoginOption.Identifier.Value, s.Name.Value)
                cat.Exec("INSERT INTO __principals (name, kind, login_name, create_date) VALUES (@a0, 'U', @a1, @a2)", s.Name.Value, login, Canon(DateTime.Now))
            Case TypeOf st Is AlterUserStatement
                ' Accepted.
            Case TypeOf st Is DropUserStatement, TypeOf st Is DropRoleStatement
                Dim s = DirectCast(st, DropUnownedObjectStatement)
                Dim cat = CatalogOf(f)
                Dim kind = If(TypeOf st Is DropUserStatement, "U", "R")
                If IsNull(cat.Scalar("SELECT name FROM __principals WHERE kind=@a1 AND name=@a0", s.Name.Value, kind)) Then
                    If Not s.IsIfExists Then Throw New SqlServerError(15151, "Cannot drop the " & If(kind = "U", "user", "role") & " '" & s.Name.Value & "', because it does not exist or you do not have permission.")
                Else
                    cat.Exec("DELETE FROM __principals WHERE kind=@a1 AND name=@a0", s.Name.Value, kind)
                    cat.Exec("DELETE FROM __rolemembers WHERE member=@a0 OR role=@a0", s.Name.Value)
                End If
            Case TypeOf st Is CreateRoleStatement
                Dim s = DirectCast(st, CreateRoleStatement)
                Dim cat = CatalogOf(f)
                If Not IsNull(cat.Scalar("SELECT name FROM __principals WHERE name=@a0", s.Name.Value)) Then
                    Throw New SqlServerError(15023, "User, group, or role '" & s.Name.Value & "' already exists in the current database.")
                End If
                cat.Exec("INSERT INTO __principals (name, kind, create_date) VALUES (@a0, 'R', @a1)", s.Name.Value, Canon(DateTime.Now))
            Case TypeOf st Is AlterRoleStatement
                Dim s = DirectCast(st, AlterRoleStatement)
                Dim cat = CatalogOf(f)
                Dim add = TryCast(s.Action, AddMemberAlterRoleAction)
                If add IsNot Nothing Then
                    ' Neither the role nor the member is checked to exist, where SQL Server raises
                    ' error 15151 for an unknown principal.
                    cat.Exec("INSERT INTO __rolemembers (role, member) VALUES (@a0, @a1)", s.Name.Value, add.Member.Value)
                End If
                Dim drop = TryCast(s.Action, DropMemberAlterRoleAction)
                If drop IsNot Nothing Then cat.Exec("DELETE FROM __rolemembers WHERE role=@a0 AND member=@a1", s.Name.Value, drop.Member.Value)
            Case TypeOf st Is SecurityStatement
                RecordPermission(DirectCast(st, SecurityStatement), f)
            Case TypeOf st Is CreateSchemaStatement
                Dim s = DirectCast(st, CreateSchemaStatement)
                ' No schema is recorded: unlike SQL Server, only the statements inside CREATE
                ' SCHEMA run, and sys.schemas still lists its fixed rows.
                If s.StatementList IsNot Nothing Then ExecList(s.StatementList, f)
            Case TypeOf st Is DbccStatement
                Dbcc(DirectCast(st, DbccStatement), f)
            Case TypeOf st Is SetTransactionIsolationLevelStatement, TypeOf st Is SetTextSizeStatement, TypeOf st Is SetRowCountStatement,
                 TypeOf st Is SetStatisticsStatement, TypeOf st Is SetOffsetsStatement, TypeOf st Is SetErrorLevelStatement,
                 TypeOf st Is ExecuteAsStatement, TypeOf st Is RevertStatement, TypeOf st Is SetOnOffStatement
                ' Session options with nothing to keep.
            Case TypeOf st Is CreateFunctionStatement
                ' Functions, triggers, MERGE and cursors, all supported by SQL Server, throw in
                ' this stub.
                Throw Unsupported("CREATE FUNCTION")
            Case TypeOf st Is CreateTriggerStatement
                Throw Unsupported("CREATE TRIGGER")
            Case TypeOf st Is MergeStatement
                Throw Unsupported("MERGE")
            Case TypeOf st Is DeclareCursorStatement, TypeOf st Is CursorStatement
                Throw Unsupported("CURSOR")
            Case Else
                Dim nm = st.GetType().Name
                If nm.EndsWith("Statement") Then nm = nm.Substring(0, nm.Length - 9)
                Throw Unsupported(nm)
        End Select
        Return Flow.Normal
    End Function

    Private Function RequireTable(so As SchemaObjectName, f As Frame) As TableInfo
        Dim t = FindTable(f, so.Identifiers.Select(Function(x) x.Value).ToList())
        If t Is Nothing Then Throw New SqlServerError(4902, "Cannot find the object """ & String.Join(".", so.Identifiers.Select(Function(x) x.Value)) & """ because it does not exist or you do not have permissions.")
        Return t
    End Function

    ' ---- tables -------------------------------------------------------------------------------------------

    ''' <summary>T-SQL text of a fragment (defaults keep their text this way).</summary>
    Friend Shared Function Script(fr As TSqlFragment) As String
        Dim gen As New Sql160ScriptGenerator()
        Dim text As String = Nothing
        gen.GenerateScript(fr, text)
        Return text.Trim()
    End Function

    Private Function ColumnFromDefinition(cd As ColumnDefinition, f As Frame) As ColumnInfo
        ' Computed columns, which SQL Server supports, throw here.
        If cd.ComputedColumnExpression IsNot Nothing Then Throw Unsupported("computed column " & cd.ColumnIdentifier.Value)
        Dim col As New ColumnInfo With {.Name = cd.ColumnIdentifier.Value, .Type = TType.FromRef(cd.DataType)}
        If col.Type.IsUnknown Then Throw New SqlServerError(2715, "Column, parameter, or variable #1: Cannot find data type.")
        Dim explicitNull As Boolean? = Nothing
        If cd.IdentityOptions IsNot Nothing Then
            col.IsIdentity = True
            If Not (col.Type.IsInteger OrElse (col.Type.IsExact AndAlso col.Type.Scale = 0)) Then
                Throw New SqlServerError(2749, "Identity column '" & col.Name & "' must be of data type int, bigint, smallint, tinyint, or decimal or numeric with a scale of 0, unencrypted, and constrained to be nonnullable.")
            End If
            If cd.IdentityOptions.IdentitySeed IsNot Nothing Then col.Seed = CLng(ConvertValue(EvalScalar(cd.IdentityOptions.IdentitySeed, f).Value, TType.Unknown, TType.BigInt(), Nothing, "mdy"))
            If cd.IdentityOptions.IdentityIncrement IsNot Nothing Then col.Increment = CLng(ConvertValue(EvalScalar(cd.IdentityOptions.IdentityIncrement, f).Value, TType.Unknown, TType.BigInt(), Nothing, "mdy"))
        End If
        If cd.DefaultConstraint IsNot Nothing Then
            col.DefaultSql = Script(cd.DefaultConstraint.Expression)
            If cd.DefaultConstraint.ConstraintIdentifier IsNot Nothing Then col.DefaultName = cd.DefaultConstraint.ConstraintIdentifier.Value
        End If
        If cd.Constraints IsNot Nothing Then
            For Each c In cd.Constraints
                Select Case True
                    Case TypeOf c Is NullableConstraintDefinition
                        explicitNull = DirectCast(c, NullableConstraintDefinition).Nullable
                    Case TypeOf c Is UniqueConstraintDefinition
                        Dim u = DirectCast(c, UniqueConstraintDefinition)
                        If u.IsPrimaryKey Then col.IsPrimaryKey = True Else col.IsUnique = True
                    Case TypeOf c Is DefaultConstraintDefinition
                        Dim d = DirectCast(c, DefaultConstraintDefinition)
                        col.DefaultSql = Script(d.Expression)
                        If d.ConstraintIdentifier IsNot Nothing Then col.DefaultName = d.ConstraintIdentifier.Value
                End Select
            Next
        End If
        col.Nullable = If(explicitNull, Not (col.IsIdentity OrElse col.IsPrimaryKey))
        If col.IsPrimaryKey Then col.Nullable = False
        If col.IsIdentity AndAlso col.Nullable AndAlso explicitNull.HasValue Then
            Throw New SqlServerError(8147, "Could not create IDENTITY attribute on nullable column '" & col.Name & "', table.")
        End If
        Return col
    End Function

    ''' <summary>A table (not yet created) from a T-SQL table definition.</summary>
    Friend Function TableFromDefinition(name As String, def As TableDefinition, f As Frame) As TableInfo
        Dim t As New TableInfo With {.Name = name}
        For Each cd In def.ColumnDefinitions
            Dim col = ColumnFromDefinition(cd, f)
            If t.FindColumn(col.Name) IsNot Nothing Then Throw New SqlServerError(2705, "Column names in each table must be unique. Column name '" & col.Name & "' in table '" & name & "' is specified more than once.")
            If col.IsIdentity AndAlso t.IdentityColumn IsNot Nothing Then Throw New SqlServerError(2744, "Multiple identity columns specified for table '" & name & "'. Only one identity column per table is allowed.")
            t.Columns.Add(col)
        Next
        If def.TableConstraints IsNot Nothing Then
            For Each c In def.TableConstraints
                ApplyTableConstraint(t, c)
            Next
        End If
        If t.IdentityColumn IsNot Nothing Then
            t.IdentCurrent = t.IdentityColumn.Seed
            t.IdentUsed = False
        End If
        Return t
    End Function

    Private Sub ApplyTableConstraint(t As TableInfo, c As ConstraintDefinition)
        Dim u = TryCast(c, UniqueConstraintDefinition)
        If u IsNot Nothing Then
            Dim names As New List(Of String)
            For Each cw As ColumnWithSortOrder In u.Columns
                Dim nm = cw.Column.MultiPartIdentifier.Identifiers.Last().Value
                Dim col = t.FindColumn(nm)
                If col Is Nothing Then Throw New SqlServerError(1911, "Column name '" & nm & "' does not exist in the target table or view.")
                names.Add(col.Name)
                If u.IsPrimaryKey Then col.Nullable = False
            Next
            If u.IsPrimaryKey AndAlso (t.Columns.Any(Function(x) x.IsPrimaryKey) OrElse t.KeyConstraints.Any(Function(k) k.Key.StartsWith("PK/"))) Then
                Throw New SqlServerError(8110, "Cannot add multiple PRIMARY KEY constraints to table '" & t.Name & "'.")
            End If
            Dim cname = If(c.ConstraintIdentifier IsNot Nothing, c.ConstraintIdentifier.Value, If(u.IsPrimaryKey, "PK_" & t.Name, "UQ_" & t.Name & "_" & String.Join("_", names)))
            t.KeyConstraints.Add(New KeyValuePair(Of String, List(Of String))(If(u.IsPrimaryKey, "PK/", "UQ/") & cname, names))
            Return
        End If
        Dim d = TryCast(c, DefaultConstraintDefinition)
        If d IsNot Nothing AndAlso d.Column IsNot Nothing Then
            Dim col = t.FindColumn(d.Column.Value)
            If col Is Nothing Then Throw New SqlServerError(1752, "Column '" & d.Column.Value & "' in table '" & t.Name & "' is invalid for creating a default constraint.")
            If col.DefaultSql IsNot Nothing Then Throw New SqlServerError(1781, "Column already has a DEFAULT bound to it.")
            col.DefaultSql = Script(d.Expression)
            If d.ConstraintIdentifier IsNot Nothing Then col.DefaultName = d.ConstraintIdentifier.Value
        End If
        ' FOREIGN KEY and CHECK constraints are accepted and not enforced.
    End Sub

    ''' <summary>The SQLite CREATE TABLE for a table.</summary>
    Friend Shared Function TableDdl(t As TableInfo, sqlRef As String) As String
        Dim parts As New List(Of String)
        For Each c In t.Columns
            Dim decl = QI(c.Name)
            Dim d = c.Type.SqliteDecl()
            If d <> "" Then decl &= " " & d
            If Not c.Nullable Then decl &= " NOT NULL"
            parts.Add(decl)
        Next
        Dim pkCols = t.Columns.Where(Function(c) c.IsPrimaryKey).Select(Function(c) QI(c.Name)).ToList()
        If pkCols.Count > 0 Then parts.Add("PRIMARY KEY (" & String.Join(", ", pkCols) & ")")
        For Each c In t.Columns.Where(Function(x) x.IsUnique)
            parts.Add("UNIQUE (" & QI(c.Name) & ")")
        Next
        For Each k In t.KeyConstraints
            Dim cols = String.Join(", ", k.Value.Select(Function(x) QI(x)))
            If k.Key.StartsWith("PK/") Then
                If pkCols.Count = 0 Then parts.Add("PRIMARY KEY (" & cols & ")")
            Else
                parts.Add("UNIQUE (" & cols & ")")
            End If
        Next
        Return "CREATE TABLE " & sqlRef & " (" & String.Join(", ", parts) & ")"
    End Function

    ''' <summary>Creates a table in SQLite and the catalog (or as the session's #temp table).</summary>
    Friend Sub CreateTableObject(t As TableInfo, cat As Catalog, f As Frame)
        ' Global ##temp tables, which SQL Server supports, throw in this stub.
        If t.Name.StartsWith("##") Then Throw Unsupported("global temporary table")
        If t.Columns.Count = 0 Then Throw New SqlServerError(102, "Incorrect syntax near ')'.")
        If t.Name.Length > 128 Then Throw New SqlServerError(103, "The identifier that starts with '" & t.Name.Substring(0, 128) & "' is too long. Maximum length is 128.")
        If t.Name.StartsWith("#") Then
            If f.State.FindTemp(t.Name) IsNot Nothing Then Throw New SqlServerError(2714, "There is already an object named '" & t.Name & "' in the database.")
            t.IsTemp = True
            t.Catalog = CatalogOf(f)
            t.ObjectId = -NewTempId()
            t.SqlRef = "temp." & QI(t.Name & "~" & f.State.Id & "~" & (-t.ObjectId))
            RunNonQuery(t.Catalog, TableDdl(t, t.SqlRef), Nothing, f)
            f.State.TempTables(t.Name) = t
            ' A #temp table made in a procedure or dynamic SQL goes when that ends.
            If f.Depth > 0 Then f.OwnedTables.Add(t)
            Return
        End If
        If cat.FindObjectId(t.Name, Nothing).HasValue Then Throw New SqlServerError(2714, "There is already an object named '" & t.Name & "' in the database.")
        t.Catalog = cat
        t.ObjectId = cat.NewObjectId()
        t.SqlRef = QI(t.Name)
        t.CreateDate = DateTime.Now
        RunNonQuery(cat, TableDdl(t, t.SqlRef), Nothing, f)
        cat.SaveTable(t, isNew:=True)
        cat.Tables(t.Name) = t
    End Sub

    Private Sub DropTableObject(t As TableInfo, f As Frame)
        RunNonQuery(t.Catalog, "DROP TABLE " & t.SqlRef, Nothing, f)
        If t.IsTemp Then
            f.State.TempTables.Remove(t.Name)
            Return
        End If
        t.Catalog.Tables.Remove(t.Name)
        t.Catalog.DeleteObject(t.ObjectId)
    End Sub

    ''' <summary>Rebuilds a table with new columns; each new column takes the SQLite expression given for it (over the old table).</summary>
    Private Sub RebuildTable(t As TableInfo, newCols As List(Of ColumnInfo), exprs As List(Of String), f As Frame)
        Dim nt As New TableInfo With {.Name = t.Name, .Columns = newCols, .KeyConstraints = t.KeyConstraints}
        Dim tmpRef = If(t.IsTemp, "temp." & QI("rebuild~" & t.ObjectId), QI("__rebuild_" & t.Name))
        Dim cat = t.Catalog
        cat.Exec("DROP TABLE IF EXISTS " & tmpRef)
        RunNonQuery(cat, TableDdl(nt, tmpRef), Nothing, f)
        Try
            RunNonQuery(cat, "INSERT INTO " & tmpRef & " (" & String.Join(", ", newCols.Select(Function(c) QI(c.Name))) & ") SELECT " & String.Join(", ", exprs) & " FROM " & t.SqlRef, Nothing, f)
        Catch
            cat.Exec("DROP TABLE IF EXISTS " & tmpRef)
            Throw
        End Try
        cat.Exec("DROP TABLE " & t.SqlRef)
        Dim bareName = If(t.IsTemp, t.SqlRef.Substring(5), t.SqlRef)
        cat.Exec("ALTER TABLE " & tmpRef & " RENAME TO " & bareName)
        t.Columns = newCols
    End Sub

    Private Sub AlterAdd(s As AlterTableAddTableElementStatement, f As Frame)
        Dim t = RequireTable(s.SchemaObjectName, f)
        Dim def = s.Definition
        Dim rebuild = False
        For Each cd In def.ColumnDefinitions
            Dim col = ColumnFromDefinition(cd, f)
            If t.FindColumn(col.Name) IsNot Nothing Then Throw New SqlServerError(2705, "Column names in each table must be unique. Column name '" & col.Name & "' in table '" & t.Name & "' is specified more than once.")
            If col.IsIdentity AndAlso t.IdentityColumn IsNot Nothing Then Throw New SqlServerError(2744, "Multiple identity columns specified for table '" & t.Name & "'. Only one identity column per table is allowed.")
            Dim rows = CLng(t.Catalog.Scalar("SELECT count(*) FROM " & t.SqlRef))
            If Not col.Nullable AndAlso col.DefaultSql Is Nothing AndAlso Not col.IsIdentity AndAlso rows > 0 Then
                Throw New SqlServerError(4901, "ALTER TABLE only allows columns to be added that can contain nulls, or have a DEFAULT definition specified, or the column being added is an identity or timestamp column, or alternatively if none of the previous conditions are satisfied the table must be empty to allow addition of this column. Column '" & col.Name & "' cannot be added to non-empty table '" & t.Name & "' because it does not satisfy these conditions.")
            End If
            Dim decl = QI(col.Name)
            If col.Type.SqliteDecl() <> "" Then decl &= " " & col.Type.SqliteDecl()
            RunNonQuery(t.Catalog, "ALTER TABLE " & t.SqlRef & " ADD COLUMN " & decl, Nothing, f)
            t.Columns.Add(col)
            If rows > 0 Then
                Dim withValues = cd.DefaultConstraint IsNot Nothing AndAlso cd.DefaultConstraint.WithValues
                If cd.Constraints IsNot Nothing Then withValues = withValues OrElse cd.Constraints.OfType(Of DefaultConstraintDefinition)().Any(Function(d) d.WithValues)
                If col.IsIdentity Then
                    Dim ids = t.Catalog.Conn.CreateCommand()
                    Dim cur = col.Seed
                    Dim rowids As New List(Of Long)
                    Using cmd = t.Catalog.Conn.CreateCommand()
                        cmd.CommandText = "SELECT rowid FROM " & t.SqlRef & " ORDER BY rowid"
                        Using r = cmd.ExecuteReader()
                            While r.Read()
                                rowids.Add(r.GetInt64(0))
                            End While
                        End Using
                    End Using
                    For Each rid In rowids
                        t.Catalog.Exec("UPDATE " & t.SqlRef & " SET " & QI(col.Name) & "=@a0 WHERE rowid=@a1", cur, rid)
                        cur += col.Increment
                    Next
                    t.IdentCurrent = cur - col.Increment
                    t.IdentUsed = True
                ElseIf col.DefaultSql IsNot Nothing AndAlso (Not col.Nullable OrElse withValues) Then
                    Dim v = EvalDefault(t, col, f)
                    t.Catalog.Exec("UPDATE " & t.SqlRef & " SET " & QI(col.Name) & "=@a0", v)
                End If
            ElseIf col.IsIdentity Then
                t.IdentCurrent = col.Seed
                t.IdentUsed = False
            End If
            If Not col.Nullable OrElse col.IsPrimaryKey OrElse col.IsUnique Then rebuild = True
        Next
        If def.TableConstraints IsNot Nothing Then
            For Each c In def.TableConstraints
                If TypeOf c Is UniqueConstraintDefinition Then rebuild = True
                ApplyTableConstraint(t, c)
            Next
        End If
        If rebuild Then RebuildTable(t, t.Columns, t.Columns.Select(Function(c) QI(c.Name)).ToList(), f)
        t.Catalog.SaveTable(t)
    End Sub

    Private Sub AlterColumn(s As AlterTableAlterColumnStatement, f As Frame)
        Dim t = RequireTable(s.SchemaObjectName, f)
        Dim col = t.FindColumn(s.ColumnIdentifier.Value)
        If col Is Nothing Then Throw New SqlServerError(4924, "ALTER TABLE ALTER COLUMN failed because column '" & s.ColumnIdentifier.Value & "' does not exist in table '" & t.Name & "'.")
        If s.DataType Is Nothing Then
            ' ADD/DROP ROWGUIDCOL, PERSISTED, NOT FOR REPLICATION and the like.
            Return
        End If
        Dim newCol = col.Clone()
        newCol.Type = TType.FromRef(s.DataType)
        Select Case s.AlterTableAlterColumnOption
            Case AlterTableAlterColumnOption.NotNull : newCol.Nullable = False
            Case AlterTableAlterColumnOption.Null : newCol.Nullable = True
            Case Else : newCol.Nullable = col.IsPrimaryKey OrElse col.IsIdentity = False
        End Select
        If col.IsPrimaryKey OrElse col.IsIdentity Then newCol.Nullable = False
        If Not newCol.Nullable AndAlso CLng(t.Catalog.Scalar("SELECT count(*) FROM " & t.SqlRef & " WHERE " & QI(col.Name) & " IS NULL")) > 0 Then
            Throw New SqlServerError(515, "Cannot insert the value NULL into column '" & col.Name & "', table '" & t.Catalog.Name & ".dbo." & t.Name & "'; column does not allow nulls. UPDATE fails.")
        End If
        Dim newCols = t.Columns.Select(Function(c) If(c Is col, newCol, c)).ToList()
        Dim exprs = t.Columns.Select(Function(c)
                                         If c Is col Then Return "ts_store(" & QI(c.Name) & ", " & Lit(col.Type.ToSql()) & ", " & Lit(newCol.Type.ToSql()) & ", " & Lit(t.Name) & ", " & Lit(c.Name) & ")"
                                         Return QI(c.Name)
                                     End Function).ToList()
        RebuildTable(t, newCols, exprs, f)
        t.Catalog.SaveTable(t)
    End Sub

    Private Sub AlterDrop(s As AlterTableDropTableElementStatement, f As Frame)
        Dim t = RequireTable(s.SchemaObjectName, f)
        Dim dropCols As New List(Of ColumnInfo)
        For Each el As AlterTableDropTableElement In s.AlterTableDropTableElements
            Dim nm = el.Name.Value
            Select Case el.TableElementType
                Case TableElementType.Column
                    Dim col = t.FindColumn(nm)
                    If col Is Nothing Then
                        If el.IsIfExists Then Continue For
                        Throw New SqlServerError(4924, "ALTER TABLE DROP COLUMN failed because column '" & nm & "' does not exist in table '" & t.Name & "'.")
                    End If
                    dropCols.Add(col)
                Case TableElementType.Index
                    t.Catalog.Exec("DROP INDEX IF EXISTS " & If(t.IsTemp, "temp.", "") & QI("ix~" & t.Name & "~" & nm))
                Case Else
                    Dim col = t.Columns.FirstOrDefault(Function(c) String.Equals(c.DefaultName, nm, StringComparison.OrdinalIgnoreCase))
                    If col IsNot Nothing Then
                        col.DefaultSql = Nothing
                        col.DefaultName = Nothing
                        Continue For
                    End If
                    Dim k = t.KeyConstraints.FindIndex(Function(x) String.Equals(x.Key.Substring(3), nm, StringComparison.OrdinalIgnoreCase))
                    If k >= 0 Then
                        t.KeyConstraints.RemoveAt(k)
                        RebuildTable(t, t.Columns, t.Columns.Select(Function(c) QI(c.Name)).ToList(), f)
                        Continue For
                    End If
                    ' Constraints the stand-in does not keep (FOREIGN KEY, CHECK, unnamed defaults by their generated name).
                    Dim gen = t.Columns.FirstOrDefault(Function(c) c.DefaultSql IsNot Nothing AndAlso nm.StartsWith("DF", StringComparison.OrdinalIgnoreCase) AndAlso nm.IndexOf(c.Name, StringComparison.OrdinalIgnoreCase) >= 0)
                    If gen IsNot Nothing Then
                        gen.DefaultSql = Nothing
                        gen.DefaultName = Nothing
                    End If
            End Select
        Next
        If dropCols.Count > 0 Then
            Dim keep = t.Columns.Where(Function(c) Not dropCols.Contains(c)).ToList()
            If keep.Count = 0 Then Throw New SqlServerError(4923, "ALTER TABLE DROP COLUMN failed because '" & dropCols(0).Name & "' is the only data column in table '" & t.Name & "'. A table must have at least one data column.")
            t.KeyConstraints.RemoveAll(Function(k) k.Value.Any(Function(c) dropCols.Any(Function(d) String.Equals(d.Name, c, StringComparison.OrdinalIgnoreCase))))
            RebuildTable(t, keep, keep.Select(Function(c) QI(c.Name)).ToList(), f)
        End If
        t.Catalog.SaveTable(t)
    End Sub

    Private Sub SpRename(objName As String, newName As String, objType As String, f As Frame)
        If objName Is Nothing OrElse newName Is Nothing Then Throw New SqlServerError(15248, "Either the parameter @objname is ambiguous or the claimed @objtype is wrong.")
        Dim parts = ParseMultiPart(objName)
        If String.Equals(objType, "COLUMN", StringComparison.OrdinalIgnoreCase) Then
            Dim t = FindTable(f, parts.Take(parts.Count - 1).ToList())
            Dim col = If(t Is Nothing, Nothing, t.FindColumn(parts.Last()))
            If col Is Nothing Then Throw New SqlServerError(15248, "Either the parameter @objname is ambiguous or the claimed @objtype (COLUMN) is wrong.")
            RunNonQuery(t.Catalog, "ALTER TABLE " & t.SqlRef & " RENAME COLUMN " & QI(col.Name) & " TO " & QI(newName), Nothing, f)
            col.Name = newName
            For Each k In t.KeyConstraints
                For i = 0 To k.Value.Count - 1
                    If String.Equals(k.Value(i), parts.Last(), StringComparison.OrdinalIgnoreCase) Then k.Value(i) = newName
                Next
            Next
            t.Catalog.SaveTable(t)
            Return
        End If
        Dim tb = FindTable(f, parts)
        If tb IsNot Nothing AndAlso Not tb.IsTemp Then
            If tb.Catalog.FindObjectId(newName, Nothing).HasValue Then Throw New SqlServerError(15335, "Error: The new name '" & newName & "' is already in use as a object name and would cause a duplicate that is not permitted.")
            RunNonQuery(tb.Catalog, "ALTER TABLE " & tb.SqlRef & " RENAME TO " & QI(newName), Nothing, f)
            tb.Catalog.Tables.Remove(tb.Name)
            tb.Name = newName
            tb.SqlRef = QI(newName)
            tb.Catalog.Tables(newName) = tb
            tb.Catalog.SaveTable(tb)
            Return
        End If
        Dim cat = CatalogOf(f)
        Dim m As ModuleInfo = Nothing
        If cat.Modules.TryGetValue(parts.Last(), m) Then
            cat.Modules.Remove(m.Name)
            m.Name = newName
            cat.Modules(newName) = m
            cat.Exec("UPDATE __objects SET name=@a1 WHERE object_id=@a0", m.ObjectId, newName)
            Return
        End If
        Throw New SqlServerError(15248, "Either the parameter @objname is ambiguous or the claimed @objtype (" & If(objType, "") & ") is wrong.")
    End Sub

    ' ---- procedures and views --------------------------------------------------------------------------

    Private Function StatementText(st As TSqlStatement, f As Frame) As String
        If f.Text IsNot Nothing AndAlso st.StartOffset >= 0 AndAlso st.StartOffset + st.FragmentLength <= f.Text.Length Then
            Return f.Text.Substring(st.StartOffset, st.FragmentLength)
        End If
        Return Script(st)
    End Function

    Private Sub DefineModule(s As ProcedureStatementBody, f As Frame)
        Dim name = s.ProcedureReference.Name.BaseIdentifier.Value
        Dim cat = CatalogOf(f)
        Dim isCreate = TypeOf s Is CreateProcedureStatement
        Dim isAlter = TypeOf s Is AlterProcedureStatement
        Dim m As ModuleInfo = Nothing
        Dim exists = cat.Modules.TryGetValue(name, m)
        If exists AndAlso m.Type <> "P" Then Throw New SqlServerError(2714, "There is already an object named '" & name & "' in the database.")
        If Not exists AndAlso cat.Tables.ContainsKey(name) Then Throw New SqlServerError(2714, "There is already an object named '" & name & "' in the database.")
        If isCreate AndAlso exists Then Throw New SqlServerError(2714, "There is already an object named '" & name & "' in the database.")
        If isAlter AndAlso Not exists Then Throw New SqlServerError(208, "Invalid object name '" & name & "'.")
        Dim text = StatementText(s, f)
        If exists Then
            m.Definition = text
            cat.SaveModule(m, False)
        Else
            m = New ModuleInfo With {.Name = name, .ObjectId = cat.NewObjectId(), .Type = "P", .Definition = text}
            cat.Modules(name) = m
            cat.SaveModule(m, True)
        End If
    End Sub

    Private Sub DefineView(s As ViewStatementBody, f As Frame)
        Dim name = s.SchemaObjectName.BaseIdentifier.Value
        Dim cat = CatalogOf(f)
        Dim m As ModuleInfo = Nothing
        Dim exists = cat.Modules.TryGetValue(name, m)
        If exists AndAlso m.Type <> "V" Then Throw New SqlServerError(2714, "There is already an object named '" & name & "' in the database.")
        If Not exists AndAlso cat.Tables.ContainsKey(name) Then Throw New SqlServerError(2714, "There is already an object named '" & name & "' in the database.")
        If TypeOf s Is CreateViewStatement AndAlso exists Then Throw New SqlServerError(2714, "There is already an object named '" & name & "' in the database.")
        If TypeOf s Is AlterViewStatement AndAlso Not exists Then Throw New SqlServerError(208, "Invalid object name '" & name & "'.")
        ' The view's query must translate now, as SQL Server checks the names when it creates a view.
        Dim tr As New Translator(Me, f)
        tr.Query(s.SelectStatement.QueryExpression, New QScope(Nothing), False)
        Dim text = StatementText(s, f)
        If exists Then
            m.Definition = text
            cat.SaveModule(m, False)
        Else
            m = New ModuleInfo With {.Name = name, .ObjectId = cat.NewObjectId(), .Type = "V", .Definition = text}
            cat.Modules(name) = m
            cat.SaveModule(m, True)
        End If
    End Sub

    ' ---- databases ---------------------------------------------------------------------------------------

    Private Sub CreateDatabase(name As String)
        If _catalogs.ContainsKey(name) Then Throw New SqlServerError(1801, "Database '" & name & "' already exists. Choose a different database name.")
        If name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 OrElse name.Trim() = "" Then Throw New SqlServerError(102, "Incorrect syntax near '" & name & "'.")
        Dim c As New Catalog(Me, name, Path.Combine(_dataFolder, name & ".sqlite"))
        c.Open()
        _catalogs(name) = c
    End Sub

    Private Sub DropDatabase(name As String, ifExists As Boolean, f As Frame)
        Dim c As Catalog = Nothing
        If Not _catalogs.TryGetValue(name, c) Then
            If ifExists Then Return
            Throw New SqlServerError(3701, "Cannot drop the database '" & name & "', because it does not exist or you do not have permission.", 11)
        End If
        If SystemDatabases.Contains(c.Name.ToLowerInvariant()) Then Throw New SqlServerError(3708, "Cannot drop the database '" & c.Name & "' because it is a system database.")
        If String.Equals(f.Session.Database, c.Name, StringComparison.OrdinalIgnoreCase) Then Throw New SqlServerError(3702, "Cannot drop database """ & c.Name & """ because it is currently in use.")
        DetachEverywhere(c)
        c.Close()
        File.Delete(c.FilePath)
        _catalogs.Remove(c.Name)
    End Sub

    ''' <summary>A path that the program gave (Windows style, perhaps) as a path on this machine.</summary>
    Friend Function HostPath(p As String) As String
        If p Is Nothing Then Return Nothing
        Dim s = p.Replace("\"c, "/"c)
        While s.Contains("//")
            s = s.Replace("//", "/")
        End While
        Dim m = System.Text.RegularExpressions.Regex.Match(s, "^([A-Za-z]):/?(.*)$")
        ' A drive-letter path is not written where given, as SQL Server would: C:/x becomes
        ' drive_C/x under the data folder, and any other relative path is also taken under that
        ' folder.
        If m.Success Then Return Path.Combine(_dataFolder, "drive_" & m.Groups(1).Value.ToUpperInvariant(), m.Groups(2).Value)
        If Not s.StartsWith("/") Then Return Path.Combine(_dataFolder, s)
        Return s
    End Function

    Private Function DeviceText(d As DeviceInfo, f As Frame) As String
        Dim v = d.PhysicalDevice
        If v Is Nothing Then
            If d.LogicalDevice IsNot Nothing Then Return If(d.LogicalDevice.Value, d.LogicalDevice.Identifier.Value)
            Throw Unsupported("backup device")
        End If
        Dim r = EvalScalar(v, f)
        Return ToText(r.Value, r.Type, 0)
    End Function

    Private Function DbNameOf(x As IdentifierOrValueExpression, f As Frame) As String
        If x.Identifier IsNot Nothing Then Return x.Identifier.Value
        If x.ValueExpression IsNot Nothing Then
            Dim r = EvalScalar(x.ValueExpression, f)
            Return ToText(r.Value, r.Type, 0)
        End If
        Return x.Value
    End Function

    Private Sub BackupDatabase(s As BackupDatabaseStatement, f As Frame)
        Dim name = DbNameOf(s.DatabaseName, f)
        Dim c = GetCatalog(name)
        If c Is Nothing Then Throw New SqlServerError(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
        If s.Devices.Count = 0 Then Throw Unsupported("BACKUP without a device")
        For Each d In s.Devices
            Dim target = HostPath(DeviceText(d, f))
            Dim dir = Path.GetDirectoryName(target)
            If dir <> "" Then Directory.CreateDirectory(dir)
            ' Unlike SQL Server's default of appending backup sets, an existing file is always
            ' replaced, and the file written is a SQLite copy made by VACUUM INTO rather than SQL
            ' Server backup media; WITH options such as INIT, COMPRESSION or DIFFERENTIAL are
            ' ignored.
            If File.Exists(target) Then File.Delete(target)
            Try
                c.Exec("VACUUM INTO @a0", target)
            Catch ex As Microsoft.Data.Sqlite.SqliteException
                ' Any SQLite failure is reported as error 3201 with "Access is denied", whatever
                ' the actual cause.
                Throw New SqlServerError(3201, "Cannot open backup device '" & DeviceText(d, f) & "'. Operating system error 5(Access is denied.).")
            End Try
        Next
    End Sub

    Private Sub RestoreDatabase(s As RestoreStatement, f As Frame)
        If s.Devices Is Nothing OrElse s.Devices.Count = 0 Then Throw Unsupported("RESTORE without a device")
        ' Only the first device is read, so a backup striped over several devices is not
        ' reassembled as SQL Server would.
        Dim given = DeviceText(s.Devices(0), f)
        Dim source = HostPath(given)
        Select Case s.Kind
            Case RestoreStatementKind.Database
            Case RestoreStatementKind.VerifyOnly
                CheckBackupFile(source, given)
                Return
            Case RestoreStatementKind.TransactionLog
                ' RESTORE LOG is accepted with no effect, and kinds such as HEADERONLY or
                ' FILELISTONLY, which SQL Server supports, throw.
                Return
            Case Else
                Throw Unsupported("RESTORE " & s.Kind.ToString().ToUpperInvariant())
        End Select
        CheckBackupFile(source, given)
        Dim name = DbNameOf(s.DatabaseName, f)
        Dim c As Catalog = Nothing
        ' Unlike SQL Server, which refuses with error 3101 when the database is in use, the
        ' database is closed and replaced here; WITH MOVE, REPLACE and NORECOVERY are ignored.
        If _catalogs.TryGetValue(name, c) Then
            DetachEverywhere(c)
            c.Close()
        Else
            c = New Catalog(Me, name, Path.Combine(_dataFolder, name & ".sqlite"))
            _catalogs(name) = c
        End If
        For Each extra In {"-journal", "-wal", "-shm"}
            If File.Exists(c.FilePath & extra) Then File.Delete(c.FilePath & extra)
        Next
        File.Copy(source, c.FilePath, True)
        c.Open()
        ' The session's #temp tables lived on the closed connection.
        For Each kv In f.State.TempTables.Where(Function(x) x.Value.Catalog Is c).ToList()
            f.State.TempTables.Remove(kv.Key)
        Next
    End Sub

    Private Shared Sub CheckBackupFile(source As String, given As String)
        If Not File.Exists(source) Then Throw New SqlServerError(3201, "Cannot open backup device '" & given & "'. Operating system error 2(The system cannot find the file specified.).")
        Dim head(15) As Byte
        Using fs = File.OpenRead(source)
            fs.Read(head, 0, 16)
        End Using
        ' Only files beginning with the SQLite header are taken, so a genuine SQL Server backup
        ' file is rejected with error 3241.
        If Encoding.ASCII.GetString(head, 0, 15) <> "SQLite format 3" Then
            Throw New SqlServerError(3241, "The media family on device '" & given & "' is incorrectly formed. SQL Server cannot process this media family.")
        End If
    End Sub

    ' ---- security ------------------------------------------------------------------------------------------

    Private Sub CreateLogin(s As CreateLoginStatement, f As Frame)
        Dim master = GetCatalog("master")
        Dim name = s.Name.Value
        ' No password policy (CHECK_POLICY) is applied here, and a login made FROM WINDOWS or
        ' another source is stored as kind 'S' with no password.
        If String.Equals(name, _adminLogin, StringComparison.OrdinalIgnoreCase) OrElse Not IsNull(master.Scalar("SELECT name FROM __principals WHERE kind='S' AND name=@a0", name)) Then
            Throw New SqlServerError(15025, "The server principal '" & name & "' already exists.")
        End If
        Dim pw As String = Nothing
        Dim defDb As String = "master"
        Dim ps = TryCast(s.Source, PasswordCreateLoginSource)
        If ps IsNot Nothing Then
            pw = ps.Password.Value
            For Each o In ps.Options
                Dim io = TryCast(o, IdentifierPrincipalOption)
                If io IsNot Nothing AndAlso o.OptionKind = PrincipalOptionKind.DefaultDatabase Then defDb = io.Identifier.Value
                Dim lo = TryCast(o, LiteralPrincipalOption)
                If lo IsNot Nothing AndAlso o.OptionKind = PrincipalOptionKind.DefaultDatabase Then defDb = lo.Value.Value
            Next
        End If
        master.Exec("INSERT INTO __principals (name, kind, password, default_database, create_date) VALUES (@a0, 'S', @a1, @a2, @a3)", name, pw, defDb, Canon(DateTime.Now))
    End Sub

    Private Sub RecordPermission(s As SecurityStatement, f As Frame)
        Dim cat = CatalogOf(f)
        Dim state = If(TypeOf s Is GrantStatement, "GRANT", If(TypeOf s Is DenyStatement, "DENY", "REVOKE"))
        ' As on SQL Server, only the administrator or a user in db_owner or db_securityadmin may grant.
        If Not String.Equals(f.Session.Login, _adminLogin, StringComparison.OrdinalIgnoreCase) AndAlso IsNull(cat.Scalar("SELECT m.member FROM __rolemembers m JOIN __principals p ON p.name=m.member WHERE p.kind='U' AND p.login_name=@a0 AND m.role IN ('db_owner','db_securityadmin')", f.Session.Login)) Then
            Throw New SqlServerError(4613, "Grantor does not have GRANT permission.")
        End If
        ' Unlike SQL Server, neither the object nor the principals are checked to exist (SQL
        ' Server raises 15151 for an unknown principal), and DENY and REVOKE report the same GRANT
        ' permission error.
        Dim obj = If(s.SecurityTargetObject IsNot Nothing AndAlso s.SecurityTargetObject.ObjectName IsNot Nothing, String.Join(".", s.SecurityTargetObject.ObjectName.MultiPartIdentifier.Identifiers.Select(Function(x) x.Value)), Nothing)
        For Each p In s.Permissions
            Dim perm = String.Join(" ", p.Identifiers.Select(Function(x) x.Value.ToUpperInvariant()))
            For Each pr In s.Principals
                Dim who = If(pr.Identifier IsNot Nothing, pr.Identifier.Value, pr.PrincipalType.ToString().ToLowerInvariant())
                cat.Exec("DELETE FROM __permissions WHERE permission=@a0 AND coalesce(object_name,'')=coalesce(@a1,'') AND principal=@a2", perm, obj, who)
                If state <> "REVOKE" Then cat.Exec("INSERT INTO __permissions (permission, object_name, principal, state) VALUES (@a0, @a1, @a2, @a3)", perm, obj, who, state)
            Next
        Next
    End Sub

    ' ---- DBCC ------------------------------------------------------------------------------------------------

    Private Function WordOf(e As ScalarExpression, f As Frame) As String
        Select Case True
            Case e Is Nothing : Return Nothing
            Case TypeOf e Is ColumnReferenceExpression
                Return String.Join(".", DirectCast(e, ColumnReferenceExpression).MultiPartIdentifier.Identifiers.Select(Function(x) x.Value))
            Case TypeOf e Is IdentifierLiteral
                Return DirectCast(e, IdentifierLiteral).Value
            Case TypeOf e Is Literal
                Return DirectCast(e, Literal).Value
        End Select
        Dim r = EvalScalar(e, f)
        Return ToText(r.Value, r.Type, 0)
    End Function

    Private Sub Dbcc(s As DbccStatement, f As Frame)
        ' Every DBCC command other than CHECKIDENT does nothing and returns no messages or
        ' results, where SQL Server runs the check and reports on it.
        If s.Command <> DbccCommand.CheckIdent Then Return
        Dim lits = s.Literals.ToList()
        If lits.Count = 0 Then Throw New SqlServerError(102, "Incorrect syntax near 'CHECKIDENT'.")
        Dim tname = WordOf(lits(0).Value, f)
        Dim t = FindTable(f, ParseMultiPart(tname))
        If t Is Nothing Then Throw New SqlServerError(2501, "Cannot find a table or object with the name """ & tname & """. Check the system catalog.")
        Dim ident = t.IdentityColumn
        If ident Is Nothing Then Throw New SqlServerError(7997, "'" & t.Name & "' does not contain an identity column.")
        Dim mode = If(lits.Count > 1, If(WordOf(lits(1).Value, f), lits(1).Name), "RESEED")
        If String.IsNullOrEmpty(mode) Then mode = lits(1).Name
        mode = mode.ToUpperInvariant()
        ' NORESEED returns silently; SQL Server also prints an informational message with the
        ' current and maximum identity values.
        If mode = "NORESEED" Then Return
        If lits.Count > 2 Then
            Dim v = WordOf(lits(2).Value, f)
            t.IdentCurrent = CLng(ConvertValue(v, TType.VarChar(), TType.BigInt(), Nothing, "mdy"))
        Else
            Dim mx = t.Catalog.Scalar("SELECT max(" & QI(ident.Name) & ") FROM " & t.SqlRef)
            If Not IsNull(mx) Then
                If Not t.IdentUsed OrElse CLng(mx) > t.IdentCurrent Then
                    t.IdentCurrent = CLng(mx)
                    t.IdentUsed = True
                End If
            End If
        End If
        t.Catalog.SaveIdentity(t)
    End Sub

    ' ---- server-level catalog views ---------------------------------------------------------------------

    Private Shared Function VT(cols As String(), types As String(), rows As List(Of Object())) As VirtualTable
        Dim v As New VirtualTable
        For i = 0 To cols.Length - 1
            v.Columns.Add(New OutCol With {.Name = cols(i), .Type = TType.Parse(types(i)), .SqlName = cols(i)})
        Next
        If rows.Count = 0 Then
            v.Sql = "SELECT " & String.Join(", ", cols.Select(Function(c) "NULL AS " & QI(c))) & " WHERE 0"
        Else
            ' One VALUES list, which SQLite does not hold to its limit of 500 compound SELECT terms.
            v.Sql = "SELECT " & String.Join(", ", cols.Select(Function(c, i) "column" & (i + 1) & " AS " & QI(c))) & " FROM (VALUES " &
                String.Join(", ", rows.Select(Function(r) "(" & String.Join(", ", r.Select(Function(x) LitValue(ToStorage(x)))) & ")")) & ")"
        End If
        Return v
    End Function

    ''' <summary>The catalog views made from the engine's state rather than a catalog's tables; Nothing for an unknown name.</summary>
    Friend Function VirtualView(key As String, f As Frame) As VirtualTable
        Select Case key.ToLowerInvariant()
            Case "sys.server_principals", "sys.sql_logins", "sys.syslogins"
                Dim rows As New List(Of Object())
                Dim created = New DateTime(2024, 1, 1)
                ' The administrator login is always listed with principal_id 1 and a fixed create
                ' date, and other logins are numbered from 256 in insertion order, not by SQL
                ' Server's own ids.
                rows.Add(New Object() {_adminLogin, 1L, "S", "SQL_LOGIN", False, created, created, "master", "us_english", _adminLogin})
                Dim id = 256L
                Using cmd = GetCatalog("master").Conn.CreateCommand()
                    cmd.CommandText = "SELECT name, default_database, create_date FROM __principals WHERE kind='S' ORDER BY rowid"
                    Using r = cmd.ExecuteReader()
                        While r.Read()
                            Dim cd = If(r.IsDBNull(2), created, ParseCanon(r.GetString(2)))
                            rows.Add(New Object() {r.GetString(0), id, "S", "SQL_LOGIN", False, cd, cd, If(r.IsDBNull(1), "master", r.GetString(1)), "us_english", r.GetString(0)})
                            id += 1
                        End While
                    End Using
                End Using
                ' In this stub, sys.sql_logins and sys.syslogins get the same columns as
                ' sys.server_principals rather than their own SQL Server column sets.
                For Each role In {"sysadmin", "securityadmin", "serveradmin", "setupadmin", "processadmin", "diskadmin", "dbcreator", "bulkadmin", "public"}
                    If key.ToLowerInvariant() <> "sys.server_principals" Then Exit For
                    rows.Add(New Object() {role, CLng(If(role = "public", 2, 3 + Array.IndexOf({"sysadmin", "securityadmin", "serveradmin", "setupadmin", "processadmin", "diskadmin", "dbcreator", "bulkadmin"}, role))), "R", "SERVER_ROLE", False, created, created, DBNull.Value, DBNull.Value, role})
                Next
                Return VT({"name", "principal_id", "type", "type_desc", "is_disabled", "create_date", "modify_date", "default_database_name", "default_language_name", "loginname"},
                          {"nvarchar(128)", "int", "char(1)", "nvarchar(60)", "bit", "datetime", "datetime", "nvarchar(128)", "nvarchar(128)", "nvarchar(128)"}, rows)
            Case "sys.sysdatabases"
                Dim rows = _catalogs.Values.Select(Function(c) New Object() {c.Name, CLng(DatabaseId(c.Name)), File.GetCreationTime(c.FilePath), c.FilePath}).OrderBy(Function(r) CLng(r(1))).ToList()
                Return VT({"name", "dbid", "crdate", "filename"}, {"nvarchar(128)", "smallint", "datetime", "nvarchar(260)"}, rows)
            Case "sys.databases"
                Dim rows As New List(Of Object())
                For Each name In _catalogs.Keys
                    Dim created = File.GetCreationTime(_catalogs(name).FilePath)
                    ' Every database reports ONLINE, compatibility level 160, MULTI_USER, SIMPLE
                    ' recovery and not read-only, whatever ALTER DATABASE was given, unlike SQL
                    ' Server.
                    rows.Add(New Object() {name, CLng(DatabaseId(name)), created, 0L, "ONLINE", 160L, "Greek_CI_AS", "MULTI_USER", "SIMPLE", False})
                Next
                rows = rows.OrderBy(Function(r) CLng(r(1))).ToList()
                Return VT({"name", "database_id", "create_date", "state", "state_desc", "compatibility_level", "collation_name", "user_access_desc", "recovery_model_desc", "is_read_only"},
                          {"nvarchar(128)", "int", "datetime", "tinyint", "nvarchar(60)", "tinyint", "nvarchar(128)", "nvarchar(60)", "nvarchar(60)", "bit"}, rows)
            Case "sys.dm_server_services"
                ' The service rows are fixed and do not reflect any running service or process id.
                Dim rows As New List(Of Object()) From {
                    New Object() {"SQL Server (SQLEXPRESS)", "Automatic", "Running", "NT Service\MSSQL$SQLEXPRESS", "sqlservr.exe", 1L},
                    New Object() {"SQL Server Agent (SQLEXPRESS)", "Disabled", "Stopped", "NT AUTHORITY\NETWORKSERVICE", "SQLAGENT.EXE", 0L}}
                Return VT({"servicename", "startup_type_desc", "status_desc", "service_account", "filename", "process_id"},
                          {"nvarchar(256)", "nvarchar(256)", "nvarchar(256)", "nvarchar(256)", "nvarchar(256)", "int"}, rows)
            Case "sys.schemas"
                ' SQL Server also lists the db_owner and other fixed-role schemas, and any schema
                ' made with CREATE SCHEMA; this stub returns only these four.
                Return VT({"name", "schema_id", "principal_id"}, {"nvarchar(128)", "int", "int"},
                          New List(Of Object()) From {New Object() {"dbo", 1L, 1L}, New Object() {"guest", 2L, 2L}, New Object() {"INFORMATION_SCHEMA", 3L, 3L}, New Object() {"sys", 4L, 4L}})
            Case "sys.types", "sys.systypes"
                ' Types such as sysname, hierarchyid, geometry and geography that SQL Server lists
                ' are absent, and precision and scale are 0 for every type, unlike SQL Server
                ' (int, for example, has precision 10 there).
                Dim names = {"image", "text", "uniqueidentifier", "date", "time", "datetime2", "datetimeoffset", "tinyint", "smallint", "int", "smalldatetime", "real", "money", "datetime", "float", "sql_variant", "ntext", "bit", "decimal", "numeric", "smallmoney", "bigint", "varbinary", "varchar", "binary", "char", "timestamp", "nvarchar", "nchar", "xml"}
                Dim rows = names.Select(Function(n)
                                            Dim t = New TType(n, If(n.Contains("char") OrElse n.Contains("binary"), 8000, 0))
                                            Return New Object() {n, CLng(t.SystemTypeId()), CLng(t.SystemTypeId()), CLng(t.MaxLengthBytes()), 0L, 0L, 4L, True, False}
                                        End Function).ToList()
                Return VT({"name", "system_type_id", "user_type_id", "max_length", "precision", "scale", "schema_id", "is_nullable", "is_user_defined"},
                          {"nvarchar(128)", "tinyint", "int", "smallint", "tinyint", "tinyint", "int", "bit", "bit"}, rows)
            Case "sys.indexes", "sys.foreign_keys", "sys.check_constraints", "sys.triggers", "sys.foreign_key_columns", "sys.index_columns", "sys.synonyms", "sys.sequences"
                ' Always empty, so indexes made with CREATE INDEX and primary keys never appear,
                ' unlike SQL Server's sys.indexes; all of these views share one column set.
                Return VT({"name", "object_id", "parent_object_id", "type", "type_desc", "index_id", "is_primary_key", "is_unique", "column_id", "definition"},
                          {"nvarchar(128)", "int", "int", "char(2)", "nvarchar(60)", "int", "bit", "bit", "int", "nvarchar(max)"}, New List(Of Object)().Select(Function(x) New Object() {}).ToList())
            Case "sys.configurations"
                ' Only two options are listed, each with value 0; SQL Server lists every
                ' configuration option.
                Return VT({"configuration_id", "name", "value", "value_in_use"}, {"int", "nvarchar(35)", "int", "int"},
                          New List(Of Object()) From {New Object() {16390L, "xp_cmdshell", 0L, 0L}, New Object() {518L, "show advanced options", 0L, 0L}})
        End Select
        Return Nothing
    End Function

    Friend Function ServerProperty(f As Frame, e As ScalarExpression) As Object
        Dim r = EvalScalar(e, f)
        ' Every value is fixed and returned as a string, while SQL Server returns sql_variant
        ' values of the property's own type (EngineEdition, for example, is an int there); an
        ' unknown property gives NULL as in SQL Server.
        Select Case ToText(r.Value, r.Type, 0).ToLowerInvariant()
            Case "productversion" : Return "16.0.1000.6"
            Case "productmajorversion" : Return "16"
            Case "productlevel" : Return "RTM"
            Case "edition" : Return "Express Edition (64-bit)"
            Case "engineedition" : Return "4"
            Case "machinename", "computernamephysicalnetbios" : Return Environment.MachineName.ToUpperInvariant()
            Case "servername" : Return Environment.MachineName.ToUpperInvariant() & "\SQLEXPRESS"
            Case "instancename" : Return "SQLEXPRESS"
            Case "collation" : Return "Greek_CI_AS"
            Case "isintegratedsecurityonly", "isclustered", "isfulltextinstalled", "ishadrenabled" : Return "0"
        End Select
        Return DBNull.Value
    End Function
End Class
