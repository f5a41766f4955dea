Imports Xunit

''' <summary>
''' The login behind the expiry check, through FrmLogin's own code as a user of the prepared catalog
''' meets it: FrmLogin_Load lists the users; cmdEnter with the right password (stored as the program
''' stores it, Encrypt(password, password)) logs in through SelectApprovedUserByUserName_Password and
''' GetSqlCredentialsByUserName_Password, switches to the SQL login of tblCredentials and sets
''' frmMain's menus for the user's privilege and duties; a wrong password shows the program's message
''' and the form stays.
''' </summary>
Public Class StartupTests
    Private Const SqlLogin As String = "sqllogin"
    Private Const SqlPassword As String = "SqlLogin-Pass1"
    Private Const EncKey As String = "7d2c9e4a-0b1f-4c55-9a3e-startup"
    Private Const AdminUser As String = "diaxeiristis"
    Private Const AdminPassword As String = "Admin-Pass7"
    Private Const TeacherUser As String = "gpapadopoulos"
    Private Const TeacherPassword As String = "Kathigitis-7"
    Private Const TeacherPMP As String = "STU7001"
    Private Const TeacherFullName As String = "Παπαδόπουλος Γεώργιος"
    Private Const Specialty As String = "Φιλόλογος"
    Private Const WrongLogin As String = "Λάθος όνομα χρήστη ή κωδικός πρόσβασης"

    ''' <summary>
    ''' The catalog as a school's: the SQL login that tblCredentials holds (encrypted under its
    ''' enc_key), an administrator, a teacher with an approved duty (4, substitutions), and the
    ''' school year of the server's date.
    ''' </summary>
    Private Shared Sub MakeSchool()
        TestHost.Prepare()
        If TestHost.Sql("SELECT COUNT(*) AS n FROM master.sys.server_principals WHERE name = @p0", SqlLogin).Rows(0)("n") = 0 Then
            TestHost.Sql("CREATE LOGIN " & SqlLogin & " WITH PASSWORD = '" & SqlPassword & "', CHECK_POLICY = OFF")
        End If
        If TestHost.Sql("SELECT COUNT(*) AS n FROM sys.database_principals WHERE name = @p0", SqlLogin).Rows(0)("n") = 0 Then
            TestHost.Sql("CREATE USER " & SqlLogin & " FROM LOGIN " & SqlLogin & "; EXEC sp_addrolemember 'db_owner', '" & SqlLogin & "'")
        End If
        Dim E = Function(value As String) Melvirel.MyModule.Encrypt(value, EncKey)
        TestHost.Sql("DELETE FROM tblCredentials")
        TestHost.Sql("INSERT INTO tblCredentials (enc_key, sqllogin, sqlpassword, ServerPath, ServerUsername, ServerPassword, RemoteServerSqlLogin, RemoteServerSqlPassword, txtInitialCatalog) " &
                     "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)",
                     EncKey, E(SqlLogin), E(SqlPassword), E("\\127.0.0.1\Melvirel\"), E(""), E(""), E(""), E(""), E(Melvirel.MyModule.InitialCatalog))

        TestHost.Sql("DELETE FROM tblUsers WHERE UserName IN (@p0, @p1)", AdminUser, TeacherUser)
        TestHost.Sql("DELETE FROM Teachers WHERE PMP = @p0", TeacherPMP)
        TestHost.Sql("DELETE FROM tblExtraDuties WHERE dtTeacherName = @p0", TeacherFullName)
        TestHost.Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved, Ver) " &
                     "VALUES (@p0, N'Διαχεριστής', N'Συστήματος', N'00000', N'Διαχειριστής', @p1, N'', 0, 1, 2)",
                     AdminUser, Melvirel.MyModule.Encrypt(AdminPassword, AdminPassword))
        TestHost.Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved, Ver) " &
                     "VALUES (@p0, N'Γεώργιος', N'Παπαδόπουλος', @p1, @p2, @p3, N'', 5, 1, 2)",
                     TeacherUser, TeacherPMP, Specialty, Melvirel.MyModule.Encrypt(TeacherPassword, TeacherPassword))
        TestHost.Sql("INSERT INTO Teachers (PMP, FullName) VALUES (@p0, @p1)", TeacherPMP, TeacherFullName)
        If TestHost.Sql("SELECT COUNT(*) AS n FROM tblUserSpecialty WHERE UserSpecialty = @p0", Specialty).Rows(0)("n") = 0 Then
            TestHost.Sql("INSERT INTO tblUserSpecialty (UserSpecialty) VALUES (@p0)", Specialty)
        End If
        TestHost.Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (@p0, 4, N'', 1)", TeacherFullName)

        Dim today As Date = Melvirel.MyModule.GetDateTimeFromSQLServer()
        Dim year As Integer = If(today.Month >= 8, today.Year, today.Year - 1)
        TestHost.Sql("UPDATE Settings SET SchoolYear = @p0", year & "-" & (year + 1))
    End Sub

    ''' <summary>
    ''' Opens FrmLogin as frmMain's Load does (a splash to report to, a new frmMain behind it), checks
    ''' that its Load listed the users, and presses "Είσοδος" with the given name and password.
    ''' </summary>
    Private Shared Function LogIn(userName As String, password As String) As Melvirel.FrmLogin
        Melvirel.My.MyProject.Forms.frmMain = Nothing
        ' The user list is shown on the school's own server (local).
        Melvirel.My.MySettings.Default.local = True
        Melvirel.My.MyProject.Application.SplashScreen = New Melvirel.frmSplash
        Dim frm As New Melvirel.FrmLogin
        frm.Show()
        Dim listed = CType(frm.cbUserName.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("UserName"))).ToList()
        Assert.Contains(AdminUser, listed)
        Assert.Contains(TeacherUser, listed)
        frm.cbUserName.Text = userName
        frm.txtPassword.Text = password
        frm.cmdEnter.PerformClick()
        ' The login starts frmMain's TaughtMaterial worker; its end is reported on this thread.
        Dim waited = Stopwatch.StartNew()
        While Melvirel.My.MyProject.Forms.frmMain.bwCopyTableTaughtMaterial_.IsBusy AndAlso waited.Elapsed.TotalSeconds < 60
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>What a successful login leaves: the form closed with OK, this PC's GUID on the user, the tblCredentials login in use and written back.</summary>
    Private Shared Sub AssertLoggedIn(frm As Melvirel.FrmLogin, userName As String)
        Assert.Equal(DialogResult.OK, frm.DialogResult)
        Assert.True(frm.IsDisposed)
        Assert.Equal(SqlLogin, Melvirel.MyModule.UserID)
        Assert.Equal(SqlPassword, Melvirel.MyModule.Password)
        Dim user = TestHost.Sql("SELECT UsersID, xGUID FROM tblUsers WHERE UserName = @p0", userName).Rows(0)
        Assert.Equal(CInt(user("UsersID")), Melvirel.MyModule.CurrentUserID)
        Assert.NotEqual("", CStr(user("xGUID")))
        Assert.Equal(Melvirel.My.MySettings.Default.xGUID, CStr(user("xGUID")))
        Dim cred = TestHost.Sql("SELECT enc_key, sqllogin, sqlpassword, txtInitialCatalog FROM tblCredentials").Rows(0)
        Assert.Equal(EncKey, CStr(cred("enc_key")))
        Assert.Equal(SqlLogin, Melvirel.MyModule.Decrypt(CStr(cred("sqllogin")), EncKey))
        Assert.Equal(SqlPassword, Melvirel.MyModule.Decrypt(CStr(cred("sqlpassword")), EncKey))
        Assert.Equal(Melvirel.MyModule.InitialCatalog, Melvirel.MyModule.Decrypt(CStr(cred("txtInitialCatalog")), EncKey))
        Assert.DoesNotContain(TestHost.Messages, Function(m) m.StartsWith(WrongLogin))
    End Sub

    <Fact>
    Public Sub AdministratorLogsIn()
        MakeSchool()
        Try
            Dim frm = LogIn(AdminUser, AdminPassword)
            AssertLoggedIn(frm, AdminUser)
            Assert.Equal("Διαχεριστής Συστήματος", Melvirel.MyModule.TeacherName)
            Dim main = Melvirel.My.MyProject.Forms.frmMain
            Assert.True(main.msMainMenu_Admin.Available)
            Assert.True(main.msMainMenu_SMS.Available)
            Assert.True(main.msMainMenu_SMS_Settings.Available)
            Assert.True(main.msMainMenu_Substitutes_Create.Available)
            Assert.True(main.msMainMenu_YT.Available)
            Assert.True(main.msMainMenu_Print_DailyAbsenceReport.Available)
        Finally
            TestHost.Prepare()
        End Try
    End Sub

    <Fact>
    Public Sub TeacherWithDutyLogsIn()
        MakeSchool()
        Try
            Dim frm = LogIn(TeacherUser, TeacherPassword)
            AssertLoggedIn(frm, TeacherUser)
            Assert.Equal(TeacherFullName, Melvirel.MyModule.TeacherName)
            Dim main = Melvirel.My.MyProject.Forms.frmMain
            ' Duty 4 (substitutions) opens the creation of substitutions; a teacher gets no
            ' administration or SMS menu and no daily absence report.
            Assert.True(main.msMainMenu_Substitutes_Create.Available)
            Assert.False(main.msMainMenu_Admin.Available)
            Assert.False(main.msMainMenu_SMS.Available)
            Assert.False(main.msMainMenu_SMS_Settings.Available)
            Assert.False(main.msMainMenu_Print_DailyAbsenceReport.Available)
            Assert.True(main.msMainMenu_Print.Available)
        Finally
            TestHost.Prepare()
        End Try
    End Sub

    <Fact>
    Public Sub WrongPasswordStaysOnForm()
        MakeSchool()
        Dim frm As Melvirel.FrmLogin = Nothing
        Try
            frm = LogIn(TeacherUser, TeacherPassword & "x")
            Assert.Contains(TestHost.Messages, Function(m) m.StartsWith(WrongLogin & ": Το όνομα χρήστη ή ο κωδικός πρόσβασης"))
            Assert.False(frm.IsDisposed)
            Assert.True(frm.Visible)
            Assert.Equal(DialogResult.None, frm.DialogResult)
            Assert.NotEqual(SqlLogin, Melvirel.MyModule.UserID)
            Assert.Equal("", CStr(TestHost.Sql("SELECT xGUID FROM tblUsers WHERE UserName = @p0", TeacherUser).Rows(0)("xGUID")))
        Finally
            If frm IsNot Nothing AndAlso Not frm.IsDisposed Then frm.Close()
            TestHost.Prepare()
        End Try
    End Sub

    ''' <summary>
    ''' What waits for the user is offered right after the login, each opened on "Yes": to the
    ''' administrator the users and the duties awaiting approval (frmSettings,
    ''' frmApproveOrNotSpecialDuties); to a teacher the offence report of a class in their charge
    ''' (frmViewEditOffences), today's change of their timetable (FrmSubstitutes, view only) and the
    ''' fault reports of the rooms in their care (frmFaultReport_OpenPrint).
    ''' </summary>
    <Fact>
    Public Sub LoginOffersWhatAwaitsTheUser()
        Const Pending As String = "mw_pending_login"
        Const Cls As String = "Β95"
        Const AM As Integer = 8395
        Dim frm As Melvirel.FrmLogin = Nothing
        Dim names = Function(forms As List(Of Form)) forms.Select(Function(f) f.GetType().Name).Where(Function(n) n <> "FrmLogin").ToArray()
        MakeSchool()
        Try
            TestHost.Sql("DELETE FROM tblUsers WHERE UserName=@p0", Pending)
            TestHost.Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved, Ver) " &
                         "VALUES (@p0, N'Άννα', N'Αναμονής', N'STU7009', @p1, N'x', N'', 5, 0, 2)", Pending, Specialty)
            TestHost.Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (@p0, 14, N'', 0)", TeacherFullName)
            TestHost.Answers.Enqueue(DialogResult.Yes)
            TestHost.Answers.Enqueue(DialogResult.Yes)
            Dim shown = MainFixture.Opened(Sub() frm = LogIn(AdminUser, AdminPassword))
            AssertLoggedIn(frm, AdminUser)
            Assert.Equal({"frmSettings", "frmApproveOrNotSpecialDuties"}, names(shown))

            MakeSchool()
            TestHost.Sql("DELETE FROM tblUsers WHERE UserName=@p0", Pending)
            Dim today As Date = Melvirel.MyModule.GetDateTimeFromSQLServer()
            TestHost.Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (@p0, 3, @p1, 1)", TeacherFullName, Cls)
            TestHost.Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (@p0, 8, N'', 1)", TeacherFullName)
            TestHost.Sql("DELETE FROM Students WHERE AM=@p0", AM)
            TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Guardian, Class, OMP) VALUES (@p0, N'Ζαχαρίου', N'Λία', N'', @p1, N'')", AM, Cls)
            Dim studentId = CInt(TestHost.Sql("SELECT StudentID FROM Students WHERE AM=@p0", AM).Rows(0)("StudentID"))
            TestHost.Sql("DELETE FROM tblOffences WHERE OffenceName=N'Σύνδεση: αναφορά'")
            TestHost.Sql("INSERT INTO tblOffences (ofTeacherName, ofFiledDate, ofDate, OffenceName, ofSavedTemp) VALUES (N'Άλλος Καθηγητής', @p0, @p0, N'Σύνδεση: αναφορά', 0)", today.Date)
            Dim offenceId = CInt(TestHost.Sql("SELECT OffenceID FROM tblOffences WHERE OffenceName=N'Σύνδεση: αναφορά'").Rows(0)("OffenceID"))
            TestHost.Sql("INSERT INTO tblOffences_Students (of_st_OffenceID, ofStudentID, ofViewedByBD) VALUES (@p0, @p1, 0)", offenceId, studentId)
            TestHost.Sql("DELETE FROM Substitutes WHERE FullName=@p0", TeacherFullName)
            TestHost.Sql("DELETE FROM TimeTable WHERE TmSynd=@p0", Cls)
            TestHost.Sql("INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES (N'Απών Καθηγητής', @p0, 3, N'Φυσική', @p1, N'Β12')", Melvirel.MyModule.GetDayNameByDate(today), Cls)
            TestHost.Sql("INSERT INTO Substitutes (FullName, dte, Period, SubToWho, ViewedByTeacher) VALUES (@p0, @p1, 3, @p2, 0)", TeacherFullName, today.ToString("yyyy/MM/dd"), Cls)
            TestHost.Sql("UPDATE Settings SET maxDateToViewSubstitutes=NULL")
            TestHost.Sql("DELETE FROM tblPCProblems WHERE RoomCodeName=N'Β12'")
            TestHost.Sql("INSERT INTO tblPCProblems (ReportingTeacherName, RoomFullName, RoomCodeName, DeviceType, ReportDate, ReportedProblem, ResponsibleTeacherName, SeenByTeacher, MarkedAsFinished) " &
                         "VALUES (N'Άλλος Καθηγητής', N'Αίθουσα Β12', N'Β12', 1, @p0, 1, @p1, 0, 0)", today, TeacherFullName)
            For i = 1 To 3
                TestHost.Answers.Enqueue(DialogResult.Yes)
            Next
            shown = MainFixture.Opened(Sub() frm = LogIn(TeacherUser, TeacherPassword))
            AssertLoggedIn(frm, TeacherUser)
            Assert.Equal({"frmViewEditOffences", "FrmSubstitutes", "frmFaultReport_OpenPrint"}, names(shown))
            Assert.Equal(offenceId, CInt(Field(shown.Single(Function(f) f.GetType().Name = "frmViewEditOffences"), "OffenceID")))
            Assert.False(CType(shown.Single(Function(f) f.GetType().Name = "FrmSubstitutes"), Melvirel.FrmSubstitutes).dgvAbscent.Enabled)
        Finally
            TestHost.Prepare()
            TestHost.Sql("DELETE FROM tblUsers WHERE UserName=@p0", Pending)
            TestHost.Sql("DELETE FROM tblExtraDuties WHERE dtTeacherName=@p0", TeacherFullName)
            TestHost.Sql("DELETE FROM Substitutes WHERE FullName=@p0", TeacherFullName)
            TestHost.Sql("DELETE FROM tblPCProblems WHERE RoomCodeName=N'Β12'")
        End Try
    End Sub

    ''' <summary>
    ''' Who the logged-in user is (GetTeacherName): the administrator by the ΠΜΠ 00000, a teacher by
    ''' the teacher his ΠΜΠ links him to. A user no teacher is linked to any more is asked for the ΠΜΠ
    ''' again in his own settings, prefilled, the position locked; closed without one, the old ΠΜΠ
    ''' stays, and the program restarts.
    ''' </summary>
    <Fact>
    Public Sub CurrentUserIsFoundOrAskedForThePMP()
        MainFixture.LogIn("mw_whoami_admin", "Διαχεριστής", "Συστήματος", "00000", 0)
        Assert.Equal("Διαχεριστής Συστήματος", Melvirel.MyModule.GetTeacherName())
        MainFixture.LogIn("mw_whoami", "Στέλιος", "Νικολάου", "STU7601", 5)
        TestHost.Sql("IF NOT EXISTS (SELECT * FROM tblUserSpecialty WHERE UserSpecialty=N'Φιλολογικών') INSERT INTO tblUserSpecialty (UserSpecialty) VALUES (N'Φιλολογικών')")
        Assert.Equal("Νικολάου Στέλιος", Melvirel.MyModule.GetTeacherName())

        TestHost.Sql("UPDATE Teachers SET PMP=N'' WHERE PMP=N'STU7601'")
        Dim prefilled As String = Nothing
        Dim name As Object = "?"
        Try
            Dim restarts = MainFixture.Restarts(
                Sub() MainFixture.Opened(Sub() name = Melvirel.MyModule.GetTeacherName(),
                                         MainFixture.OnDialog(Sub(f)
                                                                  Dim p = CType(f, Melvirel.frmPersonalSettings)
                                                                  prefilled = p.txtUserName.Text & "|" & p.txtUserLastName.Text & "|" & p.txtPassword.Text & "|" & CStr(p.cmbPosition.SelectedValue) & "|" & p.cmbPosition.Enabled.ToString() &
                                                                              "|" & CStr(TestHost.Sql("SELECT userPMP FROM tblUsers WHERE UserName=N'mw_whoami'").Rows(0)(0))
                                                                  p.Close()
                                                              End Sub)))
            Assert.Equal("mw_whoami|Νικολάου|Kodikos-1|5|False|", prefilled)
            Assert.Null(name)
            Assert.Equal("Αλλαγές στη βάση δεδομένων: Λόγω αλλαγών στη βάση δεδομένων πρέπει να συμπληρώσετε ξανά τον αριθμό μητρώου σας.", TestHost.Messages(0))
            Assert.Contains("Αλλαγές στη βάση δεδομένων: Η εφαρμογή θα επανεκκινήσει για να εφαρμοστούν οι αλλαγές.", TestHost.Messages)
            Assert.Equal("STU7601", CStr(TestHost.Sql("SELECT userPMP FROM tblUsers WHERE UserName=N'mw_whoami'").Rows(0)(0)))
            Assert.Single(restarts)
        Finally
            Melvirel.My.MyProject.Forms.frmMain = Nothing
            TestHost.Sql("DELETE FROM Teachers WHERE FullName=N'Νικολάου Στέλιος'")
        End Try
    End Sub

    Private Const SettingsKey As String = "ENCRYPTION_KEY_PLACEHOLDER"

    ''' <summary>The connection settings a change of school rewrites, to be put back afterwards.</summary>
    Private Shared Function ConnectionSettings() As Object()
        With Melvirel.My.MySettings.Default
            Return { .DataSource, .InitialCatalog, .UserID, .Password, .RemoteDataSource, .ServerUserName, .DatabasePath, .ServerPassword, .local}
        End With
    End Function

    Private Shared Sub PutBack(old As Object())
        With Melvirel.My.MySettings.Default
            .DataSource = CStr(old(0)) : .InitialCatalog = CStr(old(1)) : .UserID = CStr(old(2)) : .Password = CStr(old(3))
            .RemoteDataSource = CStr(old(4)) : .ServerUserName = CStr(old(5)) : .DatabasePath = CStr(old(6)) : .ServerPassword = CStr(old(7))
            .local = CBool(old(8))
            .Save()
        End With
    End Sub

    ''' <summary>A school of the central list (seen in the statistics lately) with its connection; returns its name.</summary>
    Private Shared Function CentralSchool() As String
        Dim name = "Λύκειο Αλλαγής " & DateTime.Now.ToString("HHmmssfff")
        MainFixture.Central("INSERT INTO tblSchoolSettings (SchoolPublicIP, SchoolName, ServerUserName, DatabasePath, ServerPassword, DataSource, InitialCatalog, UserID, Password, RemoteDataSource) " &
                            "VALUES (N'203.0.113.61', @p0, N'share-user', N'\\srv-allagi\Melvirel\', N'Share-Pass6', N'127.0.0.1\SQLEXPRESS,14999', N'AllagiSxoleiou', N'sxoleio', N'Sxoleio-Pass6', N'203.0.113.61,1433\SQLEXPRESS')", values:={name})
        MainFixture.Central("INSERT INTO usgStats (SchoolName, usDate) VALUES (@p0, @p1)", values:={name, Melvirel.MyModule.GetDateTimeFromSQLServer().AddDays(-3)})
        Return name
    End Function

    ''' <summary>
    ''' "Αλλαγή σχολείου" on the login form: the school picked from the central list gives its
    ''' connection (server, catalog, SQL login, server folder and account), which is stored
    ''' encrypted as start-up reads it, as a remote one, and the program restarts. Closing the list
    ''' without a choice changes nothing.
    ''' </summary>
    <Fact>
    Public Sub ChangeSchoolStoresItsConnectionAndRestarts()
        TestHost.Prepare()
        MainFixture.CentralOnStandIn()
        Dim school = CentralSchool()
        Dim old = ConnectionSettings()
        Dim login As New Melvirel.FrmLogin
        Dim click As Action = Sub() CallPrivate(login, "LblChangeSchool_Click", login.lblChangeSchool, EventArgs.Empty)
        Try
            Melvirel.My.MySettings.Default.local = True
            Dim shown = MainFixture.Opened(click)
            Assert.IsType(Of Melvirel.frmSelectSchool)(Assert.Single(shown))
            Assert.True(Melvirel.My.MySettings.Default.local)
            Assert.Equal(old(1), Melvirel.My.MySettings.Default.InitialCatalog)

            Dim listed As Integer = -1
            Assert.True(MainFixture.RestartTried(Sub() MainFixture.Opened(click, MainFixture.OnDialog(
                Sub(f)
                    Dim s = CType(f, Melvirel.frmSelectSchool)
                    s.txtSearchTerm.Text = school
                    listed = s.cbSchoolName.Items.Count
                    s.cbSchoolName.SelectedIndex = 0
                    s.cmdSelect.PerformClick()
                End Sub))))
            Assert.Equal(1, listed)
            Assert.Contains("Επανεκκίνηση: Η εφαρμογή θα επανεκκινήσει για να εφαρμοστούν οι αλλαγές.", TestHost.Messages)
            With Melvirel.My.MySettings.Default
                Dim D = Function(v As String) Melvirel.MyModule.Decrypt(v, SettingsKey)
                Assert.Equal("127.0.0.1\SQLEXPRESS,14999", D(.DataSource))
                Assert.Equal("AllagiSxoleiou", D(.InitialCatalog))
                Assert.Equal("sxoleio", D(.UserID))
                Assert.Equal("Sxoleio-Pass6", D(.Password))
                Assert.Equal("203.0.113.61,1433\SQLEXPRESS", D(.RemoteDataSource))
                Assert.Equal("\\srv-allagi\Melvirel\", D(.DatabasePath))
                Assert.Equal("share-user", D(.ServerUserName))
                Assert.Equal("Share-Pass6", D(.ServerPassword))
                Assert.False(.local)
            End With
            Assert.Equal("AllagiSxoleiou", Melvirel.MyModule.InitialCatalog)
            Assert.Equal("sxoleio", Melvirel.MyModule.UserID)
        Finally
            login.Dispose()
            PutBack(old)
            TestHost.Prepare()
        End Try
    End Sub

    ''' <summary>
    ''' The school's name on the login form opens the central list only while Shift, Ctrl and Alt
    ''' are held as the mouse moves over it.
    ''' </summary>
    <Fact>
    Public Sub SchoolNameWithShiftCtrlAltOpensTheSchoolList()
        TestHost.Prepare()
        MainFixture.CentralOnStandIn()
        Dim old = ConnectionSettings()
        Dim login As New Melvirel.FrmLogin
        Dim move As Action = Sub() CallPrivate(login, "LblSchoolName_MouseMove", login.lblSchoolName, New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0))
        Try
            Assert.Empty(MainFixture.Opened(move))
            Dim shown As List(Of Form) = Nothing
            MainFixture.WithKeysHeld(Keys.Shift Or Keys.Control Or Keys.Alt, Sub() shown = MainFixture.Opened(move))
            Assert.IsType(Of Melvirel.frmSelectSchool)(Assert.Single(shown))
            Assert.Equal(old(1), Melvirel.My.MySettings.Default.InitialCatalog)
            Assert.DoesNotContain(TestHost.Messages, Function(m) m.StartsWith("Επανεκκίνηση"))
        Finally
            login.Dispose()
            PutBack(old)
            TestHost.Prepare()
        End Try
    End Sub
End Class
