' Tests that drive the absence forms that keep or export records: deleting a saved leave permit,
' and frmReport's Excel export and SMS button. Each test logs in under its own teacher name,
' writes the students, lessons and absences it needs with SQL, and reloads the tables. It then
' opens the form through a main-menu handler inside a Using block of WhenShown, whose callback
' gets that form and runs the checks while it is open. Some results are checked again on the
' database after the block ends.
Imports Xunit
Imports Melvirel
Imports Melvirel.mdCopyTablesToPublicVar

Namespace Absences

    ''' <summary>
    ''' The absence forms' saved records and exports: a permit deleted in FrmExcusePermit, and
    ''' frmReport's day totals exported to Excel.
    ''' </summary>
    Public Class AbsenceArchiveTests
        ''' <summary>
        ''' 2 March 2026 falls on a Monday, so seeded lessons and absences land on a known weekday.
        ''' </summary>
        Private Shared ReadOnly Monday As New Date(2026, 3, 2)

        ''' <summary>
        ''' A saved permit to leave school is deleted («Διαγραφή») from tblExcusePermit.
        ''' </summary>
        <Fact>
        Public Sub FrmExcusePermit_DeletesALeavePermit()
            Const Teacher As String = "Αρχείο Αδειών"
            Login(Teacher)
            AddStudent(8611, "Μανωλάκη", "Μελίνα", "Τ6Β")
            ' Rows left by earlier runs for AM 8611 are removed first, so the Single check after
            ' saving counts only this test's permit.
            Sql("DELETE FROM tblExcusePermit WHERE AM=N'8611'")
            ' The permit's leave and return times are built on the database server's date, 11:00
            ' and 13:00 of that day.
            Dim today = MyModule.GetDateTimeFromSQLServer().Date
            LoadTables()
            Using dlg As New WhenShown(Of FrmExcusePermit)(
                Sub(d)
                    ' AllNodes walks the whole tree, so the student is found whatever its depth;
                    ' the Parent check keeps only the node filed under class Τ6Β.
                    Dim node = AllNodes(d.tvStudents.Nodes).First(Function(n) n.Text = "8611 Μανωλάκη Μελίνα" AndAlso n.Parent.Text = "Τ6Β")
                    node.Checked = True
                    d.txtReason.Text = "Οδοντίατρος"
                    d.dtpLeaveDateTime_Time.Value = today.AddHours(11)
                    d.dtpReturnDateTime.Value = today.AddHours(13)
                    d.tsbSave.PerformClick()
                    ' Exactly one saved row must exist before the delete, or the later emptiness
                    ' check would prove nothing.
                    Assert.Single(Sql("SELECT * FROM tblExcusePermit WHERE AM=N'8611'").Rows)
                    d.tsbDelete.PerformClick()
                    Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η Διαγραφή ολοκληρώθηκε με επιτυχία."))
                    Assert.Equal(0, d.dgvStudents.Rows.Count)
                    d.Close()
                End Sub)
                MainMenu("CmdExcusePermit_Click")
            End Using
            ' Checked after the Using block, once the form is closed, so the deletion must already
            ' be in the database.
            Assert.Empty(Sql("SELECT * FROM tblExcusePermit WHERE AM=N'8611'").Rows)
        End Sub

        ''' <summary>frmReport exports the day's totals (every absence of the day with its teacher) to Excel.</summary>
        <Fact>
        Public Sub FrmReport_ExportsTheDaysTotals()
            Const Teacher As String = "Αρχείο Αναφορών"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8621, "Νικηφόρου", "Ναυσικά", "Τ6Γ")
            AddLesson(Teacher, Monday, 3, "Τ6Γ", "Χημεία")
            AddAbsence(8621, Monday, 3, "Τ6Γ", "Χημεία", Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of frmReport)(
                Sub(r)
                    r.dtpTotals.Value = Monday
                    ' Taken just before the click so that ShownWorkbook only considers workbooks
                    ' exported from this moment on, and picks the one containing the teacher's
                    ' name.
                    Dim since = DateTime.Now
                    r.cmdExport2Excel.PerformClick()
                    Using book = RegistrationHost.ShownWorkbook(since, Teacher)
                        Assert.NotNull(book)
                        Dim cells = book.Worksheets.First().CellsUsed().Select(Function(c) c.GetString()).ToList()
                        Assert.Contains("Νικηφόρου", cells)
                        Assert.Contains("Χημεία", cells)
                    End Using
                    r.Close()
                End Sub)
                MainMenu("CmdReports_Click")
            End Using
        End Sub

        ''' <summary>
        ''' frmReport's «SMS» (shown to the administrator) opens frmReport_SMS on the day of the
        ''' totals, listing the students absent in the chosen period.
        ''' </summary>
        <Fact>
        Public Sub FrmReport_OpensTheDaysAbsenceSms()
            Const Teacher As String = "Αρχείο Μηνυμάτων"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8631, "Ξενάκη", "Ξανθή", "Τ6Δ")
            AddLesson(Teacher, Monday, 1, "Τ6Δ", "Φυσική")
            AddAbsence(8631, Monday, 1, "Τ6Δ", "Φυσική", Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of frmReport)(
                Sub(r)
                    r.dtpTotals.Value = Monday
                    ' The SMS button must be visible for this login before it is clicked.
                    Assert.True(r.SMS.Visible)
                    Using sms As New WhenShown(Of frmReport_SMS)(
                        Sub(m)
                            Assert.Equal(Monday, m.dtpTotals.Value.Date)
                            m.txtAbForPeriod.Text = "1"
                            ' dgvTotals is read through its DataTable source, so the check sees
                            ' the AM values whether or not the grid shows that column.
                            Dim ams = CType(m.dgvTotals.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(x) CStr(x("AM"))).ToArray()
                            Assert.Contains("8631", ams)
                            m.Close()
                        End Sub)
                        r.SMS.PerformClick()
                    End Using
                    r.Close()
                End Sub)
                MainMenu("CmdReports_Click")
            End Using
        End Sub

        ''' <summary>
        ''' Depth-first, each node before its descendants: for a class node with two student nodes,
        ''' the order is the class and then both students.
        ''' </summary>
        Private Shared Iterator Function AllNodes(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
            For Each n As TreeNode In nodes
                Yield n
                For Each c In AllNodes(n.Nodes)
                    Yield c
                Next
            Next
        End Function
    End Class
End Namespace
