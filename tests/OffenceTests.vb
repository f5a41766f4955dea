' Test helpers and tests that drive the offence report form (Frmoffense) and the forms it opens
' through their real controls, checking the database afterwards. FormDriver answers modal dialogs:
' handlers are queued before the click that opens a dialog, because ShowDialog blocks the test
' until a shared timer, ticking inside the dialog's message loop, runs the matching handler.
' OffenceFixture builds each test's starting state and files or punishes offences through the same
' forms a user would. Each test must call Seed first: it clears leftover dialog handlers and rows,
' refreshes the in-memory tables the forms read, and logs in the reporting teacher; Punish
' switches the login to the assistant head and leaves it there.
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Drives the modal dialogs a job opens (ShowDialog blocks the test until the dialog closes): a
''' handler queued with OnDialog runs once on the first visible form of its type, from a timer that
''' ticks inside the dialog's own message loop.
''' </summary>
Public NotInheritable Class FormDriver
    ''' <summary>
    ''' Queue of (predicate, handler) pairs shared by every test; entries are taken in queue order
    ''' and each runs at most once, so Seed clears it in case a failed test left some unused.
    ''' </summary>
    Private Shared ReadOnly Pending As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread's message loop, including the nested loop that
    ''' ShowDialog runs, which is what lets a handler act while the test is blocked in a click.
    ''' </summary>
    Private Shared WithEvents Ticker As Timer

    Public Shared Sub OnDialog(Of T As Form)(action As Action(Of T))
        ' The predicate compares exact types, so a subclass of T is not matched; that check is
        ' also what makes the cast to T in the handler succeed.
        OnDialogWhere(Function(f) f.GetType() Is GetType(T), Sub(f) action(CType(f, T)))
    End Sub

    Public Shared Sub OnDialogWhere(match As Func(Of Form, Boolean), action As Action(Of Form))
        ' The timer is created once, on the first queued handler, and never stopped; later calls
        ' only add to the queue.
        If Ticker Is Nothing Then
            Ticker = New Timer With {.Interval = 50}
            Ticker.Start()
        End If
        ' Queue order decides which handler gets a form when several match, e.g. the two
        ' frmConfirmUser handlers queued in EnableEditing_AsksTheInvolvedTeachersPasswords answer
        ' the first and the second confirmation in that order.
        Pending.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(match, action))
    End Sub

    ''' <summary>Presses Print on Mono's print dialog the next time one opens (the default printer, cups-pdf).</summary>
    Public Shared Sub PrintDialogOK()
        ' Mono's print dialog is found by its internal form type name and its title; its
        ' AcceptButton is the button pressed.
        OnDialogWhere(Function(f) f.GetType().FullName = "System.Windows.Forms.CommonDialog+DialogForm" AndAlso f.Text = "Print",
                      Sub(f) CType(f.AcceptButton, Button).PerformClick())
    End Sub

    ''' <summary>
    ''' Tests assert this is 0 after a job to prove every dialog they queued for actually opened and
    ''' was answered.
    ''' </summary>
    Public Shared ReadOnly Property PendingDialogs As Integer
        Get
            Return Pending.Count
        End Get
    End Property

    Public Shared Sub ClearDialogs()
        Pending.Clear()
    End Sub

    Private Shared Sub Ticker_Tick(sender As Object, e As EventArgs) Handles Ticker.Tick
        If Pending.Count = 0 Then Return
        ' The open forms are copied to a list first because a handler may close a form, which
        ' would change Application.OpenForms during the loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' Forms not yet shown are skipped, so a handler waits for its dialog to become
            ' visible.
            If Not f.Visible Then Continue For
            Dim i = Pending.FindIndex(Function(p) p.Key(f))
            If i < 0 Then Continue For
            Dim act = Pending(i).Value
            ' The entry is removed before the handler runs: if the handler opens another modal
            ' form, the timer keeps ticking inside it and must not pick the same entry again.
            Pending.RemoveAt(i)
            act(f)
            ' At most one handler runs per tick; any other match waits for the next tick, 50 ms
            ' later.
            Return
        Next
    End Sub

    Public Shared Sub ClickLink(link As LinkLabel)
        ' Only the label's first link is passed, so the label must hold at least one link.
        Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
    End Sub

    ''' <summary>No unhandled error was shown (Mono reports an exception in a form's event as an "Error" box).</summary>
    Public Shared Sub NoErrors()
        ' Any message beginning with "Error" fails the test, whichever form raised it.
        Assert.DoesNotContain(TestHost.Messages, Function(m) m.StartsWith("Error"))
    End Sub

    ''' <summary>The text of the first PDF cups-pdf wrote since the given time that holds every one of the given strings.</summary>
    Public Shared Function WaitForPdf(since As DateTime, ParamArray texts() As String) As String
        Dim file = RegistrationHost.WaitForPdf(since, texts)
        ' Nothing when no matching PDF appeared; otherwise the file's extracted text.
        Return If(file Is Nothing, Nothing, RegistrationHost.PdfText(file))
    End Function

    ''' <summary>
    ''' Prints through click with Mono's print dialog answered and returns the text of the PDF that
    ''' holds every one of the texts (Nothing when none came); no dialog is left waiting.
    ''' </summary>
    Public Shared Function Printed(click As Action, ParamArray texts() As String) As String
        ' The time is taken before the click so that only PDFs written by this print are
        ' considered.
        Dim since = DateTime.Now
        ' The handler must be queued before the click, since the click does not return while the
        ' print dialog is open.
        PrintDialogOK()
        click()
        Pump()
        Dim text = WaitForPdf(since, texts)
        ' Fails when the print dialog never opened, as its handler would still be queued.
        Assert.Equal(0, PendingDialogs)
        Return text
    End Function
