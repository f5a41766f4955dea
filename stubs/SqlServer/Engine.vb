' Part of the SQL Server stand-in: the T-SQL engine (public API, sessions, batches, control flow), running each batch on SQLite.
Option Strict Off
Option Explicit On
Option Infer On

Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Runtime.CompilerServices
Imports System.Text
Imports Microsoft.Data.Sqlite
Imports Microsoft.SqlServer.TransactSql.ScriptDom

''' <summary>A variable of a batch or procedure (a table variable when IsTable).</summary>
Friend Class VarInfo
    Public Name As String
    Public Type As TType
    ''' <summary>The value in the form SQLite stores.</summary>
    Public Value As Object = DBNull.Value
    Public IsTable As Boolean
    Public Table As TableInfo
End Class

''' <summary>What a connection keeps between batches.</summary>
Friend Class SessionState
    Public Id As Integer
    Public TempTables As New Dictionary(Of String, TableInfo)(StringComparer.OrdinalIgnoreCase)
    Public DateFormat As String = "mdy"
    Public Language As String = "us_english"
    Public TranCount As Integer
    Public TranCatalog As Catalog
    Public FmtOnly As Boolean
    Public IdentityInsert As TableInfo

    Public Function FindTemp(name As String) As TableInfo
        Dim t As TableInfo = Nothing
        If TempTables.TryGetValue(name, t) Then Return t
        Return Nothing
    End Function
End Class

''' <summary>The run of one batch, dynamic SQL string or procedure: its variables and what it reports.</summary>
Friend Class Frame
    Public Session As SqlSession
    Public State As SessionState
    Public Vars As New Dictionary(Of String, VarInfo)(StringComparer.OrdinalIgnoreCase)
    Public Emit As Action(Of SqlOutcome)
    Public RowCount As Long
    Public ScopeIdentity As Object = DBNull.Value
    Public LastErrorNumber As Integer
    Public CaughtError As SqlServerError
    Public Depth As Integer
    Public ReturnValue As Integer
    ''' <summary>The text the statements were parsed from (for CREATE PROCEDURE's definition).</summary>
    Public Text As String
    Public ProcName As String
    ''' <summary>#temp tables and table variables that end with this frame.</summary>
    Public OwnedTables As New List(Of TableInfo)

    Public Function GetVar(name As String) As VarInfo
        Dim v As VarInfo = Nothing
        If Vars.TryGetValue(name, v) Then Return v
        Throw New SqlServerError(137, "Must declare the scalar variable """ & name & """.")
    End Function

    Public Function Child(text As String) As Frame
        Return New Frame With {.Session = Session, .State = State, .Emit = Emit, .Depth = Depth + 1, .Text = text}
    End Function
End Class

''' <summary>How a statement ends: on, or leaving a loop or the procedure.</summary>
Friend Enum Flow
    Normal
    Break
    [Continue]
    [Return]
End Enum

''' <summary>The T-SQL engine of the SQL Server stand-in (see DESIGN.md, item 2). All work runs under one lock.</summary>
Public Class SqlEngine
    Friend Const VersionText As String = "Microsoft SQL Server 2022 (RTM) - 16.0.1000.6 (X64) " & vbLf & "	Express Edition (64-bit) (SQL Server stand-in on SQLite)"
    Private Shared ReadOnly SystemDatabases As String() = {"master", "tempdb", "model", "msdb"}

    Private ReadOnly _lock As New Object()
    Private ReadOnly _dataFolder As String
    Private ReadOnly _adminLogin As String
    Private ReadOnly _adminPassword As String
    Private ReadOnly _catalogs As New Dictionary(Of String, Catalog)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _sessions As New ConditionalWeakTable(Of SqlSession, SessionState)
    Private ReadOnly _parseCache As New Dictionary(Of String, TSqlScript)
    Private _sessionCounter As Integer
    Private _globalId As Integer = 1000000

    ''' <summary>The frame whose statement runs now (the functions read the session's settings from it).</summary>
    Friend Shared CurrentFrame As Frame

    Public Sub New(dataFolder As String, adminLogin As String, adminPassword As String)
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        _dataFolder = Path.GetFullPath(dataFolder)
        _adminLogin = adminLogin
        _adminPassword = adminPassword
        Directory.CreateDirectory(_dataFolder)
        Dim tempdb = Path.Combine(_dataFolder, "tempdb.sqlite")
        If File.Exists(tempdb) Then File.Delete(tempdb)
        For Each f In Directory.GetFiles(_dataFolder, "*.sqlite")
            Dim name = Path.GetFileNameWithoutExtension(f)
            _catalogs(name) = New Catalog(Me, name, f)
        Next
        For Each name In SystemDatabases
            If Not _catalogs.ContainsKey(name) Then
                Dim c As New Catalog(Me, name, Path.Combine(_dataFolder, name & ".sqlite"))
                _catalogs(name) = c
                c.Open()
            End If
        Next
    End Sub

    ' ---- public API -------------------------------------------------------------------------------

    ''' <summary>The admin login of the command line, or a login that CREATE LOGIN made (kept in master).</summary>
    Public Function CheckLogin(login As String, password As String) As Boolean
        SyncLock _lock
            If String.Equals(login, _adminLogin, StringComparison.OrdinalIgnoreCase) Then Return password = _adminPassword
            Dim master = GetCatalog("master")
            Dim pw = master.Scalar("SELECT password FROM __principals WHERE kind='S' AND name=@a0", login)
            Return pw IsNot Nothing AndAlso Not TypeOf pw Is DBNull AndAlso CStr(pw) = password
        End SyncLock
    End Function

    ''' <summary>Sets session.Database; SqlServerError 4060 when the catalog does not exist.</summary>
    Public Sub UseDatabase(session As SqlSession, name As String)
        SyncLock _lock
            Dim c = GetCatalog(name)
            If c Is Nothing Then Throw New SqlServerError(4060, "Cannot open database """ & name & """ requested by the login. The login failed.", 11)
            session.Database = c.Name
        End SyncLock
    End Sub

    ''' <summary>Runs a T-SQL batch; emit is called once per result set or row count; throws SqlServerError on the first error.</summary>
    Public Sub ExecuteBatch(session As SqlSession, sql As String, params As List(Of SqlParam), emit As Action(Of SqlOutcome))
        ' All engine work runs under this one lock, so batches of different connections never
        ' overlap. SQL Server instead runs sessions concurrently and keeps them apart with locks
        ' and transactions.
        SyncLock _lock
            Dim f = NewFrame(session, emit, sql)
            Dim prevFrame = CurrentFrame
            CurrentFrame = f
            Try
                If params IsNot Nothing Then
                    For Each p In params
                        If String.IsNullOrEmpty(p.Name) Then Continue For
                        Dim nm = If(p.Name.StartsWith("@"), p.Name, "@" & p.Name)
                        Dim t = ParamType(p)
                        f.Vars(nm) = New VarInfo With {.Name = nm, .Type = t, .Value = ToStorage(p.Value)}
                    Next
                End If
                RunText(sql, f)
                If params IsNot Nothing Then
                    For Each p In params
                        If p.IsOutput AndAlso Not String.IsNullOrEmpty(p.Name) Then
                            Dim v As VarInfo = Nothing
                            If f.Vars.TryGetValue(If(p.Name.StartsWith("@"), p.Name, "@" & p.Name), v) Then p.Value = ToClr(v.Value, v.Type)
                        End If
                    Next
                End If
            Finally
                EndFrame(f)
                CurrentFrame = prevFrame
            End Try
        End SyncLock
    End Sub

    ''' <summary>Runs a stored procedure called by name over RPC; writes output parameter values back into params.</summary>
    Public Sub ExecuteProcedure(session As SqlSession, name As String, params As List(Of SqlParam), emit As Action(Of SqlOutcome))
        SyncLock _lock
            Dim f = NewFrame(session, emit, "")
            Dim prevFrame = CurrentFrame
            CurrentFrame = f
            Try
                Dim args As New List(Of ProcArg)
                If params IsNot Nothing Then
                    For Each p In params
                        Dim t = ParamType(p)
                        args.Add(New ProcArg With {.Name = If(String.IsNullOrEmpty(p.Name), Nothing, If(p.Name.StartsWith("@"), p.Name, "@" & p.Name)), .Value = ToStorage(p.Value), .Type = t, .IsOutput = p.IsOutput})
                    Next
                End If
                CallProcedure(ParseMultiPart(name), args, f)
                If params IsNot Nothing Then
                    For i = 0 To params.Count - 1
                        If params(i).IsOutput AndAlso args(i).OutType IsNot Nothing Then params(i).Value = ToClr(args(i).Value, args(i).OutType)
                    Next
                End If
            Finally
                EndFrame(f)
                CurrentFrame = prevFrame
            End Try
        End SyncLock
    End Sub

    ''' <summary>Inserts rows as SqlBulkCopy sends them (INSERT BULK and its rows): columnNames name the table's
    ''' columns in the order of each row's values. Without keepIdentity the identity column's values are ignored and
    ''' the table numbers the rows; without keepNulls a NULL takes the column's default. Returns the rows inserted.</summary>
    Public Function BulkInsert(session As SqlSession, tableName As String, columnNames As List(Of String), rows As List(Of Object()),
                               keepIdentity As Boolean, Optional keepNulls As Boolean = False) As Integer
        SyncLock _lock
            Dim f = NewFrame(session, Sub(o)
                                      End Sub, "")
            Dim prevFrame = CurrentFrame
            CurrentFrame = f
            Try
                Dim t = FindTable(f, ParseMultiPart(tableName))
                If t Is Nothing Then Throw New SqlServerError(208, "Invalid object name '" & tableName & "'.")
                Dim cols As New List(Of ColumnInfo)
                Dim keep As New List(Of Integer)
                For i = 0 To columnNames.Count - 1
                    Dim c = t.FindColumn(columnNames(i))
                    If c Is Nothing Then Throw New SqlServerError(207, "Invalid column name '" & columnNames(i) & "'.")
                    If c.IsIdentity AndAlso Not keepIdentity Then Continue For
                    cols.Add(c)
                    keep.Add(i)
                Next
                Dim srcRows As New List(Of Object())
                For Each r In rows
                    Dim vals(keep.Count - 1) As Object
                    For k = 0 To keep.Count - 1
                        Dim v = r(keep(k))
                        If IsNull(v) AndAlso Not keepNulls AndAlso cols(k).DefaultSql IsNot Nothing Then
                            vals(k) = DefaultMarker
                        Else
                            vals(k) = ToStorage(v)
                        End If
                    Next
                    srcRows.Add(vals)
                Next
                Dim srcTypes As New List(Of TType)
                For k = 0 To keep.Count - 1
                    Dim idx = keep(k)
                    Dim firstVal = rows.Select(Function(r) r(idx)).FirstOrDefault(Function(v) Not IsNull(v))
                    srcTypes.Add(If(firstVal Is Nothing, TType.Unknown, TypeOfClr(firstVal)))
                Next
                Return InsertRows(t, cols, srcRows, srcTypes, f, explicitIdentity:=keepIdentity AndAlso cols.Any(Function(c) c.IsIdentity))
            Finally
                EndFrame(f)
                CurrentFrame = prevFrame
            End Try
        End SyncLock
    End Function

    ''' <summary>The SQL Server type of an RPC parameter: its declared type, completed from its value where the
    ''' declaration has no length, precision or scale.</summary>
    Private Shared Function ParamType(p As SqlParam) As TType
        Dim t = If(String.IsNullOrEmpty(p.SqlType), TType.Unknown, TType.Parse(p.SqlType))
        If t.IsUnknown Then Return TypeOfClr(p.Value)
        Dim bare = Not p.SqlType.Contains("(")
        If bare AndAlso (t.IsString OrElse t.IsBinary) Then t.Length = -1
        If bare AndAlso t.IsExact AndAlso TypeOf p.Value Is Decimal Then t = TypeOfClr(p.Value)
        Return t
    End Function

    ' ---- sessions and frames ----------------------------------------------------------------------

    ''' <summary>The #temp tables of each session, so that those of closed sessions can be dropped.</summary>
    Private ReadOnly _tempOwners As New List(Of KeyValuePair(Of WeakReference(Of SqlSession), SessionState))

    Private Sub DropTempTables(st As SessionState)
        For Each t In st.TempTables.Values.ToList()
            Try
                If t.Catalog.Conn IsNot Nothing Then t.Catalog.Exec("DROP TABLE IF EXISTS " & t.SqlRef)
            Catch ex As Exception
            End Try
        Next
        st.TempTables.Clear()
        If st.TranCount > 0 AndAlso st.TranCatalog IsNot Nothing AndAlso st.TranCatalog.Conn IsNot Nothing Then
            Try
                st.TranCatalog.Exec("ROLLBACK")
            Catch ex As Exception
            End Try
            st.TranCount = 0
        End If
    End Sub

    Private Function NewFrame(session As SqlSession, emit As Action(Of SqlOutcome), text As String) As Frame
        Dim st As SessionState = Nothing
        If Not _sessions.TryGetValue(session, st) Then
            _sessionCounter += 1
            st = New SessionState With {.Id = _sessionCounter}
            _sessions.Add(session, st)
            ' Sessions that are gone leave their #temp tables behind; drop them now and then.
            If _sessionCounter Mod 50 = 0 Then
                For Each kv In _tempOwners.ToList()
                    Dim alive As SqlSession = Nothing
                    If Not kv.Key.TryGetTarget(alive) Then
                        DropTempTables(kv.Value)
                        _tempOwners.Remove(kv)
                    End If
                Next
            End If
            _tempOwners.Add(New KeyValuePair(Of WeakReference(Of SqlSession), SessionState)(New WeakReference(Of SqlSession)(session), st))
        End If
        If GetCatalog(session.Database) Is Nothing Then Throw New SqlServerError(4060, "Cannot open database """ & session.Database & """ requested by the login. The login failed.", 11)
        Return New Frame With {.Session = session, .State = st, .Emit = emit, .Text = text}
    End Function

    ''' <summary>Drops the table variables and procedure-scoped #temp tables of a frame.</summary>
    Private Sub EndFrame(f As Frame)
        For Each t In f.OwnedTables
            Try
                t.Catalog.Exec("DROP TABLE IF EXISTS " & t.SqlRef)
            Catch ex As Exception
            End Try
            If t.Name.StartsWith("#") AndAlso f.State.FindTemp(t.Name) Is t Then f.State.TempTables.Remove(t.Name)
        Next
        f.OwnedTables.Clear()
    End Sub

    Friend Function NextGlobalId() As Integer
        Return 0
    End Function

    Friend Function NewTempId() As Integer
        _globalId += 1
        Return _globalId
    End Function

    ' ---- catalogs ---------------------------------------------------------------------------------

    Friend Function GetCatalog(name As String) As Catalog
        If String.IsNullOrEmpty(name) Then Return Nothing
        Dim c As Catalog = Nothing
        If Not _catalogs.TryGetValue(name, c) Then Return Nothing
        If c.Conn Is Nothing Then c.Open()
        Return c
    End Function

    Friend Function CatalogOf(f As Frame) As Catalog
        Dim c = GetCatalog(f.Session.Database)
        If c Is Nothing Then Throw New SqlServerError(911, "Database '" & f.Session.Database & "' does not exist. Make sure that the name is entered correctly.")
        Return c
    End Function

    Friend Function DatabaseId(name As String) As Integer
        Dim i = 0
        ' Ids come from the current set of catalogs: the system databases first in alphabetical
        ' order (master 1, model 2, msdb 3, tempdb 4), then the others alphabetically. Adding a
        ' database can therefore renumber others. SQL Server gives tempdb 2 and model 3, and
        ' numbers user databases in the order they were created, keeping each id.
        For Each k In _catalogs.Keys.OrderBy(Function(x) Array.IndexOf(SystemDatabases, x.ToLowerInvariant()) < 0).ThenBy(Function(x) x)
            i += 1
            If String.Equals(k, name, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return 0
    End Function

    Friend Function DatabaseName(id As Integer) As String
        For Each k In _catalogs.Keys
            If DatabaseId(k) = id Then Return k
        Next
        Return Nothing
    End Function

    ''' <summary>The prefix that names another catalog's objects from this catalog's connection (it is attached once).</summary>
    Friend Function AttachedRef(from As Catalog, other As Catalog) As String
        If from Is other Then Return ""
        Dim schema = "db_" & other.Name
        Dim n = from.Scalar("SELECT count(*) FROM pragma_database_list WHERE name=@a0", schema)
        If CLng(n) = 0 Then from.Exec("ATTACH DATABASE @a0 AS " & QI(schema), other.FilePath)
        Return QI(schema) & "."
    End Function

    Private Sub DetachEverywhere(target As Catalog)
        For Each c In _catalogs.Values
            If c.Conn Is Nothing OrElse c Is target Then Continue For
            Dim schema = "db_" & target.Name
            Dim n = c.Scalar("SELECT count(*) FROM pragma_database_list WHERE name=@a0", schema)
            If CLng(n) > 0 Then c.Exec("DETACH DATABASE " & QI(schema))
        Next
    End Sub

    ' ---- names --------------------------------------------------------------------------------------

    Friend Shared Function QI(name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function

    Friend Shared Function Lit(s As String) As String
        If s Is Nothing Then Return "NULL"
        Return "'" & s.Replace("'", "''") & "'"
    End Function

    ''' <summary>A SQL literal for a stored value.</summary>
    Friend Shared Function LitValue(v As Object) As String
        If IsNull(v) Then Return "NULL"
        If TypeOf v Is String Then Return Lit(CStr(v))
        If TypeOf v Is Long Then Return CLng(v).ToString(Inv)
        If TypeOf v Is Double Then Return CDbl(v).ToString("R", Inv)
        If TypeOf v Is Byte() Then Return "X'" & Convert.ToHexString(CType(v, Byte())) & "'"
        Return Lit(Convert.ToString(v, Inv))
    End Function

    Friend Shared Function Unsupported(what As String) As SqlServerError
        Return New SqlServerError(40517, "Keyword or statement option '" & what & "' is not supported in this version of SQL Server.")
    End Function

    ''' <summary>Splits "[db].[dbo].[name]", "dbo.name", "tempdb..#t" into its parts (empty parts kept).</summary>
    Friend Shared Function ParseMultiPart(name As String) As List(Of String)
        Dim parts As New List(Of String)
        Dim sb As New StringBuilder()
        Dim i = 0
        name = If(name, "").Trim()
        While i < name.Length
            Dim c = name(i)
            If c = "["c Then
                i += 1
                While i < name.Length
                    If name(i) = "]"c Then
                        If i + 1 < name.Length AndAlso name(i + 1) = "]"c Then
                            sb.Append("]"c)
                            i += 2
                            Continue While
                        End If
                        Exit While
                    End If
                    sb.Append(name(i))
                    i += 1
                End While
                i += 1
            ElseIf c = """"c Then
                i += 1
                While i < name.Length AndAlso name(i) <> """"c
                    sb.Append(name(i))
                    i += 1
                End While
                i += 1
            ElseIf c = "."c Then
                parts.Add(sb.ToString())
                sb.Clear()
                i += 1
            Else
                sb.Append(c)
                i += 1
            End If
        End While
        parts.Add(sb.ToString().Trim())
        Return parts
    End Function

    ''' <summary>A table by its (possibly qualified) name: #temp tables of the session, tables of the catalog named or current.</summary>
    Friend Function FindTable(f As Frame, parts As List(Of String)) As TableInfo
        Dim baseName = parts.Last()
        Dim db = If(parts.Count >= 3, parts(parts.Count - 3), "")
        If baseName.StartsWith("#") Then Return f.State.FindTemp(baseName)
        Dim c = If(db = "", CatalogOf(f), GetCatalog(db))
        If c Is Nothing Then Return Nothing
        Dim t As TableInfo = Nothing
        If c.Tables.TryGetValue(baseName, t) Then Return t
        Return Nothing
    End Function

    Friend Function FindTableByName(cat As Catalog, name As String) As TableInfo
        Dim parts = ParseMultiPart(name)
        Dim baseName = parts.Last()
        If baseName.StartsWith("#") Then
            Dim f = CurrentFrame
            Return If(f Is Nothing, Nothing, f.State.FindTemp(baseName))
        End If
        Dim db = If(parts.Count >= 3, parts(parts.Count - 3), "")
        Dim c = If(db = "", cat, GetCatalog(db))
        If c Is Nothing Then Return Nothing
        Dim t As TableInfo = Nothing
        If c.Tables.TryGetValue(baseName, t) Then Return t
        Return Nothing
    End Function

    ''' <summary>OBJECT_ID: by name (any of its forms), optionally of a type (U, P, V).</summary>
    Friend Function ObjectIdOf(cat As Catalog, name As String, type As String) As Integer?
        Dim parts = ParseMultiPart(name)
        Dim baseName = parts.Last()
        If baseName.StartsWith("#") Then
            Dim f = CurrentFrame
            If f Is Nothing Then Return Nothing
            Dim t = f.State.FindTemp(baseName)
            If t Is Nothing Then Return Nothing
            If type IsNot Nothing AndAlso Not type.Trim().Equals("U", StringComparison.OrdinalIgnoreCase) Then Return Nothing
            Return t.ObjectId
        End If
        Dim db = If(parts.Count >= 3, parts(parts.Count - 3), "")
        Dim c = If(db = "", cat, GetCatalog(db))
        If c Is Nothing Then Return Nothing
        Return c.FindObjectId(baseName, type)
    End Function

    ' ---- parsing ------------------------------------------------------------------------------------

    ''' <summary>Parses T-SQL; cache keeps the tree (procedure and view definitions, run again and again).</summary>
    Friend Function Parse(text As String, Optional cache As Boolean = False) As TSqlScript
        Dim s As TSqlScript = Nothing
        If _parseCache.TryGetValue(text, s) Then Return s
        Dim parser As New TSql160Parser(True)
        Dim errors As IList(Of ParseError) = Nothing
        Dim frag As TSqlFragment
        Using rd As New StringReader(text)
            frag = parser.Parse(rd, errors)
        End Using
        If errors IsNot Nothing AndAlso errors.Count > 0 Then
            Dim e = errors(0)
            Dim msg = e.Message
            If Not msg.StartsWith("Incorrect syntax") Then msg = "Incorrect syntax near line " & e.Line & ": " & msg
            Throw New SqlServerError(102, msg)
        End If
        s = DirectCast(frag, TSqlScript)
        If cache Then
            If _parseCache.Count > 500 Then _parseCache.Clear()
            _parseCache(text) = s
        End If
        Return s
    End Function

    Friend Function ParseModule(m As ModuleInfo) As TSqlStatement
        Dim s = Parse(m.Definition, cache:=True)
        For Each b In s.Batches
            For Each st In b.Statements
                Return st
            Next
        Next
        Throw New SqlServerError(102, "Incorrect syntax near '" & m.Name & "'.")
    End Function

    ''' <summary>Runs T-SQL text (a batch, dynamic SQL, a procedure body) in a frame.</summary>
    Friend Sub RunText(text As String, f As Frame, Optional cache As Boolean = False)
        Dim script = Parse(text, cache)
        f.Text = text
        For Each b In script.Batches
            For Each st In b.Statements
                Dim fl = Exec(st, f)
                If fl = Flow.Return Then Return
            Next
        Next
    End Sub

    ' ---- statements -------------------------------------------------------------------------------

    Friend Function ExecList(list As StatementList, f As Frame) As Flow
        If list Is Nothing Then Return Flow.Normal
        For Each st In list.Statements
            Dim fl = Exec(st, f)
            If fl <> Flow.Normal Then Return fl
        Next
        Return Flow.Normal
    End Function

    ''' <summary>Runs one statement.</summary>
    Friend Function Exec(st As TSqlStatement, f As Frame) As Flow
        Dim prev = CurrentFrame
        CurrentFrame = f
        Try
            Udfs.LastError = Nothing
            Return Exec0(st, f)
        Catch e As SqliteException
            Throw Translate(e, f)
        Finally
            CurrentFrame = prev
        End Try
    End Function

    ''' <summary>SQLite's errors as SQL Server's.</summary>
    Friend Function Translate(e As SqliteException, f As Frame) As Exception
        If Udfs.LastError IsNot Nothing Then
            Dim le = Udfs.LastError
            Udfs.LastError = Nothing
            Return le
        End If
        Dim m = e.Message
        Dim body = m
        Dim mm = System.Text.RegularExpressions.Regex.Match(m, "^SQLite Error \d+: '(.*)'\.?$", System.Text.RegularExpressions.RegexOptions.Singleline)
        If mm.Success Then body = mm.Groups(1).Value
        Dim db = If(f IsNot Nothing, f.Session.Database, "")
        If body.StartsWith("no such table: ") Then Return New SqlServerError(208, "Invalid object name '" & body.Substring(15).Replace("main.", "") & "'.")
        If body.StartsWith("no such column: ") Then Return New SqlServerError(207, "Invalid column name '" & body.Substring(16) & "'.")
        If body.StartsWith("ambiguous column name: ") Then Return New SqlServerError(209, "Ambiguous column name '" & body.Substring(23) & "'.")
        If body.StartsWith("UNIQUE constraint failed: ") OrElse body.StartsWith("PRIMARY KEY constraint failed") Then
            Dim what = body.Substring(body.IndexOf(":"c) + 1).Trim()
            Dim tbl = what.Split("."c)(0)
            ' Every UNIQUE or PRIMARY KEY failure comes out as error 2627 on a constraint named
            ' PK_ plus the table name. SQL Server names the actual constraint, says UNIQUE KEY for
            ' a unique constraint, and reports a unique index with error 2601.
            Return New SqlServerError(2627, "Violation of PRIMARY KEY constraint 'PK_" & tbl & "'. Cannot insert duplicate key in object 'dbo." & tbl & "'.", 14)
        End If
        If body.StartsWith("NOT NULL constraint failed: ") Then
            Dim what = body.Substring(28).Trim()
            Dim p = what.Split("."c)
            ' The text always ends in "UPDATE fails.", also for an INSERT, where SQL Server says
            ' "INSERT fails.".
            Return New SqlServerError(515, "Cannot insert the value NULL into column '" & p.Last() & "', table '" & db & ".dbo." & p(0) & "'; column does not allow nulls. UPDATE fails.")
        End If
        If body.Contains("interrupted") Then Return New SqlServerError(3617, "Query was cancelled.")
        Return New SqlServerError(8180, "Statement(s) could not be prepared (stand-in: " & body & ").")
    End Function

    Private Function Exec0(st As TSqlStatement, f As Frame) As Flow
        Select Case True
            Case TypeOf st Is SelectStatement
                ExecSelect(DirectCast(st, SelectStatement), f)
            Case TypeOf st Is InsertStatement
                ExecInsert(DirectCast(st, InsertStatement), f)
            Case TypeOf st Is UpdateStatement
                ExecUpdate(DirectCast(st, UpdateStatement), f)
            Case TypeOf st Is DeleteStatement
                ExecDelete(DirectCast(st, DeleteStatement), f)
            Case TypeOf st Is DeclareVariableStatement
                For Each d As DeclareVariableElement In DirectCast(st, DeclareVariableStatement).Declarations
                    Dim nm = d.VariableName.Value
                    Dim t = TType.FromRef(d.DataType)
                    Dim v As VarInfo = Nothing
                    ' Declaring a name again reuses the scalar variable, keeping its value when no
                    ' initializer is given. SQL Server rejects a second declaration of the same
                    ' name in a batch with error 134.
                    If Not f.Vars.TryGetValue(nm, v) OrElse v.IsTable Then
                        v = New VarInfo With {.Name = nm, .Type = t}
                        f.Vars(nm) = v
                    End If
                    v.Type = t
                    If d.Value IsNot Nothing Then
                        Dim r = EvalScalar(d.Value, f)
                        v.Value = ConvertValue(r.Value, r.Type, t, Nothing, f.State.DateFormat)
                    End If
                Next
            Case TypeOf st Is DeclareTableVariableStatement
                DeclareTableVar(DirectCast(st, DeclareTableVariableStatement), f)
            Case TypeOf st Is SetVariableStatement
                ExecSetVariable(DirectCast(st, SetVariableStatement), f)
            Case TypeOf st Is IfStatement
                Dim s = DirectCast(st, IfStatement)
                If EvalPredicate(s.Predicate, f) Then
                    Return Exec(s.ThenStatement, f)
                ElseIf s.ElseStatement IsNot Nothing Then
                    Return Exec(s.ElseStatement, f)
                End If
            Case TypeOf st Is WhileStatement
                Dim s = DirectCast(st, WhileStatement)
                While EvalPredicate(s.Predicate, f)
                    Dim fl = Exec(s.Statement, f)
                    If fl = Flow.Break Then Exit While
                    If fl = Flow.Return Then Return fl
                End While
            Case TypeOf st Is BeginEndBlockStatement
                Return ExecList(DirectCast(st, BeginEndBlockStatement).StatementList, f)
            Case TypeOf st Is BreakStatement
                Return Flow.Break
            Case TypeOf st Is ContinueStatement
                Return Flow.Continue
            Case TypeOf st Is ReturnStatement
                Dim s = DirectCast(st, ReturnStatement)
                If s.Expression IsNot Nothing Then
                    Dim r = EvalScalar(s.Expression, f)
                    f.ReturnValue = If(IsNull(r.Value), 0, CInt(CLng(ConvertValue(r.Value, r.Type, TType.Int(), Nothing, f.State.DateFormat))))
                End If
                Return Flow.Return
            Case TypeOf st Is PrintStatement
                ' The expression is evaluated but no text reaches the client. SQL Server sends
                ' PRINT output to the client as an informational message.
                EvalScalar(DirectCast(st, PrintStatement).Expression, f)
            Case TypeOf st Is TryCatchStatement
                Dim s = DirectCast(st, TryCatchStatement)
                Try
                    Return ExecList(s.TryStatements, f)
                Catch e As SqlServerError
                    f.CaughtError = e
                    f.LastErrorNumber = e.Number
                    Return ExecList(s.CatchStatements, f)
                End Try
            Case TypeOf st Is RaiseErrorStatement
                ExecRaiseError(DirectCast(st, RaiseErrorStatement), f)
            Case TypeOf st Is ThrowStatement
                Dim s = DirectCast(st, ThrowStatement)
                If s.ErrorNumber Is Nothing Then
                    ' CaughtError stays set after the CATCH block ends, so a bare THROW later in
                    ' the same frame still rethrows. SQL Server rejects a bare THROW outside a
                    ' CATCH block with error 10704.
                    If f.CaughtError IsNot Nothing Then Throw f.CaughtError
                    Throw New SqlServerError(10704, "To rethrow an error, a THROW statement must be used inside a CATCH block.")
                End If
                Dim num = CInt(CLng(ConvertValue(EvalScalar(s.ErrorNumber, f).Value, TType.Unknown, TType.Int(), Nothing, "mdy")))
                Dim msg = ToText(EvalScalar(s.Message, f).Value, TType.NVarChar(), 0)
                Throw New SqlServerError(num, msg)
            Case TypeOf st Is ExecuteStatement
                ExecExecute(DirectCast(st, ExecuteStatement), f)
            Case TypeOf st Is UseStatement
                Dim name = DirectCast(st, UseStatement).DatabaseName.Value
                Dim c = GetCatalog(name)
                If c Is Nothing Then Throw New SqlServerError(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
                f.Session.Database = c.Name
            Case TypeOf st Is PredicateSetStatement
                Dim s = DirectCast(st, PredicateSetStatement)
                If (s.Options And SetOptions.NoCount) = SetOptions.NoCount Then f.Session.NoCount = s.IsOn
                If (s.Options And SetOptions.FmtOnly) = SetOptions.FmtOnly Then f.State.FmtOnly = s.IsOn
            Case TypeOf st Is SetIdentityInsertStatement
                Dim s = DirectCast(st, SetIdentityInsertStatement)
                Dim t = FindTable(f, s.Table.Identifiers.Select(Function(x) x.Value).ToList())
                If t Is Nothing Then Throw New SqlServerError(208, "Invalid object name '" & s.Table.BaseIdentifier.Value & "'.")
                If t.IdentityColumn Is Nothing Then Throw New SqlServerError(8106, "Table '" & t.Name & "' does not have the identity property. Cannot perform SET operation.")
                If s.IsOn Then
                    ' Turning IDENTITY_INSERT on for a second table silently replaces the first.
                    ' SQL Server refuses with an error while another table of the session still
                    ' has it on.
                    f.State.IdentityInsert = t
                ElseIf f.State.IdentityInsert Is t Then
                    f.State.IdentityInsert = Nothing
                End If
            Case TypeOf st Is SetCommandStatement
                For Each cmd In DirectCast(st, SetCommandStatement).Commands
                    Dim g = TryCast(cmd, GeneralSetCommand)
                    If g Is Nothing Then Continue For
                    Dim val As String
                    If g.Parameter Is Nothing Then
                        val = ""
                    ElseIf TypeOf g.Parameter Is ColumnReferenceExpression Then
                        val = DirectCast(g.Parameter, ColumnReferenceExpression).MultiPartIdentifier.Identifiers.Last().Value
                    ElseIf TypeOf g.Parameter Is Literal Then
                        val = DirectCast(g.Parameter, Literal).Value
                    Else
                        Dim pv = EvalScalar(g.Parameter, f)
                        val = ToText(pv.Value, pv.Type, 0)
                    End If
                    Select Case g.CommandType
                        Case GeneralSetCommandType.DateFormat
                            val = val.ToLowerInvariant()
                            ' An unknown format is ignored and the current one kept. SQL Server
                            ' raises an error for an invalid SET DATEFORMAT value.
                            If {"mdy", "dmy", "ymd", "ydm", "myd", "dym"}.Contains(val) Then f.State.DateFormat = val
                        Case GeneralSetCommandType.Language
                            f.State.Language = val
                            ' Any language name is accepted and stored. Only Greek, British,
                            ' us_english and English change the date format; every other name
                            ' leaves it as it was. SQL Server rejects an unknown language and
                            ' applies the date format of each language it knows.
                            If val.Equals("Greek", StringComparison.OrdinalIgnoreCase) OrElse val = "Ελληνικά" OrElse val.Equals("British", StringComparison.OrdinalIgnoreCase) Then f.State.DateFormat = "dmy"
                            If val.Equals("us_english", StringComparison.OrdinalIgnoreCase) OrElse val.Equals("English", StringComparison.OrdinalIgnoreCase) Then f.State.DateFormat = "mdy"
                    End Select
                Next
            Case TypeOf st Is BeginTransactionStatement
                If f.State.TranCount = 0 Then
                    Dim c = CatalogOf(f)
                    ' The transaction lives on the current catalog's one SQLite connection.
                    ' Changes made through other catalogs are outside it, and statements of other
                    ' sessions on this catalog run inside it. In SQL Server a transaction spans
                    ' every database and belongs to one session only.
                    c.Exec("BEGIN")
                    f.State.TranCatalog = c
                End If
                f.State.TranCount += 1
            Case TypeOf st Is CommitTransactionStatement
                If f.State.TranCount = 0 Then Throw New SqlServerError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
                f.State.TranCount -= 1
                If f.State.TranCount = 0 Then f.State.TranCatalog.Exec("COMMIT")
            Case TypeOf st Is RollbackTransactionStatement
                If f.State.TranCount = 0 Then Throw New SqlServerError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
                f.State.TranCount = 0
                ' A ROLLBACK naming a savepoint still undoes the whole transaction and sets the
                ' count to 0. SQL Server rolls back only to that savepoint and keeps the
                ' transaction open.
                f.State.TranCatalog.Exec("ROLLBACK")
                ' Tables made or changed in the transaction are back as they were: read the catalog again.
                f.State.TranCatalog.Load()
            Case TypeOf st Is SaveTransactionStatement
                ' Savepoints: nothing to keep beyond the transaction itself.
            Case TypeOf st Is LabelStatement, TypeOf st Is WaitForStatement, TypeOf st Is CheckpointStatement
                ' Nothing to do.
            Case TypeOf st Is GoToStatement
                ' GOTO is refused with error 40517, whereas SQL Server runs it, jumping to the
                ' label.
                Throw Unsupported("GOTO")
            Case Else
                Return ExecOther(st, f)
        End Select
        Return Flow.Normal
    End Function

    Private Sub ExecRaiseError(s As RaiseErrorStatement, f As Frame)
        Dim first = EvalScalar(s.FirstParameter, f)
        Dim sev = CInt(CLng(ConvertValue(EvalScalar(s.SecondParameter, f).Value, TType.Unknown, TType.Int(), Nothing, "mdy")))
        Dim msg As String
        Dim num = 50000
        If TypeOf first.Value Is Long Then
            num = CInt(CLng(first.Value))
            msg = "Error " & num & "."
        Else
            msg = ToText(first.Value, first.Type, 0)
            Dim args = If(s.OptionalParameters, New List(Of ScalarExpression)()).Select(Function(p) EvalScalar(p, f)).ToList()
            Dim ai = 0
            ' Each format specification is replaced by the argument's plain text, ignoring the
            ' flags, width and precision that SQL Server applies. For example, %5d with 42 gives
            ' "42" here, while SQL Server pads it to five characters.
            msg = System.Text.RegularExpressions.Regex.Replace(msg, "%[-+ 0#]*\d*(\.\d+)?(l|h)?[sdiuxXo]", Function(m)
                                                                                                                    If ai >= args.Count Then Return "(null)"
                                                                                                                    Dim a = args(ai)
                                                                                                                    ai += 1
                                                                                                                    Return If(IsNull(a.Value), "(null)", ToText(a.Value, a.Type, 0))
                                                                                                                End Function)
        End If
        ' A severity of 10 or less returns here with nothing sent. SQL Server delivers such a
        ' RAISERROR to the client as an informational message.
        If sev <= 10 Then Return
        Throw New SqlServerError(num, msg, CByte(Math.Min(sev, 25)))
    End Sub

    ' ---- expressions evaluated outside queries -------------------------------------------------------

    Friend Structure Typed
        Public Value As Object
        Public Type As TType
        Public Sub New(v As Object, t As TType)
            Value = v
            Type = t
        End Sub
    End Structure

    ''' <summary>Evaluates a scalar expression (literals and variables directly, anything else through SQLite).</summary>
    Friend Function EvalScalar(e As ScalarExpression, f As Frame) As Typed
        Select Case True
            Case TypeOf e Is StringLiteral
                Dim s = DirectCast(e, StringLiteral)
                Return New Typed(s.Value, New TType(If(s.IsNational, "nvarchar", "varchar"), Math.Max(1, s.Value.Length)))
            Case TypeOf e Is IntegerLiteral
                Dim l As Long
                ' A whole-number literal outside the int range is typed bigint here. SQL Server
                ' types it numeric with as many digits as the literal has; for example, 3000000000
                ' is numeric(10,0).
                If Long.TryParse(DirectCast(e, IntegerLiteral).Value, l) Then Return New Typed(l, If(l > Integer.MaxValue OrElse l < Integer.MinValue, TType.BigInt(), TType.Int()))
            Case TypeOf e Is NullLiteral
                Return New Typed(DBNull.Value, TType.Unknown)
            Case TypeOf e Is VariableReference
                Dim v = f.GetVar(DirectCast(e, VariableReference).Name)
                Return New Typed(v.Value, v.Type)
        End Select
        Dim tr As New Translator(Me, f)
        Dim x = tr.Expr(e, New QScope(Nothing))
        Dim rows = RunQuery(tr.Cat, "SELECT " & x.Sql, tr.Params, f)
        Dim v0 = If(rows.Count > 0, rows(0)(0), DBNull.Value)
        Return New Typed(v0, x.Type)
    End Function

    Friend Function EvalPredicate(b As BooleanExpression, f As Frame) As Boolean
        Dim tr As New Translator(Me, f)
        Dim p = tr.Pred(b, New QScope(Nothing))
        Dim rows = RunQuery(tr.Cat, "SELECT CASE WHEN " & p & " THEN 1 ELSE 0 END", tr.Params, f)
        Return rows.Count > 0 AndAlso Not IsNull(rows(0)(0)) AndAlso CLng(rows(0)(0)) = 1
    End Function

    Private Sub ExecSetVariable(s As SetVariableStatement, f As Frame)
        ' Cursor variables are refused with error 40517; SQL Server supports them.
        If s.CursorDefinition IsNot Nothing Then Throw Unsupported("CURSOR")
        If s.FunctionCallExists OrElse s.Identifier IsNot Nothing Then Throw Unsupported("SET " & s.Variable.Name & " method call")
        Dim v = f.GetVar(s.Variable.Name)
        If v.IsTable Then Throw New SqlServerError(137, "Must declare the scalar variable """ & v.Name & """.")
        Dim r = EvalScalar(s.Expression, f)
        AssignVar(v, r.Value, r.Type, s.AssignmentKind, f)
    End Sub

    ''' <summary>Assigns a value to a variable (with compound assignment: +=, -= and so on).</summary>
    Friend Sub AssignVar(v As VarInfo, value As Object, t As TType, kind As AssignmentKind, f As Frame)
        If kind <> AssignmentKind.Equals Then
            Dim cur = v.Value
            If IsNull(cur) OrElse IsNull(value) Then
                value = DBNull.Value
            ElseIf v.Type.IsString AndAlso kind = AssignmentKind.AddEquals Then
                value = ToText(cur, v.Type, 0) & ToText(value, t, 0)
                t = v.Type
            Else
                ' Every compound assignment except string += is computed through Double. Bigint or
                ' decimal values beyond about 15 to 17 significant digits lose precision, and
                ' integer overflow goes unreported. SQL Server computes with the operands' own
                ' exact types.
                Dim a = CDbl(ConvertValue(cur, v.Type, TType.Float(), Nothing, "mdy"))
                Dim b = CDbl(ConvertValue(value, t, TType.Float(), Nothing, "mdy"))
                Dim r As Double
                Select Case kind
                    Case AssignmentKind.AddEquals : r = a + b
                    Case AssignmentKind.SubtractEquals : r = a - b
                    Case AssignmentKind.MultiplyEquals : r = a * b
                    Case AssignmentKind.DivideEquals
                        If b = 0 Then Throw New SqlServerError(8134, "Divide by zero error encountered.")
                        r = a / b
                        If v.Type.IsInteger Then r = Math.Truncate(r)
                    Case AssignmentKind.ModEquals : r = a Mod b
                    Case AssignmentKind.BitwiseAndEquals : r = CLng(a) And CLng(b)
                    Case AssignmentKind.BitwiseOrEquals : r = CLng(a) Or CLng(b)
                    Case AssignmentKind.BitwiseXorEquals : r = CLng(a) Xor CLng(b)
                End Select
                value = r
                t = TType.Float()
            End If
        End If
        v.Value = ConvertValue(value, t, v.Type, Nothing, f.State.DateFormat)
    End Sub

    ' ---- running SQL on SQLite ------------------------------------------------------------------------

    Private Function MakeCommand(cat As Catalog, sql As String, params As IEnumerable(Of KeyValuePair(Of String, Object))) As SqliteCommand
        Dim cmd = cat.Conn.CreateCommand()
        cmd.CommandText = sql
        If params IsNot Nothing Then
            For Each p In params
                cmd.Parameters.AddWithValue(p.Key, If(p.Value, DBNull.Value))
            Next
        End If
        Return cmd
    End Function

    ''' <summary>Runs a query and returns its rows as stored values.</summary>
    Friend Function RunQuery(cat As Catalog, sql As String, params As IEnumerable(Of KeyValuePair(Of String, Object)), f As Frame) As List(Of Object())
        Dim rows As New List(Of Object())
        Try
            Using cmd = MakeCommand(cat, sql, params)
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        Dim vals(r.FieldCount - 1) As Object
                        For i = 0 To r.FieldCount - 1
                            vals(i) = If(r.IsDBNull(i), DBNull.Value, r.GetValue(i))
                        Next
                        rows.Add(vals)
                    End While
                End Using
            End Using
        Catch e As SqliteException
            Throw Translate(e, f)
        End Try
        Return rows
    End Function

    ''' <summary>Runs a statement that returns no rows; gives the number of rows changed.</summary>
    Friend Function RunNonQuery(cat As Catalog, sql As String, params As IEnumerable(Of KeyValuePair(Of String, Object)), f As Frame) As Integer
        Try
            Using cmd = MakeCommand(cat, sql, params)
                Return cmd.ExecuteNonQuery()
            End Using
        Catch e As SqliteException
            Throw Translate(e, f)
        End Try
    End Function

    ''' <summary>Builds a result set from stored rows and the columns' SQL Server types (unknown types are read from the values).</summary>
    Friend Function MakeOutcome(cols As List(Of OutCol), rows As List(Of Object())) As SqlOutcome
        Dim o As New SqlOutcome With {.Columns = New List(Of SqlColumn)}
        Dim types As New List(Of TType)
        For i = 0 To cols.Count - 1
            Dim t = cols(i).Type
            If t Is Nothing OrElse t.IsUnknown Then t = InferType(rows, i)
            types.Add(t)
            o.Columns.Add(New SqlColumn(If(cols(i).Name, ""), t.ContractName()))
        Next
        For Each r In rows
            Dim vals(cols.Count - 1) As Object
            For i = 0 To cols.Count - 1
                vals(i) = ToClr(r(i), types(i))
            Next
            o.Rows.Add(vals)
        Next
        o.RowCount = rows.Count
        Return o
    End Function

    Private Shared Function InferType(rows As List(Of Object()), i As Integer) As TType
        Dim allInt = True, allNum = True, any = False, anyBlob = False
        Dim maxAbs As Long = 0
        For Each r In rows
            Dim v = r(i)
            If IsNull(v) Then Continue For
            any = True
            If TypeOf v Is Long Then
                maxAbs = Math.Max(maxAbs, Math.Abs(CLng(v)))
            ElseIf TypeOf v Is Double Then
                allInt = False
            ElseIf TypeOf v Is Byte() Then
                anyBlob = True : allInt = False : allNum = False
            Else
                allInt = False : allNum = False
            End If
        Next
        If Not any Then Return TType.Int()
        If anyBlob Then Return New TType("varbinary", -1)
        If allInt Then Return If(maxAbs > Integer.MaxValue, TType.BigInt(), TType.Int())
        If allNum Then Return TType.Float()
        Return TType.NVarChar(-1)
    End Function

    Friend Sub EmitCount(f As Frame, n As Long)
        f.RowCount = n
        If f.Session.NoCount Then Return
        f.Emit(New SqlOutcome With {.RowCount = n})
    End Sub

    Friend Sub ReloadCatalog(c As Catalog)
        c.Close()
        c.Open()
    End Sub
End Class
