Imports System.Windows.Forms
Imports Xunit

''' <summary>frmEditTests_AddGrades_Overview's class and date filters and its print; frmYlh's special-education classes.</summary>
Public Class DeclareTestOverviewTests

    Private Shared Sub Grade(test As Integer, am As Integer, value As Double)
        TestHost.Sql("INSERT INTO tblDeclareTest_Grades (DeclareTestID, StudentID, Grade, StudentComment) VALUES (@p0, @p1, @p2, N'')", test, StudentId(am), value)
    End Sub

    Private Shared Function Cells(f As Global.Melvirel.frmEditTests_AddGrades_Overview) As String()
        Return f.dgvGrades.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(";", f.dgvGrades.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Select(Function(c) CStr(If(r.Cells(c.Index).Value Is Nothing OrElse IsDBNull(r.Cells(c.Index).Value), "", r.Cells(c.Index).Value.ToString()))))).ToArray()
    End Function

    ''' <summary>Prints the selected rows with a marked school name, answering the print dialog OK, and counts the PDF's pages.</summary>
    Private Shared Function PrintedPages(f As Global.Melvirel.frmEditTests_AddGrades_Overview, school As String) As Integer
        Dim marker = school & DateTime.Now.Ticks
        Dim stored = TestHost.Sql("SELECT SchoolName FROM Settings").Rows(0)(0)
        Dim pdf As String
        Try
            TestHost.Sql("UPDATE Settings SET SchoolName=@p0", marker)
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
            Dim since = DateTime.Now
            FormDriver.PrintDialogOK()
            f.cmdPrint.PerformClick()
            Pump()
            Assert.Equal(0, FormDriver.PendingDialogs)
            pdf = RegistrationHost.WaitForPdf(since, marker)
        Finally
            TestHost.Sql("UPDATE Settings SET SchoolName=@p0", stored)
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        End Try
        Assert.NotNull(pdf)
        Return RegistrationHost.PdfPages(pdf)
    End Function

    ''' <summary>The teacher's only class, Α6, taught in two subjects: Μαθηματικά and Γεωμετρία.</summary>
    Private Shared Sub SeedTwoSubjectsOfOneClass()
        DeclareTestFixture.Seed()
        TestHost.Sql("DELETE FROM TimeTable WHERE TmSynd=N'Α7'")
        TestHost.Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Τετάρτη', 3, N'Γεωμετρία', @p1, N'Α6')", DeclareTestFixture.Maths, DeclareTestFixture.ClassName)
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTimeTable_()
    End Sub

    ''' <summary>
    ''' The teacher's two classes are listed; the chosen class gives its pupils' grades per test with
    ''' their means and standard deviations; the dates narrow the tests; both classes print, a page each,
    ''' and a class of 31 graded pupils goes on to a second page.
    ''' </summary>
    <Fact>
    Public Sub Overview_FiltersByClassAndDate_AndPrints()
        DeclareTestFixture.Seed()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        TestHost.Sql("DELETE FROM TimeTable WHERE TmSynd=N'Α7'")
        TestHost.Sql("DELETE FROM Students WHERE AM BETWEEN 6311 AND 6341")
        TestHost.Sql("DELETE FROM tblDeclareTest WHERE tstTmSynd=N'Α7'")
        TestHost.Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Τρίτη', 1, N'Μαθηματικά', N'Α7', N'Α7')", DeclareTestFixture.Maths)
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (6311, N'Καραγιάννη', N'Λήδα', N'Α7')")
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudents_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTimeTable_()
        Dim early = DeclareTestFixture.AddTest(today.AddDays(-20), 2)
        Dim late = DeclareTestFixture.AddTest(today.AddDays(-5), 5)
        TestHost.Sql("INSERT INTO tblDeclareTest (tstTmSynd, tstSubject, tstTestDate, tstDecDate, tstPeriod, tstTeacher, tstWarned, tstWarnedTestsHash, tstActWarned, TestType, TestIncludeInReports) VALUES (N'Α7', N'Μαθηματικά', @p0, @p0, 1, @p1, 0, N'0', 0, 1, 1)", today.AddDays(-3), DeclareTestFixture.Maths)
        Dim other = CInt(TestHost.Sql("SELECT MAX(DeclareTestID) FROM tblDeclareTest WHERE tstTmSynd=N'Α7'").Rows(0)(0))
        Grade(early, 6301, 10) : Grade(early, 6302, 14)
        Grade(late, 6301, 16) : Grade(late, 6302, 18) : Grade(late, 6303, 12)
        Grade(other, 6311, 19)
        Dim d = Function(x As Date) x.ToString("dd/MM")

        Dim f As New Global.Melvirel.frmEditTests_AddGrades_Overview
        Try
            f.Show()
            Pump()
            Assert.Equal({"Α6", "Α7"}, f.dgvClassesITeach.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Τμήμα/Συνδιδασκαλία").Value)).ToArray())
            Assert.Equal(today.AddDays(-20), f.dtpFrom.Value.Date)
            Assert.Equal({"6301;Ζαχαρίου;Ιωάννα;Α6;10;16;13;3",
                          "6302;Ηλιάδης;Θωμάς;Α6;14;18;16;2",
                          "6303;Θεοδώρου;Ιάσονας;Α6;0;12;12;0",
                          ";;;Μ.Ο.;12;" & (15.33).ToString() & ";;",
                          ";;;Τ.Α.;2;" & (2.49).ToString() & ";;"}, Cells(f))
            Assert.Equal(d(today.AddDays(-20)), f.dgvGrades.Columns(5).Name)
            Assert.Equal(d(today.AddDays(-5)), f.dgvGrades.Columns(6).Name)

            ' The other class
            f.dgvClassesITeach.CurrentCell = f.dgvClassesITeach.Rows(1).Cells(0)
            Pump()
            Assert.Equal({"6311;Καραγιάννη;Λήδα;Α7;19;19;0", ";;;Μ.Ο.;19;;", ";;;Τ.Α.;0;;"}, Cells(f))

            ' The dates
            f.dgvClassesITeach.CurrentCell = f.dgvClassesITeach.Rows(0).Cells(0)
            f.dtpFrom.Value = today.AddDays(-10)
            Pump()
            Assert.Equal({"6301;Ζαχαρίου;Ιωάννα;Α6;16;16;0", "6302;Ηλιάδης;Θωμάς;Α6;18;18;0", "6303;Θεοδώρου;Ιάσονας;Α6;12;12;0",
                          ";;;Μ.Ο.;" & (15.33).ToString() & ";;", ";;;Τ.Α.;" & (2.49).ToString() & ";;"}, Cells(f))
            f.dtpTo.Value = today.AddDays(-6)
            Pump()
            Assert.Equal({";;;Μ.Ο.;;", ";;;Τ.Α.;;"}, Cells(f))

            ' Both classes printed, one page each
            f.dtpFrom.Value = today.AddDays(-20)
            f.dtpTo.Value = today
            Pump()
            f.dgvClassesITeach.SelectAll()
            Assert.Equal(2, f.dgvClassesITeach.SelectedRows.Count)
            ' Mono's printing keeps little more than the school's name, so the page count tells the classes apart.
            Assert.Equal(2, PrintedPages(f, "Γυμνάσιο Επισκόπησης "))
            For am = 6312 To 6341
                TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (@p0, N'Μαθητής', @p1, N'Α7')", am, CStr(am))
                Grade(other, am, 15)
            Next
            Assert.Equal(3, PrintedPages(f, "Γυμνάσιο Επισκόπησης "))
            f.Close()
        Finally
            f.Dispose()
        End Try
        FormDriver.NoErrors()
    End Sub

    ''' <summary>
    ''' Two tests of the class on the same day and month a year apart keep a column each, the later
    ''' one named with its year: neither test's grades are overwritten by the other's missing ones.
    ''' </summary>
    <Fact>
    Public Sub Overview_TestsOnTheSameDayAndMonthOfTwoYears_KeepAColumnEach()
        DeclareTestFixture.Seed()
        Dim late = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date.AddDays(-5)
        Dim early = late.AddYears(-1)
        Dim first = DeclareTestFixture.AddTest(early, 2)
        Dim second = DeclareTestFixture.AddTest(late, 2)
        Grade(first, 6301, 10) : Grade(first, 6302, 14)
        Grade(second, 6301, 16) : Grade(second, 6303, 12)

        Dim f As New Global.Melvirel.frmEditTests_AddGrades_Overview
        Try
            f.Show()
            Pump()
            Assert.Equal(early, f.dtpFrom.Value.Date)
            Assert.Equal({"6301;Ζαχαρίου;Ιωάννα;Α6;10;16;13;3",
                          "6302;Ηλιάδης;Θωμάς;Α6;14;0;14;0",
                          "6303;Θεοδώρου;Ιάσονας;Α6;0;12;12;0",
                          ";;;Μ.Ο.;12;14;;",
                          ";;;Τ.Α.;2;2;;"}, Cells(f))
            Assert.Equal(early.ToString("dd/MM"), f.dgvGrades.Columns(5).Name)
            Assert.Equal(late.ToString("dd/MM/yy"), f.dgvGrades.Columns(6).Name)
            f.Close()
        Finally
            f.Dispose()
        End Try
        FormDriver.NoErrors()
    End Sub

    ''' <summary>
    ''' A teacher with two subjects in one class has a row for each; both rows selected print a page
    ''' each, the class repeated, instead of failing on the class listed twice.
    ''' </summary>
    <Fact>
    Public Sub Overview_TwoSubjectsOfOneClass_PrintAPageEach()
        SeedTwoSubjectsOfOneClass()
        Dim f As New Global.Melvirel.frmEditTests_AddGrades_Overview
        Try
            f.Show()
            Pump()
            Assert.Equal({"Α6/Γεωμετρία", "Α6/Μαθηματικά"}, f.dgvClassesITeach.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Τμήμα/Συνδιδασκαλία").Value) & "/" & CStr(r.Cells("Μάθημα").Value)).ToArray())
            f.dgvClassesITeach.SelectAll()
            Assert.Equal(2, PrintedPages(f, "Γυμνάσιο Δύο Μαθημάτων "))
            f.Close()
        Finally
            f.Dispose()
        End Try
        FormDriver.NoErrors()
    End Sub

    ''' <summary>
    ''' Printed again from the preview (the print dialog cancelled, as the preview's print button
    ''' does), the two selected rows give their two pages again, not a blank one.
    ''' </summary>
    <Fact>
    Public Sub Overview_PrintedAgainFromThePreview_GivesAPagePerSelectedRow()
        SeedTwoSubjectsOfOneClass()
        Dim f As New Global.Melvirel.frmEditTests_AddGrades_Overview
        f.Show()
        Pump()
        f.dgvClassesITeach.SelectAll()
        Assert.Equal(2, f.dgvClassesITeach.SelectedRows.Count)
        Dim pages As New List(Of Integer)
        pages.AddRange(Absences.PreviewRenderedTwice(Sub() f.cmdPrint.PerformClick()).Select(Function(r) r.Length))
        f.Close()
        f.Dispose()
        Assert.Equal({2, 2}, pages.ToArray())
        FormDriver.NoErrors()
    End Sub

    ''' <summary>A teacher with no class in the timetable has nothing to print: the message, not the print dialog.</summary>
    <Fact>
    Public Sub Overview_Print_WithNoClass_IsCancelled()
        DeclareTestFixture.Seed()
        LogIn("Καθηγήτρια Χωρίς Τμήμα", "declaretest-noclass")
        Dim f As New Global.Melvirel.frmEditTests_AddGrades_Overview
        Try
            f.Show()
            Pump()
            Assert.Equal(0, f.dgvClassesITeach.Rows.Count)
            FormDriver.PrintDialogOK()
            f.cmdPrint.PerformClick()
            Pump()
            Assert.Equal(1, FormDriver.PendingDialogs)
            Assert.Contains("Ακύρωση Εκτύπωσης: Δεν έχετε επιλέξει κανένα μαθητή ή οι μαθητές που έχετε επιλέξει δεν έχουν κανένα εξεταζόμενο μάθημα.", TestHost.Messages)
            f.Close()
        Finally
            FormDriver.ClearDialogs()
            f.Dispose()
        End Try
        FormDriver.NoErrors()
    End Sub

    ''' <summary>
    ''' A teacher with a special-education duty ticks "ΜΟΝΟ τα τμήματα Ειδικής Αγωγής": the list holds
    ''' the classes with special-education pupils and every teacher of them, and a row shows that
    ''' teacher's taught material; unticked, the teacher's own classes come back.
    ''' </summary>
    <Fact>
    Public Sub Ylh_SpecialEducationClasses_OfEveryTeacher()
        DeclareTestFixture.Seed()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        TestHost.Sql("DELETE FROM TimeTable WHERE TmSynd=N'ΤΕ1' OR (TeacherName=@p0 AND TmSynd<>@p1)", DeclareTestFixture.Maths, DeclareTestFixture.ClassName)
        TestHost.Sql("DELETE FROM Students WHERE AM=630901")
        TestHost.Sql("DELETE FROM TaughtMaterial WHERE TmSynd=N'ΤΕ1'")
        TestHost.Sql("DELETE FROM tblExtraDuties WHERE dtTeacherName=@p0", DeclareTestFixture.Maths)
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (630901, N'Λαμπράκη', N'Μυρτώ', N'ΤΕ1')")
        TestHost.Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Τετάρτη', 4, N'Φυσική', N'ΤΕ1', N'ΤΕ')", DeclareTestFixture.Physics)
        TestHost.Sql("INSERT INTO TaughtMaterial (Dte, Period, Content, Teacher, TmSynd, Subject) VALUES (@p0, 4, N'Απλές μηχανές', @p1, N'ΤΕ1', N'Φυσική')", today.AddDays(-4), DeclareTestFixture.Physics)
        TestHost.Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (@p0, 17, N'ΤΕ1', 1)", DeclareTestFixture.Maths)
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudents_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTimeTable_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTaughtMaterial_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTabletblExtraDuties_()

        Dim f As New Global.Melvirel.frmYlh
        Try
            f.Show()
            Pump()
            Dim listed = Function() f.dgvTmhmaSyndidaskalia.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("/", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))).ToArray()
            Assert.True(f.chkEidikiAgogi.Visible)
            Assert.Equal({"Α6/Μαθηματικά"}, listed())
            f.chkEidikiAgogi.Checked = True
            Pump()
            Assert.Equal({"ΤΕ1/Φυσική/" & DeclareTestFixture.Physics}, listed())
            Assert.Equal({"Απλές μηχανές"}, f.dgvYlh.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Ύλη").Value)).ToArray())
            Assert.False(f.lblNoData.Visible)
            f.chkEidikiAgogi.Checked = False
            Pump()
            Assert.Equal({"Α6/Μαθηματικά"}, listed())
            f.Close()
        Finally
            f.Dispose()
        End Try
        FormDriver.NoErrors()
    End Sub
End Class
