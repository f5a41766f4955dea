Imports Xunit

''' <summary>
''' frmMain behind its expiry check: a frmMain that is created but not shown, with a user logged in
''' as FrmLogin leaves it. Its menu items and buttons open their forms with the arguments they pass;
''' its workers fill the in-memory tables and, once all are done, show the reminders; log out and exit
''' clear the session; the idle timer and its warning close an idle session.
''' </summary>
Public Class MainWindowTests
    Private Const AdminUser As String = "mw_admin"
    Private Const StudentAM As Integer = 8301
    Private Const StudentClass As String = "Β91"

    ''' <summary>The administrator logged in, a student of a class with a choice, the tables loaded.</summary>
    Private Shared Function AdminMain() As Melvirel.frmMain
        MainFixture.LogIn(AdminUser, "Διαχεριστής", "Συστήματος", "00000", 0)
        TestHost.Sql("DELETE FROM StudentChoices WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM=@p0)", StudentAM)
        TestHost.Sql("DELETE FROM Students WHERE AM=@p0", StudentAM)
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Guardian, Class, OMP) VALUES (@p0, N'Μενελάου', N'Ιωάννα', N'', @p1, N'')", StudentAM, StudentClass)
        Dim id = TestHost.Sql("SELECT StudentID FROM Students WHERE AM=@p0", StudentAM).Rows(0)("StudentID")
        TestHost.Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, @p1)", id, StudentClass)
        MainFixture.LoadTables()
        Return New Melvirel.frmMain
    End Function

    ''' <summary>Clicks and returns the one form of the given type that the click opened.</summary>
    Private Shared Function OpensForm(target As Object, formType As String) As Form
        Dim forms = MainFixture.Opened(Sub() MainFixture.Click(target))
        Dim names = String.Join(", ", forms.Select(Function(f) f.GetType().Name))
        Dim found = forms.Where(Function(f) f.GetType().Name = formType).ToList()
        Assert.True(found.Count = 1, CStr(If(TypeOf target Is Control, DirectCast(target, Control).Name, DirectCast(target, ToolStripItem).Name)) & " opened [" & names & "], not " & formType)
        Return found(0)
    End Function

    ''' <summary>
    ''' The workers that FrmMain_Load (and, for TaughtMaterial, the login) starts fill the in-memory tables;
    ''' when the last one ends the window is enabled again and the teacher is reminded of yesterday's
    ''' lessons that have no absences and no taught material entered.
    ''' </summary>
    <Fact>
    Public Sub BackgroundCopiesFillTablesThenRemind()
        ' The reminders cover every lesson of the catalog, so it holds only this test's rows.
        Using TestHost.OwnCatalog()
            Const Teacher As String = "Μαυρίδης Πέτρος"
            Const NoAbsences As String = "Απουσίες: Υπάρχει το ενδεχόμενο να μην έχετε καταχωρίσει απουσίες"
            Const NoMaterial As String = "Ύλη: Υπάρχει το ενδεχόμενο να μην έχετε καταχωρίσει ύλη"
            MainFixture.LogIn("mw_mavridis", "Πέτρος", "Μαυρίδης", "MW7001", 5)
            Dim today As Date = Melvirel.MyModule.GetDateTimeFromSQLServer().Date
            Dim yesterday As Date = today.AddDays(-1)
            TestHost.Sql("DELETE FROM StudentChoices WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM=@p0)", StudentAM + 1)
            TestHost.Sql("DELETE FROM Absence WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM=@p0)", StudentAM + 1)
            TestHost.Sql("DELETE FROM Students WHERE AM=@p0", StudentAM + 1)
            TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Guardian, Class, OMP) VALUES (@p0, N'Λοΐζου', N'Άννα', N'', N'Β92', N'')", StudentAM + 1)
            Dim studentId = CInt(TestHost.Sql("SELECT StudentID FROM Students WHERE AM=@p0", StudentAM + 1).Rows(0)("StudentID"))
            TestHost.Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, N'Β92-Ιστ')", studentId)
            For Each t In {"TaughtMaterial|Teacher", "TimeTable|TeacherName", "tblDeclareTest|tstTeacher", "Activities|ActTeacherName", "AbscentTeachers|FullName"}
                TestHost.Sql("DELETE FROM " & t.Split("|"c)(0) & " WHERE " & t.Split("|"c)(1) & "=@p0", Teacher)
            Next
            TestHost.Sql("INSERT INTO TaughtMaterial (Dte, Period, Content, Teacher, TmSynd, Subject) VALUES (@p0, 2, N'Η Φιλική Εταιρεία', @p1, N'Β92', N'Ιστορία')", today, Teacher)
            TestHost.Sql("INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES (@p0, @p1, 2, N'Ιστορία', N'Β92-Ιστ', N'Α12')", Teacher, Melvirel.MyModule.GetDayNameByDate(yesterday))
            TestHost.Sql("INSERT INTO tblDeclareTest (tstTmSynd, tstSubject, tstTestDate, tstPeriod, tstTeacher) VALUES (N'Β92-Ιστ', N'Ιστορία', @p0, 2, @p1)", today.AddDays(7), Teacher)
            TestHost.Sql("INSERT INTO Activities (ActName, ActTeacherName) VALUES (N'Επίσκεψη στο Μουσείο', @p0)", Teacher)
            ' Yesterday someone entered absences, but not this teacher for the lesson above.
            TestHost.Sql("INSERT INTO Absence (StudentID, AbDate, TmSynd, Subject, Period, Teacher) VALUES (@p0, @p1, N'Β92', N'Μαθηματικά', 5, N'Άλλος Καθηγητής')", studentId, yesterday)
            Dim old = MainFixture.SetSettings("DelayManagement", 0, "ShowMessageForNoAbsence", 1, "ShowMessageForNoTaughtMaterial", 1,
                                              "AutoSMS_Absence1", 0, "AutoSMS_Delay1", 0, "AutoSMS_AbsenceDay", 0)
            Dim main As Melvirel.frmMain = Nothing
            Try
                Melvirel.My.MySettings.Default.local = True
                ' What the login and FrmMain_Load have already read before the workers start.
                Melvirel.mdCopyTablesToPublicVar.CopytblUsersTable_()
                Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
                Melvirel.mdCopyTablesToPublicVar.CopyTableStudents_()
                main = New Melvirel.frmMain
                For Each ctl As Control In main.Controls
                    ctl.Enabled = False
                Next
                ClearCopies()
                main.bwCopyTableTaughtMaterial_.RunWorkerAsync()
                main.bwCopyTableAbsence_.RunWorkerAsync()
                main.bwCopyTableStudentChoices_.RunWorkerAsync()
                main.bwCopyTableTeachers_.RunWorkerAsync()
                main.bwCopyTableTimeTable_.RunWorkerAsync()
                main.bwCopytblDeclareTestTable_.RunWorkerAsync()
                main.bwCopyTableActivities_.RunWorkerAsync()
                Dim reminded = Function(start As String)
                                   SyncLock TestHost.Messages
                                       Return TestHost.Messages.Exists(Function(m) m.StartsWith(start))
                                   End SyncLock
                               End Function
                Assert.True(WaitFor(Function() main.cmdAbsence.Enabled AndAlso reminded(NoAbsences) AndAlso reminded(NoMaterial)), "reminders: " & String.Join(" | ", TestHost.Messages))
                Assert.Contains(Melvirel.mdCopyTablesToPublicVar.TaughtMaterial_.Rows.Cast(Of DataRow), Function(r) CStr(r("Content")) = "Η Φιλική Εταιρεία")
                Assert.Contains(Melvirel.mdCopyTablesToPublicVar.Absence_.Rows.Cast(Of DataRow), Function(r) CInt(r("StudentID")) = studentId)
                Assert.Contains(Melvirel.mdCopyTablesToPublicVar.StudentChoices_.Rows.Cast(Of DataRow), Function(r) CStr(r("Choice")) = "Β92-Ιστ")
                Assert.Contains(Melvirel.mdCopyTablesToPublicVar.Teachers_.Rows.Cast(Of DataRow), Function(r) CStr(r("FullName")) = Teacher)
                Assert.Contains(Melvirel.mdCopyTablesToPublicVar.TimeTable_.Rows.Cast(Of DataRow), Function(r) CStr(r("TeacherName")) = Teacher)
                Assert.Contains(Melvirel.mdCopyTablesToPublicVar.tblDeclareTest_.Rows.Cast(Of DataRow), Function(r) CStr(r("tstTeacher")) = Teacher)
                Assert.Contains(Melvirel.mdCopyTablesToPublicVar.Activities_.Rows.Cast(Of DataRow), Function(r) CStr(r("ActName")) = "Επίσκεψη στο Μουσείο")
                Assert.All(main.Controls.Cast(Of Control), Sub(c) Assert.True(c.Enabled, c.Name))
            Finally
                MainFixture.RestoreSettings(old)
                If main IsNot Nothing Then main.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' "Έξοδος" clears this PC's session (the user's xGUID) and closes the window; "Αποσύνδεση"
    ''' does the same and starts Melvirel.exe again for the next user.
    ''' </summary>
    <Fact>
    Public Sub LogOutAndExitClearTheSession()
        MainFixture.LogIn("mw_exit", "Ελένη", "Χριστοδούλου", "MW7002", 5)
        Dim main As New Melvirel.frmMain
        Dim restarts = MainFixture.Restarts(Sub() MainFixture.Click(main.cmdExit), 3)
        Assert.Equal("", CStr(TestHost.Sql("SELECT xGUID FROM tblUsers WHERE UserName=N'mw_exit'").Rows(0)("xGUID")))
        Assert.True(main.IsDisposed)
        Assert.Empty(restarts)

        MainFixture.LogIn("mw_logout", "Νίκος", "Χαραλάμπους", "MW7003", 5)
        main = New Melvirel.frmMain
        restarts = MainFixture.Restarts(Sub() MainFixture.Click(main.cmdLogOut))
        Assert.Equal("", CStr(TestHost.Sql("SELECT xGUID FROM tblUsers WHERE UserName=N'mw_logout'").Rows(0)("xGUID")))
        Assert.True(main.IsDisposed)
        Assert.Single(restarts)
    End Sub

    ''' <summary>
    ''' With the SQL login of a logged-in user the idle timer runs with Settings.TimeOut. Each tick
    ''' asks user32's GetLastInputInfo (the stand-in reads the X server's idle time; nothing types
    ''' into the tests' Xvfb) how long the user has been idle: within the time-out nothing happens;
    ''' past it the warning opens, "Συνέχεια Εργασίας" (Cancel) keeps the session and the end of its
    ''' count-down closes the window.
    ''' </summary>
    <Fact>
    Public Sub IdleTimerAndAutoClose()
        MainFixture.LogIn("mw_idle", "Άντρη", "Κυριάκου", "MW7004", 5)
        If TestHost.Sql("SELECT COUNT(*) AS n FROM master.sys.server_principals WHERE name = N'sqllogin'").Rows(0)("n") = 0 Then
            TestHost.Sql("CREATE LOGIN sqllogin WITH PASSWORD = 'SqlLogin-Pass1', CHECK_POLICY = OFF")
        End If
        If TestHost.Sql("SELECT COUNT(*) AS n FROM sys.database_principals WHERE name = N'sqllogin'").Rows(0)("n") = 0 Then
            TestHost.Sql("CREATE USER sqllogin FROM LOGIN sqllogin; EXEC sp_addrolemember 'db_owner', 'sqllogin'")
        End If
        ' Ten hours: longer than the tests' display has been idle.
        Dim old = MainFixture.SetSettings("TimeOut", 600)
        Dim main As New Melvirel.frmMain
        Dim tick As Action = Sub() CallPrivate(main, "Timer1_Tick", main.Timer1, EventArgs.Empty)
        ' A window's first showing on the display may count as input there: the idle branches wait
        ' until the display has been idle for over a second.
        Dim idle = Function()
                       Dim info As New Melvirel.frmMain.LASTINPUTINFO With {.cbSize = 8}
                       Return Melvirel.frmMain.GetLastInputInfo(info) AndAlso Environment.TickCount - info.dwTime > 1500
                   End Function
        Try
            Melvirel.MyModule.UserID = "sqllogin"
            Melvirel.MyModule.Password = "SqlLogin-Pass1"
            CallPrivate(main, "Form1_Load", main, EventArgs.Empty)
            Assert.True(main.Timer1.Enabled)
            Assert.Equal(1000, main.Timer1.Interval)
            Assert.Equal(600 * 60, CInt(Field(main, "TimeOutSeconds")))
            main.Timer1.Stop()
            Assert.Empty(MainFixture.Opened(tick))
            Assert.False(main.IsDisposed)

            ' No time-out: the display's idle time is past it.
            TestHost.Sql("UPDATE Settings SET TimeOut=0")
            CallPrivate(main, "Form1_Load", main, EventArgs.Empty)
            main.Timer1.Stop()
            Assert.True(WaitFor(idle, 20))
            Dim shown = MainFixture.Opened(tick, Sub(f) f.BeginInvoke(Sub() CType(f, Melvirel.frmAutoClose).cmdContinue.PerformClick()))
            Assert.IsType(Of Melvirel.frmAutoClose)(Assert.Single(shown))
            Assert.False(main.IsDisposed)
            Assert.True(main.Timer1.Enabled)
            main.Timer1.Stop()

            ' The count-down's last second passes with no answer.
            Assert.True(WaitFor(idle, 20))
            Dim sw = Stopwatch.StartNew()
            shown = MainFixture.Opened(tick, Sub(f) f.BeginInvoke(Sub() CType(f, Melvirel.frmAutoClose).CountDownSeconds = 1))
            Assert.IsType(Of Melvirel.frmAutoClose)(Assert.Single(shown))
            Assert.InRange(sw.Elapsed.TotalSeconds, 0.5, 30)
            Assert.True(main.IsDisposed)
        Finally
            TestHost.Prepare()
            MainFixture.RestoreSettings(old)
            main.Dispose()
        End Try
    End Sub

    ''' <summary>The tables the workers fill, emptied so that each is seen filled by its worker.</summary>
    Private Shared Sub ClearCopies()
        Melvirel.mdCopyTablesToPublicVar.TaughtMaterial_ = Nothing
        Melvirel.mdCopyTablesToPublicVar.Absence_ = Nothing
        Melvirel.mdCopyTablesToPublicVar.StudentChoices_ = Nothing
        Melvirel.mdCopyTablesToPublicVar.Teachers_ = Nothing
        Melvirel.mdCopyTablesToPublicVar.TimeTable_ = Nothing
        Melvirel.mdCopyTablesToPublicVar.tblDeclareTest_ = Nothing
        Melvirel.mdCopyTablesToPublicVar.Activities_ = Nothing
    End Sub

    <Fact>
    Public Sub MenuItemsOpenTheirForms()
        ' The forms read whatever the catalog holds, so it holds only this test's rows.
        Using TestHost.OwnCatalog()
            Dim main = AdminMain()
            Dim old = MainFixture.SetSettings("TimeOut", 7)
            Try
                ' The class menus are built at start-up, one item per class of the user, and pass the
                ' item's class (or its student) to their forms.
                Dim item As New ToolStripMenuItem With {.Text = StudentClass}
                Dim classTotals = MainFixture.Opened(Sub() CallPrivate(main, "MsMainMenu_YT_ClassAbsence_Item_Clicked", item, EventArgs.Empty)).OfType(Of Melvirel.frmClassTotals).Single()
                Assert.Equal(StudentClass, classTotals.lblClass.Text)
                Dim justify = MainFixture.Opened(Sub() CallPrivate(main, "MsMainMenu_YT_JustifyAbsence_Item_Clicked", item, EventArgs.Empty)).OfType(Of Melvirel.frmAbsenceJustify).Single()
                Assert.Equal(StudentClass, justify.YTClass)
                Dim studentId = CInt(TestHost.Sql("SELECT StudentID FROM Students WHERE AM=@p0", StudentAM).Rows(0)("StudentID"))
                Dim studentItem As New ToolStripMenuItem With {.Text = StudentAM & " Μενελάου Ιωάννα", .Tag = studentId}
                Dim profile = MainFixture.Opened(Sub() CallPrivate(main, "MsMainMenu_YT_StudentProfile_Class_Item_Clicked", studentItem, EventArgs.Empty)).OfType(Of Melvirel.frmStudentProfile).Single()
                Assert.Equal(studentId, CInt(profile.StudentID))

                ' Each item of the menus and the form it opens; the Help links, log out/exit and the
                ' backups have their own tests.
                Dim expected As New Dictionary(Of String, String) From {
                    {"msMainMenu_Print_Print5x", "frmTotals"},
                    {"msMainMenu_Print_ClassAbsence_Class", "frmPrintClassAbsenceSheet"},
                    {"msMainMenu_Print_ClassAbsence_Teacher", "frmPrintClassAbsenceSheet"},
                    {"MsMainMenu_Print_TmSyndCatalog", "frmPrintClassPhotoCatalog"},
                    {"msMainMenu_Print_PhotoCatalog", "frmPrintClassPhotoCatalog"},
                    {"msMainMenu_Print_StudentTimeTable", "frmPrintStudentTimeTable"},
                    {"msMainMenu_Print_TeacherTimeTable", "frmPrintTeacherTimeTable"},
                    {"msMainMenu_Print_RoomTimeTable", "frmPrintRoomTimeTable"},
                    {"msMainMenu_Print_DailyAbsenceReport", "frmDailyAbsenceReport"},
                    {"msMainMenu_Search_Student", "FrmTTStudents"},
                    {"msMainMenu_Search_Teacher", "frmTTTeacher"},
                    {"msMainMenu_Search_Room", "frmTTRooms"},
                    {"msMainMenu_Search_SpecialDuties", "FrmViewEditSpecialDuties"},
                    {"msMainMenu_Search_StudentTeacher", "frmSearchTeacher"},
                    {"msMainMenu_Search_StudentContacts", "frmSearchStudentContacts"},
                    {"msMainMenu_Search_TeacherContacts", "frmSearchTeacherContacts"},
                    {"msMainMenu_Substitutes_Create", "FrmSubstitutes"},
                    {"msMainMenu_Substitutes_View", "FrmSubstitutes"},
                    {"msMainMenu_Substitutes_My", "frmSubTotals"},
                    {"msMainMenu_Help_About", "frmAbout"},
                    {"msMainMenu_Admin_Students", "frmStudents"},
                    {"msMainMenu_Admin_Choices", "FrmStudentChoices"},
                    {"msMainMenu_Admin_AdminSettings_UsersAndSettings", "frmSettings"},
                    {"msMainMenu_Admin_AdminSettings_ViewEditAbsence", "frmViewDeleteAbsence"},
                    {"msMainMenu_Admin_AdminSettings_OrphanEntries", "FrmOrphanEntries"},
                    {"msMainMenu_Admin_AdminSettings_DeleteNonStudents", "frmRemoveNonTeachers"},
                    {"msMainMenu_Admin_AdminSettings_EditStudentSynd", "frmEditStudentsSynd"},
                    {"msMainMenu_Admin_AdminSettings_ExportSynd2Excel", "frmShowSynd"},
                    {"msMainMenu_Admin_AdminSettings_OrphanTmSynd", "frmOrphanTests"},
                    {"msMainMenu_Admin_AdminSettings_GeneralSettings", "FrmGeneralSettings"},
                    {"msMainMenu_Admin_AdminSettings_EditSyudentUsers", "frmStudentUsers_CreateCodes"},
                    {"msMainMenu_Admin_AdminSettings_StudentAccessSettings", "FrmStudentAccessSettings"},
                    {"msMainMenu_Admin_AdminSettings_IncompleteTimeTable", "frmIncompleteTimeTable"},
                    {"msMainMenu_Admin_ViewEditSpecialDuties", "FrmViewEditSpecialDuties"},
                    {"msMainMenu_Admin_ViewAlternateChanges", "frmViewAlternateChanges"},
                    {"msMainMenu_Admin_TeachersVisits", "FrmTeacherVisitHours"},
                    {"msMainMenu_Admin_CustomImport", "frmCustomDataImport"},
                    {"msMainMenu_Admin_Xronodiagramma", "frmXronodiagramma"},
                    {"msMainMenu_PO_EnterData", "frmPaidagogikesOmades"},
                    {"msMainMenu_PO_ViewData", "FrmPaidagogikesOmadesOverview"},
                    {"msMainMenu_Offense_New", "Frmoffense"},
                    {"msMainMenu_Offense_Open", "frmViewEditOffences"},
                    {"msMainMenu_Offense_History", "FrmViewStudentPunishments"},
                    {"msMainMenu_SMS_Send", "frmSMS"},
                    {"msMainMenu_SMS_Settings_ProviderSettings", "frmSMSsettings"},
                    {"msMainMenu_SMS_Settings_EditPhoneNumbers", "frmEditPhoneNumbers"},
                    {"msMainMenu_SMS_Settings_EditGroups", "frmEditSMSGroups"},
                    {"msMainMenu_SMS_Sent", "frmSentSMS"},
                    {"msMainMenu_YT_Delay", "FrmAbsence_Delay"},
                    {"msMainMenu_YT_OffenceAssign", "frmOffence_Assign"},
                    {"msMainMenu_COVID_ManageTests", "frmCovid_Test"},
                    {"msMainMenu_COVID_CheckTests", "frmCovid_Test_Investigate"},
                    {"msMainMenu_COVID_KrousmataEpafes", "frmKrousmaEpafi"},
                    {"cmdAbsence", "FrmAbsence"},
                    {"cmdTimeTable", "frmTimeTable"},
                    {"cmdSettings", "frmPersonalSettings"},
                    {"cmdTotals", "frmTotals"},
                    {"cmdReports", "frmReport"},
                    {"cmdYlh", "frmYlh"},
                    {"cmdDeclareTest", "frmDeclareTest"},
                    {"cmdActivities", "FrmActivities"},
                    {"cmdFaultReport", "FrmFaultReport"},
                    {"cmdExams", "FrmExams"},
                    {"cmdRegistration", "frmRegistration_RegisterStudent"},
                    {"cmdExcusePermit", "FrmExcusePermit"},
                    {"btnClubs", "frmClubs"},
                    {"btnStudentSmallLeave", "frmStudentSmallLeave"},
                    {"btnSpecialNeeds", "frmStudentSpecialNeeds"},
                    {"lblSchoolName", "frmSettings"}}
                Dim opened As New Dictionary(Of String, Form)
                For Each kv In expected
                    Dim target As Object = main.Controls.Find(kv.Key, True).FirstOrDefault()
                    If target Is Nothing Then target = main.GetType().GetField("_" & kv.Key, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(main)
                    ' As administrator the offence history and assignment ask whether to show only the
                    ' classes of the user's duties: "No" shows them all.
                    If kv.Key.EndsWith("Offense_History") Or kv.Key.EndsWith("OffenceAssign") Then TestHost.Answers.Enqueue(DialogResult.No)
                    opened(kv.Key) = OpensForm(target, kv.Value)
                Next

                ' The arguments each item passes to its form.
                Assert.Equal(1, CType(opened("msMainMenu_Print_ClassAbsence_Class"), Melvirel.frmPrintClassAbsenceSheet).ClassTeacher)
                Assert.Equal(2, CType(opened("msMainMenu_Print_ClassAbsence_Teacher"), Melvirel.frmPrintClassAbsenceSheet).ClassTeacher)
                Assert.Equal("1", CStr(Field(opened("MsMainMenu_Print_TmSyndCatalog"), "PrintCatalogue")))
                Assert.Equal("-1", CStr(Field(opened("msMainMenu_Print_PhotoCatalog"), "PrintCatalogue")))
                Assert.Equal("-1", CStr(Field(opened("msMainMenu_Offense_New"), "OffenceID")))
                Assert.True(CType(opened("msMainMenu_Substitutes_My"), Melvirel.frmSubTotals).ShowOnlyMe)
                Dim view = CType(opened("msMainMenu_Substitutes_View"), Melvirel.FrmSubstitutes)
                Assert.False(view.dgvAbscent.Enabled)
                Assert.True(CType(opened("msMainMenu_Substitutes_Create"), Melvirel.FrmSubstitutes).dgvAbscent.Enabled)
                Dim totals = CType(opened("msMainMenu_Print_Print5x"), Melvirel.frmTotals)
                Assert.True(totals.chkClass.Checked)
                Assert.True(totals.rb5x.Checked)
                Assert.Equal("Print All", CStr(totals.Tag))
                Assert.True(CBool(Field(opened("cmdActivities"), "allowEdit")))
                ' The personal settings come prefilled with the user's own row; the position cannot be changed.
                Dim personal = CType(opened("cmdSettings"), Melvirel.frmPersonalSettings)
                Assert.Equal(AdminUser, personal.txtUserName.Text)
                Assert.Equal("00000", personal.txtUserPMP.Text)
                Assert.Equal(0, CInt(personal.cmbPosition.SelectedValue))
                Assert.False(personal.cmbPosition.Enabled)
                ' The general settings may change the idle time-out, which is read again when they close.
                Assert.Equal(7 * 60, CInt(Field(main, "TimeOutSeconds")))

            Finally
                MainFixture.RestoreSettings(old)
                main.Dispose()
            End Try
        End Using
    End Sub
End Class
