Imports System.Reflection
Imports Xunit
Imports Melvirel.Tests.SubstitutesFixture

''' <summary>
''' frmSubstitutes_Reason, the reasons of the day's absences. Under Mono the window cannot be
''' made: its Designer's Chart1 (System.Windows.Forms.DataVisualization) throws
''' NotImplementedException in BeginInit, as Mono's charting assembly implements none of it. The
''' list and the save run here on an instance made without its constructor, with the grid set as
''' the Designer sets it, on a window of its own; the chart, totals and per-teacher tabs and the
''' print are not run.
''' </summary>
Public Class SubstitutesReasonTests
    Private Shared Function ReasonsWindow(host As Form) As Global.Melvirel.frmSubstitutes_Reason
        Dim r = DirectCast(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Global.Melvirel.frmSubstitutes_Reason)), Global.Melvirel.frmSubstitutes_Reason)
        ' Never constructed, so never to be finalised as a control.
        GC.SuppressFinalize(r)
        Dim grid As New DataGridView With {.AllowUserToAddRows = False, .Dock = DockStyle.Fill}
        host.Controls.Add(grid)
        host.Show()
        r.dgvAbsentsReasonsPerDate = grid
        Return r
    End Function

    Private Shared Function Row(grid As DataGridView, name As String) As DataGridViewRow
        Return grid.Rows.Cast(Of DataGridViewRow).Single(Function(x) CStr(x.Cells("Όνομα Απόντα").Value) = name)
    End Function

    ''' <summary>
    ''' The day's absent teachers are listed (absent classes are not), each with the reason saved
    ''' before; a new reason is inserted, a changed one updated, quotes dropped from the comments;
    ''' saving with nothing changed saves nothing.
    ''' </summary>
    <Fact>
    Public Sub Reasons_ListedPerDay_SavedAndUpdated()
        LogInAdmin()
        Dim day As New Date(2026, 9, 29)
        Dim first = "Ζωγράφου Ζηνοβία", second = "Καραλής Κλεάνθης"
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (9981, N'Λαζάρου', N'Λένα', N'ΣΑΙ1')")
        Sql("INSERT INTO AbscentTeachers (FullName, AbDate, p2, r2) VALUES (@p0, @p1, N'ΣΑΙ1', N'Ρ1'), (@p2, @p1, N'ΣΑΙ2', N'Ρ2'), (N'ΣΑΙ1', @p1, N'ΣΑΙ1', N'Ρ1')", first, day, second)
        Sql("INSERT INTO AbscentTeachers (FullName, AbDate, p3, r3) VALUES (N'Άλλης Μέρας', @p0, N'ΣΑΙ1', N'Ρ1')", day.AddDays(1))
        Sql("INSERT INTO Substitutes_Reasons (FullName, AbDate, FullPart, reason, comments) VALUES (@p0, @p1, 1, 1, N'Από πριν')", second, day)
        Dim host As New Form
        Try
            Dim r = ReasonsWindow(host)
            Dim grid = r.dgvAbsentsReasonsPerDate
            CallPrivate(r, "LoaddgvAbsentsReasonsPerDate", day)
            ' Changes made from here on mark the window dirty, as its Load wires it.
            CallPrivate(r, "AddDirtyEvent", host)
            Application.DoEvents()

            Assert.Equal({first, second}, grid.Rows.Cast(Of DataGridViewRow).Select(Function(x) CStr(x.Cells("Όνομα Απόντα").Value)).OrderBy(Function(n) n).ToArray())
            Assert.IsType(Of DataGridViewComboBoxColumn)(grid.Columns("Αιτιολογία"))
            Assert.Equal(1, CInt(Row(grid, second).Cells("Αιτιολογία").Value))
            Assert.True(CBool(Row(grid, second).Cells("Όλη Μέρα").Value))
            Assert.Equal("Από πριν", Row(grid, second).Cells("Σχόλια").Value)

            Messages.Clear()
            Row(grid, first).Cells("Αιτιολογία").Value = 2
            Row(grid, first).Cells("Όλη Μέρα").Value = True
            Row(grid, first).Cells("Σχόλια").Value = "Σεμινάριο 'Β'"
            Row(grid, second).Cells("Αιτιολογία").Value = 3
            CallPrivate(r, "btnSave_Click", Nothing, EventArgs.Empty)
            Assert.Contains(Messages, Function(m) m = "Αποθήκευση: Η αποθήκευση ολοκληρώθηκε με επιτυχία.")
            Dim saved = Sql("SELECT FullName, FullPart, reason, comments FROM Substitutes_Reasons WHERE AbDate=@p0 ORDER BY FullName", day).Rows.Cast(Of DataRow).ToList()
            Assert.Equal(2, saved.Count)
            Assert.Equal(first, saved(0)("FullName"))
            Assert.True(CBool(saved(0)("FullPart")))
            Assert.Equal(2, CInt(saved(0)("reason")))
            Assert.Equal("Σεμινάριο Β", saved(0)("comments"))
            Assert.Equal(3, CInt(saved(1)("reason")))
            Assert.Equal("Από πριν", saved(1)("comments"))

            Messages.Clear()
            CallPrivate(r, "btnSave_Click", Nothing, EventArgs.Empty)
            Assert.Contains(Messages, Function(m) m = "Αποθήκευση: Δεν έχουν γίνει αλλαγές. Η αποθήκευση δεν πραγματοποιήθηκε.")
            Assert.Equal(2, Sql("SELECT * FROM Substitutes_Reasons WHERE AbDate=@p0", day).Rows.Count)
        Finally
            host.Close()
            host.Dispose()
        End Try
    End Sub
End Class
