' Drives the special-duties windows end to end against the test database. Each test seeds teachers
' and tblExtraDuties rows with direct SQL and calls FillCaches. It then opens
' FrmViewEditSpecialDuties from a main-menu item, acts on its grids and buttons, and checks the
' stored rows through Duties. Child windows are handled by callbacks registered with WhenShown
' before the click that opens them. Confirmation prompts are answered ahead of time through the
' Answers queue. The Admin menu opens the window for editing; the Search menu opens it to show and
' print, where double-clicks delete nothing.
Imports Xunit
Imports Melvirel.Tests.SubstitutesFixture

''' <summary>Special duties (tblExtraDuties): add them to a teacher, approve them, browse and delete them.</summary>
Public Class TimeTableDutiesTests
    ''' <summary>
    ''' Reads a teacher's duties back from the table as "type|class|approved" strings ordered by
    ''' dtType, so assertions compare whole sets in a fixed order; for example a pending type 3 for
    ''' class ΤΝ1 beside an approved classless type 4 reads {"3|ΤΝ1|0", "4||1"}.
    ''' </summary>
    Private Shared Function Duties(teacher As String) As List(Of String)
        Return Sql("SELECT dtType, dtClass, dtApproved FROM tblExtraDuties WHERE dtTeacherName=@p0 ORDER BY dtType", teacher).Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString() & "|" & r(1).ToString() & "|" & r(2).ToString()).ToList()
    End Function

    ''' <summary>
    ''' Looks the control up by name among the form's direct children only; DirectCast throws if the
    ''' control is not a ComboBox, and a missing name gives Nothing, which fails at first use.
    ''' </summary>
    Private Shared Function Combo(f As Form, name As String) As ComboBox
        Return DirectCast(f.Controls(name), ComboBox)
    End Function

    ''' <summary>
    ''' Admin > Special duties: the administrator adds a duty with its class to a teacher in
    ''' frmAddSpecialDuties (an approved duty stays approved, the new one waits for approval), then
    ''' approves it in frmApproveOrNotSpecialDuties; the window then shows it by teacher and by class.
    ''' </summary>
    <Fact>
    Public Sub SpecialDuties_AddWithAClass_ApproveIt_AndSeeItByTeacherAndClass()
        LogInAdmin()
        Dim teacher = "Κωστοπούλου Κλειώ"
        ' The seven strings are the day's periods, each written as class/room; here only the first
        ' Monday period is taught, to ΤΝ1 in room ΡΝ1.
        AddTeacher(teacher, "Δευτέρα", {"ΤΝ1/ΡΝ1", "", "", "", "", "", ""})
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (9801, N'Λεοντίου', N'Λήδα', N'ΤΝ1')")
        Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, N'ΤΝ1-ΑΓΓ' FROM Students WHERE AM=9801")
        ' An already approved classless duty of type 4, so the test can check that adding another
        ' duty leaves it approved.
        Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (@p0, 4, N'', 1)", teacher)
        ' Runs after the direct inserts and before any window opens, so the windows opened next
        ' see the seeded rows.
        FillCaches()
        Assert.True(OpenFromMain(Of Global.Melvirel.FrmViewEditSpecialDuties)(Sub(m) m.msMainMenu_Admin_ViewEditSpecialDuties.PerformClick(),
            Sub(f)
                ' Opened from the Admin menu, the add button is shown; the Search path in the next
                ' test hides it.
                Assert.True(f.cmdAddSpecialDuties.Visible)
                Dim row = GridRow(f.dgvTeachersClasses, 0, teacher)
                ' Setting CurrentCell selects the teacher's row, and DoEvents lets the selection
                ' handlers fill the duties grid before it is read.
                f.dgvTeachersClasses.CurrentCell = f.dgvTeachersClasses.Item(0, row)
                Application.DoEvents()
                Assert.Equal({"Υπεύθυνος Αναπληρώσεων"}, ColumnValues(f.dgvTeacherClassSpecialDuties, "Επιπρόσθετο Καθήκον").ToArray())

                ' The teacher picked here is the one the add window opens for.
                f.cbTeacher.SelectedItem = teacher
                ' Registered before the click on cmdAddSpecialDuties, because that click is what
                ' shows the add window.
                WhenShown(Function(x) TypeOf x Is Global.Melvirel.frmAddSpecialDuties,
                    Sub(x)
                        Try
                            ' The stored duty fills the first row; a blank row waits below it.
                            Assert.Equal(4, CInt(Combo(x, "cbDuty_1__1").SelectedValue))
                            ' Controls are named cbDuty_row__column: row 2 is the blank row,
                            ' column 1 the duty type and column 2 its class.
                            Dim second = Combo(x, "cbDuty_2__1")
                            second.SelectedValue = 3
                            Dim classes = Combo(x, "cbDuty_2__2")
                            ' FindStringExact returns -1 when the class is not listed, which would
                            ' leave no class selected.
                            classes.SelectedIndex = classes.FindStringExact("ΤΝ1")
                            DirectCast(x, Global.Melvirel.frmAddSpecialDuties).cmdSave.PerformClick()
                        Finally
                            ' Closing in Finally keeps a failed assertion from leaving the add
                            ' window open for later tests.
                            x.Close()
                        End Try
                    End Sub)
                f.cmdAddSpecialDuties.PerformClick()
                ' Ordered by type, the new duty (3, class ΤΝ1, not approved) comes before the
                ' untouched approved type 4.
                Assert.Equal({"3|ΤΝ1|0", "4||1"}, Duties(teacher).ToArray())

                WhenShown(Function(x) TypeOf x Is Global.Melvirel.frmApproveOrNotSpecialDuties,
                    Sub(x)
                        Dim a = DirectCast(x, Global.Melvirel.frmApproveOrNotSpecialDuties)
                        Try
                            ' Single fails unless exactly one row matches this teacher and class
                            ' ΤΝ1, so a duplicated or missing pending row is caught here.
                            Dim r = a.dgvDuties.Rows.Cast(Of DataGridViewRow).Single(Function(g) CStr(g.Cells("Καθηγητής").Value) = teacher AndAlso CStr(g.Cells("Τμήμα").Value) = "ΤΝ1")
                            ' Making the approval cell current puts the edit on this row before
                            ' its value is set.
                            a.dgvDuties.CurrentCell = r.Cells("Εγκρίθηκε")
                            r.Cells("Εγκρίθηκε").Value = True
                            ' Leaving the grid for the Save button commits the row's edit.
                            DirectCast(a.BindingContext(a.dgvDuties.DataSource), CurrencyManager).EndCurrentEdit()
                            a.cmdSave.PerformClick()
                        Finally
                            If a.Visible Then a.Close()
                        End Try
                    End Sub)
                ' OnLinkClicked is protected, so Raise invokes it by name with the label's first
                ' link, as a user click on the link would.
                Raise(f.llblApproveOrNot, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(f.llblApproveOrNot.Links(0)))
                ' Only the type 3 duty changed: its approved flag went from 0 to 1.
                Assert.Equal({"3|ΤΝ1|1", "4||1"}, Duties(teacher).ToArray())

                ' Switching to classes relists the left grid by class, so the row must be looked
                ' up again.
                f.rbClasses.Checked = True
                row = GridRow(f.dgvTeachersClasses, 0, "ΤΝ1")
                f.dgvTeachersClasses.CurrentCell = f.dgvTeachersClasses.Item(0, row)
                Application.DoEvents()
                ' Only the type 3 duty is tied to ΤΝ1; the classless type 4 does not appear under
                ' any class.
                Dim duty = f.dgvTeacherClassSpecialDuties.Rows.Cast(Of DataGridViewRow).Single()
                Assert.Equal("Υπεύθυνος Β.Δ. Τμήματος", duty.Cells("Επιπρόσθετο Καθήκον").Value)
                Assert.Equal(teacher, duty.Cells("Καθηγητής").Value)
            End Sub))
        ' Two differently worded success messages are expected, one from each of the two saves
        ' above.
        Assert.Contains(Messages, Function(m) m = "Αποθήκευση: Οι αλλαγές έχουν αποθηκευτεί με επιτυχία.")
        Assert.Contains(Messages, Function(m) m = "Αποθήκευση: Οι αλλαγές αποθηκεύτηκαν με επιτυχία.")
    End Sub

    ''' <summary>
    ''' A double-click on a duty deletes it, on the teacher all their duties; the Search menu opens
    ''' the same window read-only, where double-clicks delete nothing, and prints the report.
    ''' </summary>
    <Fact>
    Public Sub SpecialDuties_DeleteOneOrAll_TheSearchWindowIsReadOnly_AndPrints()
        LogInAdmin()
        Dim teacher = "Μελετίου Μέλπω"
        Sql("INSERT INTO Teachers (PMP, FullName) VALUES (N'DUTY2', @p0)", teacher)
        ' Three approved classless duties of types 4, 7 and 9, so one can be deleted singly and
        ' the rest all at once.
        Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (@p0, 4, N'', 1), (@p0, 7, N'', 1), (@p0, 9, N'', 1)", teacher)
        FillCaches()
        Assert.True(OpenFromMain(Of Global.Melvirel.FrmViewEditSpecialDuties)(Sub(m) m.msMainMenu_Search_SpecialDuties.PerformClick(),
            Sub(f)
                ' From the Search menu both the add button and the approval link are hidden.
                Assert.False(f.cmdAddSpecialDuties.Visible)
                Assert.False(f.llblApproveOrNot.Visible)
                Dim row = GridRow(f.dgvTeachersClasses, 0, teacher)
                f.dgvTeachersClasses.CurrentCell = f.dgvTeachersClasses.Item(0, row)
                Application.DoEvents()
                ' A Yes is queued so that, if the window asked to confirm a delete, the answer
                ' would let it go ahead; the row count below proves nothing was deleted.
                Answers.Enqueue(DialogResult.Yes)
                Raise(f.dgvTeacherClassSpecialDuties, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, 0))
                ' Clearing the queue keeps an unused Yes from answering a later prompt.
                Answers.Clear()
            End Sub))
        Assert.Equal(3, Duties(teacher).Count)

        ' The teacher report prints to PDF (known by its school name, as the other prints).
        Const School As String = "PRINTDUTIES6"
        Sql("UPDATE Settings SET SchoolName=@p0", School)
        ' Copies the changed Settings row into the program's public variables, which the print
        ' reads; it runs again after the restore.
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        Try
            ' Taken before the print, so only PDFs written after this moment count.
            Dim since = DateTime.Now
            Assert.True(OpenFromMain(Of Global.Melvirel.FrmViewEditSpecialDuties)(Sub(m) m.msMainMenu_Search_SpecialDuties.PerformClick(),
                Sub(f)
                    OkThePrintDialog()
                    f.cmdPrint.PerformClick()
                End Sub))
            Assert.NotNull(RegistrationHost.WaitForPdf(since, School))
        Finally
            Sql("UPDATE Settings SET SchoolName=N'Σχολείο'")
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        End Try

        Assert.True(OpenFromMain(Of Global.Melvirel.FrmViewEditSpecialDuties)(Sub(m) m.msMainMenu_Admin_ViewEditSpecialDuties.PerformClick(),
            Sub(f)
                Dim row = GridRow(f.dgvTeachersClasses, 0, teacher)
                f.dgvTeachersClasses.CurrentCell = f.dgvTeachersClasses.Item(0, row)
                Application.DoEvents()
                ' With types 4 and 9 left afterwards, this duty name is the type 7 row; r is its
                ' index in the duties grid.
                Dim r = ColumnValues(f.dgvTeacherClassSpecialDuties, "Επιπρόσθετο Καθήκον").IndexOf("Δυνατότητα Αποστολής SMS")
                f.dgvTeacherClassSpecialDuties.CurrentCell = f.dgvTeacherClassSpecialDuties.Item(0, r)
                Answers.Enqueue(DialogResult.Yes)
                Raise(f.dgvTeacherClassSpecialDuties, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, r))
                Assert.Equal({"4||1", "9||1"}, Duties(teacher).ToArray())

                row = GridRow(f.dgvTeachersClasses, 0, teacher)
                f.dgvTeachersClasses.CurrentCell = f.dgvTeachersClasses.Item(0, row)
                Answers.Enqueue(DialogResult.Yes)
                ' A double-click on the teacher row removes all remaining duties. The teacher then
                ' leaves the list, which holds only teachers with duties, so GridRow gives -1.
                Raise(f.dgvTeachersClasses, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, row))
                Assert.Empty(Duties(teacher))
                Assert.Equal(-1, GridRow(f.dgvTeachersClasses, 0, teacher))
            End Sub))
    End Sub

    ''' <summary>By class: deleting a duty of Β1 keeps Β1 (not Β11, whose name holds it) selected, with its duty left.</summary>
    <Fact>
    Public Sub SpecialDuties_DeleteADutyOfAClass_KeepsThatClassSelected()
        LogInAdmin()
        Dim teacher = "Σταυρίδου Σοφία"
        Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (@p0, 2, N'Β1', 1), (@p0, 3, N'Β1', 1), (@p0, 2, N'Β11', 1)", teacher)
        FillCaches()
        Assert.True(OpenFromMain(Of Global.Melvirel.FrmViewEditSpecialDuties)(Sub(m) m.msMainMenu_Admin_ViewEditSpecialDuties.PerformClick(),
            Sub(f)
                f.rbClasses.Checked = True
                ' GridRow must match "Β1" exactly here; a match on Β11 would select the wrong
                ' class.
                f.dgvTeachersClasses.CurrentCell = f.dgvTeachersClasses.Item(0, GridRow(f.dgvTeachersClasses, 0, "Β1"))
                Application.DoEvents()
                ' The name looked up here is the one shown for type 2, so this deletes Β1's type 2
                ' and leaves its type 3.
                Dim r = ColumnValues(f.dgvTeacherClassSpecialDuties, "Επιπρόσθετο Καθήκον").IndexOf("Υπεύθυνος Καθηγητής Τμήματος")
                f.dgvTeacherClassSpecialDuties.CurrentCell = f.dgvTeacherClassSpecialDuties.Item(0, r)
                Answers.Enqueue(DialogResult.Yes)
                Raise(f.dgvTeacherClassSpecialDuties, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, r))
                Assert.Equal("Β1", f.dgvTeachersClasses.CurrentRow.Cells("Τμήμα").Value)
                Assert.Equal({"Υπεύθυνος Β.Δ. Τμήματος"}, ColumnValues(f.dgvTeacherClassSpecialDuties, "Επιπρόσθετο Καθήκον").ToArray())
            End Sub))
        ' Β11's type 2 survives beside Β1's type 3, showing the delete matched the class exactly
        ' rather than by containment.
        Assert.Equal({"2|Β11|1", "3|Β1|1"}, Duties(teacher).ToArray())
    End Sub

    ''' <summary>A school with no approved duty yet: a double-click on the teachers grid's header does nothing.</summary>
    <Fact>
    Public Sub SpecialDuties_HeaderDoubleClick_OnAnEmptyList_DoesNothing()
        ' Runs against its own catalog, which the Using block disposes at the end, so no duty
        ' exists and the teachers grid starts with no rows.
        Using OwnCatalog()
            LogInAdmin()
            FillCaches()
            Assert.True(OpenFromMain(Of Global.Melvirel.FrmViewEditSpecialDuties)(Sub(m) m.msMainMenu_Admin_ViewEditSpecialDuties.PerformClick(),
                Sub(f)
                    Assert.Equal(0, f.dgvTeachersClasses.Rows.Count)
                    ' Windows raises CellDoubleClick for a header with row index -1.
                    CallPrivate(f, "DgvTeachersClasses_CellDoubleClick", f.dgvTeachersClasses, New DataGridViewCellEventArgs(0, -1))
                End Sub))
        End Using
    End Sub
End Class
