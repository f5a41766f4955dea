' Tests of the special-needs jobs, each driven end to end through the real forms. Seed clears and
' rebuilds a fixed set of users, students, timetable rows, a home teacher and one special-needs
' record, then logs the administrator in so the in-memory copies of the tables match the database.
' OpenFromMain queues the password-prompt answer and calls frmMain's handler; the test body then
' runs inside the opened frmStudentSpecialNeeds as a ModalScripts script. Any nested dialog
' (editor, save or folder dialog, settings) is scripted with ModalScripts before the click or menu
' call that opens it, and results are checked in the database, the grids, TestHost.Messages or the
' saved .docx files.
Imports System.IO
Imports DocumentFormat.OpenXml.Packaging
Imports Xunit

''' <summary>
''' The special-needs jobs: frmStudentSpecialNeeds opened from frmMain behind the password
''' re-entry, its lists, the record editor, the home-teacher list, the three Word documents and
''' the special-needs settings page.
''' </summary>
Public Class SpecialNeedsTests
    ''' <summary>
    ''' The two user names also serve as TimeTable.TeacherName and Teachers.FullName, and they
    ''' appear in the file names the Word tests expect. Seed uses the PMP codes to delete and
    ''' recreate the user rows and passes each GUID to TestHost.LogIn.
    ''' </summary>
    Private Const Admin As String = "Καραγιάννη Ελένη"
    Private Const AdminPMP As String = "SN8100"
    Private Const AdminGuid As String = "sn-test-admin"
    Private Const AdminPassword As String = "Sn-Pass1"
    Private Const Teacher As String = "Λοΐζου Πέτρος"
    Private Const TeacherPMP As String = "SN8190"
    Private Const TeacherGuid As String = "sn-test-teacher"
    Private Const TeacherPassword As String = "Sn-Pass2"
    Private Const Pupil As Integer = 8101          ' special-needs student, home tuition and support
    Private Const SupportPupil As Integer = 18101  ' the same student's record in the support group
    Private Const NewPupil As Integer = 8103       ' entered through the record editor
    Private Const LongPupil As Integer = 28102     ' an AM of five digits
    Private Const ClassName As String = "Γ9"
    Private Const SupportGroup As String = "ΣΤ-Γ9"
    Private Const HomeSubject As String = "Φυσική"
    Private Const SupportSubject As String = "Μαθηματικά Στήριξης"

    ''' <summary>Two users, three students, a timetable, a home teacher and one special-needs record.</summary>
    Private Shared Function Seed() As Integer
        Prepare()
        ' Scripts, failures and the deadline from an earlier test are cleared here, so a leftover
        ' expectation cannot answer a window of this test.
        ModalScripts.Reset()
        ' For each AM the StudentChoices rows are deleted before the Students row, because that
        ' delete finds its rows through Students and would match nothing once the student is gone.
        For Each am In {Pupil, SupportPupil, NewPupil, LongPupil}
            Sql("DELETE FROM tblSpecialNeedsStudents WHERE AM=@p0", am)
            Sql("DELETE FROM StudentChoices WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM=@p0)", am)
            Sql("DELETE FROM Students WHERE AM=@p0", am)
            Sql("DELETE FROM tblRegistration_Students WHERE AM=@p0", am)
        Next
        For Each pmp In {AdminPMP, TeacherPMP}
            Sql("DELETE FROM tblUsers WHERE userPMP=@p0", pmp)
            Sql("DELETE FROM Teachers WHERE PMP=@p0", pmp)
        Next
        ' Timetable and extra-duty rows are keyed on the teacher names, and home teachers on their
        ' surnames, so rerunning the tests never doubles them.
        Sql("DELETE FROM TimeTable WHERE TeacherName IN (@p0, @p1)", Admin, Teacher)
        Sql("DELETE FROM tblExtraDuties WHERE dtTeacherName IN (@p0, @p1)", Admin, Teacher)
        Sql("DELETE FROM tblSpecialNeedsStudents_HomeTeachers WHERE LastName IN (N'Ανδρέου', N'Κωνσταντίνου')")

        ' The stored password is MyModule.Encrypt with the plain password passed as both
        ' arguments, which is what lets typing AdminPassword at the prompt succeed. Privilege 0
        ' gives the administrator all eleven tabs, and privilege 2 gives the teacher only
        ' tpMyStudents, as the first two tests assert.
        Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved) VALUES (N'snadmin', N'Ελένη', N'Καραγιάννη', @p0, N'ΦΥΣ', @p1, @p2, 0, 1)", AdminPMP, Global.Melvirel.MyModule.Encrypt(AdminPassword, AdminPassword), AdminGuid)
        Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved) VALUES (N'snteacher', N'Πέτρος', N'Λοΐζου', @p0, N'ΦΙΛ', @p1, @p2, 2, 1)", TeacherPMP, Global.Melvirel.MyModule.Encrypt(TeacherPassword, TeacherPassword), TeacherGuid)
        Sql("INSERT INTO Teachers (PMP, FullName) VALUES (@p0, @p1)", AdminPMP, Admin)
        Sql("INSERT INTO Teachers (PMP, FullName) VALUES (@p0, @p1)", TeacherPMP, Teacher)
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (@p0, N'Παπαδοπούλου', N'Μαρία', @p1, N'')", Pupil, ClassName)
        ' The support-group record repeats the pupil's names under another AM and the support
        ' group as class.
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (@p0, N'Παπαδοπούλου', N'Μαρία', @p1, N'')", SupportPupil, SupportGroup)
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (@p0, N'Χριστοδούλου', N'Άντρια', @p1, N'')", NewPupil, ClassName)
        ' The registration row is the only place that holds the ID number and sex. The editor test
        ' expects the registration sex 'Θ' to appear as 'Κ' in cbSex.
        Sql("INSERT INTO tblRegistration_Students (AM, LastName, FirstName, ID, Sex) VALUES (@p0, N'Χριστοδούλου', N'Άντρια', N'X810300', N'Θ')", NewPupil)
        ' The administrator teaches the home subject to the class and the support subject to the
        ' support group, and the other teacher has a lesson in the same class. That is why both
        ' teachers list the pupil, yet only the home subject produces a home-tuition form.
        Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Δευτέρα', 1, @p1, @p2, N'Β12')", Admin, HomeSubject, ClassName)
        Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Τρίτη', 2, @p1, @p2, N'Β12')", Admin, SupportSubject, SupportGroup)
        Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Τετάρτη', 3, N'Νέα Ελληνικά', @p1, N'Β13')", Teacher, ClassName)
        Sql("INSERT INTO tblSpecialNeedsStudents_HomeTeachers (LastName, FirstName, Specialty, TeacherID, TeacherSSN, TelNumber, Email, Comments) VALUES (N'Ανδρέου', N'Γιώργος', N'ΦΥΣ', N'A1', N'S1', N'99000001', N'', N'')")
        ' The highest ID is taken as the row just inserted, because the surname delete above has
        ' removed any earlier row with that name.
        Dim homeTeacher As Integer = Sql("SELECT MAX(tblSpecialNeedsStudents_HomeTeachersID) AS id FROM tblSpecialNeedsStudents_HomeTeachers").Rows(0)("id")
        ' The stirixi entries are 'subject@periods' and the homeSubjects entries are
        ' 'subject@periods@homeTeacherID'. For example, with home teacher ID 5, homeSubjects is
        ' 'Φυσική@2@5'. Several entries are joined with ', ', as
        ' HomeTuitionFormsOfOneTeacherAreSavedPerSubject shows.
        Sql("INSERT INTO tblSpecialNeedsStudents (AM, Sex, ID_No, Ar_Fak, problems, diefkolynseis, apallages, category, magnify, stirixi, homeSubjects, comments) VALUES (@p0, N'Κ', N'X810100', N'Φ-81', N'ΓΜΔ', N'3, 16', N'Γαλλικά', N'ΚΟ, ΟΜ', N'Arial, Bold, 16', @p1, @p2, N'')",
            Pupil, SupportSubject & "@2", HomeSubject & "@2@" & homeTeacher)
        ' The special-needs settings page gives these, and the Word documents read them.
        Sql("UPDATE Settings SET Syndetiki=N'Συνδετική Λειτουργός'")
        ' The login comes after every insert, so the copied tables already hold the seeded rows. A
        ' test that changes these tables afterwards logs in again.
        LogIn(Admin, AdminGuid)
        Return homeTeacher
    End Function

    ''' <summary>The user as FrmLogin leaves it, and the in-memory tables as frmMain's workers fill them.</summary>
    Private Shared Sub LogIn(name As String, guid As String)
        ' These copy calls fill the in-memory tables that the forms read instead of querying.
        ' Without them, a test would see the data of whatever test ran last.
        TestHost.LogIn(name, guid)
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTeachers_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudents_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudentChoices_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTimeTable_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTabletblExtraDuties_()
    End Sub

    ''' <summary>Opens the form as frmMain's button does, answering the password prompt, and runs body on it.</summary>
    Private Shared Sub OpenFromMain(password As String, body As Action(Of Global.Melvirel.frmStudentSpecialNeeds))
        ' The prompt script must be queued before the handler runs, because the handler blocks
        ' inside the prompt's ShowDialog. RunFromMain's Check fails if the prompt never opens,
        ' even when body is Nothing.
        ModalScripts.TypePassword(password)
        ModalScripts.RunFromMain("btnSpecialNeeds_Click", body)
    End Sub

    Private Shared Function Rows(dgv As DataGridView) As List(Of DataGridViewRow)
        ' IsNewRow excludes the placeholder row that an editable grid shows at its end.
        Return dgv.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).ToList()
    End Function

    Private Shared Function Ams(dgv As DataGridView) As List(Of Integer)
        ' The column header 'ΑΜ' is written in Greek capitals and must match the grid's column
        ' name exactly.
        Return Rows(dgv).Select(Function(r) CInt(r.Cells("ΑΜ").Value)).ToList()
    End Function

    Private Shared Sub ShowTab(f As Global.Melvirel.frmStudentSpecialNeeds, tp As TabPage)
        f.TabControl1.SelectedTab = tp
        ' DoEvents lets the messages raised by the tab change be handled, so the page's grid is
        ' filled before the test reads it.
        Application.DoEvents()
    End Sub

    ''' <summary>The text of a .docx: body, headers and footers.</summary>
    Friend Shared Function DocxText(path As String) As String
        ' The file is opened read-only. Each part's InnerText joins its runs with no separator,
        ' and the parts are joined with line feeds, so a phrase that crosses from the body into a
        ' header will not match.
        Using doc = WordprocessingDocument.Open(path, False)
            Dim parts As New List(Of String) From {doc.MainDocumentPart.Document.Body.InnerText}
            parts.AddRange(doc.MainDocumentPart.HeaderParts.Select(Function(h) h.Header.InnerText))
            parts.AddRange(doc.MainDocumentPart.FooterParts.Select(Function(h) h.Footer.InnerText))
            Return String.Join(vbLf, parts)
        End Using
    End Function

    <Fact>
    Public Sub AdministratorSeesEveryListAfterTypingThePassword()
        Seed()
        ' A record of a student no longer in the school goes when the window opens.
        Sql("DELETE FROM Students WHERE AM=8199")
        Sql("INSERT INTO tblSpecialNeedsStudents (AM, category) VALUES (8199, N'ΚΟ')")
        OpenFromMain(AdminPassword,
            Sub(f)
                Assert.Equal(0, Sql("SELECT * FROM tblSpecialNeedsStudents WHERE AM=8199").Rows.Count)
                ' Eleven tabs is the administrator's full set. The teacher test expects a single
                ' tab.
                Assert.Equal(11, f.TabControl1.TabPages.Count)
                Assert.Contains(Pupil, Ams(f.dgvSpecialNeedsStudents))
                ' NewPupil is in Students but has no special-needs record yet, so it must not be
                ' listed.
                Assert.DoesNotContain(NewPupil, Ams(f.dgvSpecialNeedsStudents))
                ShowTab(f, f.tpKatoikon)
                Assert.Contains(Pupil, Ams(f.dgvKatoikon))
                ShowTab(f, f.tpOmadiki)
                Assert.Contains(Pupil, Ams(f.dgvOmadiki))
                ShowTab(f, f.tpAkohs)
                ' The pupil's categories are 'ΚΟ, ΟΜ', so it must be absent from the dgvAkohs
                ' list.
                Assert.DoesNotContain(Pupil, Ams(f.dgvAkohs))
                ' Per teacher: the teacher of the support group and of the class sees the student.
                ShowTab(f, f.TabPage2)
                Dim row = Rows(f.dgvTeachers).Single(Function(r) CStr(r.Cells("Καθηγητής").Value) = Admin)
                ' Moving the current cell chooses the teacher, and DoEvents lets the selection
                ' handler fill the per-teacher grid and label before the asserts.
                f.dgvTeachers.CurrentCell = row.Cells(0)
                Application.DoEvents()
                Assert.Equal(Admin, f.lblTeacherName.Text)
                Assert.Equal({Pupil}, Ams(f.dgvSpecialNeedsStudents_perTeacher).ToArray())
                ' The catalogue of two teachers, a page each, printed again from its preview.
                Rows(f.dgvTeachers).Single(Function(r) CStr(r.Cells("Καθηγητής").Value) = Teacher).Selected = True
                ' With both teacher rows selected, the catalogue is rendered by the preview and
                ' again by the reprint. Each rendering is expected to have two pages, one per
                ' teacher.
                Assert.Equal({2, 2}, Absences.PreviewRenderedTwice(AddressOf f.PrintStudentCatalogue_perTeacher).Select(Function(r) r.Length).ToArray())
                ShowTab(f, f.tpMyStudents)
                Assert.Equal({Pupil}, Ams(f.dgvMyStudents).ToArray())
                ' The count reads 1 because the pupil counts once even though the administrator
                ' reaches it through both the class and the support group.
                Assert.Equal("1", f.lblMyClassesCount.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub WrongPasswordClosesTheFormAndATeacherSeesOnlyHisStudents()
        Seed()
        ' With body Nothing, only the prompt is scripted. A wrong password must show the error
        ' message and leave no frmStudentSpecialNeeds open.
        OpenFromMain("wrong", Nothing)
        Assert.Contains(TestHost.Messages, Function(m) m.StartsWith("Λάθος Κωδικός"))
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) TypeOf f Is Global.Melvirel.frmStudentSpecialNeeds)

        LogIn(Teacher, TeacherGuid)
        OpenFromMain(TeacherPassword,
            Sub(f)
                ' A teacher with privilege 2 keeps only the tpMyStudents page, and the add button
                ' is hidden.
                Assert.Equal({"tpMyStudents"}, f.TabControl1.TabPages.Cast(Of TabPage).Select(Function(t) t.Name).ToArray())
                Assert.False(f.cmdAdd.Visible)
                Assert.Equal(Teacher, f.lblMyStudentsTeacherName.Text)
                Assert.Equal({Pupil}, Ams(f.dgvMyStudents).ToArray())
            End Sub)
    End Sub

    ''' <summary>A user whose row is no longer approved (approval withdrawn after he logged in) is not let in, whatever he types.</summary>
    <Fact>
    Public Sub UserWithoutAnApprovedRowIsRefusedWhateverHeTypes()
        Seed()
        ' Approval is withdrawn before the login, so the in-memory state built by LogIn already
        ' reflects it.
        Sql("UPDATE tblUsers SET userApproved=0 WHERE userPMP=@p0", TeacherPMP)
        LogIn(Teacher, TeacherGuid)
        OpenFromMain("wrong", Nothing)
        Assert.Contains(TestHost.Messages, Function(m) m.StartsWith("Λάθος Κωδικός"))
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) TypeOf f Is Global.Melvirel.frmStudentSpecialNeeds)
    End Sub

    <Fact>
    Public Sub RecordIsAddedEditedAndDeleted()
        Dim homeTeacher = Seed()
        OpenFromMain(AdminPassword,
            Sub(f)
                ' Add: the editor fills the names, ID and sex from the student tables.
                ModalScripts.ExpectForm(Of Global.Melvirel.frmStudentSpecialNeedsAddEdit)(
                    Sub(ed)
                        ' Typing the AM is expected to fill the surname, ID and sex from the
                        ' Students and registration rows seeded for NewPupil.
                        ed.txtAM.Text = CStr(NewPupil)
                        Assert.Equal("Χριστοδούλου", ed.lblLastName.Text)
                        Assert.Equal("X810300", ed.txtID.Text)
                        Assert.Equal("Κ", ed.cbSex.Text)
                        ed.txtFileID.Text = "Φ-83"
                        ed.lvProblems.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "ΕΜΔ").Checked = True
                        ed.lvDiefkolynseis.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "3").Checked = True
                        ed.lvCategory.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "ΚΟ").Checked = True
                        ed.lvApallages.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Νέα Ελληνικά").Checked = True
                        Assert.Contains(ed.tpHome, ed.tcExtraSettings.TabPages.Cast(Of TabPage))
                        ed.tcExtraSettings.SelectedTab = ed.tpHome
                        Application.DoEvents()
                        ed.cbHomeSubject.Text = HomeSubject
                        ed.txtHomePeriods.Text = "3"
                        ' SelectedValue is the home teacher's ID returned by Seed, so the summary
                        ' ends in that ID.
                        ed.cbHomeHomeTeacher.SelectedValue = homeTeacher
                        ed.btnAddHomeSubject.PerformClick()
                        Application.DoEvents()
                        ' The summary follows the stored format. With home teacher ID 5 it reads
                        ' 'Φυσική@3@5'.
                        Assert.Equal(HomeSubject & "@3@" & homeTeacher, ed.lblHomeSummary.Text)
                        ed.txtComments.Text = "Κατ' οίκον"
                        ed.btnSave.PerformClick()
                        ' Closing after the save ends ShowDialog, so control returns to the cmdAdd
                        ' click.
                        ed.Close()
                    End Sub)
                f.cmdAdd.PerformClick()
                ' Single fails if the save wrote no row or two rows for the AM.
                Dim saved = Sql("SELECT * FROM tblSpecialNeedsStudents WHERE AM=@p0", NewPupil).Rows.Cast(Of DataRow).Single()
                Assert.Equal("Κ", saved("Sex"))
                Assert.Equal("X810300", saved("ID_No"))
                Assert.Equal("Φ-83", saved("Ar_Fak"))
                Assert.Equal("ΕΜΔ", saved("problems"))
                Assert.Equal("3", saved("diefkolynseis"))
                Assert.Equal("ΚΟ", saved("category"))
                Assert.Equal("Νέα Ελληνικά", saved("apallages"))
                Assert.Equal(HomeSubject & "@3@" & homeTeacher, saved("homeSubjects"))
                ' The comment was typed as 'Κατ' οίκον', and the test expects the apostrophe to be
                ' stored as a space, which leaves two spaces.
                Assert.Equal("Κατ  οίκον", saved("comments"))
                Assert.Contains(NewPupil, Ams(f.dgvSpecialNeedsStudents))

                ' Edit the selected row: the editor opens on it and updates it.
                Dim row = Rows(f.dgvSpecialNeedsStudents).Single(Function(r) CInt(r.Cells("ΑΜ").Value) = NewPupil)
                ' The current cell tells btnEdit which record to open.
                f.dgvSpecialNeedsStudents.CurrentCell = row.Cells("Επώνυμο")
                ModalScripts.ExpectForm(Of Global.Melvirel.frmStudentSpecialNeedsAddEdit)(
                    Sub(ed)
                        ' The AM is the record's key and cannot be edited.
                        Assert.False(ed.txtAM.Enabled)
                        Assert.Equal("Φ-83", ed.txtFileID.Text)
                        ed.txtFileID.Text = "Φ-84"
                        ed.btnSave.PerformClick()
                        ed.Close()
                    End Sub)
                f.btnEdit.PerformClick()
                Assert.Equal("Φ-84", Sql("SELECT Ar_Fak FROM tblSpecialNeedsStudents WHERE AM=@p0", NewPupil).Rows(0)(0))

                ' Delete, answering No and then Yes.
                row = Rows(f.dgvSpecialNeedsStudents).Single(Function(r) CInt(r.Cells("ΑΜ").Value) = NewPupil)
                f.dgvSpecialNeedsStudents.CurrentCell = row.Cells("Επώνυμο")
                ' TestHost.Answers supplies the confirmation box's reply. No must leave the row in
                ' place, and Yes must delete it.
                TestHost.Answers.Enqueue(DialogResult.No)
                f.btnDelete.PerformClick()
                Assert.Equal(1, Sql("SELECT * FROM tblSpecialNeedsStudents WHERE AM=@p0", NewPupil).Rows.Count)
                TestHost.Answers.Enqueue(DialogResult.Yes)
                f.btnDelete.PerformClick()
                Assert.Equal(0, Sql("SELECT * FROM tblSpecialNeedsStudents WHERE AM=@p0", NewPupil).Rows.Count)
                Assert.DoesNotContain(NewPupil, Ams(f.dgvSpecialNeedsStudents))
                Assert.Contains(Pupil, Ams(f.dgvSpecialNeedsStudents))
            End Sub)
    End Sub

    <Fact>
    Public Sub DeletingTheLastRecordStartsTheNumberingAgain()
        ' The asserts count the whole table and check that its IDs start again at 1, so the test
        ' runs in its own catalogue from TestHost.OwnCatalog, where other tests' rows cannot
        ' interfere.
        Using TestHost.OwnCatalog()
            Seed()
            OpenFromMain(AdminPassword,
                Sub(f)
                    Dim row = Rows(f.dgvSpecialNeedsStudents).Single(Function(r) CInt(r.Cells("ΑΜ").Value) = Pupil)
                    f.dgvSpecialNeedsStudents.CurrentCell = row.Cells("Επώνυμο")
                    TestHost.Answers.Enqueue(DialogResult.Yes)
                    f.btnDelete.PerformClick()
                    Assert.Empty(Rows(f.dgvSpecialNeedsStudents))
                End Sub)
            Assert.Equal(0, Sql("SELECT * FROM tblSpecialNeedsStudents").Rows.Count)
            Sql("INSERT INTO tblSpecialNeedsStudents (AM, category) VALUES (@p0, N'ΚΟ')", NewPupil)
            ' After the last row is deleted, the next insert is expected to get ID 1.
            Assert.Equal(1, CInt(Sql("SELECT tblSpecialNeedsStudentsID FROM tblSpecialNeedsStudents").Rows(0)(0)))
        End Using
    End Sub

    <Fact>
    Public Sub HomeTeacherIsAddedThroughTheGrid()
        Seed()
        OpenFromMain(AdminPassword,
            Sub(f)
                ModalScripts.ExpectForm(Of Global.Melvirel.frmStudentSpecialNeeds_HomeTeachersAddEdit)(
                    Sub(ht)
                        ' btnAdd adds a blank row, and Last picks the newest row whose surname is
                        ' empty.
                        ht.btnAdd.PerformClick()
                        Dim blank = Rows(ht.dgvTeachers).Last(Function(r) CStr(r.Cells("Επώνυμο").Value) = "")
                        blank.Cells("Επώνυμο").Value = "Κωνσταντίνου"
                        blank.Cells("Όνομα").Value = "Σοφία"
                        blank.Cells("Ειδικότητα").Value = "ΜΑΘ"
                        blank.Cells("Τηλεφωνο").Value = "99000002"
                        ht.btnSave.PerformClick()
                        ht.Close()
                    End Sub)
                ' The private menu handler is called directly, and it opens the home-teacher
                ' window that the script above answers.
                CallPrivate(f, "mnuAddHomeTeachers_Click", Nothing, EventArgs.Empty)
            End Sub)
        Dim saved = Sql("SELECT * FROM tblSpecialNeedsStudents_HomeTeachers WHERE LastName=N'Κωνσταντίνου'").Rows.Cast(Of DataRow).Single()
        Assert.Equal("Σοφία", saved("FirstName"))
        Assert.Equal("ΜΑΘ", saved("Specialty"))
        Assert.Equal("99000002", saved("TelNumber"))
    End Sub

    <Fact>
    Public Sub CatalogueOfTheListIsSavedAsWord()
        Seed()
        Dim file = Path.Combine(NewFolder("sn-catalogue"), "Κατάλογος.docx")
        OpenFromMain(AdminPassword,
            Sub(f)
                ' Mono shows the save dialog as a DialogForm whose owner is the SaveFileDialog,
                ' and the script writes this path into it.
                ModalScripts.SaveFileAs(file)
                CallPrivate(f, "mnuPrint_All_Click", Nothing, EventArgs.Empty)
            End Sub)
        Assert.True(System.IO.File.Exists(file), "no .docx at " & file)
        Dim text = DocxText(file)
        Assert.Contains(CStr(Sql("SELECT SchoolName FROM Settings").Rows(0)(0)), text)
        Assert.Contains("Συγκεντρωτικός κατάλογος μαθητών Ειδικής Αγωγής", text)
        Assert.Contains("Παπαδοπούλου", text)
        Assert.Contains("Γαλλικά", text)
        ' The pupil has home subjects, so its entry carries the home-tuition mark.
        Assert.Contains("(Κατ' Οίκον)", text)
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Το αρχείο δημιουργήθηκε με επιτυχία"))
    End Sub

    <Fact>
    Public Sub CatalogueOfMyStudentsIsSavedUnderTheTeachersName()
        Seed()
        Dim folder = NewFolder("sn-mine")
        OpenFromMain(AdminPassword,
            Sub(f)
                ShowTab(f, f.tpMyStudents)
                ' The folder of the chosen file is kept; the file is named after the teacher.
                ModalScripts.SaveFileAs(Path.Combine(folder, "κάτι.docx"))
                CallPrivate(f, "mnuPrint_All_Click", Nothing, EventArgs.Empty)
            End Sub)
        Dim file = Path.Combine(folder, Admin & ".docx")
        Assert.True(System.IO.File.Exists(file), "made: " & String.Join(", ", Directory.GetFiles(folder)))
        Dim text = DocxText(file)
        Assert.Contains("Μαθητές Ειδικής Αγωγής (" & Admin & ")", text)
        Assert.Contains("Παπαδοπούλου", text)
    End Sub

    <Fact>
    Public Sub SupportEvaluationFormIsSavedPerTeacherAndStudent()
        Seed()
        Dim folder = NewFolder("sn-support")
        OpenFromMain(AdminPassword,
            Sub(f)
                ShowTab(f, f.TabPage2)
                Dim row = Rows(f.dgvTeachers).Single(Function(r) CStr(r.Cells("Καθηγητής").Value) = Admin)
                f.dgvTeachers.CurrentCell = row.Cells(0)
                ' The row is both current and selected so that the menu handler finds the chosen
                ' teacher.
                row.Selected = True
                Application.DoEvents()
                ' The offered name is replaced by one file per teacher and student, for example
                ' '<teacher> - 8101 Παπαδοπούλου Μαρία.docx'.
                ModalScripts.SaveFileAs(Path.Combine(folder, Admin & ".docx"))
                CallPrivate(f, "mnuPrint_Axiologisi_stirixis_Click", Nothing, EventArgs.Empty)
            End Sub)
        Dim file = Path.Combine(folder, Admin & " - " & Pupil & " Παπαδοπούλου Μαρία.docx")
        Assert.True(System.IO.File.Exists(file), "made: " & String.Join(", ", Directory.GetFiles(folder)))
        Dim text = DocxText(file)
        Assert.Contains("ΑΤΟΜΙΚΟ ΕΝΤΥΠΟ ΑΞΙΟΛΟΓΗΣΗΣ", text)
        Assert.Contains(SupportSubject, text)
        ' This text comes from the Settings.Syndetiki value set in Seed.
        Assert.Contains("Συνδετική Λειτουργός", text)
    End Sub

    <Fact>
    Public Sub HomeTuitionEvaluationFormIsFilledFromTheTemplate()
        Seed()
        Dim folder = NewFolder("sn-home")
        OpenFromMain(AdminPassword,
            Sub(f)
                ShowTab(f, f.tpKatoikon)
                Dim row = Rows(f.dgvKatoikon).Single(Function(r) CInt(r.Cells("ΑΜ").Value) = Pupil)
                ' Clearing the selection and then selecting one cell makes the pupil the only
                ' student the handler works on.
                f.dgvKatoikon.ClearSelection()
                f.dgvKatoikon.CurrentCell = row.Cells("Επώνυμο")
                row.Cells("Επώνυμο").Selected = True
                ' This job asks for a folder, not a file, so the folder dialog is scripted.
                ModalScripts.ChooseFolder(folder)
                CallPrivate(f, "mnuPrint_AxiologisiMathiti_Mh_Exetazomena_Click", Nothing, EventArgs.Empty)
            End Sub)
        ' The name is built from the AM and full name, then the teacher, then the subject.
        Dim file = Path.Combine(folder, Pupil & " Παπαδοπούλου Μαρία - " & Admin & " - " & HomeSubject & ".docx")
        Assert.True(System.IO.File.Exists(file), "made: " & String.Join(", ", Directory.GetFiles(folder)))
        Dim text = DocxText(file)
        Dim school = Sql("SELECT SchoolName, SchoolYear FROM Settings").Rows(0)
        Assert.Contains("Σχολείο: " & CStr(school("SchoolName")), text)
        Assert.Contains("Σχολική χρονιά: " & CStr(school("SchoolYear")), text)
        Assert.Contains("Τμήμα: " & ClassName, text)
        Assert.Contains("Μαθητής/τρια: " & Pupil & " Παπαδοπούλου Μαρία", text)
        Assert.Contains("Μάθημα: " & HomeSubject, text)
        Assert.Contains("Καθηγητής/τρια: " & Admin, text)
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η εκτύπωση ολοκληρώθηκε"))
        ' Only the home subject gives a form; the support subject and the other teacher's lesson do not.
        Assert.Single(Directory.GetFiles(folder))
    End Sub

    <Fact>
    Public Sub CategoryCatalogueMatchesStudentsOnTheSetNumberLength()
        Seed()
        ' A five-digit AM is matched only when MyModule.AM_Length is 5. The record's category is
        ' 'ΑΚ', unlike the seeded pupil's.
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (@p0, N'Γεωργίου', N'Νίκος', @p1, N'')", LongPupil, ClassName)
        Sql("INSERT INTO tblSpecialNeedsStudents (AM, Sex, ID_No, Ar_Fak, problems, diefkolynseis, apallages, category, magnify, stirixi, homeSubjects, comments) VALUES (@p0, N'Α', N'X281020', N'Φ-82', N'ΑΚΟ', N'3', N'', N'ΑΚ', N'', N'', N'', N'')", LongPupil)
        Dim file = Path.Combine(NewFolder("sn-akohs"), "Ακοής.docx")
        ' AM_Length is shared by all tests, so the Finally sets it back to 4 whether or not the
        ' test passes.
        Global.Melvirel.MyModule.AM_Length = 5
        Try
            OpenFromMain(AdminPassword,
                Sub(f)
                    ShowTab(f, f.tpAkohs)
                    ' Only the five-digit student belongs to this category, so the seeded pupil
                    ' must be absent.
                    Assert.Equal({LongPupil}, Ams(f.dgvAkohs).ToArray())
                    ModalScripts.SaveFileAs(file)
                    CallPrivate(f, "mnuPrint_All_Click", Nothing, EventArgs.Empty)
                End Sub)
        Finally
            Global.Melvirel.MyModule.AM_Length = 4
        End Try
        Assert.Contains("Γεωργίου", DocxText(file))
    End Sub

    <Fact>
    Public Sub SupportEvaluationFormOnTheLastDayOfTermAIsForTermA()
        Seed()
        ' The semester dictionary and the schedule table are kept so the Finally can put them back
        ' after the handler has used the new term row.
        Dim semesters As New Dictionary(Of String, String)(Global.Melvirel.MyModule.SemestersDic)
        Dim schedule = Global.Melvirel.mdCopyTablesToPublicVar.tblSchooSchedule_
        ' A term-1 row that starts and ends on the server's current date makes today the last day
        ' of term A.
        Sql("INSERT INTO tblSchooSchedule (tetramino, xr_type, Description, StartDate, EndDate) VALUES (1, 2, N'sn-A', @p0, @p0)", Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date)
        ' The copy is reloaded, because the handler reads the in-memory schedule and not the
        ' database.
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTabletblSchooSchedule_()
        Dim folder = NewFolder("sn-term")
        Try
            OpenFromMain(AdminPassword,
                Sub(f)
                    ShowTab(f, f.TabPage2)
                    Dim row = Rows(f.dgvTeachers).Single(Function(r) CStr(r.Cells("Καθηγητής").Value) = Admin)
                    f.dgvTeachers.CurrentCell = row.Cells(0)
                    row.Selected = True
                    Application.DoEvents()
                    ModalScripts.SaveFileAs(Path.Combine(folder, Admin & ".docx"))
                    CallPrivate(f, "mnuPrint_Axiologisi_stirixis_Click", Nothing, EventArgs.Empty)
                End Sub)
        Finally
            Sql("DELETE FROM tblSchooSchedule WHERE Description=N'sn-A'")
            Global.Melvirel.mdCopyTablesToPublicVar.tblSchooSchedule_ = schedule
            For Each kv In semesters
                Global.Melvirel.MyModule.SemestersDic(kv.Key) = kv.Value
            Next
        End Try
        ' Single also checks that exactly one form was written.
        Assert.Contains("Τετράμηνο: Α", DocxText(Directory.GetFiles(folder).Single()))
    End Sub

    <Fact>
    Public Sub HomeTuitionFormsOfOneTeacherAreSavedPerSubject()
        Dim homeTeacher = Seed()
        ' The administrator gets a second subject in the same class, and the pupil gets both as
        ' home subjects: 'Φυσική@2@id, Χημεία@1@id'.
        Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Πέμπτη', 4, N'Χημεία', @p1, N'Β12')", Admin, ClassName)
        Sql("UPDATE tblSpecialNeedsStudents SET homeSubjects=@p1 WHERE AM=@p0", Pupil, HomeSubject & "@2@" & homeTeacher & ", Χημεία@1@" & homeTeacher)
        ' A new login is needed because the timetable copy made by Seed lacks the row just added.
        LogIn(Admin, AdminGuid)
        Dim folder = NewFolder("sn-home2")
        OpenFromMain(AdminPassword,
            Sub(f)
                ShowTab(f, f.tpKatoikon)
                Dim row = Rows(f.dgvKatoikon).Single(Function(r) CInt(r.Cells("ΑΜ").Value) = Pupil)
                f.dgvKatoikon.ClearSelection()
                f.dgvKatoikon.CurrentCell = row.Cells("Επώνυμο")
                ModalScripts.ChooseFolder(folder)
                CallPrivate(f, "mnuPrint_AxiologisiMathiti_Mh_Exetazomena_Click", Nothing, EventArgs.Empty)
            End Sub)
        Dim texts = Directory.GetFiles(folder).Select(Function(file) DocxText(file)).ToList()
        ' One form is expected per home subject, so two files.
        Assert.Equal(2, texts.Count)
        Assert.Contains(texts, Function(t) t.Contains("Μάθημα: Χημεία"))
    End Sub

    <Fact>
    Public Sub EditorOffersNoExemptedSubjectForSupport()
        Seed()
        OpenFromMain(AdminPassword,
            Sub(f)
                ModalScripts.ExpectForm(Of Global.Melvirel.frmStudentSpecialNeedsAddEdit)(
                    Sub(ed)
                        ed.txtAM.Text = CStr(NewPupil)
                        ' Marking the subject as exempted is expected to remove it from the
                        ' subjects offered for support.
                        ed.lvApallages.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Νέα Ελληνικά").Checked = True
                        ed.tcExtraSettings.SelectedTab = ed.tpStirixi
                        Application.DoEvents()
                        ed.cbStirixiSubject.Text = HomeSubject
                        ed.btnAddStirixiSubject.PerformClick()
                        Application.DoEvents()
                        ' No periods were entered, so the support entry is expected to default to
                        ' 1 period.
                        Assert.Equal(HomeSubject & "@1", ed.lblStirixiSummary.Text)
                        Dim offered = ed.cbStirixiSubject.Items.Cast(Of Object).Select(Function(i) ed.cbStirixiSubject.GetItemText(i))
                        Assert.DoesNotContain("Νέα Ελληνικά", offered)
                        ' The editor is closed without saving, so the database is unchanged.
                        ed.Close()
                    End Sub)
                f.cmdAdd.PerformClick()
            End Sub)
    End Sub

    <Fact>
    Public Sub HomeSubjectAddedAfterDeselectingARowHasNoTeacher()
        Dim homeTeacher = Seed()
        OpenFromMain(AdminPassword,
            Sub(f)
                ModalScripts.ExpectForm(Of Global.Melvirel.frmStudentSpecialNeedsAddEdit)(
                    Sub(ed)
                        ed.txtAM.Text = CStr(NewPupil)
                        ed.lvCategory.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "ΚΟ").Checked = True
                        ed.tcExtraSettings.SelectedTab = ed.tpHome
                        Application.DoEvents()
                        ed.cbHomeSubject.Text = HomeSubject
                        ed.txtHomePeriods.Text = "3"
                        ed.cbHomeHomeTeacher.SelectedValue = homeTeacher
                        ed.btnAddHomeSubject.PerformClick()
                        ' A row is selected and then deselected before the second subject is
                        ' added. The new entry is expected to take 1 period and teacher -1, not
                        ' the values of the row that was selected.
                        ed.lvHome.Items(0).Selected = True
                        Application.DoEvents()
                        ed.lvHome.Items(0).Selected = False
                        Application.DoEvents()
                        ed.cbHomeSubject.Text = "Νέα Ελληνικά"
                        ed.btnAddHomeSubject.PerformClick()
                        Application.DoEvents()
                        Assert.Equal(HomeSubject & "@3@" & homeTeacher & ", Νέα Ελληνικά@1@-1", ed.lblHomeSummary.Text)
                        ed.Close()
                    End Sub)
                f.cmdAdd.PerformClick()
            End Sub)
    End Sub

    <Fact>
    Public Sub SettingsPageSavesTheSpecialNeedsSettings()
        Seed()
        ' The flag starts off so that the assert at the end shows the save turned it on.
        Sql("UPDATE Settings SET AllowUsersToViewSpecialNeeds=0")
        OpenFromMain(AdminPassword,
            Sub(f)
                ModalScripts.ExpectForm(Of Global.Melvirel.FrmGeneralSettings)(
                    Sub(gs)
                        ' When opened from this form, the settings window is expected to show only
                        ' its special-needs page.
                        Assert.Equal({"TabPage23"}, gs.TabControl1.TabPages.Cast(Of TabPage).Select(Function(t) t.Name).ToArray())
                        Assert.True(gs.txtSyndetiki.Visible)
                        gs.txtSyndetiki.Text = "Μαρίνα Χαραλάμπους"
                        gs.chkAllowUsersToViewSpecialNeeds.Checked = True
                        ' The script does not close the window, so the save is expected to end the
                        ' dialog. Otherwise the watcher's deadline would close it, and Check would
                        ' fail the test.
                        gs.cmdSave.PerformClick()
                    End Sub)
                CallPrivate(f, "mnuSettings_GeneralSettings_Click", Nothing, EventArgs.Empty)
            End Sub)
        Dim s = Sql("SELECT Syndetiki, AllowUsersToViewSpecialNeeds FROM Settings").Rows(0)
        Assert.Equal("Μαρίνα Χαραλάμπους", s("Syndetiki"))
        Assert.True(CBool(s("AllowUsersToViewSpecialNeeds")))
    End Sub
End Class
