' Drives the administrator's timetable, clean-up, period-time and calendar windows the way a user
' would, and checks both the grids and the rows in the database afterwards. Rows are seeded with
' Sql, and each confirmation is answered by queueing a DialogResult in Answers; the message-box
' watcher takes one answer per box and records each box as "title: text" in Messages. All tests of
' this class share one catalog and run one at a time, so rows one test adds are seen by the next.
' For that reason the calendar tests tag their rows with the current ticks and delete them, and
' the tests that change Settings or Teachers put them back in a Finally.
Imports Xunit
Imports Melvirel.Tests.SubstitutesFixture

''' <summary>
''' The administrator's timetable and clean-up windows: alternate-week swaps, lessons without a
''' teacher, names without lessons, orphan names and classes, the co-taught groups, the period
''' times and the school calendar.
''' </summary>
Public Class TimeTableAdminTests
    <Fact>
    Public Sub AlternateChanges_ListsTheLockedSwaps_AndDeletesOne()
        LogInAdmin()
        ' Two swaps between the same teachers that differ only in AWLocked; only the locked one
        ' (ΤΖ1) should be listed, and the unlocked one (ΤΖ3) is the control that must survive the
        ' delete untouched.
        Sql("INSERT INTO tblAlternateWeeks (FirstTeacher, FirstTmSynd, SecondTeacher, SecondTmSynd, AWWeekOddEven, AWLocked) VALUES (N'Αδάμου Αλκη', N'ΤΖ1', N'Βουλγαράκη Βάσω', N'ΤΖ2', 0, 1)")
        Sql("INSERT INTO tblAlternateWeeks (FirstTeacher, FirstTmSynd, SecondTeacher, SecondTmSynd, AWWeekOddEven, AWLocked) VALUES (N'Αδάμου Αλκη', N'ΤΖ3', N'Βουλγαράκη Βάσω', N'ΤΖ4', 0, 0)")
        Assert.True(OpenFromMain(Of Global.Melvirel.frmViewAlternateChanges)(Sub(m) m.msMainMenu_Admin_ViewAlternateChanges.PerformClick(),
            Sub(f)
                Dim firsts = ColumnValues(f.dgvAlternateChanges, "Τμήμα Πρώτου Καθηγητή")
                Assert.Contains("ΤΖ1", firsts)
                Assert.DoesNotContain("ΤΖ3", firsts)
                ' The position in the ColumnValues list is used as the grid row index, so the list
                ' is read in row order; the selection is how the delete button knows which swap to
                ' remove.
                f.dgvAlternateChanges.CurrentCell = f.dgvAlternateChanges.Item("Τμήμα Πρώτου Καθηγητή", firsts.IndexOf("ΤΖ1"))
                ' The Yes answers the first box Delete shows, its confirmation; the success box
                ' after it finds the queue empty and is answered OK.
                Answers.Enqueue(DialogResult.Yes)
                f.cmdDelete.PerformClick()
                Assert.DoesNotContain("ΤΖ1", ColumnValues(f.dgvAlternateChanges, "Τμήμα Πρώτου Καθηγητή"))
            End Sub))
        ' Watch records each box as its title, a colon and its text, so the whole string here
        ' includes the title "Διαγραφή".
        Assert.Contains(Messages, Function(m) m = "Διαγραφή: Η καταχώρηση διαγράφηκε με επιτυχία.")
        Assert.Equal(0, Sql("SELECT * FROM tblAlternateWeeks WHERE FirstTmSynd=N'ΤΖ1'").Rows.Count)
        ' Still present: the delete removed only the selected swap, not every swap of the two
        ' teachers.
        Assert.Equal(1, Sql("SELECT * FROM tblAlternateWeeks WHERE FirstTmSynd=N'ΤΖ3'").Rows.Count)
    End Sub

    ''' <summary>
    ''' Lessons with no teacher are listed with the teachers free in that slot; a double-click on a
    ''' free teacher gives them the lesson, and in the full list a double-click takes it away again.
    ''' </summary>
    <Fact>
    Public Sub IncompleteTimeTable_AssignsAFreeTeacher_AndTakesTheLessonAway()
        LogInAdmin()
        Dim free = "Γιαννακοπούλου Γαλάτεια"
        AddTeacher(free, "Πέμπτη", {"ΤΗ1/ΡΗ1", "", "", "", "", "", ""})
        ' Same day as the teacher added above, in period 2. TeacherName is an empty string rather
        ' than NULL, the same value the last assert expects once the lesson is taken away again.
        Sql("INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES (N'', N'Πέμπτη', 2, N'Χημεία', N'ΤΗ2', N'ΡΗ2')")
        ' The id pins down the lesson row, whichever teacher it holds at each step.
        Dim id = CInt(Sql("SELECT TimeTableID FROM TimeTable WHERE TmSynd=N'ΤΗ2'").Rows(0)(0))
        Assert.True(OpenFromMain(Of Global.Melvirel.frmIncompleteTimeTable)(Sub(m) m.msMainMenu_Admin_AdminSettings_IncompleteTimeTable.PerformClick(),
            Sub(f)
                Dim row = GridRow(f.dgvIncompletePeriods, f.dgvIncompletePeriods.Columns("Τμ/Συνδ").Index, "ΤΗ2")
                f.dgvIncompletePeriods.CurrentCell = f.dgvIncompletePeriods.Item("Μέρα", row)
                ' Moving the current cell raises the grid's selection events; DoEvents lets them
                ' run so the free-teacher grid is filled before it is read.
                Application.DoEvents()
                Dim teachers = ColumnValues(f.dgvAvailableTeavhers, "Καθηγητής/τρια")
                Assert.Contains(free, teachers)
                f.dgvAvailableTeavhers.CurrentCell = f.dgvAvailableTeavhers.Item(0, teachers.IndexOf(free))
                ' The current cell and the event arguments point at the same row, so the handler
                ' gets the same teacher whether it reads the one or the other.
                Raise(f.dgvAvailableTeavhers, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, teachers.IndexOf(free)))
                Assert.Equal(free, Sql("SELECT TeacherName FROM TimeTable WHERE TimeTableID=@p0", id).Rows(0)(0))
                ' Once the lesson has a teacher, it drops out of the list of lessons without one.
                Assert.Equal(-1, GridRow(f.dgvIncompletePeriods, f.dgvIncompletePeriods.Columns("Τμ/Συνδ").Index, "ΤΗ2"))

                ' With everything shown, the lesson that now has a teacher is listed again, so it
                ' can be double-clicked to take the teacher off.
                f.chkShowAll.Checked = True
                row = GridRow(f.dgvIncompletePeriods, f.dgvIncompletePeriods.Columns("Τμ/Συνδ").Index, "ΤΗ2")
                f.dgvIncompletePeriods.CurrentCell = f.dgvIncompletePeriods.Item("Μέρα", row)
                ' Yes confirms removing the teacher from the lesson.
                Answers.Enqueue(DialogResult.Yes)
                Raise(f.dgvIncompletePeriods, "OnCellDoubleClick", New DataGridViewCellEventArgs(1, row))
                Assert.Equal("", Sql("SELECT TeacherName FROM TimeTable WHERE TimeTableID=@p0", id).Rows(0)(0))
            End Sub))
    End Sub

    ''' <summary>Names with no lesson at all (every slot empty) are listed; the ticked ones are deleted from TimeTable and Teachers.</summary>
    <Fact>
    Public Sub RemoveNonTeachers_DeletesTheTickedNamesWithoutLessons()
        LogInAdmin()
        Dim nobody = "Δεληγιάννης Διονύσιος", teacher = "Ευθυμίου Ευτέρπη"
        AddTeacher(teacher, "Δευτέρα", {"ΤΘ1/ΡΘ1", "", "", "", "", "", ""})
        Sql("INSERT INTO Teachers (PMP, FullName) VALUES (N'NOBODY1', @p0)", nobody)
        ' One empty slot for every period the timetable has, on the five days.
        For Each p As DataRow In Sql("SELECT DISTINCT Period FROM TimeTable").Rows
            For Each d In {"Δευτέρα", "Τρίτη", "Τετάρτη", "Πέμπτη", "Παρασκευή"}
                Sql("INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES (@p0, @p1, @p2, N'', N'', N'')", nobody, d, p(0))
            Next
        Next
        Assert.True(OpenFromMain(Of Global.Melvirel.frmRemoveNonTeachers)(Sub(m) m.msMainMenu_Admin_AdminSettings_DeleteNonStudents.PerformClick(),
            Sub(f)
                ' The list is bound to rows, so each item is a DataRowView; names keeps the item
                ' order, and its index can therefore tick the matching box.
                Dim names = f.clbNonTeachers.Items.Cast(Of DataRowView).Select(Function(r) CStr(r("TeacherName"))).ToList()
                Assert.Contains(nobody, names)
                Assert.DoesNotContain(teacher, names)
                f.clbNonTeachers.SetItemChecked(names.IndexOf(nobody), True)
                Answers.Enqueue(DialogResult.Yes)
                f.cmdDelete.PerformClick()
            End Sub))
        Assert.Contains(Messages, Function(m) m = "Διαγραφή: Η διαγραφή ολοκληρώθηκε με επιτυχία.")
        Assert.Equal(0, Sql("SELECT * FROM TimeTable WHERE TeacherName=@p0", nobody).Rows.Count)
        Assert.Equal(0, Sql("SELECT * FROM Teachers WHERE FullName=@p0", nobody).Rows.Count)
        ' The teacher with a lesson is the control: none of their timetable rows may be deleted.
        Assert.NotEqual(0, Sql("SELECT * FROM TimeTable WHERE TeacherName=@p0", teacher).Rows.Count)
    End Sub

    ''' <summary>A teacher name used in records but missing from Teachers is renamed everywhere to a staff name.</summary>
    <Fact>
    Public Sub OrphanEntries_RenameAnUnknownTeacherEverywhere()
        LogInAdmin()
        Dim orphan = "Ζαχαράκης Ζ.", staff = "Ζαχαράκης Ζαχαρίας"
        ' An empty PMP puts this name in the right-hand staff list, which holds the names without
        ' a PMP while the box is unticked.
        Sql("INSERT INTO Teachers (PMP, FullName) VALUES (N'', @p0)", staff)
        ' The unknown name is used in three tables; the checks at the end show that the rename
        ' reaches each of them.
        Sql("INSERT INTO AbscentTeachers (FullName, AbDate) VALUES (@p0, '2026/09/08')", orphan)
        Sql("INSERT INTO Substitutes (FullName, dte, Period, SubToWho) VALUES (@p0, '2026/09/08', 1, N'Κάποιος')", orphan)
        Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (@p0, 3, N'ΤΙ1', 1)", orphan)
        Assert.True(OpenFromMain(Of Global.Melvirel.FrmOrphanEntries)(Sub(m) m.msMainMenu_Admin_AdminSettings_OrphanEntries.PerformClick(),
            Sub(f)
                Dim left = GridRow(f.dgvEntryTeacher, 0, orphan)
                Assert.NotEqual(-1, left)
                f.dgvEntryTeacher.CurrentCell = f.dgvEntryTeacher.Item(0, left)
                ' Unticked, the staff list holds the names without a PMP.
                Dim right = GridRow(f.dgvNotRegisteredTeachers, 0, staff)
                Assert.NotEqual(-1, right)
                f.dgvNotRegisteredTeachers.CurrentCell = f.dgvNotRegisteredTeachers.Item(0, right)
                ' Lets the selection handlers of both grids run before Replace reads what is
                ' chosen.
                Application.DoEvents()
                Answers.Enqueue(DialogResult.Yes)
                f.cmdReplace.PerformClick()
                ' Renamed everywhere, the name is no longer unknown and leaves the left-hand grid.
                Assert.Equal(-1, GridRow(f.dgvEntryTeacher, 0, orphan))
            End Sub))
        ' Filtering on the surname rather than on the new name makes a failed rename show up as
        ' the wrong value, not as a missing row.
        Assert.Equal(staff, Sql("SELECT FullName FROM AbscentTeachers WHERE AbDate='2026/09/08' AND FullName LIKE N'Ζαχαράκης%'").Rows(0)(0))
        Assert.Equal(1, Sql("SELECT * FROM Substitutes WHERE FullName=@p0", staff).Rows.Count)
        Assert.Equal(1, Sql("SELECT * FROM tblExtraDuties WHERE dtTeacherName=@p0", staff).Rows.Count)
        Assert.Equal(0, Sql("SELECT * FROM tblExtraDuties WHERE dtTeacherName=@p0", orphan).Rows.Count)
    End Sub

    ''' <summary>
    ''' With every staff name registered the staff list is empty and no new name is chosen: Replace,
    ''' even confirmed, leaves the unknown name as it is instead of blanking it everywhere.
    ''' </summary>
    <Fact>
    Public Sub OrphanEntries_WithNoStaffNameChosen_ReplacesNothing()
        LogInAdmin()
        Dim orphan = "Ξανθάκης Ξ."
        Sql("INSERT INTO AbscentTeachers (FullName, AbDate) VALUES (@p0, '2026/09/09')", orphan)
        ' Gives every name without a PMP a tagged PMP, so the staff list is empty. The "orph-"
        ' prefix lets the Finally below find exactly these rows and blank them again for the
        ' class's later tests.
        Sql("UPDATE Teachers SET PMP=N'orph-' + FullName WHERE PMP=N''")
        Try
            Assert.True(OpenFromMain(Of Global.Melvirel.FrmOrphanEntries)(Sub(m) m.msMainMenu_Admin_AdminSettings_OrphanEntries.PerformClick(),
                Sub(f)
                    Assert.Equal(0, f.dgvNotRegisteredTeachers.Rows.Count)
                    f.dgvEntryTeacher.CurrentCell = f.dgvEntryTeacher.Item(0, GridRow(f.dgvEntryTeacher, 0, orphan))
                    Application.DoEvents()
                    Answers.Enqueue(DialogResult.Yes)
                    f.cmdReplace.PerformClick()
                    ' Drops the Yes if Replace asked nothing, so that it cannot answer a later
                    ' box.
                    Answers.Clear()
                End Sub))
        Finally
            Sql("UPDATE Teachers SET PMP=N'' WHERE PMP LIKE N'orph-%'")
        End Try
        ' Exactly one row, still under the unknown name: Replace neither renamed it to an empty
        ' name nor deleted it.
        Assert.Equal(1, Sql("SELECT * FROM AbscentTeachers WHERE FullName=@p0", orphan).Rows.Count)
    End Sub

    ''' <summary>
    ''' A class name used in records but absent from the timetable is renamed everywhere to a
    ''' timetable class, and the students left twice in that class are removed once.
    ''' </summary>
    <Fact>
    Public Sub OrphanTests_RenameAnUnknownClass_AndDropTheDuplicateStudent()
        LogInAdmin()
        Global.Melvirel.MyModule.AM_Length = 4
        ' The timetable entry is what makes ΤΚ-ΝΕΟ a known class.
        AddTeacher("Ηλιόπουλος Ηλίας", "Τρίτη", {"ΤΚ-ΝΕΟ/ΡΚ1", "", "", "", "", "", ""})
        ' The same pupil (AM 9701) in the unknown class and in the known one; after the rename
        ' these become two identical rows in ΤΚ-ΝΕΟ, and one of them must go.
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (9701, N'Θάνου', N'Θεανώ', N'ΤΚ-ΠΑΛΙΟ'), (9701, N'Θάνου', N'Θεανώ', N'ΤΚ-ΝΕΟ')")
        Sql("INSERT INTO tblDeclareTest (tstTmSynd, tstTeacher) VALUES (N'ΤΚ-ΠΑΛΙΟ', N'Ηλιόπουλος Ηλίας')")
        Assert.True(OpenFromMain(Of Global.Melvirel.frmOrphanTests)(Sub(m) m.msMainMenu_Admin_AdminSettings_OrphanTmSynd.PerformClick(),
            Sub(f)
                Dim left = GridRow(f.dgvEntryTeacher, 0, "ΤΚ-ΠΑΛΙΟ")
                Assert.NotEqual(-1, left)
                f.dgvEntryTeacher.CurrentCell = f.dgvEntryTeacher.Item(0, left)
                ' With the box ticked, the right-hand grid is searched for the timetable class
                ' ΤΚ-ΝΕΟ.
                f.chkAllTeachers.Checked = True
                Dim right = GridRow(f.dgvNotRegisteredTeachers, 0, "ΤΚ-ΝΕΟ")
                Assert.NotEqual(-1, right)
                f.dgvNotRegisteredTeachers.CurrentCell = f.dgvNotRegisteredTeachers.Item(0, right)
                ' Looked up again rather than reusing the earlier index, so the left selection is
                ' current when Replace reads both grids.
                left = GridRow(f.dgvEntryTeacher, 0, "ΤΚ-ΠΑΛΙΟ")
                f.dgvEntryTeacher.CurrentCell = f.dgvEntryTeacher.Item(0, left)
                Application.DoEvents()
                Answers.Enqueue(DialogResult.Yes)
                f.cmdReplace.PerformClick()
            End Sub))
        Assert.Equal(0, Sql("SELECT * FROM Students WHERE Class=N'ΤΚ-ΠΑΛΙΟ'").Rows.Count)
        ' One row left for AM 9701: the duplicate created by the rename was removed, and the pupil
        ' was not deleted altogether.
        Assert.Equal(1, Sql("SELECT * FROM Students WHERE AM=9701").Rows.Count)
        Assert.Equal(1, Sql("SELECT * FROM tblDeclareTest WHERE tstTmSynd=N'ΤΚ-ΝΕΟ'").Rows.Count)
    End Sub

    ''' <summary>The distinct co-taught groups of the timetable, with their subjects when ticked, exported to Excel.</summary>
    <Fact>
    Public Sub ShowSynd_ListsTheGroups_AndExportsThem()
        LogInAdmin()
        AddTeacher("Ιατρίδης Ίων", "Τετάρτη", {"ΤΛ-ΣΥΝΔ/ΡΛ1", "", "", "", "", "", ""})
        ' Taken before the export and passed to ShownWorkbook together with the group name, to
        ' find the workbook this export produced.
        Dim since = DateTime.Now
        Assert.True(OpenFromMain(Of Global.Melvirel.frmShowSynd)(Sub(m) m.msMainMenu_Admin_AdminSettings_ExportSynd2Excel.PerformClick(),
            Sub(f)
                Assert.Contains("ΤΛ-ΣΥΝΔ", ColumnValues(f.dgvShowSynd, "Συνδιδασκαλία"))
                ' Before the box is ticked, only the group column is shown.
                Assert.Equal(1, f.dgvShowSynd.Columns.Count)
                f.chkShowSubjects.Checked = True
                Dim row = GridRow(f.dgvShowSynd, 0, "ΤΛ-ΣΥΝΔ")
                Assert.Equal("Μάθημα", f.dgvShowSynd.Item("Μάθημα", row).Value)
                f.cmdExport2excel.PerformClick()
            End Sub))
        Dim wb = RegistrationHost.ShownWorkbook(since, "ΤΛ-ΣΥΝΔ")
        ' Searches the used cells of every sheet for the group. The cell to its right must hold
        ' the subject, so the export keeps the subject beside its group.
        Dim cell = wb.Worksheets.SelectMany(Function(ws) ws.CellsUsed()).First(Function(c) c.GetString() = "ΤΛ-ΣΥΝΔ")
        Assert.Equal("Μάθημα", cell.CellRight().GetString())
    End Sub

    ''' <summary>
    ''' The period times: a time typed badly is refused when the box loses focus; saved, the
    ''' school type, the start-end times of 7 and 8 periods and the 8-period days go to Settings.
    ''' </summary>
    <Fact>
    Public Sub PeriodTimes_RefusesABadTime_AndSavesTimesAndEightPeriodDays()
        LogInAdmin()
        FillCaches()
        ' Saved so that the Finally can write back all four values, because the catalog is shared
        ' with the class's other tests.
        Dim before = Sql("SELECT SchoolType, per7, per8, days8 FROM Settings").Rows(0)
        ' Opened directly rather than from the main menu, so the test owns the form and disposes
        ' of it in the Finally.
        Dim f As New Global.Melvirel.frmPeriodTimes
        Try
            f.Show()
            Application.DoEvents()
            Assert.Equal("07:30", f.mt1s7.Text)
            Assert.Equal("13:35", f.mt8e8.Text)
            f.mt2s7.Text = "25:00"
            ' There is no real change of focus in a test, so the lost-focus check is run by
            ' raising OnLostFocus directly.
            Raise(f.mt2s7, "OnLostFocus", EventArgs.Empty)
            Assert.Contains(Messages, Function(m) m.StartsWith("Σφάλμα: Η τιμή που καταχωρήσατε δεν μπορεί να αναγνωριστεί ως αποδεκτή ώρα."))
            ' The refused time is wiped, not kept; that is why the save below finds the start of
            ' the 2nd period empty.
            Assert.Equal("  :", f.mt2s7.Text)
            ' Saving with a box left empty is refused.
            f.cmdSave.PerformClick()
            Assert.Contains(Messages, Function(m) m.Contains("Η ώρα έναρξης για την 2η περίοδο δεν είναι συμπληρωμένη."))
            ' The refused save has left Settings as it was.
            Assert.Equal(before("per7"), Sql("SELECT per7 FROM Settings").Rows(0)(0))

            f.mt1s7.Text = "07:45"
            f.mt2s7.Text = "08:15"
            f.gbMeres.Controls.OfType(Of CheckBox).Single(Function(c) c.Text = "Τετάρτη").Checked = True
            f.cmdSave.PerformClick()
            Dim s = Sql("SELECT per7, per8, days8 FROM Settings").Rows(0)
            ' per7 holds one start-end pair per period, joined with semicolons. The typed 07:45
            ' and 08:15 change the first start and the second start; the second end, 09:00, is not
            ' changed, which gives "07:45-08:15;08:15-09:00;…".
            Assert.StartsWith("07:45-08:15;08:15-09:00;09:15-10:00", CStr(s("per7")))
            Assert.Equal(7, CStr(s("per7")).Split(";"c).Length)
            ' Only the 7-period boxes were edited, so per8 comes back as it was.
            Assert.Equal(before("per8"), s("per8"))
            Assert.Equal("Τετάρτη", s("days8"))
            ' The in-memory copy of Settings is refreshed too, not only the table.
            Assert.Equal("Τετάρτη", Global.Melvirel.mdCopyTablesToPublicVar.Settings_.Rows(0)("days8"))
        Finally
            Sql("UPDATE Settings SET SchoolType=@p0, per7=@p1, per8=@p2, days8=@p3", before("SchoolType"), before("per7"), before("per8"), before("days8"))
            ' Reloads the in-memory Settings, so later tests see the restored values and not this
            ' test's.
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>The school calendar (admin only): add an event, edit it and delete it.</summary>
    <Fact>
    Public Sub Calendar_AddsEditsAndDeletesAnEvent()
        LogInAdmin()
        FillCaches()
        ' The ticks make the description unique in the shared catalog, so the Single and the
        ' counts below match only this event.
        Dim description = "Εκδρομή ΤΜ-" & DateTime.Now.Ticks
        Assert.True(OpenFromMain(Of Global.Melvirel.frmXronodiagramma)(Sub(m) m.msMainMenu_Admin_Xronodiagramma.PerformClick(),
            Sub(f)
                f.cbTetramino.SelectedValue = 2
                f.cbXronodiagrammaType.SelectedValue = 6
                f.txtDescription.Text = description
                f.chkEndDate.Checked = True
                f.dtpStart.Value = New Date(2027, 3, 24)
                f.dtpEnd.Value = New Date(2027, 3, 25)
                f.chkNoSchoolForStudents.Checked = True
                f.btnSave.PerformClick()
                Dim saved = Sql("SELECT * FROM tblSchooSchedule WHERE Description=@p0", description).Rows.Cast(Of DataRow).Single()
                Assert.Equal(2, CInt(saved("tetramino")))
                Assert.Equal(6, CInt(saved("xr_type")))
                Assert.Equal(New Date(2027, 3, 24), CDate(saved("StartDate")))
                Assert.Equal(New Date(2027, 3, 25), CDate(saved("EndDate")))
                Assert.True(CBool(saved("NoSchoolForStudents")))
                Dim row = GridRow(f.dgvCurrentSchedule, f.dgvCurrentSchedule.Columns("Περιγραφή").Index, description)
                ' The grid shows the type by its name, not by the stored number 6.
                Assert.Equal("Άλλο", f.dgvCurrentSchedule.Item("Τύπος", row).Value)

                f.dgvCurrentSchedule.CurrentCell = f.dgvCurrentSchedule.Item("Περιγραφή", row)
                f.btnEdit.PerformClick()
                Assert.Equal(description, f.txtDescription.Text)
                f.txtDescription.Text = description & " (αλλαγή)"
                ' Saving after Edit updates the same row: the two counts show one row under the
                ' new text and none left under the old.
                f.btnSave.PerformClick()
                Assert.Equal(1, Sql("SELECT * FROM tblSchooSchedule WHERE Description=@p0", description & " (αλλαγή)").Rows.Count)
                Assert.Equal(0, Sql("SELECT * FROM tblSchooSchedule WHERE Description=@p0", description).Rows.Count)

                row = GridRow(f.dgvCurrentSchedule, f.dgvCurrentSchedule.Columns("Περιγραφή").Index, description & " (αλλαγή)")
                f.dgvCurrentSchedule.CurrentCell = f.dgvCurrentSchedule.Item("Περιγραφή", row)
                f.btnDelete.PerformClick()
                ' The LIKE covers both the old and the new description, so neither is left behind.
                Assert.Equal(0, Sql("SELECT * FROM tblSchooSchedule WHERE Description LIKE @p0", description & "%").Rows.Count)
            End Sub))
    End Sub

    ''' <summary>A one-day event (the end date ticked, moved and unticked again) ends on its start date.</summary>
    <Fact>
    Public Sub Calendar_UntickedEndDate_EndsOnTheStartDate()
        LogInAdmin()
        FillCaches()
        Dim description = "Ημερίδα ΤΜ-" & DateTime.Now.Ticks
        Assert.True(OpenFromMain(Of Global.Melvirel.frmXronodiagramma)(Sub(m) m.msMainMenu_Admin_Xronodiagramma.PerformClick(),
            Sub(f)
                f.cbTetramino.SelectedValue = 1
                f.cbXronodiagrammaType.SelectedValue = 6
                f.txtDescription.Text = description
                f.dtpStart.Value = New Date(2027, 11, 3)
                f.chkEndDate.Checked = True
                f.dtpEnd.Value = New Date(2027, 11, 10)
                ' The end date was moved to the 10th and then unticked; the saved end must fall
                ' back to the start date, the 3rd, and not keep the 10th.
                f.chkEndDate.Checked = False
                f.btnSave.PerformClick()
            End Sub))
        Dim saved = Sql("SELECT EndDate FROM tblSchooSchedule WHERE Description=@p0", description).Rows(0)
        ' Deleted before the assert, so a failing assert leaves no row behind in the shared
        ' catalog.
        Sql("DELETE FROM tblSchooSchedule WHERE Description=@p0", description)
        Assert.Equal(New Date(2027, 11, 3), CDate(saved("EndDate")))
    End Sub

    ''' <summary>After a delete the next row is highlighted, and a second delete takes that row.</summary>
    <Fact>
    Public Sub Calendar_SecondDelete_TakesTheHighlightedRow()
        LogInAdmin()
        FillCaches()
        ' The trailing dash keeps the LIKE below to these three rows only.
        Dim tag = "Διακοπές ΤΜ-" & DateTime.Now.Ticks & "-"
        For i = 1 To 3
            ' @p1 fills both StartDate and EndDate, so each row is a one-day event on the 1st, 2nd
            ' or 3rd day of the month.
            Sql("INSERT INTO tblSchooSchedule (tetramino, xr_type, Description, StartDate, EndDate, NoSchoolForStudents) VALUES (1, 6, @p0, @p1, @p1, 0)", tag & i, New Date(2031, 1, i))
        Next
        Assert.True(OpenFromMain(Of Global.Melvirel.frmXronodiagramma)(Sub(m) m.msMainMenu_Admin_Xronodiagramma.PerformClick(),
            Sub(f)
                f.dgvCurrentSchedule.CurrentCell = f.dgvCurrentSchedule.Item("Περιγραφή", GridRow(f.dgvCurrentSchedule, f.dgvCurrentSchedule.Columns("Περιγραφή").Index, tag & 2))
                ' No answer is queued, so any box the deletes show is answered OK. The first
                ' delete removes row 2 and moves the highlight to row 3; the second delete takes
                ' row 3, which leaves only row 1.
                f.btnDelete.PerformClick()
                f.btnDelete.PerformClick()
            End Sub))
        Dim left = Sql("SELECT Description FROM tblSchooSchedule WHERE Description LIKE @p0", tag & "%").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList()
        ' Cleaned up before the assert, so a failure does not leave the tagged rows behind.
        Sql("DELETE FROM tblSchooSchedule WHERE Description LIKE @p0", tag & "%")
        Assert.Equal(tag & 1, Assert.Single(left))
    End Sub
End Class
