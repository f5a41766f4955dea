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
End Class
