Imports Xunit
Imports Melvirel
Imports Melvirel.mdCopyTablesToPublicVar

Namespace Absences

    ''' <summary>
    ''' The absence forms' printouts on the cups-pdf printer. Other runs print into the same ~/PDF, so
    ''' a printout is found by a marker set as the school's name (ActivityFixture.PrintMarked) where
    ''' Mono's libgdiplus keeps that text, and otherwise by its page: orientation, no text, and the
    ''' number of boxes drawn.
    ''' </summary>
    Public Class AbsencePrintTests
        Private Shared ReadOnly Monday As New Date(2026, 3, 2)

        ''' <summary>
        ''' frmTotals prints the list of totals («Εκτύπωση», landscape) and each student's totals by
        ''' subject (the second «Εκτύπωση»). The first button is hidden in the designer (Visible =
        ''' False), so its click handler is called as its click would.
        ''' </summary>
        <Fact>
        Public Sub FrmTotals_PrintsTheListAndEachStudentsTotals()
            Const Teacher As String = "Εκτυπώσεις Συνόλων"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8501, "Αργυρού", "Αλίκη", "Τ5Α")
            AddLesson(Teacher, Monday, 1, "Τ5Α", "Βιολογία")
            AddAbsence(8501, Monday, 1, "Τ5Α", "Βιολογία", Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of frmTotals)(
                Sub(t)
                    Assert.Contains("Σύνολα Απουσιών", ActivityFixture.PrintMarked("ABS2TOTALSLIST", Sub() Handle(t, "cmdPrint_Click", t.cmdPrint, EventArgs.Empty)))
                    Assert.Contains("ΚΑΤΑΣΤΑΣΗ ΑΠΟΥΣΙΩΝ", ActivityFixture.PrintMarked("ABS2TOTALSSTUDENT", Sub() t.cmdPrint2.PerformClick()))
                    t.Close()
                End Sub)
                MainMenu("CmdTotals_Click")
            End Using
        End Sub

        ''' <summary>
        ''' Each student's totals of 20 students run to a second page, which the last student's block
        ''' starts, as the preview shows it and as printing again from the preview gives it.
        ''' </summary>
        <Fact>
        Public Sub FrmTotals_EachStudentsTotals_GoOnOnTheNextPage_AlsoPrintedFromThePreview()
            Const Teacher As String = "Εκτυπώσεις Σελίδων Συνόλων"
            Login(Teacher)
            ClearTeacher(Teacher)
            For i = 1 To 20
                AddStudent(8660 + i, "Ζαχαρίου", "Ζωή " & i.ToString("00"), "Τ5Ν")
                AddAbsence(8660 + i, Monday, 1, "Τ5Ν", "Βιολογία", Teacher)
            Next
            AddLesson(Teacher, Monday, 1, "Τ5Ν", "Βιολογία")
            LoadTables()
            Dim runs As New List(Of String)
            Using dlg As New WhenShown(Of frmTotals)(
                Sub(t)
                    runs.AddRange(PreviewRenderedTwice(Sub() t.cmdPrint2.PerformClick()).Select(Function(r) String.Join(",", r.Select(Function(page) Shows(page.Image, "8680 Ζαχαρίου Ζωή 20", New Drawing.Font("Arial", 12, Drawing.FontStyle.Bold))))))
                    t.Close()
                End Sub)
                MainMenu("CmdTotals_Click")
            End Using
            Assert.Equal({"False,True", "False,True"}, runs.ToArray())
        End Sub

        ''' <summary>
        ''' frmClassTotals prints its grid (landscape, one box per cell and header: libgdiplus keeps
        ''' none of its text) and the class's year totals.
        ''' </summary>
        <Fact>
        Public Sub FrmClassTotals_PrintsTheGridAndTheYearTotals()
            Const Teacher As String = "Εκτυπώσεις Τμήματος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8511, "Βαρβάκη", "Βέρα", "Τ5Β")
            AddStudent(8512, "Γκίκα", "Γεωργία", "Τ5Β")
            AddAbsence(8511, Monday, 1, "Τ5Β", "Αρχαία", Teacher)
            AddAbsence(8511, Monday.AddDays(1), 2, "Τ5Β", "Αρχαία", Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of frmClassTotals)(
                Sub(d)
                    d.rbWeek.Checked = True
                    d.dtpFrom.Value = Monday
                    Dim columns = d.DataGridView1.Columns.Cast(Of DataGridViewColumn).Count(Function(c) c.Visible)
                    RegistrationHost.PrintedPage(Sub() d.cmdPrint.PerformClick(), "841 x 595", columns * (d.DataGridView1.Rows.Count + 1))
                    Assert.Contains("ΣΥΝΟΛΟ ΑΠΟΥΣΙΩΝ", ActivityFixture.PrintMarked("ABS2CLASSYEAR", Sub() d.cmdYearTotals.PerformClick()))
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_YT_ClassAbsence_Item_Clicked", New ToolStripMenuItem("Τ5Β"))
            End Using
        End Sub

        ''' <summary>
        ''' A student's absence details (from the teacher's totals) export their grid to Excel, one
        ''' cell per period with class, subject, lateness and teacher, and print landscape.
        ''' </summary>
        <Fact>
        Public Sub FrmStudentAbsenceDetails_ExportsAndPrintsTheStudentsAbsences()
            Const Teacher As String = "Εκτυπώσεις Λεπτομερειών"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim id = AddStudent(8521, "Δαμιανού", "Δανάη", "Τ5Γ")
            AddLesson(Teacher, Monday, 1, "Τ5Γ", "Λατινικά")
            AddAbsence(8521, Monday, 1, "Τ5Γ", "Λατινικά", Teacher)
            Sql("UPDATE Absence SET Delay=10 WHERE StudentID=@p0", id)
            LoadTables()
            Using totals As New WhenShown(Of frmTotals)(
                Sub(t)
                    Dim row = RowOf(t.DataGridView1, "ΑΜ", 8521)
                    t.DataGridView1.CurrentCell = row.Cells(0)
                    Using details As New WhenShown(Of frmStudentAbsenceDetails)(
                        Sub(d)
                            d.rbDates.Checked = True
                            d.dtpTo.Value = Monday.AddDays(6)
                            d.dtpFrom.Value = Monday
                            ' The period's cell holds the lines class, subject, lateness and teacher.
                            Dim cell = CStr(d.DataGridView2.Rows(0).Cells("1η Περ.").Value)
                            Assert.Contains("Καθ:10", cell)
                            Assert.EndsWith(Teacher, cell)
                            Dim since = DateTime.Now
                            d.cmdExportToExcel.PerformClick()
                            ' The workbook's XML keeps each line break as a line feed.
                            Using book = RegistrationHost.ShownWorkbook(since, cell.Replace(vbCr, ""))
                                Assert.NotNull(book)
                                Assert.True(book.Worksheets.First().CellsUsed().Any(Function(c) c.GetString() = "Δευτέρα"))
                            End Using
                            Assert.Contains("ΚΑΤΑΣΤΑΣΗ ΑΠΟΥΣΙΩΝ ΜΑΘΗΤΗ", ActivityFixture.PrintMarked("ABS2DETAILS", Sub() d.cmdPrint.PerformClick()))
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
        ''' A student's absences over two pages, printed from the preview that a cancelled print
        ''' dialog opens, print both pages again from the first row.
        ''' </summary>
        <Fact>
        Public Sub FrmStudentAbsenceDetails_PrintsAllPagesAgainFromThePreview()
            Const Teacher As String = "Εκτυπώσεις Προεπισκόπησης"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8522, "Ευαγγέλου", "Εύα", "Τ5Ε")
            AddLesson(Teacher, Monday, 1, "Τ5Ε", "Λατινικά")
            For i = 0 To 9
                AddAbsence(8522, Monday.AddDays(i), 1, "Τ5Ε", "Λατινικά", Teacher)
            Next
            LoadTables()
            Dim pages As New List(Of Integer)
            Using totals As New WhenShown(Of frmTotals)(
                Sub(t)
                    Dim row = RowOf(t.DataGridView1, "ΑΜ", 8522)
                    t.DataGridView1.CurrentCell = row.Cells(0)
                    Using details As New WhenShown(Of frmStudentAbsenceDetails)(
                        Sub(d)
                            pages.AddRange(PreviewRenderedTwice(Sub() d.cmdPrint.PerformClick()).Select(Function(r) r.Length))
                            d.Close()
                        End Sub)
                        Handle(t, "DataGridView1_CellDoubleClick", t.DataGridView1, New DataGridViewCellEventArgs(0, row.Index))
                    End Using
                    t.Close()
                End Sub)
                MainMenu("CmdTotals_Click")
            End Using
            Assert.Equal({2, 2}, pages.ToArray())
        End Sub

        ''' <summary>
        ''' frmAbsenceJustify prints the class's sheet landscape: its page draws the heading and the
        ''' date's box (libgdiplus keeps none of its text). «Εκτύπωση» is disabled in the designer,
        ''' so its click handler is called as its click would.
        ''' </summary>
        <Fact>
        Public Sub FrmAbsenceJustify_PrintsTheClassSheet()
            Const Teacher As String = "Εκτυπώσεις Δικαιολογήσεων"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8531, "Ελευθερίου", "Ελπίδα", "Τ5Δ")
            AddLesson(Teacher, Monday, 1, "Τ5Δ", "Μαθηματικά")
            AddAbsence(8531, Monday, 1, "Τ5Δ", "Μαθηματικά", Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of frmAbsenceJustify)(
                Sub(d)
                    d.DateTimePicker1.Value = Monday
                    RegistrationHost.PrintedPage(Sub() Handle(d, "CmdPrint_Click", d.cmdPrint, EventArgs.Empty), "841 x 595", 1)
                    TestHost.Answers.Enqueue(DialogResult.No)
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_YT_JustifyAbsence_Item_Clicked", New ToolStripMenuItem("Τ5Δ"))
            End Using
        End Sub

        ''' <summary>
        ''' The roster of a period prints as «Κατάλογος Μαθητών» without the «Απών» column, which
        ''' comes back on the screen afterwards.
        ''' </summary>
        <Fact>
        Public Sub FrmSelectAbsentStudents_PrintsTheRoster()
            Const Teacher As String = "Εκτυπώσεις Καταλόγου"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8551, "Θεοφίλου", "Θεανώ", "Τ5Ζ")
            AddLesson(Teacher, Monday, 2, "Τ5Ζ", "Πληροφορική")
            LoadTables()
            Dim f As New FrmAbsence
            f.Show()
            f.DateTimePicker1.Value = Monday
            Using dlg As New WhenShown(Of frmSelectAbsentStudents)(
                Sub(d)
                    Assert.Contains("Κατάλογος Μαθητών", ActivityFixture.PrintMarked("ABS2ROSTER", Sub() d.cmdPrint.PerformClick()))
                    Assert.True(d.DataGridView2.Columns("Απών").Visible)
                    d.Close()
                End Sub)
                ClickCell(f, "DataGridView1_CellClick", f.DataGridView2, "AM", -1)
            End Using
            f.Close()
            f.Dispose()
        End Sub

        ''' <summary>
        ''' A roster longer than a page (35 students) prints on two pages, each headed by the school's name.
        ''' The class's catalogue (MyPrintModule.PrintStudentCatalogue) runs on to a second page too.
        ''' </summary>
        <Fact>
        Public Sub FrmSelectAbsentStudents_PrintsALongRosterOnTwoPages()
            Const Teacher As String = "Εκτυπώσεις Μακρύ Κατάλογο"
            Login(Teacher)
            ClearTeacher(Teacher)
            For am = 8561 To 8595
                AddStudent(am, "Μαθητής" & am, "Όνομα", "Τ5Η")
            Next
            AddLesson(Teacher, Monday, 2, "Τ5Η", "Πληροφορική")
            LoadTables()
            Dim f As New FrmAbsence
            f.Show()
            f.DateTimePicker1.Value = Monday
            Dim text As String = Nothing
            Using dlg As New WhenShown(Of frmSelectAbsentStudents)(
                Sub(d)
                    text = ActivityFixture.PrintMarked("ABS2LONGROSTER", Sub() d.cmdPrint.PerformClick())
                    d.Close()
                End Sub)
                ClickCell(f, "DataGridView1_CellClick", f.DataGridView2, "AM", -1)
            End Using
            f.Close()
            f.Dispose()
            Assert.Equal(2, Split(text, "ABS2LONGROSTER").Length - 1)
            Dim catalogue = PreviewPages(Sub() MyPrintModule.PrintStudentCatalogue(New List(Of String) From {"Τ5Η"}))
            Assert.Equal(2, catalogue.Count)
            Assert.True(Shows(catalogue(1), "Μαθητής8595", New Drawing.Font("Arial", 12, Drawing.FontStyle.Bold)))
        End Sub

        ''' <summary>
        ''' FrmAbsence_Delay's «Συγκεντρωτικής Κατάστασης Τμήματος» prints the selected class landscape:
        ''' a box for AM, surname and name and one for each late arrival, in the header and in each
        ''' student's row (a student without lateness gets empty ones). Printed after a class whose 25
        ''' late arrivals run to a second page, the class again starts at its first late arrival, on one page,
        ''' also when printed again from the preview. A class of 24 students goes on to a second page.
        ''' </summary>
        <Fact>
        Public Sub FrmAbsence_Delay_PrintsTheClassOverview()
            Const Teacher As String = "Εκτυπώσεις Καθυστερήσεων"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim id = AddStudent(8571, "Κυριακίδη", "Κλειώ", "Τ5Κ")
            AddStudent(8572, "Λαμπράκη", "Λένα", "Τ5Κ")
            Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, N'Τ5Κ-Γαλλικά')", id)
            AddAbsence(8571, Monday, 1, "Τ5Κ", "Φυσική", Teacher)
            AddAbsence(8571, Monday.AddDays(1), 2, "Τ5Κ", "Χημεία", Teacher)
            Sql("UPDATE Absence SET Delay=10 WHERE StudentID=@p0", id)
            AddStudent(8691, "Μιχαήλ", "Μαρίνα", "Τ5Φ")
            For i = 0 To 24
                AddAbsence(8691, Monday.AddDays(i), 1, "Τ5Φ", "Φυσική", Teacher)
            Next
            For am = 8741 To 8764
                AddStudent(am, "Μαθητής" & am, "Όνομα", "Τ5Ψ")
            Next
            AddAbsence(8741, Monday, 1, "Τ5Ψ", "Φυσική", Teacher)
            Sql("UPDATE Absence SET Delay=5 WHERE Teacher=@p0 AND TmSynd IN (N'Τ5Φ', N'Τ5Ψ')", Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of FrmAbsence_Delay)(
                Sub(d)
                    d.dgvClasses.CurrentCell = RowOf(d.dgvClasses, "Τμήμα", "Τ5Κ").Cells(0)
                    RegistrationHost.PrintedPage(Sub() d.mnuPrint_ClassOverview.PerformClick(), "841 x 595", (3 + 2) * 3)
                    Assert.Equal({3, 3}, PreviewRenderedTwice(Sub() MyPrintModule.PrintAbsenceDelaySummary(New List(Of String) From {"Τ5Φ", "Τ5Κ"}, False)).Select(Function(r) r.Length).ToArray())
                    Dim pages = PreviewPages(Sub() MyPrintModule.PrintAbsenceDelaySummary(New List(Of String) From {"Τ5Ψ"}, False))
                    Assert.Equal(2, pages.Count)
                    Assert.True(Shows(pages(1), "Μαθητής8764", New Drawing.Font("Arial", 8, Drawing.FontStyle.Bold)))
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_YT_Delay_Click")
            End Using
        End Sub

        ''' <summary>
        ''' A period whose absent students are none of its class's roster (Τ5Ο's pupil absent from a Τ5Ξ
        ''' lesson), though enough of them to list the class as all absent, still prints the teacher's day,
        ''' also where the short date is not day/month/year with slashes.
        ''' </summary>
        <Fact>
        Public Sub FrmAbsence_PrintsAPeriodWhoseAbsentStudentsAreNotInItsClass()
            Const Teacher As String = "Εκτυπώσεις Ξένου Τμήματος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8692, "Νικολάου", "Νεφέλη", "Τ5Ξ")
            AddStudent(8693, "Ορφανού", "Όλγα", "Τ5Ο")
            AddLesson(Teacher, Monday, 1, "Τ5Ξ", "Ιστορία")
            AddAbsence(8693, Monday, 1, "Τ5Ξ", "Ιστορία", Teacher)
            LoadTables()
            Dim f As New FrmAbsence
            f.Show()
            f.DateTimePicker1.Value = Monday
            Dim pages = PreviewPages(Sub() f.cmdPrint.PerformClick())
            Dim before = Threading.Thread.CurrentThread.CurrentCulture
            Dim dotted = CType(before.Clone(), Globalization.CultureInfo)
            dotted.DateTimeFormat.ShortDatePattern = "dd.MM.yyyy"
            Threading.Thread.CurrentThread.CurrentCulture = dotted
            Try
                pages.AddRange(PreviewPages(Sub() f.cmdPrint.PerformClick()))
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = before
            End Try
            f.Close()
            f.Dispose()
            Assert.Equal(2, pages.Count)
        End Sub

        ''' <summary>
        ''' The print menu's per-teacher sheet (frmPrintClassAbsenceSheet, PrintAbsence): the chosen
        ''' teacher's day with the absent student and the taught material, as the print preview shows
        ''' it. The sheet's cells are drawn in Arial 10.
        ''' </summary>
        <Fact>
        Public Sub FrmPrintClassAbsenceSheet_PrintsATeachersDay()
            Const Teacher As String = "Εκτυπώσεις Καθηγητή"
            Login(Teacher)
            ClearTeacher(Teacher)
            Sql("DELETE FROM Teachers WHERE FullName=@p0", Teacher)
            Sql("INSERT INTO Teachers (PMP, FullName) VALUES (@p1, @p0)", Teacher, "absence-" & Teacher)
            AddStudent(8561, "Ιασονίδη", "Ισμήνη", "Τ5Η")
            AddStudent(8562, "Ιωαννίδου", "Ιόλη", "Τ5Η")
            AddAbsence(8561, Monday, 1, "Τ5Η", "Γεωμετρία", Teacher)
            Sql("INSERT INTO TaughtMaterial (Dte, Period, Content, Teacher, TmSynd, Subject) VALUES (@p0, 1, N'Τρίγωνα', @p1, N'Τ5Η', N'Γεωμετρία')", Monday, Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of frmPrintClassAbsenceSheet)(
                Sub(d)
                    d.DateTimePicker1.Value = Monday
                    d.cbClass.SelectedIndex = d.cbClass.FindStringExact(Teacher)
                    Dim page = PreviewPages(Sub() d.cmdPrint.PerformClick()).Single()
                    Assert.True(Shows(page, "Ιασονίδη Ισμήνη", New Drawing.Font("Arial", 10)))
                    Assert.True(Shows(page, "Τρίγωνα", New Drawing.Font("Arial", 10)))
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_Print_ClassAbsence_Teacher_Click")
            End Using
        End Sub

        ''' <summary>
        ''' «Όλοι οι Καθηγητές»: a sheet of each teacher with absences, with that teacher's absent
        ''' students. The first («Αγγέλου», 84 absences) runs to a second page; the next ones start
        ''' at period 1.
        ''' </summary>
        <Fact>
        Public Sub FrmPrintClassAbsenceSheet_PrintsAllTeachersDays()
            Dim teachers = {"Εκτυπώσεις Όλων", "Εκτυπώσεις Άλλου", "Εκτυπώσεις Αγγέλου"}
            For Each t In teachers
                Login(t)
                ClearTeacher(t)
                Sql("DELETE FROM Teachers WHERE FullName=@p0", t)
                Sql("INSERT INTO Teachers (PMP, FullName) VALUES (@p1, @p0)", t, "absence-" & t)
            Next
            AddStudent(8581, "Κανάρη", "Κλειώ", "Τ5Θ")
            AddStudent(8582, "Λαμπράκη", "Λήδα", "Τ5Θ")
            AddAbsence(8581, Monday, 2, "Τ5Θ", "Χημεία", teachers(0))
            AddAbsence(8582, Monday, 3, "Τ5Θ", "Φυσική", teachers(1))
            For i = 1 To 12
                AddStudent(8640 + i, "Ξενάκη", "Ξένια " & i, "Τ5Μ")
                For period = 1 To 7
                    AddAbsence(8640 + i, Monday, period, "Τ5Μ-Ομάδα", "Θέατρο", teachers(2))
                Next
            Next
            LoadTables()
            Using dlg As New WhenShown(Of frmPrintClassAbsenceSheet)(
                Sub(d)
                    d.DateTimePicker1.Value = Monday
                    d.cbPrintAll.Checked = True
                    Dim pages = PreviewPages(Sub() d.cmdPrint.PerformClick())
                    Dim font As New Drawing.Font("Arial", 10)
                    Assert.Contains(pages, Function(p) Shows(p, "Κανάρη Κλειώ", font) AndAlso Not Shows(p, "Λαμπράκη Λήδα", font))
                    Assert.Contains(pages, Function(p) Shows(p, "Λαμπράκη Λήδα", font) AndAlso Not Shows(p, "Κανάρη Κλειώ", font))
                    Assert.Equal(2, pages.Where(Function(p) Shows(p, teachers(2), New Drawing.Font("Arial", 12, Drawing.FontStyle.Bold))).Count())
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_Print_ClassAbsence_Teacher_Click")
            End Using
        End Sub

        ''' <summary>
        ''' The class sheet of a day with a whole-class lesson where nobody was absent (the roster saves
        ''' the «Κανένας» pupil with the class as TmSynd): its block shows the subject, the taught
        ''' material and the teacher, and the period's total of absent pupils stays empty (0).
        ''' </summary>
        <Fact>
        Public Sub FrmPrintClassAbsenceSheet_ShowsAWholeClassLessonWithNobodyAbsent()
            Const Teacher As String = "Φύλλο Κανενός"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim id = AddStudent(8591, "Μανωλάκη", "Μυρτώ", "Τ5Λ")
            Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, N'Τ5Λ-Ισπανικά')", id)
            AddAbsence(CInt(MyModule.AM_Kanenas), Monday, 2, "Τ5Λ", "Ιστορία", Teacher)
            Sql("INSERT INTO TaughtMaterial (Dte, Period, Content, Teacher, TmSynd, Subject) VALUES (@p0, 2, N'Βυζάντιο', @p1, N'Τ5Λ', N'Ιστορία')", Monday, Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of frmPrintClassAbsenceSheet)(
                Sub(d)
                    d.cbClass.SelectedIndex = d.cbClass.FindStringExact("Τ5Λ")
                    d.DateTimePicker1.Value = Monday
                    Dim page = PreviewPages(Sub() d.cmdPrint.PerformClick(), True).Single()
                    Dim font As New Drawing.Font("Arial", 8, Drawing.FontStyle.Bold)
                    For Each t In {"Ιστορία", "Βυζάντιο", Teacher}
                        Assert.True(Shows(page, t, font), t)
                    Next
                    ' The totals row («ΣΥΝΟΛΟ ΑΠΟΝΤΩΝ ΜΑΘΗΤΩΝ ΠΕΡΙΟΔΟΥ») below the 26 pupil rows: its 8 cells.
                    Assert.False(Shows(CType(page, Drawing.Bitmap).Clone(New Drawing.Rectangle(354, 662, 320, 20), page.PixelFormat), "1", font))
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_Print_ClassAbsence_Class_Click")
            End Using
        End Sub
    End Class
End Namespace
