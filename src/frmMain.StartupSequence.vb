' Runs the main form's whole startup: it fixes the thread to Greek date formats, decrypts the
' saved connection settings, and picks the local or remote SQL Server by pinging hosts, with key
' combinations as overrides. It then prepares the database login, schema and stored procedures,
' checks for updates, the Windows locale and an expiry date, and shows the login dialog. Order
' matters: DataSource must hold its final value before LookUpDatabase and any SQL runs, and UserID
' is tested again after the login dialog. For users other than DatabaseLogin, it loads Students,
' starts the background table-copy workers and builds the class, student and feature menus from
' the Settings table.
Imports System.Globalization
Imports System.Threading

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each status update casts My.Application.SplashScreen to frmSplash, so this handler expects
    ''' that splash form to still exist while it runs.
    ''' </summary>
    Private Sub FrmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Culture As CultureInfo = Thread.CurrentThread.CurrentCulture

        If Culture.TwoLetterISOLanguageName <> "el" Then
            Culture = CultureInfo.CreateSpecificCulture("el-GR")
            Thread.CurrentThread.CurrentCulture = Culture
        End If

        'Ellhnikh hmeromhnia
        Dim GreekDate As CultureInfo = New CultureInfo("el-GR")
        ' The thread's culture always ends up as this new el-GR instance, whatever the check above
        ' found. The patterns below are set on this same instance, so they control date parsing
        ' and formatting on this thread. For example, day 5 of month 3 prints as 5/3 followed by
        ' the four-digit year, and a time prints as 14:07.
        Thread.CurrentThread.CurrentCulture = GreekDate

        With GreekDate.DateTimeFormat

            .ShortDatePattern = "d/M/yyyy"
            .LongDatePattern = "dddd, d MMMM yyyy"
            .ShortTimePattern = "HH:mm"
            .LongTimePattern = "HH:mm:ss"
            .FirstDayOfWeek = DayOfWeek.Monday

        End With

        GetMyServerCredentials()

        ' Έλεγχος Σύνδεσης (παρακάμπτεται με συνδυασμό πλήκτρων Shift+Ctrl+Alt)
        DirectCast(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Έλεγχος για ύπαρξη δικτύου...")
        ' Holding Shift, Ctrl and Alt together skips the network check. Without a network, End
        ' stops the process at once, before any settings are read.
        If Not (My.Computer.Keyboard.ShiftKeyDown And My.Computer.Keyboard.CtrlKeyDown And My.Computer.Keyboard.AltKeyDown) Then
            If Not My.Computer.Network.IsAvailable Then
                MsgBox("Ο υπολογιστής φένεται να μήν είναι συνδεδεμένος στο δίκτυο και η εφαρμογή θα τερματιστεί." + vbNewLine + "Συνδέστε τον υπολογιστή σας στο δίκτυο και ξαναδοκιμάστε." + vbNewLine + "Αν το πρόβλημα συνεχίζεται επικοινωνήστε με το διαχειριστή του προγράμματος", MsgBoxStyle.Critical, "Κρίσιμο σφάλμα")
                End
            End If
        End If
        Dim DatabasePath As String = Nothing
        Dim ServerPassword As String = Nothing
        Dim ServerUserName As String = Nothing
        Dim OldDataSource As String = Nothing
        Dim OldInitialCatalog As String = Nothing
        Dim OldUserID As String = Nothing
        Dim OldPassword As String = Nothing
        ' MustUpgrade is true only on the first run after a new settings version. Upgrade copies
        ' the previous version's values, and clearing the flag makes this block run once.
        If My.Settings.MustUpgrade Then
            DirectCast(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Αναβάθμιση ρυθμίσεων...")
            My.Settings.Upgrade()
            My.Settings.MustUpgrade = False
            DatabasePath = Decrypt(My.Settings.DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER")
            ServerPassword = Decrypt(My.Settings.ServerPassword, "ENCRYPTION_KEY_PLACEHOLDER")
            ServerUserName = Decrypt(My.Settings.ServerUserName, "ENCRYPTION_KEY_PLACEHOLDER")
            OldDataSource = Decrypt(My.Settings.DataSource, "ENCRYPTION_KEY_PLACEHOLDER")
            OldInitialCatalog = Decrypt(My.Settings.InitialCatalog, "ENCRYPTION_KEY_PLACEHOLDER")
            OldUserID = Decrypt(My.Settings.UserID, "ENCRYPTION_KEY_PLACEHOLDER")
            OldPassword = Decrypt(My.Settings.Password, "ENCRYPTION_KEY_PLACEHOLDER")

            ' Keeps DatabasePath only up to and including its last backslash: C:\Data\school.mdf
            ' becomes C:\Data\. A path with no backslash gives InStrRev 0, so the stored value
            ' becomes empty.
            Dim tmppath As String = Strings.Left(Decrypt(My.Settings.DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER"), InStrRev(Decrypt(My.Settings.DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER"), "\"))
            My.Settings.DatabasePath = Encrypt(tmppath, "ENCRYPTION_KEY_PLACEHOLDER")

            ' Without Save, the upgraded values and the cleared flag would be lost, and the block
            ' would run again on the next start.
            My.Settings.Save()
        End If

        DirectCast(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Ανάγνωση Ρυθμίσεων...")
        ' These fields feed the SQL helpers. DataSource may still be replaced by the remote source
        ' below.
        DataSource = Decrypt(My.Settings.DataSource, "ENCRYPTION_KEY_PLACEHOLDER")
        InitialCatalog = Decrypt(My.Settings.InitialCatalog, "ENCRYPTION_KEY_PLACEHOLDER")
        UserID = Decrypt(My.Settings.UserID, "ENCRYPTION_KEY_PLACEHOLDER")
        Password = Decrypt(My.Settings.Password, "ENCRYPTION_KEY_PLACEHOLDER")

        ' For example, SERVER\INSTANCE gives SERVER, the host name used for Ping below. A
        ' DataSource with no backslash (a default instance) is used whole.
        Dim myDataSourcePublicPartName As String = If(InStr(DataSource, "\") > 0, Strings.Left(DataSource, InStr(DataSource, "\") - 1), DataSource)

        Dim ComputerName As String = Decrypt(My.Settings.RemoteDataSource, "ENCRYPTION_KEY_PLACEHOLDER")

        Dim LocalDataSourcePublicPartName As String = ""

        If ComputerName <> "" Then


            Try
                ' Takes the host part of RemoteDataSource before the backslash. With no backslash,
                ' InStr returns 0, Left gets -1 and throws, and the catch leaves the name empty.
                LocalDataSourcePublicPartName = Strings.Left(ComputerName, InStr(ComputerName, "\") - 1)
            Catch ex As Exception
                LocalDataSourcePublicPartName = ""
            End Try

        End If

        ' The comma is tested on the trimmed host but cut from the full string. For example,
        ' HOST,1433\INST first gives HOST,1433, and this step then gives HOST.
        If LocalDataSourcePublicPartName.Contains(",") Then
            LocalDataSourcePublicPartName = Strings.Left(ComputerName, InStr(ComputerName, ",") - 1)
        End If


        Try
            ' And binds tighter than Or, so local mode is chosen in two cases. In the first, Ctrl
            ' is not held, the DataSource host answers a ping, and there is either no remote host
            ' or it does not answer. In the second, Shift, Ctrl and Alt are all held. Holding only
            ' Ctrl therefore forces remote mode. Any exception from Ping, such as an unresolvable
            ' name, also falls back to remote.
            If (Not My.Computer.Keyboard.CtrlKeyDown AndAlso My.Computer.Network.Ping(myDataSourcePublicPartName) AndAlso (LocalDataSourcePublicPartName = "" OrElse Not My.Computer.Network.Ping(LocalDataSourcePublicPartName))) Or My.Computer.Keyboard.ShiftKeyDown And My.Computer.Keyboard.CtrlKeyDown And My.Computer.Keyboard.AltKeyDown Then
                My.Settings.local = True
                DirectCast(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Προσπάθεια επικοινωνίας με τον τοπικό Server...")
            Else
                My.Settings.local = False
            End If
        Catch ex As Exception
            My.Settings.local = False
        End Try


        If My.Settings.local = True Then
            DirectCast(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Προσπάθεια επικοινωνίας με τον τοπικό Server...")
        End If

        If My.Settings.local = False Then
            DirectCast(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Προσπάθεια επικοινωνίας με τον απομακρυσμένο Server...")
            ' The test is on the encrypted setting. An empty RemoteDataSource keeps the local
            ' DataSource even in remote mode.
            If My.Settings.RemoteDataSource <> "" Then
                DataSource = Decrypt(My.Settings.RemoteDataSource, "ENCRYPTION_KEY_PLACEHOLDER")
            End If
        End If

        LookUpDatabase()

        If UserID <> "DatabaseLogin" Then
            ' If missing, this creates the DatabaseLogin server login and its database user, then
            ' puts that user in both deny-data roles. Any ] in InitialCatalog is doubled so the
            ' bracketed name stays valid.
            Dim DatabaseFullRightsSQLText As String = "If NOT EXISTS(SELECT name FROM master.sys.server_principals WHERE name = 'DatabaseLogin') CREATE LOGIN DatabaseLogin " &
                    " WITH  Password = 'DATABASE_LOGIN_PASSWORD_PLACEHOLDER', " &
                    " DEFAULT_DATABASE = [" & Replace(InitialCatalog, "]", "]]") & "], " &
                    "DEFAULT_LANGUAGE = us_english, " &
                    "CHECK_POLICY = OFF, " &
                    "CHECK_EXPIRATION = OFF " &
                        "If NOT EXISTS(SELECT * FROM sys.database_principals WHERE name = N'DatabaseLogin') " &
                    "create user DatabaseLogin from login DatabaseLogin;" &
                    " exec sp_addrolemember 'db_denydatareader', 'DatabaseLogin';" &
                    " exec sp_addrolemember 'db_denydatawriter', 'DatabaseLogin';"
            RunSqlAccessR(DatabaseFullRightsSQLText, -10, 0)
        End If

        Dim DatabasePath1 As String = Decrypt(My.Settings.DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER")
        Dim ServerPassword1 As String = Decrypt(My.Settings.ServerPassword, "ENCRYPTION_KEY_PLACEHOLDER")
        Dim ServerUserName1 As String = Decrypt(My.Settings.ServerUserName, "ENCRYPTION_KEY_PLACEHOLDER")

        DirectCast(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Έλεγχος για ενημερώσεις...")

        ' The update check runs while the remote connection is open. A true result from
        ' CheckForUpdate ends the process before the local copy starts.
        ConnectToRemoteServer()
        Dim myInstall As New AutoUpdate()
        If myInstall.CheckForUpdate(CommandLine) Then End

        If My.Settings.local Then
            ' Only in local mode is the program copied to the local server and remote data fetched
            ' in the background. EndConnectToRemoteServer runs whether or not this happens.
            myInstall.CopyThisToLocalServer()
            bwFetchFromRemoteServerToLocal.RunWorkerAsync()
        End If

        EndConnectToRemoteServer()

        '******************************************************************************************

        Dim macCodePage As Object
        ' Reads the machine's MACCP code page from the registry. The value 65001 appears when the
        ' UTF-8 beta option named in the message is on, and this check only shows a message.
        Using key As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\Nls\CodePage")
            macCodePage = key.GetValue("MACCP")
        End Using
        If macCodePage = "65001" Then
            MsgBox("Λάθος Ρύθμιση. Η ρύθμιση Beta: Use Unicode UTF-8 for worldwide language support δεν πρέπει να είναι ενεργοποιημένη." + vbNewLine + "Η εφαρμογή δεν μπορεί να συνεχίσει γιατί υπάρχει η πιθανότητα να δημιουργήσει μη αναστρέψιμα προβλήματα στη λειτουργία του προγράμματος.", , " Κρίσιμο Σφάλμα! Λάθος Ρύθμιση")
        End If

        Dim systemLanguage As Object
        Using key As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\Nls\Language")
            systemLanguage = key.GetValue("Default")
        End Using

        ' Unlike the code-page check, a Default language other than 0408 ends the application
        ' after the message.
        If systemLanguage <> "0408" Then
            MsgBox("Λάθος System Locale. Η ρύθμιση System Locale των Windows πρέπει να είναι Greek." + vbNewLine + "Η εφαρμογή δεν μπορεί να συνεχίσει γιατί υπάρχει η πιθανότητα να δημιουργήσει μη αναστρέψιμα προβλήματα στη λειτουργία του προγράμματος.", , " Κρίσιμο Σφάλμα! Λάθος System Locale")
            End
        End If

        'έλεγξε αν υπάρχουν ανεπιθύμητες αλλαγές στη βάση δεδομένων
        If UserID <> "DatabaseLogin" Then
            DirectCast(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Αλλαγές στη βάση Δεδομένων...")
            ' Schema changes, and the drop-then-create of stored procedures below, run only when
            ' not connected as DatabaseLogin. Dropping first lets each procedure be created again
            ' with its current definition.
            Call AlterDatabase.UpdateSchema()
        End If

        If UserID <> "DatabaseLogin" Then
            DirectCast(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Ενημέρωση Βάσης Δεδομένων...")
            Call CreateStoredProcedures.DropStoredProcedure()
            Call CreateStoredProcedures.CreateStoredProcedure()
        End If

        ' Compares against the SQL Server's clock, not the local PC's, so changing the
        ' workstation's time does not affect this expiry check.
        If GetDateTimeFromSQLServer() > CDate("2026/11/1") Then
            MsgBox("Η περίοδος χρήσης της εφαρμογής έχει λήξει." + vbNewLine + "Παρακαλώ προμηθευτείτε την νέα έκδοση", MsgBoxStyle.Critical, "Κρίσιμο Σφάλμα")
            End
        End If

        AM_Length = Get_AM_Length
        AM_Kanenas = Get_AM_Kanenas

        Dim frmLoginForm As Form = FrmLogin
        ' ShowDialog blocks until the login closes. Its DialogResult and the possibly changed
        ' UserID decide everything below.
        frmLoginForm.ShowDialog()

        Dim Command As String
        Dim ds As DataTable

        If UserID <> "DatabaseLogin" Then
            Command = "SELECT StudentID, AM ,LastName, FirstName, Guardian, Class, OMP FROM Students;"
            ' Students are loaded synchronously because the student-profile menus built below
            ' query them straight away.
            mdCopyTablesToPublicVar.Students_ = RunSqlAccessR(Command, -10, 0)

            If My.Settings.local Then
                ' Absences are copied only in local mode. The other workers always start, and
                ' RunWorkerAsync throws if a worker is already busy.
                bwCopyTableAbsence_.RunWorkerAsync()
            End If

            bwCopyTableStudentChoices_.RunWorkerAsync()
            bwCopyTableTeachers_.RunWorkerAsync()
            bwCopyTableTimeTable_.RunWorkerAsync()
            bwCopytblDeclareTestTable_.RunWorkerAsync()
            bwCopyTableActivities_.RunWorkerAsync()
            bwAutoBackUp.RunWorkerAsync()

            If frmLoginForm.DialogResult = Windows.Forms.DialogResult.OK Then

                bwChangeBackToLocal.RunWorkerAsync()

                ' This busy test also covers workers not started here. If any copy is still
                ' running, every control is disabled and then cmdExit is enabled again, so the
                ' user can still quit while copying continues.
                If bwCopyTableAbsence_.IsBusy Or bwCopyTableSettings_.IsBusy Or bwCopyTableStudentChoices_.IsBusy Or
                    bwCopyTableStudents_.IsBusy Or bwCopyTableTaughtMaterial_.IsBusy Or bwCopyTableTeachers_.IsBusy Or
                    bwCopyTableTimeTable_.IsBusy Or bwCopytblDeclareTestTable_.IsBusy Or bwCopytblUsersTable_.IsBusy Or bwCopyTableActivities_.IsBusy Then
                    For Each ctl As Control In Controls
                        ctl.Enabled = False
                    Next

                    Me.Cursor = Cursors.WaitCursor
                End If

                cmdExit.Enabled = True

                bwSendUsageStatistics.RunWorkerAsync()


                ' The splash is shown again for the menu-building phase and disposed once the
                ' Settings checks are done.
                frmSplash.Show()
                DirectCast(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Ανάγνωση τάξεων...")

                Dim LstYT As List(Of String) = GetYTClasses()
                ' With no classes the whole menu is hidden. Otherwise the menu and all its
                ' existing items are made visible.
                If LstYT.Count = 0 Then
                    msMainMenu_YT.Visible = False
                Else
                    msMainMenu_YT.Visible = True
                    For Each YT As ToolStripItem In msMainMenu_YT.DropDownItems
                        YT.Visible = True
                    Next
                End If

                ' Each class gets three menu entries: class absence, absence justification, and a
                ' student-profile submenu listing that class's students.
                For Each YT_Name As String In LstYT
                    'αυτό είναι για αποχή τμήματος
                    Dim YT As New ToolStripMenuItem With {.Text = YT_Name}
                    AddHandler YT.Click, AddressOf MsMainMenu_YT_ClassAbsence_Item_Clicked
                    msMainMenu_YT_ClassAbsence.DropDownItems.Add(YT)

                    'αυτό είναι για την αιτιολόγηση της αποχής του τμήματος
                    Dim YT1 As New ToolStripMenuItem With {.Text = YT_Name}
                    AddHandler YT1.Click, AddressOf MsMainMenu_YT_JustifyAbsence_Item_Clicked
                    msMainMenu_YT_JustifyAbsence.DropDownItems.Add(YT1)

                    'αυτό είναι για το προφίλ του μαθητή
                    Dim YT2 As New ToolStripMenuItem With {.Text = YT_Name}
                    msMainMenu_YT_StudentProfile.DropDownItems.Add(YT2)

                    ' Like treats YT_Name as a pattern, so a class name with no *, ?, # or [
                    ' matches only itself. Students are ordered by last name, first name, then AM.
                    ' The text reads as AM, last name and first name, and the Tag carries
                    ' StudentID for the click handler.
                    Dim studentsC = From s In Students_ Where s.Field(Of String)("Class") Like YT_Name Order By s("LastName"), s("FirstName"), s("AM") Select StudentID = s("StudentID"), FullName = s("AM") & " " & s("LastName") & " " & s("FirstName")
                    For Each student In studentsC
                        Dim YT_part As New ToolStripMenuItem With {.Text = student.FullName, .Tag = student.StudentID}
                        AddHandler YT_part.Click, AddressOf MsMainMenu_YT_StudentProfile_Class_Item_Clicked
                        YT2.DropDownItems.Add(YT_part)
                    Next

                Next

                Command = "SELECT EnableFaultReport FROM Settings"
                ds = RunSqlAccessR(Command, -10, 0)
                cmdFaultReport.Visible = False
                ' A NULL EnableFaultReport keeps the button hidden. Only a value that converts to
                ' True shows it.
                If Not IsDBNull(ds.Rows(0)("EnableFaultReport")) Then
                    If CBool(ds.Rows(0)("EnableFaultReport")) Then cmdFaultReport.Visible = True
                End If
                'αν δεν είναι ορατό το Fault Report πρέπει να προχωρήσουμε το κουμπί cmdtimetable πιο αριστερά
                If cmdFaultReport.Visible = False Then
                    ' Closes the 74-pixel gap left by the hidden fault-report button. Because this
                    ' runs once per load, the shift is not repeated.
                    cmdTimeTable.Left = cmdTimeTable.Left - 74
                End If


                Command = "SELECT EnableStudentShortLeave FROM Settings"
                ds = RunSqlAccessR(Command, -10, 0)
                btnStudentSmallLeave.Visible = False
                If Not IsDBNull(ds.Rows(0)("EnableStudentShortLeave")) Then
                    If CBool(ds.Rows(0)("EnableStudentShortLeave")) Then btnStudentSmallLeave.Visible = True
                End If

                'αν δεν είναι ορατό το κουμπί της ειδικής αγωγής ελέγχουμε τι θα σβήσει
                If btnSpecialNeeds.Visible = False Then
                    Command = "SELECT AllowUsersToViewSpecialNeeds FROM Settings"
                    ds = RunSqlAccessR(Command, -10, 0)
                    If Not IsDBNull(ds.Rows(0)("AllowUsersToViewSpecialNeeds")) Then
                        If CBool(ds.Rows(0)("AllowUsersToViewSpecialNeeds")) Then btnSpecialNeeds.Visible = True
                    End If
                End If

                frmSplash.Dispose()

            End If


            'επίβλεψη εξετάσεων
            Command = "SELECT SEW FROM Settings"
            ds = RunSqlAccessR(Command, -10, 0)
            Dim OverseeTestsEnabled As Boolean = True
            ' A NULL SEW leaves exam supervision enabled. Any non-NULL value other than 1 disables
            ' it.
            If Not IsDBNull(ds.Rows(0)("SEW")) Then
                If Not ds.Rows(0)("SEW") = 1 Then
                    OverseeTestsEnabled = False
                End If
            End If
            If OverseeTestsEnabled And Not IsNothing(TimeTable_) Then
                Dim dailyPeriods As Int32 = DecideOrario(GetDateTimeFromSQLServer())
                Dim Location As String = ""
                Dim showingOwner As Boolean = True
                GetOwnerOrLocation(Location, showingOwner)
                Dim hr As Int32 = FrmLogin.CalcPeriod()
                ' The room reminder applies only when the location is shown rather than the owner,
                ' the room is known, and the current period is strictly between 0 and
                ' dailyPeriods. With 7 daily periods, hr must be 1 to 6.
                If Not showingOwner And Location <> "" And hr > 0 And hr < dailyPeriods Then
                    Dim DayName As String = GetDayNameByDate(GetDateTimeFromSQLServer())
                    ' Today's lessons in this room after the current period. The message shows when
                    ' there are none.
                    Dim RemainingPeriods = From TimeTable In TimeTable_ Where TimeTable("Day") = DayName AndAlso TimeTable("Room") = Location AndAlso TimeTable("Period") > hr Select Period = TimeTable("Period"), TeacherName = TimeTable("TeacherName"), Subject = TimeTable("Subject"), TmSynd = TimeTable("TmSynd")
                    If RemainingPeriods.Count = 0 Then
                        MsgBox("Σύμφωνα με το ωρολόγιο πρόγραμμα του σχολείου, η συγκεκριμένη αίθουσα δεν θα χρησιμοποιηθεί ξανά για σήμερα." + vbNewLine + vbNewLine + "Σας παρακαλώ όπως με την αποχώρησή σας κλείσετε όλες τις ηλεκτρονικές συσκευές που υπάρχουν στην αίθουσα (Η/Υ, Βιντεοπροβολέα, Κλιματιστικό κ.λπ.)", MsgBoxStyle.Information, "Κλείσιμο ηλεκτρονικών συσκευών")
                    End If
                End If
            End If

            Command = "SELECT UsersID, userPassword FROM tblUsers where ver=1"
            ds = RunSqlAccessR(Command, -10, 0)
            For Each dR As DataRow In ds.Rows
                ' Each password is re-stored as Encrypt of itself keyed by itself, with quotes
                ' doubled for the SQL literal. Setting Ver to 2 means a row is converted only
                ' once. Reassigning ds does not disturb the loop, because ds.Rows was read when
                ' the loop began.
                Command = "UPDATE tblUsers SET userPassword = '" & Replace(Encrypt(dR.Item("userPassword"), dR.Item("userPassword")), "'", "''") & "', Ver = 2 WHERE UsersID = " & dR.Item("UsersID")
                ds = RunSqlAccessR(Command, -10, 0)

            Next

            'START 2020/11/17
            Command = "SELECT AllowManageOfCovidTests FROM Settings"
            ds = RunSqlAccessR(Command, -10, 0)

            Dim isvisible As Boolean = False
            ' A NULL AllowManageOfCovidTests counts as false. The extra-duty check below can still
            ' make the menu visible.
            If Not IsDBNull(ds.Rows(0)("AllowManageOfCovidTests")) Then
                If CBool(ds.Rows(0)("AllowManageOfCovidTests")) Then
                    isvisible = True
                End If
            End If

            '11/1/2021
            If isvisible = False Then
                ' Only this teacher's approved extra duties are read, with any quotes in
                ' TeacherName doubled.
                Command = "SELECT * FROM tblExtraDuties WHERE dtApproved = 1 And dtTeacherName='" & Replace(TeacherName, "'", "''") & "';"
                ds = RunSqlAccessR(Command, -10, 0)
                Dim isDayCounsel As Boolean = False
                If ds.Rows.Count > 0 Then
                    Dim tasks As IEnumerable(Of Object) = From dt In ds Select dt("dtType") Distinct
                    ' The menu is also shown when any of the teacher's approved duties has dtType
                    ' 15.
                    If tasks.Contains(15) Then
                        isDayCounsel = True
                    End If
                End If
                If isDayCounsel Then isvisible = True
            End If
            '11/1/2021
            If isvisible Then
                msMainMenu_COVID.Visible = True
            Else
                ' When the COVID menu is hidden, the two contact-search entries are hidden with
                ' it.
                msMainMenu_COVID.Visible = False
                msMainMenu_Search_StudentContacts.Visible = False
                msMainMenu_Search_TeacherContacts.Visible = False
            End If
        End If

        'END 2020/11/17
        If GetDateTimeFromSQLServer > CDate("2024/01/21") Then
            Label1.Visible = False
        End If

        ' Deletes Absence_Delay rows whose offence link no longer exists in tblOffences_Students.
        ' By SQL NOT IN rules, one NULL tblOffences_StudentsID in the subquery makes the test
        ' false for every row, so nothing is deleted.
        Command = "DELETE FROM Absence_Delay WHERE tblOffences_StudentsID NOT IN (SELECT tblOffences_StudentsID FROM tblOffences_Students)"
        RunSqlAccessR(Command, -10, 0)

        ' The idle timer, once the login has switched UserID to the SQL login it checks.
        Form1_Load(sender, e)
    End Sub

End Class
