' Checks the filters of FrmEditTests. Each test seeds the database with SQL, recopies the
' in-memory tables, logs a user in, shows the form and changes its controls. SeedHead builds on
' DeclareTestFixture.Seed and logs in a head user of privilege level 2. AddTest inserts one test
' and recopies tblDeclareTest so that a form opened afterwards lists it. Pump runs after every
' control change, so the form's handlers have refilled the grid before Ids or Subjects read it.
' Each form is closed and disposed in a Finally block.
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' FrmEditTests' filters: a user of privilege level 2 (the head) lists every teacher's tests by
''' subject, by test day and by class (with the class's co-teaching groups and the subjects that
''' have no test yet); a teacher lists only the tests whose papers were not returned.
''' </summary>
Public Class DeclareTestFilterTests
    Private Const Head As String = "Διευθύντρια Διαγωνισμάτων"
    ''' <summary>
    ''' xGUID of the head. SeedHead deletes any user with it before inserting, so repeated runs
    ''' leave exactly one such user.
    ''' </summary>
    Private Const HeadGuid As String = "declaretest-head"

    ''' <summary>
    ''' Returns the DeclareTestID of each grid row in display order. Rows with a DBNull ID are
    ''' skipped; the class filter adds those for subjects that have no test, and Subjects still
    ''' counts them.
    ''' </summary>
    Private Shared Function Ids(f As Global.Melvirel.FrmEditTests) As Integer()
        Return f.dgvEditTests.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not IsDBNull(r.Cells("DeclareTestID").Value)).Select(Function(r) CInt(r.Cells("DeclareTestID").Value)).ToArray()
    End Function

    ''' <summary>
    ''' Returns the subject of every grid row in display order, including the no-test rows that Ids
    ''' skips.
    ''' </summary>
    Private Shared Function Subjects(f As Global.Melvirel.FrmEditTests) As String()
        Return f.dgvEditTests.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Μάθημα").Value)).ToArray()
    End Function

    ''' <summary>
    ''' Stores a declaration date seven days before the test day. The optional returned value
    ''' becomes tstRetDate, so a test with no return date counts as not returned.
    ''' </summary>
    Private Shared Function AddTest(tmSynd As String, subject As String, teacher As String, d As Date, period As Integer, Optional returned As Object = Nothing) As Integer
        TestHost.Sql("INSERT INTO tblDeclareTest (tstTmSynd, tstSubject, tstTestDate, tstRetDate, tstDecDate, tstPeriod, tstTeacher, tstWarned, tstWarnedTestsHash, tstActWarned, TestType, TestIncludeInReports) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, 0, N'0', 0, 1, 1)",
                     tmSynd, subject, d, returned, d.AddDays(-7), period, teacher)
        ' Recopies the in-memory declared-test table so a form opened later sees the new row.
        Global.Melvirel.mdCopyTablesToPublicVar.CopytblDeclareTestTable_()
        ' Takes the largest ID in the table, which relies on the new row having the highest ID.
        Return CInt(TestHost.Sql("SELECT MAX(DeclareTestID) FROM tblDeclareTest").Rows(0)(0))
    End Function

    ''' <summary>Class Α6 as DeclareTestFixture has it, a chemistry period without a test, pupil 6301 in the French group, and the head logged in.</summary>
    Private Shared Sub SeedHead()
        DeclareTestFixture.Seed()
        ' Removes every declared test, not just those of Α6. Ids then lists only the tests the
        ' current test adds.
        TestHost.Sql("DELETE FROM tblDeclareTest")
        TestHost.Sql("DELETE FROM StudentChoices WHERE Choice=N'Γαλλικά Α'")
        ' Putting pupil 6301 in group Γαλλικά Α makes that group one of Α6's co-teaching groups.
        ' The delete above stops a rerun from adding a second choice.
        TestHost.Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, N'Γαλλικά Α')", StudentId(6301))
        TestHost.Sql("DELETE FROM TimeTable WHERE TmSynd=N'Γαλλικά Α'")
        TestHost.Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Τρίτη', 1, N'Γαλλικά', N'Γαλλικά Α', N'Α6')", DeclareTestFixture.Physics)
        ' Gives Α6 a chemistry period taught by the physics teacher. Chemistry then has no test
        ' unless a test adds one.
        TestHost.Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Τρίτη', 2, N'Χημεία', @p1, N'Εργ')", DeclareTestFixture.Physics, DeclareTestFixture.ClassName)
        TestHost.Sql("DELETE FROM tblUsers WHERE xGUID=@p0", HeadGuid)
        ' userPrivilages 2 makes this user the head, while the teachers in DeclareTestFixture get
        ' 5.
        TestHost.Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved) VALUES (N'DT60', N'', @p0, N'DT60', N'ΠΕ', N'x', @p1, 2, 1)", Head, HeadGuid)
        ' Seed copied StudentChoices and TimeTable before the rows above changed, so both are
        ' copied again.
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudentChoices_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTimeTable_()
        LogIn(Head, HeadGuid)
    End Sub

    ''' <summary>The head, who declares no test herself, lists one subject's tests of every teacher, then one day's tests ordered by period.</summary>
    <Fact>
    Public Sub Head_ListsEveryTeachersTests_BySubjectAndByDay()
        SeedHead()
        ' Today comes from the SQL Server clock, so test days line up with the server's date.
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        ' Both day+3 tests are created maths first (period 2), then physics (period 1). The day
        ' filter later lists physics first, which shows rows are ordered by period, not by
        ' insertion.
        Dim maths1 = AddTest(DeclareTestFixture.ClassName, "Μαθηματικά", DeclareTestFixture.Maths, today.AddDays(3), 2)
        Dim physics = AddTest(DeclareTestFixture.ClassName, "Φυσική", DeclareTestFixture.Physics, today.AddDays(3), 1)
        Dim maths2 = AddTest(DeclareTestFixture.ClassName, "Μαθηματικά", DeclareTestFixture.Maths, today.AddDays(6), 5)

        Dim f As New Global.Melvirel.FrmEditTests
        Try
            f.Show()
            Pump()
            Assert.True(f.cbShowAllTeachers.Visible)
            Assert.True(f.cbShowTestsByDate.Visible)
            Assert.True(f.cbShowTestsByClass.Visible)
            Assert.True(f.chkShowOnlyNoTest.Visible)
            ' The head declares no test herself, so her own list starts empty.
            Assert.Empty(Ids(f))

            f.cbShowAllTeachers.Checked = True
            Pump()
            Assert.True(f.cmbSubject.Enabled)
            ' With all teachers listed, the delete button is hidden.
            Assert.False(f.cmdDeleteTest.Visible)
            f.cmbSubject.SelectedItem = "Μαθηματικά"
            Pump()
            ' Both maths tests of the maths teacher, day+3 before day+6.
            Assert.Equal({maths1, maths2}, Ids(f))
            Assert.All(f.dgvEditTests.Rows.Cast(Of DataGridViewRow), Sub(r) Assert.Equal(DeclareTestFixture.Maths, r.Cells("Καθηγητής").Value))
            f.cmbSubject.SelectedItem = "Φυσική"
            Pump()
            Assert.Equal({physics}, Ids(f))

            f.cbShowTestsByDate.Checked = True
            Pump()
            ' Checking the day filter unchecks the all-teachers filter and hides dtpFrom.
            Assert.False(f.cbShowAllTeachers.Checked)
            Assert.False(f.dtpFrom.Visible)
            f.dtpTestDate.Value = today.AddDays(3)
            Pump()
            Assert.Equal({physics, maths1}, Ids(f))
            f.dtpTestDate.Value = today.AddDays(6)
            Pump()
            Assert.Equal({maths2}, Ids(f))
            FormDriver.NoErrors()
        Finally
            ' Closing and disposing in Finally keeps a failed assertion from leaving the form open
            ' for the next test.
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The class filter lists the class's own tests and those of the co-teaching groups its pupils
    ''' attend, adds a row for each subject of its timetable with no test, and can show only those.
    ''' </summary>
    <Fact>
    Public Sub Head_ListsAClasssTests_AndTheSubjectsWithoutATest()
        SeedHead()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        Dim maths = AddTest(DeclareTestFixture.ClassName, "Μαθηματικά", DeclareTestFixture.Maths, today.AddDays(4), 2)
        Dim french = AddTest("Γαλλικά Α", "Γαλλικά", DeclareTestFixture.Physics, today.AddDays(5), 1)
        ' A history test of class Β9. The class filter for Α6 must not list it.
        Dim other = AddTest("Β9", "Ιστορία", DeclareTestFixture.Maths, today.AddDays(4), 3)

        Dim f As New Global.Melvirel.FrmEditTests
        Try
            f.Show()
            Pump()
            f.cbShowTestsByClass.Checked = True
            Pump()
            Assert.True(f.cmbClasses.Enabled)
            ' The first entry of the class list is "Όλα τα τμήματα", ahead of the real classes.
            Assert.Equal("Όλα τα τμήματα", f.cmbClasses.Items(0))
            ' Moving dtpTo to day+10 brings both the day+4 and the day+5 tests into range.
            f.dtpTo.Value = today.AddDays(10)
            f.cmbClasses.SelectedItem = DeclareTestFixture.ClassName
            Pump()
            ' French is listed because pupil 6301 of Α6 attends group Γαλλικά Α.
            Assert.Equal({maths, french}, Ids(f))
            Assert.DoesNotContain(other, Ids(f))
            ' The two tests come first, then one no-test row for each remaining subject of Α6's
            ' timetable: physics (Monday 3rd) and chemistry (Tuesday 2nd).
            Assert.Equal({"Μαθηματικά", "Γαλλικά", "Φυσική", "Χημεία"}, Subjects(f))

            f.chkShowOnlyNoTest.Checked = True
            Pump()
            ' The order is sorted before comparing, so only the set of no-test subjects is
            ' checked. Ids is empty because those rows carry a DBNull ID.
            Assert.Equal({"Φυσική", "Χημεία"}, Subjects(f).OrderBy(Function(s) s).ToArray())
            Assert.Empty(Ids(f))
            Dim chem = f.dgvEditTests.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("Μάθημα").Value) = "Χημεία")
            ' The no-test row takes its teacher from the timetable, here the physics teacher.
            Assert.Equal(DeclareTestFixture.Physics, chem.Cells("Καθηγητής").Value)
            FormDriver.NoErrors()
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' A teacher lists only her tests without a return date; with the school's setting to show every
    ''' unreturned test, the list starts from her earliest test instead of today.
    ''' </summary>
    <Fact>
    Public Sub Teacher_ListsTheTestsNotReturned()
        SeedHead()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        ' Tests at day−30 (open), day+2 (returned on day+5) and day+9 (open).
        Dim oldOpen = AddTest(DeclareTestFixture.ClassName, "Μαθηματικά", DeclareTestFixture.Maths, today.AddDays(-30), 2)
        Dim returned = AddTest(DeclareTestFixture.ClassName, "Μαθηματικά", DeclareTestFixture.Maths, today.AddDays(2), 2, today.AddDays(5))
        Dim open = AddTest(DeclareTestFixture.ClassName, "Μαθηματικά", DeclareTestFixture.Maths, today.AddDays(9), 5)
        ' SeedHead logged in the head, so the maths teacher is logged in here.
        LogIn(DeclareTestFixture.Maths, DeclareTestFixture.MathsGuid)

        Dim f As New Global.Melvirel.FrmEditTests
        Try
            f.Show()
            Pump()
            Assert.False(f.cbShowAllTeachers.Visible)
            ' A teacher's list starts today, so the day−30 test is missing.
            Assert.Equal({returned, open}, Ids(f))
            f.chkViewAllNotReturned.Checked = True
            Pump()
            ' Showing only unreturned tests drops the one with a return date.
            Assert.Equal({open}, Ids(f))
        Finally
            f.Close()
            f.Dispose()
        End Try

        ' With tstViewAllNotReturned set, a newly opened form moves dtpFrom back to the teacher's
        ' earliest test, day−30.
        TestHost.Sql("UPDATE Settings SET tstViewAllNotReturned=1")
        f = New Global.Melvirel.FrmEditTests
        Try
            f.Show()
            Pump()
            Assert.Equal(today.AddDays(-30), f.dtpFrom.Value.Date)
            Assert.Equal({oldOpen, returned, open}, Ids(f))
            f.chkViewAllNotReturned.Checked = True
            Pump()
            Assert.Equal({oldOpen, open}, Ids(f))
            FormDriver.NoErrors()
        Finally
            ' The setting is reset in Finally so other tests see the default.
            TestHost.Sql("UPDATE Settings SET tstViewAllNotReturned=0")
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>When every subject of the class has a test, showing only the subjects without a test lists none.</summary>
    <Fact>
    Public Sub Head_ListsNoSubjectWithoutATest_WhenEverySubjectHasOne()
        SeedHead()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        ' Gives every subject a test: the three of Α6's timetable plus the French group's. No
        ' no-test row remains.
        AddTest(DeclareTestFixture.ClassName, "Μαθηματικά", DeclareTestFixture.Maths, today.AddDays(4), 2)
        AddTest(DeclareTestFixture.ClassName, "Φυσική", DeclareTestFixture.Physics, today.AddDays(4), 3)
        AddTest(DeclareTestFixture.ClassName, "Χημεία", DeclareTestFixture.Physics, today.AddDays(5), 2)
        AddTest("Γαλλικά Α", "Γαλλικά", DeclareTestFixture.Physics, today.AddDays(5), 1)

        Dim f As New Global.Melvirel.FrmEditTests
        Try
            f.Show()
            Pump()
            f.cbShowTestsByClass.Checked = True
            Pump()
            f.dtpTo.Value = today.AddDays(10)
            f.cmbClasses.SelectedItem = DeclareTestFixture.ClassName
            Pump()
            ' All four tests are listed with real IDs.
            Assert.Equal(4, Ids(f).Length)
            f.chkShowOnlyNoTest.Checked = True
            Pump()
            ' With only no-test rows requested, the grid is empty.
            Assert.Empty(Subjects(f))
            FormDriver.NoErrors()
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub
End Class
