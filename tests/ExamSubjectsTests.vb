Imports System.Windows.Forms
Imports Xunit

''' <summary>FrmExams' first tabs: the exam subjects of an orientation group (TabPage1) and the exam timetable (TabPage2).</summary>
Public Class ExamSubjectsTests
    Inherits ExamFixture
    Implements IDisposable

    ''' <summary>Leaves the catalog and the settings as the exam test found them.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Restore()
    End Sub


    ''' <summary>
    ''' Opening from frmMain's Εξετάσεις button tidies the exam data: a row of a student who left
    ''' and a repeated row go, a student without a group gets the class letter as group, and the
    ''' teachers' timetable copy names that class's subjects by the class letter.
    ''' </summary>
    <Fact>
    Public Sub PreparesExamDataOnOpenFromMainMenu()
        Seed()
        SeedExamSubjects()
        Sql("INSERT INTO tblExams_Students (AM, ExamsSubject, facilities, ExamRoom, Supervisor) VALUES (8199, @p0, 1, N'', N'')", Greek)
        Sql("INSERT INTO tblExams_Students (AM, ExamsSubject, facilities, ExamRoom, Supervisor) VALUES (8101, @p0, 1, N'', N'')", Greek)
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (8107, N'Ηλιάδης', N'Ηλίας', N'Γ9', N'')")
        Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Πέμπτη', 1, N'Φυσική', N'Γ9', N'ΕΞ-103')", Teachers(2))
        Dim main As New Global.Melvirel.frmMain
        Dim shown = WhileShown(Of Global.Melvirel.FrmExams)(Sub() CallPrivate(main, "Button1_Click", main.cmdExams, EventArgs.Empty),
            Function(fx)
                Return Field(fx, "TimeTable2Use")
            End Function)
        Assert.Equal("tblExams_TeacherTimeTable", shown)
        Assert.Equal(0, Sql("SELECT COUNT(*) FROM tblExams_Students WHERE AM=8199").Rows(0)(0))
        Assert.Equal(1, Sql("SELECT COUNT(*) FROM tblExams_Students WHERE AM=8101 AND ExamsSubject=@p0", Greek).Rows(0)(0))
        Assert.Equal("Γ", Sql("SELECT OMP FROM Students WHERE AM=8107").Rows(0)(0))
        Assert.Equal({"Φυσική (Γ)"}, Sql("SELECT Subject FROM tblExams_TeacherTimeTable WHERE TmSynd=N'Γ9'").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        Sql("DELETE FROM Students WHERE AM=8107")
        Sql("DELETE FROM TimeTable WHERE TmSynd=N'Γ9'")
    End Sub

    ''' <summary>Delete removes the group's subjects and students and the whole timetable; Delete all empties every exam table.</summary>
    <Fact>
    Public Sub DeletesExamDataOfGroupAndAll()
        Seed()
        SeedTimeTable()
        Sql("INSERT INTO tblExams_Subjects (ExamsSubject, ExamsSubjectOMP, Separate, StartTime, EndTime) VALUES (N'Άλλο', N'Β ΟΜΠ 8', 1, N'00:00', N'00:00')")
        Dim f = Open()
        Try
            SelectOMP(f)
            Answers.Enqueue(DialogResult.Yes)
            f.cmdDelete.PerformClick()
            Assert.Equal({"Άλλο"}, Sql("SELECT ExamsSubject FROM tblExams_Subjects").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
            Assert.Equal(0, Sql("SELECT COUNT(*) FROM tblExams_Students").Rows(0)(0))
            Assert.Equal(0, Sql("SELECT COUNT(*) FROM tblExams_TimeTable").Rows(0)(0))
            Answers.Enqueue(DialogResult.Yes)
            f.cmdDeleteAll.PerformClick()
            Assert.Equal(0, Sql("SELECT COUNT(*) FROM tblExams_Subjects").Rows(0)(0))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Picking the group lists its timetable subjects, ticks those of four periods, and Save writes subjects and students.</summary>
    <Fact>
    Public Sub SavesExamSubjectsOfGroup()
        Seed()
        Dim f = Open()
        Try
            SelectOMP(f)
            Dim ticked = f.dgvSubjects.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Cells("Εξετάσεις").Value IsNot DBNull.Value AndAlso r.Cells("Εξετάσεις").Value).Select(Function(r) CStr(r.Cells("Μάθημα").Value)).ToList()
            Assert.Equal({Greek, Maths}.OrderBy(Function(s) s), ticked.OrderBy(Function(s) s))
            Assert.Equal(6, f.dgvStudents.RowCount)
            f.cmdSave.PerformClick()
            Dim subjects = Sql("SELECT ExamsSubject FROM tblExams_Subjects WHERE ExamsSubjectOMP=@p0 ORDER BY ExamsSubject", OMP)
            Assert.Equal({Greek, Maths}.OrderBy(Function(s) s), subjects.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
            Dim students = Sql("SELECT AM, ExamsSubject FROM tblExams_Students ORDER BY AM, ExamsSubject")
            Assert.Equal(10, students.Rows.Count)
            Assert.Equal(4, students.Select("ExamsSubject='" & Maths & "'").Length)
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>A language subject is saved with a Separate group of its own (one above the highest in use), so that the seating puts it in rooms of its own.</summary>
    <Fact>
    Public Sub SavesLanguageSubjectInSeparateGroup()
        Seed()
        For p = 1 To 4
            Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Παρασκευή', @p1, N'Αγγλικά κατ (Γ)', N'Γ8', N'ΕΞ-102')", Teachers(2), p)
        Next
        Dim f = Open()
        Try
            SelectOMP(f)
            f.cmdSave.PerformClick()
            Dim groups = Sql("SELECT ExamsSubject, Separate FROM tblExams_Subjects WHERE ExamsSubjectOMP=@p0 ORDER BY ExamsSubject", OMP).Rows.Cast(Of DataRow).Select(Function(r) r(0) & "=" & r(1))
            Assert.Equal({"Αγγλικά κατ (Γ)=2", Maths & "=1", Greek & "=1"}, groups)
        Finally
            f.Close()
            Sql("DELETE FROM TimeTable WHERE Subject=N'Αγγλικά κατ (Γ)' AND TeacherName LIKE N'Εξ %'")
        End Try
    End Sub

    ''' <summary>A subject whose name holds an apostrophe is saved with the group's other subjects and its students; none of them is lost.</summary>
    <Fact>
    Public Sub SavesSubjectWithApostrophe()
        Seed()
        Const Quoted As String = "Ιστορία Κύπρου Α' κατ (Γ)"
        For p = 1 To 4
            Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Παρασκευή', @p1, @p2, N'Γ8', N'ΕΞ-102')", Teachers(2), p, Quoted)
        Next
        Dim f = Open()
        Try
            SelectOMP(f)
            f.cmdSave.PerformClick()
            Dim subjects = Sql("SELECT ExamsSubject FROM tblExams_Subjects WHERE ExamsSubjectOMP=@p0 ORDER BY ExamsSubject", OMP).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)))
            Assert.Equal({Quoted, Maths, Greek}, subjects)
            Assert.Equal({"8104", "8105", "8106"}, Sql("SELECT AM FROM tblExams_Students WHERE ExamsSubject=@p0 ORDER BY AM", Quoted).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
            Assert.Equal(10, Sql("SELECT COUNT(*) FROM tblExams_Students WHERE ExamsSubject<>@p0", Quoted).Rows(0)(0))
        Finally
            f.Close()
            Sql("DELETE FROM TimeTable WHERE Subject=@p0", Quoted)
        End Try
    End Sub

    ''' <summary>In a school of type 2 the teachers' timetable copy names a class's subjects by the class letter once, also when a student without a group gets the class letter as group.</summary>
    <Fact>
    Public Sub NamesSubjectsByClassLetterOnceInSchoolType2()
        Seed()
        Sql("UPDATE Settings SET SchoolType=2")
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (8107, N'Ηλιάδης', N'Ηλίας', N'Γ9', N'')")
        Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Πέμπτη', 1, N'Φυσική', N'Γ9', N'ΕΞ-103')", Teachers(2))
        Dim f = Open()
        Try
            Assert.Equal({"Φυσική (Γ)"}, Sql("SELECT Subject FROM tblExams_TeacherTimeTable WHERE TmSynd=N'Γ9'").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        Finally
            f.Close()
            Sql("DELETE FROM TimeTable WHERE TmSynd=N'Γ9'")
        End Try
    End Sub
End Class

''' <summary>TabPage2: placing subjects on dates, the clash filter and day totals, moving, custom subjects, auto-scheduling, saving and deleting.</summary>
Public Class ExamTimeTableTests
    Inherits ExamFixture
    Implements IDisposable

    ''' <summary>Leaves the catalog and the settings as the exam test found them.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Restore()
    End Sub

    Private Shared ReadOnly Day1 As New Date(2026, 6, 1)
    Private Shared ReadOnly Day2 As New Date(2026, 6, 2)

    Private Shared Function SubjectsListed(f As Global.Melvirel.FrmExams) As List(Of String)
        Return CType(f.dgvExamSubjects.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Μάθημα"))).ToList()
    End Function

    Private Shared Sub Place(f As Global.Melvirel.FrmExams, subject As String, day As Date)
        f.dtExamDate.Value = day
        Application.DoEvents()
        Dim idx = SubjectsListed(f).IndexOf(subject)
        Assert.True(idx >= 0, subject & " is not offered for " & day.ToShortDateString())
        CallPrivate(f, "DgvExamSubjects_CellDoubleClick", f.dgvExamSubjects, New DataGridViewCellEventArgs(0, idx))
    End Sub

    Private Shared Function Saved() As List(Of String)
        Return Sql("SELECT ExamsSubject, ExamDate FROM tblExams_TimeTable ORDER BY ExamDate, ExamsSubject").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)) & "@" & CStr(r(1))).ToList()
    End Function

    ''' <summary>A subject placed on a day hides the subjects sharing its students for that day; the totals count the students of a day and of its neighbour days; Save writes the dates.</summary>
    <Fact>
    Public Sub PlacesSubjectsOnDatesAndSaves()
        Seed()
        SeedExamSubjects()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage2)
            f.cbTaxi.SelectedValue = "Γ"
            Pump()
            Place(f, Greek, Day1)
            ' Μαθηματικά shares four students with Νέα Ελληνικά, so it is no longer offered on that day.
            Assert.Empty(SubjectsListed(f))
            Place(f, Maths, Day2)
            Dim totals = CType(f.dgvTimeTableTotals.DataSource, DataTable)
            Assert.Equal("<-0 | 6 | 4->", totals.Rows(0)(Day1.ToString("ddd dd/MM/yy")))
            Assert.Equal("<-4 | 4 | 0->", totals.Rows(0)(Day2.ToString("ddd dd/MM/yy")))
            f.cmdSaveExamTimeTable.PerformClick()
            Assert.Equal({Greek & "@2026/06/01", Maths & "@2026/06/02"}, Saved())
            Assert.Contains(Messages, Function(m) m.Contains("αποθηκεύτηκαν"))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>The right-click submenu moves a subject to another date; a custom subject is added on the picked date and gets a subject row on Save.</summary>
    <Fact>
    Public Sub MovesSubjectAndAddsCustomSubject()
        Seed()
        SeedTimeTable()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage2)
            Dim tt = CType(f.dgvExamTimeTable.DataSource, DataTable)
            Dim col = tt.Columns.IndexOf(Day2.ToString("ddd dd/MM/yy"))
            f.dgvExamTimeTable.CurrentCell = f.dgvExamTimeTable(col, 0)
            CallPrivate(f, "dgvExamTimeTableContextMenu_SubItemClicked", New ToolStripMenuItem(New Date(2026, 6, 4).ToString("ddd dd/MM/yy")), EventArgs.Empty)
            f.dtExamDate.Value = New Date(2026, 6, 5)
            f.txtCustomSubject.Text = "Ελληνομάθεια"
            f.cmdAddCustomSubject.PerformClick()
            f.cmdSaveExamTimeTable.PerformClick()
            Assert.Equal({Greek & "@2026/06/01", Maths & "@2026/06/04", "Ελληνομάθεια@2026/06/05"}, Saved())
            Assert.Equal(1, Sql("SELECT COUNT(*) FROM tblExams_Subjects WHERE ExamsSubject=N'Ελληνομάθεια' AND ExamsSubjectOMP=N''").Rows(0)(0))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>A click on the timetable's top-left corner leaves the timetable and the cursor as they were.</summary>
    <Fact>
    Public Sub CornerClickLeavesTimetable()
        Seed()
        SeedTimeTable()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage2)
            CallPrivate(f, "DgvExamTimeTable_CellClick", f.dgvExamTimeTable, New DataGridViewCellEventArgs(-1, -1))
            Assert.Equal(Cursors.Default, f.Cursor)
            f.cmdSaveExamTimeTable.PerformClick()
            Assert.Equal({Greek & "@2026/06/01", Maths & "@2026/06/02"}, Saved())
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Auto-scheduling puts subjects that share a student on different days from today on; Delete all empties the timetable.</summary>
    <Fact>
    Public Sub AutoSchedulesWithoutClashesAndDeletesAll()
        Seed()
        SeedExamSubjects()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage2)
            f.cmdAuto.PerformClick()
            f.cmdSaveExamTimeTable.PerformClick()
            Dim rows = Sql("SELECT ExamsSubject, ExamDate FROM tblExams_TimeTable")
            Assert.Equal(2, rows.Rows.Count)
            Dim d1 = rows.Select("ExamsSubject='" & Greek & "'")(0)("ExamDate")
            Dim d2 = rows.Select("ExamsSubject='" & Maths & "'")(0)("ExamDate")
            Assert.NotEqual(d1, d2)
            Assert.True(String.CompareOrdinal(d1, Date.Today.ToString("yyyy/MM/dd")) >= 0)
            Answers.Enqueue(DialogResult.Yes)
            f.cmdTimeTable_DeleteAll.PerformClick()
            Assert.Equal(0, Sql("SELECT COUNT(*) FROM tblExams_TimeTable").Rows(0)(0))
        Finally
            f.Close()
        End Try
    End Sub
End Class
