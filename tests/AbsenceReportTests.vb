' Drives the absence, lateness, totals, substitution and report forms end to end against the
' database. Each test logs in as a teacher, seeds students, lessons, absences and settings through
' helpers and raw SQL, and calls LoadTables only after all seeding. It then opens a form by
' invoking a main-menu handler by name. The checks sit in the callback handed to WhenShown, which
' is created first, and the menu handler is invoked inside the same Using block; the callback
' reads grids, clicks buttons and closes the form. Confirmations are answered ahead of time
' through TestHost.Answers, and shown messages are read back from TestHost.Messages.
Imports Xunit
Imports Melvirel
Imports Melvirel.mdCopyTablesToPublicVar

Namespace Absences

    ''' <summary>
    ''' Lateness, totals and reports: FrmAbsence_Delay, frmViewDeleteAbsence, frmTotals,
    ''' frmClassTotals, frmSubTotals, frmReport, frmStudentAbsenceDetails, frmAbsenceJustify, the
    ''' printed sheets and the rules they rest on.
    ''' </summary>
    Public Class AbsenceReportTests
        ''' <summary>
        ''' Fixed Monday that every test offsets with AddDays: +1 is the Tuesday, +2 the Wednesday,
        ''' +4 the Friday that ends the week, and +7 the following Monday. The grids' expected
        ''' headers and cell texts assume this day is a Monday.
        ''' </summary>
        Private Shared ReadOnly Monday As New Date(2026, 3, 2)

        ''' <summary>
        ''' The minutes of lateness of a subject add up to absences (45 minutes each by default); the
        ''' class teacher records the due absence on one of the student's periods.
        ''' </summary>
        <Fact>
        Public Sub FrmAbsence_Delay_TurnsLatenessIntoAnAbsence()
            ' Each test uses its own teacher name, student numbers and class code, and calls
            ' ClearTeacher for that teacher before seeding, which keeps one test's rows out of
            ' another's grids.
            Const Teacher As String = "Καθυστερήσεις Πρώτος"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim id = AddStudent(8201, "Ορφανού", "Όλγα", "Τ91")
            ' The choice is stored as the class code, a hyphen and a subject, the same pattern the
            ' other lateness tests use.
            Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, N'Τ91-Γαλλικά')", id)
            AddAbsence(8201, Monday, 1, "Τ91", "Φυσική", Teacher)
            AddAbsence(8201, Monday.AddDays(1), 3, "Τ91", "Φυσική", Teacher)
            ' Worked numbers: period 1 gets 30 minutes and period 3 gets 20, so the subject sums
            ' to 50 (Σ.Κ.). One 45-minute absence is due (Σ.Α. 1), none is recorded yet (Α.Κ. 0),
            ' one is pending (Α.Π. 1) and 50 − 45 = 5 minutes are left over (Λ.Α.).
            Sql("UPDATE Absence SET Delay = CASE WHEN Period = 1 THEN 30 ELSE 20 END WHERE StudentID=@p0", id)
            LoadTables()

            Using dlg As New WhenShown(Of FrmAbsence_Delay)(
                Sub(d)
                    d.dgvClasses.CurrentCell = RowOf(d.dgvClasses, "Τμήμα", "Τ91").Cells(0)
                    d.dgvStudents.CurrentCell = RowOf(d.dgvStudents, "ΑΜ", 8201).Cells("ΑΜ")
                    Dim subject = RowOf(d.dgvSubjects, "Μάθημα", "Φυσική")
                    Assert.Equal({50, 1, 0, 1, 5}, {"Σ.Κ.", "Σ.Α.", "Α.Κ.", "Α.Π.", "Λ.Α."}.Select(Function(c) CInt(subject.Cells(c).Value)).ToArray())
                    ' Both late periods are offered as places where the due absence can be
                    ' recorded.
                    Assert.Equal(2, d.dgvDatesPeriods.Rows.Count)
                    ' Rows(0) is the Tuesday period-3 entry, as the saved row checked after the
                    ' form closes shows, so the list does not put the earlier date first.
                    d.dgvDatesPeriods.CurrentCell = d.dgvDatesPeriods.Rows(0).Cells(0)
                    d.btnAddAbsence.PerformClick()
                    subject = RowOf(d.dgvSubjects, "Μάθημα", "Φυσική")
                    ' After recording, Α.Κ. rises to 1 and Α.Π. falls to 0, and the new entry
                    ' appears as the single row of dgvAddedAbsence.
                    Assert.Equal(1, CInt(subject.Cells("Α.Κ.").Value))
                    Assert.Equal(0, CInt(subject.Cells("Α.Π.").Value))
                    Assert.Equal(1, d.dgvAddedAbsence.Rows.Count)
                    d.Close()
                End Sub)
                ' The class-teacher lateness menu handler opens the form, and it is invoked only
                ' after the callback above is in place.
                MainMenu("MsMainMenu_YT_Delay_Click")
            End Using
            ' Single() fails unless exactly one due absence was saved for the student. That row
            ' carries the chosen period's date, period, subject and recording teacher, with Delay
            ' 0.
            Dim row = Sql("SELECT AbDate, Period, TmSynd, Subject, Teacher, Delay FROM Absence_Delay WHERE StudentID=@p0", id).Rows.Cast(Of DataRow).Single()
            Assert.Equal(Monday.AddDays(1), CDate(row("AbDate")))
            Assert.Equal(3, row("Period"))
            Assert.Equal("Φυσική", row("Subject"))
            Assert.Equal(Teacher, row("Teacher"))
            Assert.Equal(0, row("Delay"))
        End Sub

        ''' <summary>A period already recorded as a due absence is not offered again.</summary>
        <Fact>
        Public Sub FrmAbsence_Delay_DoesNotOfferARecordedPeriodAgain()
            Const Teacher As String = "Καθυστερήσεις Τρίτος"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim id = AddStudent(8204, "Σαββίδου", "Σοφία", "Τ9Φ")
            Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, N'Τ9Φ-Γαλλικά')", id)
            AddAbsence(8204, Monday, 1, "Τ9Φ", "Φυσική", Teacher)
            AddAbsence(8204, Monday.AddDays(1), 3, "Τ9Φ", "Φυσική", Teacher)
            ' Both periods carry 50 minutes, 100 in all, which leaves more than one 45-minute
            ' absence due. The list shrinks because the used period is dropped, not because
            ' nothing more is owed.
            Sql("UPDATE Absence SET Delay = 50 WHERE StudentID=@p0", id)
            LoadTables()

            Using dlg As New WhenShown(Of FrmAbsence_Delay)(
                Sub(d)
                    d.dgvClasses.CurrentCell = RowOf(d.dgvClasses, "Τμήμα", "Τ9Φ").Cells(0)
                    d.dgvStudents.CurrentCell = RowOf(d.dgvStudents, "ΑΜ", 8204).Cells("ΑΜ")
                    ' Rows(0) is the Tuesday period. After it is recorded, only the Monday entry
                    ' remains offered.
                    d.dgvDatesPeriods.CurrentCell = d.dgvDatesPeriods.Rows(0).Cells(0)
                    d.btnAddAbsence.PerformClick()
                    Assert.Equal({Monday}, d.dgvDatesPeriods.Rows.Cast(Of DataGridViewRow).Select(Function(r) CDate(r.Cells("Ημερομηνία").Value)).ToArray())
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_YT_Delay_Click")
            End Using
        End Sub

        ''' <summary>
        ''' With Settings.DelayManagement 1 the class teacher sees each student's lateness, counted and
        ''' summed, with one column per late arrival (to punish them as an offence).
        ''' </summary>
        <Fact>
        Public Sub FrmAbsence_Delay_ListsEachLateArrivalForPunishment()
            Const Teacher As String = "Καθυστερήσεις Δεύτερος"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim id = AddStudent(8202, "Ξανθού", "Ξένια", "Τ9Ε")
            Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, N'Τ9Ε-Γαλλικά')", id)
            AddAbsence(8202, Monday, 1, "Τ9Ε", "Φυσική", Teacher)
            AddAbsence(8202, Monday.AddDays(1), 2, "Τ9Ε", "Χημεία", Teacher)
            ' 10 + 15 minutes gives the totals line «Καθ.: 2 - Λεπτά: 25»: two late arrivals, 25
            ' minutes, none punished yet. The first and second lateness columns each show their
            ' own minutes.
            Sql("UPDATE Absence SET Delay = CASE WHEN Period = 1 THEN 10 ELSE 15 END WHERE StudentID=@p0", id)
            LoadTables()
            ' The DelayManagement setting is applied through a disposable WithSetting scope that
            ' wraps the whole dialog, so it is in place before the menu handler opens the form.
            ' Under it, cmdAddPunishment is visible.
            Using WithSetting("DelayManagement", 1)
                Using dlg As New WhenShown(Of FrmAbsence_Delay)(
                    Sub(d)
                        d.dgvClasses.CurrentCell = RowOf(d.dgvClasses, "Τμήμα", "Τ9Ε").Cells(0)
                        Dim row = RowOf(d.dgvStudents, "ΑΜ", 8202)
                        Assert.StartsWith("Σύνολα: Καθ.: 2 - Λεπτά: 25" & vbCrLf & "Τιμωρημένες: Καθ.: 0", CStr(row.Cells("Καθυστερήσεις").Value))
                        Assert.Contains("Καθ.: 10", CStr(row.Cells("Ημ. 1ης Καθυστέρησης").Value))
                        Assert.Contains("Καθ.: 15", CStr(row.Cells("Ημ. 2ης Καθυστέρησης").Value))
                        Assert.True(d.cmdAddPunishment.Visible)
                        d.Close()
                    End Sub)
                    MainMenu("MsMainMenu_YT_Delay_Click")
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' The class teacher punishes a student's late arrivals up to the chosen one as an offence
        ''' («Παρατήρηση»): the offence is saved with the delays linked to it and shown in the next
        ''' column; «Ανάθεση» opens the offence's assignment, and deleting the measure removes the
        ''' offence and its links.
        ''' </summary>
        <Fact>
        Public Sub FrmAbsence_Delay_PunishesLatenessAsAnOffence()
            Const Teacher As String = "Καθυστερήσεις Ποινές"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim id = AddStudent(8203, "Ρήγα", "Ρένα", "Τ9Π")
            Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, N'Τ9Π-Γαλλικά')", id)
            ' The offence goes to the class's approved duties (the class teacher).
            Sql("DELETE FROM tblExtraDuties WHERE dtClass=N'Τ9Π'")
            Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (N'Υπεύθυνος Τ9Π', 3, N'Τ9Π', 1)")
            AddAbsence(8203, Monday, 1, "Τ9Π", "Φυσική", Teacher)
            AddAbsence(8203, Monday.AddDays(1), 2, "Τ9Π", "Χημεία", Teacher)
            Sql("UPDATE Absence SET Delay = CASE WHEN Period = 1 THEN 10 ELSE 15 END WHERE StudentID=@p0", id)
            LoadTables()
            ' IDs of the student's two lateness rows, sorted so they can be compared with the link
            ' rows read back later in any order.
            Dim delays = Sql("SELECT AbsenceID FROM Absence WHERE StudentID=@p0", id).Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).OrderBy(Function(x) x).ToArray()
            Using WithSetting("DelayManagement", 1)
                Using dlg As New WhenShown(Of FrmAbsence_Delay)(
                    Sub(d)
                        d.dgvClasses.CurrentCell = RowOf(d.dgvClasses, "Τμήμα", "Τ9Π").Cells(0)
                        ' The punishment choice with value 0 is chosen before the cell is
                        ' selected. The offence saved from it is named «Καθυστερεί συστηματικά να
                        ' μπει στην τάξη», as checked below.
                        d.cmbPunishmentChoices.SelectedValue = 0
                        ' Selecting the second lateness column punishes both late arrivals up to
                        ' it. Both delay IDs get linked to one offence, the punished count becomes
                        ' 2, and the measure, with its ofID, is written into the third column.
                        d.dgvStudents.CurrentCell = RowOf(d.dgvStudents, "ΑΜ", 8203).Cells("Ημ. 2ης Καθυστέρησης")
                        d.cmdAddPunishment.PerformClick()
                        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Το Παιδαγωγικό Μέτρο (Π.Μ.) επιβλήθηκε με επιτυχία."))
                        Dim measure = RowOf(d.dgvStudents, "ΑΜ", 8203).Cells("Ημ. 3ης Καθυστέρησης")
                        Assert.Contains("ofID: ", CStr(measure.Value))
                        Assert.StartsWith("Σύνολα: Καθ.: 2 - Λεπτά: 25" & vbCrLf & "Τιμωρημένες: Καθ.: 2", CStr(RowOf(d.dgvStudents, "ΑΜ", 8203).Cells("Καθυστερήσεις").Value))
                        d.dgvStudents.CurrentCell = measure
                        ' The assignment form's callback only closes it.
                        ' LlblOffence_Assign_LinkClicked is raised directly, with the measure cell
                        ' current and a link argument of Nothing.
                        Using assign As New WhenShown(Of frmOffence_Assign)(Sub(a) a.Close())
                            Handle(d, "LlblOffence_Assign_LinkClicked", d.llblOffence_Assign, New LinkLabelLinkClickedEventArgs(Nothing))
                        End Using
                        ' One link row per delay is expected, and both rows must point to the same
                        ' OffenceID.
                        Dim links = Sql("SELECT AbsenceID, OffenceID FROM Absence_Delay_Punishments WHERE AbsenceID IN (@p0, @p1)", delays(0), delays(1)).Rows.Cast(Of DataRow).ToList()
                        Assert.Equal(delays, links.Select(Function(r) CInt(r("AbsenceID"))).OrderBy(Function(x) x).ToArray())
                        Dim offence = CInt(links(0)("OffenceID"))
                        Assert.Equal(offence, CInt(links(1)("OffenceID")))
                        Assert.Equal("Καθυστερεί συστηματικά να μπει στην τάξη", CStr(Sql("SELECT OffenceName FROM tblOffences WHERE OffenceID=@p0", offence).Rows(0)(0)))
                        d.dgvStudents.CurrentCell = RowOf(d.dgvStudents, "ΑΜ", 8203).Cells("Ημ. 3ης Καθυστέρησης")
                        ' Yes is queued before the delete click so that the confirmation it raises
                        ' is answered, and the measure cell is made current again just before.
                        TestHost.Answers.Enqueue(DialogResult.Yes)
                        d.cmdDeletePun.PerformClick()
                        ' Deleting the measure removes the offence row and every link row that
                        ' pointed to it.
                        Assert.Empty(Sql("SELECT * FROM tblOffences WHERE OffenceID=@p0", offence).Rows)
                        Assert.Empty(Sql("SELECT * FROM Absence_Delay_Punishments WHERE OffenceID=@p0", offence).Rows)
                        d.Close()
                    End Sub)
                    MainMenu("MsMainMenu_YT_Delay_Click")
                End Using
            End Using
        End Sub

        ''' <summary>The administrator's list of every absence deletes the selected ones.</summary>
        <Fact>
        Public Sub FrmViewDeleteAbsence_DeletesTheSelectedAbsences()
            Const Teacher As String = "Διαχειριστής Απουσιών"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8211, "Παππά", "Πόπη", "Τ92")
            AddAbsence(8211, Monday, 1, "Τ92", "Χημεία", Teacher)
            AddAbsence(8211, Monday, 2, "Τ92", "Χημεία", Teacher)
            LoadTables()
            ' The Yes answer is queued before the form even opens, ready for the delete
            ' confirmation.
            TestHost.Answers.Enqueue(DialogResult.Yes)
            Using dlg As New WhenShown(Of frmViewDeleteAbsence)(
                Sub(d)
                    ' The AM cells are compared as text here. The student's two periods give
                    ' exactly two rows.
                    Dim rows = d.dgvViewDeleteAbsence.Rows.Cast(Of DataGridViewRow).Where(Function(r) CStr(r.Cells("AM").Value) = "8211").ToList()
                    Assert.Equal(2, rows.Count)
                    d.dgvViewDeleteAbsence.ClearSelection()
                    ' Only the period-2 row is selected, so the prompt names 1 absence and
                    ' lblTotalAbs drops by exactly one.
                    rows.First(Function(r) CInt(r.Cells("Period").Value) = 2).Selected = True
                    Dim total = CInt(d.lblTotalAbs.Text)
                    d.cmdDelete.PerformClick()
                    Assert.Equal(total - 1, CInt(d.lblTotalAbs.Text))
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_Admin_AdminSettings_ViewEditAbsence_Click")
            End Using
            Assert.Contains(TestHost.Messages, Function(m) m.Contains("Θέλετε σίγουρα να διαγράψετε 1 επιλεγμένη(ες) απουσία(ες);"))
            ' For that teacher and day, the period-1 absence must remain and the period-2 absence
            ' must be gone.
            Assert.Equal({8211}, AbsentAMs(Teacher, Monday, 1))
            Assert.Empty(AbsentAMs(Teacher, Monday, 2))
        End Sub

        ''' <summary>
        ''' A teacher's totals per student and subject over the dates, against seven times the weekly
        ''' periods; «5x» keeps the students with at least five times the weekly periods.
        ''' </summary>
        <Fact>
        Public Sub FrmTotals_CountsTheTeachersAbsencesAndFiltersFiveTimesTheWeeklyPeriods()
            Const Teacher As String = "Σύνολα Πρώτος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8221, "Ραφαήλ", "Ρένα", "Τ93")
            AddStudent(8222, "Σταύρου", "Σπύρος", "Τ93")
            ' Two lessons a week (Monday and Tuesday, period 1) make 2 weekly periods, so the
            ' limit column shows 7 × 2 = 14.
            AddLesson(Teacher, Monday, 1, "Τ93", "Βιολογία")
            AddLesson(Teacher, Monday.AddDays(1), 1, "Τ93", "Βιολογία")
            ' Five weeks of two absences give the first student 10, and the second student gets
            ' only 1.
            For week = 0 To 4
                AddAbsence(8221, Monday.AddDays(7 * week), 1, "Τ93", "Βιολογία", Teacher)
                AddAbsence(8221, Monday.AddDays(7 * week + 1), 1, "Τ93", "Βιολογία", Teacher)
            Next
            AddAbsence(8222, Monday, 1, "Τ93", "Βιολογία", Teacher)
            LoadTables()

            Using dlg As New WhenShown(Of frmTotals)(
                Sub(d)
                    Assert.Equal(Teacher, d.lblTeacherOrClass.Text)
                    Dim totals = d.DataGridView1.Rows.Cast(Of DataGridViewRow).ToDictionary(Function(r) CInt(r.Cells("ΑΜ").Value), Function(r) {CStr(r.Cells("Μάθημα").Value), CStr(r.Cells("Σύνολο" & vbCrLf & "Απουσιών").Value), CStr(r.Cells("Περίοδοι" & vbCrLf & "ανα" & vbCrLf & "Εβδομάδα").Value), CStr(r.Cells("Όριο").Value)})
                    Assert.Equal({"ΒΙΟΛΟΓΙΑ", "10", "2", "14"}, totals(8221))
                    Assert.Equal({"ΒΙΟΛΟΓΙΑ", "1", "2", "14"}, totals(8222))
                    ' The test sets Checked and then raises rb_Click itself. The threshold is 5 ×
                    ' 2 = 10, so the student with 10 stays and the one with 1 drops out.
                    d.rb5x.Checked = True
                    Handle(d, "rb_Click", d.rb5x, EventArgs.Empty)
                    Assert.Equal({"8221"}, Column(d.DataGridView1, "ΑΜ"))
                    ' 7 × 2 = 14 is above both totals, so the grid empties.
                    d.rb7x.Checked = True
                    Handle(d, "rb_Click", d.rb7x, EventArgs.Empty)
                    Assert.Equal(0, d.DataGridView1.Rows.Count)
                    d.Close()
                End Sub)
                MainMenu("CmdTotals_Click")
            End Using
        End Sub

        ''' <summary>The class teacher's view of a class: each student's total and one column per absence.</summary>
        <Fact>
        Public Sub FrmClassTotals_ShowsEachStudentsAbsencesOfTheWeek()
            Const Teacher As String = "Υπεύθυνος Τμήματος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8231, "Τσακίρη", "Τασία", "Τ94")
            AddStudent(8232, "Υψηλάντη", "Υπατία", "Τ94")
            AddAbsence(8231, Monday, 1, "Τ94", "Αρχαία", Teacher)
            AddAbsence(8231, Monday, 2, "Τ94", "Αρχαία", Teacher)
            ' The Wednesday absence falls inside the week, while the one seven days on falls
            ' outside Monday to Friday.
            AddAbsence(8231, Monday.AddDays(2), 4, "Τ94", "Αρχαία", Teacher)
            AddAbsence(8231, Monday.AddDays(7), 1, "Τ94", "Αρχαία", Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of frmClassTotals)(
                Sub(d)
                    ' Choosing the week option and then the start date moves the end date to the
                    ' Friday, four days on.
                    d.rbWeek.Checked = True
                    d.dtpFrom.Value = Monday
                    Assert.Equal(Monday.AddDays(4), d.dtpTo.Value.Date)
                    Dim a = RowOf(d.DataGridView1, "AM", 8231)
                    ' Three absences fall in the week: two on Monday and one on Wednesday.
                    Assert.Equal("3", CStr(a.Cells("Σύνολο" & vbCrLf & "Απουσιών").Value))
                    ' Columns after index 4 are the per-day columns. Empty cells are skipped,
                    ' leaving one cell per day with an absence, each holding date, periods and
                    ' weekday separated by CRLF.
                    Dim dates = d.DataGridView1.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Index > 4).Select(Function(c) CStr(a.Cells(c.Index).Value)).Where(Function(v) v <> "").ToList()
                    ' One column a day, with the day's periods.
                    Assert.Equal(2, dates.Count)
                    Assert.Equal({"02/03/2026", "περ.: 1, 2", "Δευτέρα"}, dates(0).Split({vbCrLf}, StringSplitOptions.None))
                    Assert.Equal({"04/03/2026", "περ.: 4", "Τετάρτη"}, dates(1).Split({vbCrLf}, StringSplitOptions.None))
                    ' A student with no absence gets DBNull in the total, not zero.
                    Assert.True(IsDBNull(RowOf(d.DataGridView1, "AM", 8232).Cells("Σύνολο" & vbCrLf & "Απουσιών").Value))
                    d.Close()
                End Sub)
                ' The class-teacher menu handler receives a menu item whose text is the class
                ' code.
                MainMenu("MsMainMenu_YT_ClassAbsence_Item_Clicked", New ToolStripMenuItem("Τ94"))
            End Using
        End Sub

        ''' <summary>With Settings.Delay2Count 10 the total (ΣΑ) counts a lateness of 15 minutes (ΚΑΟ), not one of 5 (ΚΚΟ).</summary>
        <Fact>
        Public Sub FrmClassTotals_CountsLatenessAboveTheLimitInTheTotal()
            Const Teacher As String = "Υπεύθυνος Τμήματος Δεύτερος"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim id = AddStudent(8233, "Χατζή", "Χαρά", "Τ9Ξ")
            AddAbsence(8233, Monday, 1, "Τ9Ξ", "Αρχαία", Teacher)
            AddAbsence(8233, Monday, 2, "Τ9Ξ", "Αρχαία", Teacher)
            AddAbsence(8233, Monday, 3, "Τ9Ξ", "Αρχαία", Teacher)
            ' Worked numbers: period 1 is a full absence (delay 0), period 2 is 15 minutes late
            ' and period 3 is 5. With Delay2Count 10, only the 15-minute lateness joins the total.
            ' So ΣΑ = 1 absence + 1 lateness = 2, with ΚΑΟ 1 for the 15 minutes and ΚΚΟ 1 for the
            ' 5.
            Sql("UPDATE Absence SET Delay = CASE WHEN Period = 2 THEN 15 WHEN Period = 3 THEN 5 ELSE 0 END WHERE StudentID=@p0", id)
            LoadTables()
            Using WithSetting("Delay2Count", 10)
                Using dlg As New WhenShown(Of frmClassTotals)(
                    Sub(d)
                        d.rbWeek.Checked = True
                        d.dtpFrom.Value = Monday
                        Assert.Equal("ΣΑ: 2" & vbCrLf & " ΚΑΟ: 1" & vbCrLf & " ΚΚΟ: 1", CStr(RowOf(d.DataGridView1, "AM", 8233).Cells("Σύνολο" & vbCrLf & "Απουσιών").Value))
                        d.Close()
                    End Sub)
                    MainMenu("MsMainMenu_YT_ClassAbsence_Item_Clicked", New ToolStripMenuItem("Τ9Ξ"))
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' A double click on a student of the teacher's totals opens his absences by period
        ''' (frmStudentAbsenceDetails, the teacher's view), with the totals of absences and lateness.
        ''' </summary>
        <Fact>
        Public Sub FrmStudentAbsenceDetails_ListsAStudentsAbsencesFromTheTotals()
            Const Teacher As String = "Λεπτομέρειες Πρώτος"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim id = AddStudent(8241, "Φωτίου", "Φώτης", "Τ95")
            AddLesson(Teacher, Monday, 1, "Τ95", "Λατινικά")
            AddAbsence(8241, Monday, 1, "Τ95", "Λατινικά", Teacher)
            AddAbsence(8241, Monday.AddDays(1), 2, "Τ95", "Λατινικά", Teacher)
            AddAbsence(8241, Monday.AddDays(2), 3, "Τ95", "Λατινικά", Teacher)
            ' Only the period-3 row gets a delay, so the details count all 3 rows as absences and
            ' 1 of them as lateness.
            Sql("UPDATE Absence SET Delay=10 WHERE StudentID=@p0 AND Period=3", id)
            LoadTables()
            Using totals As New WhenShown(Of frmTotals)(
                Sub(t)
                    Dim row = RowOf(t.DataGridView1, "ΑΜ", 8241)
                    t.DataGridView1.CurrentCell = row.Cells(0)
                    Using details As New WhenShown(Of frmStudentAbsenceDetails)(
                        Sub(d)
                            Assert.Equal("8241", d.lblAM.Text)
                            Assert.Equal("Τ95", d.lblClass.Text)
                            ' The end date is set six days on before the start is set to Monday,
                            ' so the range covers all three absences on Monday, Tuesday and
                            ' Wednesday.
                            d.chkShowTotalAbsents.Checked = True
                            d.rbDates.Checked = True
                            d.dtpTo.Value = Monday.AddDays(6)
                            d.dtpFrom.Value = Monday
                            Assert.Equal("3", d.lbltotAbs.Text)
                            Assert.Equal("1", d.lblTotDel.Text)
                            Assert.Equal(3, d.DataGridView2.Rows.Count)
                            d.Close()
                        End Sub)
                        ' The double-click handler is raised directly for the student's row, which
                        ' is already current. The details callback is registered before it.
                        Handle(t, "DataGridView1_CellDoubleClick", t.DataGridView1, New DataGridViewCellEventArgs(0, row.Index))
                    End Using
                    t.Close()
                End Sub)
                MainMenu("CmdTotals_Click")
            End Using
        End Sub

        ''' <summary>
        ''' The teacher's view of a student's absences (from the teacher's totals) lists only the
        ''' absences that teacher recorded, not another teacher's.
        ''' </summary>
        <Fact>
        Public Sub FrmStudentAbsenceDetails_ListsOnlyTheTeachersOwnAbsences()
            Const Teacher As String = "Λεπτομέρειες Δεύτερος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8242, "Χρήστου", "Χρύσα", "Τ9Χ")
            AddLesson(Teacher, Monday, 1, "Τ9Χ", "Λατινικά")
            AddAbsence(8242, Monday, 1, "Τ9Χ", "Λατινικά", Teacher)
            ' This absence belongs to another teacher and subject. The details opened from this
            ' teacher's totals show only the first row, whose period-1 cell ends with this
            ' teacher's name.
            AddAbsence(8242, Monday.AddDays(1), 2, "Τ9Χ", "Φυσική", "Λεπτομέρειες Άλλος")
            LoadTables()
            Using totals As New WhenShown(Of frmTotals)(
                Sub(t)
                    Dim row = RowOf(t.DataGridView1, "ΑΜ", 8242)
                    t.DataGridView1.CurrentCell = row.Cells(0)
                    Using details As New WhenShown(Of frmStudentAbsenceDetails)(
                        Sub(d)
                            Assert.Equal(1, d.DataGridView2.Rows.Count)
                            Assert.EndsWith(Teacher, CStr(d.DataGridView2.Rows(0).Cells("1η Περ.").Value))
                            d.Close()
                        End Sub)
                        Handle(t, "DataGridView1_CellDoubleClick", t.DataGridView1, New DataGridViewCellEventArgs(0, row.Index))
                    End Using
                    t.Close()
                End Sub)
                MainMenu("CmdTotals_Click")
            End Using
        End Sub

        ''' <summary>
        ''' «Οι αναπληρώσεις μου»: a teacher's count of substitutions (two in one period count once)
        ''' and one column per day with that day's substitutions.
        ''' </summary>
        <Fact>
        Public Sub FrmSubTotals_CountsTheTeachersSubstitutions()
            Const Teacher As String = "Αναπληρωτής Πρώτος"
            Login(Teacher)
            ' ClearTeacher is not used here. The teacher's Teachers and Substitutes rows are
            ' deleted by name and one Teachers row is inserted, which lets Single() below find
            ' exactly one grid row.
            Sql("DELETE FROM Teachers WHERE FullName=@p0", Teacher)
            Sql("DELETE FROM Substitutes WHERE FullName=@p0", Teacher)
            Sql("INSERT INTO Teachers (PMP, FullName) VALUES (N'AN1', @p0)", Teacher)
            ' Monday period 1 is covered twice (two classes) and counts once, Monday period 3
            ' counts once and Tuesday period 2 counts once, 3 in all. Monday's column adds «(2)»
            ' for its two counted periods, while Tuesday's single one has no suffix.
            For Each s In {(Monday, 1, "Τ81"), (Monday, 1, "Τ82"), (Monday, 3, "Τ83"), (Monday.AddDays(1), 2, "Τ84")}
                ' dte is written as a yyyy/MM/dd string rather than as a date parameter.
                Sql("INSERT INTO Substitutes (FullName, dte, Period, SubToWho) VALUES (@p0, @p1, @p2, @p3)", Teacher, s.Item1.ToString("yyyy/MM/dd"), s.Item2, s.Item3)
            Next
            LoadTables()
            Using dlg As New WhenShown(Of frmSubTotals)(
                Sub(d)
                    Dim row = d.DataGridView1.Rows.Cast(Of DataGridViewRow).Single()
                    Assert.Equal(Teacher, row.Cells("Όνομα").Value)
                    Assert.Equal(3, CInt(row.Cells("Σύνολο Αναπληρώσεων").Value))
                    ' The expected texts are formatted with ToString under the thread's current
                    ' culture, with full day name and short month name.
                    Assert.Equal(Monday.ToString("dddd, dd MMM yyyy") & " (2)", CStr(row.Cells("Ημ 1ης Αναπλήρωσης").Value))
                    Assert.Equal(Monday.AddDays(1).ToString("dddd, dd MMM yyyy"), CStr(row.Cells("Ημ 2ης Αναπλήρωσης").Value))
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_Substitutes_My_Click")
            End Using
        End Sub

        ''' <summary>«Οι αναπληρώσεις μου»: two periods each covered twice count as two.</summary>
        <Fact>
        Public Sub FrmSubTotals_TwoPeriodsCoveredTwiceCountTwice()
            Const Teacher As String = "Αναπληρωτής Δεύτερος"
            Login(Teacher)
            Sql("DELETE FROM Teachers WHERE FullName=@p0", Teacher)
            Sql("DELETE FROM Substitutes WHERE FullName=@p0", Teacher)
            Sql("INSERT INTO Teachers (PMP, FullName) VALUES (N'AN2', @p0)", Teacher)
            ' Periods 1 and 3 of the same Monday are each covered twice. Repeats within a period
            ' collapse, giving 2.
            For Each s In {(1, "Τ85"), (1, "Τ86"), (3, "Τ87"), (3, "Τ88")}
                Sql("INSERT INTO Substitutes (FullName, dte, Period, SubToWho) VALUES (@p0, @p1, @p2, @p3)", Teacher, Monday.ToString("yyyy/MM/dd"), s.Item1, s.Item2)
            Next
            LoadTables()
            Using dlg As New WhenShown(Of frmSubTotals)(
                Sub(d)
                    Assert.Equal(2, CInt(d.DataGridView1.Rows.Cast(Of DataGridViewRow).Single().Cells("Σύνολο Αναπληρώσεων").Value))
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_Substitutes_My_Click")
            End Using
        End Sub

        ''' <summary>
        ''' frmReport: a class's absents of a day with each period's teacher, and the day's totals
        ''' (every absence of the periods, then the count per student).
        ''' </summary>
        <Fact>
        Public Sub FrmReport_ShowsAClassesDayAndTheDaysTotals()
            Const Teacher As String = "Αναφορές Πρώτος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8321, "Ζαφειρίου", "Ζήνα", "Τ9Β")
            AddStudent(8322, "Θεοχάρη", "Θάλεια", "Τ9Β")
            ' The first student is absent in periods 1 and 2 and the second only in period 2, all
            ' in lessons of this teacher.
            AddLesson(Teacher, Monday, 1, "Τ9Β", "Βιολογία")
            AddLesson(Teacher, Monday, 2, "Τ9Β", "Βιολογία")
            AddAbsence(8321, Monday, 1, "Τ9Β", "Βιολογία", Teacher)
            AddAbsence(8321, Monday, 2, "Τ9Β", "Βιολογία", Teacher)
            AddAbsence(8322, Monday, 2, "Τ9Β", "Βιολογία", Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of frmReport)(
                Sub(d)
                    d.dgvClasses.CurrentCell = RowOf(d.dgvClasses, "Τμήμα", "Τ9Β").Cells(0)
                    d.dtpFrom.Value = Monday
                    Dim a = RowOf(d.dgvWeek, "AM", 8321)
                    ' Each period cell of the week grid holds the teacher who recorded the
                    ' absence. Only the two absent students get rows.
                    Assert.Equal(Teacher, CStr(a.Cells("1η Περ.").Value))
                    Assert.Equal(Teacher, CStr(a.Cells("2η Περ.").Value))
                    Assert.Equal(2, d.dgvWeek.Rows.Count)

                    ' dtpTotals picks the day of the totals grid. By default the grid has one row
                    ' per absence, so the first student shows periods 1 and 2.
                    d.dtpTotals.Value = Monday
                    Dim mine = d.dgvTotals.Rows.Cast(Of DataGridViewRow).Where(Function(r) CStr(r.Cells("AM").Value) = "8321").Select(Function(r) CStr(r.Cells("Περίοδος").Value)).ToArray()
                    Assert.Equal({"1", "2"}, mine)
                    ' The per-student option turns those rows into counts: 2 for the first student
                    ' and 1 for the second.
                    d.rbCountPerStudent.Checked = True
                    Assert.Equal("2", CStr(RowOf(d.dgvTotals, "AM", 8321).Cells("Σύνολο Απουσιών").Value))
                    Assert.Equal("1", CStr(RowOf(d.dgvTotals, "AM", 8322).Cells("Σύνολο Απουσιών").Value))
                    d.Close()
                End Sub)
                MainMenu("CmdReports_Click")
            End Using
        End Sub

        ''' <summary>
        ''' frmReport: a student's week shows the lessons of his class in the subjects he chose (red
        ''' where nobody recorded an absence) and paints his absences over them.
        ''' </summary>
        <Fact>
        Public Sub FrmReport_ShowsAStudentsWeekWithTheLessonsOfHisChoices()
            Const Teacher As String = "Αναφορές Δεύτερος"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim id = AddStudent(8323, "Ιωαννίδη", "Ιφιγένεια", "Τ9Ρ")
            AddStudent(8324, "Κυριακίδη", "Κική", "Τ9Ρ")
            ' The choice is the bare subject name, matching the Γερμανικά lessons but not the
            ' Ισπανικά one.
            Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, N'Γερμανικά')", id)
            AddLesson(Teacher, Monday, 1, "Τ9Ρ", "Γερμανικά")
            AddLesson(Teacher, Monday.AddDays(1), 3, "Τ9Ρ", "Γερμανικά")
            AddLesson(Teacher, Monday.AddDays(2), 4, "Τ9Ρ", "Ισπανικά")
            AddAbsence(8323, Monday, 1, "Τ9Ρ", "Γερμανικά", Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of frmReport)(
                Sub(d)
                    d.dgvClasses.CurrentCell = RowOf(d.dgvClasses, "Τμήμα", "Τ9Ρ").Cells(0)
                    d.dgvStudents.CurrentCell = RowOf(d.dgvStudents, "AM", 8323).Cells("AM")
                    d.dtpFrom.Value = Monday
                    ' lblTotal counts the student's single absence. Grid rows are periods starting
                    ' at 1, so Rows(0) is period 1 and Rows(2) period 3. The absent lesson shows
                    ' the teacher on a red background, and the Tuesday period-3 lesson without an
                    ' absence shows the teacher in red text.
                    Assert.Equal("1", d.lblTotal.Text)
                    Dim first = d.dgvWeek.Rows(0).Cells("Δευτέρα - 02/03/2026")
                    Assert.Equal(Teacher, CStr(first.Value))
                    Assert.Equal(Drawing.Color.Red, first.Style.BackColor)
                    Dim third = d.dgvWeek.Rows(2).Cells("Τρίτη - 03/03/2026")
                    Assert.Equal(Teacher, CStr(third.Value))
                    Assert.Equal(Drawing.Color.Red, third.Style.ForeColor)
                    ' A lesson of a subject he did not choose is not his.
                    Assert.True(IsDBNull(d.dgvWeek.Rows(3).Cells("Τετάρτη - 04/03/2026").Value))
                    d.Close()
                End Sub)
                MainMenu("CmdReports_Click")
            End Using
        End Sub

        ''' <summary>
        ''' frmReport: another student picked while the end date holds a day other than the week's
        ''' last day shown gets his own week under his name.
        ''' </summary>
        <Fact>
        Public Sub FrmReport_AnotherStudentGetsHisWeekWhateverTheEndDate()
            Const Teacher As String = "Αναφορές Τρίτος"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim id = AddStudent(8327, "Λαμπράκη", "Λήδα", "Τ9Υ")
            Dim other = AddStudent(8328, "Μαρκάκη", "Μυρτώ", "Τ9Υ")
            ' The two students choose different subjects, so each student's week shows only the
            ' lesson of their own subject.
            Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, N'Γερμανικά'), (@p1, N'Ισπανικά')", id, other)
            AddLesson(Teacher, Monday, 1, "Τ9Υ", "Γερμανικά")
            AddLesson(Teacher, Monday.AddDays(1), 2, "Τ9Υ", "Ισπανικά")
            AddAbsence(8327, Monday, 1, "Τ9Υ", "Γερμανικά", Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of frmReport)(
                Sub(d)
                    d.dgvClasses.CurrentCell = RowOf(d.dgvClasses, "Τμήμα", "Τ9Υ").Cells(0)
                    d.dgvStudents.CurrentCell = RowOf(d.dgvStudents, "AM", 8327).Cells("AM")
                    d.dtpFrom.Value = Monday
                    Assert.Equal("1", d.lblTotal.Text)
                    ' The end date is moved to Wednesday before the second student is picked.
                    d.dtpTo.Value = Monday.AddDays(2)
                    d.dgvStudents.CurrentCell = RowOf(d.dgvStudents, "AM", 8328).Cells("AM")
                    ' Label, total and grid all switch to the second student: 0 absences, no
                    ' Monday Γερμανικά lesson, and the Tuesday period-2 Ισπανικά lesson showing
                    ' the teacher.
                    Assert.StartsWith("8328 ", d.lblStudent.Text)
                    Assert.Equal("0", d.lblTotal.Text)
                    Assert.True(IsDBNull(d.dgvWeek.Rows(0).Cells("Δευτέρα - 02/03/2026").Value))
                    Assert.Equal(Teacher, CStr(d.dgvWeek.Rows(1).Cells("Τρίτη - 03/03/2026").Value))
                    d.Close()
                End Sub)
                MainMenu("CmdReports_Click")
            End Using
        End Sub

        ''' <summary>
        ''' The day's absence sheet of a class, printed landscape (frmPrintClassAbsenceSheet from the
        ''' print menu, per class), on a day with taught material; the print preview shows the absent
        ''' student's row (in Arial 8 bold). Mono's preview cuts the landscape sheet to an upright page,
        ''' which leaves out the columns of the lessons and their material.
        ''' </summary>
        <Fact>
        Public Sub FrmPrintClassAbsenceSheet_PrintsAClassesDay()
            Const Teacher As String = "Φύλλο Απουσιών Πρώτος"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim id = AddStudent(8331, "Ιακώβου", "Ίρις", "Τ9Γ")
            Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, N'Τ9Γ-Ισπανικά')", id)
            AddLesson(Teacher, Monday, 1, "Τ9Γ", "Γεωμετρία")
            AddAbsence(8331, Monday, 1, "Τ9Γ", "Γεωμετρία", Teacher)
            ' The taught-material row matches the lesson's day, period, teacher, class and
            ' subject.
            Sql("INSERT INTO TaughtMaterial (Dte, Period, Content, Teacher, TmSynd, Subject) VALUES (@p0, 1, N'Πυθαγόρειο', @p1, N'Τ9Γ', N'Γεωμετρία')", Monday, Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of frmPrintClassAbsenceSheet)(
                Sub(d)
                    ' The class is chosen by exact text match in the combo box.
                    d.cbClass.SelectedIndex = d.cbClass.FindStringExact("Τ9Γ")
                    d.DateTimePicker1.Value = Monday
                    ' Mono's libgdiplus leaves out the text this sheet draws into its cells, so the sheet
                    ' is recognised by its landscape A4 page without text and the boxes of its grid (the
                    ' whole sheet: its 26 student rows, the day's lessons and the footer).
                    RegistrationHost.PrintedPage(Sub() d.cmdPrint.PerformClick(), "841 x 595", 436)
                    ' The print button is clicked a second time, now inside PreviewPages, and the
                    ' preview must produce exactly one page.
                    Dim page = PreviewPages(Sub() d.cmdPrint.PerformClick()).Single()
                    ' The page must show the student's surname and first name, joined by a space,
                    ' in Arial 8 bold.
                    Assert.True(Shows(page, "Ιακώβου Ίρις", New Drawing.Font("Arial", 8, Drawing.FontStyle.Bold)))
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_Print_ClassAbsence_Class_Click")
            End Using
        End Sub

        ''' <summary>
        ''' The day report (frmDailyAbsenceReport, print menu): every absence of the day with its
        ''' teacher, period and lateness. (Its printout needs an A4 paper size that Mono recognises on
        ''' the PDF printer: MyPrintModule.PrintAbsenceReport asks for PaperKind.A4.)
        ''' </summary>
        <Fact>
        Public Sub FrmDailyAbsenceReport_ListsTheDaysAbsences()
            Const Teacher As String = "Ημερήσια Αναφορά Πρώτος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8341, "Καραγιάννη", "Κατερίνα", "Τ9Δ")
            AddLesson(Teacher, Monday, 4, "Τ9Δ", "Οικονομία")
            AddAbsence(8341, Monday, 4, "Τ9Δ", "Οικονομία", Teacher)
            ' The 15-minute delay must appear in the Καθ. column as «Καθ: 15», and the period as
            ' the text «4».
            Sql("UPDATE Absence SET Delay=15 WHERE Teacher=@p0", Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of frmDailyAbsenceReport)(
                Sub(d)
                    ' Nothing is clicked after the date is set; the grid is read at once.
                    d.dtpAbsenceReportDate.Value = Monday
                    Dim row = RowOf(d.dgvAbsenceReport, "ΑΜ", 8341)
                    Assert.Equal(Teacher, row.Cells("Καθηγητής").Value)
                    Assert.Equal("4", CStr(row.Cells("Περ.").Value))
                    Assert.Equal("Τ9Δ", row.Cells("Τμήμα").Value)
                    Assert.Equal("Καθ: 15", row.Cells("Καθ.").Value)
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_Print_DailyAbsenceReport_Click")
            End Using
        End Sub
    End Class
End Namespace
