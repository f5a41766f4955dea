Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

''' <summary>frmSplash's status line (set from start-up's worker threads) and frmPersonalSettings' password-strength indicator.</summary>
Public Class StartupSplashTests

    ''' <summary>
    ''' Start-up reports its steps to the splash from other threads: UpdateStatusLabel passes them to
    ''' the splash's own thread, and CloseForm closes it from there.
    ''' </summary>
    <Fact>
    Public Sub Splash_ShowsTheStatus_FromAnotherThread()
        Dim f As New Melvirel.frmSplash
        Try
            f.Show()
            Pump()
            Dim report = Threading.Tasks.Task.Run(Sub() f.UpdateStatusLabel("Σύνδεση με τη βάση δεδομένων..."))
            Assert.True(WaitFor(Function() report.IsCompleted, 20))
            report.Wait()
            Assert.Equal("Σύνδεση με τη βάση δεδομένων...", f.lblMessage.Text)
            f.UpdateStatusLabel("Έλεγχος ενημερώσεων...")
            Assert.Equal("Έλεγχος ενημερώσεων...", f.lblMessage.Text)
            Dim close = Threading.Tasks.Task.Run(Sub() f.CloseForm())
            Assert.True(WaitFor(Function() close.IsCompleted, 20))
            close.Wait()
            Assert.False(f.Visible)
            Assert.True(f.IsDisposed)
        Finally
            If Not f.IsDisposed Then f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The strength shown while the password is typed: length, lower and upper case, digits and
    ''' symbols each count, and a password holding the user's name or login counts as very weak.
    ''' </summary>
    <Fact>
    Public Sub PersonalSettings_ShowsThePasswordStrength()
        TestHost.Prepare()
        GreekCulture()
        Melvirel.My.MySettings.Default.xGUID = ""
        Dim f As New Melvirel.frmPersonalSettings
        Try
            f.Show()
            Pump()
            f.txtUserFirstName.Text = "Ελένη"
            f.txtUserLastName.Text = "Μαρκου"
            f.txtUserName.Text = "emarkou"
            Dim shown = Function(password As String)
                            f.txtPassword.Text = password
                            Return f.Label12.Text & "|" & f.Label12.BackColor.Name
                        End Function
            Assert.Equal("Πολύ αδύναμος|Red", shown("abc"))
            Assert.Equal("Αδύναμος|Orange", shown("abcdefgh"))
            Assert.Equal("Μέτρια δύναμη|Yellow", shown("Abcdefgh"))
            Assert.Equal("Δυνατός|Blue", shown("Abcdefg1"))
            Assert.Equal("Πολύ δυνατός|Green", shown("Abcdef1!"))
            Assert.Equal("Πολύ αδύναμος|Red", shown("Xemarkou-2025!"))
            Assert.Equal("Πολύ αδύναμος|Red", shown("Ελένη-Kal0s!"))
        Finally
            f.Dispose()
        End Try
        FormDriver.NoErrors()
    End Sub
End Class
