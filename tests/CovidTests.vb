' Drives the COVID screens end to end from frmMain's menu, filling in the forms and checking what
' they write to the database with Sql. Each test first calls Seed, which resets ModalScripts,
' rebuilds a fixed class of four students and one administrator-teacher, sets the COVID durations
' and refreshes the cached public tables the forms read. Modal dialogs are scripted ahead with
' ModalScripts.ExpectForm, and questions are answered by queuing into TestHost.Answers before the
' action that asks. Handlers the tests cannot reach through controls are invoked with CallPrivate.
' Settings and user privileges live in the shared database, so tests that change them restore them
' in a Finally block.
Imports System.IO
Imports Xunit

''' <summary>
''' The COVID jobs opened from frmMain's menu: the safe-pass list of frmCovid_Test (dates for a
''' selection, vaccination and illness dates, its settings page), the check of frmCovid_Test_Investigate,
''' and frmKrousmaEpafi's cases and contacts with their return dates, lists, print and export.
''' </summary>
Public Class CovidTests
    ''' <summary>
    ''' The same name is written to Teachers.FullName, TimeTable.TeacherName and
    ''' MyModule.TeacherName, so the forms' teacher-filtered queries find the seeded timetable and
    ''' stamp this name on saved rows.
    ''' </summary>
    Private Const Admin As String = "Νικολάου Άννα"
    ''' <summary>
    ''' Links the tblUsers and Teachers rows, and Seed deletes both by it before reinserting.
    ''' </summary>
    Private Const AdminPMP As String = "CV8200"
    ''' <summary>
    ''' Seed stores this in MySettings.xGUID so the application resolves the current user from
    ''' tblUsers. The privilege test updates the same row by it.
    ''' </summary>
    Private Const AdminGuid As String = "cv-test-admin"
    Private Const ClassName As String = "Δ7"
    ''' <summary>
    ''' Each student gets a StudentChoices row for this group. The timetable puts the class in
    ''' period 1 and the group in period 2.
    ''' </summary>
    Private Const Group As String = "Δ7-ΑΓΓ"
    ''' <summary>
    ''' The AMs are consecutive because Seed inserts A1 + i. The list assertions keep only AMs
    ''' between A1 and A4, so other students in the shared database do not disturb them.
    ''' </summary>
    Private Const A1 As Integer = 8201
    Private Const A2 As Integer = 8202
    Private Const A3 As Integer = 8203
    Private Const A4 As Integer = 8204
    Private Const SafePass As String = "Τελευταία ημερομηνία ισχύος του Safe Pass"
    ''' <summary>
    ''' Header of the grid column in frmKrousmaEpafi whose value the return dates are computed from.
    ''' AddStudent writes to it.
    ''' </summary>
    Private Const ZeroCol As String = "Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής"

    ''' <summary>Four students of one class with a group, the administrator, a timetable for today and the COVID durations.</summary>
    Private Shared Function Seed() As Date
        ' Deletions run child-first because the Absence and StudentChoices subqueries find
        ' StudentID through Students by AM. Once the student row is gone, those subqueries match
        ' nothing and the old rows would stay.
        Prepare()
        ModalScripts.Reset()
        For Each am In {A1, A2, A3, A4}
            Sql("DELETE FROM COVID_Test WHERE StudentAM=@p0", am)
            Sql("DELETE FROM tblCOVID_KrousmaEpafi WHERE StudentAM=@p0", am)
            Sql("DELETE FROM Absence WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM=@p0)", am)
            Sql("DELETE FROM StudentChoices WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM=@p0)", am)
            Sql("DELETE FROM Students WHERE AM=@p0", am)
        Next
        Sql("DELETE FROM tblUsers WHERE userPMP=@p0", AdminPMP)
        Sql("DELETE FROM Teachers WHERE PMP=@p0", AdminPMP)
        Sql("DELETE FROM TimeTable WHERE TeacherName=@p0", Admin)
        ' userPrivilages 0 is the level the other tests rely on: the settings menu is visible and
        ' every tab of frmKrousmaEpafi is shown. TeacherWithoutCovidDutySeesOnlyTheLists raises it
        ' to 2.
        Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved) VALUES (N'cvadmin', N'Άννα', N'Νικολάου', @p0, N'ΑΓΓ', N'x', @p1, 0, 1)", AdminPMP, AdminGuid)
        Sql("INSERT INTO Teachers (PMP, FullName) VALUES (@p0, @p1)", AdminPMP, Admin)
        Dim names = {"Αντωνίου Κώστας", "Βασιλείου Ελένη", "Γεωργίου Νίκος", "Δημητρίου Στέλλα"}
        For i = 0 To 3
            ' The first word becomes LastName and the second FirstName. With i = 1 the second name
            ' is stored under AM 8202 (A2), and the export tests search the workbook for that last
            ' name.
            Dim parts = names(i).Split(" "c)
            Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (@p0, @p1, @p2, @p3, N'')", A1 + i, parts(0), parts(1), ClassName)
            Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, @p1 FROM Students WHERE AM=@p0", A1 + i, Group)
        Next
        ' Today is taken from the SQL Server clock, the same source the forms use, so the expected
        ' dates agree with the application's own idea of today. The day name is the Day key of the
        ' two timetable rows.
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        Dim day = Global.Melvirel.MyModule.GetDayNameByDate(today)
        Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, @p1, 1, N'Ιστορία', @p2, N'Γ21')", Admin, day, ClassName)
        ' The group lesson is in period 2 in room Γ22. The check test expects that room for A3
        ' when it filters on period 2.
        Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, @p1, 2, N'Αγγλικά', @p2, N'Γ22')", Admin, day, Group)
        ' Worked values used by the tests: a rapid test of yesterday gives yesterday + 3 = today +
        ' 2. The vaccination cover of 360 is expected as 12 months and the illness cover of 180 as
        ' 6 months.
        Sql("UPDATE Settings SET DateRangeForCovidTest=3, DurationOfRapidTest=3, DurationOfVaccination=360, DurationOfIllness=180")
        ' The cached copies are refreshed only after the inserts and the xGUID change, because the
        ' forms read these public copies rather than the tables.
        Global.Melvirel.My.MySettings.Default.xGUID = AdminGuid
        Global.Melvirel.MyModule.TeacherName = Admin
        Global.Melvirel.mdCopyTablesToPublicVar.CopytblUsersTable_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTabletblExtraDuties_()
        Return today
    End Function

    ''' <summary>
    ''' Returns Nothing when the student has no COVID_Test row at all, but DBNull when the row
    ''' exists with a null ExpiryDate. Tests use Assert.Null for the first case and IsDBNull for a
    ''' cleared date.
    ''' </summary>
    Private Shared Function Expiry(am As Integer) As Object
        Dim t = Sql("SELECT ExpiryDate FROM COVID_Test WHERE StudentAM=@p0", am)
        If t.Rows.Count = 0 Then Return Nothing
        Return t.Rows(0)(0)
    End Function

    Private Shared Function RowOf(dgv As DataGridView, am As Integer) As DataGridViewRow
        ' The new-row placeholder is skipped because its empty cell would fail CInt. Single throws
        ' if the AM is missing or appears twice.
        Return dgv.Rows.Cast(Of DataGridViewRow)().Single(Function(r) Not r.IsNewRow AndAlso CInt(r.Cells("ΑΜ").Value) = am)
    End Function

    ''' <summary>Lists the class as a teacher picks it: all classes, then the class.</summary>
    Private Shared Sub PickClass(f As Global.Melvirel.frmCovid_Test)
        ' Switching to all classes refills dgvTmSynd, and DoEvents lets that happen before the
        ' search. Setting CurrentCell loads the class's students, and the second DoEvents lets the
        ' grid fill.
        f.rbAllTmSynd.Checked = True
        Application.DoEvents()
        Dim row = f.dgvTmSynd.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells("Τμήμα/Συνδιδασκαλία").Value) = ClassName)
        f.dgvTmSynd.CurrentCell = row.Cells(0)
        Application.DoEvents()
    End Sub

    ''' <summary>Right-clicks a cell as the user does, so the form builds its date menu and remembers the cell.</summary>
    Private Shared Sub RightClick(f As Global.Melvirel.frmCovid_Test, cell As DataGridViewCell)
        ' The point is 2 pixels inside the cell's display rectangle so the handler's hit test
        ' lands on that cell. The cell must be on screen, otherwise the rectangle is empty.
        Dim r = f.dgvStudents.GetCellDisplayRectangle(cell.ColumnIndex, cell.RowIndex, False)
        CallPrivate(f, "dgvStudents_MouseDown", f.dgvStudents, New MouseEventArgs(MouseButtons.Right, 1, r.X + 2, r.Y + 2, 0))
    End Sub

    Private Shared Sub ChooseMenuItem(f As Global.Melvirel.frmCovid_Test, text As String)
        ' Items are compared after Trim, so padded item texts still match. Single requires exactly
        ' one item with that text.
        Dim item = f.cmsSelectDate.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text.Trim() = text)
        CallPrivate(f, "cmsSelectDate_ItemClicked", f.cmsSelectDate, New ToolStripItemClickedEventArgs(item))
    End Sub

    ''' <summary>The texts of the workbook the Excel stand-in saved after start with the text in it.</summary>
    Private Shared Function ExportedCells(start As DateTime, text As String) As List(Of String)
        Using wb = RegistrationHost.ShownWorkbook(start, text)
            Assert.True(wb IsNot Nothing, "no workbook with " & text)
            ' ToList materialises the strings before Using disposes the workbook. Every used cell
            ' of the first sheet is read as text.
            Return wb.Worksheet(1).CellsUsed().Select(Function(c) c.GetString()).ToList()
        End Using
    End Function

    <Fact>
    Public Sub SafePassDatesAreSetForSelectedStudentsAndCleared()
        Dim today = Seed()
        Sql("INSERT INTO COVID_Test (StudentAM, ExpiryDate) VALUES (@p0, @p1)", A1, today.AddDays(10))
        ModalScripts.RunFromMain(Of Global.Melvirel.frmCovid_Test)("msMainMenu_COVID_ManageTests_Click",
            Sub(f)
                ' The settings menu is visible for the privilege-0 user that Seed creates.
                Assert.True(f.mnuCovidTestSettings.Visible)
                ' Opens on the teacher's own classes and groups.
                Assert.Equal({ClassName, Group}, f.dgvTmSynd.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("Τμήμα/Συνδιδασκαλία").Value)).ToArray())
                PickClass(f)
                Assert.Equal(today.AddDays(10), CDate(RowOf(f.dgvStudents, A1).Cells(SafePass).Value))
                Assert.True(IsDBNull(RowOf(f.dgvStudents, A2).Cells(SafePass).Value))
                ' A rapid test of yesterday for two selected students: valid for DurationOfRapidTest days.
                RightClick(f, RowOf(f.dgvStudents, A2).Cells("Επώνυμο"))
                ' The right-click only sets the remembered cell. The date is then applied to every
                ' selected row, which is why the selection is replaced by A2 and A3 before the
                ' menu item is chosen.
                f.dgvStudents.ClearSelection()
                RowOf(f.dgvStudents, A2).Cells("Επώνυμο").Selected = True
                RowOf(f.dgvStudents, A3).Cells("Επώνυμο").Selected = True
                ' The menu item text is yesterday in dd/MM/yyyy. Expiry becomes yesterday +
                ' DurationOfRapidTest (3) = today + 2 for both students.
                ChooseMenuItem(f, today.AddDays(-1).ToString("dd/MM/yyyy"))
                Assert.Equal(today.AddDays(2), CDate(Expiry(A2)))
                Assert.Equal(today.AddDays(2), CDate(Expiry(A3)))
                ' A3 had no row before, so the new row also records the saving teacher.
                Assert.Equal(Admin, Sql("SELECT ct_TeacherName FROM COVID_Test WHERE StudentAM=@p0", A3).Rows(0)(0))
                Assert.Equal(today.AddDays(2), CDate(RowOf(f.dgvStudents, A3).Cells(SafePass).Value))
                ' Clearing one student's date keeps the row.
                RightClick(f, RowOf(f.dgvStudents, A1).Cells("Επώνυμο"))
                f.dgvStudents.ClearSelection()
                RowOf(f.dgvStudents, A1).Cells("Επώνυμο").Selected = True
                ChooseMenuItem(f, "Διαγραφή")
                ' After the clear the row still exists with a null date, so Expiry returns DBNull
                ' rather than Nothing. A2 is untouched because only selected rows change.
                Assert.True(IsDBNull(Expiry(A1)))
                Assert.Equal(today.AddDays(2), CDate(Expiry(A2)))
                ' The heading item is refused and saves nothing.
                RightClick(f, RowOf(f.dgvStudents, A4).Cells("Επώνυμο"))
                f.dgvStudents.ClearSelection()
                RowOf(f.dgvStudents, A4).Cells("Επώνυμο").Selected = True
                ChooseMenuItem(f, "Ημερομηνία Διενέργειας Rapid Test")
                ' A4 never had a row, so no insert happened for the refused item.
                Assert.Null(Expiry(A4))
                Assert.Contains(TestHost.Messages, Function(m) m.Contains("Μη έγκυρη επιλογή"))
                ' Captured before the click so ExportedCells ignores workbooks saved earlier.
                Dim start = DateTime.Now
                f.btnExport2Excel.PerformClick()
                Dim cells = ExportedCells(start, "Βασιλείου")
                Assert.Contains(SafePass, cells)
            End Sub)
    End Sub

    ''' <summary>"Παρουσίαση Test to Stay" for several selected students gives each the server's date.</summary>
    <Fact>
    Public Sub TestToStayGivesTheSelectedStudentsTodaysDate()
        Dim today = Seed()
        ' A2 has an expired row and A3 has none, so the same action both updates an existing row
        ' and creates a new one.
        Sql("INSERT INTO COVID_Test (StudentAM, ExpiryDate) VALUES (@p0, @p1)", A2, today.AddDays(-1))
        ModalScripts.RunFromMain(Of Global.Melvirel.frmCovid_Test)("msMainMenu_COVID_ManageTests_Click",
            Sub(f)
                PickClass(f)
                RightClick(f, RowOf(f.dgvStudents, A2).Cells("Επώνυμο"))
                f.dgvStudents.ClearSelection()
                RowOf(f.dgvStudents, A2).Cells("Επώνυμο").Selected = True
                RowOf(f.dgvStudents, A3).Cells("Επώνυμο").Selected = True
                ChooseMenuItem(f, "Παρουσίαση Test to Stay")
                Assert.Equal(today, CDate(Expiry(A2)))
                Assert.Equal(today, CDate(Expiry(A3)))
            End Sub)
    End Sub

    <Fact>
    Public Sub VaccinationAndIllnessDatesGiveTheLatestSafePass()
        Dim today = Seed()
        ModalScripts.RunFromMain(Of Global.Melvirel.frmCovid_Test)("msMainMenu_COVID_ManageTests_Click",
            Sub(f)
                PickClass(f)
                ' The extra vaccination and illness columns used below appear only after btnMore.
                f.btnMore.PerformClick()
                Application.DoEvents()
                Dim row = RowOf(f.dgvStudents, A1)
                ' A click on the dose column sets IsVaccinated2 and creates A1's COVID_Test row.
                CallPrivate(f, "dgvStudents_CellClick", f.dgvStudents, New DataGridViewCellEventArgs(f.dgvStudents.Columns("2η Δόση").Index, row.Index))
                Assert.True(CBool(Sql("SELECT IsVaccinated2 FROM COVID_Test WHERE StudentAM=@p0", A1).Rows(0)(0)))
                ' Second dose: valid DurationOfVaccination (360 days = 12 months) after it; the teacher accepts.
                TestHost.Answers.Enqueue(DialogResult.Yes)
                ' Changing the date raises a question that the queued Yes answers. The expiry is
                ' today - 400 + 12 months, about today - 35, so an already expired cover is still
                ' stored.
                RowOf(f.dgvStudents, A1).Cells("Ημερομηνία 2ης Δόσης").Value = today.AddDays(-400)
                Assert.Equal(today.AddDays(-400).AddMonths(12), CDate(Expiry(A1)))
                ' A later repeat dose moves it on.
                TestHost.Answers.Enqueue(DialogResult.Yes)
                RowOf(f.dgvStudents, A1).Cells("Ημ. τελευταίας Επαναληπτικής Δόσης").Value = today.AddDays(-100)
                ' Today - 100 + 12 months is about today + 265, later than the previous value, so
                ' a second Yes is consumed.
                Assert.Equal(today.AddDays(-100).AddMonths(12), CDate(Expiry(A1)))
                ' An illness whose cover (6 months) ends earlier changes nothing.
                RowOf(f.dgvStudents, A1).Cells("Ημ. τελευταίας διάγνωσης").Value = today.AddDays(-20)
                ' Illness cover is today - 20 + 6 months, about today + 160, which is earlier. No
                ' question is asked and no answer was queued.
                Assert.Equal(today.AddDays(-100).AddMonths(12), CDate(Expiry(A1)))
                Dim saved = Sql("SELECT * FROM COVID_Test WHERE StudentAM=@p0", A1).Rows(0)
                ' The vaccination and illness dates are saved even when they do not change the
                ' expiry.
                Assert.Equal(today.AddDays(-400), CDate(saved("IsVaccinated2_Date")))
                Assert.Equal(today.AddDays(-20), CDate(saved("HasRecovered_Date")))
                ' A teacher who declines keeps the old date.
                TestHost.Answers.Enqueue(DialogResult.No)
                ' The No keeps A2's ExpiryDate null while its HasRecovered_Date is still saved.
                RowOf(f.dgvStudents, A2).Cells("Ημ. τελευταίας διάγνωσης").Value = today.AddDays(-10)
                Assert.True(IsDBNull(Expiry(A2)))
                Assert.Equal(today.AddDays(-10), CDate(Sql("SELECT HasRecovered_Date FROM COVID_Test WHERE StudentAM=@p0", A2).Rows(0)(0)))
            End Sub)
        ' Every queued answer was consumed, so each date change that moves the expiry asked
        ' exactly once.
        Assert.Empty(TestHost.Answers)
    End Sub

    <Fact>
    Public Sub CovidSettingsPageSavesDurationsAndUpdatesSafePasses()
        Dim today = Seed()
        ' A4 has an illness with no expiry; A3 has the same illness but an expiry far in the
        ' future.
        Sql("INSERT INTO COVID_Test (StudentAM, HasRecovered_Date) VALUES (@p0, @p1)", A4, today.AddDays(-10))
        Sql("INSERT INTO COVID_Test (StudentAM, HasRecovered_Date, ExpiryDate) VALUES (@p0, @p1, @p2)", A3, today.AddDays(-10), today.AddDays(200))
        ' Settings are shared by all tests, so the durations are restored in Finally whatever
        ' fails.
        Try
            ModalScripts.RunFromMain(Of Global.Melvirel.frmCovid_Test)("msMainMenu_COVID_ManageTests_Click",
                Sub(f)
                    ' The script is registered before the handler shows the settings form modally,
                    ' and it runs when that form appears.
                    ModalScripts.ExpectForm(Of Global.Melvirel.FrmGeneralSettings)(
                        Sub(gs)
                            ' Opened from this menu, the settings form keeps only the COVID tab
                            ' page.
                            Assert.Equal({"TabPage21"}, gs.TabControl1.TabPages.Cast(Of TabPage).Select(Function(t) t.Name).ToArray())
                            Assert.True(gs.nudDurationOfIllness.Visible)
                            Assert.Equal(3D, gs.nudDurationOfRapidTest.Value)
                            gs.nudDurationOfRapidTest.Value = 2
                            gs.nudDurationOfIllness.Value = 90
                            gs.cmdSave.PerformClick()
                        End Sub)
                    CallPrivate(f, "mnuCovidTestSettings_GeneralSettings_Click", Nothing, EventArgs.Empty)
                    ' The saved durations, then the safe passes they give.
                    ModalScripts.ExpectForm(Of Global.Melvirel.FrmGeneralSettings)(
                        Sub(gs)
                            ' The queued answer confirms the recalculation question.
                            TestHost.Answers.Enqueue(DialogResult.Yes)
                            gs.cmdUpdateCovidDates.PerformClick()
                            ' The script closes the form itself after the update so the modal call
                            ' returns.
                            gs.Close()
                        End Sub)
                    CallPrivate(f, "mnuCovidTestSettings_GeneralSettings_Click", Nothing, EventArgs.Empty)
                End Sub)
            ' Read after both dialogs have closed, so this checks what the first dialog's cmdSave
            ' stored.
            Dim s = Sql("SELECT DurationOfRapidTest, DurationOfIllness FROM Settings").Rows(0)
            Assert.Equal(2, CInt(s(0)))
            Assert.Equal(90, CInt(s(1)))
            ' Illness: 90 days = 3 months; a later date already there is kept.
            Assert.Equal(today.AddDays(-10).AddMonths(3), CDate(Expiry(A4)))
            ' For A3 the recalculated value is today - 10 + 3 months, about today + 80. It is
            ' earlier than today + 200, so the existing date is kept.
            Assert.Equal(today.AddDays(200), CDate(Expiry(A3)))
            Assert.Contains(TestHost.Messages, Function(m) m.Contains("Ενημερώθηκαν οι ημερομηνίες ισχύος του Safe Pass"))
        Finally
            Sql("UPDATE Settings SET DurationOfRapidTest=3, DurationOfIllness=180")
        End Try
    End Sub

    <Fact>
    Public Sub CheckListsStudentsWithoutValidSafePassAndThoseInClass()
        Dim today = Seed()
        ' The students start as follows: A1 valid until today + 5, A2 expired yesterday, A3 and A4
        ' without a record.
        Sql("INSERT INTO COVID_Test (StudentAM, ExpiryDate) VALUES (@p0, @p1)", A1, today.AddDays(5))
        Sql("INSERT INTO COVID_Test (StudentAM, ExpiryDate) VALUES (@p0, @p1)", A2, today.AddDays(-1))
        ' A4 is absent in the second period, in which the class's attendance was taken.
        Sql("INSERT INTO Absence (StudentID, AbDate, TmSynd, Subject, Period, Teacher, ExcusePermit) SELECT StudentID, @p1, @p2, N'Αγγλικά', 2, @p3, 0 FROM Students WHERE AM=@p0", A4, today, Group, Admin)
        ModalScripts.RunFromMain(Of Global.Melvirel.frmCovid_Test_Investigate)("msMainMenu_COVID_CheckTests_Click",
            Sub(f)
                ' The lambda re-reads the grid on each call. Distinct collapses repeated rows of
                ' one student, and the sort makes the comparison independent of row order.
                Dim listed = Function() f.dgvResult.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells("ΑΜ").Value)).Where(Function(am) am >= A1 AndAlso am <= A4).Distinct().OrderBy(Function(am) am).ToArray()
                ' A1 is left out because its safe pass is still valid. A students without any
                ' record (A3, A4) count as lacking one.
                Assert.Equal({A2, A3, A4}, listed())
                Dim expired = f.dgvResult.Rows.Cast(Of DataGridViewRow)().First(Function(r) CInt(r.Cells("ΑΜ").Value) = A2)
                ' The grid shows the date as text in dd/MM/yyyy, so the comparison is with a
                ' string.
                Assert.Equal(today.AddDays(-1).ToString("dd/MM/yyyy"), expired.Cells("Τελευταία Ημερομηνία ισχύος του Safe Pass").Value)
                ' Only those present in the second period.
                f.txtPeriod.Text = "2"
                f.chkPresent.Checked = True
                Application.DoEvents()
                ' A4, absent in period 2, drops out once only present students are listed.
                Assert.Equal({A2, A3}, listed())
                ' In period 2 the students are in the group lesson, so the room is Γ22.
                Assert.Equal("Γ22", f.dgvResult.Rows.Cast(Of DataGridViewRow)().First(Function(r) CInt(r.Cells("ΑΜ").Value) = A3).Cells("Αίθουσα").Value)
                Dim start = DateTime.Now
                f.btnExport2Excel.PerformClick()
                Dim cells = ExportedCells(start, "Γεωργίου")
                ' The export follows the filtered grid, so A4's last name is not in the workbook.
                Assert.DoesNotContain("Δημητρίου", cells)
            End Sub)
    End Sub

    ''' <summary>Adds a student to frmKrousmaEpafi's new list by AM, as the search box and Add button do.</summary>
    Private Shared Sub AddStudent(f As Global.Melvirel.frmKrousmaEpafi, am As Integer, kind As String, zero As Date)
        ' The search text fills cbStudents, and DoEvents lets that happen before the selected AM
        ' is checked.
        f.txtSearchTerm.Text = CStr(am)
        Application.DoEvents()
        Assert.Equal(am, CInt(f.cbStudents.SelectedValue))
        f.cmdAddContact.PerformClick()
        Dim row = RowOf(f.dgvContacts, am)
        row.Cells("Σχόλια").Value = kind
        ' CurrentCell is moved to the zero-date column first so the edit concerns that cell.
        f.dgvContacts.CurrentCell = row.Cells(ZeroCol)
        row.Cells(ZeroCol).Value = zero
        ' Setting Value in code does not end an edit, so the handler that computes the return
        ' dates is called directly.
        CallPrivate(f, "dgvContacts_CellEndEdit", f.dgvContacts, New DataGridViewCellEventArgs(row.Cells(ZeroCol).ColumnIndex, row.Index))
    End Sub

    <Fact>
    Public Sub CasesAndContactsGetTheirReturnDates()
        Dim today = Seed()
        ' zero = today - 2, so zero + 6 = today + 4 and zero + 8 = today + 6.
        Dim zero = today.AddDays(-2)
        ' A3 has a safe-pass record; A4 had a second dose a month ago, so its cover outlasts the return date.
        Sql("INSERT INTO COVID_Test (StudentAM, ExpiryDate) VALUES (@p0, @p1)", A3, today.AddDays(1))
        ' A4 has a second dose and no ExpiryDate. The form still sees it as vaccinated.
        Sql("INSERT INTO COVID_Test (StudentAM, IsVaccinated2, IsVaccinated2_Date) VALUES (@p0, 1, @p1)", A4, today.AddDays(-30))
        ModalScripts.RunFromMain(Of Global.Melvirel.frmKrousmaEpafi)("msMainMenu_COVID_KrousmataEpafes_Click",
            Sub(f)
                AddStudent(f, A2, "Επαφή", zero)
                Dim contact = RowOf(f.dgvContacts, A2)
                ' A contact returns on zero + 6. With no vaccination or illness on record it also
                ' gets the Test to Stay right.
                Assert.Equal(zero.AddDays(6), CDate(contact.Cells("Δεύτερη ημερομηνία Επιστροφής (Επαφές)").Value))
                Assert.Equal(zero.AddDays(6), CDate(contact.Cells("Τελική Ημερομηνία Επιστροφής").Value))
                Assert.True(CBool(contact.Cells("Δικαίωμα Test to Stay").Value))
                Assert.False(CBool(contact.Cells("Εμβόλιο / Νόσηση").Value))
                AddStudent(f, A3, "Κρούσμα", zero)
                Dim illness = RowOf(f.dgvContacts, A3)
                Assert.Equal(zero.AddDays(6), CDate(illness.Cells("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)").Value))
                ' A case has a first date zero + 6 and a return date zero + 8. The final date
                ' takes the later one.
                Assert.Equal(zero.AddDays(8), CDate(illness.Cells("Ημερομηνία Επιστροφής (Κρούσμα)").Value))
                Assert.Equal(zero.AddDays(8), CDate(illness.Cells("Τελική Ημερομηνία Επιστροφής").Value))
                Assert.False(CBool(illness.Cells("Δικαίωμα Test to Stay").Value))
                AddStudent(f, A4, "Επαφή", zero)
                Dim vaccinated = RowOf(f.dgvContacts, A4)
                ' A vaccinated contact is marked vaccinated/recovered and gets no Test to Stay
                ' right.
                Assert.False(CBool(vaccinated.Cells("Δικαίωμα Test to Stay").Value))
                Assert.True(CBool(vaccinated.Cells("Εμβόλιο / Νόσηση").Value))
                ' The same student twice is refused.
                f.txtSearchTerm.Text = CStr(A2)
                Application.DoEvents()
                f.cmdAddContact.PerformClick()
                Assert.Contains(TestHost.Messages, Function(m) m.Contains("έχει προστεθεί ήδη"))
                ' A row without its kind cannot be saved.
                AddStudent(f, A1, "", zero)
                ' One row with an empty kind blocks the whole save, so A2's valid row is not
                ' written either.
                f.btnSave.PerformClick()
                Assert.Contains(TestHost.Messages, Function(m) m.StartsWith("Αδύνατη αποθήκευση"))
                Assert.Equal(0, Sql("SELECT * FROM tblCOVID_KrousmaEpafi WHERE StudentAM IN (@p0, @p1)", A1, A2).Rows.Count)
                ' The delete acts on the current row, so A1's row is made current first. The
                ' second save then succeeds and empties the grid.
                f.dgvContacts.CurrentCell = RowOf(f.dgvContacts, A1).Cells("Επώνυμο")
                f.cmdDeleteSelectedContact.PerformClick()
                f.btnSave.PerformClick()
                Assert.Equal(0, f.dgvContacts.Rows.Count)
                ' The contact that may come to school with a test.
                f.TabControl1.SelectedTab = f.TabPage3
                f.DateTimePicker2.Value = today
                ' With today's date and the Test to Stay view, only A2 is listed; A4 has no right.
                f.cbInfoSelection.SelectedItem = "Test to Stay"
                Application.DoEvents()
                Assert.Equal({A2}, f.dgvQuarantine.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells("ΑΜ").Value)).Where(Function(am) am >= A1 AndAlso am <= A4).ToArray())
            End Sub)
        ' Ordering by AM fixes the indexes: 0 is A2, 1 is A3 and 2 is A4.
        Dim saved = Sql("SELECT * FROM tblCOVID_KrousmaEpafi WHERE StudentAM IN (@p0, @p1, @p2) ORDER BY StudentAM", A2, A3, A4).Rows
        Assert.Equal(3, saved.Count)
        Assert.Equal(zero, CDate(saved(0)("ZeroDate")))
        ' LearnDate is the day of entry, and ownerTeacher is MyModule.TeacherName.
        Assert.Equal(today, CDate(saved(0)("LearnDate")))
        Assert.Equal(zero.AddDays(6), CDate(saved(0)("Final_ReturnDate")))
        Assert.True(CBool(saved(0)("Option_Test2Stay")))
        Assert.Equal("Επαφή", saved(0)("Comments"))
        Assert.Equal(Admin, saved(0)("ownerTeacher"))
        Assert.Equal(zero.AddDays(8), CDate(saved(1)("Illness_ReturnDate")))
        Assert.Equal("Κρούσμα", saved(1)("Comments"))
        Assert.True(CBool(saved(2)("IsFully_Vaccinated")))
        Assert.False(CBool(saved(2)("Option_Test2Stay")))
        ' The case's diagnosis becomes its illness date, and its safe pass follows (6 months).
        Dim covid = Sql("SELECT HasRecovered_Date, ExpiryDate FROM COVID_Test WHERE StudentAM=@p0", A3).Rows(0)
        Assert.Equal(zero, CDate(covid("HasRecovered_Date")))
        ' zero + 6 months comes from DurationOfIllness 180. It replaces A3's earlier expiry of
        ' today + 1.
        Assert.Equal(zero.AddMonths(6), CDate(covid("ExpiryDate")))
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η αποθήκευση ολοκληρώθηκε με επιτυχία"))
    End Sub

    ''' <summary>Records as frmKrousmaEpafi saves them, learned today.</summary>
    Private Shared Sub SeedRecords(today As Date, zero As Date)
        ' Return-date columns that do not apply to a row are stored as the minimum date, not NULL.
        Dim insert = "INSERT INTO tblCOVID_KrousmaEpafi (StudentAM, ZeroDate, LearnDate, Contacts_FirstReturnDate, Contacts_SecondReturnDate, Illness_FirstReturnDate, Illness_ReturnDate, Final_ReturnDate, Comments, Option_Test2Stay, IsFully_Vaccinated, ownerTeacher) VALUES (@p0, @p1, @p2, '0001/01/01', @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10)"
        ' A2 is a contact with Test to Stay and final zero + 6. A3 is a case with final zero + 8.
        ' A4 is a vaccinated contact with final zero + 6.
        Sql(insert, A2, zero, today, zero.AddDays(6), "0001/01/01", "0001/01/01", zero.AddDays(6), "Επαφή", True, False, Admin)
        Sql(insert, A3, zero, today, "0001/01/01", zero.AddDays(6), zero.AddDays(8), zero.AddDays(8), "Κρούσμα", False, False, Admin)
        Sql(insert, A4, zero, today, zero.AddDays(6), "0001/01/01", "0001/01/01", zero.AddDays(6), "Επαφή", False, True, Admin)
    End Sub

    <Fact>
    Public Sub RecordsAreEditedDeletedAndListedForQuarantine()
        Dim today = Seed()
        Dim zero = today.AddDays(-2)
        SeedRecords(today, zero)
        ModalScripts.RunFromMain(Of Global.Melvirel.frmKrousmaEpafi)("msMainMenu_COVID_KrousmataEpafes_Click",
            Sub(f)
                ' Selecting the second tab loads the saved records into dgvContacts_ViewEdit.
                f.TabControl1.SelectedTab = f.TabPage2
                Application.DoEvents()
                Dim view = f.dgvContacts_ViewEdit
                Assert.Equal("Κρούσμα", RowOf(view, A3).Cells("Σχόλια").Value)
                ' Only one student's records.
                f.txtSearchTerm1.Text = CStr(A3)
                ' Checking the box applies the search text as a filter. Unchecking it brings back
                ' all records.
                f.chkFilterByStudent.Checked = True
                Application.DoEvents()
                Assert.Equal({A3}, f.dgvContacts_ViewEdit.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells("ΑΜ").Value)).ToArray())
                f.chkFilterByStudent.Checked = False
                Application.DoEvents()
                view = f.dgvContacts_ViewEdit
                ' A contact becomes precautionary.
                RowOf(view, A2).Cells("Σχόλια").Value = "Προληπτικά"
                ' The edited kind is saved in place, so A2's record stays in the list below.
                f.btnSaveChanges.PerformClick()
                Assert.Equal("Προληπτικά", Sql("SELECT Comments FROM tblCOVID_KrousmaEpafi WHERE StudentAM=@p0", A2).Rows(0)(0))
                ' The vaccinated contact's record is deleted.
                view = f.dgvContacts_ViewEdit
                view.ClearSelection()
                RowOf(view, A4).Cells("Επώνυμο").Selected = True
                view.CurrentCell = RowOf(view, A4).Cells("Επώνυμο")
                ' The queued Yes confirms the delete question.
                TestHost.Answers.Enqueue(DialogResult.Yes)
                f.btnDeleteViewEdit.PerformClick()
                Assert.Equal(0, Sql("SELECT * FROM tblCOVID_KrousmaEpafi WHERE StudentAM=@p0", A4).Rows.Count)
                ' Only the selected record is removed; A3's remains.
                Assert.Equal(1, Sql("SELECT * FROM tblCOVID_KrousmaEpafi WHERE StudentAM=@p0", A3).Rows.Count)

                ' Those to stay home today, and those on Test to Stay.
                f.TabControl1.SelectedTab = f.TabPage3
                f.DateTimePicker2.Value = today
                Application.DoEvents()
                Dim listed = Function() f.dgvQuarantine.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells("ΑΜ").Value)).Where(Function(am) am >= A1 AndAlso am <= A4).OrderBy(Function(am) am).ToArray()
                ' A4 was deleted. A2 (final today + 4) and A3 (final today + 6) are still before
                ' their return dates.
                Assert.Equal({A2, A3}, listed())
                f.DateTimePicker2.Value = zero.AddDays(7)
                Application.DoEvents()
                ' At zero + 7, A2's final date of zero + 6 has passed, but A3's has not.
                Assert.Equal({A3}, listed())
                f.DateTimePicker2.Value = zero.AddDays(8)
                Application.DoEvents()
                ' On A3's return date itself it is no longer listed, so a student is listed only
                ' while the chosen date is before the final return date.
                Assert.Empty(listed())
            End Sub)
    End Sub

    ''' <summary>A search whose first word finds no student lists none; edits of two records saved together are both kept.</summary>
    <Fact>
    Public Sub SearchWithoutMatchAndEditsOfTwoRecords()
        Dim today = Seed()
        SeedRecords(today, today.AddDays(-2))
        ModalScripts.RunFromMain(Of Global.Melvirel.frmKrousmaEpafi)("msMainMenu_COVID_KrousmataEpafes_Click",
            Sub(f)
                ' The first word matches no student, so the combo stays empty even though the AM
                ' follows.
                f.txtSearchTerm.Text = "Ωωωω " & A2
                Application.DoEvents()
                Assert.Equal(0, f.cbStudents.Items.Count)
                f.TabControl1.SelectedTab = f.TabPage2
                Application.DoEvents()
                RowOf(f.dgvContacts_ViewEdit, A2).Cells("Σχόλια").Value = "Προληπτικά"
                RowOf(f.dgvContacts_ViewEdit, A4).Cells("Σχόλια").Value = "Προληπτικά"
                ' Both edits are saved by one click.
                f.btnSaveChanges.PerformClick()
            End Sub)
        ' Both expected values are equal, so the unordered query result needs no sort.
        Assert.Equal({"Προληπτικά", "Προληπτικά"}, Sql("SELECT Comments FROM tblCOVID_KrousmaEpafi WHERE StudentAM IN (@p0, @p1)", A2, A4).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))))
    End Sub

    ''' <summary>Clicks a button cell of frmKrousmaEpafi's records list in the row of the student.</summary>
    Private Shared Sub ClickRecordCell(f As Global.Melvirel.frmKrousmaEpafi, am As Integer, column As String)
        Dim row = RowOf(f.dgvContacts_ViewEdit, am)
        f.dgvContacts_ViewEdit.CurrentCell = row.Cells(column)
        ' CurrentCell is set before the click handler runs, which acts on the row given in the
        ' event arguments.
        CallPrivate(f, "dgvContacts_ViewEdit_CellClick", f.dgvContacts_ViewEdit, New DataGridViewCellEventArgs(row.Cells(column).ColumnIndex, row.Index))
    End Sub

    <Fact>
    Public Sub ContactGetsAnAbsenceActivityUntilItsReturnDate()
        Dim today = Seed()
        Dim zero = today.AddDays(-2)
        SeedRecords(today, zero)
        ' Activities are deleted through the Activities_ActAM links before those links are
        ' removed, because the subquery needs them.
        Sql("DELETE FROM Activities WHERE ActivityID IN (SELECT ActivityID FROM Activities_ActAM WHERE ActAM IN (@p0, @p1, @p2, @p3))", A1, A2, A3, A4)
        Sql("DELETE FROM Activities_ActAM WHERE ActAM IN (@p0, @p1, @p2, @p3)", A1, A2, A3, A4)
        ' The school year starts in July. In September of year Y it is "Y-(Y+1)", and in March it
        ' is "(Y-1)-Y".
        Sql("UPDATE Settings SET SchoolYear=@p0", If(today.Month >= 7, today.Year, today.Year - 1) & "-" & If(today.Month >= 7, today.Year + 1, today.Year))
        ' The student's group has a test during the activity's days.
        Sql("DELETE FROM tblDeclareTest WHERE tstTmSynd IN (@p0, @p1)", ClassName, Group)
        ' The group's test at today + 2 falls within the activity days today + 1 to today + 3,
        ' which triggers the warning.
        Sql("INSERT INTO tblDeclareTest (tstTmSynd, tstSubject, tstTestDate, tstPeriod, tstTeacher) VALUES (@p0, N'Αγγλικά', @p1, 3, @p2)", Group, today.AddDays(2), Admin)
        ' The activity forms read these cached copies, so they are refreshed after the changes
        ' above.
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudents_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudentChoices_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTimeTable_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTeachers_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableActivities_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopytblDeclareTestTable_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableAbsence_()
        ' Kept outside the script for the checks after the form closes.
        Dim activity = 0
        ModalScripts.RunFromMain(Of Global.Melvirel.frmKrousmaEpafi)("msMainMenu_COVID_KrousmataEpafes_Click",
            Sub(f)
                f.TabControl1.SelectedTab = f.TabPage2
                Application.DoEvents()
                ' The contact's activity: daily from tomorrow to the day before the return, in the COVID category, locked.
                ModalScripts.ExpectForm(Of Global.Melvirel.frmActivityRecurrence)(
                    Sub(r)
                        ' End = zero + 5 = today + 3, the day before the contact's return date of
                        ' zero + 6.
                        Assert.True(r.rbDaily.Checked)
                        Assert.Equal(today.AddDays(1), r.dtpStartDate.Value.Date)
                        Assert.Equal(zero.AddDays(5), r.dtpEndDate.Value.Date)
                        r.cmdOk.PerformClick()
                    End Sub)
                ModalScripts.ExpectForm(Of Global.Melvirel.FrmAddActivity)(
                    Sub(a)
                        Assert.Equal("ΑΥΤΟΠΕΡΙΟΡΙΣΜΟΣ ΛΟΓΩ COVID-19", a.cbActName.Text)
                        ' The recurrence is encoded as start;Daily;Every;1;Date;end; with dates in
                        ' yyyy/MM/dd.
                        Assert.Equal(today.AddDays(1).ToString("yyyy/MM/dd") & ";Daily;Every;1;Date;" & zero.AddDays(5).ToString("yyyy/MM/dd") & ";", a.lblReccurence.Tag)
                        ' The student has a test in those days: saved all the same.
                        TestHost.Answers.Enqueue(DialogResult.Yes)
                        ' The Yes saves the activity despite the test warning.
                        a.cmdSave.PerformClick()
                    End Sub)
                ' This single click opens the recurrence form and then the activity form, in the
                ' order the scripts were registered.
                ClickRecordCell(f, A2, "Δημιουργία Δραστηριότητας")
                ' Single also proves the warning was shown exactly once.
                Dim warning = TestHost.Messages.Single(Function(m) m.Contains("έχουν διαγώνισμα"))
                Assert.Contains(CStr(A2), warning)
                activity = CInt(RowOf(f.dgvContacts_ViewEdit, A2).Cells("ID Δραστηριότητας").Value)
                Dim link = Sql("SELECT ActivityID, ActivityDate FROM tblCOVID_KrousmaEpafi WHERE StudentAM=@p0", A2).Rows(0)
                Assert.Equal(activity, CInt(link("ActivityID")))
                Assert.Equal(today, CDate(link("ActivityDate")).Date)
                Dim saved = Sql("SELECT * FROM Activities WHERE ActivityID=@p0", activity).Rows(0)
                Assert.Equal(CStr(A2), saved("ActAM"))
                ' A daily recurrence from today + 1 to today + 3 gives three dates joined by ';'.
                Assert.Equal(String.Join(";", {1, 2, 3}.Select(Function(d) today.AddDays(d).ToString("yyyy/MM/dd"))), saved("ActDate"))
                Assert.True(CBool(saved("ActivityLocked")))
                Assert.False(CBool(saved("IncludeInDDK")))
                ' A second one is refused.
                ClickRecordCell(f, A2, "Δημιουργία Δραστηριότητας")
                Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η δραστηριότητα υπάρχει ήδη."))
                ' Edit opens it; once it is deleted elsewhere, the link goes.
                ModalScripts.ExpectForm(Of Global.Melvirel.FrmAddActivity)(
                    Sub(a)
                        ' The description starts with today as yyyyMMdd, " - ", the class, a space
                        ' and the AM.
                        Assert.StartsWith(today.ToString("yyyyMMdd") & " - " & ClassName & " " & A2, a.txtActDesc.Text)
                        a.cmdCancel.PerformClick()
                    End Sub)
                ClickRecordCell(f, A2, "Επεξεργασία-Τερματισμός Δραστηριότητας")
                ' The activity is deleted behind the form's back so the next edit finds it
                ' missing.
                Sql("DELETE FROM Activities WHERE ActivityID=@p0", activity)
                ClickRecordCell(f, A2, "Επεξεργασία-Τερματισμός Δραστηριότητας")
                Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η δραστηριότητα δεν υπάρχει."))
                ' The form clears the stored ID both in the grid and in tblCOVID_KrousmaEpafi.
                Assert.True(IsDBNull(RowOf(f.dgvContacts_ViewEdit, A2).Cells("ID Δραστηριότητας").Value))
            End Sub)
        Assert.True(IsDBNull(Sql("SELECT ActivityID FROM tblCOVID_KrousmaEpafi WHERE StudentAM=@p0", A2).Rows(0)(0)))
        Dim student = Sql("SELECT ActAM, tstWarned FROM Activities_ActAM WHERE ActivityID=@p0", activity).Rows.Cast(Of DataRow).Single()
        Assert.Equal(A2, CInt(student("ActAM")))
        ' The Activities_ActAM row outlives the deleted activity, and tstWarned 1 records that the
        ' test warning was shown.
        Assert.Equal(1, CInt(student("tstWarned")))
    End Sub

    <Fact>
    Public Sub TeacherWithoutCovidDutySeesOnlyTheLists()
        Dim today = Seed()
        SeedRecords(today, today.AddDays(-2))
        ' Privilege 2 removes the COVID duty. Finally puts back the 0 that the other tests rely
        ' on.
        Sql("UPDATE tblUsers SET userPrivilages=2 WHERE xGUID=@p0", AdminGuid)
        Try
            ' The cached users table must be refreshed, or the form would still see privilege 0.
            Global.Melvirel.mdCopyTablesToPublicVar.CopytblUsersTable_()
            ModalScripts.RunFromMain(Of Global.Melvirel.frmKrousmaEpafi)("msMainMenu_COVID_KrousmataEpafes_Click",
                Sub(f)
                    Assert.Equal({"TabPage3"}, f.TabControl1.TabPages.Cast(Of TabPage).Select(Function(t) t.Name).ToArray())
                    Assert.True(f.dgvQuarantine.Visible)
                    ' A4, a vaccinated contact, is not listed even though its return date equals
                    ' A2's.
                    Assert.Equal({A2, A3}, f.dgvQuarantine.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells("ΑΜ").Value)).Where(Function(am) am >= A1 AndAlso am <= A4).OrderBy(Function(am) am).ToArray())
                End Sub)
        Finally
            Sql("UPDATE tblUsers SET userPrivilages=0 WHERE xGUID=@p0", AdminGuid)
        End Try
    End Sub

    <Fact>
    Public Sub QuarantineListIsPrintedAndExported()
        Dim today = Seed()
        SeedRecords(today, today.AddDays(-2))
        ' The print output is looked for in a PDF folder under the user profile.
        Dim pdfDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim start = DateTime.Now
        ' Snapshot of existing files, so only a PDF created by this test counts.
        Dim pdfBefore = If(Directory.Exists(pdfDir), Directory.GetFiles(pdfDir).ToList(), New List(Of String))
        ModalScripts.RunFromMain(Of Global.Melvirel.frmKrousmaEpafi)("msMainMenu_COVID_KrousmataEpafes_Click",
            Sub(f)
                f.TabControl1.SelectedTab = f.TabPage3
                f.DateTimePicker2.Value = today
                Application.DoEvents()
                ' Accepts the print dialog that btnPrintInfo opens.
                ModalScripts.AcceptPrint()
                f.btnPrintInfo.PerformClick()
                f.btnExport2Excel.PerformClick()
            End Sub)
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η εξαγωγή ολοκληρώθηκε."))
        Dim cells = ExportedCells(start, "Βασιλείου")
        Assert.Contains("Γεωργίου", cells)
        Assert.Contains("Τελική Ημερομηνία Επιστροφής", cells)
        ' Polls with WaitFor, with a limit of 60, until a .pdf that was not in the snapshot
        ' appears.
        Assert.True(WaitFor(Function() Directory.Exists(pdfDir) AndAlso Directory.GetFiles(pdfDir, "*.pdf").Except(pdfBefore).Any(), 60), "no PDF in " & pdfDir)
    End Sub
End Class
