Imports System.Globalization
Imports System.Net
Imports System.Reflection
Imports System.Threading

''' <summary>
''' What the main-window and administration tests share: a user logged in as FrmLogin leaves it
''' (tblUsers row with this PC's xGUID, TeacherName, CurrentUserID, UserPassword), the in-memory
''' tables as frmMain's workers fill them, clicks on menu items and buttons, the dialogs a click
''' opens (each closed again once it shows), the central server's catalogs on the SQL Server
''' stand-in, and a small web server on 127.0.0.1 that serves a folder. A class, not a module, so
''' its names do not clash with other tests' helpers.
''' </summary>
Friend NotInheritable Class MainFixture
    Public Const CentralCatalog As String = "UsageStatistics"

    ''' <summary>
    ''' Prepares the catalog and logs a user in as FrmLogin does: the tblUsers row (made once, with
    ''' the empty texts RegUser stores) carries this PC's xGUID; returns its UsersID.
    ''' </summary>
    Shared Function LogIn(userName As String, firstName As String, lastName As String, pmp As String, privilege As Integer, Optional password As String = "Kodikos-1") As Integer
        TestHost.Prepare()
        GreekCulture()
        Dim guid = "mainwin-" & userName
        Melvirel.My.MySettings.Default.xGUID = guid
        TestHost.Sql("DELETE FROM tblUsers WHERE UserName=@p0 OR xGUID=@p1", userName, guid)
        TestHost.Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved, Ver, TeMobile, userEmail, YPPANemail) " &
                     "VALUES (@p0, @p1, @p2, @p3, N'Φιλολογικών', @p4, @p5, @p6, 1, 2, N'', N'', N'')",
                     userName, firstName, lastName, pmp, Melvirel.MyModule.Encrypt(password, password), guid, privilege)
        Dim id = CInt(TestHost.Sql("SELECT UsersID FROM tblUsers WHERE xGUID=@p0", guid).Rows(0)("UsersID"))
        Melvirel.MyModule.CurrentUserID = id
        Melvirel.MyModule.UserPassword = password
        Melvirel.MyModule.TeacherName = If(pmp = "00000", "Διαχεριστής Συστήματος", lastName & " " & firstName)
        If pmp <> "00000" Then
            TestHost.Sql("DELETE FROM Teachers WHERE PMP=@p0 OR FullName=@p1", pmp, Melvirel.MyModule.TeacherName)
            TestHost.Sql("INSERT INTO Teachers (PMP, FullName) VALUES (@p0, @p1)", pmp, Melvirel.MyModule.TeacherName)
        End If
        Return id
    End Function

    ''' <summary>The in-memory tables, as the login and frmMain's workers fill them.</summary>
    Shared Sub LoadTables()
        Melvirel.mdCopyTablesToPublicVar.CopyAllTables()
        Melvirel.mdCopyTablesToPublicVar.CopyTableAbscentTeachers_()
        Melvirel.mdCopyTablesToPublicVar.CopyTableSubstitutes_()
    End Sub

    ''' <summary>A click on a menu item, button or label, through its protected OnClick, as the user's click raises it.</summary>
    Shared Sub Click(target As Object)
        Dim t As Type = If(TypeOf target Is ToolStripItem, GetType(ToolStripItem), GetType(Control))
        Try
            t.GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {EventArgs.Empty})
        Catch ex As TargetInvocationException
            Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
        End Try
    End Sub

    ''' <summary>
    ''' Runs the action and returns the forms it showed, in order. Each modal dialog is closed once
    ''' it shows (message boxes are left to TestHost, which answers them); optionally the dialog is
    ''' handed to a script first, on its own thread, which closes it itself.
    ''' </summary>
    Shared Function Opened(action As Action, Optional script As Action(Of Form) = Nothing) As List(Of Form)
        Dim before As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim seen As New List(Of Form)
        Dim closing As New Dictionary(Of Form, Date)
        Dim started = Stopwatch.StartNew()
        Dim stuck As String = Nothing
        Dim busy As Integer = 0
        Dim tick As TimerCallback =
            Sub(s)
                If Interlocked.Exchange(busy, 1) = 1 Then Return
                Try
                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If before.Contains(f) OrElse Not f.Visible OrElse f.GetType().Name = "MessageBoxForm" Then Continue For
                        Dim isNew As Boolean
                        SyncLock seen
                            isNew = Not seen.Contains(f)
                            If isNew Then seen.Add(f)
                        End SyncLock
                        If Not f.Modal Then Continue For
                        If started.Elapsed.TotalSeconds > 90 Then
                            ' A dialog that would not close: the test fails instead of hanging.
                            stuck = f.GetType().Name
                            f.BeginInvoke(Sub() f.Dispose())
                        ElseIf isNew AndAlso script IsNot Nothing Then
                            script(f)
                        ElseIf script Is Nothing AndAlso (Not closing.ContainsKey(f) OrElse (Date.Now - closing(f)).TotalSeconds > 1) Then
                            ' Closing again later, should the form have kept itself open (a
                            ' validation message on leaving a field, say).
                            closing(f) = Date.Now
                            f.BeginInvoke(Sub() f.Close())
                        End If
                    Next
                Catch ex As InvalidOperationException
                    ' The list of open forms changed while it was read; the next tick reads it again.
                Finally
                    Interlocked.Exchange(busy, 0)
                End Try
            End Sub
        Using tmr As New System.Threading.Timer(tick, Nothing, 100, 100)
            action()
        End Using
        If scriptError IsNot Nothing Then
            Dim ex = scriptError
            scriptError = Nothing
            Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex).Throw()
        End If
        If stuck IsNot Nothing Then Throw New TimeoutException(stuck & " stayed open; messages: " & String.Join(" | ", TestHost.Messages))
        SyncLock seen
            Return seen.ToList()
        End SyncLock
    End Function

    Private Shared scriptError As Exception

    ''' <summary>
    ''' A script for Opened that works on each dialog on the UI thread; should it fail, the dialog is
    ''' closed and Opened throws its exception.
    ''' </summary>
    Shared Function OnDialog(work As Action(Of Form)) As Action(Of Form)
        Return Sub(f) f.BeginInvoke(Sub()
                                        Try
                                            work(f)
                                        Catch ex As Exception
                                            If scriptError Is Nothing Then scriptError = ex
                                            f.Dispose()
                                        End Try
                                    End Sub)
    End Function

    ''' <summary>
    ''' A script for Opened that answers a file dialog (Mono's own) with the given path, as typed into
    ''' its file name box, and its Open/Save button; any other dialog is closed.
    ''' </summary>
    Shared Function ChooseFile(path As String) As Action(Of Form)
        Return Sub(f)
                   Dim owner = TryCast(Field(f, "owner"), FileDialog)
                   If owner Is Nothing Then
                       f.BeginInvoke(Sub() f.Close())
                       Return
                   End If
                   f.BeginInvoke(Sub() TypeFileName(owner, path))
               End Sub
    End Function

    ''' <summary>
    ''' The school server's folder (Settings.DatabasePath, a share such as \\server\Melvirel\ at a
    ''' school) as a path that the program and the SQL Server stand-in both reach here: the program
    ''' takes it relative to its folder or to its working folder, the stand-in relative to the
    ''' program's folder, so the path climbs to the root from anywhere and names the folder from there.
    ''' </summary>
    Shared Function ServerFolder(folder As String) As String
        Return String.Concat(Enumerable.Repeat("..\", 40)) & folder.TrimStart("/"c).Replace("/"c, "\"c) & "\"
    End Function

    ''' <summary>Sets Settings columns and returns their former values, for Restore.</summary>
    Shared Function SetSettings(ParamArray pairs() As Object) As Object()
        Dim old As New List(Of Object)
        For i = 0 To pairs.Length - 1 Step 2
            old.Add(pairs(i))
            old.Add(TestHost.Sql("SELECT [" & CStr(pairs(i)) & "] AS v FROM Settings").Rows(0)("v"))
            TestHost.Sql("UPDATE Settings SET [" & CStr(pairs(i)) & "]=@p0", pairs(i + 1))
        Next
        Return old.ToArray()
    End Function

    Shared Sub RestoreSettings(old As Object())
        For i = 0 To old.Length - 1 Step 2
            TestHost.Sql("UPDATE Settings SET [" & CStr(old(i)) & "]=@p0", If(IsDBNull(old(i + 1)), Nothing, old(i + 1)))
        Next
    End Sub

    ''' <summary>
    ''' Points the central server (statistics, error log, school list) at the test's SQL Server
    ''' stand-in with its login, as the settings DS_Public/DS_Local do on a run, and makes its catalog
    ''' and the school list there.
    ''' </summary>
    Shared Sub CentralOnStandIn()
        Melvirel.My.MySettings.Default.DS_Public = TestHost.Server
        Melvirel.My.MySettings.Default.DS_Local = TestHost.Server
        Melvirel.MyModule.GetMyServerCredentials()
        Melvirel.MyModule.DS_Local = TestHost.Server
        Melvirel.MyModule.IC_Public_A = CentralCatalog
        Melvirel.MyModule.IC_Public_B = "master"
        Melvirel.MyModule.UID_Public = Melvirel.MyModule.UserID
        Melvirel.MyModule.PSW_Public = Melvirel.MyModule.Password
        Central("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = N'" & CentralCatalog & "') CREATE DATABASE " & CentralCatalog, "master")
        Central("IF OBJECT_ID(N'tblSchoolSettings') IS NULL CREATE TABLE tblSchoolSettings (SchoolSettingsID int IDENTITY(1,1) NOT NULL PRIMARY KEY, SchoolPublicIP nvarchar(50), SchoolName nvarchar(255), " &
                "ServerUserName nvarchar(255), DatabasePath nvarchar(255), ServerPassword nvarchar(255), DataSource nvarchar(255), InitialCatalog nvarchar(255), UserID nvarchar(255), Password nvarchar(255), RemoteDataSource nvarchar(255))")
        Central("IF OBJECT_ID(N'usgStats') IS NULL CREATE TABLE usgStats (usgStatsID int IDENTITY (1,1) NOT NULL PRIMARY KEY, SchoolName varchar(255), SchoolYear varchar(255), SchoolType int, NumberOfUsers int, NumberOfAbsences int, NumberOfTests int, NumberOfStudents int, NumberOfAbsentTeachers int, NumberOfSubstitutes int, NumberOfTaughtMaterial int, NumberOfExtraDuties int, NumberOfOffences int, usDate datetime)")
    End Sub

    ''' <summary>Runs SQL on the central catalog (or another) of the stand-in, with parameters @p0, @p1, ….</summary>
    Shared Function Central(text As String, Optional catalog As String = CentralCatalog, Optional values() As Object = Nothing) As DataTable
        Dim keep = Melvirel.MyModule.InitialCatalog
        Melvirel.MyModule.InitialCatalog = catalog
        Try
            Return TestHost.Sql(text, If(values, New Object() {}))
        Finally
            Melvirel.MyModule.InitialCatalog = keep
        End Try
    End Function

    ''' <summary>
    ''' Runs the action with modifier keys held on the tests' X display, pressed through its XTEST
    ''' extension (libXtst) into a small window of the test that has the X focus: Mono reads
    ''' Control.ModifierKeys (and so My.Computer.Keyboard) from the key events its windows receive,
    ''' not from the X server. The keys are let go afterwards, and checked to be up again.
    ''' </summary>
    Shared Sub WithKeysHeld(held As Keys, action As Action)
        Dim syms As New List(Of Integer)
        If (held And Keys.Shift) = Keys.Shift Then syms.Add(&HFFE1)    ' Shift_L
        If (held And Keys.Control) = Keys.Control Then syms.Add(&HFFE3) ' Control_L
        If (held And Keys.Alt) = Keys.Alt Then syms.Add(&HFFE9)        ' Alt_L
        Using target As New Form With {.ShowInTaskbar = False, .Text = "keys"}
            target.Show()
            Application.DoEvents()
            Dim display = XOpenDisplay(IntPtr.Zero)
            If display = IntPtr.Zero Then Throw New InvalidOperationException("no X display")
            Try
                Dim codes = syms.Select(Function(k) CUInt(XKeysymToKeycode(display, New IntPtr(k)))).ToList()
                Dim press = Sub(down As Boolean)
                                XSetInputFocus(display, target.Handle, 2, IntPtr.Zero)
                                For Each c In codes
                                    XTestFakeKeyEvent(display, c, down, IntPtr.Zero)
                                Next
                                XSync(display, False)
                            End Sub
                press(True)
                Try
                    If Not WaitFor(Function() (Control.ModifierKeys And held) = held, 10) Then Throw New InvalidOperationException("the keys " & held.ToString() & " did not reach the test's window")
                    action()
                Finally
                    press(False)
                    If Not WaitFor(Function() (Control.ModifierKeys And held) = Keys.None, 10) Then Throw New InvalidOperationException("the keys " & held.ToString() & " stayed down")
                End Try
            Finally
                XCloseDisplay(display)
            End Try
        End Using
    End Sub

    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Shared Function XOpenDisplay(name As IntPtr) As IntPtr
    End Function
    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Shared Function XCloseDisplay(display As IntPtr) As Integer
    End Function
    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Shared Function XSync(display As IntPtr, discard As Boolean) As Integer
    End Function
    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Shared Function XKeysymToKeycode(display As IntPtr, keysym As IntPtr) As Byte
    End Function
    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Shared Function XSetInputFocus(display As IntPtr, window As IntPtr, revertTo As Integer, time As IntPtr) As Integer
    End Function
    <Runtime.InteropServices.DllImport("libXtst.so.6")>
    Private Shared Function XTestFakeKeyEvent(display As IntPtr, keycode As UInteger, isPress As Boolean, delay As IntPtr) As Integer
    End Function

    ''' <summary>The repository's folder (the one holding scripts/ and stubs/).</summary>
    Shared Function RepoRoot() As String
        Dim d = New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing AndAlso Not IO.File.Exists(IO.Path.Combine(d.FullName, "scripts", "setup.sh"))
            d = d.Parent
        End While
        Return d.FullName
    End Function

    ''' <summary>The stand-in of autoupdate.exe (stubs/Windows/AutoUpdate), as scripts/setup.sh builds it.</summary>
    Shared Function UpdaterStandIn() As String
        Return IO.Path.Combine(RepoRoot(), ".run", "windows", "autoupdate.exe")
    End Function

    ''' <summary>
    ''' Runs the action with the working folder moved to a folder where Melvirel.exe is the updater's
    ''' stand-in, so a restart of the program (Process.Start("Melvirel.exe")) is recorded in its log
    ''' instead of starting the program; returns the log's lines (waiting for the first at most the
    ''' given seconds).
    ''' </summary>
    Shared Function Restarts(action As Action, Optional seconds As Integer = 20) As String()
        Dim dir = NewFolder("restart")
        IO.File.Copy(UpdaterStandIn(), IO.Path.Combine(dir, "Melvirel.exe"))
        Dim log = IO.Path.Combine(dir, "Melvirel.exe.log")
        Dim keep = Environment.CurrentDirectory
        Environment.CurrentDirectory = dir
        Try
            action()
        Finally
            Environment.CurrentDirectory = keep
        End Try
        ' The stand-in makes its log and then writes the line into it: wait for the whole line.
        WaitFor(Function() IO.File.Exists(log) AndAlso IO.File.ReadAllText(log).EndsWith(vbLf), seconds)
        Return If(IO.File.Exists(log), IO.File.ReadAllLines(log), New String() {})
    End Function

    ''' <summary>
    ''' Runs a job that ends by restarting the program (Process.Start("Melvirel.exe") and then End,
    ''' which would end the test process too) from an empty working folder with an empty PATH: Mono
    ''' finds no Melvirel.exe to start and throws before End is reached. True when the restart was
    ''' tried.
    ''' </summary>
    Shared Function RestartTried(job As Action) As Boolean
        Dim dir = NewFolder("norestart")
        Dim keepDir = Environment.CurrentDirectory
        Dim keepPath = Environment.GetEnvironmentVariable("PATH")
        Environment.CurrentDirectory = dir
        Environment.SetEnvironmentVariable("PATH", dir)
        Try
            job()
        Catch ex As ComponentModel.Win32Exception
            Return True
        Finally
            Environment.CurrentDirectory = keepDir
            Environment.SetEnvironmentVariable("PATH", keepPath)
            IO.Directory.Delete(dir, True)
        End Try
        Return False
    End Function
End Class

''' <summary>A web server on 127.0.0.1 that serves the files of a folder (404 for others) and counts requests.</summary>
Friend NotInheritable Class LocalWeb
    Implements IDisposable
    Public ReadOnly Folder As String
    Public ReadOnly Url As String
    Public ReadOnly Requests As New List(Of String)
    Private ReadOnly listener As New HttpListener

    Sub New(folder As String)
        Me.Folder = folder
        Dim port As Integer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Url = "http://127.0.0.1:" & port & "/"
        listener.Prefixes.Add(Url)
        listener.Start()
        listener.BeginGetContext(AddressOf Serve, Nothing)
    End Sub

    Private Sub Serve(ar As IAsyncResult)
        Dim ctx As HttpListenerContext
        Try
            ctx = listener.EndGetContext(ar)
        Catch
            Return
        End Try
        Try
            listener.BeginGetContext(AddressOf Serve, Nothing)
        Catch
        End Try
        Dim path = Uri.UnescapeDataString(ctx.Request.Url.AbsolutePath).TrimStart("/"c)
        SyncLock Requests
            Requests.Add(path)
        End SyncLock
        Dim file = IO.Path.Combine(Folder, path.Replace("/"c, IO.Path.DirectorySeparatorChar))
        Try
            If path <> "" AndAlso IO.File.Exists(file) Then
                Dim bytes = IO.File.ReadAllBytes(file)
                ctx.Response.ContentLength64 = bytes.Length
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            Else
                ctx.Response.StatusCode = 404
            End If
            ctx.Response.Close()
        Catch
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            listener.Stop()
            listener.Close()
        Catch
        End Try
    End Sub
End Class
