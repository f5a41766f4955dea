' Seeds class Α6 with three pupils, two teachers and their timetable. The tests then drive
' FrmEditTests and the dialogs it opens to check grade entry, the grade overview, deletion, Excel
' export and printing. DeclareTestFixture.Seed resets the catalog, removes rows left by earlier
' runs, reinserts the fixture, recopies the in-memory tables and logs in the maths teacher;
' DeclareTestFilterTests builds on it as well. Each dialog is handled by a handler registered with
' FormDriver.OnDialog before the button that opens it is clicked. Message boxes are answered from
' TestHost.Answers, and Pump lets pending UI work run before results are read.
Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Class Α6 with three pupils; its mathematics teacher (Monday 2nd and Thursday 5th period) and its
''' physics teacher (Monday 3rd period), as the timetable and the in-memory tables have them.
''' </summary>
Public NotInheritable Class DeclareTestFixture
    Public Const ClassName As String = "Α6"
    Public Const Maths As String = "Διδάσκουσα Μαθηματικών"
    Public Const MathsGuid As String = "declaretest-maths"
    Public Const Physics As String = "Διδάσκων Φυσικής"
    Public Const PhysicsGuid As String = "declaretest-physics"
    Public Shared ReadOnly AMs As Integer() = {6301, 6302, 6303}

    Public Shared Sub Seed()
        TestHost.Prepare()
        GreekCulture()
        FormDriver.ClearDialogs()
        ' The pupils' StudentIDs are read while the rows still exist, so their grades can be
        ' deleted before the pupils are.
        Dim ids = TestHost.Sql("SELECT StudentID FROM Students WHERE AM IN (6301, 6302, 6303)").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToList()
        For Each id In ids
            TestHost.Sql("DELETE FROM tblDeclareTest_Grades WHERE StudentID=@p0", id)
        Next
        TestHost.Sql("DELETE FROM tblDeclareTest WHERE tstTmSynd=@p0", ClassName)
        TestHost.Sql("DELETE FROM Students WHERE AM IN (6301, 6302, 6303)")
        TestHost.Sql("DELETE FROM TimeTable WHERE TmSynd=@p0", ClassName)
        ' Reinserting gives the pupils new StudentIDs. This is why the tests look them up through
        ' StudentId(6301) rather than keeping a number.
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (6301, N'Ζαχαρίου', N'Ιωάννα', @p0)", ClassName)
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (6302, N'Ηλιάδης', N'Θωμάς', @p0)", ClassName)
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (6303, N'Θεοδώρου', N'Ιάσονας', @p0)", ClassName)
        TestHost.Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Δευτέρα', 2, N'Μαθηματικά', @p1, N'Α6')", Maths, ClassName)
        TestHost.Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Πέμπτη', 5, N'Μαθηματικά', @p1, N'Α6')", Maths, ClassName)
        TestHost.Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Δευτέρα', 3, N'Φυσική', @p1, N'Εργ')", Physics, ClassName)
        ' Runs once for each teacher: removes the old user and teacher rows by xGUID and name,
        ' then inserts them again with PMP DT61 or DT62.
        For Each who In {New With {.Name = Maths, .Guid = MathsGuid, .Pmp = "DT61"}, New With {.Name = Physics, .Guid = PhysicsGuid, .Pmp = "DT62"}}
            TestHost.Sql("DELETE FROM tblUsers WHERE xGUID=@p0", who.Guid)
            TestHost.Sql("DELETE FROM Teachers WHERE FullName=@p0", who.Name)
            TestHost.Sql("INSERT INTO Teachers (PMP, FullName) VALUES (@p0, @p1)", who.Pmp, who.Name)
            ' @p0 fills both UserName and userPMP. Privilege level 5 makes the user an ordinary
            ' teacher, unlike the head's 2.
            TestHost.Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved) VALUES (@p0, N'', @p1, @p0, N'ΜΑΘ', N'x', @p2, 5, 1)", who.Pmp, who.Name, who.Guid)
        Next
        ' Every table changed above by SQL is copied again so the forms see the new rows.
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudents_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudentChoices_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTimeTable_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTeachers_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableActivities_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopytblDeclareTestTable_()
        LogIn(Maths, MathsGuid)
    End Sub

    ''' <summary>A test of class Α6 declared by the mathematics teacher, written as frmDeclareTest saves it.</summary>
    Public Shared Function AddTest(d As Date, period As Integer) As Integer
        ' Always the maths teacher's maths test, declared seven days before its day.
        TestHost.Sql("INSERT INTO tblDeclareTest (tstTmSynd, tstSubject, tstTestDate, tstDecDate, tstPeriod, tstTeacher, tstWarned, tstWarnedTestsHash, tstActWarned, TestType, TestIncludeInReports) VALUES (@p0, N'Μαθηματικά', @p1, @p2, @p3, @p4, 0, N'0', 0, 1, 1)", ClassName, d, d.AddDays(-7), period, Maths)
        Global.Melvirel.mdCopyTablesToPublicVar.CopytblDeclareTestTable_()
        ' The largest ID among Α6's tests is the row just inserted, as long as new rows get the
        ' highest ID.
        Return CInt(TestHost.Sql("SELECT MAX(DeclareTestID) FROM tblDeclareTest WHERE tstTmSynd=@p0", ClassName).Rows(0)(0))
    End Function
End Class

''' <summary>FrmEditTests, FrmEditTests_AddGrades and frmEditTests_AddGrades_Overview: the list of declared tests, their grades and their deletion.</summary>
Public Class DeclareTestGradesTests

    ''' <summary>
    ''' Unlike the filter tests' version, this does not skip DBNull IDs; CInt on DBNull throws. It
    ''' is used only on a teacher's list, where no such rows are shown.
    ''' </summary>
    Private Shared Function Ids(f As Global.Melvirel.FrmEditTests) As List(Of Integer)
        Return f.dgvEditTests.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("DeclareTestID").Value)).ToList()
    End Function

    ''' <summary>The teacher's tests are listed from the chosen date; grades, comments and the return date are entered; the overview shows the mean.</summary>
    <Fact>
    Public Sub Grades_AreEntered_AndShownInTheOverview()
        DeclareTestGradesFixture()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        ' A past test at day−6 (period 2) and a future one at day+8 (period 5).
        Dim past = DeclareTestFixture.AddTest(today.AddDays(-6), 2)
        Dim future = DeclareTestFixture.AddTest(today.AddDays(8), 5)

        Dim f As New Global.Melvirel.FrmEditTests
        f.Show()
        Pump()
        ' The list starts today by default, so only the future test shows.
        Assert.Equal({future}, Ids(f).ToArray())
        ' Moving dtpFrom back ten days brings in the day−6 test.
        f.dtpFrom.Value = today.AddDays(-10)
        Pump()
        Assert.Equal({past, future}, Ids(f).ToArray())
        Dim row = f.dgvEditTests.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("DeclareTestID").Value) = past)
        Assert.Equal(Color.Gray, row.Cells("Μάθημα").Style.ForeColor)
        ' TestType 1 is shown as "45 Λεπτά".
        Assert.Equal("45 Λεπτά", row.Cells("Τύπος").Value)
        ' The current cell picks the test that cmdAddGrades opens.
        f.dgvEditTests.CurrentCell = row.Cells("Μάθημα")

        Dim seen As String = Nothing
        Dim overview As String = Nothing
        ' The handler is registered before the click on cmdAddGrades and runs when the grade
        ' dialog opens.
        FormDriver.OnDialog(Of Global.Melvirel.FrmEditTests_AddGrades)(
            Sub(g)
                seen = g.lblTmSynd.Text & " | " & g.lblSubject.Text & " | " & g.lblTotStudents.Text
                Dim grades = New Dictionary(Of Integer, Double) From {{6301, 18}, {6302, 15.5}, {6303, 12}}
                For Each r As DataGridViewRow In g.dgvGrades.Rows
                    ' Grades are matched to rows by the AM column, so row order does not matter.
                    r.Cells("Βαθμολογία").Value = grades(CInt(r.Cells("ΑΜ").Value))
                Next
                g.dgvGrades.Rows(0).Cells("Σχόλιο").Value = "Πολύ καλή δουλειά"
                g.txtTstComment.Text = "Κεφάλαιο 3"
                g.DtretDate.Value = today
                ' Saves the grades, comment and return date, then pumps so the save finishes
                ' before the overview is opened.
                g.cmdSave.PerformClick()
                Pump()
                FormDriver.OnDialog(Of Global.Melvirel.frmEditTests_AddGrades_Overview)(
                    Sub(o)
                        ' Joins each row's cells with ";", writing Nothing and DBNull as empty,
                        ' and joins the rows with line feeds.
                        Dim last = o.dgvGrades.Rows.Cast(Of DataGridViewRow).Select(Function(x) String.Join(";", x.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(If(c.Value Is Nothing OrElse IsDBNull(c.Value), "", c.Value.ToString())))))
                        overview = String.Join(vbLf, last)
                        o.Close()
                    End Sub)
                ' The overview is a dialog of this dialog: it is opened after this handler returns.
                g.BeginInvoke(New Action(Sub()
                                             g.cmdtstAddGradesOverview.PerformClick()
                                             ' Closing the grade dialog lets the click on
                                             ' cmdAddGrades return.
                                             g.Close()
                                         End Sub))
            End Sub)
        f.cmdAddGrades.PerformClick()
        Pump()
        Assert.Equal(DeclareTestFixture.ClassName & " | Μαθηματικά | 3", seen)
        ' Sorted by descending grade, so the first row holds 18, which belongs to pupil 6301.
        Dim saved = TestHost.Sql("SELECT StudentID, Grade, StudentComment FROM tblDeclareTest_Grades WHERE DeclareTestID=@p0 ORDER BY Grade DESC", past).Rows.Cast(Of DataRow).ToList()
        Assert.Equal({18.0, 15.5, 12.0}, saved.Select(Function(r) CDbl(r("Grade"))).ToArray())
        Assert.Equal(StudentId(6301), CInt(saved(0)("StudentID")))
        Dim t = TestHost.Sql("SELECT tstComment, tstRetDate FROM tblDeclareTest WHERE DeclareTestID=@p0", past).Rows(0)
        Assert.Equal("Κεφάλαιο 3", t("tstComment"))
        Assert.Equal(today, CDate(t("tstRetDate")))
        Assert.NotNull(overview)
        ' The mean is (18 + 15.5 + 12) / 3 = 45.5 / 3 ≈ 15.17, so "15" appears in the overview
        ' text.
        Assert.Contains("15", overview)
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>Deleting a graded test asks twice and removes the test and its grades.</summary>
    <Fact>
    Public Sub Delete_AGradedTest_RemovesItsGrades()
        DeclareTestGradesFixture()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        Dim id = DeclareTestFixture.AddTest(today.AddDays(3), 4)
        ' One grade for pupil 6302 makes the test a graded one.
        TestHost.Sql("INSERT INTO tblDeclareTest_Grades (DeclareTestID, StudentID, Grade, StudentComment) VALUES (@p0, @p1, 17, N'')", id, StudentId(6302))
        Dim f As New Global.Melvirel.FrmEditTests
        f.Show()
        Pump()
        f.dgvEditTests.CurrentCell = f.dgvEditTests.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("DeclareTestID").Value) = id).Cells("Μάθημα")
        ' Two Yes answers, one for each of the two confirmations the delete asks.
        TestHost.Answers.Enqueue(DialogResult.Yes)
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdDeleteTest.PerformClick()
        Pump()
        Assert.Empty(Ids(f))
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM tblDeclareTest WHERE DeclareTestID=@p0", id).Rows(0)(0))
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM tblDeclareTest_Grades WHERE DeclareTestID=@p0", id).Rows(0)(0))
        ' One of the messages shown warns that grades are stored for the test.
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Υπάρχουν καταχωρημένες βαθμολογίες"))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>The listed tests are exported to an Excel workbook and printed.</summary>
    <Fact>
    Public Sub Tests_AreExportedToExcel_AndPrinted()
        DeclareTestGradesFixture()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        ' Inserted directly with TestType 2, period 6 and a subject used nowhere else, so its row
        ' can be found in the workbook.
        TestHost.Sql("INSERT INTO tblDeclareTest (tstTmSynd, tstSubject, tstTestDate, tstDecDate, tstPeriod, tstTeacher, tstWarned, tstWarnedTestsHash, tstActWarned, TestType, TestIncludeInReports) VALUES (@p0, N'Άλγεβρα Εξαγωγής', @p1, @p2, 6, @p3, 0, N'0', 0, 2, 1)", DeclareTestFixture.ClassName, today.AddDays(5), today, DeclareTestFixture.Maths)
        Global.Melvirel.mdCopyTablesToPublicVar.CopytblDeclareTestTable_()
        Dim f As New Global.Melvirel.FrmEditTests
        Try
            f.Show()
            Pump()
            ' Marks the time before the export so ShownWorkbook can find the workbook shown after
            ' it.
            Dim since = DateTime.Now
            f.cmdExport2Excel.PerformClick()
            Pump()
            Using book = RegistrationHost.ShownWorkbook(since, "Άλγεβρα Εξαγωγής")
                Assert.NotNull(book)
                Dim sheet = book.Worksheets.First(Function(w) w.CellsUsed().Any(Function(c) c.GetString() = "Άλγεβρα Εξαγωγής"))
                Dim cell = sheet.CellsUsed().First(Function(c) c.GetString() = "Άλγεβρα Εξαγωγής")
                Dim headers = sheet.Row(1).CellsUsed().Select(Function(c) c.GetString()).ToList()
                Assert.Contains("Μάθημα", headers)
                ' The found cell lies in the column headed "Μάθημα".
                Assert.Equal("Μάθημα", sheet.Cell(1, cell.Address.ColumnNumber).GetString())
                Dim row = sheet.Row(cell.Address.RowNumber).CellsUsed().Select(Function(c) c.GetString()).ToList()
                Assert.Contains(DeclareTestFixture.ClassName, row)
                ' TestType 2 is shown as "20 Λεπτά".
                Assert.Contains("20 Λεπτά", row)
            End Using

            Assert.NotNull(ActivityFixture.PrintMarked("EDITTESTS1", Sub() f.cmdPrint.PerformClick()))
            FormDriver.NoErrors()
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Every test of this class starts from the same seeded state.
    ''' </summary>
    Private Shared Sub DeclareTestGradesFixture()
        DeclareTestFixture.Seed()
    End Sub
End Class
