' Part of the SQL Server stand-in: one catalog (database) in its SQLite file, with its tables, procedures, principals and catalog views.
Option Strict Off
Option Explicit On
Option Infer On

Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports Microsoft.Data.Sqlite

''' <summary>A column of a table, as declared in T-SQL.</summary>
Friend Class ColumnInfo
    Public Name As String
    Public Type As TType
    Public Nullable As Boolean = True
    Public IsIdentity As Boolean
    Public Seed As Long = 1
    Public Increment As Long = 1
    ''' <summary>The T-SQL text of the default expression, or Nothing.</summary>
    Public DefaultSql As String
    ''' <summary>The name of the default constraint (DF_...), for ALTER TABLE DROP CONSTRAINT.</summary>
    Public DefaultName As String
    Public IsPrimaryKey As Boolean
    Public IsUnique As Boolean

    Public Function Clone() As ColumnInfo
        Dim c = DirectCast(MemberwiseClone(), ColumnInfo)
        c.Type = Type.Clone()
        Return c
    End Function
End Class

''' <summary>A table (a base table, a #temp table or a table variable).</summary>
Friend Class TableInfo
    Public Name As String
    Public ObjectId As Integer
    Public Columns As New List(Of ColumnInfo)
    ''' <summary>How SQLite names it: "Students", temp."#t~3".</summary>
    Public SqlRef As String
    Public IsTemp As Boolean
    Public IdentCurrent As Long
    ''' <summary>False until a row was inserted (or after TRUNCATE): the next identity is then IdentCurrent itself.</summary>
    Public IdentUsed As Boolean
    Public CreateDate As DateTime = DateTime.Now
    ''' <summary>Composite primary key or unique constraints (column name lists), for rebuilding the table.</summary>
    Public KeyConstraints As New List(Of KeyValuePair(Of String, List(Of String)))
    Public Catalog As Catalog

    Public Function FindColumn(name As String) As ColumnInfo
        For Each c In Columns
            If String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase) Then Return c
        Next
        Return Nothing
    End Function

    Public ReadOnly Property IdentityColumn As ColumnInfo
        Get
            For Each c In Columns
                If c.IsIdentity Then Return c
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>The value the next inserted row's identity takes (without taking it).</summary>
    Public Function PeekIdentity() As Long
        Dim ic = IdentityColumn
        If Not IdentUsed Then Return IdentCurrent
        Return IdentCurrent + ic.Increment
    End Function
End Class

''' <summary>A stored procedure or view: its T-SQL text.</summary>
Friend Class ModuleInfo
    Public Name As String
    Public ObjectId As Integer
    Public Type As String
    Public Definition As String
End Class

''' <summary>One database: its SQLite file and connection, and the objects in it.</summary>
Friend Class Catalog
    Public Name As String
    Public FilePath As String
    Public Conn As SqliteConnection
    Public Tables As New Dictionary(Of String, TableInfo)(StringComparer.OrdinalIgnoreCase)
    Public Modules As New Dictionary(Of String, ModuleInfo)(StringComparer.OrdinalIgnoreCase)
    Public Engine As SqlEngine
    Private _nextId As Integer

    Public Sub New(engine As SqlEngine, name As String, filePath As String)
        Me.Engine = engine
        Me.Name = name
        Me.FilePath = filePath
    End Sub

    Public Sub Open()
        Conn = New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = FilePath, .Pooling = False}.ToString())
        Conn.Open()
        Udfs.Register(Conn, Me)
        Exec("PRAGMA journal_mode=DELETE; PRAGMA synchronous=OFF; PRAGMA temp_store=MEMORY;")
        Exec("CREATE TABLE IF NOT EXISTS __objects (object_id INTEGER PRIMARY KEY, name TEXT NOT NULL COLLATE CI, type TEXT NOT NULL, " &
             "create_date TEXT, modify_date TEXT, definition TEXT, ident_current INTEGER, ident_used INTEGER DEFAULT 0, key_constraints TEXT)")
        Exec("CREATE TABLE IF NOT EXISTS __columns (object_id INTEGER NOT NULL, column_id INTEGER NOT NULL, name TEXT NOT NULL COLLATE CI, " &
             "type_name TEXT, length INTEGER, precision INTEGER, scale INTEGER, system_type_id INTEGER, max_length INTEGER, is_nullable INTEGER, " &
             "is_identity INTEGER, seed INTEGER, increment INTEGER, default_sql TEXT, is_primary_key INTEGER, is_unique INTEGER, default_name TEXT, PRIMARY KEY (object_id, column_id))")
        Exec("CREATE TABLE IF NOT EXISTS __principals (name TEXT NOT NULL COLLATE CI PRIMARY KEY, kind TEXT, password TEXT, default_database TEXT, login_name TEXT COLLATE CI, create_date TEXT)")
        Exec("CREATE TABLE IF NOT EXISTS __rolemembers (role TEXT COLLATE CI, member TEXT COLLATE CI)")
        Exec("CREATE TABLE IF NOT EXISTS __permissions (permission TEXT COLLATE CI, object_name TEXT COLLATE CI, principal TEXT COLLATE CI, state TEXT)")
        CreateSysViews()
        Load()
    End Sub

    Public Sub Close()
        If Conn IsNot Nothing Then
            Conn.Close()
            Conn.Dispose()
            Conn = Nothing
        End If
        SqliteConnection.ClearAllPools()
    End Sub

    Public Sub Exec(sql As String, ParamArray args As Object())
        Using cmd = Conn.CreateCommand()
            cmd.CommandText = sql
            For i = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@a" & i, If(args(i), DBNull.Value))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Scalar(sql As String, ParamArray args As Object()) As Object
        Using cmd = Conn.CreateCommand()
            cmd.CommandText = sql
            For i = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@a" & i, If(args(i), DBNull.Value))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Reads the catalog's objects from its metadata tables.</summary>
    Friend Sub Load()
        Tables.Clear()
        Modules.Clear()
        _nextId = 0
        Dim objs As New Dictionary(Of Long, TableInfo)
        Using cmd = Conn.CreateCommand()
            cmd.CommandText = "SELECT object_id, name, type, create_date, definition, ident_current, ident_used, key_constraints FROM __objects"
            Using r = cmd.ExecuteReader()
                While r.Read()
                    Dim id = r.GetInt64(0)
                    _nextId = CInt(Math.Max(_nextId, id))
                    Dim type = r.GetString(2)
                    If type = "U" Then
                        Dim t As New TableInfo With {.Name = r.GetString(1), .ObjectId = CInt(id), .Catalog = Me}
                        t.SqlRef = SqlEngine.QI(t.Name)
                        If Not r.IsDBNull(3) Then t.CreateDate = ParseCanon(r.GetString(3))
                        t.IdentCurrent = If(r.IsDBNull(5), 1, r.GetInt64(5))
                        t.IdentUsed = Not r.IsDBNull(6) AndAlso r.GetInt64(6) <> 0
                        If Not r.IsDBNull(7) Then t.KeyConstraints = DecodeKeys(r.GetString(7))
                        Tables(t.Name) = t
                        objs(id) = t
                    Else
                        Modules(r.GetString(1)) = New ModuleInfo With {.Name = r.GetString(1), .ObjectId = CInt(id), .Type = type, .Definition = If(r.IsDBNull(4), "", r.GetString(4))}
                    End If
                End While
            End Using
            cmd.CommandText = "SELECT object_id, name, type_name, length, precision, scale, is_nullable, is_identity, seed, increment, default_sql, is_primary_key, is_unique, default_name FROM __columns ORDER BY object_id, column_id"
            Using r = cmd.ExecuteReader()
                While r.Read()
                    Dim t As TableInfo = Nothing
                    If Not objs.TryGetValue(r.GetInt64(0), t) Then Continue While
                    Dim c As New ColumnInfo With {
                        .Name = r.GetString(1),
                        .Type = New TType(r.GetString(2), CInt(r.GetInt64(3)), CInt(r.GetInt64(4)), CInt(r.GetInt64(5))),
                        .Nullable = r.GetInt64(6) <> 0,
                        .IsIdentity = r.GetInt64(7) <> 0,
                        .Seed = If(r.IsDBNull(8), 1, r.GetInt64(8)),
                        .Increment = If(r.IsDBNull(9), 1, r.GetInt64(9)),
                        .DefaultSql = If(r.IsDBNull(10), Nothing, r.GetString(10)),
                        .IsPrimaryKey = Not r.IsDBNull(11) AndAlso r.GetInt64(11) <> 0,
                        .IsUnique = Not r.IsDBNull(12) AndAlso r.GetInt64(12) <> 0,
                        .DefaultName = If(r.IsDBNull(13), Nothing, r.GetString(13))}
                    t.Columns.Add(c)
                End While
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Object ids are handed out one by one from 1001 upward, or from just above the largest stored
    ''' id, unlike SQL Server, whose object ids are not sequential.
    ''' </summary>
    Public Function NewObjectId() As Integer
        _nextId = Math.Max(_nextId, 1000)
        _nextId += 1
        Return _nextId
    End Function

    Private Shared Function EncodeKeys(keys As List(Of KeyValuePair(Of String, List(Of String)))) As String
        If keys Is Nothing OrElse keys.Count = 0 Then Return Nothing
        Return String.Join(";", keys.Select(Function(k) k.Key & ":" & String.Join(",", k.Value.Select(Function(c) c.Replace(",", "%2C").Replace(";", "%3B")))))
    End Function

    Private Shared Function DecodeKeys(s As String) As List(Of KeyValuePair(Of String, List(Of String)))
        Dim l As New List(Of KeyValuePair(Of String, List(Of String)))
        If String.IsNullOrEmpty(s) Then Return l
        For Each part In s.Split(";"c)
            Dim i = part.IndexOf(":"c)
            If i < 0 Then Continue For
            l.Add(New KeyValuePair(Of String, List(Of String))(part.Substring(0, i), part.Substring(i + 1).Split(","c).Select(Function(c) c.Replace("%3B", ";").Replace("%2C", ",")).ToList()))
        Next
        Return l
    End Function

    ''' <summary>Writes a table's metadata (after CREATE or ALTER).</summary>
    Public Sub SaveTable(t As TableInfo, Optional isNew As Boolean = False)
        If t.IsTemp Then Return
        Dim now = Canon(DateTime.Now)
        If isNew Then
            Exec("INSERT INTO __objects (object_id, name, type, create_date, modify_date, ident_current, ident_used, key_constraints) VALUES (@a0, @a1, 'U', @a2, @a2, @a3, @a4, @a5)",
                 t.ObjectId, t.Name, Canon(t.CreateDate), t.IdentCurrent, If(t.IdentUsed, 1, 0), EncodeKeys(t.KeyConstraints))
        Else
            Exec("UPDATE __objects SET name=@a1, modify_date=@a2, ident_current=@a3, ident_used=@a4, key_constraints=@a5 WHERE object_id=@a0",
                 t.ObjectId, t.Name, now, t.IdentCurrent, If(t.IdentUsed, 1, 0), EncodeKeys(t.KeyConstraints))
        End If
        Exec("DELETE FROM __columns WHERE object_id=@a0", t.ObjectId)
        Dim i = 0
        For Each c In t.Columns
            i += 1
            Exec("INSERT INTO __columns (object_id, column_id, name, type_name, length, precision, scale, system_type_id, max_length, is_nullable, is_identity, seed, increment, default_sql, is_primary_key, is_unique, default_name) " &
                 "VALUES (@a0, @a1, @a2, @a3, @a4, @a5, @a6, @a7, @a8, @a9, @a10, @a11, @a12, @a13, @a14, @a15, @a16)",
                 t.ObjectId, i, c.Name, c.Type.Name, c.Type.Length, c.Type.Precision, c.Type.Scale, c.Type.SystemTypeId(), c.Type.MaxLengthBytes(),
                 If(c.Nullable, 1, 0), If(c.IsIdentity, 1, 0), c.Seed, c.Increment, c.DefaultSql, If(c.IsPrimaryKey, 1, 0), If(c.IsUnique, 1, 0), c.DefaultName)
        Next
    End Sub

    ''' <summary>Writes only a table's identity state.</summary>
    Public Sub SaveIdentity(t As TableInfo)
        If t.IsTemp Then Return
        Exec("UPDATE __objects SET ident_current=@a1, ident_used=@a2 WHERE object_id=@a0", t.ObjectId, t.IdentCurrent, If(t.IdentUsed, 1, 0))
    End Sub

    Public Sub DeleteObject(objectId As Integer)
        Exec("DELETE FROM __objects WHERE object_id=@a0", objectId)
        Exec("DELETE FROM __columns WHERE object_id=@a0", objectId)
    End Sub

    Public Sub SaveModule(m As ModuleInfo, isNew As Boolean)
        Dim now = Canon(DateTime.Now)
        If isNew Then
            Exec("INSERT INTO __objects (object_id, name, type, create_date, modify_date, definition) VALUES (@a0, @a1, @a2, @a3, @a3, @a4)", m.ObjectId, m.Name, m.Type, now, m.Definition)
        Else
            Exec("UPDATE __objects SET definition=@a1, modify_date=@a2 WHERE object_id=@a0", m.ObjectId, m.Definition, now)
        End If
    End Sub

    ''' <summary>The object_id of a table, procedure or view by name (Nothing when none), optionally of one type.</summary>
    Public Function FindObjectId(name As String, type As String) As Integer?
        Dim t As TableInfo = Nothing
        If Tables.TryGetValue(name, t) Then
            If type Is Nothing OrElse type.Trim().Equals("U", StringComparison.OrdinalIgnoreCase) Then Return t.ObjectId
        End If
        Dim m As ModuleInfo = Nothing
        If Modules.TryGetValue(name, m) Then
            If type Is Nothing OrElse type.Trim().Equals(m.Type, StringComparison.OrdinalIgnoreCase) Then Return m.ObjectId
        End If
        Return Nothing
    End Function

    Public Function ObjectName(id As Long) As String
        For Each t In Tables.Values
            If t.ObjectId = id Then Return t.Name
        Next
        For Each m In Modules.Values
            If m.ObjectId = id Then Return m.Name
        Next
        Return Nothing
    End Function

    ' ---- sys views -------------------------------------------------------------------------------

    ''' <summary>The columns of each catalog view (name, type, SQLite expression over the metadata tables).</summary>
    Public Shared ReadOnly SysViews As New Dictionary(Of String, SysView)(StringComparer.OrdinalIgnoreCase)

    Shared Sub New()
        ' Here sys.objects holds only rows from __objects, which are tables, procedures and views.
        ' SQL Server also lists default and primary key constraints there as objects of type D and
        ' PK. Here type is the stored code without padding ('U'), where SQL Server's char(2)
        ' column holds 'U ' with a trailing space.
        Dim objCols = {
            SC("name", "nvarchar(128)", "name"), SC("object_id", "int", "object_id"), SC("principal_id", "int", "NULL"),
            SC("schema_id", "int", "1"), SC("parent_object_id", "int", "0"), SC("type", "char(2)", "type"),
            SC("type_desc", "nvarchar(60)", "CASE type WHEN 'U' THEN 'USER_TABLE' WHEN 'P' THEN 'SQL_STORED_PROCEDURE' WHEN 'V' THEN 'VIEW' ELSE type END"),
            SC("create_date", "datetime", "create_date"), SC("modify_date", "datetime", "modify_date"), SC("is_ms_shipped", "bit", "0"),
            SC("is_published", "bit", "0"), SC("is_schema_published", "bit", "0")}
        AddView("sys.objects", "__objects", Nothing, objCols)
        AddView("sys.all_objects", "__objects", Nothing, objCols)
        AddView("sys.tables", "__objects", "type='U'", objCols.Concat({SC("lob_data_space_id", "int", "0"), SC("max_column_id_used", "int", "(SELECT max(column_id) FROM __columns c WHERE c.object_id=__objects.object_id)"), SC("temporal_type", "tinyint", "0")}).ToArray())
        AddView("sys.procedures", "__objects", "type='P'", objCols)
        AddView("sys.views", "__objects", "type='V'", objCols)
        ' collation_name is the fixed 'Greek_CI_AS' for every character column, unlike SQL Server,
        ' which reports each column's actual collation. default_object_id is always 0, where SQL
        ' Server gives the object id of the column's default constraint.
        Dim colCols = {
            SC("object_id", "int", "object_id"), SC("name", "nvarchar(128)", "name"), SC("column_id", "int", "column_id"),
            SC("system_type_id", "tinyint", "system_type_id"), SC("user_type_id", "int", "system_type_id"), SC("max_length", "smallint", "max_length"),
            SC("precision", "tinyint", "precision"), SC("scale", "tinyint", "scale"),
            SC("collation_name", "nvarchar(128)", "CASE WHEN type_name IN ('char','varchar','nchar','nvarchar','text','ntext') THEN 'Greek_CI_AS' END"),
            SC("is_nullable", "bit", "is_nullable"), SC("is_ansi_padded", "bit", "1"), SC("is_rowguidcol", "bit", "0"),
            SC("is_identity", "bit", "is_identity"), SC("is_computed", "bit", "0"), SC("default_object_id", "int", "0")}
        AddView("sys.columns", "__columns", Nothing, colCols)
        AddView("sys.all_columns", "__columns", Nothing, colCols)
        ' seed_value, increment_value and last_value are typed int here, while SQL Server types
        ' all three as sql_variant.
        AddView("sys.identity_columns", "__columns", "is_identity=1", colCols.Concat({SC("seed_value", "int", "seed"), SC("increment_value", "int", "increment"),
            SC("last_value", "int", "(SELECT CASE WHEN o.ident_used THEN o.ident_current END FROM __objects o WHERE o.object_id=__columns.object_id)")}).ToArray())
        ' Default constraints exist only as this derived view. Their object_id is computed as
        ' object_id * 1000 + column_id (table 1001, column 2 gives 1001002), and no sys.objects
        ' row or default_object_id points to it. In SQL Server each default constraint is its own
        ' object, listed in sys.objects.
        AddView("sys.default_constraints", "__columns", "default_sql IS NOT NULL", {
            SC("name", "nvarchar(128)", "coalesce(default_name, 'DF_' || (SELECT o.name FROM __objects o WHERE o.object_id=__columns.object_id) || '_' || name)"),
            SC("object_id", "int", "object_id * 1000 + column_id"), SC("parent_object_id", "int", "object_id"), SC("parent_column_id", "int", "column_id"),
            SC("type", "char(2)", "'D'"), SC("type_desc", "nvarchar(60)", "'DEFAULT_CONSTRAINT'"), SC("definition", "nvarchar(max)", "'(' || default_sql || ')'"),
            SC("schema_id", "int", "1"), SC("is_system_named", "bit", "default_name IS NULL")})
        ' Only primary keys appear, as one row per table (at its lowest key column), always named
        ' 'PK_' plus the table name. SQL Server keeps the declared constraint name, gives
        ' system-named keys another pattern, and also lists UNIQUE_CONSTRAINT rows, which this
        ' view never shows.
        AddView("sys.key_constraints", "__columns", "is_primary_key=1 AND column_id=(SELECT min(c2.column_id) FROM __columns c2 WHERE c2.object_id=__columns.object_id AND c2.is_primary_key=1)", {
            SC("name", "nvarchar(128)", "'PK_' || (SELECT o.name FROM __objects o WHERE o.object_id=__columns.object_id)"),
            SC("object_id", "int", "object_id * 1000"), SC("parent_object_id", "int", "object_id"), SC("type", "char(2)", "'PK'"),
            SC("type_desc", "nvarchar(60)", "'PRIMARY_KEY_CONSTRAINT'"), SC("schema_id", "int", "1"), SC("unique_index_id", "int", "1")})
        AddView("sys.sysobjects", "__objects", Nothing, {
            SC("name", "nvarchar(128)", "name"), SC("id", "int", "object_id"), SC("xtype", "char(2)", "type"), SC("type", "char(2)", "type"),
            SC("uid", "smallint", "1"), SC("parent_obj", "int", "0"), SC("crdate", "datetime", "create_date"), SC("refdate", "datetime", "create_date")})
        AddView("sys.syscolumns", "__columns", Nothing, {
            SC("name", "nvarchar(128)", "name"), SC("id", "int", "object_id"), SC("colid", "smallint", "column_id"), SC("xtype", "tinyint", "system_type_id"),
            SC("length", "smallint", "max_length"), SC("isnullable", "int", "is_nullable")})
        AddView("sys.sql_modules", "__objects", "type IN ('P','V')", {SC("object_id", "int", "object_id"), SC("definition", "nvarchar(max)", "definition")})
        ' Only principals stored in __principals appear, with principal_id taken as rowid + 4. SQL
        ' Server also lists built-in principals such as dbo, guest, public and the fixed database
        ' roles, the last with is_fixed_role = 1.
        AddView("sys.database_principals", "__principals", "kind IN ('U','R')", {
            SC("name", "nvarchar(128)", "name"), SC("principal_id", "int", "rowid + 4"), SC("type", "char(1)", "CASE kind WHEN 'U' THEN 'S' ELSE 'R' END"),
            SC("type_desc", "nvarchar(60)", "CASE kind WHEN 'U' THEN 'SQL_USER' ELSE 'DATABASE_ROLE' END"), SC("default_schema_name", "nvarchar(128)", "'dbo'"),
            SC("create_date", "datetime", "create_date"), SC("modify_date", "datetime", "create_date"), SC("owning_principal_id", "int", "NULL"),
            SC("is_fixed_role", "bit", "0")})
        ' role_principal_id and member_principal_id are always 0, unlike SQL Server, which gives
        ' the real principal ids. SQL Server's view has no role_name or member_name columns.
        AddView("sys.database_role_members", "__rolemembers", Nothing, {SC("role_principal_id", "int", "0"), SC("member_principal_id", "int", "0"), SC("role_name", "nvarchar(128)", "role"), SC("member_name", "nvarchar(128)", "member")})
        AddView("INFORMATION_SCHEMA.TABLES", "__objects", "type IN ('U','V')", {
            SC("TABLE_CATALOG", "nvarchar(128)", "{db}"), SC("TABLE_SCHEMA", "nvarchar(128)", "'dbo'"), SC("TABLE_NAME", "nvarchar(128)", "name"),
            SC("TABLE_TYPE", "varchar(10)", "CASE type WHEN 'U' THEN 'BASE TABLE' ELSE 'VIEW' END")})
        ' DATETIME_PRECISION is fixed at 7 for datetime2, time and datetimeoffset whatever scale
        ' was declared. SQL Server reports the declared fractional precision, so datetime2(3)
        ' gives 3 there.
        AddView("INFORMATION_SCHEMA.COLUMNS", "__columns", Nothing, {
            SC("TABLE_CATALOG", "nvarchar(128)", "{db}"), SC("TABLE_SCHEMA", "nvarchar(128)", "'dbo'"),
            SC("TABLE_NAME", "nvarchar(128)", "(SELECT o.name FROM __objects o WHERE o.object_id=__columns.object_id)"),
            SC("COLUMN_NAME", "nvarchar(128)", "name"), SC("ORDINAL_POSITION", "int", "column_id"), SC("COLUMN_DEFAULT", "nvarchar(4000)", "CASE WHEN default_sql IS NOT NULL THEN '(' || default_sql || ')' END"),
            SC("IS_NULLABLE", "varchar(3)", "CASE WHEN is_nullable THEN 'YES' ELSE 'NO' END"), SC("DATA_TYPE", "nvarchar(128)", "type_name"),
            SC("CHARACTER_MAXIMUM_LENGTH", "int", "CASE WHEN type_name IN ('char','varchar','nchar','nvarchar','binary','varbinary') THEN length WHEN type_name IN ('text','image') THEN 2147483647 WHEN type_name='ntext' THEN 1073741823 END"),
            SC("CHARACTER_OCTET_LENGTH", "int", "CASE WHEN type_name IN ('char','varchar','nchar','nvarchar','binary','varbinary') THEN max_length END"),
            SC("NUMERIC_PRECISION", "tinyint", "CASE type_name WHEN 'int' THEN 10 WHEN 'bigint' THEN 19 WHEN 'smallint' THEN 5 WHEN 'tinyint' THEN 3 WHEN 'float' THEN 53 WHEN 'real' THEN 24 WHEN 'money' THEN 19 WHEN 'decimal' THEN precision WHEN 'numeric' THEN precision END"),
            SC("NUMERIC_SCALE", "int", "CASE WHEN type_name IN ('int','bigint','smallint','tinyint','money') THEN 0 WHEN type_name IN ('decimal','numeric') THEN scale END"),
            SC("DATETIME_PRECISION", "smallint", "CASE WHEN type_name IN ('datetime','smalldatetime','date') THEN CASE type_name WHEN 'datetime' THEN 3 ELSE 0 END WHEN type_name IN ('datetime2','time','datetimeoffset') THEN 7 END"),
            SC("COLLATION_NAME", "nvarchar(128)", "CASE WHEN type_name IN ('char','varchar','nchar','nvarchar','text','ntext') THEN 'Greek_CI_AS' END")})
        AddView("INFORMATION_SCHEMA.ROUTINES", "__objects", "type='P'", {
            SC("SPECIFIC_CATALOG", "nvarchar(128)", "{db}"), SC("SPECIFIC_SCHEMA", "nvarchar(128)", "'dbo'"), SC("SPECIFIC_NAME", "nvarchar(128)", "name"),
            SC("ROUTINE_CATALOG", "nvarchar(128)", "{db}"), SC("ROUTINE_SCHEMA", "nvarchar(128)", "'dbo'"), SC("ROUTINE_NAME", "nvarchar(128)", "name"),
            SC("ROUTINE_TYPE", "nvarchar(20)", "'PROCEDURE'"), SC("ROUTINE_DEFINITION", "nvarchar(4000)", "substr(definition, 1, 4000)"),
            SC("CREATED", "datetime", "create_date"), SC("LAST_ALTERED", "datetime", "modify_date")})
        AddView("INFORMATION_SCHEMA.VIEWS", "__objects", "type='V'", {
            SC("TABLE_CATALOG", "nvarchar(128)", "{db}"), SC("TABLE_SCHEMA", "nvarchar(128)", "'dbo'"), SC("TABLE_NAME", "nvarchar(128)", "name"),
            SC("VIEW_DEFINITION", "nvarchar(4000)", "substr(definition, 1, 4000)")})
    End Sub

    Private Shared Function SC(name As String, type As String, expr As String) As SysViewColumn
        Return New SysViewColumn With {.Name = name, .Type = TType.Parse(type), .Expr = expr}
    End Function

    Private Shared Sub AddView(name As String, fromTable As String, where As String, cols As SysViewColumn())
        SysViews(name) = New SysView With {.Name = name, .FromTable = fromTable, .Where = where, .Columns = cols.ToList()}
    End Sub

    Private Sub CreateSysViews()
        For Each v In SysViews.Values
            Dim sql = "SELECT " & String.Join(", ", v.Columns.Select(Function(c) c.Expr.Replace("{db}", SqlEngine.Lit(Name)) & " AS " & SqlEngine.QI(c.Name))) &
                      " FROM " & v.FromTable & If(v.Where Is Nothing, "", " WHERE " & v.Where)
            Exec("DROP VIEW IF EXISTS " & SqlEngine.QI(v.Name))
            Exec("CREATE VIEW " & SqlEngine.QI(v.Name) & " AS " & sql)
        Next
    End Sub
End Class

Friend Class SysViewColumn
    Public Name As String
    Public Type As TType
    Public Expr As String
End Class

Friend Class SysView
    Public Name As String
    Public FromTable As String
    Public Where As String
    Public Columns As List(Of SysViewColumn)
End Class
