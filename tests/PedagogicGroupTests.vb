' Exercises the pedagogic group screens opened from the main menu against a fixed seed. The seed
' has two pupils in one class, a chemistry teacher set as the current user, and a biology lesson
' in the same class taught by a second teacher. Seed clears and re-inserts the students, the user,
' the timetable rows and the settings, then refreshes the program's copies of the users and
' settings tables; each test calls it first. Cell and Choose drive the entry grid the way a
' teacher would, and Entry reads the saved row back from tblPO. Forms open through
' ModalScripts.RunFromMain with a menu handler's name, and the checks run inside its callback
' while the form is shown.
Imports System.IO
Imports Xunit

''' <summary>
''' The pedagogic-group jobs opened from frmMain's menu: a teacher's grades and remarks per class
''' and subject (frmPaidagogikesOmades) and the overview of a class with its print
''' (FrmPaidagogikesOmadesOverview).
''' </summary>
Public Class PedagogicGroupTests
    Private Const Teacher As String = "Χαραλάμπους Ιωάννα"
    Private Const TeacherGuid As String = "po-test-teacher"
    Private Const ClassName As String = "Ε5"
    Private Const Subject As String = "Χημεία"
    Private Const OtherSubject As String = "Βιολογία"
    Private Const OtherTeacher As String = "Ζαχαρίου Ορέστης"
    ''' <summary>
    ''' AM numbers of the two seeded pupils; StudentId turns them into database IDs for tblPO
    ''' queries.
    ''' </summary>
    Private Const S1 As Integer = 8401
    Private Const S2 As Integer = 8402
    ''' <summary>
    ''' Remarks exactly as the remark list offers them; the overview shows only their leading code,
    ''' such as Π01.
    ''' </summary>
    Private Const Remark1 As String = "Π01: ΚΑΤΑΒΑΛΛΕΙ ΠΟΛΛΗ ΠΡΟΣΠΑΘΕΙΑ"
    Private Const Remark3 As String = "Π03: ΧΡΕΙΑΖΕΤΑΙ ΜΕΓΑΛΥΤΕΡΗ ΠΡΟΣΠΑΘΕΙΑ"

    ''' <summary>A teacher of chemistry in a class of two, whose biology is taught by another teacher.</summary>
    Private Shared Sub Seed()
        ' Prepare and ModalScripts.Reset run first, so each test starts from the shared baseline
        ' with no leftover dialog answers.
        Prepare()
        ModalScripts.Reset()
        For Each am In {S1, S2}
            ' tblPO and StudentChoices rows are removed before the Students row, because they are
            ' found through that student's ID.
            Sql("DELETE FROM tblPO WHERE POStudentID IN (SELECT StudentID FROM Students WHERE AM=@p0)", am)
            Sql("DELETE FROM StudentChoices WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM=@p0)", am)
            Sql("DELETE FROM Students WHERE AM=@p0", am)
        Next
        Sql("DELETE FROM tblUsers WHERE xGUID=@p0", TeacherGuid)
        ' Both teachers' timetable rows are removed, so reruns do not add duplicate lessons.
        Sql("DELETE FROM TimeTable WHERE TeacherName IN (@p0, @p1)", Teacher, OtherTeacher)
        Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved) VALUES (N'poteacher', N'Ιωάννα', N'Χαραλάμπους', N'PO8400', N'ΧΗΜ', N'x', @p0, 2, 1)", TeacherGuid)
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (@p0, N'Κυπριανού', N'Άννα', @p1, N'')", S1, ClassName)
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (@p0, N'Λάμπρου', N'Πάνος', @p1, N'')", S2, ClassName)
        ' The chemistry lesson is the teacher's own. The biology lesson in the same class belongs
        ' to the other teacher, so the overview has two subject columns while the entry list
        ' offers only chemistry.
        Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Δευτέρα', 3, @p1, @p2, N'Χ1')", Teacher, Subject, ClassName)
        ' Here the teacher is @p2, so the arguments are given as subject, class, teacher.
        Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p2, N'Τρίτη', 4, @p0, @p1, N'Β1')", OtherSubject, ClassName, OtherTeacher)
        ' The grade scale key and the print options are reset to NULL, so later tests get the
        ' default behaviour.
        Sql("UPDATE Settings SET PO_GradeChoices_Key=NULL, DoNotPrintLegend=NULL, DoNotShowPrintButtonForPO=NULL")
        ' The current user's GUID and name are set before the users and settings tables are
        ' copied, so the program works as this teacher.
        Global.Melvirel.My.MySettings.Default.xGUID = TeacherGuid
        Global.Melvirel.MyModule.TeacherName = Teacher
        Global.Melvirel.mdCopyTablesToPublicVar.CopytblUsersTable_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
    End Sub

    Private Shared Function Entry(am As Integer) As DataRow
        ' Returns the pupil's tblPO row in the teacher's subject, or Nothing if there is none;
        ' SingleOrDefault throws on two rows, so a duplicate save fails the test.
        Return Sql("SELECT * FROM tblPO WHERE POStudentID=@p0 AND POSubject=@p1", StudentId(am), Subject).Rows.Cast(Of DataRow).SingleOrDefault()
    End Function

    ''' <summary>The grade or remark cell of a student, as the teacher picks it in the list.</summary>
    Private Shared Function Cell(f As Global.Melvirel.frmPaidagogikesOmades, am As Integer, field As String) As DataGridViewCell
        ' The new-row placeholder is skipped because it has no AM.
        Dim row = f.dgvStGC.Rows.Cast(Of DataGridViewRow)().Single(Function(r) Not r.IsNewRow AndAlso CInt(r.Cells("AM").Value) = am)
        ' The column is found by its bound field name, the same name the tblPO checks use.
        Dim col = f.dgvStGC.Columns.Cast(Of DataGridViewColumn)().Single(Function(c) c.DataPropertyName = field)
        Return row.Cells(col.Index)
    End Function

    ''' <summary>Picks a value in a student's cell, then moves on to the name of the other student, as the teacher does.</summary>
    Private Shared Sub Choose(f As Global.Melvirel.frmPaidagogikesOmades, am As Integer, field As String, value As String)
        Dim c = Cell(f, am, field)
        f.dgvStGC.CurrentCell = c
        ' The list opens on entering the cell (EditOnEnter, once the grid has the focus), and the teacher picks in it.
        If f.dgvStGC.EditingControl Is Nothing Then f.dgvStGC.BeginEdit(False)
        Dim list = CType(f.dgvStGC.EditingControl, ComboBox)
        ' FindStringExact gives -1 for a value not in the list, and setting -1 clears the
        ' selection.
        list.SelectedIndex = list.FindStringExact(value)
        ' Moving to the other pupil's AM cell ends the edit, so the picked value reaches the row
        ' the way a teacher's click would.
        f.dgvStGC.CurrentCell = Cell(f, If(am = S1, S2, S1), "AM")
    End Sub

    <Fact>
    Public Sub TeacherEntersChangesAndClearsGradesAndRemarks()
        Seed()
        ' today comes from the database server's clock, so it matches the date the save stores.
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        ModalScripts.RunFromMain(Of Global.Melvirel.frmPaidagogikesOmades)("MsMainMenu_PO_EnterData_Click",
            Sub(f)
                Dim rows = f.dgvTmSynd.Rows.Cast(Of DataGridViewRow)().ToList()
                ' Only the teacher's own class and subject are listed, written as class/subject.
                Assert.Equal({ClassName & "/" & Subject}, rows.Select(Function(r) r.Cells("Τμήμα/Συνδιδασκαλία").Value & "/" & r.Cells("Μάθημα").Value).ToArray())
                ' Making the row current and letting DoEvents run loads that class's pupils into
                ' the entry grid.
                f.dgvTmSynd.CurrentCell = rows(0).Cells(0)
                Application.DoEvents()
                ' The grades of the default scale (2) are offered.
                Dim gradeCol = CType(f.dgvStGC.Columns.Cast(Of DataGridViewColumn)().Single(Function(c) c.DataPropertyName = "Βαθμολογία"), DataGridViewComboBoxColumn)
                Assert.Contains("Ε2: 17 - 19", gradeCol.Items.Cast(Of Object).Select(Function(i) CStr(i)))
                Choose(f, S1, "Βαθμολογία", "Ε2: 17 - 19")
                Choose(f, S1, "Παρατήρηση", Remark1)
                Choose(f, S2, "Παρατήρηση", Remark3)
                ' The title ends in (*) while there are unsaved changes.
                Assert.EndsWith("(*)", f.Text)
                f.cmdSave.PerformClick()
                Dim e1 = Entry(S1)
                Assert.Equal(Teacher, e1("POTeacherName"))
                Assert.Equal("Ε2: 17 - 19", e1("POGrade"))
                Assert.Equal(Remark1, e1("POComments"))
                Assert.Equal(today, CDate(e1("PODate")))
                ' S2 was given only a remark, so its grade is stored as an empty string.
                Assert.Equal("", Entry(S2)("POGrade"))
                Assert.Equal(Remark3, Entry(S2)("POComments"))
                Assert.False(f.Text.EndsWith("(*)"))
                ' A change updates the entry; clearing both fields deletes it.
                Choose(f, S1, "Βαθμολογία", "Ε1: 19 - 20")
                f.cmdSave.PerformClick()
                Assert.Equal("Ε1: 19 - 20", Entry(S1)("POGrade"))
                ' The same POId shows that the change updated the existing row and did not add a
                ' new one.
                Assert.Equal(CInt(e1("POId")), CInt(Entry(S1)("POId")))
                ' S2 had no grade, so clearing its remark leaves both fields empty and the row is
                ' removed.
                Choose(f, S2, "Παρατήρηση", "")
                f.cmdSave.PerformClick()
                Assert.Null(Entry(S2))
                ' Closing with unsaved changes asks first; No keeps the window.
                Choose(f, S1, "Παρατήρηση", Remark3)
                ' The queued No answers the unsaved-changes question and the window stays; the Yes
                ' queued after it answers that question again when the form closes after the
                ' callback.
                TestHost.Answers.Enqueue(DialogResult.No)
                f.Close()
                Assert.True(f.Visible)
                TestHost.Answers.Enqueue(DialogResult.Yes)
            End Sub)
        ' Closing kept Remark1, and only the three explicit saves reported success, so answering
        ' Yes on close did not save the pending change.
        Assert.Equal(Remark1, Entry(S1)("POComments"))
        Assert.Equal(3, TestHost.Messages.Where(Function(m) m.Contains("Οι αλλαγές αποθηκεύτηκαν με επιτυχία")).Count())
    End Sub

    <Fact>
    Public Sub OverviewShowsTheRecentGradesOfTheClassAndPrints()
        Seed()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        Dim add = "INSERT INTO tblPO (POTeacherName, POStudentID, POGrade, POComments, POSubject, PODate) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)"
        ' Entries for both subjects fall within the last two months, each in its own subject
        ' column.
        Sql(add, Teacher, StudentId(S1), "Ε2: 17 - 19", Remark1, Subject, today)
        Sql(add, OtherTeacher, StudentId(S2), "Ε5: 10 - 13", Remark3, OtherSubject, today.AddDays(-3))
        ' Older than two months: not shown.
        Sql(add, Teacher, StudentId(S2), "Ε6: 01 - 09", "", Subject, today.AddMonths(-3))
        ' A group choice of S1: the overview's UNION meets S1's AM as a number and as text, one row.
        Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, N'Χημ-Ε5')", StudentId(S1))
        ' Files already in the PDF folder are listed first, so only a new PDF counts.
        Dim pdfDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim pdfBefore = If(Directory.Exists(pdfDir), Directory.GetFiles(pdfDir).ToList(), New List(Of String))
        ModalScripts.RunFromMain(Of Global.Melvirel.FrmPaidagogikesOmadesOverview)("MsMainMenu_PO_ViewData_Click",
            Sub(f)
                Assert.True(f.chkShowAll.Visible)
                Dim row = f.dgvTmSynd.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells("Τμήμα/Συνδιδασκαλία").Value) = ClassName)
                f.dgvTmSynd.CurrentCell = row.Cells(0)
                Application.DoEvents()
                Dim ov = f.dgvOverview
                Assert.Contains(Subject, ov.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name))
                Assert.Contains(OtherSubject, ov.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name))
                Dim r1 = ov.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CInt(r.Cells("AM").Value) = S1)
                Dim r2 = ov.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CInt(r.Cells("AM").Value) = S2)
                ' A cell joins the grade code and the remark code: "Ε2: 17 - 19" with Remark1
                ' gives "Ε2 : Π01".
                Assert.Equal("Ε2 : Π01", r1.Cells(Subject).Value)
                ' A subject with no entry for the pupil reads back as DBNull, not as an empty
                ' string.
                Assert.True(IsDBNull(r1.Cells(OtherSubject).Value))
                Assert.Equal("Ε5 : Π03", r2.Cells(OtherSubject).Value)
                ' S2's chemistry entry is three months old, so the cell stays empty.
                Assert.True(IsDBNull(r2.Cells(Subject).Value))
                Assert.True(f.cmdPrint.Visible)
                ' The print answer is armed before the click that opens the print dialog.
                ModalScripts.AcceptPrint()
                f.cmdPrint.PerformClick()
            End Sub)
        ' WaitFor polls until a new PDF appears, up to the limit of 60.
        Assert.True(WaitFor(Function() Directory.Exists(pdfDir) AndAlso Directory.GetFiles(pdfDir, "*.pdf").Except(pdfBefore).Any(), 60), "no PDF in " & pdfDir)
    End Sub

    <Fact>
    Public Sub SchoolOfType2ShowsAllClassesHidesAColumnAndPrintsCompact()
        Seed()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        Const S3 As Integer = 8403
        ' A third pupil in class Ζ7, whose only lesson is the other teacher's biology, so Ζ7
        ' appears only with show-all.
        Sql("DELETE FROM Students WHERE AM=@p0", S3)
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (@p0, N'Μάρκου', N'Ελένη', N'Ζ7', N'')", S3)
        Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Πέμπτη', 2, @p1, N'Ζ7', N'Β2')", OtherTeacher, OtherSubject)
        Dim add = "INSERT INTO tblPO (POTeacherName, POStudentID, POGrade, POComments, POSubject, PODate) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)"
        Sql(add, Teacher, StudentId(S1), "Ε2: 17 - 19", Remark1, Subject, today)
        Sql(add, OtherTeacher, StudentId(S2), "Ε5: 10 - 13", Remark3, OtherSubject, today)
        ' The current school type is kept and restored in Finally, because Settings is shared with
        ' other tests.
        Dim schoolType = Sql("SELECT SchoolType FROM Settings").Rows(0)(0)
        Sql("UPDATE Settings SET SchoolType=2")
        Dim since = DateTime.Now
        Try
            ModalScripts.RunFromMain(Of Global.Melvirel.FrmPaidagogikesOmadesOverview)("MsMainMenu_PO_ViewData_Click",
                Sub(f)
                    Dim classes = Function() f.dgvTmSynd.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("Τμήμα/Συνδιδασκαλία").Value)).ToArray()
                    ' Before show-all is ticked, only the teacher's own class is listed.
                    Assert.Equal({ClassName}, classes())
                    ' Every class with lessons and students, for a teacher of privilege 3 or less.
                    f.chkShowAll.Checked = True
                    Assert.Contains("Ζ7", classes())
                    f.dgvTmSynd.CurrentCell = f.dgvTmSynd.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = ClassName).Cells(0)
                    Application.DoEvents()
                    ' The column chooser of the header corner hides the other subject.
                    CallPrivate(f, "DgvOverview_CellMouseClick", f.dgvOverview, New DataGridViewCellMouseEventArgs(-1, -1, 1, 1, New MouseEventArgs(MouseButtons.Right, 1, 1, 1, 0)))
                    ' The chooser is a private field, so it is read through reflection.
                    Dim chooser = CType(GetType(Global.Melvirel.FrmPaidagogikesOmadesOverview).GetField("mCheckedListBox", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), CheckedListBox)
                    Dim other = chooser.Items.IndexOf(OtherSubject)
                    ' Subject columns start checked in the chooser; unchecking one hides only that
                    ' column.
                    Assert.True(chooser.GetItemChecked(other))
                    chooser.SetItemChecked(other, False)
                    Assert.False(f.dgvOverview.Columns(OtherSubject).Visible)
                    Assert.True(f.dgvOverview.Columns(Subject).Visible)
                    Assert.True(f.chkPrintCompact.Visible)
                    f.chkPrintCompact.Checked = True
                    ModalScripts.AcceptPrint()
                    f.cmdPrint.PerformClick()
                End Sub)
        Finally
            Sql("UPDATE Settings SET SchoolType=@p0", schoolType)
        End Try
        ' Under libgdiplus the text of this print does not reach the PDF: only that a page came out is checked.
        Assert.NotNull(RegistrationHost.WaitForPdf(since, Function(file) RegistrationHost.PdfPages(file) > 0))
    End Sub

    ''' <summary>Two recent entries of a student in one subject with different text still give the overview, with one of them in the cell.</summary>
    <Fact>
    Public Sub OverviewIsBuilt_WithTwoRecentEntriesOfAStudentInOneSubject()
        Seed()
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        Dim add = "INSERT INTO tblPO (POTeacherName, POStudentID, POGrade, POComments, POSubject, PODate) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)"
        Sql(add, Teacher, StudentId(S1), "Ε2: 17 - 19", Remark1, Subject, today)
        ' Both entries are within two months, so the overview query meets two rows for one pupil
        ' and one subject.
        Sql(add, Teacher, StudentId(S1), "Ε5: 10 - 13", Remark3, Subject, today.AddDays(-3))
        ' cell is filled inside the callback and checked after the form has closed.
        Dim cell As Object = Nothing
        ModalScripts.RunFromMain(Of Global.Melvirel.FrmPaidagogikesOmadesOverview)("MsMainMenu_PO_ViewData_Click",
            Sub(f)
                f.dgvTmSynd.CurrentCell = f.dgvTmSynd.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells("Τμήμα/Συνδιδασκαλία").Value) = ClassName).Cells(0)
                Application.DoEvents()
                cell = f.dgvOverview.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CInt(r.Cells("AM").Value) = S1).Cells(Subject).Value
            End Sub)
        ' Either entry is accepted, because the test does not fix which of the two the overview
        ' keeps.
        Assert.Contains(CStr(cell), {"Ε2 : Π01", "Ε5 : Π03"})
    End Sub
End Class
