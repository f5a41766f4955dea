Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' One WebSMS stand-in (stubs/WebSms, built by scripts/setup.sh into .run/websms) on a free port
''' of 127.0.0.1 for one test, with its own account, credits and log file. The program's setting
''' Melvirel_cy_com_websms_www_WebsmsService points at it while it runs.
''' </summary>
Public NotInheritable Class WebSmsStandIn
    Implements IDisposable
    Public Const User As String = "lykeio-test"
    Public Const Password As String = "Sms-Pass1"
    Public ReadOnly Port As Integer
    Public ReadOnly LogPath As String
    Private ReadOnly Proc As Process

    Public Sub New(credits As Integer)
        ' The repository holds the test binaries (tests/bin/…) or is the folder the tests run in.
        Dim dir = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While dir IsNot Nothing AndAlso Not File.Exists(Path.Combine(dir.FullName, "stubs", "WebSms", "WebSms.vbproj"))
            dir = dir.Parent
        End While
        Dim root = If(dir Is Nothing, Environment.CurrentDirectory, dir.FullName)
        Dim dll = Path.Combine(root, ".run", "websms", "WebSms.dll")
        If Not File.Exists(dll) Then Throw New FileNotFoundException("The WebSMS stand-in is not built: run scripts/setup.sh (or scripts/test.sh).", dll)
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        LogPath = Path.Combine(Path.GetTempPath(), "websms-" & Guid.NewGuid().ToString("N") & ".log")
        Proc = Process.Start(New ProcessStartInfo("dotnet", $"""{dll}"" --port {Port} --user {User} --password {Password} --credits {credits} --log ""{LogPath}""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The stand-in prints its first line once it listens. No probe connects before that: a
        ' connection that arrives while .NET's HttpListener is still starting can crash it.
        Proc.StandardOutput.ReadLine()
        Proc.StandardOutput.ReadToEndAsync()
        Global.Melvirel.My.MySettings.Default("Melvirel_cy_com_websms_www_WebsmsService") = $"http://127.0.0.1:{Port}/webservices/soap.php"
    End Sub

    ''' <summary>The stand-in's log: one line per message, its fields split (time, batch, sender, recipient, segments, text).</summary>
    Public Function Sent() As List(Of String())
        If Not File.Exists(LogPath) Then Return New List(Of String())
        Return File.ReadAllLines(LogPath).Select(Function(l) l.Split(ControlChars.Tab)).ToList()
    End Function

    ''' <summary>The account's credits, asked of the stand-in through the program's own proxy.</summary>
    Public Function Credits() As Single
        ' Late bound: the proxy's base class lives in System.Web.Services, which this project does not reference.
        Dim ws As Object = GetType(Global.Melvirel.frmSMS).Assembly.CreateInstance("Melvirel.cy.com.websms.www.WebsmsService")
        Dim session As String = Nothing, message As String = Nothing
        ws.Authenticate(User, Password, session, message)
        Return CSng(ws.getCredits(session))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Proc.HasExited Then Proc.Kill()
        Proc.WaitForExit()
        File.Delete(LogPath)
    End Sub
End Class

''' <summary>
''' The HTTP APIs of the SMS providers that have no stand-in (microsms, sendmesms, GTDIGITAL), as the
''' program's WebRequest.Create reaches them once Register has run: each address asked is kept, and
''' the reply is the one Answer gives for it. Nothing leaves the machine.
''' </summary>
Public NotInheritable Class SmsProviderApis
    Implements IWebRequestCreate
    Public Shared ReadOnly Asked As New Collections.Concurrent.ConcurrentQueue(Of Uri)
    Public Shared Answer As Func(Of Uri, String) = Function(u) ""
    Private Shared Registered As Boolean

    Public Shared Sub Register()
        If Registered Then Return
        Dim creator As New SmsProviderApis
        For Each host In {"api.microsms.net", "sms.sendmesms.eu", "www.goldentelemedia.com"}
            WebRequest.RegisterPrefix("http://" & host & "/", creator)
            WebRequest.RegisterPrefix("https://" & host & "/", creator)
        Next
        Registered = True
    End Sub

    ''' <summary>The values of the address's query, decoded, by name (as a web server reads them).</summary>
    Public Shared Function Query(uri As Uri) As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)
        For Each pair In uri.Query.TrimStart("?"c).Split("&"c)
            Dim parts = pair.Split({"="c}, 2)
            values(Uri.UnescapeDataString(parts(0))) = If(parts.Length > 1, Uri.UnescapeDataString(parts(1)), "")
        Next
        Return values
    End Function

    Public Function Create(uri As Uri) As WebRequest Implements IWebRequestCreate.Create
        Asked.Enqueue(uri)
        Return New Request(uri, Answer(uri))
    End Function

    Private NotInheritable Class Request
        Inherits WebRequest
        Private ReadOnly Address As Uri
        Private ReadOnly Reply As String
        Public Overrides Property Method As String
        Public Overrides Property ContentType As String

        Public Sub New(address As Uri, reply As String)
            Me.Address = address
            Me.Reply = reply
        End Sub

        Public Overrides ReadOnly Property RequestUri As Uri
            Get
                Return Address
            End Get
        End Property

        Public Overrides Function GetRequestStream() As Stream
            Return New MemoryStream()
        End Function

        Public Overrides Function GetResponse() As WebResponse
            Return New Response(Reply)
        End Function
    End Class

    Private NotInheritable Class Response
        Inherits WebResponse
        Private ReadOnly Body As Byte()

        Public Sub New(reply As String)
            Body = Text.Encoding.UTF8.GetBytes(reply)
        End Sub

        Public Overrides Function GetResponseStream() As Stream
            Return New MemoryStream(Body)
        End Function
    End Class
End Class

''' <summary>
''' The SMS jobs on the WebSMS stand-in: provider settings, frmSMS (send and credits), frmSentSMS,
''' the unattended absence SMS of frmReport_SMS run by frmMain's BwAutoSMS, and a wrong password.
''' </summary>
Public Class SmsTests
    Private Const AM As Integer = 7301
    Private Const StudentNode As String = "7301 Σμυρνάκη Ελένη"
    Private Const FatherPhone As String = "99730102"
    Private Const TeacherPMP As String = "SMS7301"
    Private Const TeacherFullName As String = "Μαυρίδης Σωτήρης"
    Private Const PermanentPhone As String = "99730109"
    Private Const Sender As String = "LYKEIOTEST"

    ''' <summary>An administrator, a teacher and a student with a father's mobile, a contact tree, and the in-memory tables.</summary>
    Private Shared Sub Seed()
        Prepare()
        Sql("DELETE FROM tblSMS")
        Sql("DELETE FROM tblSMSGroups")
        Sql("DELETE FROM tblUsers WHERE userPMP=@p0", TeacherPMP)
        Sql("DELETE FROM Teachers WHERE PMP=@p0", TeacherPMP)
        Sql("DELETE FROM Absence WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM=@p0)", AM)
        Sql("DELETE FROM Students WHERE AM=@p0", AM)
        Sql("DELETE FROM tblRegistration_Students WHERE AM=@p0", AM)
        Global.Melvirel.My.MySettings.Default.xGUID = "sms-test-admin"
        Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved, TeMobile) VALUES (N'smsadmin', N'Σωτήρης', N'Μαυρίδης', @p0, N'ΦΥΣ', N'x', @p1, 0, 1, N'99730101')", TeacherPMP, "sms-test-admin")
        Sql("INSERT INTO Teachers (PMP, FullName) VALUES (@p0, @p1)", TeacherPMP, TeacherFullName)
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (@p0, N'Σμυρνάκη', N'Ελένη', N'Β3')", AM)
        Sql("INSERT INTO tblRegistration_Students (AM, LastName, FirstName, StMobNo, F_MobPhone, M_MobPhone, DefaultTel) VALUES (@p0, N'Σμυρνάκη', N'Ελένη', N'99730101', @p1, N'99730103', 2)", AM, FatherPhone)
        ' The contact tree as frmEditSMSGroups saves it: a class with its student, then the permanent
        ' recipients (second, so frmSMS does not tick them on opening).
        Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'1.', N'Μαθητές', N'')")
        Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'1.1.', N'Β3', N'')")
        Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'1.1.1.', @p0, N'')", StudentNode)
        Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'2.', N'Μόνιμοι Παραλήπτες', N'')")
        Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'2.1.', N'Διευθυντής', @p0)", PermanentPhone)
        Global.Melvirel.MyModule.TeacherName = TeacherFullName
        Global.Melvirel.mdCopyTablesToPublicVar.CopytblUsersTable_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTeachers_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudents_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudentTelephones_()
    End Sub

    ''' <summary>Saves the WebSMS account through frmSMSsettings: Add, pick WebSMS, fill it in, Save.</summary>
    Private Shared Sub SaveProvider(password As String)
        Dim f As New Global.Melvirel.frmSMSsettings
        f.Show()
        Application.DoEvents()
        f.cmdAddProvider.PerformClick()
        f.cbSMSPROVIDER.SelectedItem = "WebSMS"
        f.txtWebSMSEmail.Text = WebSmsStandIn.User
        f.txtWebSMSPassword.Text = password
        f.txtWebSMSOriginator.Text = Sender
        f.txtWebSMScostpersms.Text = "0,05"
        f.chkWebSMSSetAsDefault.Checked = True
        f.chkWebSMSActive.Checked = True
        f.cmdSave.PerformClick()
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>Saves a provider account through frmSMSsettings: Add, pick the provider, fill it in, Save (the first saved is the default).</summary>
    Private Shared Sub SaveOtherProvider(provider As String, user As String, password As String)
        Dim f As New Global.Melvirel.frmSMSsettings
        f.Show()
        Application.DoEvents()
        f.cmdAddProvider.PerformClick()
        f.cbSMSPROVIDER.SelectedItem = provider
        Select Case provider
            Case "Microsat"
                f.txtMicroSatUserName.Text = user
                f.txtMicroSatPassword.Text = password
                f.txtMicroSMSsender.Text = Sender
                f.txtCostPerSMSMicroSat.Text = "0,05"
                f.chkMicrosatSetAsDefault.Checked = False
                f.chkMicrosatActive.Checked = True
            Case "sendmesms"
                f.txtsendmesmsUserName.Text = user
                f.txtsendmesmsPassword.Text = password
                f.txtsendmesmssender.Text = Sender
                f.txtCostPerSMSsendmesms.Text = "0,05"
                f.chksendmesmsSetAsDefault.Checked = False
                f.chksendmesmsActive.Checked = True
            Case "GTDIGITAL"
                f.txtgtdigitalEmail.Text = user
                f.txtgtdigitalPassword.Text = password
                f.txtgtdigitalOriginator.Text = Sender
                f.txtgtdigitalcostpersms.Text = "0,05"
                f.chkgtdigitalSetAsDefault.Checked = False
                f.chkgtdigitalActive.Checked = True
        End Select
        f.cmdSave.PerformClick()
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>Today's first-period absence of the student, and Absence_ holding only this test's absences.</summary>
    Private Shared Function AbsentToday() As DateTime
        Dim now = Global.Melvirel.MyModule.GetDateTimeFromSQLServer()
        Sql("INSERT INTO Absence (StudentID, AbDate, TmSynd, Subject, Period, Teacher, ExcusePermit) SELECT StudentID, @p1, N'Β3', N'Φυσική', 1, @p2, 0 FROM Students WHERE AM=@p0", AM, now.ToString("yyyy/MM/dd"), TeacherFullName)
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudents_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudentChoices_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableAbsence_()
        ' Only this test's absences, so students of other tests get no SMS.
        Dim mine = Global.Melvirel.mdCopyTablesToPublicVar.Students_.Rows.Cast(Of DataRow).Where(Function(r) CInt(r("AM")) = AM).Select(Function(r) r("StudentID")).ToList()
        Global.Melvirel.mdCopyTablesToPublicVar.Absence_.Rows.Cast(Of DataRow).Where(Function(r) Not mine.Contains(r("StudentID"))).ToList().ForEach(Sub(r) r.Delete())
        Global.Melvirel.mdCopyTablesToPublicVar.Absence_.AcceptChanges()
        Return now
    End Function

    Private Shared Function LastMessageId() As Integer
        Dim dt = Sql("SELECT ISNULL(MAX(MessageID), 0) AS m FROM tblMessage")
        Return CInt(dt.Rows(0)("m"))
    End Function

    <Fact>
    Public Sub ProviderSettings_SaveAndShowTheWebSmsAccount()
        Seed()
        SaveProvider(WebSmsStandIn.Password)
        Dim row = Sql("SELECT smsProviderName, smsUserName, smsPassword, smsSender, smsProviderDefault, smsProviderEnabled, cost FROM tblSMS").Rows.Cast(Of DataRow).Single()
        Assert.Equal("WebSMS", row("smsProviderName"))
        Assert.Equal(WebSmsStandIn.User, row("smsUserName"))
        Assert.NotEqual(WebSmsStandIn.Password, row("smsPassword"))
        Assert.True(CBool(row("smsProviderDefault")) AndAlso CBool(row("smsProviderEnabled")))
        Assert.Equal(0.05, CDbl(row("cost")), 3)
        Assert.Contains(Messages, Function(m) m.Contains("Οι αλλαγές αποθηκεύτηκαν με επιτυχία"))

        ' Opened again, the form's Load lists the provider and shows the saved password decrypted.
        Dim f As New Global.Melvirel.frmSMSsettings
        f.Show()
        Application.DoEvents()
        Assert.Equal("WebSMS", f.cbSMSPROVIDER.Text)
        Assert.Equal(WebSmsStandIn.Password, f.txtWebSMSPassword.Text)
        Assert.Equal(Sender, f.txtWebSMSOriginator.Text)
        Assert.True(f.cmdEditProvider.Enabled)
        f.Close()
        f.Dispose()
    End Sub

    <Fact>
    Public Sub FrmSMS_SendsThroughWebSms_ArchivesAndShowsTheStandInsCredits()
        Using ws As New WebSmsStandIn(25)
            Seed()
            SaveProvider(WebSmsStandIn.Password)
            Dim before = LastMessageId()
            Dim text = "Αύριο, Παρασκευή, δεν θα γίνουν μαθήματα λόγω εκλογών."

            Dim f As New Global.Melvirel.frmSMS
            f.Show()
            Application.DoEvents()
            Assert.Equal("WebSMS", f.cbSMSPROVIDER.Text)
            Assert.Equal("25", f.lblWebSMSCredits.Text)

            FindNode(f.tvContacts.Nodes, StudentNode).Checked = True
            f.txtSMS.Text = text
            f.cmdSend.PerformClick()
            Application.DoEvents()

            Dim sent = ws.Sent()
            Dim line = Assert.Single(sent)
            Assert.Equal(Sender, line(2))
            Assert.Equal(FatherPhone, line(3))
            Assert.Equal("1", line(4))
            Assert.Equal(text, line(5))
            Assert.Contains(Messages, Function(m) m.Contains("Το μήνυμα στάληκε με επιτυχία."))
            ' The label is refreshed from the stand-in after the send: one segment to one recipient.
            Assert.Equal(24.0F, ws.Credits())
            Assert.Equal("24", f.lblWebSMSCredits.Text)
            f.Close()
            f.Dispose()

            Dim msg = Sql("SELECT MessageID, MessageText, msgSender, UrlOrPostSent, SMS_Provider, IsSMS FROM tblMessage WHERE MessageID > @p0", before).Rows.Cast(Of DataRow).Single()
            Assert.Equal(text, msg("MessageText"))
            Assert.Equal(TeacherFullName, msg("msgSender"))
            Assert.Equal("WebSMS", msg("SMS_Provider"))
            Assert.Equal(line(1), msg("UrlOrPostSent"))
            Dim rcp = Sql("SELECT Recepient, RecepientPhone, RecepientRelation FROM tblMessageRecepient WHERE MessageID=@p0", msg("MessageID")).Rows.Cast(Of DataRow).Single()
            Assert.Equal(FatherPhone, rcp("RecepientPhone"))
            Assert.Equal("Πατέρας", rcp("RecepientRelation"))

            ' frmSentSMS lists it under today's date, with its text and recipient.
            Dim s As New Global.Melvirel.frmSentSMS
            s.Show()
            Application.DoEvents()
            Dim senderRow = s.dgvSender.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("MessageID").Value) = CInt(msg("MessageID")))
            s.dgvSender.CurrentCell = senderRow.Cells("Κείμενο")
            Application.DoEvents()
            Assert.Equal(text, s.txtMsgText.Text)
            Assert.Equal(FatherPhone, s.dgvRecepients.Rows(0).Cells("Τηλέφωνο").Value)
            s.Close()
            s.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' A student whose own and mother's mobiles are NULL: Mother counts no phone, a father's number
    ''' of 7 digits is refused naming the student, and an SMS to the right one is archived with its recipient.
    ''' </summary>
    <Fact>
    Public Sub FrmSMS_NullMobiles_CountNoPhoneNameAWrongNumberAndTheSmsIsArchived()
        Using ws As New WebSmsStandIn(25)
            Seed()
            SaveProvider(WebSmsStandIn.Password)
            Sql("UPDATE tblRegistration_Students SET StMobNo=NULL, M_MobPhone=NULL WHERE AM=@p0", AM)
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudentTelephones_()
            Dim before = LastMessageId()
            Dim f As New Global.Melvirel.frmSMS
            f.Show()
            Application.DoEvents()
            FindNode(f.tvContacts.Nodes, StudentNode).Checked = True
            f.rbMother.Checked = True
            Assert.Equal("0", f.lblSingleRecepients.Text)
            f.rbFather.Checked = True
            f.txtSMS.Text = "Δοκιμαστικό μήνυμα"
            Sql("UPDATE tblRegistration_Students SET F_MobPhone=N'9973010' WHERE AM=@p0", AM)
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudentTelephones_()
            f.cmdSend.PerformClick()
            Assert.Contains(Messages, Function(m) m.Contains("9973010 Β3 7301 Σμυρνάκη Ελένη Υπάρχουν λιγότεροι από 8 αριθμοί"))
            Assert.Empty(ws.Sent())
            Sql("UPDATE tblRegistration_Students SET F_MobPhone=@p1 WHERE AM=@p0", AM, FatherPhone)
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudentTelephones_()
            f.cmdSend.PerformClick()
            Application.DoEvents()
            f.Close()
            f.Dispose()
            Assert.Single(ws.Sent())
            Dim rcp = Sql("SELECT RecepientPhone, RecepientRelation FROM tblMessageRecepient WHERE MessageID > @p0", before).Rows.Cast(Of DataRow).Single()
            Assert.Equal({FatherPhone, "Πατέρας"}, {rcp("RecepientPhone"), rcp("RecepientRelation")})
        End Using
    End Sub

    <Fact>
    Public Sub FrmSMS_WrongAccountPassword_ShowsTheErrorAndSendsNothing()
        Using ws As New WebSmsStandIn(25)
            Seed()
            SaveProvider("not-the-password")
            Dim before = LastMessageId()

            Dim f As New Global.Melvirel.frmSMS
            f.Show()
            Application.DoEvents()
            Assert.Contains(Messages, Function(m) m.Contains("Message from WebSMS: Authentication failed: wrong username or password"))
            Assert.Equal("Δεν μπορεί να ανακτηθεί", f.lblWebSMSCredits.Text)

            Messages.Clear()
            FindNode(f.tvContacts.Nodes, StudentNode).Checked = True
            f.txtSMS.Text = "Δοκιμαστικό μήνυμα"
            f.cmdSend.PerformClick()
            Application.DoEvents()
            f.Close()
            f.Dispose()

            Assert.Contains(Messages, Function(m) m.StartsWith("Αποτυχημένη Αποστολή: Σφάλμα: Authentication failed: wrong username or password") AndAlso m.Contains("Το μήνυμα δεν έχει σταλεί."))
            Assert.Empty(ws.Sent())
            Assert.Equal(25.0F, ws.Credits())
            Assert.Equal(before, LastMessageId())
        End Using
    End Sub

    <Fact>
    Public Sub FrmSMS_CountsCharactersAndTicksStudentsByAM()
        Using ws As New WebSmsStandIn(25)
            Seed()
            SaveProvider(WebSmsStandIn.Password)
            Dim f As New Global.Melvirel.frmSMS
            f.Show()
            Application.DoEvents()
            ' The list of AMs ticks the student, and the counters follow.
            GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.lblEnableSentSMSBYAM, {EventArgs.Empty})
            Assert.True(f.txtAMs.Enabled)
            f.txtAMs.Text = AM.ToString()
            Assert.True(FindNode(f.tvContacts.Nodes, StudentNode).Checked)
            Assert.Equal("1", f.lblSingleRecepients.Text)
            ' 170 characters, one of them counted twice (€), take two parts of 153 at 0.05 each.
            f.txtSMS.Text = New String("α"c, 169) & "€"
            Assert.Equal("171", f.lblChars.Text)
            Assert.Equal(CStr(459 - 171), f.lblCharsLeft.Text)
            Assert.Equal("2", f.lblSMSperMessage.Text)
            Assert.Equal("2", f.lblTotalSMS.Text)
            Assert.Equal(0.1, CDbl(f.lblCost.Text), 6)
            ' Past the WebSMS limit of 459 the text is cut back to it. The father's number typed again
            ' is one more recipient but the same phone: 3 parts to 1 phone.
            f.txtExtraNumbers.Text = FatherPhone
            f.txtSMS.Text = New String("β"c, 470)
            Assert.Equal(459, f.txtSMS.Text.Length)
            Assert.Equal("3", f.lblTotalSMS.Text)
            Assert.Contains(Messages, Function(m) m.Contains("Έχετε φτάσει στο μέγιστο αριθμό χαρακτήρων"))
            f.Close()
            f.Dispose()
            Assert.Empty(ws.Sent())
        End Using
    End Sub

    <Fact>
    Public Sub FrmSentSMS_DeletesTheMessagesOfTheSelectedDate()
        Using ws As New WebSmsStandIn(25)
            Seed()
            SaveProvider(WebSmsStandIn.Password)
            Global.Melvirel.SendSMS.SendSMSWebSMS({FatherPhone}, "Μήνυμα προς διαγραφή", 0, True)
            Assert.Single(ws.Sent())
            Assert.NotEqual(0, Sql("SELECT * FROM tblMessage WHERE MessageText=N'Μήνυμα προς διαγραφή'").Rows.Count)
            Dim s As New Global.Melvirel.frmSentSMS
            s.Show()
            Application.DoEvents()
            Assert.True(s.cmdDeleteSelected.Visible)
            Answers.Enqueue(DialogResult.Yes)
            s.cmdDeleteSelected.PerformClick()
            s.Close()
            s.Dispose()
            Assert.Equal(0, Sql("SELECT * FROM tblMessage WHERE MessageText=N'Μήνυμα προς διαγραφή'").Rows.Count)
            Assert.Equal(0, Sql("SELECT * FROM tblMessageRecepient WHERE MessageID NOT IN (SELECT MessageID FROM tblMessage)").Rows.Count)
        End Using
    End Sub

    ''' <summary>
    ''' The credits of the microsms, sendmesms and GTDIGITAL accounts, asked by frmSMS when each is
    ''' picked (and by its log look-ups), with a password holding characters that mean something in a
    ''' query string: the provider reads the whole password, and microsms is asked over HTTPS.
    ''' </summary>
    <Fact>
    Public Sub FrmSMS_ProviderCreditsAskWithTheWholePasswordAndMicrosmsOverHttps()
        Const User As String = "lykeio-sms"
        Const Pass As String = "Sms&Pass#1+"
        Seed()
        For Each provider In {"Microsat", "sendmesms", "GTDIGITAL"}
            SaveOtherProvider(provider, User, Pass)
        Next
        SmsProviderApis.Register()
        Dim asked As Uri = Nothing
        While SmsProviderApis.Asked.TryDequeue(asked)
        End While
        ' Each provider answers with the account's credits only for its user and password.
        SmsProviderApis.Answer = Function(u)
                                     Dim q = SmsProviderApis.Query(u)
                                     If u.Host = "www.goldentelemedia.com" Then
                                         Return If(q.ContainsKey("password") AndAlso q("user") = User AndAlso q("password") = Pass, "BALANCE:17", "ERROR")
                                     End If
                                     Return If(q.ContainsKey("psw") AndAlso q("usr") = User AndAlso q("psw") = Pass, "<credits>" & If(u.Host = "api.microsms.net", "42", "31") & "</credits>", "Error 12")
                                 End Function
        Dim f As New Global.Melvirel.frmSMS
        Try
            f.Show()
            Application.DoEvents()
            f.cbSMSPROVIDER.Text = "Microsat"
            Assert.True(WaitFor(Function() Not f.bwRefreshMicrosatCredits.IsBusy, 20))
            Application.DoEvents()
            Assert.Equal("42", f.lblMicroSatCredits.Text)
            f.cbSMSPROVIDER.Text = "sendmesms"
            Assert.True(WaitFor(Function() Not f.bwRefreshsendmesmsCredits.IsBusy, 20))
            Application.DoEvents()
            Assert.Equal("31", f.lblsendmesmsCredits.Text)
            f.cbSMSPROVIDER.Text = "GTDIGITAL"
            Assert.Equal("17", f.lblgtdigitalCredits.Text)
            ' The log look-ups of microsms and sendmesms read the same credits.
            For Each lookUp In {"GetCreditsAndLogsForBatchFromMicroSMS", "GetCreditsAndLogsForMessageIDFromMicroSMS"}
                Assert.Equal("42", CallPrivate(f, lookUp))
            Next
            For Each lookUp In {"GetCreditsAndLogsForBatchFromsendmesms", "GetCreditsAndLogsForMessageIDFromsendmesms"}
                Assert.Equal("31", CallPrivate(f, lookUp))
            Next
        Finally
            f.Close()
            f.Dispose()
        End Try
        Dim microsms = SmsProviderApis.Asked.Where(Function(u) u.Host = "api.microsms.net").ToList()
        Assert.Equal(3, microsms.Count)
        Assert.All(microsms, Sub(u) Assert.Equal("https", u.Scheme))
    End Sub

    ''' <summary>
    ''' The permanent recipient deleted and the student put into that emptied group, a later group with
    ''' fewer children than its position: ticked and copied, or dragged there; then the tree saved.
    ''' </summary>
    <Theory, InlineData(False), InlineData(True)>
    Public Sub FrmEditSMSGroups_SavesTheTreeWithEachLeafsPhone(dragged As Boolean)
        Seed()
        Dim f As New Global.Melvirel.frmEditSMSGroups
        f.Show()
        Application.DoEvents()
        f.tvContacts.SelectedNode = FindNode(f.tvContacts.Nodes, "Διευθυντής")
        f.cmdDelete.PerformClick()
        Dim group = FindNode(f.tvContacts.Nodes, "Μόνιμοι Παραλήπτες")
        If dragged Then
            Dim at = f.tvContacts.PointToScreen(group.Bounds.Location + New Drawing.Size(2, 2))
            Dim drag As New DragEventArgs(New DataObject(FindNode(f.tvContacts.Nodes, StudentNode)), 0, at.X, at.Y, DragDropEffects.Move, DragDropEffects.Move)
            f.TvContacts_DragOver(f.tvContacts, drag)
            f.TvContacts_DragDrop(f.tvContacts, drag)
        Else
            FindNode(f.tvContacts.Nodes, StudentNode).Checked = True
            f.tvContacts.SelectedNode = group
            f.cmdCopySelected.PerformClick()
        End If
        f.cmdSaveChanges.PerformClick()
        f.Close()
        f.Dispose()
        Assert.Contains(Messages, Function(m) m.Contains("Οι ομάδες αποθηκεύτηκαν με επιτυχία"))
        Dim rows = Sql("SELECT SMSGroupID, ItemNumber, ItemText, Arguments FROM tblSMSGroups ORDER BY SMSGroupID").Rows.Cast(Of DataRow).ToList()
        Dim leaf = "|" & StudentNode & "|" & FatherPhone
        Assert.Equal({"0.|Μαθητές|", "0.0.|Β3|"}.Concat(If(dragged, {}, {"0.0.0." & leaf})).Concat({"1.|Μόνιμοι Παραλήπτες|", "1.0." & leaf}).ToArray(),
                     rows.Select(Function(r) $"{r("ItemNumber")}|{r("ItemText")}|{r("Arguments")}").ToArray())
        Assert.Equal(1, CInt(rows(0)("SMSGroupID")))
    End Sub

    ''' <summary>
    ''' The groups made automatically: a user of privilege 1 with a mobile gets a heading of its own
    ''' beside the administrators, and with no teacher of privilege 5 with a mobile, or no user with
    ''' a mobile at all, the tutors' and teachers' headings still hold their own nodes.
    ''' </summary>
    <Theory, InlineData(True), InlineData(False)>
    Public Sub FrmEditSMSGroups_AutoCreatesTheGroupsWhateverPrivilegesHoldAMobile(usersWithMobiles As Boolean)
        Seed()
        Sql("DELETE FROM tblUsers WHERE userPMP=N'SMS7302'")
        Sql("DELETE FROM Teachers WHERE PMP=N'SMS7302'")
        If usersWithMobiles Then
            Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved, TeMobile) VALUES (N'smsone', N'Άννα', N'Λοΐζου', N'SMS7302', N'ΜΑΘ', N'x', N'sms-test-one', 1, 1, N'99730104')")
            Sql("INSERT INTO Teachers (PMP, FullName) VALUES (N'SMS7302', N'Λοΐζου Άννα')")
        Else
            Sql("UPDATE tblUsers SET TeMobile=N'' WHERE userPMP=@p0", TeacherPMP)
        End If
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudentChoices_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTimeTable_()
        Dim f As New Global.Melvirel.frmEditSMSGroups
        Try
            f.Show()
            Application.DoEvents()
            f.cmdAutoCreateGroups.PerformClick()
            Dim staff = f.tvContacts.Nodes(1)
            Assert.Equal("Καθηγητές", staff.Text)
            Dim headings = staff.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
            If usersWithMobiles Then
                Assert.Equal({"Διαχειριστές", "Καθηγητής/τρια", "Διευθυντής/τρια", "ΒΔΑ", "ΒΔ", "Καθηγητές", "Υπεύθυνοι Καθηγητές Τμήματος", "Υπεύθυνοι ΒΔ Τμήματος", "Διδάσκοντες"}, headings)
                Assert.Equal({TeacherFullName}, staff.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
                Assert.Equal({"Λοΐζου Άννα"}, staff.Nodes(1).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
            Else
                Assert.Equal({"Υπεύθυνοι Καθηγητές Τμήματος", "Υπεύθυνοι ΒΔ Τμήματος", "Διδάσκοντες"}, headings)
            End If
            ' The class of the student lies under the teachers of each student, and nowhere else among the staff.
            Dim teaching = staff.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Διδάσκοντες")
            Assert.Equal({"Τάξη Β"}, teaching.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
            Assert.Equal(StudentNode, teaching.Nodes(0).Nodes(0).Nodes(0).Text)
            Assert.All(staff.Nodes.Cast(Of TreeNode).Where(Function(n) n.Text <> "Διδάσκοντες"), Sub(n) Assert.Null(FindNode(n.Nodes, "Τάξη Β")))
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub FrmEditPhoneNumbers_EditsAPhoneAndRemovesAStudentFromTheLists()
        Seed()
        Dim f As New Global.Melvirel.frmEditPhoneNumbers
        f.Show()
        Application.DoEvents()
        f.txtSearch.Text = AM.ToString()
        Dim row = f.dgvPhones.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("Μαθητής/Καθηγητής").Value).Contains("Σμυρνάκη"))
        f.dgvPhones.CurrentCell = row.Cells("Τηλέφωνο Πατέρα")
        row.Cells("Τηλέφωνο Πατέρα").Value = "99730111"
        Dim reg = Sql("SELECT F_MobPhone, DefaultTel FROM tblRegistration_Students WHERE AM=@p0", AM).Rows(0)
        Assert.Equal("99730111", reg("F_MobPhone"))
        Assert.Equal("99730111", Global.Melvirel.mdCopyTablesToPublicVar.tblStudentTelephones_.Rows.Cast(Of DataRow).Single(Function(r) CInt(r("AM")) = AM)("FatherPhone"))
        ' A teacher's preferred phone cannot be set on a student.
        row.Cells("Προεπιλεγμένο Τηλέφωνο").Value = 4
        Assert.Contains(Messages, Function(m) m.Contains("Δεν μπορείτε να δηλώσετε Προεπιλεγμένο Τηλέφωνο το τηλέφωνο 4 σε μαθητή"))
        Assert.Equal(2, CInt(Sql("SELECT DefaultTel FROM tblRegistration_Students WHERE AM=@p0", AM).Rows(0)("DefaultTel")))
        ' Delete takes the student off the SMS lists (DefaultTel 0) and off the grid.
        f.cmdDelete.PerformClick()
        Assert.Equal(0, CInt(Sql("SELECT DefaultTel FROM tblRegistration_Students WHERE AM=@p0", AM).Rows(0)("DefaultTel")))
        Assert.DoesNotContain(f.dgvPhones.Rows.Cast(Of DataGridViewRow), Function(r) CStr(r.Cells("Μαθητής/Καθηγητής").Value).Contains("Σμυρνάκη"))
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>The report of the messages sent to a student with no mobile of its own goes to the printer.</summary>
    <Fact>
    Public Sub FrmEditPhoneNumbers_PrintsTheReportOfAStudentWithoutAMobile()
        Seed()
        Sql("UPDATE tblRegistration_Students SET StMobNo=NULL WHERE AM=@p0", AM)
        ModalScripts.Reset()
        Dim f As New Global.Melvirel.frmEditPhoneNumbers
        f.Show()
        Application.DoEvents()
        f.txtSearch.Text = AM.ToString()
        f.dgvPhones.CurrentCell = f.dgvPhones.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("Μαθητής/Καθηγητής").Value).Contains("Σμυρνάκη")).Cells("Τηλέφωνο Πατέρα")
        ModalScripts.AcceptPrint()
        Try
            f.MnuPrint_To_All.PerformClick()
            ModalScripts.Check()
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub FrmDailyAbsenceReport_SendsTheTeacherAnSmsForPeriodsWithoutAbsences()
        Using ws As New WebSmsStandIn(25)
            Seed()
            SaveProvider(WebSmsStandIn.Password)
            Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
            Dim dayName As String = Global.Melvirel.MyModule.GetDayNameByDate(today)
            Sql("DELETE FROM TimeTable WHERE TeacherName=@p0", TeacherFullName)
            Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, @p1, 2, N'Φυσική', N'Β3', N'Ε12')", TeacherFullName, dayName)
            Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, @p1, 5, N'Χημεία', N'Β3', N'Ε12')", TeacherFullName, dayName)
            Try
                Dim f As New Global.Melvirel.frmDailyAbsenceReport
                f.Show()
                Application.DoEvents()
                Answers.Enqueue(DialogResult.Yes)
                f.cmdSMS.PerformClick()
                f.Close()
                f.Dispose()
                Dim mine = ws.Sent().Where(Function(l) l(3) = "99730101").ToList()
                Dim line = Assert.Single(mine)
                Assert.Equal($"Τη(ν) {dayName}, {today:dd/MM} φαίνεται να μην έχετε καταχωρήσει απουσίες για τίς περιόδους: 2, 5", line(5))
                Assert.Contains(Messages, Function(m) m.Contains("Τέλος Αποστολής μηνύματος."))
                Assert.Equal(1, Sql("SELECT * FROM tblMessage WHERE UrlOrPostSent=@p0 AND MessageText=@p1", line(1), line(5)).Rows.Count)
            Finally
                Sql("DELETE FROM TimeTable WHERE TeacherName=@p0", TeacherFullName)
            End Try
        End Using
    End Sub

    ''' <summary>A send that WebSMS refuses (a wrong account password) is reported to frmDailyAbsenceReport as not sent.</summary>
    <Fact>
    Public Sub FrmDailyAbsenceReport_RefusedSendIsReportedAsNotSent()
        Using ws As New WebSmsStandIn(25)
            Seed()
            SaveProvider("not-the-password")
            Dim dayName As String = Global.Melvirel.MyModule.GetDayNameByDate(Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date)
            Sql("DELETE FROM TimeTable WHERE TeacherName=@p0", TeacherFullName)
            Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, @p1, 2, N'Φυσική', N'Β3', N'Ε12')", TeacherFullName, dayName)
            Try
                Dim f As New Global.Melvirel.frmDailyAbsenceReport
                f.Show()
                Application.DoEvents()
                Answers.Enqueue(DialogResult.Yes)
                f.cmdSMS.PerformClick()
                f.Close()
                f.Dispose()
                Assert.Empty(ws.Sent())
                Assert.Contains(Messages, Function(m) m.Contains("Τα μηνύματα δεν έχουν σταλεί."))
                Assert.DoesNotContain(Messages, Function(m) m.Contains("Τα μυνήματα έχουν σταλει με επιτυχία."))
            Finally
                Sql("DELETE FROM TimeTable WHERE TeacherName=@p0", TeacherFullName)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' WebSMS to 500 phones goes in two batches (499 and 1): each phone is archived once, and a
    ''' phone that no one in the school has is archived as «Άγνωστο».
    ''' </summary>
    <Fact>
    Public Sub WebSms_TwoBatches_ArchiveEachPhoneOnceAsItsOwnerOrUnknown()
        Using ws As New WebSmsStandIn(1000)
            Seed()
            SaveProvider(WebSmsStandIn.Password)
            Dim before = LastMessageId()
            Dim phones = Enumerable.Range(0, 500).Select(Function(n) (96540000 + n).ToString()).ToArray()
            Dim hasErrors As Boolean = False
            Global.Melvirel.SendSMS.SendSMSWebSMS(phones, "Δοκιμαστικό μήνυμα", 0, True, hasErrors)
            Assert.False(hasErrors)
            Assert.Equal(500, ws.Sent().Count)
            Dim rcp = Sql("SELECT r.RecepientPhone, r.Recepient FROM tblMessageRecepient r JOIN tblMessage m ON m.MessageID = r.MessageID WHERE m.MessageID > @p0", before).Rows.Cast(Of DataRow).ToList()
            Assert.Equal(phones, rcp.Select(Function(r) CStr(r("RecepientPhone"))).OrderBy(Function(p) p).ToArray())
            Assert.All(rcp, Sub(r) Assert.Equal("Άγνωστο", CStr(r("Recepient"))))
        End Using
    End Sub

    <Fact>
    Public Sub FrmReport_SMS_ListsTodaysAbsentsAndSendsTheDaysAbsenceSms()
        Using ws As New WebSmsStandIn(25)
            Seed()
            SaveProvider(WebSmsStandIn.Password)
            Dim now = AbsentToday()
            ' The UI thread's culture is Greek, as frmMain's Load sets it.
            Dim culture = Thread.CurrentThread.CurrentCulture
            Thread.CurrentThread.CurrentCulture = New CultureInfo("el-GR")
            Try
                Dim f As New Global.Melvirel.frmReport_SMS With {.Date2Display = now}
                f.Show()
                Application.DoEvents()
                ' Absent in the first period.
                f.txtAbForPeriod.Text = "1"
                Dim dt = CType(f.dgvTotals.DataSource, DataTable)
                Assert.Equal({AM.ToString()}, dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("AM"))).ToArray())
                Assert.Equal("1", f.lblTotStudents.Text)
                ' The day's absence SMS, as frmMain's BwAutoSMS sends it (the form's own button is hidden).
                f.SendSMSDayAbsence(now)
                ' With no date (no caller gives none yet) and permits not shown, the unexcused absence stays.
                Assert.Equal(1, CType(CallPrivate(f, "GetAbsentsMatchingCriteria", New Integer() {1}, Nothing, False, False, "", False), DataTable).Rows.Count)
                ' «Absent 1 or more periods» with the period box left empty, as the SMS preview asks it.
                Assert.Equal(1, CType(CallPrivate(f, "GetAbsentsMatchingCriteria", Nothing, Nothing, False, True, f.dtpTotals.Value.ToString("yyyy/MM/dd"), True), DataTable).Rows.Count)
                ' Also absent in period 3, present in period 2 (when a classmate's absence shows Β3 met):
                ' dropped for «present in 2,3», kept once «at least one presence» is ticked.
                Dim abs = Global.Melvirel.mdCopyTablesToPublicVar.Absence_
                abs.Rows.Add(abs.Rows(0).ItemArray)("Period") = 3
                Dim mate = abs.Rows.Add(abs.Rows(0).ItemArray)
                mate("Period") = 2
                mate("StudentID") = -1
                f.txtPrForPeriod.Text = "2,3"
                Assert.Equal("0", f.lblTotStudents.Text)
                f.chkAtleastOnePr.Checked = True
                Assert.Equal("1", f.lblTotStudents.Text)
                f.Close()
                f.Dispose()
            Finally
                Thread.CurrentThread.CurrentCulture = culture
            End Try
            Dim sent = ws.Sent()
            Assert.Equal({FatherPhone, PermanentPhone}, sent.Select(Function(l) l(3)).OrderBy(Function(p) p).ToArray())
            Assert.Single(sent.Select(Function(l) l(1)).Distinct())
            Assert.StartsWith("Το παιδί σας τη(ν) " & now.ToString("dddd, dd/MM", New CultureInfo("el-GR")) & " απουσίασε", sent(0)(5))
        End Using
    End Sub

    ''' <summary>The first-period lateness SMS leaves out a student late only in a later period and texts one late in the first.</summary>
    <Fact>
    Public Sub FrmReport_SMS_FirstPeriodDelaySmsOnlyForTheFirstPeriod()
        Using ws As New WebSmsStandIn(25)
            Seed()
            SaveProvider(WebSmsStandIn.Password)
            Dim now = AbsentToday()
            Dim late = Global.Melvirel.mdCopyTablesToPublicVar.Absence_.Rows(0)
            late("Delay") = 10
            late("Period") = 3
            Dim culture = Thread.CurrentThread.CurrentCulture
            Thread.CurrentThread.CurrentCulture = New CultureInfo("el-GR")
            Dim f As New Global.Melvirel.frmReport_SMS With {.Date2Display = now}
            Try
                f.SendSMSDelayFirstPeriod(now)
                Assert.Empty(ws.Sent())
                late("Period") = 1
                f.SendSMSDelayFirstPeriod(now)
            Finally
                f.Dispose()
                Thread.CurrentThread.CurrentCulture = culture
            End Try
            Dim sent = ws.Sent()
            Assert.Equal({FatherPhone, PermanentPhone}, sent.Select(Function(l) l(3)).OrderBy(Function(p) p).ToArray())
            Assert.EndsWith("καθυστέρησε να μπεί στην τάξη την 1η περίοδο.", sent(0)(5))
        End Using
    End Sub

    <Fact>
    Public Sub AutoAbsenceSms_SendsOncePerDayAsTblAutoSmsSays()
        Using ws As New WebSmsStandIn(25)
            Seed()
            SaveProvider(WebSmsStandIn.Password)
            Sql("DELETE FROM tblAutoSMS")
            Dim before = LastMessageId()
            Dim now = AbsentToday()
            ' The first-period absence SMS is due from two minutes ago, as FrmGeneralSettings would set it.
            Sql("UPDATE Settings SET AutoSMS_Absence1=1, AutoSMS_Absence1_time=@p0, AutoSMS_Delay1=0, AutoSMS_AbsenceDay=0", now.AddMinutes(-2))
            Try
                Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
                ' The worker thread runs in the culture of a Greek Windows, as the program expects.
                CultureInfo.DefaultThreadCurrentCulture = New CultureInfo("el-GR")

                Dim main As New Global.Melvirel.frmMain
                For run = 1 To 2
                    main.BwAutoSMS.RunWorkerAsync()
                    While main.BwAutoSMS.IsBusy
                        Application.DoEvents()
                        Thread.Sleep(20)
                    End While
                Next
                main.Dispose()

                Dim day = Global.Melvirel.MyModule.GetDayNameByDate(now)
                If day = "Σάββατο" OrElse day = "Κυριακή" OrElse day = "Saturday" OrElse day = "Sunday" Then
                    ' No automatic SMS at weekends.
                    Assert.Empty(ws.Sent())
                    Assert.Equal(0, Sql("SELECT * FROM tblAutoSMS").Rows.Count)
                    Return
                End If
                Dim sent = ws.Sent()
                Assert.Equal(2, sent.Count)
                Assert.Single(sent.Select(Function(l) l(1)).Distinct())
                Assert.Equal({FatherPhone, PermanentPhone}, sent.Select(Function(l) l(3)).OrderBy(Function(p) p).ToArray())
                Assert.StartsWith("Το παιδί σας τη(ν) ", sent(0)(5))
                Assert.EndsWith("απουσίασε από την τάξη την 1η περίοδο.", sent(0)(5))
                Dim claim = Sql("SELECT Succesful, SMSID, DateSent FROM tblAutoSMS").Rows.Cast(Of DataRow).Single()
                Assert.Equal(1, CInt(claim("SMSID")))
                Assert.Equal(1, CInt(claim("Succesful")))
                Assert.Equal(now.Date, CDate(claim("DateSent")).Date)
                Dim archived = Sql("SELECT UrlOrPostSent, SMS_Provider FROM tblMessage WHERE MessageID > @p0", before).Rows.Cast(Of DataRow).Single()
                Assert.Equal(sent(0)(1), archived("UrlOrPostSent"))
                Assert.Equal("WebSMS", archived("SMS_Provider"))
                Assert.Equal(2, Sql("SELECT * FROM tblMessageRecepient r JOIN tblMessage m ON m.MessageID = r.MessageID WHERE m.MessageID > @p0", before).Rows.Count)
            Finally
                CultureInfo.DefaultThreadCurrentCulture = Nothing
                Sql("UPDATE Settings SET AutoSMS_Absence1=0")
            End Try
        End Using
    End Sub

    ''' <summary>frmMain's BwAutoSMS run once, as the end of the table copies starts it, on a Greek worker thread.</summary>
    Private Shared Sub RunAutoSms()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        CultureInfo.DefaultThreadCurrentCulture = New CultureInfo("el-GR")
        Dim main As New Global.Melvirel.frmMain
        Try
            main.BwAutoSMS.RunWorkerAsync()
            While main.BwAutoSMS.IsBusy
                Application.DoEvents()
                Thread.Sleep(20)
            End While
        Finally
            main.Dispose()
            CultureInfo.DefaultThreadCurrentCulture = Nothing
        End Try
    End Sub

    ''' <summary>With no school year in Settings the automatic absence SMS is still sent (on weekdays).</summary>
    <Fact>
    Public Sub AutoAbsenceSms_SendsWithNoSchoolYearSet()
        Using ws As New WebSmsStandIn(25)
            Seed()
            SaveProvider(WebSmsStandIn.Password)
            Sql("DELETE FROM tblAutoSMS")
            Dim now = AbsentToday()
            If now.DayOfWeek = DayOfWeek.Saturday OrElse now.DayOfWeek = DayOfWeek.Sunday Then Return
            Dim old = MainFixture.SetSettings("SchoolYear", Nothing, "AutoSMS_Absence1", 1, "AutoSMS_Absence1_time", now.AddMinutes(-2), "AutoSMS_Delay1", 0, "AutoSMS_AbsenceDay", 0)
            Try
                RunAutoSms()
                Assert.Equal({FatherPhone, PermanentPhone}, ws.Sent().Select(Function(l) l(3)).OrderBy(Function(p) p).ToArray())
                Assert.Equal(1, CInt(Sql("SELECT Succesful FROM tblAutoSMS WHERE SMSID=1").Rows.Cast(Of DataRow).Single()("Succesful")))
            Finally
                MainFixture.RestoreSettings(old)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A day's claim in tblAutoSMS not yet marked sent: under 3 minutes old, another PC may still be
    ''' sending, so it stays and nothing is sent; older, it is dropped and the SMS go out under a new claim.
    ''' </summary>
    <Fact>
    Public Sub AutoAbsenceSms_RetriesOnlyAStaleClaim()
        Using ws As New WebSmsStandIn(25)
            Seed()
            SaveProvider(WebSmsStandIn.Password)
            Sql("DELETE FROM tblAutoSMS")
            Dim now = AbsentToday()
            If now.DayOfWeek = DayOfWeek.Saturday OrElse now.DayOfWeek = DayOfWeek.Sunday Then Return
            Dim old = MainFixture.SetSettings("AutoSMS_Absence1", 1, "AutoSMS_Absence1_time", now.AddMinutes(-10), "AutoSMS_Delay1", 0, "AutoSMS_AbsenceDay", 0)
            Try
                Sql("INSERT INTO tblAutoSMS (DateSent, Succesful, SMSID, PCSenderID) VALUES (@p0, 0, 1, N'2468')", now.AddMinutes(-1))
                RunAutoSms()
                Assert.Empty(ws.Sent())
                Assert.Equal(1, Sql("SELECT * FROM tblAutoSMS WHERE Succesful=0").Rows.Count)

                Sql("UPDATE tblAutoSMS SET DateSent=@p0", now.AddMinutes(-5))
                RunAutoSms()
                Assert.Equal(2, ws.Sent().Count)
                Assert.Equal(1, CInt(Sql("SELECT Succesful FROM tblAutoSMS").Rows.Cast(Of DataRow).Single()("Succesful")))
            Finally
                MainFixture.RestoreSettings(old)
            End Try
        End Using
    End Sub
End Class
