' Tests the absence tab of FrmExams on the seated data set from ExamFixture, where Νέα Ελληνικά is
' sat on 1 June 2026. The grid handlers that the user triggers by double click or cell edit are
' private, so they are invoked through CallPrivate. Each result is read back from
' tblExams_AbscentStudents and the other exam tables. A Yes answer is queued in Answers before
' each button that is expected to ask for confirmation. Dispose calls Restore after every test.
Imports System.Windows.Forms
Imports Xunit

''' <summary>TabPage21 Απουσίες: the students examined on a date, recording and editing absences, the B series sitting and deleting.</summary>
Public Class ExamAbsenceTests
    Inherits ExamFixture
    Implements IDisposable

    ''' <summary>Leaves the catalog and the settings as the exam test found them.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Restore()
    End Sub


    ''' <summary>
    ''' The new-row placeholder is skipped. Convert.ToString turns DBNull and Nothing into "".
    ''' </summary>
    Private Shared Function GridColumn(grid As DataGridView, name As String) As List(Of String)
        Return grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) Convert.ToString(r.Cells(name).Value)).ToList()
    End Function

    Private Shared Function Absences() As List(Of String)
        ' Each row is joined with "|", so an empty reason leaves a trailing bar, as in "8104|…|".
        Return Sql("SELECT AM, ExamsSubject, AbsenceReason FROM tblExams_AbscentStudents ORDER BY AM").Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) Convert.ToString(v)))).ToList()
    End Function

    ''' <summary>The day's students are listed and searched; a double click records the absence once; its reason is saved; a B series sitting is made for it; delete removes it.</summary>
    <Fact>
    Public Sub RecordsAbsencesAndBSeries()
        Seed()
        SeedSeating()
        ' The official-name row has ExamType 8. The B series row made from it is expected to carry
        ' ExamType 10.
        Sql("INSERT INTO tblExams_SubjectOfficialName (ExamsSubject, SubjectOfficial, SubjectCode, SchoolType, ExamType) VALUES (@p0, N'ΝΕΑ ΕΛΛΗΝΙΚΑ', N'Γ001', 3, 8)", Greek)
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage21)
            ' 1 June is the Νέα Ελληνικά date in SeedTimeTable, so all six seated students are
            ' listed.
            f.dtAbscentDate.Value = New Date(2026, 6, 1)
            Pump()
            Dim day = f.dgvAbsenceStudentsPerDate
            Assert.Equal(AMs.Select(Function(a) CStr(a)).OrderBy(Function(a) a), GridColumn(day, "ΑΜ").OrderBy(Function(a) a))
            Assert.Equal("ΝΕΑ ΕΛΛΗΝΙΚΑ", day.Rows(0).Cells("Μάθημα").Value)
            ' The search text matches only Δημητρίου, AM 8104.
            f.txtAbscentSearchTerm.Text = "Δημητρ"
            Pump()
            Assert.Equal({"8104"}, GridColumn(day, "ΑΜ"))
            ' Cell (0, 0) is the single row left by the search.
            CallPrivate(f, "dgvAbsenceStudentsPerDate_CellDoubleClick", day, New DataGridViewCellEventArgs(0, 0))
            Assert.Equal({"8104|" & Greek & "|"}, Absences())
            ' A second double click on the same row must not add a duplicate and must show the
            ' "already exists" message.
            CallPrivate(f, "dgvAbsenceStudentsPerDate_CellDoubleClick", day, New DataGridViewCellEventArgs(0, 0))
            Assert.Single(Absences())
            Assert.Contains(Messages, Function(m) m.Contains("Η εγγραφή υπάρχει ήδη."))
            Dim all = f.dgvAbscentAll
            Assert.Equal({"8104"}, GridColumn(all, "ΑΜ"))
            all.Rows(0).Cells("Λόγος Απουσίας").Value = "Ασθένεια"
            ' Setting the value in code does not end an edit, so the end-edit handler is called
            ' directly with the reason column's index.
            CallPrivate(f, "dgvAbscentAll_CellEndEdit", all, New DataGridViewCellEventArgs(all.Columns("Λόγος Απουσίας").Index, 0))
            Assert.Equal({"8104|" & Greek & "|Ασθένεια"}, Absences())
            f.cbAbscent_ShowAll.Checked = True
            Pump()
            Assert.Equal({"8104"}, GridColumn(f.dgvAbscentAll, "ΑΜ"))
            f.dgvAbscentAll.CurrentCell = f.dgvAbscentAll(0, 0)
            Answers.Enqueue(DialogResult.Yes)
            f.btnAbsentStudentsAddBSeira.PerformClick()
            ' The B series subject is the original name with " - Β Σειρά" added.
            Dim b = Greek & " - Β Σειρά"
            Assert.Equal({"8104"}, Sql("SELECT AM FROM tblExams_Students WHERE ExamsSubject=@p0", b).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
            ' The sitting is expected on 8 June at 08:00, seven days after the 1 June sitting and
            ' at the same start time.
            Assert.Equal({"2026/06/08 08:00"}, Sql("SELECT ExamDate, StartTime FROM tblExams_TimeTable WHERE ExamsSubject=@p0", b).Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1)))
            Assert.Equal(10, CInt(Sql("SELECT ExamType FROM tblExams_SubjectOfficialName WHERE ExamsSubject=@p0", b).Rows(0)(0)))
            Assert.Equal(1, Sql("SELECT COUNT(*) FROM tblExams_Subjects WHERE ExamsSubject=@p0", b).Rows(0)(0))
            f.dgvAbscentAll.CurrentCell = f.dgvAbscentAll(0, 0)
            Answers.Enqueue(DialogResult.Yes)
            f.btnAbscentDelete.PerformClick()
            Assert.Empty(Absences())
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>The B series of two absentees of one subject takes both, with one sitting; a subject of another exam type gets its name row with no type.</summary>
    <Fact>
    Public Sub BSeriesTakesEveryAbsenteeOfASubject()
        ' Two Νέα Ελληνικά absentees (8101, 8104) and one Μαθηματικά absentee (8105), whose
        ' subject has ExamType 1 instead of 8.
        Seed()
        SeedSeating()
        Sql("INSERT INTO tblExams_SubjectOfficialName (ExamsSubject, SubjectOfficial, SubjectCode, SchoolType, ExamType) VALUES (@p0, N'ΝΕΑ ΕΛΛΗΝΙΚΑ', N'Γ001', 3, 8)", Greek)
        Sql("INSERT INTO tblExams_SubjectOfficialName (ExamsSubject, SubjectOfficial, SubjectCode, SchoolType, ExamType) VALUES (@p0, N'ΜΑΘΗΜΑΤΙΚΑ', N'Γ002', 3, 1)", Maths)
        For Each a In {8101, 8104}
            Sql("INSERT INTO tblExams_AbscentStudents (AM, ExamsSubject, AbsenceReason, AbsenceComments) VALUES (@p0, @p1, N'', N'')", a, Greek)
        Next
        Sql("INSERT INTO tblExams_AbscentStudents (AM, ExamsSubject, AbsenceReason, AbsenceComments) VALUES (8105, @p0, N'', N'')", Maths)
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage21)
            f.cbAbscent_ShowAll.Checked = True
            Pump()
            ' All three absences are selected, so one click makes a B series for both subjects.
            f.dgvAbscentAll.SelectAll()
            Answers.Enqueue(DialogResult.Yes)
            f.btnAbsentStudentsAddBSeira.PerformClick()
            Dim b = Greek & " - Β Σειρά"
            Assert.Equal({"8101", "8104"}, Sql("SELECT AM FROM tblExams_Students WHERE ExamsSubject=@p0 ORDER BY AM", b).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
            ' The two absentees of one subject share a single timetable row.
            Assert.Equal(1, Sql("SELECT COUNT(*) FROM tblExams_TimeTable WHERE ExamsSubject=@p0", b).Rows(0)(0))
            Assert.True(IsDBNull(Sql("SELECT ExamType FROM tblExams_SubjectOfficialName WHERE ExamsSubject=@p0", Maths & " - Β Σειρά").Rows(0)(0)))
        Finally
            f.Close()
        End Try
    End Sub
End Class
