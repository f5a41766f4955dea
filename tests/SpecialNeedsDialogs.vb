Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Answers the modal windows that the special-needs, COVID, fault-report and pedagogic-group
''' jobs open (their own forms opened with ShowDialog, the password prompt, Save/Folder/Print
''' dialogs): each expected window gets a script that runs in the window's own message loop.
''' Message boxes stay with TestHost. A script that throws closes its window; the error is kept
''' in Failures and thrown again by Check.
''' </summary>
Public NotInheritable Class ModalScripts
    Private Shared ReadOnly Pending As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private Shared ReadOnly Handled As New HashSet(Of Form)
    Private Shared Deadline As DateTime = DateTime.MaxValue
    Private Shared Active As Boolean
    Private Shared Aborting As Boolean
    Public Shared ReadOnly Failures As New List(Of Exception)
    ' A System.Threading timer, as TestHost's: xunit runs the tests on other threads than the first.
    Private Shared Ticker As System.Threading.Timer
    Private Shared ReadOnly Gate As New Object

    ''' <summary>Clears what an earlier test left and starts the watcher.</summary>
    Public Shared Sub Reset()
        SyncLock Gate
            Pending.Clear()
            Handled.Clear()
            Failures.Clear()
            Deadline = DateTime.MaxValue
            Active = False
            Aborting = False
            If Ticker Is Nothing Then Ticker = New System.Threading.Timer(AddressOf Tick, Nothing, 50, 50)
        End SyncLock
    End Sub

    ''' <summary>Runs act on the next window that matches when it is shown.</summary>
    Public Shared Sub Expect(match As Func(Of Form, Boolean), act As Action(Of Form))
        SyncLock Gate
            Deadline = DateTime.Now.AddSeconds(90)
            Active = True
            Pending.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(match, act))
        End SyncLock
    End Sub

    ''' <summary>Runs act on the next window of type T.</summary>
    Public Shared Sub ExpectForm(Of T As Form)(act As Action(Of T))
        Expect(Function(f) TypeOf f Is T, Sub(f) act(DirectCast(f, T)))
    End Sub

    ''' <summary>Types the password into frmStudentSpecialNeeds.ShowMyDialog's prompt and presses OK, or Cancel when Nothing.</summary>
    Public Shared Sub TypePassword(password As String)
        Expect(Function(f) f.Text = "Εισαγωγή κωδικού",
               Sub(f)
                   If password Is Nothing Then
                       f.DialogResult = DialogResult.Cancel
                   Else
                       f.Controls.OfType(Of TextBox)().Single().Text = password
                       f.DialogResult = DialogResult.OK
                   End If
               End Sub)
    End Sub

    ''' <summary>The common dialog (Mono shows it as a DialogForm) behind a window, or Nothing.</summary>
    Private Shared Function Owner(f As Form) As Object
        If f.GetType().Name <> "DialogForm" Then Return Nothing
        Return Field(f, "owner")
    End Function

    ''' <summary>Answers the next Save/Open file dialog with this path.</summary>
    Public Shared Sub SaveFileAs(path As String)
        Expect(Function(f) TypeOf Owner(f) Is FileDialog,
               Sub(f) TypeFileName(Owner(f), path))
    End Sub

    ''' <summary>Answers the next folder dialog with this folder.</summary>
    Public Shared Sub ChooseFolder(folder As String)
        Expect(Function(f) TypeOf Owner(f) Is FolderBrowserDialog,
               Sub(f)
                   GetType(FolderBrowserDialog).GetField("selectedPath", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Owner(f), folder)
                   f.DialogResult = DialogResult.OK
               End Sub)
    End Sub

    ''' <summary>Answers the next print dialog with Print, on the default printer.</summary>
    Public Shared Sub AcceptPrint()
        Expect(Function(f) TypeOf Owner(f) Is PrintDialog, Sub(f) f.DialogResult = DialogResult.OK)
    End Sub

    ''' <summary>Throws the first error a script met, and fails when an expected window never came.</summary>
    Public Shared Sub Check()
        SyncLock Gate
            Deadline = DateTime.MaxValue
            Active = False
            Aborting = False
            If Failures.Count > 0 Then Throw New Exception("A script of a modal window failed", Failures(0))
            If Pending.Count > 0 Then Throw New Exception(Pending.Count & " expected window(s) never opened")
        End SyncLock
    End Sub

    ''' <summary>
    ''' Calls frmMain's menu handler on a frmMain that is created but not shown, in a Greek Windows'
    ''' culture; body runs on the form of type T that the handler opens, which is then closed.
    ''' </summary>
    Public Shared Sub RunFromMain(Of T As Form)(handler As String, body As Action(Of T))
        If body IsNot Nothing Then
            ExpectForm(Of T)(
                Sub(f)
                    Try
                        body(f)
                    Finally
                        f.Close()
                    End Try
                End Sub)
        End If
        Dim main As New Global.Melvirel.frmMain
        Try
            InGreek(Sub() CallPrivate(main, handler, Nothing, EventArgs.Empty))
        Finally
            main.Dispose()
        End Try
        Check()
    End Sub

    ''' <summary>When MELVIREL_MODAL_LOG names a file, what the watcher sees and does is written there.</summary>
    Private Shared Sub Log(msg As String)
        Dim file = Environment.GetEnvironmentVariable("MELVIREL_MODAL_LOG")
        If Not String.IsNullOrEmpty(file) Then IO.File.AppendAllText(file, DateTime.Now.ToString("HH:mm:ss.fff") & " " & msg & vbLf)
    End Sub

    ''' <summary>Mono raises Shown once Load has ended; a window still loading gets no script yet.</summary>
    Private Shared Function HasBeenShown(f As Form) As Boolean
        Dim fi = GetType(Form).GetField("shown_raised", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return fi Is Nothing OrElse CBool(fi.GetValue(f))
    End Function

    ''' <summary>Gives each expected window, on whatever thread it runs, its script.</summary>
    Private Shared Sub Tick(state As Object)
        If Not Monitor.TryEnter(Gate) Then Return
        Try
            If Not Active Then Return
            Dim shown = Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible AndAlso x.GetType().Name <> "MessageBoxForm").ToList()
            If Aborting OrElse DateTime.Now > Deadline Then
                ' A window that never came or a script that never ended: close what opens until the
                ' test has ended (Check), so that it does not hang.
                If Not Aborting Then
                    Log("timed out")
                    Failures.Add(New TimeoutException("Still open after the time allowed: " & String.Join(", ", shown.Select(Function(x) x.GetType().Name & " '" & x.Text & "'"))))
                End If
                Aborting = True
                Pending.Clear()
                For Each x In Application.OpenForms.Cast(Of Form).Where(Function(y) y.IsHandleCreated AndAlso (y.Visible OrElse y.Modal)).Reverse().ToList()
                    x.BeginInvoke(New MethodInvoker(AddressOf x.Close))
                Next
                Return
            End If
            ' Only the window on top, once loaded: one still loading may have its own dialogs above it.
            For Each f As Form In shown.Skip(shown.Count - 1)
                If Handled.Contains(f) OrElse Not HasBeenShown(f) Then Continue For
                Dim i = Pending.FindIndex(Function(p) p.Key(f))
                If i < 0 Then Continue For
                Dim act = Pending(i).Value
                Pending.RemoveAt(i)
                Handled.Add(f)
                ' Posted, so the script runs in the window's own loop and this tick returns at once.
                f.BeginInvoke(New MethodInvoker(
                    Sub()
                        ' A posted call runs in the context of the thread that posted it, so the
                        ' Greek culture of the test is set again.
                        Dim before = Thread.CurrentThread.CurrentCulture
                        Thread.CurrentThread.CurrentCulture = New CultureInfo("el-GR")
                        Try
                            SyncLock Gate
                                Deadline = DateTime.Now.AddSeconds(90)
                            End SyncLock
                            Log("script " & f.GetType().Name & " '" & f.Text & "'")
                            act(f)
                            Log("done " & f.GetType().Name)
                        Catch ex As Exception
                            Log("failed " & ex.ToString() & vbLf & "messages: " & String.Join(" / ", TestHost.Messages))
                            SyncLock Gate
                                Failures.Add(ex)
                            End SyncLock
                            If f.Visible Then f.Close()
                        Finally
                            Thread.CurrentThread.CurrentCulture = before
                        End Try
                    End Sub))
            Next
        Catch ex As Exception
            ' The list of open forms changed while it was read, or a window went away while it was
            ' looked at: the next tick looks again (an exception here would end the test process).
            Log("tick: " & ex.Message)
        Finally
            Monitor.Exit(Gate)
        End Try
    End Sub
End Class
