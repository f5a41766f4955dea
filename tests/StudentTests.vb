' Drives the pupil and teacher administration form and the portal-access settings form through
' their controls, then checks the results in the tables with direct SQL. Each test seeds the data
' and deletes rows that earlier runs left for its own AM or PMP values. It then reloads before
' opening a form, so the form reads the cleaned tables. Actions go through PerformClick or
' property changes, followed by Application.DoEvents so queued events run before the asserts.
' Prompt answers are queued ahead of time, and shown messages are read back from
' TestHost.Messages.
Imports Xunit
Imports Melvirel

''' <summary>
''' frmStudents (pupils: add, rename, delete, photos; teachers: mobile and e-mail inline) and
''' FrmStudentAccessSettings (what the web portal shows).
''' </summary>
Public Class StudentTests

    ''' <summary>
    ''' Writes a 30 by 40 solid-colour PNG to the given path and returns that path, so a caller can
    ''' create the file inline; later asserts check the stored photo against this fixed size.
    ''' </summary>
    Private Shared Function Png(path As String, color As Drawing.Color) As String
        Using bmp As New Drawing.Bitmap(30, 40)
            Using g = Drawing.Graphics.FromImage(bmp)
                g.Clear(color)
            End Using
            bmp.Save(path, Drawing.Imaging.ImageFormat.Png)
        End Using
        Return path
    End Function

    ''' <summary>
    ''' Makes current the first row whose cell in the named column converts to the given text. First
    ''' throws when no row matches, which fails the test instead of acting on another row.
    ''' </summary>
    Private Shared Sub SelectRow(grid As DataGridView, column As String, value As String)
        Dim row = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(column).Value) = value)
        grid.CurrentCell = row.Cells(column)
    End Sub

    ''' <summary>
    ''' Administration > Students: a pupil is added with no track (also to the registrations),
    ''' renamed and given a new AM, given a photo from a file and has it removed, and is deleted
    ''' with everything that belongs to the pupil.
    ''' </summary>
    <Fact>
    Public Sub Students_AddRenamePhotoAndDelete()
        ' Leftovers for both AM values are removed before Reload, so the add starts with no pupil
        ' under either AM.
        RegistrationHost.Seed()
        For Each am In {8401, 8402}
            ' Choices go first, while the subquery can still find their pupil in Students;
            ' deleting Students first would leave those choice rows unmatched.
            TestHost.Sql("DELETE FROM StudentChoices WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM=@p0)", am)
            TestHost.Sql("DELETE FROM Students WHERE AM=@p0", am)
            TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=@p0", am)
        Next
        RegistrationHost.Reload()
        Dim f As New frmStudents
        f.Show()
        ' DoEvents lets the form's load handling finish before the fields are filled.
        Application.DoEvents()
        f.txtAM.Text = "8401"
        f.txtLastName.Text = "Παναγιώτου"
        f.txtFirstName.Text = "Χρύσω"
        f.cbClass.Text = "Β84"
        ' An empty OMP is the no-track case; the assert below expects an empty string to be
        ' stored.
        f.cbOMP.Text = ""
        f.CmdAdd.PerformClick()
        Application.DoEvents()
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("ο μαθητής προστέθηκε κανονικά."))
        Dim st = TestHost.Sql("SELECT StudentID, LastName, Class, OMP FROM Students WHERE AM=8401").Rows.Cast(Of DataRow).Single()
        Assert.Equal("Β84", st("Class"))
        Assert.Equal("", st("OMP"))
        ' The add also wrote the registration table, checked here by last name under the same AM.
        Assert.Equal("Παναγιώτου", TestHost.Sql("SELECT LastName FROM tblRegistration_Students WHERE AM=8401").Rows(0)(0))
        Assert.Contains(f.DataGridView1.Rows.Cast(Of DataGridViewRow), Function(r) CStr(r.Cells("AM").Value) = "8401")

        ' Typing a known AM loads the pupil for an update; the new AM and name are saved.
        f.txtAM.Text = "8401"
        ' Typing an existing AM switched the add button to its update caption and filled the first
        ' name from the stored row, so the next click is an update.
        Assert.Equal("Ενημέρωση", f.CmdAdd.Text)
        Assert.Equal("Χρύσω", f.txtFirstName.Text)
        f.txtLastName.Text = "Παναγιώτου-Λοΐζου"
        ' txtAM_New carries the replacement AM: after the click no row keeps 8401, and the renamed
        ' pupil is found under 8402.
        f.txtAM_New.Text = "8402"
        f.CmdAdd.PerformClick()
        Application.DoEvents()
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM Students WHERE AM=8401").Rows(0)(0))
        Assert.Equal("Παναγιώτου-Λοΐζου", TestHost.Sql("SELECT LastName FROM Students WHERE AM=8402").Rows(0)(0))

        ' A photo from a file, then removed.
        Dim photo = Png(IO.Path.Combine(IO.Path.GetTempPath(), "8402.png"), Drawing.Color.SteelBlue)
        ' The pupil's row is made current right before the picture buttons are clicked.
        SelectRow(f.DataGridView1, "AM", "8402")
        ' The file path is handed to RegistrationHost before the click, so the file dialog that
        ' the button opens returns this file.
        RegistrationHost.FileDialogPick(photo)
        f.cmdAddPicture.PerformClick()
        Application.DoEvents()
        ' The Photo column holds image bytes; decoding them and getting 30 by 40 shows the PNG was
        ' stored at its own size.
        Dim bytes = CType(TestHost.Sql("SELECT Photo FROM Students WHERE AM=8402").Rows(0)(0), Byte())
        Using img = Drawing.Image.FromStream(New IO.MemoryStream(bytes))
            Assert.Equal(30, img.Width)
            Assert.Equal(40, img.Height)
        End Using
        ' Yes is queued as the answer to the removal's confirmation; afterwards the column must be
        ' NULL.
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdDeletePicture.PerformClick()
        Application.DoEvents()
        Assert.True(IsDBNull(TestHost.Sql("SELECT Photo FROM Students WHERE AM=8402").Rows(0)(0)))
        IO.File.Delete(photo)

        ' Delete: the pupil, its choices and its registration rows.
        Dim id = CInt(TestHost.Sql("SELECT StudentID FROM Students WHERE AM=8402").Rows(0)(0))
        ' The id was read while the row still existed, because the pupil cannot be looked up by AM
        ' after the delete. A choice and a registration row are added so the delete has dependent
        ' rows to remove.
        TestHost.Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, N'ΦΥΣ84')", id)
        TestHost.Sql("INSERT INTO tblRegistration_Students (AM, LastName) VALUES (8402, N'Παναγιώτου-Λοΐζου')")
        SelectRow(f.DataGridView1, "AM", "8402")
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdDelete.PerformClick()
        Application.DoEvents()
        ' After the confirmed delete the checks cover Students, StudentChoices, the registration
        ' table and the grid.
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM Students WHERE AM=8402").Rows(0)(0))
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM StudentChoices WHERE StudentID=@p0", id).Rows(0)(0))
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_Students WHERE AM=8402").Rows(0)(0))
        Assert.DoesNotContain(f.DataGridView1.Rows.Cast(Of DataGridViewRow), Function(r) CStr(r.Cells("AM").Value) = "8402")
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Administration > Students > Teachers lists the teachers with their mobile and e-mails, the
    ''' only columns (with PMP) open to typing; what is typed is saved when the cell is left, and an
    ''' e-mail that is not one is refused with the program's message.
    ''' </summary>
    <Fact>
    Public Sub Teachers_MobileAndEmailTypedInTheGridAreSaved()
        RegistrationHost.Seed()
        ' Known contact values, with an empty second e-mail, are written for the seeded teacher,
        ' so the grid's first contents can be compared exactly.
        TestHost.Sql("UPDATE tblUsers SET TeMobile=N'99840001', userEmail=N'm.ioannou@example.org', YPPANemail=N'' WHERE userPMP=@p0", RegistrationHost.TeacherPMP)
        RegistrationHost.Reload()
        Dim f As New frmStudents
        f.Show()
        Application.DoEvents()
        ' Switching the radio button refills the same grid with teachers; DoEvents lets that
        ' finish before rows are read.
        f.rbTeachers.Checked = True
        Application.DoEvents()
        Dim grid = f.DataGridView1
        Dim row = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("PMP").Value.ToString() = RegistrationHost.TeacherPMP)
        Assert.Equal(RegistrationHost.TeacherFullName, row.Cells("FullName").Value)
        Assert.Equal("99840001", row.Cells("TeMobile").Value)
        Assert.Equal("m.ioannou@example.org", row.Cells("userEmail").Value)
        ' Exactly these four columns, in this order, accept typing; every other column must be
        ' read-only.
        Assert.Equal({"PMP", "TeMobile", "userEmail", "YPPANemail"}, grid.Columns.Cast(Of DataGridViewColumn).Where(Function(c) Not c.ReadOnly).Select(Function(c) c.Name).ToArray())
        Assert.False(f.CmdAdd.Visible)

        ' type opens a cell for editing and puts text in the editing control without committing
        ' it. The commit, which is the save path under test, happens only when a later line moves
        ' CurrentCell away. BeginEdit must return True, proving the cell is editable.
        Dim type = Sub(column As String, text As String)
                       grid.CurrentCell = row.Cells(column)
                       Assert.True(grid.BeginEdit(True))
                       grid.EditingControl.Text = text
                   End Sub
        ' user queries the table again on each call, so every assert sees what was actually
        ' written.
        Dim user = Function() TestHost.Sql("SELECT TeMobile, userEmail, YPPANemail FROM tblUsers WHERE userPMP=@p0", RegistrationHost.TeacherPMP).Rows(0)
        type("TeMobile", "99840002")
        ' Leaving the mobile cell commits it; the value must reach both tblUsers and the in-memory
        ' tblUsers_ copy.
        grid.CurrentCell = row.Cells("userEmail")
        Assert.Equal("99840002", user()("TeMobile"))
        Assert.Equal("99840002", mdCopyTablesToPublicVar.tblUsers_.Select("userPMP='" & RegistrationHost.TeacherPMP & "'")(0)("TeMobile"))

        ' Messages are cleared so that only a message raised by the bad e-mail can match.
        TestHost.Messages.Clear()
        type("userEmail", "m.ioannou-at-example.org")
        ' An address with no at sign is refused when its cell is left: the error message appears
        ' and the stored address keeps its old value.
        grid.CurrentCell = row.Cells("YPPANemail")
        Application.DoEvents()
        Assert.Contains(TestHost.Messages, Function(m) m.StartsWith("Λάθος email"))
        Assert.Equal("m.ioannou@example.org", user()("userEmail"))
        ' The spaces around the address are typed on purpose; the stored value is expected without
        ' them.
        type("userEmail", " maria.ioannou@example.org ")
        ' Opening YPPANemail moves off userEmail, which commits the first edit; moving to PMP then
        ' commits the second.
        type("YPPANemail", "ioannou.m@schools.example")
        grid.CurrentCell = row.Cells("PMP")
        Assert.Equal("maria.ioannou@example.org", user()("userEmail"))
        Assert.Equal("ioannou.m@schools.example", user()("YPPANemail"))
        ' Switching back to pupils must rebuild the grid with pupil columns, StudentID among them.
        f.rbStudents.Checked = True
        Assert.True(grid.Columns.Contains("StudentID"))
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' A pupil stored with no track (OMP null) is loaded by typing its AM; given a new AM, its
    ''' registration follows it.
    ''' </summary>
    <Fact>
    Public Sub Students_APupilWithNoTrackIsLoadedAndGivenANewAMWithItsRegistration()
        RegistrationHost.Seed()
        For Each am In {8405, 8406}
            TestHost.Sql("DELETE FROM Students WHERE AM=@p0", am)
            TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=@p0", am)
        Next
        ' The pupil is inserted without OMP, so that column takes its database default instead of
        ' the empty string the form stores on add.
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (8405, N'Τάλιου', N'Νεφέλη', N'Β84')")
        TestHost.Sql("INSERT INTO tblRegistration_Students (AM, LastName) VALUES (8405, N'Τάλιου')")
        RegistrationHost.Reload()
        Dim f As New frmStudents
        f.Show()
        Application.DoEvents()
        f.txtAM.Text = "8405"
        ' The first name appearing proves that loading by AM copes with that OMP value.
        Assert.Equal("Νεφέλη", f.txtFirstName.Text)
        f.txtAM_New.Text = "8406"
        f.CmdAdd.PerformClick()
        Application.DoEvents()
        ' The AM change must carry the registration row along, so it is found under 8406 with its
        ' last name.
        Assert.Equal("Τάλιου", TestHost.Sql("SELECT LastName FROM tblRegistration_Students WHERE AM=8406").Rows(0)(0))
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' A teacher's PMP typed in the grid is saved for the teacher and the teacher's user alike, so
    ''' the mobile typed next is saved to that user.
    ''' </summary>
    <Fact>
    Public Sub Teachers_APMPTypedInTheGridKeepsTheTeachersUser()
        RegistrationHost.Seed()
        ' Both codes are cleared from Teachers and tblUsers, so the teacher and the user exist
        ' only under the old PMP.
        TestHost.Sql("DELETE FROM Teachers WHERE PMP IN (N'ST8501', N'ST8502')")
        TestHost.Sql("DELETE FROM tblUsers WHERE userPMP IN (N'ST8501', N'ST8502')")
        TestHost.Sql("INSERT INTO Teachers (PMP, FullName) VALUES (N'ST8501', N'Ααρών Άλκηστις')")
        ' The user is tied to the teacher only by userPMP matching the Teachers PMP.
        TestHost.Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved, TeMobile) VALUES (N'st8501', N'Άλκηστις', N'Ααρών', N'ST8501', N'ΦΙΛ', N'x', N'st8501', 2, 1, N'99850001')")
        RegistrationHost.Reload()
        Dim f As New frmStudents
        f.Show()
        Application.DoEvents()
        f.rbTeachers.Checked = True
        Application.DoEvents()
        Dim grid = f.DataGridView1
        Dim row = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("PMP").Value) = "ST8501")
        ' Each triple gives the column to edit, the text to type and the column to move to, and
        ' moving commits the edit. The first pass changes PMP; the second types a mobile on the
        ' same row.
        For Each edit In {({"PMP", "ST8502", "TeMobile"}), ({"TeMobile", "99850002", "userEmail"})}
            grid.CurrentCell = row.Cells(edit(0))
            Assert.True(grid.BeginEdit(True))
            grid.EditingControl.Text = edit(1)
            grid.CurrentCell = row.Cells(edit(2))
        Next
        ' The mobile is found under the new PMP in tblUsers, so the PMP change reached the user
        ' row as well as the teacher.
        Assert.Equal("99850002", TestHost.Sql("SELECT TeMobile FROM tblUsers WHERE userPMP=N'ST8502'").Rows(0)(0))
        f.Close()
        f.Dispose()
        ' Rows under the new PMP are removed here, because the setup clears only these two codes.
        TestHost.Sql("DELETE FROM Teachers WHERE PMP=N'ST8502'")
        TestHost.Sql("DELETE FROM tblUsers WHERE userPMP=N'ST8502'")
    End Sub

    ''' <summary>
    ''' FrmStudentAccessSettings writes each switch as it changes: absences and how many weeks
    ''' back, exams, offences, test grades and the club-choice window; opened again it shows them.
    ''' </summary>
    <Fact>
    Public Sub AccessSettings_EachSwitchIsSavedAndShownAgain()
        RegistrationHost.Seed()
        ' With the table emptied, the count of one after opening shows that the form creates
        ' exactly one settings row.
        TestHost.Sql("DELETE FROM tblStudentUsers_Settings")
        Dim f As New FrmStudentAccessSettings
        f.Show()
        Application.DoEvents()
        Assert.Equal(1, TestHost.Sql("SELECT COUNT(*) FROM tblStudentUsers_Settings").Rows(0)(0))
        ' The weeks box stays disabled while absence access is off, and ticking the box enables
        ' it.
        Assert.False(f.cbViewAbsenceFor.Enabled)
        f.chkAllowAccessToAbsence.Checked = True
        Assert.True(f.cbViewAbsenceFor.Enabled)
        ' Each change is written as it happens; nothing is saved explicitly before Close.
        f.cbViewAbsenceFor.SelectedItem = "8"
        f.chkAllowAccessToExamsStudents.Checked = True
        f.chkAllowAccessToOffencesStudents.Checked = True
        f.chkAllowAccessToTestGradesStudent.Checked = True
        ' Both club dates are set before that switch is ticked, and the stored values keep the
        ' time of day down to the minute.
        f.dtpAllowClubsFrom_Date.Value = New Date(2027, 1, 11, 8, 0, 0)
        f.dtpAllowClubsTo_Date.Value = New Date(2027, 1, 15, 14, 30, 0)
        f.chkAllowAccessToClubs.Checked = True
        f.Close()
        f.Dispose()

        ' Read straight from the table after the form is gone, so every value came from the change
        ' handlers. AllowAccessToExamsTeachers was never touched and stays 0.
        Dim s = TestHost.Sql("SELECT * FROM tblStudentUsers_Settings").Rows(0)
        Assert.Equal(1, CInt(s("AllowAccessToAbsence")))
        Assert.Equal(8, CInt(s("ViewAbsenceFor")))
        Assert.Equal(1, CInt(s("AllowAccessToExamsStudents")))
        Assert.Equal(0, CInt(s("AllowAccessToExamsTeachers")))
        Assert.Equal(1, CInt(s("AllowAccessToOffencesStudents")))
        Assert.Equal(1, CInt(s("AllowAccessToTestGradesStudent")))
        Assert.Equal(1, CInt(s("AllowAccessToClubs")))
        Assert.Equal(New Date(2027, 1, 11, 8, 0, 0), CDate(s("AllowClubsFrom_Date")))
        Assert.Equal(New Date(2027, 1, 15, 14, 30, 0), CDate(s("AllowClubsTo_Date")))

        ' A second instance must load the stored row into its controls.
        Dim g As New FrmStudentAccessSettings
        g.Show()
        Application.DoEvents()
        Assert.True(g.chkAllowAccessToAbsence.Checked)
        Assert.Equal("8", g.cbViewAbsenceFor.Text)
        Assert.True(g.chkAllowAccessToClubs.Checked)
        Assert.Equal(New Date(2027, 1, 11), g.dtpAllowClubsFrom_Date.Value.Date)
        ' Unticking on the reopened form disables the weeks box and writes 0 at once, which is
        ' checked after the close.
        g.chkAllowAccessToAbsence.Checked = False
        Assert.False(g.cbViewAbsenceFor.Enabled)
        g.Close()
        g.Dispose()
        Assert.Equal(0, CInt(TestHost.Sql("SELECT AllowAccessToAbsence FROM tblStudentUsers_Settings").Rows(0)(0)))
    End Sub

    ''' <summary>
    ''' Photos in bulk from a folder: a file named after a pupil's AM becomes that pupil's photo,
    ''' and "default" goes to every pupil left without one.
    ''' </summary>
    <Fact>
    Public Sub Students_PhotosInBulkFromAFolder()
        RegistrationHost.Seed()
        TestHost.Sql("DELETE FROM Students WHERE AM IN (8403, 8404)")
        ' Two pupils with an empty OMP and no photo, so the folder is their only source of photos.
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class, OMP) VALUES (8403, N'Ρούσου', N'Άννα', N'Β84', N''), (8404, N'Σοφοκλέους', N'Λία', N'Β84', N'')")
        RegistrationHost.Reload()
        ' The folder name is unique per run, so files from another run cannot be loaded.
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "photos-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        ' Png makes 8403.png 30 pixels wide and default.png is 12, so the width shows which file
        ' each pupil got.
        Png(IO.Path.Combine(folder, "8403.png"), Drawing.Color.SteelBlue)
        Using bmp As New Drawing.Bitmap(12, 12)
            bmp.Save(IO.Path.Combine(folder, "default.png"), Drawing.Imaging.ImageFormat.Png)
        End Using
        ' Finally removes the folder even when an assert fails.
        Try
            Dim f As New frmStudents
            f.Show()
            Application.DoEvents()
            SelectRow(f.DataGridView1, "AM", "8403")
            TestHost.Answers.Enqueue(DialogResult.Yes)
            ' The folder dialog is recognised by the type name of its WinForms dialog window. Its
            ' FolderBrowserDialog is reached through the non-public owner field, given the folder,
            ' and confirmed through the non-public okButton. If either field is absent, GetField
            ' returns Nothing and the handler throws.
            RegistrationHost.WhenShown(Function(d) d.GetType().FullName = "System.Windows.Forms.CommonDialog+DialogForm",
                                       Sub(d)
                                           Dim dlg = CType(d.GetType().GetField("owner", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(d), FolderBrowserDialog)
                                           dlg.SelectedPath = folder
                                           CType(GetType(FolderBrowserDialog).GetField("okButton", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(dlg), Button).PerformClick()
                                       End Sub)
            f.cmdAddPictureBulk.PerformClick()
            Application.DoEvents()
            Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η φόρτωση των φωτογραφιών ολοκληρώθηκε με επιτυχία"))
            ' Each pair is an AM and the expected width: 8403 had its own file (30), and 8404 had
            ' none, so it got default (12).
            For Each p In {({"8403", "30"}), ({"8404", "12"})}
                Dim bytes = CType(TestHost.Sql("SELECT Photo FROM Students WHERE AM=@p0", CInt(p(0))).Rows(0)(0), Byte())
                Using img = Drawing.Image.FromStream(New IO.MemoryStream(bytes))
                    Assert.Equal(CInt(p(1)), img.Width)
                End Using
            Next

            ' All photos deleted.
            TestHost.Answers.Enqueue(DialogResult.Yes)
            ' The check counts the whole table, so deleting all photos must clear every pupil, not
            ' only these two.
            f.cmdDeletePictureAll.PerformClick()
            Application.DoEvents()
            Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM Students WHERE Photo IS NOT NULL").Rows(0)(0))
            f.Close()
            f.Dispose()
        Finally
            ' The folder is deleted recursively along with both PNGs.
            IO.Directory.Delete(folder, True)
        End Try
    End Sub
End Class