End Class

''' <summary>
''' The people and pupils of the offence tests: a reporting teacher, the class's assistant head
''' (Υπεύθυνος Β.Δ., duty 3) and class teacher (duty 2), all users with passwords, and two pupils of
''' class Γ6. Each test calls Seed, which removes what an earlier test left and fills the in-memory
''' tables as frmMain's workers do.
''' </summary>
Public NotInheritable Class OffenceFixture
    Public Const ClassName As String = "Γ6"
    Public Const Reporter As String = "Καταγγέλλων Δοκιμαστής"
    Public Const ReporterGuid As String = "offence-test-reporter"
    Public Const BD As String = "Υποδιευθυντής Δοκιμαστής"
    Public Const BDGuid As String = "offence-test-bd"
    Public Const ClassTeacher As String = "Υπεύθυνη Τμήματος Δοκιμή"
    Public Const ClassTeacherPassword As String = "Class-Pass6"
    Public Const ReporterPassword As String = "Report-Pass6"
    Public Const BDPassword As String = "BD-Pass6"
    ''' <summary>
    ''' The same two pupil numbers are written out in Seed's SQL; FileOffence picks both of them in
    ''' the selection dialog.
    ''' </summary>
    Public Shared ReadOnly AMs As Integer() = {6101, 6102}

    Public Shared Function StudentText(am As Integer) As String
        ' Rows(0) needs the pupil to exist, so this works only after Seed; for 6101 the text is
        ' "6101 Γ6 " followed by surname and first name, the form frmSelectStudent's box accepts.
        Dim r = TestHost.Sql("SELECT AM, Class, LastName, FirstName FROM Students WHERE AM=@p0", am).Rows(0)
        Return r("AM") & " " & r("Class") & " " & r("LastName") & " " & r("FirstName")
    End Function

    ''' <summary>
    ''' Order matters: rows that point at pupils and users go before the pupils and teachers, new
    ''' rows are inserted, and only then are the in-memory copies refreshed so the forms see them.
    ''' </summary>
    Public Shared Sub Seed()
        TestHost.Prepare()
        GreekCulture()
        FormDriver.ClearDialogs()
        ' The internal student ids are read before the Students rows go, because the dependent
        ' deletes below are keyed by them.
        Dim ids = TestHost.Sql("SELECT StudentID FROM Students WHERE AM IN (6101, 6102)").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToList()
        For Each id In ids
            TestHost.Sql("DELETE FROM Absence_Delay WHERE StudentID=@p0", id)
            ' Offences are deleted through the link table before the links themselves; in the
            ' other order the subquery would find nothing and the offences would stay.
            TestHost.Sql("DELETE FROM tblOffences WHERE OffenceID IN (SELECT of_st_OffenceID FROM tblOffences_Students WHERE ofStudentID=@p0)", id)
            TestHost.Sql("DELETE FROM tblOffences_Students WHERE ofStudentID=@p0", id)
        Next
        TestHost.Sql("DELETE FROM Students WHERE AM IN (6101, 6102)")
        TestHost.Sql("DELETE FROM tblExtraDuties WHERE dtClass=@p0", ClassName)
        For Each who In {Reporter, BD, ClassTeacher}
            ' User rows are found through Teachers, so they are deleted before the teacher rows.
            TestHost.Sql("DELETE FROM tblUsers WHERE userPMP IN (SELECT PMP FROM Teachers WHERE FullName=@p0)", who)
            TestHost.Sql("DELETE FROM Teachers WHERE FullName=@p0", who)
        Next
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (6101, N'Αντωνίου', N'Πέτρος', @p0)", ClassName)
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (6102, N'Βασιλείου', N'Άννα', @p0)", ClassName)
        AddUser(Reporter, "OFF61", ReporterPassword, ReporterGuid, 5)
        AddUser(BD, "OFF62", BDPassword, BDGuid, 4)
        AddUser(ClassTeacher, "OFF63", ClassTeacherPassword, "offence-test-class", 5)
        ' The approved duties make the assistant head and the class teacher appear in the report's
        ' pupil grid; Offence_OfAClassWithoutDuties deletes them to get an empty grid.
        TestHost.Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (@p0, 3, @p1, 1)", BD, ClassName)
        TestHost.Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (@p0, 2, @p1, 1)", ClassTeacher, ClassName)
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudents_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudentChoices_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTimeTable_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTeachers_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopytblUsersTable_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTabletblExtraDuties_()
        ' The forms act as the reporting teacher until a test or Punish logs in someone else.
        LogIn(Reporter, ReporterGuid)
    End Sub

    Private Shared Sub AddUser(name As String, pmp As String, password As String, guid As String, privileges As Integer)
        ' The name splits on spaces: the first word becomes the last name and the second the first
        ' name, so a three-word name loses its third word and a one-word name fails at parts(1).
        Dim parts = name.Split(" "c)
        TestHost.Sql("INSERT INTO Teachers (PMP, FullName) VALUES (@p0, @p1)", pmp, name)
        ' The user name is the lower-cased PMP (OFF61 gives off61) and the password is encrypted
        ' with itself as key.
        TestHost.Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved) VALUES (@p0, @p1, @p2, @p3, N'ΦΥΣ', @p4, @p5, @p6, 1)",
                     pmp.ToLower(), parts(1), parts(0), pmp, Global.Melvirel.MyModule.Encrypt(password, password), guid, privileges)
    End Sub

    ''' <summary>A new offence through Frmoffense: picks both pupils in frmSelectStudent, fills the report and saves it (temporarily or for good).</summary>
    Public Shared Function FileOffence(name As String, temp As Boolean) As Integer
        ' -1 opens the form for a new report; existing reports are opened by their OffenceID
        ' elsewhere.
        Dim f As New Global.Melvirel.Frmoffense(-1)
        f.Show()
        Pump()
        ' Queued before the link click that opens the modal selection dialog, which fills in both
        ' pupils and confirms.
        FormDriver.OnDialog(Of Global.Melvirel.frmSelectStudent)(
            Sub(s)
                s.txtOffenders.Text = String.Join(", ", AMs.Select(Function(a) StudentText(a)))
                s.cmdOK.PerformClick()
            End Sub)
        FormDriver.ClickLink(f.llblOtherStudents)
        f.txtOffenceName.Text = name
        f.txtOffenceDetails.Text = "Περιγραφή του συμβάντος: " & name & "."
        f.cbOfLocation.Text = "Αυλή"
        f.dtOfDate.Value = New Date(2026, 12, 10)
        f.dtOfTime.Value = New Date(2026, 12, 10, 10, 50, 0)
        f.chkSug1.Checked = True
        f.chkSug5.Checked = True
        ' One Yes is queued for the question the save asks; without it the save would not go
        ' ahead.
        TestHost.Answers.Enqueue(DialogResult.Yes)
        If temp Then f.cmdTempSave.PerformClick() Else f.cmdSave.PerformClick()
        Pump()
        ' The flag is cleared so closing the form meets no unsaved-change state after the save.
        f.is_Dirty = False
        f.Close()
        f.Dispose()
        ' The newest report with this name is returned; Seed has removed this fixture's earlier
        ' reports, so it is the one just filed.
        Return CInt(TestHost.Sql("SELECT MAX(OffenceID) FROM tblOffences WHERE OffenceName=@p0", name).Rows(0)(0))
    End Function

    ''' <summary>The class's assistant head imposes a suspension (unit 0 periods, 1 days; count index) on both pupils through Frmoffense's punishment panel and submits it.</summary>
    Public Shared Sub Punish(id As Integer, unitIndex As Integer, countIndex As Integer)
        ' The login stays with the assistant head after this, so callers that need another user
        ' must log in again.
        LogIn(BD, BDGuid)
        Dim f As New Global.Melvirel.Frmoffense(id)
        f.Show()
        Pump()
        f.cmdPunish.PerformClick()
        Pump()
        ' The first punishment item is ticked; the two indexes then pick unit and count, e.g. (0,
        ' 0) gives "1 περίοδος αποβολή", (0, 2) three periods and (1, 1) two days, the count being
        ' the index plus one.
        f.chklbPunishment.SetItemChecked(0, True)
        f.cbPun_PerDay.SelectedIndex = unitIndex
        f.cbPun_No.SelectedIndex = countIndex
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdPun_Save.PerformClick()
        Pump()
        f.Close()
        f.Dispose()
    End Sub
