Imports Xunit
Imports Melvirel.Tests.SubstitutesFixture

''' <summary>
''' frmSubstitutes_Reason, the reasons of the absences, opened from FrmSubstitutes's reasons button
''' as the program opens it: the day's reasons (list, edit, save), the totals and the chart, the
''' counts per teacher and the print of the day's list.
''' </summary>
Public Class SubstitutesReasonTests
    ''' <summary>Runs check on the reasons window that FrmSubstitutes's button opens, then closes it.</summary>
    Private Shared Sub FromTheButton(f As Global.Melvirel.FrmSubstitutes, check As Action(Of Global.Melvirel.frmSubstitutes_Reason))
        Dim shown = False
        WhenShown(Function(x) TypeOf x Is Global.Melvirel.frmSubstitutes_Reason,
            Sub(x)
                shown = True
                Try
                    check(DirectCast(x, Global.Melvirel.frmSubstitutes_Reason))
                Finally
                    x.Close()
                End Try
            End Sub)
        f.btnAbsenceReasons.PerformClick()
        Rethrow()
        Assert.True(shown)
    End Sub

    Private Shared Function Row(grid As DataGridView, column As String, name As String) As DataGridViewRow
        Return grid.Rows.Cast(Of DataGridViewRow).Single(Function(x) CStr(x.Cells(column).Value) = name)
    End Function

    ''' <summary>
    ''' The day's absent teachers are listed (absent classes are not), each with the reason saved
    ''' before; a new reason is inserted, a changed one updated, quotes dropped from the comments;
    ''' saving with nothing changed saves nothing. The per-teacher tab then counts the saved
    ''' reasons and lists the teacher's days, and the day's list prints a row per absent teacher.
    ''' </summary>
    <Fact>
    Public Sub Reasons_ListedPerDay_Saved_CountedPerTeacher_Printed()
        LogInAdmin()
        Dim day As New Date(2026, 9, 28)
        Dim first = "Ζωγράφου Ζηνοβία", second = "Καραλής Κλεάνθης"
        AddTeacher(first, "Δευτέρα", {"", "ΣΑΙ1/Ρ1", "", "", "", "", ""})
        AddTeacher(second, "Δευτέρα", {"", "", "ΣΑΙ2/Ρ2", "", "", "", ""})
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (9981, N'Λαζάρου', N'Λένα', N'ΣΑΙ1')")
        FillCaches()
        Dim f = SubstitutesTests.OpenForm(day)
        Try
            SubstitutesTests.DeclareAbsent(f, first)
            SubstitutesTests.DeclareAbsent(f, second)
            f.rbClasses.Checked = True
            SubstitutesTests.DeclareAbsent(f, "ΣΑΙ1")
            Sql("INSERT INTO Substitutes_Reasons (FullName, AbDate, FullPart, reason, comments) VALUES (@p0, @p1, 1, 1, N'Από πριν')", second, day)
            FromTheButton(f,
                Sub(r)
                    Dim grid = r.dgvAbsentsReasonsPerDate
                    Application.DoEvents()
                    Assert.Equal({first, second}, ColumnValues(grid, "Όνομα Απόντα").OrderBy(Function(n) n).ToArray())
                    Assert.IsType(Of DataGridViewComboBoxColumn)(grid.Columns("Αιτιολογία"))
                    Assert.Equal(1, CInt(Row(grid, "Όνομα Απόντα", second).Cells("Αιτιολογία").Value))
                    Assert.True(CBool(Row(grid, "Όνομα Απόντα", second).Cells("Όλη Μέρα").Value))
                    Assert.Equal("Από πριν", Row(grid, "Όνομα Απόντα", second).Cells("Σχόλια").Value)

                    Messages.Clear()
                    Row(grid, "Όνομα Απόντα", first).Cells("Αιτιολογία").Value = 2
                    Row(grid, "Όνομα Απόντα", first).Cells("Όλη Μέρα").Value = True
                    Row(grid, "Όνομα Απόντα", first).Cells("Σχόλια").Value = "Σεμινάριο 'Β'"
                    Row(grid, "Όνομα Απόντα", second).Cells("Αιτιολογία").Value = 3
                    r.btnSave.PerformClick()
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
                    r.btnSave.PerformClick()
                    Assert.Contains(Messages, Function(m) m = "Αποθήκευση: Δεν έχουν γίνει αλλαγές. Η αποθήκευση δεν πραγματοποιήθηκε.")

                    ' Per teacher: one absence, with the reason saved for it.
                    r.TabControl1.SelectedTab = r.TabPage3
                    Application.DoEvents()
                    Dim teacher = Row(r.dgvDetails, "Όνοματεπώνυμο", first)
                    Assert.Equal(1, CInt(teacher.Cells("Σύνολο").Value))
                    Assert.Equal(1, CInt(teacher.Cells("Όλη τη Μέρα").Value))
                    Assert.Equal(1, CInt(teacher.Cells(Global.Melvirel.MyModule.AbsentTeachersReasonsDic(2)).Value))
                    r.dgvDetails.CurrentCell = teacher.Cells(0)
                    Application.DoEvents()
                    Dim days = r.dgvDetails_PerTeacher.Rows.Cast(Of DataGridViewRow).Single()
                    Assert.Equal(day, CDate(days.Cells("Ημερομηνία").Value).Date)
                    Assert.Equal(Global.Melvirel.MyModule.AbsentTeachersReasonsDic(2), days.Cells("Αιτιολογία").Value)

                    ' The day's list: a header row and a row per absent teacher, four boxes each.
                    r.TabControl1.SelectedTab = r.TabPage1
                    Dim since = DateTime.Now
                    OkThePrintDialog()
                    r.btnPrint.PerformClick()
                    Assert.NotNull(RegistrationHost.WaitForPdf(since, Function(pdf) RegistrationHost.PdfPages(pdf) = 1 AndAlso TimeTableGridPrintTests.CellBoxes(pdf) = 12))
                End Sub)
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The totals tab counts the absent teachers' lessons (their periods, not their rooms) and its
    ''' chart counts the absences per weekday.
    ''' </summary>
    <Fact>
    Public Sub Totals_CountTheAbsentLessons_AndTheChartTheAbsencesPerWeekday()
        Using OwnCatalog()
            LogInAdmin()
            Dim day As New Date(2026, 10, 6)
            Dim first = "Μαυρίδης Μάνος", second = "Νικολάου Νίκη"
            AddTeacher(first, "Τρίτη", {"ΣΑΚ1/Ρ1", "", "ΣΑΚ2/Ρ2", "", "", "", ""})
            AddTeacher(second, "Τρίτη", {"", "", "", "ΣΑΚ3/Ρ3", "", "", "ΣΑΚ4/Ρ4"})
            FillCaches()
            Dim f = SubstitutesTests.OpenForm(day)
            Try
                SubstitutesTests.DeclareAbsent(f, first)
                SubstitutesTests.DeclareAbsent(f, second)
                FromTheButton(f,
                    Sub(r)
                        r.TabControl1.SelectedTab = r.TabPage2
                        Application.DoEvents()
                        Assert.Equal("2", r.lblTotalAtoma.Text)
                        Assert.Equal("4", r.lblTotalPeriods.Text)
                        Assert.Equal({0.0, 2.0, 0.0, 0.0, 0.0}, r.Chart1.Series("Αρ. Απόντων").Points.Select(Function(p) p.YValues(0)).ToArray())
                    End Sub)
            Finally
                f.Close()
                f.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>With no absences recorded yet, the week and day-of-year charts show every bar at zero.</summary>
    <Fact>
    Public Sub Chart_ByWeekAndByDay_WithNoAbsencesYet()
        Using OwnCatalog()
            LogInAdmin()
            FillCaches()
            Dim f = SubstitutesTests.OpenForm(New Date(2026, 10, 6))
            Try
                FromTheButton(f,
                    Sub(r)
                        r.TabControl1.SelectedTab = r.TabPage2
                        Application.DoEvents()
                        For Each rb In {r.rbWeek, r.rbdDay}
                            rb.Checked = True
                            Dim bars = r.Chart1.Series("Αρ. Απόντων").Points
                            Assert.NotEmpty(bars)
                            Assert.All(bars, Sub(p) Assert.Equal(0.0, p.YValues(0)))
                        Next
                    End Sub)
            Finally
                f.Close()
                f.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>A day's list longer than a page goes on to a second page, its header repeated.</summary>
    <Fact>
    Public Sub Reasons_PrintOfALongDay_GoesOnToASecondPage()
        LogInAdmin()
        Dim day As New Date(2026, 10, 20)
        Sql("INSERT INTO AbscentTeachers (FullName, AbDate) VALUES " & String.Join(", ", Enumerable.Range(1, 61).Select(Function(i) $"(N'Απών Σελίδων {i:00}', @p0)")), day)
        FillCaches()
        Dim f = SubstitutesTests.OpenForm(day.AddDays(-1))
        Try
            FromTheButton(f,
                Sub(r)
                    r.dtpSelectAbsentDate.Value = day
                    Application.DoEvents()
                    Assert.Equal(61, r.dgvAbsentsReasonsPerDate.Rows.Count)
                    Dim since = DateTime.Now
                    OkThePrintDialog()
                    r.btnPrint.PerformClick()
                    Assert.NotNull(RegistrationHost.WaitForPdf(since, Function(pdf) RegistrationHost.PdfPages(pdf) = 2 AndAlso TimeTableGridPrintTests.CellBoxes(pdf) = 8 + 61 * 4))
                End Sub)
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub
End Class
