Imports System.Data.SqlClient
Imports System.Reflection
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Puts the program behind its expiry check as frmMain's Load would: MyModule points at a fresh
''' catalog on the SQL Server stand-in, the program prepares it (AlterDatabase.UpdateSchema and
''' CreateStoredProcedures) and the in-memory tables are filled as frmMain's workers fill them.
''' Message boxes the program shows are answered and recorded by Watch. No test reaches a server
''' or URL but 127.0.0.1: Prepare points the program's central server and web addresses at port 1
''' there, where nothing listens. The helpers all areas' tests share (culture, login, private
''' members, events, the message loop) stand here once.
''' </summary>
Public Module TestHost
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Answers As New Queue(Of DialogResult)
    Private Catalog As String
    ' A System.Threading timer, not a Forms one: a Forms timer ticks only on the thread that started
    ' it, while xunit runs the tests (and the program its workers) on other threads.
    Private Watcher As System.Threading.Timer
    Private ReadOnly Answered As New HashSet(Of Form)
    Private Const Nowhere As String = "http://127.0.0.1:1/"

    Public ReadOnly Property Server As String
        Get
            Return "127.0.0.1\SQLEXPRESS," & If(Environment.GetEnvironmentVariable("MELVIREL_SQL_PORT"), "14330")
        End Get
    End Property

    ''' <summary>Runs SQL on the test catalog with parameters @p0, @p1, … and returns the first result.</summary>
    Public Function Sql(text As String, ParamArray values() As Object) As DataTable
        Using cn As New SqlConnection($"Data Source={Server};Initial Catalog={Melvirel.MyModule.InitialCatalog};User ID={Melvirel.MyModule.UserID};Password={Melvirel.MyModule.Password}")
            cn.Open()
            Dim cmd As New SqlCommand(text, cn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            Dim dt As New DataTable
            Call New SqlDataAdapter(cmd).Fill(dt)
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Creates the test catalog once per run and lets the program prepare it. Each call points
    ''' MyModule at it again with the stand-in's administrator login (a test may have switched it).
    ''' </summary>
    Public Sub Prepare()
        SyncLock Messages
            Messages.Clear()
            Answers.Clear()
        End SyncLock
        If Watcher Is Nothing Then Watcher = New System.Threading.Timer(AddressOf Watch, Nothing, 50, 50)
        With Melvirel.My.MySettings.Default
            .DS_Public = "127.0.0.1\SQLEXPRESS,1"
            .DS_Local = "127.0.0.1\SQLEXPRESS,1"
            .UpdateUrl = Nowhere
            .UpdateMirrorUrl = Nowhere
            .InternetCheckUrl = Nowhere
            .PublicIPResolver = "127.0.0.1"
            .PublicIPUrl = Nowhere
            .PublicIPUrl2 = Nowhere
            ' The home-tuition template shipped with the program, as the start command points at it.
            .Item("SpecialNeedsTemplateUrl") = New Uri(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Melvirel.MyModule).Assembly.Location), "Templates", "SpecialNeedsEvaluation.docx")).AbsoluteUri
            Melvirel.MyModule.GetMyServerCredentials()
            Melvirel.MyModule.DS_Local = .DS_Local
        End With
        Melvirel.MyModule.DataSource = Server
        Melvirel.MyModule.UserID = If(Environment.GetEnvironmentVariable("MELVIREL_SQL_LOGIN"), "sa")
        Melvirel.MyModule.Password = If(Environment.GetEnvironmentVariable("MELVIREL_SQL_PASSWORD"), "StandIn-Pass1")
        If Own IsNot Nothing Then
            Melvirel.MyModule.InitialCatalog = Own
            Return
        End If
        ' Each test class gets its own catalog, so that one class's rows never meet another's.
        Dim testClass = New StackTrace().GetFrames().Select(Function(f) f.GetMethod().DeclaringType).
            FirstOrDefault(Function(t) t IsNot Nothing AndAlso t.GetMethods().Any(Function(m) m.GetCustomAttributes(GetType(FactAttribute), True).Any()))
        Dim key = If(testClass Is Nothing, "", testClass.FullName)
        If Not Catalogs.TryGetValue(key, Catalog) Then
            Catalog = NewCatalog()
            Catalogs(key) = Catalog
        End If
        Melvirel.MyModule.InitialCatalog = Catalog
        ' MySqlModule fixes its connection when first used, which in the program is after start-up connected to its one catalog.
        Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(GetType(Melvirel.MySqlModule).TypeHandle)
        Dim connection = GetType(Melvirel.MySqlModule).GetField("connectionString", BindingFlags.NonPublic Or BindingFlags.Static)
        connection.SetValue(Nothing, Text.RegularExpressions.Regex.Replace(CStr(connection.GetValue(Nothing)), "Database=[^;]*;", "Database=" & Catalog & ";"))
    End Sub

    Private ReadOnly Catalogs As New Dictionary(Of String, String)

    Private Own As String

    ''' <summary>For tests of jobs that empty whole tables: a catalog of their own, until the result is disposed.</summary>
    Public Function OwnCatalog() As IDisposable
        Prepare()
        Own = NewCatalog()
        Return New OwnCatalogScope
    End Function

    Private Class OwnCatalogScope
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
            Own = Nothing
            Prepare()
        End Sub
    End Class

    Private Function NewCatalog() As String
        Dim name = "MelvirelTest" & DateTime.Now.Ticks
        Melvirel.MyModule.InitialCatalog = "master"
        Sql("CREATE DATABASE [" & name & "]")
        Melvirel.MyModule.InitialCatalog = name
        Melvirel.AlterDatabase.UpdateSchema()
        Melvirel.CreateStoredProcedures.DropStoredProcedure()
        Melvirel.CreateStoredProcedures.CreateStoredProcedure()
        Return name
    End Function

    ''' <summary>The culture frmMain's Load sets on a Greek Windows.</summary>
    Public Sub GreekCulture()
        Dim c As New Globalization.CultureInfo("el-GR")
        With c.DateTimeFormat
            .ShortDatePattern = "d/M/yyyy"
            .LongDatePattern = "dddd, d MMMM yyyy"
            .ShortTimePattern = "HH:mm"
            .LongTimePattern = "HH:mm:ss"
            .FirstDayOfWeek = DayOfWeek.Monday
        End With
        Threading.Thread.CurrentThread.CurrentCulture = c
        Globalization.CultureInfo.DefaultThreadCurrentCulture = c
    End Sub

    ''' <summary>Runs body in a Greek Windows' culture, as the program expects its dates, and puts the culture back.</summary>
    Public Sub InGreek(body As Action)
        Dim before = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("el-GR")
        Try
            body()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = before
        End Try
    End Sub

    ''' <summary>The first row of grid whose cell in column shows value.</summary>
    Public Function RowOf(grid As DataGridView, column As String, value As Object) As DataGridViewRow
        Return grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(column).Value) = CStr(value))
    End Function

    ''' <summary>Calls a member of the program by name, private ones (event handlers) included; what it throws comes out as itself.</summary>
    Public Function CallPrivate(target As Object, name As String, ParamArray args() As Object) As Object
        Dim m = target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
        If m Is Nothing Then Throw New MissingMethodException(target.GetType().Name, name)
        Try
            Return m.Invoke(target, args)
        Catch ex As TargetInvocationException
            Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Return Nothing
        End Try
    End Function

    ''' <summary>A field's value, private ones and those of base classes included (Nothing when there is none).</summary>
    Public Function Field(target As Object, name As String) As Object
        Dim t = target.GetType()
        While t IsNot Nothing
            Dim fi = t.GetField(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
            If fi IsNot Nothing Then Return fi.GetValue(target)
            t = t.BaseType
        End While
        Return Nothing
    End Function

    ''' <summary>Answers Mono's open/save dialog (the FileDialog behind its form) as a user does: the path typed as the file name, then Open/Save pressed.</summary>
    Public Sub TypeFileName(dialog As Object, path As String)
        CType(Field(dialog, "fileNameComboBox"), Control).Text = path
        CType(Field(dialog, "openSaveButton"), Button).PerformClick()
    End Sub

    ''' <summary>Raises a control's event through its protected On… method (OnClick, OnLinkClicked, OnCellClick, …), so the form's Handles clause runs.</summary>
    Public Sub Raise(target As Object, method As String, e As EventArgs)
        Dim m = target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance, Nothing, New Type() {e.GetType()}, Nothing)
        If m Is Nothing Then m = target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        m.Invoke(target, New Object() {e})
    End Sub

    ''' <summary>What the program's event handlers threw while a test had taken Application.ThreadException over (ExamFixture.Seed); Pump fails with it.</summary>
    Public ReadOnly HandlerErrors As New List(Of Exception)

    ''' <summary>Pumps the message loop and fails with the first exception a handler raised meanwhile.</summary>
    Public Sub Pump()
        For i = 1 To 5
            Application.DoEvents()
        Next
        If HandlerErrors.Count > 0 Then
            Dim ex = HandlerErrors(0)
            HandlerErrors.Clear()
            Throw New Exception("An event handler failed: " & ex.ToString(), ex)
        End If
    End Sub

    ''' <summary>Pumps the UI thread's messages until the condition holds or the time is up.</summary>
    Public Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 60) As Boolean
        Dim sw = Stopwatch.StartNew()
        While Not condition()
            If sw.Elapsed.TotalSeconds > seconds Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return True
    End Function

    ''' <summary>A new empty folder under the temp folder.</summary>
    Public Function NewFolder(name As String) As String
        Dim d = IO.Path.Combine(IO.Path.GetTempPath(), "melvirel-" & name & "-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>Who is at the keyboard, as FrmLogin leaves it: the teacher's name and the computer's xGUID.</summary>
    Public Sub LogIn(name As String, guid As String)
        Melvirel.MyModule.TeacherName = name
        Melvirel.My.MySettings.Default.xGUID = guid
        Melvirel.mdCopyTablesToPublicVar.CopytblUsersTable_()
    End Sub

    ''' <summary>The StudentID of the pupil with this AM.</summary>
    Public Function StudentId(am As Integer) As Integer
        Return CInt(Sql("SELECT StudentID FROM Students WHERE AM=@p0", am).Rows(0)(0))
    End Function

    ''' <summary>The first node with this text anywhere in the tree, or Nothing.</summary>
    Public Function FindNode(nodes As TreeNodeCollection, text As String) As TreeNode
        For Each n As TreeNode In nodes
            If n.Text = text Then Return n
            Dim found = FindNode(n.Nodes, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>Answers each message box the program opens, on any thread, with the next queued answer or OK.</summary>
    Private Sub Watch(state As Object)
        If Not Threading.Monitor.TryEnter(Answered) Then Return
        Try
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible AndAlso Answered.Add(f) Then
                    Dim answer As DialogResult
                    SyncLock Messages
                        Messages.Add(f.Text & ": " & CStr(Field(f, "msgbox_text")))
                        answer = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
                    End SyncLock
                    f.BeginInvoke(Sub() f.DialogResult = answer)
                End If
            Next
        Catch ex As InvalidOperationException
            ' The list of open forms changed while it was read; the next tick reads it again.
        Finally
            Threading.Monitor.Exit(Answered)
        End Try
    End Sub
End Module
