Imports System.Windows.Forms
Imports Xunit

''' <summary>TabPage8 Εκτυπώσεις: official subject names (tab 24) and the printed programmes and lists (tabs 9, 11, 10, 14), read back from the PDF that cups-pdf writes.</summary>
Public Class ExamPrintTests
    Inherits ExamFixture
    Implements IDisposable

    ''' <summary>Leaves the catalog and the settings as the exam test found them.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Restore()
    End Sub


    ''' <summary>Tab 9: a ticked student's exam programme is printed with the student's subjects and dates.</summary>
    <Fact>
    Public Sub PrintsStudentProgramme()
        Seed()
        SeedSeating()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage8)
            ShowTab(f.TabControl3, f.TabPage9)
            f.dtpPrintStudentProgramFrom.Value = New Date(2026, 5, 1)
            Dim node = FindNode(f.tvStudents.Nodes, "8101 Αντωνίου Άρης")
            Assert.NotNull(node)
            node.Checked = True
            Pump()
            Assert.Equal("Έχετε επιλέξει 1 μαθητές/τριες.", f.lblStudentsSelected.Text)
            Printed(Sub() f.cmdPrintStudentProgram.PerformClick(), 1)
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 24: the default official names and codes come from the built-in maps and are saved; a deleted row is deleted.</summary>
    <Fact>
    Public Sub SavesOfficialSubjectNames()
        Seed()
        SeedSeating()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage8)
            ShowTab(f.TabControl3, f.TabPage24)
            Assert.Equal({Maths, Greek}, f.dgvOfficialExamsSubjects.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells("Μάθημα").Value)))
            f.btnLoadDefaults.PerformClick()
            f.btnSaveOfficialSubjects.PerformClick()
            Dim rows = Sql("SELECT ExamsSubject, SchoolType, SubjectCode, SubjectOfficial, ExamType FROM tblExams_SubjectOfficialName ORDER BY ExamsSubject").Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) CStr(v)))).ToList()
            Assert.Equal({Maths & "|3|Γ037|ΜΑΘΗΜΑΤΙΚΑ ΚΑΤΕΥΘΥΝΣΗΣ|8", Greek & "|-1|||-1"}, rows)
            Dim mathsRow = f.dgvOfficialExamsSubjects.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("Μάθημα").Value) = Maths)
            f.dgvOfficialExamsSubjects.CurrentCell = mathsRow.Cells("Μάθημα")
            f.btnDeleteDgvOfficialExamsSubjectRow.PerformClick()
            f.btnSaveOfficialSubjects.PerformClick()
            Assert.Equal({Greek}, Sql("SELECT ExamsSubject FROM tblExams_SubjectOfficialName").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Prints as Printed does, then returns the same job's pages from its print preview, which keeps the text libgdiplus leaves out of the PDF.</summary>
    Private Shared Function PrintedPages(act As Action, pages As Integer) As List(Of Drawing.Image)
        Printed(act, pages)
        Return Absences.PreviewPages(act)
    End Function

    ''' <summary>Whether one of the pages shows text in Arial of the given size and style, as the prints draw it.</summary>
    Private Shared Function Shows(pages As List(Of Drawing.Image), text As String, Optional size As Single = 12, Optional style As Drawing.FontStyle = Drawing.FontStyle.Regular) As Boolean
        Return pages.Any(Function(p) Absences.Shows(p, text, New Drawing.Font("Arial", size, style)))
    End Function

    ''' <summary>Tab 11: the ticked room and session lists print their students, plain, with the supervisors saved for the room and its extra duty and with the teaching teachers, also in sort mode 1; the two room catalogues print the student with accommodations (code 14: short breaks; no Sex in the registration), the codes' legend and the supervisors.</summary>
    <Fact>
    Public Sub PrintsRoomListsAndCatalogues()
        Seed()
        SeedSeating()
        Sql("UPDATE tblExams_Students SET Supervisor=@p0 WHERE ExamRoom=N'ΕΞ-102'", Teachers(2))
        Sql("INSERT INTO tblExams_ExtraRooms (ExamRoom, Comment, ExamDate, StartTime, Supervisor, ExamsSubject) VALUES (N'ΕΞ-102', N'Διευκολύνσεις', N'2026/06/01', N'08:00', @p0, @p1)", Teachers(0), Greek)
        Sql("UPDATE tblExams_Students SET facilities=2 WHERE AM=8103")
        Sql("INSERT INTO tblSpecialNeedsStudents (AM, category, diefkolynseis, comments) VALUES (8103, N'ΚΟ', N'1, 14', N'')")
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage8)
            ShowTab(f.TabControl3, f.TabPage11)
            Dim root = f.tvRooms.Nodes(0)
            root.Checked = True
            Pump()
            Assert.StartsWith("Έχετε επιλέξει 5", f.lblRoomsDatesSelected.Text)
            Assert.True(Shows(PrintedPages(Sub() f.cmdPrintRoomDate.PerformClick(), 5), "Αντωνίου Άρης"))
            Dim pages = PrintedPages(Sub() f.cmdPrintRoomDateSup.PerformClick(), 5)
            Assert.True(Shows(pages, "Γαβριήλ Γιάννης") AndAlso Shows(pages, Teachers(2)) AndAlso Shows(pages, Teachers(0)))
            ' With the teaching teachers: the legend names the teacher of the students' choice Γκ7.
            f.chkPrintWithTeaching.Checked = True
            Assert.True(Shows(PrintedPages(Sub() f.cmdPrintRoomDate.PerformClick(), 5), Teachers(1)))
            f.rbDates.Checked = True
            Pump()
            f.tvRooms.Nodes(0).Checked = True
            Pump()
            Assert.True(Shows(PrintedPages(Sub() f.cmdPrintRoomDate.PerformClick(), 5), "Ζαχαρίου Ζωή"))
            ' Each catalogue has the one session of the student with accommodations.
            pages = PrintedPages(Sub() f.btnPrintDiefkolinseisRoomCatalog.PerformClick(), 1)
            Assert.True(Shows(pages, "Γαβριήλ Γιάννης") AndAlso Shows(pages, "Περίοδοι", 9))
            pages = PrintedPages(Sub() f.btnPrintMikraDialeimmataRoomCatalog.PerformClick(), 1)
            Assert.True(Shows(pages, "8103 Γαβριήλ Γιάννης Γ7", 12, Drawing.FontStyle.Bold) AndAlso Shows(pages, Teachers(2)) AndAlso Shows(pages, Teachers(0)))
            ' Sort mode 1 (subject, surname, name, class, AM), set from the menu, sorts the students each room prints.
            WhileShown(Of Global.Melvirel.FrmGeneralSettings)(Sub() f.mnuExams_Settings_StndsPRoom.PerformClick(),
                Function(d)
                    d.cbExamsStudentSortMode.SelectedIndex = 1
                    d.cmdSave.PerformClick()
                    Return Nothing
                End Function)
            Assert.True(Shows(PrintedPages(Sub() f.cmdPrintRoomDate.PerformClick(), 5), "Βαρνάβα Βάσω"))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 10: the ticked teachers' supervision programme prints, from the tree by name and by specialty; rows past the page's end go on a page of their own, also when printed from the preview.</summary>
    <Fact>
    Public Sub PrintsTeacherProgramme()
        Seed()
        SeedSeating()
        Sql("UPDATE tblExams_Students SET Supervisor=@p0 WHERE ExamRoom=N'ΕΞ-101'", Teachers(2))
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage8)
            ShowTab(f.TabControl3, f.TabPage10)
            f.dtpPrintTeacherProgramFrom.Value = New Date(2026, 5, 1)
            Dim node = FindNode(f.tvTeachers.Nodes, Teachers(2))
            Assert.NotNull(node)
            node.Checked = True
            Pump()
            Printed(Sub() f.cmdPrintTeacherProgram.PerformClick(), 1)
            f.chkOnlyHaveData.Checked = True
            f.rbTeachersSpe.Checked = True
            Pump()
            node = FindNode(f.tvTeachers.Nodes, Teachers(2))
            Assert.NotNull(node)
            node.Checked = True
            Pump()
            Printed(Sub() f.cmdPrintTeacherProgram.PerformClick(), 1)
            ' With 16 corridor duties more the teacher has 18 rows, and the last ones go on page 2.
            For n = 1 To 16
                Sql("INSERT INTO tblExams_ExtraRooms (ExamRoom, Comment, ExamDate, StartTime, Supervisor, ExamsSubject) VALUES (@p0, N'Διάδρομος', N'2026/06/01', N'08:00', @p1, @p2)", "Χ" & n.ToString("00"), Teachers(2), Greek)
            Next
            Assert.True(Shows(PrintedPages(Sub() f.cmdPrintTeacherProgram.PerformClick(), 2), "Χ16", 11))
            ' Printed again from the preview, the programme has its two pages again.
            Assert.Equal({2, 2}, Absences.PreviewRenderedTwice(Sub() f.cmdPrintTeacherProgram.PerformClick()).Select(Function(r) r.Length))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 14: each of the eleven reports prints for the selected exam days.</summary>
    <Fact>
    Public Sub PrintsEveryReport()
        Seed()
        SeedSeating()
        Sql("UPDATE tblExams_Students SET Supervisor=@p0 WHERE ExamRoom=N'ΕΞ-101'", Teachers(2))
        ' 8105 takes both subjects with accommodations, so report 5 lists the student for the subject selected.
        Sql("UPDATE tblExams_Students SET facilities=2 WHERE AM=8105")
        Sql("INSERT INTO tblSpecialNeedsStudents (AM, category, diefkolynseis) VALUES (8105, N'ΚΟ', N'1, 2')")
        Sql("INSERT INTO tblExams_AbscentStudents (AM, ExamsSubject, AbsenceReason, AbsenceComments) VALUES (8104, @p0, N'Ασθένεια', N'')", Greek)
        Sql("INSERT INTO tblExams_SubjectOfficialName (ExamsSubject, SubjectOfficial, SubjectCode, SchoolType, ExamType) VALUES (@p0, N'ΝΕΑ ΕΛΛΗΝΙΚΑ', N'Γ001', 3, 8)", Greek)
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage8)
            ShowTab(f.TabControl3, f.TabPage14)
            f.MCDailyReport.SelectionRange = New SelectionRange(New Date(2026, 6, 1), New Date(2026, 6, 2))
            Pump()
            Assert.Equal({"Όλες οι ώρες", "08:00"}, f.cbPrintWhat_Time.Items.Cast(Of Object).Select(Function(o) CStr(o)))
            f.dgvExetazomena.CurrentCell = f.dgvExetazomena(0, 0)
            ' The pages: one per exam day for reports 1-4 and 8 (daily, receipts, blackboard, absentees per date), one for the others.
            Dim pages = {1, 2, 2, 2, 2, 1, 1, 1, 2, 1, 1}
            For i = 0 To f.cbPrintWhat.Items.Count - 1
                f.cbPrintWhat.SelectedIndex = i
                Pump()
                Dim report = CStr(f.cbPrintWhat.Items(i))
                Try
                    Printed(Sub() f.cmdPrintSelectedChoice.PerformClick(), pages(i))
                Catch ex As Exception
                    Throw New Exception("Report " & i & " (" & report & "): " & ex.Message, ex)
                End Try
            Next
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>The dark dots of a page, every second one in each direction.</summary>
    Private Shared Function Dots(page As Drawing.Image) As Integer
        Using b As New Drawing.Bitmap(page)
            Return (From y In Enumerable.Range(0, b.Height \ 2) From x In Enumerable.Range(0, b.Width \ 2) Where b.GetPixel(2 * x, 2 * y).GetBrightness() < 0.5).Count()
        End Using
    End Function

    ''' <summary>Tabs 9, 11 and 14: each print job printed from its preview (the print dialog cancelled) gives the pages the preview shows, not what is left after them.</summary>
    <Fact>
    Public Sub PrintsFromThePreviewWhatItShows()
        Seed()
        SeedSeating()
        Sql("UPDATE tblExams_Students SET Supervisor=@p0 WHERE ExamRoom=N'ΕΞ-101'", Teachers(2))
        Sql("UPDATE tblExams_Students SET facilities=2 WHERE AM=8105")
        Sql("INSERT INTO tblSpecialNeedsStudents (AM, category, diefkolynseis, comments) VALUES (8105, N'ΚΟ', N'1, 2, 14', N'')")
        Sql("INSERT INTO tblExams_AbscentStudents (AM, ExamsSubject, AbsenceReason, AbsenceComments) VALUES (8104, @p0, N'Ασθένεια', N'')", Greek)
        Sql("INSERT INTO tblExams_SubjectOfficialName (ExamsSubject, SubjectOfficial, SubjectCode, SchoolType, ExamType) VALUES (@p0, N'ΝΕΑ ΕΛΛΗΝΙΚΑ', N'Γ001', 3, 8)", Greek)
        Dim f = Open()
        Dim unlike As New List(Of String)
        Dim check = Sub(job As String, print As Action)
                        Try
                            Dim shown = Absences.PreviewPages(print).Select(AddressOf Dots).ToList()
                            Dim again = Absences.PreviewRenderedTwice(print)(0).Select(Function(p) Dots(p.Image)).ToList()
                            If Not shown.SequenceEqual(again) Then unlike.Add(job & ": " & String.Join(",", shown) & " / " & String.Join(",", again))
                        Catch ex As Exception
                            unlike.Add(job & ": " & ex.Message)
                        End Try
                    End Sub
        Try
            ShowTab(f.TabControl1, f.TabPage8)
            ShowTab(f.TabControl3, f.TabPage9)
            f.dtpPrintStudentProgramFrom.Value = New Date(2026, 5, 1)
            f.tvStudents.Nodes(0).Checked = True
            Pump()
            check("student programme", Sub() f.cmdPrintStudentProgram.PerformClick())
            ShowTab(f.TabControl3, f.TabPage11)
            f.tvRooms.Nodes(0).Checked = True
            Pump()
            check("rooms", Sub() f.cmdPrintRoomDate.PerformClick())
            check("rooms with supervisors", Sub() f.cmdPrintRoomDateSup.PerformClick())
            check("accommodations catalogue", Sub() f.btnPrintDiefkolinseisRoomCatalog.PerformClick())
            check("short breaks catalogue", Sub() f.btnPrintMikraDialeimmataRoomCatalog.PerformClick())
            ShowTab(f.TabControl3, f.TabPage14)
            f.MCDailyReport.SelectionRange = New SelectionRange(New Date(2026, 6, 1), New Date(2026, 6, 2))
            Pump()
            f.dgvExetazomena.CurrentCell = f.dgvExetazomena(0, 0)
            For i = 0 To f.cbPrintWhat.Items.Count - 1
                f.cbPrintWhat.SelectedIndex = i
                Pump()
                ' Report 9 has a page for each selected subject.
                If i = 9 Then f.dgvExetazomena.SelectAll()
                check("report " & i, Sub() f.cmdPrintSelectedChoice.PerformClick())
            Next
        Finally
            f.Close()
        End Try
        Assert.True(unlike.Count = 0, String.Join("; ", unlike))
    End Sub

    ''' <summary>Tab 14: report 6 (receipt and return of papers) prints with no subject selected in the grid.</summary>
    <Fact>
    Public Sub PrintsReceiveReturnWithNoSubjectSelected()
        Seed()
        SeedSeating()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage8)
            ShowTab(f.TabControl3, f.TabPage14)
            f.MCDailyReport.SelectionRange = New SelectionRange(New Date(2026, 6, 1), New Date(2026, 6, 2))
            Pump()
            f.dgvExetazomena.ClearSelection()
            f.cbPrintWhat.SelectedIndex = 6
            Pump()
            Printed(Sub() f.cmdPrintSelectedChoice.PerformClick(), 1)
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Tab 14: report 2 for all dates from a day whose only exam is at another time prints one page per date with an exam at the chosen time.</summary>
    <Fact>
    Public Sub PrintsAllDatesAtChosenTime()
        Seed()
        SeedSeating()
        Sql("INSERT INTO tblExams_TimeTable (ExamsSubject, ExamDate, StartTime, EndTime) VALUES (@p0, N'2026/05/31', N'10:00', N'12:00')", Religion)
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage8)
            ShowTab(f.TabControl3, f.TabPage14)
            f.MCDailyReport.SelectionRange = New SelectionRange(New Date(2026, 5, 31), New Date(2026, 6, 2))
            Pump()
            f.chkDailyReportAll.Checked = True
            f.cbPrintWhat.SelectedIndex = 2
            Pump()
            f.cbPrintWhat_Time.SelectedIndex = f.cbPrintWhat_Time.FindStringExact("08:00")
            Printed(Sub() f.cmdPrintSelectedChoice.PerformClick(), 2)
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Report 0 (exam timetable): a day with more subjects than a page holds is printed on a page of its own, and the job ends.</summary>
    <Fact>
    Public Sub PrintsTimetableWithOverfullDay()
        Seed()
        SeedSeating()
        For n = 1 To 40
            Sql("INSERT INTO tblExams_TimeTable (ExamsSubject, ExamDate, StartTime, EndTime) VALUES (@p0, N'2026/06/03', N'08:00', N'10:00')", "Πανελλήνιο " & n)
        Next
        Dim f = Open()
        Try
            f.MCDailyReport.SelectionRange = New SelectionRange(New Date(2026, 6, 1), New Date(2026, 6, 1))
            Assert.Equal(2, PagesUntilEnd(AddressOf f.PrintDocumentExamTimeTable_PrintPage2, 10))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Calls a PrintPage handler of the program on A4 landscape pages, as a print job does, until it asks for no more pages or has drawn <paramref name="limit"/>; returns the pages drawn.</summary>
    Private Shared Function PagesUntilEnd(handler As Drawing.Printing.PrintPageEventHandler, limit As Integer) As Integer
        Dim pages = 0
        Using bmp As New Drawing.Bitmap(1169, 827), g = Drawing.Graphics.FromImage(bmp)
            Dim more = True
            While more AndAlso pages < limit
                Dim ev As New Drawing.Printing.PrintPageEventArgs(g, New Drawing.Rectangle(54, 50, 1061, 737), New Drawing.Rectangle(0, 0, 1169, 827), New Drawing.Printing.PageSettings())
                handler(Nothing, ev)
                pages += 1
                more = ev.HasMorePages
            End While
        End Using
        Return pages
    End Function

    ''' <summary>Tab 14: the blackboard report gives one page to an exam sat by two class levels, also when its official-name row has no code; the daily report prints a room whose students have no supervisor (NULL).</summary>
    <Fact>
    Public Sub PrintsReportsOfMixedLevelsAndMissingValues()
        Seed()
        SeedSeating()
        Sql("UPDATE Students SET Class=N'Β8' WHERE AM=8106")
        Sql("INSERT INTO tblExams_SubjectOfficialName (ExamsSubject, SubjectOfficial, SubjectCode, SchoolType, ExamType) VALUES (@p0, N'ΝΕΑ ΕΛΛΗΝΙΚΑ', NULL, 3, 8)", Greek)
        Sql("UPDATE tblExams_Students SET Supervisor=NULL WHERE ExamRoom=N'ΕΞ-101'")
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage8)
            ShowTab(f.TabControl3, f.TabPage14)
            f.MCDailyReport.SelectionRange = New SelectionRange(New Date(2026, 6, 1), New Date(2026, 6, 1))
            Pump()
            f.cbPrintWhat.SelectedIndex = 3
            Pump()
            Printed(Sub() f.cmdPrintSelectedChoice.PerformClick(), 1)
            f.cbPrintWhat.SelectedIndex = 1
            Pump()
            Printed(Sub() f.cmdPrintSelectedChoice.PerformClick(), 1)
        Finally
            f.Close()
        End Try
    End Sub
End Class
