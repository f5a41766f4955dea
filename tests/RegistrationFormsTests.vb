' The tests drive the dialogs that frmRegistration_RegisterStudent opens. A callback is registered
' with RegistrationHost.WhenShown for the dialog type, and then the menu item that shows the
' dialog is clicked. Inside the callback the test reads labels and grids, types search text and
' runs private handlers by name through CallPrivate, and what it sees is kept in variables checked
' after the click returns. Results are then checked in the form's own fields or in the database
' through TestHost.Sql. The print tests set print settings under a name through
' RegistrationHost.PrintSettings, accept the print dialog ahead of time and count the pages of the
' PDF found by that name. Each test restores settings and removes shared rows in Finally.
Imports Xunit
Imports Melvirel

''' <summary>
''' The dialogs frmRegistration_RegisterStudent opens from its Settings menu (totals, exclusions,
''' options) and the card print for a whole class from the dynamic print menu.
''' </summary>
Public Class RegistrationFormsTests

    ''' <summary>
    ''' Clears the AM in all three registration tables, then inserts a pupil of the given sex and a
    ''' registration of the given class and school year. The receipt is "Τ" &amp; AM and the track
    ''' (OMP) is Γενική. Returns the new identity value.
    ''' </summary>
    Private Shared Function SeedStudent(am As Integer, sex As String, lastName As String, [class] As String, schoolYear As String) As Integer
        TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=@p0", am)
        TestHost.Sql("DELETE FROM tblRegistration_Registration WHERE AM=@p0", am)
        TestHost.Sql("DELETE FROM tblRegistration_OtherInfo WHERE AM=@p0", am)
        TestHost.Sql("INSERT INTO tblRegistration_Students (AM, ID, Sex, LastName, FirstName, FatherName, MotherName, BirthPlace, DateOfBirth, HomeAddress, PostalCode, TownVillage, F_MobPhone, M_MobPhone, StMobNo, DefaultTel, OMP, OriginatingSchool, Passport) " &
                     "VALUES (@p0, N'', @p1, @p2, N'Μαθητής', N'Πατέρας', N'Μητέρα', N'Λευκωσία', '2012/01/02', N'Οδός 1', N'1010', N'Λευκωσία', N'99000000', N'', N'', 2, N'Γενική', N'', N'')", am, sex, lastName)
        TestHost.Sql("INSERT INTO tblRegistration_Registration (AM, Class, Segment, SchoolYear, RegistrationNumber, SchoolOfOrigin, Promoted, Katetaxthi, TransferSubjects, Comments, ReceiptNo, RegDate, Registrant, reSchoolYear, reSegment, reRegDate, reRegistrant, reReceiptNo, ExcursionReceiptNo, ExcursionreReceiptNo, OMP, FinalGrade, Stasimos, reOMP) " &
                     "VALUES (@p0, @p1, N'', @p2, @p0, N'', 1, 0, N'', N'', @p3, '2026/09/01', N'Ιωάννου Μαρία', N'', N'', '1900/01/01', N'', N'', N'', N'', N'Γενική', 0, 0, N'')", am, [class], schoolYear, "Τ" & am)
        Return CInt(TestHost.Sql("SELECT tblRegistration_StudentsID FROM tblRegistration_Students WHERE AM=@p0", am).Rows(0)(0))
    End Function

    ''' <summary>
    ''' Reads the counts from the Totals dialog into a dictionary; CInt throws if a label does not
    ''' hold a number. When a row of the class-A list has pickAM, that pupil is opened through the
    ''' dialog's private double-click handler; otherwise the dialog is just closed.
    ''' </summary>
    Private Shared Function Totals(f As frmRegistration_RegisterStudent, Optional pickAM As Integer = 0) As Dictionary(Of String, Integer)
        Dim seen As New Dictionary(Of String, Integer)
        RegistrationHost.WhenShown(Of frmRegistration_Totals)(
            Sub(t)
                seen("Boys") = CInt(t.lblBoys.Text)
                seen("Girls") = CInt(t.lblGirls.Text)
                seen("Total") = CInt(t.lblTotal.Text)
                seen("ATotal") = CInt(t.lblATotal.Text)
                seen("AGirls") = CInt(t.lblAGirls.Text)
                seen("BTotal") = CInt(t.lblBTotal.Text)
                seen("BNoReg") = CInt(t.lblBNoReg.Text)
                ' The row count of the list is kept as a number so the test can compare list
                ' lengths before and after seeding.
                seen("AList") = t.dgvStudents.Rows.Count
                Dim row = t.dgvStudents.Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(r) CInt(r.Cells("AM").Value) = pickAM)
                If row Is Nothing Then
                    t.Close()
                Else
                    ' The row is made current first, as the grid would after a real double-click,
                    ' before the handler runs.
                    t.dgvStudents.CurrentCell = row.Cells("AM")
                    CallPrivate(t, "DgvStudents_CellDoubleClick", t.dgvStudents, New DataGridViewCellEventArgs(row.Cells("AM").ColumnIndex, row.Index))
                End If
            End Sub)
        ' The callback runs when the dialog shows, so seen is only filled after this click.
        f.mnuSettings_Totals.PerformClick()
        Application.DoEvents()
        Return seen
    End Function

    ''' <summary>
    ''' Settings > Totals counts this year's registrations by sex and class, and lists class A; a
    ''' double-click on a pupil opens the pupil in the registration form. A class-A pupil of last
    ''' year without a class-B registration this year counts as not re-registered.
    ''' </summary>
    <Fact>
    Public Sub Totals_CountsThisYearsRegistrationsAndOpensThePickedStudent()
        RegistrationHost.Seed()
        ' Removing the AMs before the first reading keeps them out of the baseline, so the
        ' differences below count exactly the four seeded pupils.
        For Each am In {8301, 8302, 8303, 8304}
            TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=@p0", am)
            TestHost.Sql("DELETE FROM tblRegistration_Registration WHERE AM=@p0", am)
        Next
        Dim f As New frmRegistration_RegisterStudent
        f.Show()
        Application.DoEvents()
        ' Totals are compared as differences from this reading, so other pupils in the database do
        ' not matter.
        Dim before = Totals(f)

        Dim girl = SeedStudent(8301, "Θ", "Αθανασίου", "Α", RegistrationHost.SchoolYear())
        SeedStudent(8302, "Α", "Βασιλείου", "Α", RegistrationHost.SchoolYear())
        SeedStudent(8303, "Α", "Γαβριήλ", "Β", RegistrationHost.SchoolYear())
        ' Seeded pupils: 8301 girl (Θ) in Α, 8302 boy (Α) in Α, 8303 boy in Β, all this year, and
        ' 8304 girl in Α last year. That gives boys +2, girls +1, total +3, A +2, A girls +1 and B
        ' +1. 8304, in class A last year with no class-B registration, adds 1 to the not
        ' re-registered count.
        SeedStudent(8304, "Θ", "Δημητρίου", "Α", RegistrationHost.SchoolYear(-1))
        Dim after = Totals(f, 8301)
        Assert.Equal(before("Boys") + 2, after("Boys"))
        Assert.Equal(before("Girls") + 1, after("Girls"))
        Assert.Equal(before("Total") + 3, after("Total"))
        Assert.Equal(before("ATotal") + 2, after("ATotal"))
        Assert.Equal(before("AGirls") + 1, after("AGirls"))
        Assert.Equal(before("BTotal") + 1, after("BTotal"))
        Assert.Equal(before("BNoReg") + 1, after("BNoReg"))
        Assert.Equal(before("AList") + 2, after("AList"))

        ' The double-click on 8301 loaded that pupil into f.
        Assert.Equal(girl, f._StudentID)
        Assert.Equal("Αθανασίου", f.txtLastName.Text)
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Settings > Exclude: a double-click marks a pupil of an earlier year as a special case
    ''' (Exclude), which File > Open then refuses to open; a double-click in the excluded list
    ''' clears the mark.
    ''' </summary>
    <Fact>
    Public Sub Exclude_MarksAndClearsASpecialCase()
        RegistrationHost.Seed()
        Dim id = SeedStudent(8305, "Α", "Ευσταθίου", "Β", RegistrationHost.SchoolYear(-1))
        Dim f As New frmRegistration_RegisterStudent
        f.Show()
        Application.DoEvents()
        RegistrationHost.WhenShown(Of frmRegistration_Exclude)(
            Sub(x)
                ' The search on the unique last name leaves the pupil as the only match, so row 0
                ' is the one marked.
                x.txtSearch.Text = "Ευσταθίου"
                x.dgvOpen.CurrentCell = x.dgvOpen.Rows(0).Cells("AM")
                CallPrivate(x, "dgvOpen_CellDoubleClick", x.dgvOpen, New DataGridViewCellEventArgs(1, 0))
                ' Marking moves the pupil into the excluded list of the same dialog.
                Assert.Contains(x.dgvExcluded.Rows.Cast(Of DataGridViewRow), Function(r) CInt(r.Cells("AM").Value) = 8305)
                x.Close()
            End Sub)
        f.mnuSettings_Exclude.PerformClick()
        Application.DoEvents()
        Assert.True(CBool(TestHost.Sql("SELECT Exclude FROM tblRegistration_Students WHERE AM=8305").Rows(0)(0)))

        ' File > Open shows the pupil but will not open it.
        TestHost.Messages.Clear()
        RegistrationHost.WhenShown(Of frmRegistration_OpenStudent)(
            Sub(o)
                o.txtSearch.Text = "Ευσταθίου"
                o.dgvOpen.CurrentCell = o.dgvOpen.Rows(0).Cells("AM")
                ' Sender and arguments are Nothing, so the choice rests on the CurrentCell set
                ' above.
                CallPrivate(o, "DgvOpen_CellDoubleClick", Nothing, Nothing)
                o.Close()
            End Sub)
        f.mnuFile_Open.PerformClick()
        Application.DoEvents()
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η εγγραφή του μαθητή έχει ιδιαιτερότητα."))
        ' The refusal leaves f without the excluded pupil loaded.
        Assert.NotEqual(id, f._StudentID)

        RegistrationHost.WhenShown(Of frmRegistration_Exclude)(
            Sub(x)
                ' Found by AM rather than by position, since other pupils may already be excluded.
                Dim row = x.dgvExcluded.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("AM").Value) = 8305)
                x.dgvExcluded.CurrentCell = row.Cells("AM")
                CallPrivate(x, "dgvExcluded_CellDoubleClick", x.dgvExcluded, New DataGridViewCellEventArgs(1, row.Index))
                x.Close()
            End Sub)
        f.mnuSettings_Exclude.PerformClick()
        Application.DoEvents()
        Assert.False(CBool(TestHost.Sql("SELECT Exclude FROM tblRegistration_Students WHERE AM=8305").Rows(0)(0)))
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>Settings > Exclude: a double-click on a column header (to size the column) marks no pupil.</summary>
    <Fact>
    Public Sub Exclude_HeaderDoubleClickMarksNoPupil()
        RegistrationHost.Seed()
        SeedStudent(8306, "Α", "Ηλιάδη", "Β", RegistrationHost.SchoolYear(-1))
        Dim f As New frmRegistration_RegisterStudent
        f.Show()
        Application.DoEvents()
        Dim clicked = False
        RegistrationHost.WhenShown(Of frmRegistration_Exclude)(
            Sub(x)
                x.txtSearch.Text = "Ηλιάδη"
                x.dgvOpen.CurrentCell = x.dgvOpen.Rows(0).Cells("AM")
                ' Row index -1 is the column header row of a DataGridView.
                CallPrivate(x, "dgvOpen_CellDoubleClick", x.dgvOpen, New DataGridViewCellEventArgs(1, -1))
                ' Proves the callback ran, so the unmarked Exclude checked below is not a test
                ' that passed without doing anything.
                clicked = True
                x.Close()
            End Sub)
        f.mnuSettings_Exclude.PerformClick()
        Application.DoEvents()
        Assert.True(clicked)
        Assert.False(CBool(TestHost.Sql("SELECT Exclude FROM tblRegistration_Students WHERE AM=8306").Rows(0)(0)))
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Settings > Options opens the general settings on the registration page only (TabPage8);
    ''' what is saved there changes the registration form: «Ειδικότητα» instead of
    ''' «ΟΜΠ/Κατεύθυνση» and the parents' receipt boxes.
    ''' </summary>
    <Fact>
    Public Sub Options_RegistrationPageSavesTheSettingsTheFormUses()
        RegistrationHost.Seed()
        ' The current settings are kept to be written back in Finally, since other tests share the
        ' Settings row.
        Dim saved = TestHost.Sql("SELECT OMP, ParentReceipt, CardToPrint FROM Settings").Rows(0)
        Try
            ' All settings off, with card 3, so the saved change is visible.
            TestHost.Sql("UPDATE Settings SET OMP=0, ParentReceipt=0, CardToPrint=3")
            Dim f As New frmRegistration_RegisterStudent
            f.Show()
            Application.DoEvents()
            Assert.Equal("ΟΜΠ/Κατεύθυνση:", f.Label41.Text)
            ' The receipt box sits on TabPage4. Control.Visible reads False while its tab is not
            ' shown, so the tab is selected before the check.
            f.TabControl1.SelectedTab = f.TabPage4
            Assert.False(f.txtParentReceiptNo.Visible)
            Dim pages As New List(Of String)
            RegistrationHost.WhenShown(Of FrmGeneralSettings)(
                Sub(s)
                    pages.AddRange(s.TabControl1.TabPages.Cast(Of TabPage).Select(Function(p) p.Name))
                    ' CardToPrint 3 is shown as this text in the combo box.
                    Assert.Equal("3 - Λυκείου (περιορισμένο)", s.cbCardToPrint.Text)
                    s.chkOMP.Checked = True
                    s.chkParentReceipt.Checked = True
                    s.cmdSave.PerformClick()
                End Sub)
            f.mnuSettings_Options.PerformClick()
            Application.DoEvents()
            ' The dialog opened from the registration form has only the registration page.
            Assert.Equal({"TabPage8"}, pages)
            Dim row = TestHost.Sql("SELECT OMP, ParentReceipt, CardToPrint FROM Settings").Rows(0)
            Assert.True(CBool(row("OMP")))
            Assert.True(CBool(row("ParentReceipt")))
            ' Saving the two check boxes leaves the card choice as it was.
            Assert.Equal(3, CInt(row("CardToPrint")))
            f.Close()
            f.Dispose()

            ' A freshly opened form must read the saved settings: a different label and a visible
            ' receipt box.
            Dim g As New frmRegistration_RegisterStudent
            g.Show()
            Application.DoEvents()
            Assert.Equal("Ειδικότητα:", g.Label41.Text)
            g.TabControl1.SelectedTab = g.TabPage4
            Assert.True(g.txtParentReceiptNo.Visible)
            g.Close()
            g.Dispose()
        Finally
            ' Restored even when an assertion fails.
            TestHost.Sql("UPDATE Settings SET OMP=@p0, ParentReceipt=@p1, CardToPrint=@p2", saved("OMP"), saved("ParentReceipt"), saved("CardToPrint"))
        End Try
    End Sub

    ''' <summary>
    ''' File > Print students > of a class: the cards of every pupil of the class (Students.Class)
    ''' go to the printer in one job, one card after the other.
    ''' </summary>
    <Fact>
    Public Sub PrintClass_PrintsTheCardsOfEveryPupilOfTheClass()
        RegistrationHost.Seed()
        ' The returned action undoes the print settings in Finally.
        Dim restore = RegistrationHost.PrintSettings("Λύκειο8306")
        Try
            Dim r As New frmRegistration_RegisterStudent
            r.Show()
            Application.DoEvents()
            For Each p In {({"8306", "Ζήνωνος"}), ({"8307", "Ηροδότου"})}
                TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=@p0", p(0))
                TestHost.Sql("DELETE FROM tblRegistration_Registration WHERE AM=@p0", p(0))
                TestHost.Sql("DELETE FROM tblRegistration_OtherInfo WHERE AM=@p0", p(0))
                ' Each pupil is entered and saved through the form, so the registration rows are
                ' written the way the program writes them.
                RegistrationHost.FillNewStudent(r, p(0), p(1))
                r.mnuFile_Save.PerformClick()
            Next
            r.Close()
            r.Dispose()
            TestHost.Sql("DELETE FROM Students WHERE AM IN (8306, 8307)")
            ' Both pupils are put in class Γ83 of the Students table, the class the print menu
            ' lists.
            TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (8306, N'Ζήνωνος', N'Μαθητής', N'Γ83'), (8307, N'Ηροδότου', N'Μαθητής', N'Γ83')")
            ' Done before opening the form that builds the print menu.
            RegistrationHost.Reload()
            ' A card takes 6 pages when any custom field is enabled and 4 otherwise, so two pupils
            ' give 12 or 8 pages.
            Dim perCard = If(CInt(TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_CustomFields WHERE CustomFieldEnabled=1").Rows(0)(0)) > 0, 6, 4)

            Dim f As New frmRegistration_RegisterStudent
            f.Show()
            Application.DoEvents()
            Dim print = f.mnuFile.DropDownItems.OfType(Of ToolStripMenuItem).Single(Function(m) m.Text = "Εκτύπωση μαθητών")
            Dim byClass = print.DropDownItems.OfType(Of ToolStripMenuItem).Single(Function(m) m.Text = "Εκτύπωση μαθητών Τμήματος")
            Dim since = DateTime.Now
            ' Set before the click so the print dialog is accepted without a user.
            RegistrationHost.PrintDialogOK()
            byClass.DropDownItems.OfType(Of ToolStripMenuItem).Single(Function(m) m.Text = "Γ83").PerformClick()
            Application.DoEvents()
            Dim pdf = RegistrationHost.WaitForPdf(since, "Λύκειο8306")
            Assert.NotNull(pdf)
            ' Two cards in one job: twice the pages of one card.
            Assert.Equal(2 * perCard, RegistrationHost.PdfPages(pdf))
            f.Close()
            f.Dispose()
        Finally
            TestHost.Sql("DELETE FROM Students WHERE AM IN (8306, 8307)")
            restore()
        End Try
    End Sub
    ''' <summary>
    ''' File > Print students > of a co-teaching group: the cards of the pupils who have the group
    ''' among their choices (StudentChoices), whatever their class, in one job.
    ''' </summary>
    <Fact>
    Public Sub PrintSynd_PrintsTheCardsOfThePupilsOfTheGroup()
        RegistrationHost.Seed()
        Dim restore = RegistrationHost.PrintSettings("Λύκειο8321")
        Try
            Dim r As New frmRegistration_RegisterStudent
            r.Show()
            Application.DoEvents()
            For Each p In {({"8321", "Θεμιστοκλέους"}), ({"8322", "Ιωσήφ"}), ({"8323", "Κλεάνθους"})}
                ' SeedStudent clears all three registration tables for the AM. The next two
                ' deletes then drop the rows it inserted, so FillNewStudent starts from nothing.
                SeedStudent(CInt(p(0)), "Α", p(1), "Β", RegistrationHost.SchoolYear())
                TestHost.Sql("DELETE FROM tblRegistration_Students WHERE AM=@p0", p(0))
                TestHost.Sql("DELETE FROM tblRegistration_Registration WHERE AM=@p0", p(0))
                RegistrationHost.FillNewStudent(r, p(0), p(1))
                r.mnuFile_Save.PerformClick()
            Next
            r.Close()
            r.Dispose()
            TestHost.Sql("DELETE FROM StudentChoices WHERE Choice=N'Γ84_ΦΥΣ'")
            TestHost.Sql("DELETE FROM Students WHERE AM IN (8321, 8322, 8323)")
            ' 8321 and 8323 are in Γ84 and 8322 is in Γ85.
            TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (8321, N'Θεμιστοκλέους', N'Μαθητής', N'Γ84'), (8322, N'Ιωσήφ', N'Μαθητής', N'Γ85'), (8323, N'Κλεάνθους', N'Μαθητής', N'Γ84')")
            ' Only 8321 and 8322 get the group, so the expected two cards show the selection goes
            ' by choice and not by class. 8323 shares a class with 8321 but is not in the group.
            TestHost.Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, N'Γ84_ΦΥΣ' FROM Students WHERE AM IN (8321, 8322)")
            RegistrationHost.Reload()
            Dim perCard = If(CInt(TestHost.Sql("SELECT COUNT(*) FROM tblRegistration_CustomFields WHERE CustomFieldEnabled=1").Rows(0)(0)) > 0, 6, 4)

            Dim f As New frmRegistration_RegisterStudent
            f.Show()
            Application.DoEvents()
            Dim print = f.mnuFile.DropDownItems.OfType(Of ToolStripMenuItem).Single(Function(m) m.Text = "Εκτύπωση μαθητών")
            Dim bySynd = print.DropDownItems.OfType(Of ToolStripMenuItem).Single(Function(m) m.Text = "Εκτύπωση μαθητών Συνδιδασκαλίας")
            Dim since = DateTime.Now
            RegistrationHost.PrintDialogOK()
            bySynd.DropDownItems.OfType(Of ToolStripMenuItem).Single(Function(m) m.Text = "Γ84_ΦΥΣ").PerformClick()
            Application.DoEvents()
            Dim pdf = RegistrationHost.WaitForPdf(since, "Λύκειο8321")
            Assert.NotNull(pdf)
            Assert.Equal(2 * perCard, RegistrationHost.PdfPages(pdf))
            f.Close()
            f.Dispose()
        Finally
            TestHost.Sql("DELETE FROM StudentChoices WHERE Choice=N'Γ84_ΦΥΣ'")
            TestHost.Sql("DELETE FROM Students WHERE AM IN (8321, 8322, 8323)")
            restore()
        End Try
    End Sub

    ''' <summary>
    ''' File > Print registration only: the registration page of the card (and the custom-fields
    ''' page after it when custom fields are on) of the stored pupil; an unsaved record is refused
    ''' with the program's message and nothing is printed.
    ''' </summary>
    <Fact>
    Public Sub PrintOnlyReg_PrintsTheRegistrationPage()
        RegistrationHost.Seed()
        Dim restore = RegistrationHost.PrintSettings("Λύκειο8325")
        Try
            Dim id = SeedStudent(8325, "Θ", "Λαμπριανού", "Β", RegistrationHost.SchoolYear())
            ' A custom field on: the registration page is followed by a second page.
            TestHost.Sql("DELETE FROM tblRegistration_CustomFields WHERE CustomFieldCode=83")
            ' An enabled custom field adds the custom-fields page after the registration page.
            TestHost.Sql("INSERT INTO tblRegistration_CustomFields (CustomFieldCode, CustomFieldLongText, CustomFieldOrder, CustomFieldType, CustomFieldEnabled) VALUES (83, N'Συμμετοχή στη χορωδία', 1, 1, 1)")
            Dim f As New frmRegistration_RegisterStudent With {._StudentID = id}
            f.Show()
            Application.DoEvents()
            Assert.Equal("Λαμπριανού", f.txtLastName.Text)
            Dim since = DateTime.Now
            RegistrationHost.PrintDialogOK()
            f.mnuFile_PrintOnlyReg.PerformClick()
            Application.DoEvents()
            ' libgdiplus loses the text of this page (drawn in layout rectangles), so the job is
            ' told by its two pages without text.
            Dim pdf = RegistrationHost.WaitForPdf(since, Function(file) RegistrationHost.PdfPages(file) = 2 AndAlso RegistrationHost.PdfText(file).Trim(ChrW(12), " "c, ChrW(10)) = "")
            Assert.NotNull(pdf)

            TestHost.Messages.Clear()
            ' New leaves the form without a stored pupil, so the second print must be refused with
            ' the message.
            f.mnuFileNew.PerformClick()
            f.mnuFile_PrintOnlyReg.PerformClick()
            Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η εγγραφή δεν είναι αποθηκευμένη. Η εκτύπωση δεν μπορεί να προχωρήσει."))
            f.Close()
            f.Dispose()
        Finally
            TestHost.Sql("DELETE FROM tblRegistration_CustomFields WHERE CustomFieldCode=83")
            restore()
        End Try
    End Sub

    ''' <summary>
    ''' The keys of File > Open: Down and Up move along the list, Enter opens the pupil chosen,
    ''' Escape closes the list and leaves the form as it was.
    ''' </summary>
    <Fact>
    Public Sub OpenStudent_KeysMoveOpenAndClose()
        RegistrationHost.Seed()
        SeedStudent(8331, "Α", "Μαρκίδης", "Β", RegistrationHost.SchoolYear(-1))
        Dim second = SeedStudent(8332, "Α", "Νεοφύτου", "Β", RegistrationHost.SchoolYear(-1))
        Dim f As New frmRegistration_RegisterStudent
        f.Show()
        Application.DoEvents()
        ' Sends a key straight to the dialog's private KeyDown handler.
        Dim key = Sub(o As frmRegistration_OpenStudent, k As Keys) CallPrivate(o, "FrmRegistration_OpenStudent_KeyDown", o, New KeyEventArgs(k))
        Dim rows As New List(Of Integer)
        RegistrationHost.WhenShown(Of frmRegistration_OpenStudent)(
            Sub(o)
                ' Both seeded AMs, 8331 and 8332, contain 833.
                o.txtSearch.Text = "833"
                key(o, Keys.Down)
                rows.Add(o.dgvOpen.CurrentRow.Index)
                key(o, Keys.Down)
                rows.Add(o.dgvOpen.CurrentRow.Index)
                key(o, Keys.Up)
                rows.Add(o.dgvOpen.CurrentRow.Index)
                key(o, Keys.Down)
                key(o, Keys.Enter)
            End Sub)
        f.mnuFile_Open.PerformClick()
        Application.DoEvents()
        ' The first Down goes to row 1. The second stays at row 1 because it is the last row; the
        ' list does not wrap. Up returns to row 0. The final Down selects row 1, Νεοφύτου, which
        ' Enter opens.
        Assert.Equal({1, 1, 0}, rows.ToArray())
        Assert.Equal(second, f._StudentID)
        Assert.Equal("Νεοφύτου", f.txtLastName.Text)

        RegistrationHost.WhenShown(Of frmRegistration_OpenStudent)(
            Sub(o)
                o.txtSearch.Text = "833"
                key(o, Keys.Up)
                ' Escape after moving must leave f on the pupil opened before.
                key(o, Keys.Escape)
            End Sub)
        f.mnuFile_Open.PerformClick()
        Application.DoEvents()
        Assert.Equal(second, f._StudentID)
        Assert.Equal("Νεοφύτου", f.txtLastName.Text)
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' In Settings > Totals a line of the class-A track table (track and sex, or the track's
    ''' total) lists this year's class-A pupils of that track.
    ''' </summary>
    <Fact>
    Public Sub Totals_TrackLineListsItsPupils()
        RegistrationHost.Seed()
        SeedStudent(8341, "Θ", "Ξενοφώντος", "Α", RegistrationHost.SchoolYear())
        SeedStudent(8342, "Α", "Ορφανίδης", "Α", RegistrationHost.SchoolYear())
        SeedStudent(8343, "Α", "Παντελή", "Α", RegistrationHost.SchoolYear(-1))
        ' All three get the same track, but 8343 is registered last year and must not be listed.
        TestHost.Sql("UPDATE tblRegistration_Registration SET OMP=N'Τεχνική834' WHERE AM IN (8341, 8342, 8343)")
        Dim f As New frmRegistration_RegisterStudent
        f.Show()
        Application.DoEvents()
        Dim lists As New Dictionary(Of String, Integer())
        RegistrationHost.WhenShown(Of frmRegistration_Totals)(
            Sub(t)
                For Each r As DataGridViewRow In t.dgvKatA.Rows
                    ' Only this test's track is read; other lines may come from other data.
                    If CStr(r.Cells("ΟΜΠ").Value) <> "Τεχνική834" Then Continue For
                    ' Making a line current fills dgvStudents with that line's pupils, which are
                    ' read at once. The lines are keyed by their Φύλο cell: Θ, Α or Σύνολο.
                    t.dgvKatA.CurrentCell = r.Cells("ΟΜΠ")
                    lists(CStr(r.Cells("Φύλο").Value)) = t.dgvStudents.Rows.Cast(Of DataGridViewRow).Select(Function(x) CInt(x.Cells("AM").Value)).ToArray()
                Next
                ' Picking a track line is expected to leave the class-A choice selected.
                lists("rbAReg") = {If(t.rbAReg.Checked, 1, 0)}
                t.Close()
            End Sub)
        f.mnuSettings_Totals.PerformClick()
        Application.DoEvents()
        Assert.Equal({8341, 8342}, lists("Σύνολο"))
        Assert.Equal({8341}, lists("Θ"))
        Assert.Equal({8342}, lists("Α"))
        Assert.Equal({1}, lists("rbAReg"))
        f.Close()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' In Settings > Totals the class choices list the pupils: class B registered this year, and
    ''' class B not re-registered (class A last year without a class-B registration this year).
    ''' </summary>
    <Fact>
    Public Sub Totals_ClassListsOfRegisteredAndNotReRegistered()
        RegistrationHost.Seed()
        SeedStudent(8311, "Α", "Ιακώβου", "Β", RegistrationHost.SchoolYear())
        SeedStudent(8312, "Θ", "Καλλή", "Α", RegistrationHost.SchoolYear(-1))
        Dim f As New frmRegistration_RegisterStudent
        f.Show()
        Application.DoEvents()
        Dim registered As New List(Of Integer)
        Dim notRegistered As New List(Of Integer)
        RegistrationHost.WhenShown(Of frmRegistration_Totals)(
            Sub(t)
                ' Each choice refills dgvStudents, so its pupils are copied before the next choice
                ' is set.
                t.rbBReg.Checked = True
                registered.AddRange(t.dgvStudents.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("AM").Value)))
                t.rbBNoReg.Checked = True
                notRegistered.AddRange(t.dgvStudents.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("AM").Value)))
                t.Close()
            End Sub)
        f.mnuSettings_Totals.PerformClick()
        Application.DoEvents()
        Assert.Contains(8311, registered)
        Assert.DoesNotContain(8312, registered)
        Assert.Contains(8312, notRegistered)
        Assert.DoesNotContain(8311, notRegistered)
        f.Close()
        f.Dispose()
    End Sub
End Class
