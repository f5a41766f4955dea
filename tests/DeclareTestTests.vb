Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' frmDeclareTest and frmDeclareTestConfirmationDialog: the mathematics teacher of class Α6
''' (DeclareTestFixture) declares a test on a lesson of hers, with the colours that show the pupils'
''' other tests, the limits and conflicts that refuse a declaration, and MyModule.StudentsWhoHaveTest.
''' </summary>
Public Class DeclareTestTests
    ''' <summary>A co-teaching group that pupil 6302 of Α6 chose.</summary>
    Private Const Group As String = "Α6-Γαλλικά"

    ''' <summary>The first Monday after today: the first Monday row the form offers (mathematics, 2nd period).</summary>
    Private Shared Function NextMonday() As Date
        Dim d = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date.AddDays(1)
        While d.DayOfWeek <> DayOfWeek.Monday
            d = d.AddDays(1)
        End While
        Return d
    End Function

    ''' <summary>DeclareTestFixture, less the tests other tests leave without a class, date or period, which the program never writes.</summary>
    Private Shared Sub Seed()
        DeclareTestFixture.Seed()
        TestHost.Sql("DELETE FROM tblDeclareTest WHERE tstTmSynd IS NULL OR tstTestDate IS NULL OR tstPeriod IS NULL")
        Global.Melvirel.mdCopyTablesToPublicVar.CopytblDeclareTestTable_()
    End Sub

    Private Shared Sub AddTest(tmSynd As String, subject As String, teacher As String, d As Date, period As Integer)
        TestHost.Sql("INSERT INTO tblDeclareTest (tstTmSynd, tstSubject, tstTestDate, tstDecDate, tstPeriod, tstTeacher, tstWarned, tstWarnedTestsHash, tstActWarned, TestType, TestIncludeInReports) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, 0, N'0', 0, 1, 1)", tmSynd, subject, d, d.AddDays(-7), period, teacher)
        Global.Melvirel.mdCopyTablesToPublicVar.CopytblDeclareTestTable_()
    End Sub

    Private Shared Sub ChooseGroup(am As Integer)
        TestHost.Sql("DELETE FROM StudentChoices WHERE Choice=@p0", Group)
        TestHost.Sql("DELETE FROM tblDeclareTest WHERE tstTmSynd=@p0", Group)
        TestHost.Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, @p1)", StudentId(am), Group)
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudentChoices_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopytblDeclareTestTable_()
    End Sub

    Private Shared Function MondayRow(f As Global.Melvirel.frmDeclareTest) As DataGridViewRow
        Return f.dgvAllOrAvailableDates.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("Μέρα").Value) = "Δευτέρα")
    End Function

    Private Shared Function PupilRow(f As Global.Melvirel.frmDeclareTest, am As Integer) As DataGridViewRow
        Return f.dgvStudents.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("AM").Value) = am)
    End Function

    ''' <summary>Each pupil's colour in the given column (the first keeps a test's mark under an activity's).</summary>
    Private Shared Function Colours(f As Global.Melvirel.frmDeclareTest, Optional column As Integer = 0) As String
        Return String.Join(" ", DeclareTestFixture.AMs.Select(Function(am) am & ":" & PupilRow(f, am).Cells(column).Style.BackColor.Name))
    End Function

    Private Shared Function TestsOf(tmSynd As String) As List(Of DataRow)
        Return TestHost.Sql("SELECT * FROM tblDeclareTest WHERE tstTmSynd=@p0 ORDER BY tstTestDate", tmSynd).Rows.Cast(Of DataRow).ToList()
    End Function

    ''' <summary>Picks the first Monday lesson and clicks «Αποθήκευση Δήλωσης»; the confirmation is answered Yes or No and its text returned.</summary>
    Private Shared Function DeclareOnMonday(f As Global.Melvirel.frmDeclareTest, confirm As Boolean) As String
        Dim seen As String = Nothing
        FormDriver.OnDialog(Of Global.Melvirel.frmDeclareTestConfirmationDialog)(
            Sub(d)
                seen = String.Join(" | ", d.lblTmSynd.Text, d.lbltstSubject.Text, d.lbltstTestDatedt.Text, d.lblPeriod.Text, d.lblWarned.Text, d.lblactWarned.Text)
                If confirm Then d.cmdYes.PerformClick() Else d.cmdNo.PerformClick()
            End Sub)
        f.dgvAllOrAvailableDates.CurrentCell = MondayRow(f).Cells(0)
        f.cmdSave.PerformClick()
        Pump()
        If seen Is Nothing Then FormDriver.ClearDialogs()
        Return seen
    End Function

    ''' <summary>
    ''' From the main window: the pupil who chose a group with a test in the same slot is orange, the
    ''' others white, and the day orange; the pupil's tests are listed; the confirmed declaration is
    ''' saved and the day turns purple, the class's pupils red.
    ''' </summary>
    <Fact>
    Public Sub Declare_FromTheMainWindow_SavesTheConfirmedTest()
        Seed()
        Dim monday = NextMonday()
        ChooseGroup(6302)
        AddTest(Group, "Γαλλικά", DeclareTestFixture.Physics, monday, 2)
        Dim before, after, dayBefore, dayAfter, listed, confirmation As String
        Dim failure As Exception = Nothing
        FormDriver.OnDialog(Of Global.Melvirel.frmDeclareTest)(
            Sub(f)
                ' Run after the timer's tick returns, so that the confirmation dialog's own loop
                ' drives it.
                f.BeginInvoke(New Action(
                    Sub()
                        Try
                            f.dgvAllOrAvailableDates.CurrentCell = MondayRow(f).Cells(0)
                            before = Colours(f)
                            dayBefore = MondayRow(f).Cells(0).Style.BackColor.Name
                            f.dgvStudents.CurrentCell = PupilRow(f, 6302).Cells(0)
                            listed = String.Join(";", f.dgvStudentTests.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Τμήμα/Συνδιδασκαλία").Value & " " & r.Cells("Μάθημα").Value & " " & CDate(r.Cells("Ημ. Διαγωνίσματος").Value).ToString("yyyy/MM/dd")))
                            confirmation = DeclareOnMonday(f, True)
                            after = Colours(f)
                            dayAfter = MondayRow(f).Cells(0).Style.BackColor.Name
                        Catch ex As Exception
                            failure = ex
                        End Try
                        f.Close()
                    End Sub))
            End Sub)
        Dim main As New Global.Melvirel.frmMain
        CallPrivate(main, "CmdDeclareTest_Click", Nothing, EventArgs.Empty)
        main.Dispose()
        If failure IsNot Nothing Then Throw failure
        Assert.Equal("6301:White 6302:Orange 6303:White", before)
        Assert.Equal("Orange", dayBefore)
        Assert.Equal(Group & " Γαλλικά " & monday.ToString("yyyy/MM/dd"), listed)
        Assert.Equal(String.Join(" | ", DeclareTestFixture.ClassName, "Μαθηματικά", monday.ToString("dddd, dd MMMM yyyy"), "2", "", ""), confirmation)
        Dim saved = TestsOf(DeclareTestFixture.ClassName).Single()
        Assert.Equal("Μαθηματικά", saved("tstSubject"))
        Assert.Equal(monday, CDate(saved("tstTestDate")))
        Assert.Equal(2, CInt(saved("tstPeriod")))
        Assert.Equal(DeclareTestFixture.Maths, saved("tstTeacher"))
        Assert.Equal(Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date, CDate(saved("tstDecDate")))
        Assert.Equal({0, 0, 1, 1}, {CInt(saved("tstWarned")), CInt(saved("tstActWarned")), CInt(saved("TestType")), CInt(saved("TestIncludeInReports"))})
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η δήλωση του διαγωνίσματος αποθηκεύτηκε με επιτυχία"))
        Assert.Equal("Purple", dayAfter)
        Assert.Equal("6301:Red 6302:Red 6303:Red", after)
        FormDriver.NoErrors()
    End Sub

    ''' <summary>
    ''' The checks a declaration passes: a second test of the class on the same day is saved and then
    ''' rolled back; the weekly limit per pupil and the consecutive-lessons limit refuse it; No in the
    ''' confirmation cancels it; pupils on an activity in that period are warned of, and the accepted
    ''' warning is stored with the test.
    ''' </summary>
    <Fact>
    Public Sub Declare_IsRefusedByTheLimitsAndConflicts_AndWarnsOfActivities()
        Seed()
        Dim monday = NextMonday()
        Dim saved = TestHost.Sql("SELECT NoOfTestsPerWeek, NoContiniousTests, NoOfContiniousTestsDays FROM Settings").Rows(0).ItemArray
        Dim f As New Global.Melvirel.frmDeclareTest
        Try
            f.Show()
            Pump()

            ' The class has a test later that day: the new one is saved, found and deleted again.
            AddTest(DeclareTestFixture.ClassName, "Μαθηματικά", DeclareTestFixture.Maths, monday, 5)
            Assert.NotNull(DeclareOnMonday(f, True))
            Assert.Contains(TestHost.Messages, Function(m) m.Contains("Έχετε δηλώσει ήδη διαγώνισμα για το τμήμα/συνδιδασκαλία τη συγκεκριμένη μέρα."))
            Assert.Equal({5}, TestsOf(DeclareTestFixture.ClassName).Select(Function(r) CInt(r("tstPeriod"))).ToArray())

            ' One test a week per pupil, and the class has physics on Thursday.
            TestHost.Sql("DELETE FROM tblDeclareTest WHERE tstTmSynd=@p0", DeclareTestFixture.ClassName)
            AddTest(DeclareTestFixture.ClassName, "Φυσική", DeclareTestFixture.Physics, monday.AddDays(3), 3)
            TestHost.Sql("UPDATE Settings SET NoOfTestsPerWeek=1")
            Assert.Null(DeclareOnMonday(f, True))
            Assert.Contains(TestHost.Messages, Function(m) m.Contains("Απαγορεύεται να δηλωθούν περισσότερα από 1 διαγωνίσματα ανά μαθητή ανά εβδομάδα."))
            Assert.Equal({"Φυσική"}, TestsOf(DeclareTestFixture.ClassName).Select(Function(r) CStr(r("tstSubject"))).ToArray())

            ' No two consecutive lessons of the subject with a test: the Thursday before has one.
            TestHost.Sql("DELETE FROM tblDeclareTest WHERE tstTmSynd=@p0", DeclareTestFixture.ClassName)
            AddTest(DeclareTestFixture.ClassName, "Μαθηματικά", DeclareTestFixture.Maths, monday.AddDays(-4), 5)
            TestHost.Sql("UPDATE Settings SET NoOfTestsPerWeek=NULL, NoContiniousTests=1, NoOfContiniousTestsDays=1")
            Assert.Null(DeclareOnMonday(f, True))
            Assert.Contains(TestHost.Messages, Function(m) m.Contains("Απαγορεύεται η δήλωση διαγωνίσματος σε περισσότερες από 1 συνεχόμενες περιόδους"))
            Assert.Single(TestsOf(DeclareTestFixture.ClassName))

            ' No in the confirmation cancels.
            TestHost.Sql("UPDATE Settings SET NoContiniousTests=0")
            Assert.NotNull(DeclareOnMonday(f, False))
            Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η δήλωση του διαγωνίσματος έχει ακυρωθεί"))
            Assert.Single(TestsOf(DeclareTestFixture.ClassName))

            ' Two pupils are on an activity in that period: the teacher is warned and goes on.
            Dim day = monday.ToString("yyyy/MM/dd")
            TestHost.Sql("DELETE FROM Activities WHERE ActName=N'Δήλωση: Χορωδία'")
            TestHost.Sql("INSERT INTO Activities (ActName, ActDesc, ActPeriod, ActDate, ActTmSynd, ActAM, ActSupervisor, ActAMType, ActDate1, ActPeriod1) VALUES (N'Δήλωση: Χορωδία', N'', N'2', @p0, N'', N'6301,6303', N'', 1, @p0, 2)", day)
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableActivities_()
            TestHost.Messages.Clear()
            TestHost.Answers.Enqueue(DialogResult.Yes)
            Dim confirmation = DeclareOnMonday(f, True)
            Assert.Contains(TestHost.Messages, Function(m) m.Contains("Υπάρχουν 2 μαθητές που λαμβάνουν μέρος σε δραστηριότητα"))
            Assert.EndsWith("Μαθητές σας συμμετέχουν σε εκδήλωση.", confirmation)
            Dim test = TestsOf(DeclareTestFixture.ClassName).Single(Function(r) CDate(r("tstTestDate")) = monday)
            Assert.Equal(1, CInt(test("tstActWarned")))
            Assert.Equal("6301:Red 6302:Red 6303:Red", Colours(f))
            Assert.Equal("6301:DarkGoldenrod 6302:Red 6303:DarkGoldenrod", Colours(f, 1))
            FormDriver.NoErrors()
        Finally
            TestHost.Sql("UPDATE Settings SET NoOfTestsPerWeek=@p0, NoContiniousTests=@p1, NoOfContiniousTestsDays=@p2", saved(0), saved(1), saved(2))
            TestHost.Sql("DELETE FROM Activities WHERE ActName=N'Δήλωση: Χορωδία'")
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableActivities_()
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The week view: each day around the chosen date gets a column with the subjects each pupil is
    ''' tested on that day, from the class's tests and from the tests of the groups the pupil chose; the
    ''' number of days shown is kept as the user's preference.
    ''' </summary>
    <Fact>
    Public Sub WeekView_ShowsEachPupilsTestsPerDay_AndKeepsTheDaysChosen()
        Seed()
        Dim monday = NextMonday()
        ChooseGroup(6302)
        AddTest(Group, "Γαλλικά", DeclareTestFixture.Physics, monday, 4)
        AddTest(DeclareTestFixture.ClassName, "Φυσική", DeclareTestFixture.Physics, monday.AddDays(1), 3)
        Global.Melvirel.MyModule.CurrentUserID = 6399
        TestHost.Sql("DELETE FROM tblUserPreferences WHERE UserID=6399")
        Dim f As New Global.Melvirel.frmDeclareTest
        Try
            f.Show()
            Pump()
            f.dgvAllOrAvailableDates.CurrentCell = MondayRow(f).Cells(0)
            Pump()
            f.cmdShowWeek.PerformClick()
            Pump()
            ' The days are added to the grid's table (Mono's grid does not show columns added to its
            ' bound table, which Windows' grid does), so the table is read.
            Dim week = CType(f.dgvStudents.DataSource, DataTable)
            Dim day = Function(d As Date) d.ToString("dddd, dd/MM")
            Dim cell = Function(am As Integer, d As Date) CStr(week.Rows.Find(CStr(am))(day(d)))
            Assert.Equal("8", f.cbNumberOfDaysToShowTestsFor.Text)
            Assert.Equal(4 + 8, week.Columns.Count)
            Assert.Equal({"", "Γαλλικά", ""}, DeclareTestFixture.AMs.Select(Function(am) cell(am, monday)).ToArray())
            Assert.Equal({"Φυσική", "Φυσική", "Φυσική"}, DeclareTestFixture.AMs.Select(Function(am) cell(am, monday.AddDays(1))).ToArray())
            Assert.Equal(3, week.Rows.Count)

            f.cbNumberOfDaysToShowTestsFor.SelectedItem = "10"
            Pump()
            Assert.Equal(10, CInt(TestHost.Sql("SELECT NumberOfDaysToShowTestsFor FROM tblUserPreferences WHERE UserID=6399").Rows(0)(0)))
            Assert.Equal(4 + 10, week.Columns.Count)
            Assert.Equal("Φυσική", cell(6301, monday.AddDays(1)))

            ' Back to the list of the pupil's tests.
            f.cmdShowWeek.PerformClick()
            Pump()
            Assert.Equal(4, week.Columns.Count)
            Assert.True(f.dgvStudentTests.Visible)
            FormDriver.NoErrors()
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The teacher also teaches the French group on Tuesdays: switched to in the week view, the
    ''' group lists the pupil who chose it with the group's test on Monday, and the Tuesday a test
    ''' of the pupil's class is returned is olive; a group nobody chose yet opens without pupils.
    ''' </summary>
    <Fact>
    Public Sub WeekView_SwitchToTheGroup_MarksTheReturnDayOlive()
        Seed()
        Dim tuesday = NextMonday().AddDays(1)
        ChooseGroup(6302)
        TestHost.Sql("DELETE FROM TimeTable WHERE TmSynd=@p0", Group)
        TestHost.Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Τρίτη', 1, N'Γαλλικά', @p1, N'Α6')", DeclareTestFixture.Maths, Group)
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTimeTable_()
        AddTest(DeclareTestFixture.ClassName, "Φυσική", DeclareTestFixture.Physics, tuesday.AddDays(-1), 3)
        TestHost.Sql("UPDATE tblDeclareTest SET tstRetDate=@p0 WHERE tstTmSynd=@p1", tuesday, DeclareTestFixture.ClassName)
        AddTest(Group, "Γαλλικά", DeclareTestFixture.Physics, tuesday.AddDays(-1), 4)
        Dim f As New Global.Melvirel.frmDeclareTest
        Try
            f.Show()
            Pump()
            f.cmdShowWeek.PerformClick()
            f.dgvClassesITeach.CurrentCell = RowOf(f.dgvClassesITeach, "Τμήμα/Συνδιδασκαλία", Group).Cells(0)
            Pump()
            Dim week = CType(f.dgvStudents.DataSource, DataTable)
            Assert.Equal({"6302"}, week.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("AM"))).ToArray())
            Assert.Equal("Γαλλικά", week.Rows(0)(tuesday.AddDays(-1).ToString("dddd, dd/MM")).ToString())
            Dim day = f.dgvAllOrAvailableDates.Rows.Cast(Of DataGridViewRow).First(Function(r) CDate(r.Cells("Ημερομηνία").Value) = tuesday)
            Assert.Equal("Olive", day.Cells(0).Style.BackColor.Name)
            TestHost.Sql("DELETE FROM StudentChoices WHERE Choice=@p0", Group)
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudentChoices_()
            f.dgvClassesITeach.CurrentCell = f.dgvClassesITeach.Rows(0).Cells(0)
            f.dgvClassesITeach.CurrentCell = RowOf(f.dgvClassesITeach, "Τμήμα/Συνδιδασκαλία", Group).Cells(0)
            Pump()
            Assert.Equal(0, f.dgvStudents.RowCount)
            Assert.Equal(Cursors.Default, f.Cursor)
            FormDriver.NoErrors()
        Finally
            TestHost.Sql("DELETE FROM TimeTable WHERE TmSynd=@p0", Group)
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTimeTable_()
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>Clicking a test in the pupil's list colours the class's pupils in that row's colour (the second row blue).</summary>
    <Fact>
    Public Sub ListedTest_Click_ColoursTheClasssPupils()
        Seed()
        Dim monday = NextMonday()
        ChooseGroup(6302)
        AddTest(Group, "Γαλλικά", DeclareTestFixture.Physics, monday.AddDays(2), 4)
        AddTest(DeclareTestFixture.ClassName, "Φυσική", DeclareTestFixture.Physics, monday.AddDays(1), 3)
        Dim f As New Global.Melvirel.frmDeclareTest
        Try
            f.Show()
            Pump()
            f.dgvAllOrAvailableDates.CurrentCell = MondayRow(f).Cells(0)
            f.dgvStudents.CurrentCell = PupilRow(f, 6302).Cells(0)
            Pump()
            Assert.Equal({"Γαλλικά", "Φυσική"}, f.dgvStudentTests.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Μάθημα").Value)).ToArray())
            f.dgvStudentTests.CurrentCell = f.dgvStudentTests.Rows(1).Cells("Μάθημα")
            Pump()
            Assert.Equal("6301:Blue 6302:Blue 6303:Blue", Colours(f))
            FormDriver.NoErrors()
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>MyModule.StudentsWhoHaveTest: the pupils whose class or chosen group has a test between the two dates and within the two periods.</summary>
    <Fact>
    Public Sub StudentsWhoHaveTest_GivesThePupilsOfTheClassesAndGroupsWithATest()
        Seed()
        Dim d As New Date(2027, 5, 10)
        ChooseGroup(6302)
        AddTest(Group, "Γαλλικά", DeclareTestFixture.Physics, d, 3)
        AddTest(DeclareTestFixture.ClassName, "Μαθηματικά", DeclareTestFixture.Maths, d.AddDays(1), 6)
        Dim ours = Function(dates As Date(), periods As Integer()) CType(Global.Melvirel.MyModule.StudentsWhoHaveTest(dates, periods, -1), DataTable).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("AM"))).Where(Function(am) DeclareTestFixture.AMs.Contains(am)).OrderBy(Function(am) am).ToArray()
        Assert.Equal({6302}, ours({d, d}, {1, 4}))
        Assert.Equal({6301, 6302, 6303}, ours({d, d.AddDays(1)}, {1, 7}))
        Assert.Empty(ours({d, d.AddDays(1)}, {4, 5}))
        Assert.Empty(ours({d.AddDays(2), d.AddDays(3)}, {1, 7}))
    End Sub
End Class
