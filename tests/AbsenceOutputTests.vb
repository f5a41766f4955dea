Imports Xunit
Imports Melvirel
Imports Melvirel.mdCopyTablesToPublicVar

Namespace Absences

    ''' <summary>
    ''' What the absence reports put out and where they lead: the workbooks exported by frmTotals,
    ''' frmClassTotals and frmSubTotals, and the forms their double clicks
    ''' and buttons open. Workbooks are found by their content, since other runs may export on the
    ''' same machine.
    ''' </summary>
    Public Class AbsenceOutputTests
        ''' <summary>
        ''' 2 March 2026 is a Monday; other dates are offsets from it (AddDays(6) is Sunday 8
        ''' March).
        ''' </summary>
        Private Shared ReadOnly Monday As New Date(2026, 3, 2)

        ''' <summary>frmTotals exports its list of totals to Excel.</summary>
        <Fact>
        Public Sub FrmTotals_ExportsTheTotals()
            Const Teacher As String = "Έξοδος Συνόλων"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8401, "Ηλιοπούλου", "Ήρα", "Τ9Η")
            AddLesson(Teacher, Monday, 1, "Τ9Η", "Γεωλογία")
            AddAbsence(8401, Monday, 1, "Τ9Η", "Γεωλογία", Teacher)
            ' The second absence is a week later (9 March), so the totals include more than one
            ' week.
            AddAbsence(8401, Monday.AddDays(7), 1, "Τ9Η", "Γεωλογία", Teacher)
            LoadTables()
            Dim since = DateTime.Now
            Using dlg As New WhenShown(Of frmTotals)(
                Sub(d)
                    d.cmdExportToExcel.PerformClick()
                    ' The workbook is found by the student's surname. The check expects the
                    ' subject in capitals, so a cell must read exactly «ΓΕΩΛΟΓΙΑ».
                    Using book = RegistrationHost.ShownWorkbook(since, "Ηλιοπούλου")
                        Assert.NotNull(book)
                        Assert.True(book.Worksheets.First().CellsUsed().Any(Function(c) c.GetString() = "ΓΕΩΛΟΓΙΑ"))
                    End Using
                    d.Close()
                End Sub)
                MainMenu("CmdTotals_Click")
            End Using
        End Sub

        ''' <summary>
        ''' frmClassTotals exports the class's grid, opens a student's details on a double click and
        ''' the class's totals through «Σύνολα».
        ''' </summary>
        <Fact>
        Public Sub FrmClassTotals_ExportsAndOpensDetailsAndTotals()
            Const Teacher As String = "Έξοδος Τμήματος"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8411, "Θεοδωράκη", "Θέμις", "Τ9Θ")
            AddAbsence(8411, Monday, 1, "Τ9Θ", "Αρχαία", Teacher)
            ' Two absences on the same Monday, periods 1 and 2; unlike the other tests, no lesson
            ' row is added for the teacher.
            AddAbsence(8411, Monday, 2, "Τ9Θ", "Αρχαία", Teacher)
            LoadTables()
            Dim since = DateTime.Now
            Using dlg As New WhenShown(Of frmClassTotals)(
                Sub(d)
                    ' The week mode and a start on the seeded Monday are set before exporting.
                    d.rbWeek.Checked = True
                    d.dtpFrom.Value = Monday
                    d.cmdExport2Excel.PerformClick()
                    Using book = RegistrationHost.ShownWorkbook(since, "Θεοδωράκη")
                        Assert.NotNull(book)
                    End Using

                    ' RowOf is given the AM as an Integer here, while the class grid lookup below
                    ' uses a string.
                    Dim row = RowOf(d.DataGridView1, "AM", 8411)
                    d.DataGridView1.CurrentCell = row.Cells("AM")
                    Using details As New WhenShown(Of frmStudentAbsenceDetails)(
                        Sub(s)
                            Assert.Equal("8411", s.lblAM.Text)
                            Assert.Equal("Τ9Θ", s.lblClass.Text)
                            s.Close()
                        End Sub)
                        ' The event arguments carry the same column and row as CurrentCell, so the
                        ' handler sees one consistent cell.
                        Handle(d, "DataGridView1_CellDoubleClick", d.DataGridView1, New DataGridViewCellEventArgs(row.Cells("AM").ColumnIndex, row.Index))
                    End Using
                    Using totals As New WhenShown(Of frmTotals)(
                        Sub(t)
                            Assert.Equal("Τ9Θ", t.lblTeacherOrClass.Text)
                            t.Close()
                        End Sub)
                        d.cmdTotals.PerformClick()
                    End Using
                    d.Close()
                End Sub)
                ' The menu item passed carries the class name as its text, which the handler
                ' receives as sender.
                MainMenu("MsMainMenu_YT_ClassAbsence_Item_Clicked", New ToolStripMenuItem("Τ9Θ"))
            End Using
        End Sub

        ''' <summary>A double click on a student of frmReport opens the student's absences (frmStudentAbsenceDetails).</summary>
        <Fact>
        Public Sub FrmReport_OpensAStudentsDetailsOnADoubleClick()
            Const Teacher As String = "Έξοδος Λεπτομερειών"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8421, "Ιορδανίδου", "Ίλια", "Τ9Ι")
            AddLesson(Teacher, Monday, 1, "Τ9Ι", "Κοινωνιολογία")
            AddAbsence(8421, Monday, 1, "Τ9Ι", "Κοινωνιολογία", Teacher)
            AddAbsence(8421, Monday.AddDays(1), 2, "Τ9Ι", "Κοινωνιολογία", Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of frmReport)(
                Sub(r)
                    ' The class must be selected first, so dgvStudents lists Τ9Ι's students before
                    ' the student row is looked up.
                    r.dgvClasses.CurrentCell = RowOf(r.dgvClasses, "Τμήμα", "Τ9Ι").Cells(0)
                    Dim row = RowOf(r.dgvStudents, "AM", 8421)
                    r.dgvStudents.CurrentCell = row.Cells("AM")
                    Using details As New WhenShown(Of frmStudentAbsenceDetails)(
                        Sub(d)
                            Assert.Equal("8421", d.lblAM.Text)
                            d.rbDates.Checked = True
                            d.dtpTo.Value = Monday.AddDays(6)
                            d.dtpFrom.Value = Monday
                            ' Monday to Sunday covers both seeded absences, Monday period 1 and
                            ' Tuesday period 2, so the grid holds two rows.
                            Assert.Equal(2, d.DataGridView2.Rows.Count)
                            d.Close()
                        End Sub)
                        Handle(r, "dgvStudents_CellDoubleClick", r.dgvStudents, New DataGridViewCellEventArgs(0, row.Index))
                    End Using
                    r.Close()
                End Sub)
                MainMenu("CmdReports_Click")
            End Using
        End Sub

        ''' <summary>«Οι αναπληρώσεις μου» exports the teacher's substitutions to Excel.</summary>
        <Fact>
        Public Sub FrmSubTotals_ExportsTheSubstitutions()
            Const Teacher As String = "Έξοδος Αναπληρώσεων"
            Login(Teacher)
            ' Rows left from earlier runs are removed first, then one teacher and one substitution
            ' are written. The date is stored as the string 2026/03/02.
            Sql("DELETE FROM Teachers WHERE FullName=@p0", Teacher)
            Sql("DELETE FROM Substitutes WHERE FullName=@p0", Teacher)
            Sql("INSERT INTO Teachers (PMP, FullName) VALUES (N'AN9', @p0)", Teacher)
            Sql("INSERT INTO Substitutes (FullName, dte, Period, SubToWho) VALUES (@p0, @p1, 2, N'Τ9Κ')", Teacher, Monday.ToString("yyyy/MM/dd"))
            LoadTables()
            Dim since = DateTime.Now
            Using dlg As New WhenShown(Of frmSubTotals)(
                Sub(d)
                    d.cmdExport2Excel.PerformClick()
                    Using book = RegistrationHost.ShownWorkbook(since, Teacher)
                        Assert.NotNull(book)
                    End Using
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_Substitutes_My_Click")
            End Using
        End Sub

        ''' <summary>
        ''' frmAbsenceJustify opens the class's totals on a double click of the class.
        ''' </summary>
        <Fact>
        Public Sub FrmAbsenceJustify_OpensTheClassTotals()
            Const Teacher As String = "Έξοδος Δικαιολογήσεων"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8431, "Καλλιγά", "Καλλιόπη", "Τ9Λ")
            AddLesson(Teacher, Monday, 1, "Τ9Λ", "Μαθηματικά")
            AddAbsence(8431, Monday, 1, "Τ9Λ", "Μαθηματικά", Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of frmAbsenceJustify)(
                Sub(d)
                    d.DateTimePicker1.Value = Monday
                    ' Only the one seeded absence falls in the week of the Monday, so exactly one
                    ' row is expected.
                    Assert.Equal(1, d.dgvWeek.Rows.Count)
                    Using totals As New WhenShown(Of frmTotals)(
                        Sub(t)
                            Assert.Equal("Τ9Λ", t.lblTeacherOrClass.Text)
                            t.Close()
                        End Sub)
                        ' The row index comes from dgvClasses' current cell, which the form must
                        ' already have set.
                        Handle(d, "DgvClasses_CellDoubleClick", d.dgvClasses, New DataGridViewCellEventArgs(0, d.dgvClasses.CurrentCell.RowIndex))
                    End Using
                    ' DialogResult.No is queued before Close, for the question the form puts to
                    ' TestHost as it closes.
                    TestHost.Answers.Enqueue(DialogResult.No)
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_YT_JustifyAbsence_Item_Clicked", New ToolStripMenuItem("Τ9Λ"))
            End Using
        End Sub

        ''' <summary>
        ''' FrmAbsence_Delay: «Διαγραφή» removes an absence made of lateness, and a double click on a
        ''' student opens the student's details.
        ''' </summary>
        <Fact>
        Public Sub FrmAbsence_Delay_DeletesAnAddedAbsenceAndOpensDetails()
            Const Teacher As String = "Έξοδος Καθυστερήσεων"
            Login(Teacher)
            ClearTeacher(Teacher)
            ' AddStudent's result is used as the StudentID that the Absence and Absence_Delay rows
            ' refer to.
            Dim id = AddStudent(8441, "Λυμπέρη", "Λήδα", "Τ9Μ")
            Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, N'Τ9Μ-Γαλλικά')", id)
            AddAbsence(8441, Monday, 1, "Τ9Μ", "Φυσική", Teacher)
            AddAbsence(8441, Monday.AddDays(1), 3, "Τ9Μ", "Φυσική", Teacher)
            ' Every absence of the student becomes a lateness of 30, giving two rows (Monday
            ' period 1, Tuesday period 3) for the delay form.
            Sql("UPDATE Absence SET Delay = 30 WHERE StudentID=@p0", id)
            LoadTables()
            Using dlg As New WhenShown(Of FrmAbsence_Delay)(
                Sub(d)
                    d.dgvClasses.CurrentCell = RowOf(d.dgvClasses, "Τμήμα", "Τ9Μ").Cells(0)
                    ' This grid's column is «ΑΜ» in Greek letters, not the Latin «AM» of the other
                    ' grids; a lookup in the wrong alphabet finds no column.
                    Dim student = RowOf(d.dgvStudents, "ΑΜ", 8441)
                    d.dgvStudents.CurrentCell = student.Cells("ΑΜ")
                    ' The first date/period row is selected, and «Προσθήκη» turns it into one
                    ' added absence.
                    d.dgvDatesPeriods.CurrentCell = d.dgvDatesPeriods.Rows(0).Cells(0)
                    d.btnAddAbsence.PerformClick()
                    Assert.Equal(1, d.dgvAddedAbsence.Rows.Count)
                    ' Yes is queued for the confirmation that «Διαγραφή» asks for.
                    TestHost.Answers.Enqueue(DialogResult.Yes)
                    d.dgvAddedAbsence.CurrentCell = d.dgvAddedAbsence.Rows(0).Cells(0)
                    d.cmdDelete.PerformClick()
                    Assert.Equal(0, d.dgvAddedAbsence.Rows.Count)

                    ' The student row is looked up again after the delete instead of reusing the
                    ' earlier row object.
                    student = RowOf(d.dgvStudents, "ΑΜ", 8441)
                    d.dgvStudents.CurrentCell = student.Cells("ΑΜ")
                    Using details As New WhenShown(Of frmStudentAbsenceDetails)(
                        Sub(s)
                            Assert.Equal("8441", s.lblAM.Text)
                            s.Close()
                        End Sub)
                        Handle(d, "dgvStudents_CellDoubleClick", d.dgvStudents, New DataGridViewCellEventArgs(student.Cells("ΑΜ").ColumnIndex, student.Index))
                    End Using
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_YT_Delay_Click")
            End Using
            ' The deletion must reach Absence_Delay: no lateness-made absence may remain for the
            ' student.
            Assert.Empty(Sql("SELECT * FROM Absence_Delay WHERE StudentID=@p0", id).Rows)
        End Sub

        ''' <summary>
        ''' «Αποστολή SMS» of a student's absence details (opened from the teacher's totals) writes
        ''' the week's absences, a day a line with its periods, and the totals into frmSMS with the
        ''' student ticked; frmSMS sends it to the parent's mobile through the WebSMS stand-in.
        ''' </summary>
        <Fact>
        Public Sub FrmStudentAbsenceDetails_TextsTheAbsencesToTheParents()
            Const Teacher As String = "Έξοδος Μηνυμάτων"
            Const Phone As String = "99845101"
            Using ws As New WebSmsStandIn(25)
                Login(Teacher)
                ClearTeacher(Teacher)
                AddStudent(8451, "Μακρή", "Μυρτώ", "Τ9Ν")
                AddLesson(Teacher, Monday, 1, "Τ9Ν", "Γεωγραφία")
                AddAbsence(8451, Monday, 1, "Τ9Ν", "Γεωγραφία", Teacher)
                AddAbsence(8451, Monday, 2, "Τ9Ν", "Γεωγραφία", Teacher)
                Sql("DELETE FROM tblRegistration_Students WHERE AM=8451")
                ' The phone is stored as the father's mobile, with the student's and mother's
                ' numbers empty, and DefaultTel 2.
                Sql("INSERT INTO tblRegistration_Students (AM, LastName, FirstName, StMobNo, F_MobPhone, M_MobPhone, DefaultTel) VALUES (8451, N'Μακρή', N'Μυρτώ', N'', @p0, N'', 2)", Phone)
                Sql("DELETE FROM tblSMS")
                Sql("DELETE FROM tblSMSGroups")
                ' SMS groups are a numbered tree: «Μαθητές» (1.), the class Τ9Ν (1.1.) and the
                ' student (1.1.1.) under it.
                Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'1.', N'Μαθητές', N'')")
                Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'1.1.', N'Τ9Ν', N'')")
                Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'1.1.1.', N'8451 Μακρή Μυρτώ', N'')")
                ' The WebSMS account, saved through frmSMSsettings as the SMS tests save it.
                GetType(SmsTests).GetMethod("SaveProvider", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {WebSmsStandIn.Password})
                LoadTables()
                ' Run after LoadTables, which precedes it in every test here.
                CopyTableStudentTelephones_()
                Try
                    Using totals As New WhenShown(Of frmTotals)(
                        Sub(t)
                            ' Greek «ΑΜ» again, as in frmTotals' grid.
                            Dim row = RowOf(t.DataGridView1, "ΑΜ", 8451)
                            t.DataGridView1.CurrentCell = row.Cells(0)
                            Using details As New WhenShown(Of frmStudentAbsenceDetails)(
                                Sub(d)
                                    d.rbDates.Checked = True
                                    d.dtpTo.Value = Monday.AddDays(6)
                                    d.dtpFrom.Value = Monday
                                    Assert.True(d.cmdSendSMS.Visible)
                                    Using sms As New WhenShown(Of frmSMS)(
                                        Sub(m)
                                            ' The span 02/03 - 08/03 comes from Monday and
                                            ' Monday.AddDays(6). Absences in periods 1 and 2 on
                                            ' Monday give one line, «1η, 2η», a total of 2
                                            ' absences and 0 lateness. The lines are joined with
                                            ' CR LF.
                                            Assert.Equal("Ο μαθητής/τρια Μακρή Μυρτώ για το διάστημα 02/03 - 08/03 απουσίασε-καθυστέρησε να μπει στην τάξη τη(ν):" & vbCrLf &
                                                         "Δευ: 02/03 - 1η, 2η περίοδο" & vbCrLf & "Σύνολο απουσιών περιόδου: 2" & vbCrLf & "Σύνολο καθυστερήσεων περιόδου: 0", m.txtSMS.Text)
                                            m.cmdSend.PerformClick()
                                            m.Close()
                                        End Sub)
                                        d.cmdSendSMS.PerformClick()
                                    End Using
                                    d.Close()
                                End Sub)
                                Handle(t, "DataGridView1_CellDoubleClick", t.DataGridView1, New DataGridViewCellEventArgs(0, row.Index))
                            End Using
                            t.Close()
                        End Sub)
                        MainMenu("CmdTotals_Click")
                    End Using
                    ' Exactly one message must have been logged. Field 3 is the recipient and
                    ' field 5 the text, in the order the gateway writes its log line.
                    Dim line = Assert.Single(ws.Sent())
                    Assert.Equal(Phone, line(3))
                    Assert.StartsWith("Ο μαθητής/τρια Μακρή Μυρτώ για το διάστημα 02/03 - 08/03", line(5))
                    Assert.Contains("Δευ: 02/03 - 1η, 2η περίοδο", line(5))
                    Assert.Contains(TestHost.Messages, Function(m) m.Contains("Το μήνυμα στάληκε με επιτυχία."))
                Finally
                    ' The SMS groups and tblSMS rows are removed even if an assertion failed, so
                    ' they do not reach other tests.
                    Sql("DELETE FROM tblSMSGroups")
                    Sql("DELETE FROM tblSMS")
                End Try
            End Using
        End Sub
    End Class
End Namespace
