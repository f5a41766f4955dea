' Tests the parameter tabs of FrmExams: TabPage4 and the pages of its inner TabControl2. The data
' comes from ExamFixture's Seed and SeedTimeTable. Each test opens the form and brings the tabs
' forward with ShowTab. It drives the grids by setting cell values, by calling private handlers
' through CallPrivate and by clicking buttons, then reads the tables back with Sql. Dialogs the
' program opens are inspected and closed through WhileShown, confirmations are answered ahead
' through Answers, and exports are read with ExportedRows. Dispose calls Restore after each test.
Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

''' <summary>TabPage4 Παράμετροι: subject properties (tab 5), students' accommodations (tab 6), students per subject (tab 15), other information (tab 17), subject checks (tab 16).</summary>
Public Class ExamParametersTests
    Inherits ExamFixture
    Implements IDisposable

    ''' <summary>Leaves the catalog and the settings as the exam test found them.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Restore()
    End Sub


    ''' <summary>A right-click in a grid cell, as the user makes it.</summary>
    Friend Shared Sub RightClick(f As Object, handler As String, grid As DataGridView, col As Integer, row As Integer)
        ' The event is aimed at the centre of the cell. GetCellDisplayRectangle returns an empty
        ' rectangle for a cell out of view, which would put the point at (0, 0).
        Dim r = grid.GetCellDisplayRectangle(col, row, False)
        CallPrivate(f, handler, grid, New MouseEventArgs(MouseButtons.Right, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0))
    End Sub

    ''' <summary>Tab 5: a typed time and Separate group and a time picked from the right-click menu are saved into the subjects and the timetable.</summary>
    <Fact>
    Public Sub SavesSubjectProperties()
        Seed()
        SeedTimeTable()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage4)
            Dim grid = f.dgvSubjectProperties
            Dim mathsRow = RowOf(grid, "Μάθημα", Maths)
            ' Μαθηματικά gets an end time of 12:00 and Separate group 2, typed straight into the
            ' grid.
            mathsRow.Cells("Ώρα Λήξης").Value = "12:00"
            mathsRow.Cells("Ξεχωριστά").Value = 2
            Dim greekRow = RowOf(grid, "Μάθημα", Greek)
            ' The menu offers each end time present in the grid, here 10:00 and 12:00.
            RightClick(f, "dgvSubjectProperties_MouseDown", grid, grid.Columns("Ώρα Λήξης").Index, greekRow.Index)
            Dim items = f.dgvStudentParametersContextMenu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToList()
            Assert.Equal({"Να οριστεί στα επιλεγμένα ως ώρα λήξης η: 10:00", "Να οριστεί στα επιλεγμένα ως ώρα λήξης η: 12:00"}, items)
            ' Item 1 sets 12:00 on the selected rows, which include the Νέα Ελληνικά row.
            CallPrivate(f, "DgvStudentParametersContextMenu_ItemClicked", f.dgvStudentParametersContextMenu, New ToolStripItemClickedEventArgs(f.dgvStudentParametersContextMenu.Items(1)))
            f.cmdSaveProperties.PerformClick()
            Dim subjects = Sql("SELECT ExamsSubject, Separate, StartTime, EndTime FROM tblExams_Subjects ORDER BY ExamsSubject")
            ' Μαθηματικά sorts before Νέα, so its row comes first. Νέα Ελληνικά keeps Separate 1
            ' and gets the picked 12:00 end time.
            Assert.Equal({Maths & " 2 08:00-12:00", Greek & " 1 08:00-12:00"}, subjects.Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1) & " " & r(2) & "-" & r(3)))
            Dim tt = Sql("SELECT ExamsSubject, StartTime, EndTime FROM tblExams_TimeTable ORDER BY ExamsSubject")
            ' Every timetable row takes the new end time as well.
            Assert.All(tt.Rows.Cast(Of DataRow), Sub(r) Assert.Equal("08:00-12:00", r(1) & "-" & r(2)))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 6: one row per student; an accommodation code typed in, one cleared (saved as 1) and a subject added from the right-click menu are saved for the student; the conflict check groups the subjects by session.</summary>
    <Fact>
    Public Sub SavesStudentAccommodations()
        Seed()
        SeedTimeTable()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage4)
            ShowTab(f.TabControl2, f.TabPage6)
            Dim grid = f.dgvStudentParameters
            ' 8101 sits two subjects but appears in a single row.
            Assert.Single(GridRows(grid), Function(r) CStr(r.Cells("AM").Value) = "8101")
            RowOf(grid, "AM", "8103").Cells("Δ1").Value = 3
            Dim zoe = RowOf(grid, "AM", "8106")
            ' The cleared code is expected back as 1 after saving.
            zoe.Cells("Δ1").Value = DBNull.Value
            ' 8106 has only Νέα Ελληνικά. Picking Μαθηματικά in the "Μάθημα 2" column must add a
            ' tblExams_Students row for it.
            RightClick(f, "DgvStudentParameters_MouseDown", grid, grid.Columns("Μάθημα 2").Index, zoe.Index)
            Dim item = f.dgvStudentParametersContextMenu.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = Maths)
            CallPrivate(f, "DgvStudentParametersContextMenu_ItemClicked", f.dgvStudentParametersContextMenu, New ToolStripItemClickedEventArgs(item))
            f.cmdSaveStudentParameters.PerformClick()
            Assert.Equal(3, Sql("SELECT facilities FROM tblExams_Students WHERE AM=8103 AND ExamsSubject=@p0", Greek).Rows(0)(0))
            Assert.Equal({Maths & " 1", Greek & " 1"}, Sql("SELECT ExamsSubject, facilities FROM tblExams_Students WHERE AM=8106 ORDER BY ExamsSubject").Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1)))
            ' The Μαθηματικά session holds none of the subjects asked for, and adds no group.
            Dim subjects As Object() = {New String() {Greek}}
            ' The String array is wrapped in an Object array, and its first element is read back
            ' after the call.
            CallPrivate(f, "CheckForConflict", subjects)
            Assert.Equal({Greek}, CType(subjects(0), String()))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 6: the special-needs records give a student without accommodation code 4 a code of the 900 range and one with it the subject's own code; reset puts every code back to 1.</summary>
    <Fact>
    Public Sub LoadsAccommodationsFromSpecialNeedsAndResets()
        Seed()
        SeedTimeTable()
        ' 8103's record lacks code 4 and is expected to get 901. 8106's record has 4 and is
        ' expected to get 2.
        Sql("INSERT INTO tblSpecialNeedsStudents (AM, category, diefkolynseis) VALUES (8103, N'', N'1, 2')")
        Sql("INSERT INTO tblSpecialNeedsStudents (AM, category, diefkolynseis) VALUES (8106, N'', N'4')")
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage4)
            ShowTab(f.TabControl2, f.TabPage6)
            Answers.Enqueue(DialogResult.Yes)
            f.btnAutoDiefkolinsis.PerformClick()
            Dim codes = Sql("SELECT AM, facilities FROM tblExams_Students WHERE ExamsSubject=@p0 ORDER BY AM", Greek).Rows.Cast(Of DataRow).Select(Function(r) r(0) & "=" & r(1))
            ' Students without a special-needs record keep code 1.
            Assert.Equal({"8101=1", "8102=1", "8103=901", "8104=1", "8105=1", "8106=2"}, codes)
            Assert.Equal(901, CInt(RowOf(f.dgvStudentParameters, "AM", "8103").Cells("Δ1").Value))
            Answers.Enqueue(DialogResult.Yes)
            f.btnResetFacilities.PerformClick()
            ' After the reset, no row of any subject has a code other than 1.
            Assert.Equal(0, Sql("SELECT COUNT(*) FROM tblExams_Students WHERE facilities<>1").Rows(0)(0))
        Finally
            f.Close()
        End Try
    End Sub

    Friend Shared Function GridRows(grid As DataGridView) As IEnumerable(Of DataGridViewRow)
        ' The grid's new-row placeholder is left out.
        Return grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow)
    End Function

    Private Shared Function Column(grid As DataGridView, name As String) As List(Of String)
        Return grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(name).Value)).ToList()
    End Function

    ''' <summary>Tab 15: students per subject, per class section and per date, and the students common to the selected subjects.</summary>
    <Fact>
    Public Sub CountsStudentsPerSubject()
        Seed()
        SeedTimeTable()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage4)
            ShowTab(f.TabControl2, f.TabPage15)
            Dim grid = f.dgvNoOfStudentsPerSubject
            ' Μαθηματικά has its 4 choice-group students and Νέα Ελληνικά all 6. The Μαθηματικά
            ' row comes first.
            Assert.Equal({Maths & "=4", Greek & "=6"}, GridRows(grid).Select(Function(r) r.Cells("Μάθημα").Value & "=" & r.Cells("Αρ. Μαθητών").Value))
            ' The lower grid shows the students of the current row, which is Μαθηματικά.
            Assert.Equal({"8101", "8102", "8104", "8105"}, Column(f.dgvNoOfStudentsPerSubject_Students, "AM").OrderBy(Function(a) a))
            f.rbByTmhma.Checked = True
            Pump()
            ' Each class contributes 3 students to Νέα Ελληνικά and 2 to Μαθηματικά (8101, 8102 in
            ' Γ7; 8104, 8105 in Γ8).
            Assert.Equal({Maths & " Γ7=2", Greek & " Γ7=3", Maths & " Γ8=2", Greek & " Γ8=3"}, GridRows(grid).Select(Function(r) r.Cells("Μάθημα").Value & " " & r.Cells("Τμήμα").Value & "=" & r.Cells("Αρ. Μαθητών").Value))
            ' Row 1 is Νέα Ελληνικά in Γ7, so its students are 8101 to 8103.
            grid.CurrentCell = grid(0, 1)
            Pump()
            Assert.Equal({"8101", "8102", "8103"}, Column(f.dgvNoOfStudentsPerSubject_Students, "AM"))
            f.rbByDate.Checked = True
            ' Only Μαθηματικά is sat on 2 June.
            f.dtSubjectByDate.Value = New Date(2026, 6, 2)
            Pump()
            Assert.Equal({Maths & "=4"}, GridRows(grid).Select(Function(r) r.Cells("Μάθημα").Value & "=" & r.Cells("Αρ. Μαθητών").Value))
            f.rbAlphabetic.Checked = True
            Pump()
            grid.Rows(0).Selected = True
            grid.Rows(1).Selected = True
            Pump()
            ' The 4 Μαθηματικά students are the ones common to both selected subjects, since all
            ' of them also sit Νέα Ελληνικά.
            Assert.Equal("4", f.lblNoOfStudents.Text)
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 15: the listed students go to frmSMS ticked, with the subject in the message, and to a new school activity.</summary>
    <Fact>
    Public Sub SendsListedStudentsToSmsAndActivity()
        Seed()
        SeedTimeTable()
        Sql("DELETE FROM tblSMSGroups WHERE ItemNumber LIKE N'9.%'")
        ' A small group tree under "9." lists 8101 and 8103 in Γ7. Only 8101 sits the listed
        ' Μαθηματικά, so only 8101 should be ticked.
        Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'9.', N'Εξεταζόμενοι', N'')")
        Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'9.1.', N'Γ7', N'')")
        Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'9.1.1.', N'8101 Αντωνίου Άρης', N'')")
        Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'9.1.2.', N'8103 Γαβριήλ Γιάννης', N'')")
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage4)
            ShowTab(f.TabControl2, f.TabPage15)
            Dim sms = CStr(WhileShown(Of Global.Melvirel.frmSMS)(Sub() f.cmdSMS_Preview.PerformClick(),
                Function(d) d.txtSMS.Text & "|" & String.Join(",", Checked(d.tvContacts.Nodes))))
            ' The subject in the message is formatted by the form's own getFixedExamSubject.
            Assert.Equal("<Πληκρολογήστε το μήνυμα σας για το μάθημα " & CallPrivate(f, "getFixedExamSubject", Maths) & ">|8101 Αντωνίου Άρης", sms)
            f.rbByDate.Checked = True
            f.dtSubjectByDate.Value = New Date(2026, 6, 2)
            Pump()
            Dim activity = CStr(WhileShown(Of Global.Melvirel.FrmAddActivity)(Sub() f.cmdAddToActivity.PerformClick(),
                Function(d) d.txtActDesc.Text & "|" & String.Join(",", d._AMs) & "|" & d.dt_.ToString("yyyy/MM/dd")))
            ' The activity takes the date's subject, its 4 students and the chosen date.
            Assert.Equal("Εξετάσεις στο/στα Μάθημα/Μαθήματα: " & Maths & "|8101,8102,8104,8105|2026/06/02", activity)
        Finally
            f.Close()
            ' The SMS groups are removed here as well, so they do not outlive the test even if an
            ' assertion fails.
            Sql("DELETE FROM tblSMSGroups WHERE ItemNumber LIKE N'9.%'")
        End Try
    End Sub

    Private Shared Function Checked(nodes As TreeNodeCollection) As List(Of String)
        Dim l As New List(Of String)
        For Each n As TreeNode In nodes
            ' Only ticked leaves are collected. The function recurses into every node, ticked or
            ' not.
            If n.Checked AndAlso n.Nodes.Count = 0 Then l.Add(n.Text)
            l.AddRange(Checked(n.Nodes))
        Next
        Return l
    End Function

    ''' <summary>Tab 17: students with accommodations, subjects examined per teacher, students with two exam times on one day; the report goes to Excel.</summary>
    <Fact>
    Public Sub ReportsOtherInformationAndExports()
        Seed()
        SeedTimeTable()
        ' Only 8103 has an accommodation code other than 1, so it is the only row on the
        ' accommodations list.
        Sql("UPDATE tblExams_Students SET facilities=3 WHERE AM=8103")
        ' Μαθηματικά moves to 1 June at 11:00, so its four students now have two exams that day.
        Sql("UPDATE tblExams_TimeTable SET ExamDate=N'2026/06/01', StartTime=N'11:00', EndTime=N'13:00' WHERE ExamsSubject=@p0", Maths)
        Sql("UPDATE tblExams_Subjects SET StartTime=N'11:00', EndTime=N'13:00' WHERE ExamsSubject=@p0", Maths)
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage4)
            ShowTab(f.TabControl2, f.TabPage17)
            Assert.Equal({"8103"}, Column(f.dgvOtherInfo, "ΑΜ"))
            Assert.Equal(Greek, f.dgvOtherInfo(4, 0).Value)
            ' A Yes is queued for a prompt expected when the teacher report is chosen.
            Answers.Enqueue(DialogResult.Yes)
            f.cbOtherInfo.SelectedValue = 1
            Pump()
            Dim teacherRows = GridRows(f.dgvOtherInfo).Where(Function(r) CStr(r.Cells("Ονοματεπώνυμο").Value).StartsWith("Εξ ")).Select(Function(r) r.Cells("Ονοματεπώνυμο").Value & ": " & r.Cells("Εξεταζόμενο Μάθημα 1").Value & " " & r.Cells("Αριθμός μαθητών 1").Value).ToList()
            ' The third teacher teaches only Θρησκευτικά, which is not examined, so both cells are
            ' blank.
            Assert.Equal({Teachers(0) & ": " & Greek & " 6", Teachers(1) & ": " & Maths & " 4", Teachers(2) & ":  "}, teacherRows)
            f.cbOtherInfo.SelectedValue = 2
            Pump()
            ' Each of the four students appears once per subject, giving 8 rows.
            Assert.Equal({"8101", "8101", "8102", "8102", "8104", "8104", "8105", "8105"}, Column(f.dgvOtherInfo, "AM").OrderBy(Function(a) a))
            ' Again in a window sized so that the rows just fill the grid: under Mono its scroll bars
            ' used to be shown and hidden in turn without end (the handler fails the test instead).
            Dim full = f.dgvOtherInfo.ColumnHeadersHeight + f.dgvOtherInfo.Rows.Cast(Of DataGridViewRow).Sum(Function(r) r.Height)
            f.cbOtherInfo.SelectedValue = 0
            f.WindowState = FormWindowState.Normal
            ' The form is resized so that the grid's height equals its headers plus all rows.
            f.Height += full - f.dgvOtherInfo.Height
            Dim toggles = 0
            ' More than 20 visibility changes of the vertical scroll bar count as an endless loop.
            AddHandler f.dgvOtherInfo.Controls.OfType(Of VScrollBar).Single().VisibleChanged, Sub() If Threading.Interlocked.Increment(toggles) > 20 Then Throw New InvalidOperationException("the grid's scroll bars toggle without end")
            f.cbOtherInfo.SelectedValue = 2
            Pump()
            Assert.Equal(full, f.dgvOtherInfo.Height)
            Assert.Equal(8, GridRows(f.dgvOtherInfo).Count())
            Dim since = DateTime.Now
            f.cmdExportOtherInfo2Excel.PerformClick()
            Dim rows = ExportedRows(since)
            Assert.Equal("AM", rows(0)(0))
            ' The first row is the header, followed by the 8 student rows.
            Assert.Equal(9, rows.Count)
            Assert.Contains(rows, Function(r) r(0) = "8105" AndAlso r(4) = Maths)
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 16: exam subjects without a date are listed; one is deleted, then all, from the subjects and the students.</summary>
    <Fact>
    Public Sub DeletesSubjectsWithoutDate()
        Seed()
        SeedTimeTable()
        ' Two subjects with no timetable row, each taken by 8101.
        For Each s In {"Φυσική κατ (Γ)", "Χημεία κατ (Γ)"}
            Sql("INSERT INTO tblExams_Subjects (ExamsSubject, ExamsSubjectOMP, Separate, StartTime, EndTime) VALUES (@p0, @p1, 1, N'00:00', N'00:00')", s, OMP)
            Sql("INSERT INTO tblExams_Students (AM, ExamsSubject, facilities, ExamRoom, Supervisor) VALUES (8101, @p0, 1, N'', N'')", s)
        Next
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage4)
            ShowTab(f.TabControl2, f.TabPage16)
            Assert.Equal({"Φυσική κατ (Γ)", "Χημεία κατ (Γ)"}, Column(f.dgvDeleteExamSubjects, "Μάθημα"))
            ' Row 1 is Χημεία.
            f.dgvDeleteExamSubjects.CurrentCell = f.dgvDeleteExamSubjects(0, 1)
            f.btnDeleteSelectedExamSubject.PerformClick()
            Assert.Equal({"Φυσική κατ (Γ)"}, Column(f.dgvDeleteExamSubjects, "Μάθημα"))
            Assert.Equal(0, Sql("SELECT COUNT(*) FROM tblExams_Students WHERE ExamsSubject=N'Χημεία κατ (Γ)'").Rows(0)(0))
            f.btnDeleteAllExamSubject.PerformClick()
            Assert.Empty(Column(f.dgvDeleteExamSubjects, "Μάθημα"))
            Assert.Equal(0, Sql("SELECT COUNT(*) FROM tblExams_Subjects WHERE ExamsSubject IN (N'Φυσική κατ (Γ)', N'Χημεία κατ (Γ)')").Rows(0)(0))
            ' Only the 6 Νέα Ελληνικά and 4 Μαθηματικά rows remain.
            Assert.Equal(10, Sql("SELECT COUNT(*) FROM tblExams_Students").Rows(0)(0))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 6: a double click opens the student's special-needs record for an administrator.</summary>
    <Fact>
    Public Sub OpensSpecialNeedsRecord()
        Seed()
        SeedTimeTable()
        Sql("INSERT INTO tblSpecialNeedsStudents (AM, category, diefkolynseis) VALUES (8103, N'ΚΟ', N'1')")
        ' The record id is read back after the insert, since the id is not set by the test.
        Dim id = CInt(Sql("SELECT tblSpecialNeedsStudentsID FROM tblSpecialNeedsStudents WHERE AM=8103").Rows(0)(0))
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage4)
            ShowTab(f.TabControl2, f.TabPage6)
            Dim grid = f.dgvStudentParameters
            grid.CurrentCell = RowOf(grid, "AM", "8103").Cells("AM")
            ' The double click is called directly. WhileShown reads the opened form's record id
            ' and then closes it.
            Dim opened = WhileShown(Of Global.Melvirel.frmStudentSpecialNeedsAddEdit)(Sub() CallPrivate(f, "dgvStudentParameters_CellDoubleClick", grid, New DataGridViewCellEventArgs(0, grid.CurrentCell.RowIndex)),
                Function(d) d._tblSpecialNeedsStudentsID)
            Assert.Equal(id, CInt(opened))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 5: a subject with students of two classes (Β and Γ) is listed once, and the time typed for it is the one saved.</summary>
    <Fact>
    Public Sub SavesTimeOfSubjectOfTwoClasses()
        Seed()
        SeedTimeTable()
        ' 8107 is in Β1 but in the same group, and sits Νέα Ελληνικά.
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (8107, N'Ηλιάδης', N'Ηλίας', N'Β1', @p0)", OMP)
        Sql("INSERT INTO tblExams_Students (AM, ExamsSubject, facilities, ExamRoom, Supervisor) VALUES (8107, @p0, 1, N'', N'')", Greek)
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage4)
            Dim grid = f.dgvSubjectProperties
            RowOf(grid, "Μάθημα", Greek).Cells("Ώρα Λήξης").Value = "11:30"
            f.cmdSaveProperties.PerformClick()
            Assert.Equal("11:30", Sql("SELECT EndTime FROM tblExams_Subjects WHERE ExamsSubject=@p0", Greek).Rows(0)(0))
            Assert.Equal("11:30", Sql("SELECT EndTime FROM tblExams_TimeTable WHERE ExamsSubject=@p0", Greek).Rows(0)(0))
            Assert.Single(GridRows(grid), Function(r) CStr(r.Cells("Μάθημα").Value) = Greek)
        Finally
            f.Close()
        End Try
    End Sub
End Class