End Class

''' <summary>The offence report (Frmoffense) and its jobs: file, load, edit, delete and re-enable it.</summary>
Public Class OffenceTests

    <Fact>
    Public Sub NewOffence_PicksPupils_AndSubmitsTheReport()
        OffenceFixture.Seed()
        Dim id = OffenceFixture.FileOffence("Ζημιά σε τζάμι", temp:=False)

        Dim off = TestHost.Sql("SELECT * FROM tblOffences WHERE OffenceID=@p0", id).Rows(0)
        Assert.Equal(OffenceFixture.Reporter, off("ofTeacherName"))
        Assert.Equal("Περιγραφή του συμβάντος: Ζημιά σε τζάμι.", off("OffenceDetails"))
        Assert.Equal("Αυλή", off("ofLocation"))
        Assert.Equal(New Date(2026, 12, 10), CDate(off("ofDate")))
        ' The time is stored as text in HH:mm form.
        Assert.Equal("10:50", off("ofTime"))
        ' The ticked suggestions 1 and 5 are stored as their texts joined by a semicolon, in
        ' checkbox order.
        Assert.Equal("Παρακαλώ όπως επιβληθεί αποβολή;Παρακαλώ όπως ενημερωθούν οι γονείς/κηδεμόνες", off("ofSugestions"))
        Assert.False(CBool(off("ofSavedTemp")))
        Dim pupils = TestHost.Sql("SELECT ofStudentID, ofPun_SavedTemp FROM tblOffences_Students WHERE of_st_OffenceID=@p0 ORDER BY ofStudentID", id)
        Assert.Equal({StudentId(6101), StudentId(6102)}, pupils.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray())
        ' Submitting the report leaves each pupil's punishment in its temporary state until the
        ' assistant head submits one.
        Assert.All(pupils.Rows.Cast(Of DataRow), Sub(r) Assert.True(CBool(r("ofPun_SavedTemp"))))
    End Sub

    <Fact>
    Public Sub TempSavedOffence_LoadsAgain_IsEditedAndSubmitted()
        OffenceFixture.Seed()
        Dim id = OffenceFixture.FileOffence("Καθυστέρηση στο μάθημα", temp:=True)
        Assert.True(CBool(TestHost.Sql("SELECT ofSavedTemp FROM tblOffences WHERE OffenceID=@p0", id).Rows(0)(0)))

        Dim f As New Global.Melvirel.Frmoffense(id)
        f.Show()
        Pump()
        Assert.Equal("Καθυστέρηση στο μάθημα", f.txtOffenceName.Text)
        Assert.Equal("Αυλή", f.cbOfLocation.Text)
        Assert.Equal("10:50", f.dtOfTime.Value.ToString("HH:mm"))
        Assert.True(f.chkSug1.Checked AndAlso f.chkSug5.Checked AndAlso Not f.chkSug2.Checked)
        Assert.Equal(2, f.dgvStudents.Rows.Count)
        Assert.Equal(OffenceFixture.BD, f.dgvStudents.Rows(0).Cells("Υπεύθυνος Β.Δ. Τμήματος").Value)
        Assert.Equal(OffenceFixture.ClassTeacher, f.dgvStudents.Rows(0).Cells("Υπεύθυνος Καθηγητής Τμήματος").Value)
        Assert.True(f.cmdSave.Enabled AndAlso f.cmdTempSave.Enabled AndAlso f.cmdDelete.Enabled)
        Assert.False(f.txtOffenceDetails.ReadOnly)

        f.txtOffenceDetails.Text = "Ήρθε 20 λεπτά αργότερα."
        f.chkSug1.Checked = False
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdSave.PerformClick()
        Pump()
        f.Dispose()

        Dim off = TestHost.Sql("SELECT * FROM tblOffences WHERE OffenceID=@p0", id).Rows(0)
        Assert.Equal("Ήρθε 20 λεπτά αργότερα.", off("OffenceDetails"))
        ' Unticking suggestion 1 removes its text, leaving only suggestion 5's.
        Assert.Equal("Παρακαλώ όπως ενημερωθούν οι γονείς/κηδεμόνες", off("ofSugestions"))
        Assert.False(CBool(off("ofSavedTemp")))
        Assert.Equal(2, TestHost.Sql("SELECT * FROM tblOffences_Students WHERE of_st_OffenceID=@p0", id).Rows.Count)

        ' Submitted, it opens read-only; the assistant head who opens it marks it as seen.
        LogIn(OffenceFixture.BD, OffenceFixture.BDGuid)
        f = New Global.Melvirel.Frmoffense(id)
        f.Show()
        Pump()
        Assert.True(f.txtOffenceDetails.ReadOnly)
        ' Once submitted the report is read-only for the assistant head: no save or delete, only
        ' the editing and punishment buttons.
        Assert.False(f.cmdSave.Enabled OrElse f.cmdDelete.Enabled)
        Assert.True(f.cmdEnableEditing.Visible AndAlso f.cmdPunish.Visible)
        f.Close()
        f.Dispose()
        ' Merely opening the report as the assistant head sets the viewed flag on every pupil row.
        Assert.All(TestHost.Sql("SELECT ofViewedByBD FROM tblOffences_Students WHERE of_st_OffenceID=@p0", id).Rows.Cast(Of DataRow), Sub(r) Assert.True(CBool(r(0))))
    End Sub

    <Fact>
    Public Sub TempSavedOffence_IsDeleted()
        OffenceFixture.Seed()
        Dim id = OffenceFixture.FileOffence("Χρήση κινητού", temp:=True)
        Dim f As New Global.Melvirel.Frmoffense(id)
        f.Show()
        Pump()
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdDelete.PerformClick()
        Pump()
        f.Dispose()
        Assert.Equal(0, TestHost.Sql("SELECT * FROM tblOffences WHERE OffenceID=@p0", id).Rows.Count)
        ' Deleting a temporarily saved report removes its pupil links as well as the report.
        Assert.Equal(0, TestHost.Sql("SELECT * FROM tblOffences_Students WHERE of_st_OffenceID=@p0", id).Rows.Count)
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η διαγραφή ολοκληρώθηκε με επιτυχία"))
    End Sub

    ''' <summary>
    ''' The assistant head re-opens a submitted report for editing: frmConfirmUser asks the
    ''' reporting teacher's and the class teacher's passwords (the head's own is not asked). A wrong
    ''' password leaves the report locked.
    ''' </summary>
    <Fact>
    Public Sub EnableEditing_AsksTheInvolvedTeachersPasswords()
        OffenceFixture.Seed()
        Dim id = OffenceFixture.FileOffence("Αντιγραφή σε διαγώνισμα", temp:=False)
        LogIn(OffenceFixture.BD, OffenceFixture.BDGuid)
        Dim asked As New List(Of String)

        ' The wrong attempt runs first so the report is still locked when the right one is tried.
        For Each attempt In {"wrong", "right"}
            Dim f As New Global.Melvirel.Frmoffense(id)
            f.Show()
            Pump()
            asked.Clear()
            ' The reporter's password is always given first; only the class teacher's differs
            ' between the attempts.
            For Each pwd In {OffenceFixture.ReporterPassword, If(attempt = "right", OffenceFixture.ClassTeacherPassword, "Not-It")}
                ' Copied into a local that the handler lambda captures, one value per queued
                ' handler.
                Dim p = pwd
                FormDriver.OnDialog(Of Global.Melvirel.frmConfirmUser)(
                    Sub(c)
                        asked.Add(c.lblTeacherName.Text)
                        c.txtPassword.Text = p
                        c.cmdConfirm.PerformClick()
                    End Sub)
            Next
            TestHost.Answers.Enqueue(DialogResult.Yes)
            f.cmdEnableEditing.PerformClick()
            Pump()
            ' Both attempts ask the same two teachers in this order and never the logged-in
            ' assistant head.
            Assert.Equal({OffenceFixture.Reporter, OffenceFixture.ClassTeacher}, asked.ToArray())
            Assert.Equal(0, FormDriver.PendingDialogs)
            f.Close()
            f.Dispose()
            If attempt = "wrong" Then
                Assert.Contains(TestHost.Messages, Function(m) m.Contains("δεν έχουν ταυτοποιηθεί"))
                ' After a failed confirmation the report stays submitted (ofSavedTemp false).
                Assert.False(CBool(TestHost.Sql("SELECT ofSavedTemp FROM tblOffences WHERE OffenceID=@p0", id).Rows(0)(0)))
            End If
        Next
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Έχει ενεργοποιηθεί η επεξεργασία της καταγγελίας"))
        ' Enabling editing turns the report back into a temporarily saved one.
        Assert.True(CBool(TestHost.Sql("SELECT ofSavedTemp FROM tblOffences WHERE OffenceID=@p0", id).Rows(0)(0)))
    End Sub

    ''' <summary>The assistant head imposes a two-day suspension on both pupils and records the call to the parents.</summary>
    <Fact>
    Public Sub Punishment_IsImposedAndSubmitted_WithParentContact()
        OffenceFixture.Seed()
        Dim id = OffenceFixture.FileOffence("Βία σε συμμαθητή", temp:=False)
        LogIn(OffenceFixture.BD, OffenceFixture.BDGuid)
        Dim f As New Global.Melvirel.Frmoffense(id)
        f.Show()
        Pump()
        f.cmdPunish.PerformClick()
        Pump()
        Assert.True(f.pnlPunishment.Visible)
        ' Two pupils plus one entry of value 0, which is selected on opening.
        Assert.Equal(3, f.cbPun_Students.Items.Count)
        Assert.Equal(0, CInt(f.cbPun_Students.SelectedValue))

        f.chklbPunishment.SetItemChecked(0, True)
        f.cbPun_PerDay.SelectedItem = "μέρα(ες) αποβολή"
        ' An assistant head may impose up to two days: the list holds 1 and 2.
        Assert.Equal(2, f.cbPun_No.Items.Count)
        ' Index 1 of the two-item list is 2 days.
        f.cbPun_No.SelectedIndex = 1
        f.txtPun_Comments.Text = "Σοβαρό παράπτωμα."
        f.chkContactParents.Checked = True
        f.cbPun_ContactMeans.SelectedIndex = 0
        ' Read before saving: choosing a contact means writes it to both pupil rows at once.
        Dim contact = TestHost.Sql("SELECT ofPun_ContactParents, ofPun_ContactMeans FROM tblOffences_Students WHERE of_st_OffenceID=@p0", id)
        Assert.All(contact.Rows.Cast(Of DataRow), Sub(r) Assert.Equal("Τηλεφωνικώς", r("ofPun_ContactMeans")))

        ' Marked as changed before saving, as the punishment save is tested with pending edits.
        f.is_Dirty = True
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdPun_Save.PerformClick()
        Pump()
        f.Close()
        f.Dispose()

        Dim rows = TestHost.Sql("SELECT * FROM tblOffences_Students WHERE of_st_OffenceID=@p0", id).Rows.Cast(Of DataRow).ToList()
        Assert.Equal(2, rows.Count)
        For Each r In rows
            Assert.Equal("2 μέρες αποβολή", r("ofPun_Punishment"))
            Assert.Equal("Σοβαρό παράπτωμα.", r("ofPun_Comments"))
            Assert.Equal(OffenceFixture.BD, r("ofPun_TeacherBD"))
            Assert.False(CBool(r("ofPun_SavedTemp")))
            Assert.True(CBool(r("ofPun_Punished")))
            Assert.True(CBool(r("ofViewedByBD")))
            Assert.True(CBool(r("ofPun_ContactParents")))
            Assert.Equal("Τηλεφωνικώς", r("ofPun_ContactMeans"))
        Next
    End Sub

    <Fact>
    Public Sub SubmittedOffence_IsPrinted()
        OffenceFixture.Seed()
        Dim id = OffenceFixture.FileOffence("Κάπνισμα στις τουαλέτες", temp:=False)
        Dim f As New Global.Melvirel.Frmoffense(id)
        f.Show()
        Pump()
        Dim since = DateTime.Now
        FormDriver.PrintDialogOK()
        f.cmdPrint.PerformClick()
        Pump()
        ' Mono's printing (libgdiplus) drops text drawn in rectangles lower than its line, so only
        ' the report's details box is looked for in the PDF.
        Dim text = FormDriver.WaitForPdf(since, "Περιγραφή του συμβάντος: Κάπνισμα στις τουαλέτες.")
        f.Close()
        f.Dispose()
        Assert.NotNull(text)
        FormDriver.NoErrors()
    End Sub

    ''' <summary>From the punishment panel the assistant head opens the pupil's history and the assignment of the suspension.</summary>
    <Fact>
    Public Sub PunishmentPanel_OpensHistoryAndAssignment()
        OffenceFixture.Seed()
        Dim id = OffenceFixture.FileOffence("Κατάληψη αίθουσας", temp:=False)
        ' Count index 0 gives one period, the value read back below.
        OffenceFixture.Punish(id, 0, 0)
        Dim f As New Global.Melvirel.Frmoffense(id)
        f.Show()
        Pump()
        f.cmdPunish.PerformClick()
        Pump()
        f.cbPun_Students.SelectedValue = StudentId(6102)
        Pump()
        Assert.Equal("1 περίοδος αποβολή", TestHost.Sql("SELECT ofPun_Punishment FROM tblOffences_Students WHERE of_st_OffenceID=@p0 AND ofStudentID=@p1", id, StudentId(6102)).Rows(0)(0))
        Assert.True(f.chklbPunishment.GetItemChecked(0))
        Assert.Equal("1", f.cbPun_No.Text)
        ' The punishment is already submitted, so it cannot be saved again from the panel.
        Assert.False(f.cmdPun_Save.Enabled)
        Assert.True(f.cmdPun_PunishmentHistory.Visible)

        Dim history As String = Nothing
        FormDriver.OnDialog(Of Global.Melvirel.FrmViewStudentPunishments)(
            Sub(h)
                history = h.lblStudentsName.Text & " | " & h.dgvPunishments.Rows.Count
                h.Close()
            End Sub)
        f.cmdPun_PunishmentHistory.PerformClick()
        Pump()
        ' The history lists this pupil's single punishment.
        Assert.Equal("6102 Βασιλείου Άννα | 1", history)

        Dim assign As String = Nothing
        FormDriver.OnDialog(Of Global.Melvirel.frmOffence_Assign)(
            Sub(a)
                assign = a.lblStudentsName.Text & " | " & CStr(a.dgvPunishments.CurrentRow.Cells("Παιδαγωγικό Μέτρο").Value)
                a.Close()
            End Sub)
        ' The link opens frmOffence_Assign modally for the pupil chosen in the panel; the handler
        ' reads it and closes it.
        FormDriver.ClickLink(f.llblOffence_Assign)
        Pump()
        Assert.Equal("6102 Βασιλείου Άννα | 1 περίοδος αποβολή", assign)
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>A report on pupils whose class has no approved duty opens again (its grid of duties is empty) and its edits are tracked.</summary>
    <Fact>
    Public Sub Offence_OfAClassWithoutDuties_OpensAgain()
        OffenceFixture.Seed()
        Dim id = OffenceFixture.FileOffence("Θόρυβος στο διάδρομο", temp:=True)
        ' The duties are removed after filing, so the report exists but its pupils have no
        ' assistant head or class teacher.
        TestHost.Sql("DELETE FROM tblExtraDuties WHERE dtClass=@p0", OffenceFixture.ClassName)
        ' The in-memory duty table is reloaded, otherwise the form would still see the removed
        ' duties.
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTabletblExtraDuties_()
        Dim f As New Global.Melvirel.Frmoffense(id)
        f.Show()
        Pump()
        Assert.Equal("Θόρυβος στο διάδρομο", f.txtOffenceName.Text)
        Assert.Equal(0, f.dgvStudents.Rows.Count)
        ' The whole Load ran: an edit marks the report as changed.
        f.txtOffenceDetails.Text = "Φώναζαν στο διάλειμμα."
        Assert.True(f.is_Dirty)
        ' Cleared so closing does not stop on the edit just made.
        f.is_Dirty = False
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>
    ''' The punishment panel shows a saved "other" measure that starts with a number, and the contact
    ''' details show a guardian and an emergency contact whose other fields are empty (NULL).
    ''' </summary>
    <Fact>
    Public Sub PunishmentPanel_ShowsOtherMeasure_AndContactsWithEmptyFields()
        OffenceFixture.Seed()
        Dim id = OffenceFixture.FileOffence("Ζημιά σε θρανίο", temp:=False)
        OffenceFixture.Punish(id, 0, 0)
        ' A measure starting with a number that is not a suspension is shown in the "other" text
        ' box.
        TestHost.Sql("UPDATE tblOffences_Students SET ofPun_Punishment=N'2 εργασίες' WHERE of_st_OffenceID=@p0 AND ofStudentID=@p1", id, StudentId(6102))
        TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=N'6101'")
        TestHost.Sql("DELETE FROM tblRegistration_OtherInfo WHERE AM=6101")
        TestHost.Sql("INSERT INTO tblRegistration_Students (AM, LastName, FirstName, GuardianName) VALUES (N'6101', N'Αντωνίου', N'Πέτρος', N'Γεωργίου')")
        ' Two contact rows, one of them with a NULL contact person, so the details must cope with
        ' empty fields.
        TestHost.Sql("INSERT INTO tblRegistration_OtherInfo (AM, ContactPerson) VALUES (6101, N'Παππούς Νίκος'), (6101, NULL)")
        Try
            Dim f As New Global.Melvirel.Frmoffense(id)
            f.Show()
            Pump()
            ' Called directly with the pupil number as text to fill the contact details box.
            f.GetDetails("6101")
            Assert.Contains("Γεωργίου", f.rtbContactDetails.Text)
            Assert.Contains("Παππούς Νίκος", f.rtbContactDetails.Text)
            f.cmdPunish.PerformClick()
            Pump()
            f.cbPun_Students.SelectedValue = StudentId(6102)
            Pump()
            Assert.Equal("2 εργασίες", f.txtPun_Other.Text)
            f.Close()
            f.Dispose()
            FormDriver.NoErrors()
        Finally
            ' The registration rows are removed even when an assertion failed, so later tests do
            ' not see them.
            TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=N'6101'")
            TestHost.Sql("DELETE FROM tblRegistration_OtherInfo WHERE AM=6101")
        End Try
    End Sub
End Class
