Imports System.Windows.Forms
Imports Xunit

''' <summary>TabPage7 Επιτηρήσεις: supervisors per session (tab 12), per teacher (tab 13), the checks (tabs 19, 20) and teacher availability (tab 25).</summary>
Public Class ExamSupervisionTests
    Inherits ExamFixture
    Implements IDisposable

    ''' <summary>Leaves the catalog and the settings as the exam test found them.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Restore()
    End Sub


    Friend Shared Function RoomRow(f As Global.Melvirel.FrmExams, room As String) As DataGridViewRow
        Return f.dgvRoomsForExams.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("Αίθουσα").Value) = room)
    End Function

    Private Shared Function Supervisors(subject As String) As List(Of String)
        Return Sql("SELECT AM, ExamRoom, Supervisor FROM tblExams_Students WHERE ExamsSubject=@p0 ORDER BY AM", subject).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)) & " " & CStr(r(1)) & " " & CStr(r(2))).ToList()
    End Function

    ''' <summary>Tab 12: the rooms of the first session with their student counts; the supervisors picked are saved for the room's students and counted in the totals, where a class-A section's teacher counts the papers of the subject as the load renames it.</summary>
    <Fact>
    Public Sub SavesSupervisorsOfSession()
        Seed()
        SeedSeating()
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (8107, N'Ηλιάδη', N'Ήρα', N'Α1', N'')")
        Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Παρασκευή', 1, N'Γεωγραφία', N'Α1', N'')", Teachers(2))
        Sql("INSERT INTO tblExams_TimeTable (ExamsSubject, ExamDate, StartTime, EndTime) VALUES (N'Γεωγραφία (Α)', N'2026/06/02', N'08:00', N'10:00')")
        Sql("INSERT INTO tblExams_Students (AM, ExamsSubject, facilities, ExamRoom, Supervisor) VALUES (8107, N'Γεωγραφία (Α)', 1, N'', N'')")
        Global.Melvirel.mdCopyTablesToPublicVar.CopyAllTables()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage7)
            Assert.Equal(2, f.dgvRoomsPerDateTime.RowCount)
            Assert.Equal({"ΕΞ-101 2", "ΕΞ-102 2", "ΕΞ-103 2"}, f.dgvRoomsForExams.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Αίθουσα").Value & " " & r.Cells("Μαθ.").Value))
            RoomRow(f, "ΕΞ-101").Cells("Επιτηρητής").Value = Teachers(2)
            RoomRow(f, "ΕΞ-102").Cells("Επιτηρητής").Value = Teachers(1)
            f.cmdSaveSups.PerformClick()
            Pump()
            ' The totals: papers of the teachers' own exam subjects, and the supervisions saved.
            Dim totals = f.dgvTotals.Rows.Cast(Of DataGridViewRow).ToDictionary(Function(r) CStr(r.Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Value))
            Assert.Equal(6, CInt(totals(Teachers(0)).Cells("Γρ.").Value))
            Assert.Equal(4, CInt(totals(Teachers(1)).Cells("Γρ.").Value))
            Assert.Equal(1, CInt(totals(Teachers(2)).Cells("Γρ.").Value))
            Assert.Equal(1, CInt(totals(Teachers(2)).Cells("Ε").Value))
            Assert.Equal({"8101 ΕΞ-101 " & Teachers(2), "8102 ΕΞ-101 " & Teachers(2), "8103 ΕΞ-102 " & Teachers(1), "8104 ΕΞ-102 " & Teachers(1), "8105 ΕΞ-103 ", "8106 ΕΞ-103 "}, Supervisors(Greek))
            Assert.All(Supervisors(Maths), Sub(s) Assert.EndsWith(" ", s))
        Finally
            f.Close()
        End Try
    End Sub

    Private Shared Function ExtraDuties() As List(Of String)
        Return Sql("SELECT ExamRoom, Comment, ExamsSubject, ExamDate, StartTime FROM tblExams_ExtraRooms ORDER BY Comment, ExamRoom").Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(v) CStr(v)))).ToList()
    End Function

    ''' <summary>Tab 12: an extra duty typed in dgvExtraSup is added twice and listed with the rooms; one is deleted.</summary>
    <Fact>
    Public Sub AddsAndDeletesExtraDuty()
        Seed()
        SeedSeating()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage7)
            With f.dgvExtraSup.Rows(0)
                .Cells("Αίθουσα").Value = "ΕΞ-101"
                .Cells("Σχόλια").Value = "Διάδρομος"
                .Cells("Ποσότητα").Value = 2
                .Cells("Μάθημα").Value = Greek
            End With
            f.cmdAddSup.PerformClick()
            Pump()
            Assert.Equal({"ΕΞ-101 Διάδρομος " & Greek & " 2026/06/01 08:00", "ΕΞ-101 Διάδρομος " & Greek & " 2026/06/01 08:00"}, ExtraDuties())
            Dim extra = f.dgvRoomsForExams.Rows.Cast(Of DataGridViewRow).Where(Function(r) CInt(r.Cells("tblExams_ExtraRoomsID").Value) <> 0).ToList()
            Assert.Equal(2, extra.Count)
            Assert.All(extra, Sub(r) Assert.Equal("Διάδρομος", r.Cells("Σχόλια").Value))
            f.dgvRoomsForExams.ClearSelection()
            f.dgvRoomsForExams.CurrentCell = extra(0).Cells("Αίθουσα")
            extra(0).Cells("Αίθουσα").Selected = True
            CallPrivate(f, "DgvRoomsForExams_CellClick", f.dgvRoomsForExams, New DataGridViewCellEventArgs(extra(0).Cells("Αίθουσα").ColumnIndex, extra(0).Index))
            Assert.True(f.cmdDeleteSup.Enabled)
            f.cmdDeleteSup.PerformClick()
            Pump()
            Assert.Single(ExtraDuties())
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 12: with no duty typed in, Add offers the automatic list: accommodations for a deaf student's room, a transcriber for code 7, and substitutes.</summary>
    <Fact>
    Public Sub AddsAutomaticExtraDuties()
        Seed()
        SeedSeating()
        Sql("UPDATE tblExams_Students SET facilities=2 WHERE AM=8103")
        Sql("INSERT INTO tblSpecialNeedsStudents (AM, category, diefkolynseis) VALUES (8103, N'ΚΟ', N'1')")
        Sql("INSERT INTO tblSpecialNeedsStudents (AM, category, diefkolynseis) VALUES (8106, N'', N'7')")
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage7)
            f.dgvRoomsPerDateTime.Rows(0).Selected = True
            Answers.Enqueue(DialogResult.Yes)
            f.cmdAddSup.PerformClick()
            Pump()
            Assert.Equal({"Αναπλήρωση Αναπλήρωση " & Greek & " 2026/06/01 08:00", "Αναπλήρωση Αναπλήρωση " & Greek & " 2026/06/01 08:00",
                          "ΕΞ-102 Διευκολύνσεις " & Greek & " 2026/06/01 08:00", "ΕΞ-103 Μεταγραφέας " & Greek & " 2026/06/01 08:00"}, ExtraDuties())
            Assert.Contains(Messages, Function(m) m.Contains("Θέλετε να προστεθούν αυτόματα"))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 12: a supervisor picked in the first session and saved through the unsaved-changes prompt, on clicking the second session, goes to the first session's room.</summary>
    <Fact>
    Public Sub SavesSupervisorsToEditedSessionFromPrompt()
        Seed()
        SeedSeating()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage7)
            f.dgvRoomsForExams.CurrentCell = RoomRow(f, "ΕΞ-101").Cells("Επιτηρητής")
            f.dgvRoomsForExams.BeginEdit(True)
            f.dgvRoomsForExams.EditingControl.Text = Teachers(2)
            f.dgvRoomsForExams.EndEdit()
            Answers.Enqueue(DialogResult.Yes)
            f.dgvRoomsPerDateTime.CurrentCell = f.dgvRoomsPerDateTime.Rows(1).Cells("Ημερομηνία")
            Pump()
            Assert.Contains(Messages, Function(m) m.Contains("Θέλετε να αποθηκεύσετε τις αλλαγές;"))
            ' Only the first session's room has the supervisor, none of the second's.
            Assert.Equal({"8101 ΕΞ-101 " & Teachers(2), "8102 ΕΞ-101 " & Teachers(2)}, Supervisors(Greek).Concat(Supervisors(Maths)).Where(Function(s) Not s.EndsWith(" ")))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 12: opening it moves each extra duty to its own subject's session (CleanSups's UPDATE … FROM, as SQL Server runs it).</summary>
    <Fact>
    Public Sub MovesExtraDutiesToTheirSubjectsSessions()
        Seed()
        SeedSeating()
        ' Two extra duties left on a day that is no longer a session.
        For Each d In {({"ΕΞ-101", Greek}), ({"ΕΞ-102", Maths})}
            Sql("INSERT INTO tblExams_ExtraRooms (ExamRoom, Comment, ExamDate, StartTime, Supervisor, ExamsSubject) VALUES (@p0, N'Διάδρομος', N'2026/05/04', N'09:00', N'', @p1)", d(0), d(1))
        Next
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage7)
            Assert.Equal({"ΕΞ-101 Διάδρομος " & Greek & " 2026/06/01 08:00", "ΕΞ-102 Διάδρομος " & Maths & " 2026/06/02 08:00"}, ExtraDuties())
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 12: clearing the supervisors of the selected dates keeps the others; clearing all empties every one.</summary>
    <Fact>
    Public Sub ClearsSupervisors()
        Seed()
        SeedSeating()
        Sql("UPDATE tblExams_Students SET Supervisor=@p0 WHERE ExamRoom=N'ΕΞ-101'", Teachers(2))
        Sql("UPDATE tblExams_Students SET Supervisor=@p0 WHERE ExamRoom=N'ΕΞ-102'", Teachers(1))
        Sql("INSERT INTO tblExams_ExtraRooms (ExamRoom, Comment, ExamDate, StartTime, Supervisor, ExamsSubject) VALUES (N'ΕΞ-101', N'Διάδρομος', N'2026/06/01', N'08:00', @p0, @p1)", Teachers(0), Greek)
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage7)
            f.dgvRoomsPerDateTime.ClearSelection()
            f.dgvRoomsPerDateTime.Rows(0).Selected = True
            Answers.Enqueue(DialogResult.Yes)
            Answers.Enqueue(DialogResult.Yes)
            f.cmdDeleteSups.PerformClick()
            Pump()
            Assert.All(Supervisors(Greek), Sub(s) Assert.EndsWith(" ", s))
            Assert.Equal({"8101 ΕΞ-101 " & Teachers(2), "8102 ΕΞ-101 " & Teachers(2), "8104 ΕΞ-102 " & Teachers(1), "8105 ΕΞ-102 " & Teachers(1)}, Supervisors(Maths))
            Assert.Empty(ExtraDuties())
            Answers.Enqueue(DialogResult.Yes)
            f.cmdDeleteAllSups.PerformClick()
            Pump()
            Assert.All(Supervisors(Maths), Sub(s) Assert.EndsWith(" ", s))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Tab 12, automatic assignment: every room of every session gets a supervisor, no teacher
    ''' supervises twice on one day, and a teacher marked unavailable for a session is not chosen.
    ''' </summary>
    <Fact>
    Public Sub AutoAssignsSupervisorsByTheRules()
        Seed()
        SeedSeating()
        ' Two more teachers of the school, so that a day of three rooms has enough supervisors without the unavailable one.
        Dim all = Teachers.Concat({"Εξ Δημητρίου Δέσποινα", "Εξ Ευσταθίου Ελένη"}).ToList()
        For Each t In all.Skip(3)
            Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Παρασκευή', 1, @p1, N'Γ8', N'ΕΞ-103')", t, Religion)
        Next
        For Each t In all
            For Each d In {"2026/06/01", "2026/06/02"}
                Sql("INSERT INTO tblExams_AvailableTeachers (TeacherName, ExamDate, StartTime, available) VALUES (@p0, @p1, N'08:00', 1)", t, d)
            Next
        Next
        Sql("UPDATE tblExams_AvailableTeachers SET available=0 WHERE TeacherName=@p0 AND ExamDate=N'2026/06/01'", Teachers(1))
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage7)
            f.dgvRoomsPerDateTime.SelectAll()
            Answers.Enqueue(DialogResult.Yes)
            f.btAutoSup.PerformClick()
            Pump()
            Dim rows = Sql("SELECT DISTINCT tt.ExamDate, s.ExamRoom, s.Supervisor FROM tblExams_Students s JOIN tblExams_TimeTable tt ON tt.ExamsSubject=s.ExamsSubject").Rows.Cast(Of DataRow).ToList()
            Assert.Equal(5, rows.Count)
            Assert.All(rows, Sub(r) Assert.NotEqual("", CStr(r("Supervisor"))))
            Assert.All(rows.GroupBy(Function(r) CStr(r("ExamDate")) & CStr(r("Supervisor"))), Sub(g) Assert.Single(g))
            Assert.DoesNotContain(rows, Function(r) CStr(r("ExamDate")) = "2026/06/01" AndAlso CStr(r("Supervisor")) = Teachers(1))
            Assert.Contains(Messages, Function(m) m.Contains("ΔΕΝ έχουν ανατεθεί: 0"))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>The CellValidating arguments a finished edit raises (their constructor is not public).</summary>
    Friend Shared Function Validating(col As Integer, row As Integer, value As Object) As DataGridViewCellValidatingEventArgs
        Return CType(Activator.CreateInstance(GetType(DataGridViewCellValidatingEventArgs), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public, Nothing, New Object() {col, row, value}, Nothing), DataGridViewCellValidatingEventArgs)
    End Function

    ''' <summary>Tab 13: each teacher's room per session; a room picked in the grid gives the teacher that room's students; the column chooser hides a session; Excel gets the overview.</summary>
    <Fact>
    Public Sub ShowsAndEditsSupervisionPerTeacher()
        Seed()
        SeedSeating()
        Sql("UPDATE tblExams_Students SET Supervisor=@p0 WHERE ExamRoom=N'ΕΞ-101' AND ExamsSubject=@p1", Teachers(2), Greek)
        Sql("UPDATE tblExams_Students SET Supervisor=@p0 WHERE ExamRoom=N'ΕΞ-102' AND ExamsSubject=@p1", Teachers(1), Greek)
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage7)
            ShowTab(f.TabControl4, f.TabPage13)
            Dim grid = f.dgvTeacherSup
            Dim day1 = New Date(2026, 6, 1).ToString("ddd dd/MM/yyyy") & " 08:00"
            Dim row = Function(t As String) grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Value) = t)
            Assert.Equal("ΕΞ-101", row(Teachers(2)).Cells(day1).Value)
            Assert.Equal("ΕΞ-102", row(Teachers(1)).Cells(day1).Value)
            CallPrivate(f, "DgvTeacherSup_CellValidating", grid, Validating(grid.Columns(day1).Index, row(Teachers(0)).Index, "ΕΞ-103"))
            Assert.Equal({"8105 ΕΞ-103 " & Teachers(0), "8106 ΕΞ-103 " & Teachers(0)}, Supervisors(Greek).Where(Function(s) s.Contains("ΕΞ-103")))
            ' The column chooser: a right click on the corner lists the columns; unticking one hides it.
            CallPrivate(f, "DgvTeacherSup_CellMouseClick", grid, New DataGridViewCellMouseEventArgs(-1, -1, 0, 0, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0)))
            Dim chooser = CType(Field(f, "mCheckedListBox"), CheckedListBox)
            Dim item = chooser.Items.IndexOf(day1)
            chooser.SetItemChecked(item, False)
            CType(Field(f, "mPopup"), ToolStripDropDown).Close()
            Assert.False(grid.Columns(day1).Visible)
            Dim since = DateTime.Now
            f.btnExportdgvTeacherSup2Excel.PerformClick()
            Dim rows = ExportedRows(since)
            Dim header = rows(0).ToList()
            Dim sheetRow = rows.First(Function(r) r(header.IndexOf("ΟΝΟΜΑΤΕΠΩΝΥΜΟ")) = Teachers(2))
            Assert.Equal("ΕΞ-101 (Ε)", sheetRow(header.IndexOf(New Date(2026, 6, 1).ToString("ddd dd/MM/yyyy") & " 08:00")).Trim())
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 13: an extra room picked in a session is claimed, and cleared, in that session only, though a room of that name stands in the other session too.</summary>
    <Fact>
    Public Sub PicksExtraRoomOfItsOwnSession()
        Seed()
        SeedSeating()
        Sql("INSERT INTO tblExams_ExtraRooms (ExamRoom, Comment, ExamDate, StartTime, Supervisor, ExamsSubject) VALUES (N'ΕΞ-104', N'Διάδρομος', N'2026/06/01', N'08:00', N'', @p0)", Greek)
        Sql("INSERT INTO tblExams_ExtraRooms (ExamRoom, Comment, ExamDate, StartTime, Supervisor, ExamsSubject) VALUES (N'ΕΞ-104', N'Διάδρομος', N'2026/06/02', N'08:00', N'', @p0)", Maths)
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage7)
            ShowTab(f.TabControl4, f.TabPage13)
            Dim grid = f.dgvTeacherSup
            Dim day = Function(d As Integer) grid.Columns(New Date(2026, 6, d).ToString("ddd dd/MM/yyyy") & " 08:00").Index
            Dim row = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Value) = Teachers(0)).Index
            Dim extra = Function() Sql("SELECT ExamDate, Supervisor FROM tblExams_ExtraRooms ORDER BY ExamDate").Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1)).ToList()
            CallPrivate(f, "DgvTeacherSup_CellValidating", grid, Validating(day(2), row, "ΕΞ-104"))
            Assert.Equal({"2026/06/01 ", "2026/06/02 " & Teachers(0)}, extra())
            Sql("UPDATE tblExams_ExtraRooms SET Supervisor=@p0", Teachers(0))
            grid(day(2), row).Value = "ΕΞ-104"
            CallPrivate(f, "DgvTeacherSup_CellValidating", grid, Validating(day(2), row, ""))
            Assert.Equal({"2026/06/01 " & Teachers(0), "2026/06/02 "}, extra())
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>The checks' data: supervisors of both sessions (one outside the school, one room of day 2 without), an unavailable supervisor, a parent supervising the child, extra duties.</summary>
    Private Shared Sub SeedChecks()
        SeedSeating()
        Sql("UPDATE tblExams_Students SET Supervisor=@p0 WHERE ExamRoom=N'ΕΞ-101' AND ExamsSubject=@p1", Teachers(2), Greek)
        Sql("UPDATE tblExams_Students SET Supervisor=@p0 WHERE ExamRoom=N'ΕΞ-102' AND ExamsSubject=@p1", Teachers(1), Greek)
        Sql("UPDATE tblExams_Students SET Supervisor=@p0 WHERE ExamRoom=N'ΕΞ-103' AND ExamsSubject=@p1", Teachers(0), Greek)
        Sql("UPDATE tblExams_Students SET Supervisor=N'Εξ Δημητρίου Δέσποινα' WHERE ExamRoom=N'ΕΞ-101' AND ExamsSubject=@p0", Maths)
        Sql("INSERT INTO tblExams_ExtraRooms (ExamRoom, Comment, ExamDate, StartTime, Supervisor, ExamsSubject) VALUES (N'Διάδρομος', N'Διάδρομος', N'2026/06/01', N'08:00', @p0, @p1)", Teachers(2), Greek)
        Sql("INSERT INTO tblExams_ExtraRooms (ExamRoom, Comment, ExamDate, StartTime, Supervisor, ExamsSubject) VALUES (N'Αναπλήρωση', N'Αναπλήρωση', N'2026/06/01', N'08:00', N'', @p0)", Greek)
        Sql("INSERT INTO tblExams_AvailableTeachers (TeacherName, ExamDate, StartTime, available) VALUES (@p0, N'2026/06/01', N'08:00', 0)", Teachers(1))
        Sql("UPDATE tblRegistration_Students SET F_MobPhone=N'99810200' WHERE AM=8105")
        Global.Melvirel.mdCopyTablesToPublicVar.CopytblUsersTable_()
    End Sub

    Private Shared Function Check(f As Global.Melvirel.FrmExams, key As Integer, ParamArray cols() As Integer) As List(Of String)
        f.cbOtherChecks.SelectedValue = key
        Pump()
        Return Cells(f.dgvOtherChecks, cols)
    End Function

    Private Shared Function Cells(grid As DataGridView, ParamArray cols() As Integer) As List(Of String)
        Return grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) String.Join("|", cols.Select(Function(c) Convert.ToString(r.Cells(c).Value)))).ToList()
    End Function

    ''' <summary>Tab 19: double supervisions on a day, a parent supervising the child, and the possible swaps for a teacher and date.</summary>
    <Fact>
    Public Sub ChecksDoubleDutiesParentsAndSwaps()
        Seed()
        SeedChecks()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage7)
            ShowTab(f.TabControl4, f.TabPage18)
            Assert.Equal({"2026/06/01|" & Teachers(2) & "|2"}, Cells(f.dgvDoubleSups, 0, 1, 2))
            Assert.Equal({Teachers(0) & "|ΕΞ-103|8105|01/06/2026"}, Cells(f.dgvSup2Child, 0, 1, 4, 5))
            f.cmbTeachers.SelectedIndex = f.cmbTeachers.FindStringExact(Teachers(2))
            Pump()
            f.cmbDates.SelectedIndex = f.cmbDates.FindStringExact("2026/06/01")
            Pump()
            Assert.Equal({"Εξ Δημητρίου Δέσποινα|2026/06/02|08:00|Επιτήρηση"}, Cells(f.dgvPossibleChanges, 0, 1, 2, 3))
            Assert.Equal({"Διάδρομος", "Επιτήρηση"}, f.lblcmm.Text.Split(New String() {", "}, StringSplitOptions.None).OrderBy(Function(t) t))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 20: the consistency checks find what each is for; the teacher-of-own-students check lists the rooms the teacher could take instead; Excel gets the list.</summary>
    <Fact>
    Public Sub RunsConsistencyChecks()
        Seed()
        SeedChecks()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage7)
            ShowTab(f.TabControl4, f.TabPage18)
            ShowTab(f.TabControl5, f.TabPage20)
            Assert.Equal({"8104|", "8105|"}, Check(f, 0, 0, 6).OrderBy(Function(s) s))
            Assert.Equal({"Αναπλήρωση|Αναπλήρωση|2026/06/01"}, Check(f, 1, 0, 1, 2))
            Assert.Equal({Maths & "|2026/06/02|ΕΞ-102"}, Check(f, 2, 0, 1, 3))
            Assert.Equal({"ΕΞ-101|2", "ΕΞ-102|2", "ΕΞ-103|2"}, Check(f, 4, 0, 1))
            Assert.Equal({"Εξ Δημητρίου Δέσποινα"}, Check(f, 5, 0))
            Assert.Equal(5, Check(f, 6, 0).Count)
            Assert.Equal({Teachers(1) & "|" & Greek & "|2026/06/01"}, Check(f, 7, 0, 1, 2))
            Assert.Equal({Teachers(0) & "|ΕΞ-103|" & Greek & "|2"}, Check(f, 8, 0, 3, 4, 5))
            f.dgvOtherChecks.CurrentCell = f.dgvOtherChecks(0, 0)
            Pump()
            Assert.Equal({"Αναπλήρωση|" & Greek & "|Αναπλήρωση", "Διάδρομος|" & Greek & "|Διάδρομος"}, Cells(f.dgvOtherChecks_ExtraInfo, 0, 1, 2))
            Dim since = DateTime.Now
            f.cmdExportOtherChecks2Excel.PerformClick()
            Dim rows = ExportedRows(since)
            Assert.Equal("TeacherName", rows(0)(0))
            Assert.Equal(Teachers(0), rows(1)(0))
        Finally
            f.Close()
        End Try
    End Sub

    Private Shared Function Availability() As List(Of String)
        Return Sql("SELECT TeacherName, ExamDate, StartTime, available FROM tblExams_AvailableTeachers WHERE TeacherName LIKE N'Εξ %' ORDER BY TeacherName, ExamDate").Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(v) CStr(v)))).ToList()
    End Function

    Private Shared Function Key(d As Date) As String
        Return d.ToString("ddd - dd/MM") & " 08:00"
    End Function

    ''' <summary>Tab 25: the stored availability is shown (1 when no row), a change and a copy from the header menu are saved as rows of 0 and 2, and reset deletes them all.</summary>
    <Fact>
    Public Sub SetsSavesAndResetsAvailability()
        Seed()
        SeedSeating()
        Sql("INSERT INTO tblExams_AvailableTeachers (TeacherName, ExamDate, StartTime, available) VALUES (@p0, N'2026/06/01', N'08:00', 0)", Teachers(1))
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage7)
            ShowTab(f.TabControl4, f.TabPage25)
            Dim grid = f.dgvTeacherAvailability
            Dim day1 = Key(New Date(2026, 6, 1)), day2 = Key(New Date(2026, 6, 2))
            Dim row = Function(t As String) grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("Ονοματεπώνυμο").Value) = t)
            Assert.Equal(0, CInt(row(Teachers(1)).Cells(day1).Value))
            Assert.Equal(1, CInt(row(Teachers(0)).Cells(day1).Value))
            row(Teachers(2)).Cells(day2).Value = 2
            ' The header menu copies day 1 into day 2: Teachers(1) becomes unavailable there too.
            ExamParametersTests.RightClick(f, "dgvTeacherAvailability_MouseDown", grid, grid.Columns(day2).Index, -1)
            Dim copy = CType(f.dgvTeacherAvailabilityContextMenu.Items(0), ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = "από " & day1 & " σε " & day2)
            CallPrivate(f, "dgvTeacherAvailabilityContextMenu_SubItemClicked", copy, EventArgs.Empty)
            row(Teachers(2)).Cells(day2).Value = 2
            f.cmdSaveAvailableTeachers.PerformClick()
            Assert.Equal({Teachers(1) & " 2026/06/01 08:00 0", Teachers(1) & " 2026/06/02 08:00 0", Teachers(2) & " 2026/06/02 08:00 2"}, Availability())
            Answers.Enqueue(DialogResult.Yes)
            f.btnResetTeacherAvailability.PerformClick()
            Assert.Empty(Availability())
            Assert.Equal(1, CInt(row(Teachers(1)).Cells(day1).Value))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 25: loading from the timetable makes a teacher who teaches a morning block on a weekday unavailable at that weekday's morning session (Monday and the accented Τρίτη alike).</summary>
    <Fact>
    Public Sub LoadsAvailabilityFromTimetable()
        Seed()
        SeedSeating()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage7)
            ShowTab(f.TabControl4, f.TabPage25)
            Dim grid = f.dgvTeacherAvailability
            Dim day1 = Key(New Date(2026, 6, 1)), day2 = Key(New Date(2026, 6, 2))
            f.cmdLoadAvailableTeachersFromTimeTable.PerformClick()
            Dim row = Function(t As String) grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("Ονοματεπώνυμο").Value) = t)
            ' Teachers(0) teaches periods 1-4 on Δευτέρα and Τρίτη; the others not on those days.
            Assert.Equal({0, 0}, {CInt(row(Teachers(0)).Cells(day1).Value), CInt(row(Teachers(0)).Cells(day2).Value)})
            Assert.Equal({1, 1, 1, 1}, {CInt(row(Teachers(1)).Cells(day1).Value), CInt(row(Teachers(1)).Cells(day2).Value), CInt(row(Teachers(2)).Cells(day1).Value), CInt(row(Teachers(2)).Cells(day2).Value)})
            f.cmdSaveAvailableTeachers.PerformClick()
            Assert.Equal({Teachers(0) & " 2026/06/01 08:00 0", Teachers(0) & " 2026/06/02 08:00 0"}, Availability())
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 12: selecting a teacher in the totals marks in bold the sessions in which the teacher's own subject is examined, and OrangeRed the session the teacher already supervises.</summary>
    <Fact>
    Public Sub MarksSessionsOfTeachersOwnSubject()
        Seed()
        SeedSeating()
        Sql("UPDATE tblExams_Students SET Supervisor=@p0 WHERE ExamsSubject=@p1", Teachers(0), Maths)
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage7)
            Dim row = f.dgvTotals.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Value) = Teachers(0))
            f.dgvTotals.CurrentCell = row.Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ")
            Pump()
            Dim bold = f.dgvRoomsPerDateTime.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Ημερομηνία").Style.Font IsNot Nothing AndAlso r.Cells("Ημερομηνία").Style.Font.Bold).ToList()
            Assert.Equal({True, False}, bold)
            Assert.Equal({Drawing.Color.White, Drawing.Color.OrangeRed}, f.dgvRoomsPerDateTime.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Ημερομηνία").Style.BackColor))
        Finally
            f.Close()
        End Try
    End Sub
End Class
