Imports System.Data.SqlClient
Imports System.Reflection
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Puts the program behind its expiry check as frmMain's Load would: MyModule points at a fresh
''' catalog on the SQL Server stand-in, the program prepares it (AlterDatabase.caa and
''' CreateStoredProcedures) and the in-memory tables are filled as frmMain's workers fill them.
''' Message boxes the program shows are answered and recorded by Watch. No test reaches a server
''' or URL but 127.0.0.1: Prepare points the program's central server and web addresses at port 1
''' there, where nothing listens.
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
            .Item("SpecialNeedsTemplateUrl") = Nowhere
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
        Melvirel.AlterDatabase.caa()
        Melvirel.CreateStoredProcedures.DropStoredProcedure()
        Melvirel.CreateStoredProcedures.CreateStoredProcedure()
        Return name
    End Function

    ''' <summary>Answers each message box the program opens, on any thread, with the next queued answer or OK.</summary>
    Private Sub Watch(state As Object)
        If Not Threading.Monitor.TryEnter(Answered) Then Return
        Try
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible AndAlso Answered.Add(f) Then
                    Dim field = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    Dim answer As DialogResult
                    SyncLock Messages
                        Messages.Add(f.Text & ": " & If(field IsNot Nothing, CStr(field.GetValue(f)), ""))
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
