' Fills the class and student grids on the report form and opens detail forms when they are
' double-clicked. Selecting a class loads its students from Students_ into dgvStudents. Selecting
' a student then sets the date pickers and loads that student's week through ShowWeek. lblClass
' and lblStudent keep the last selection, so picking it again skips the reload.
Partial Public Class frmReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The first header always says Monday with dtpFrom's own date, and each next column adds one
    ''' day, so the headings match the real weekdays only when dtpFrom holds a Monday.
    ''' </summary>
    Public Function GetTable() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("Δευτέρα - " & dtpFrom.Value.ToString("dd/MM/yyyy"), GetType(String))
        dt.Columns.Add("Τρίτη - " & dtpFrom.Value.AddDays(1).ToString("dd/MM/yyyy"), GetType(String))
        dt.Columns.Add("Τετάρτη - " & dtpFrom.Value.AddDays(2).ToString("dd/MM/yyyy"), GetType(String))
        dt.Columns.Add("Πέμπτη - " & dtpFrom.Value.AddDays(3).ToString("dd/MM/yyyy"), GetType(String))
        dt.Columns.Add("Παρασκευή - " & dtpFrom.Value.AddDays(4).ToString("dd/MM/yyyy"), GetType(String))
        Return dt
    End Function

    Private Sub dgvClasses_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvClasses.CellDoubleClick
        ' The wait cursor stays on until the modal totals form closes.
        Cursor = Cursors.WaitCursor
        Dim frm As New frmClassTotals
        frm.lblClass.Text = dgvClasses.CurrentCell.Value
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing
        Cursor = Cursors.Default
    End Sub

    Private Sub dgvClasses_SelectionChanged(sender As Object, e As EventArgs) Handles dgvClasses.SelectionChanged
        Cursor = Cursors.WaitCursor
        ' A selection change without a current row, as while the grid is rebound, only resets the
        ' cursor.
        If IsNothing(sender.currentrow) = False Then
            lblNoData.Visible = False
            Dim class1 As String = dgvClasses.CurrentCell.Value
            ' lblClass is updated before the query, so a class with no students is not queried
            ' again until another class is picked.
            If lblClass.Text <> dgvClasses.CurrentCell.Value Then
                lblClass.Text = dgvClasses.CurrentCell.Value
                'get students
                Dim queryStud = From Students In Students_
                                Where Students("Class") = class1
                                Order By Students("LastName"), Students("FirstName"), Students("AM")
                                Select AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName")

                Dim dt As New DataTable
                dt.Columns.Add("AM", Type.GetType("System.String"))
                dt.Columns.Add("Επίθετο", Type.GetType("System.String"))
                dt.Columns.Add("Όνομα", Type.GetType("System.String"))
                For Each stud In queryStud
                    Dim dr As DataRow = dt.NewRow
                    dr("AM") = stud.AM
                    dr("Επίθετο") = stud.LastName
                    dr("Όνομα") = stud.FirstName
                    dt.Rows.Add(dr)
                Next
                If dt.Rows.Count > 0 Then
                    ' Binding and ClearSelection both raise SelectionChanged, so the student
                    ' handler is detached meanwhile. Otherwise it would set dates and load a week
                    ' for a student nobody picked.
                    RemoveHandler dgvStudents.SelectionChanged, AddressOf dgvStudents_SelectionChanged
                    dgvStudents.DataSource = dt
                    dgvStudents.ClearSelection()

                    ' dtpTo is hidden outside the student view, and only then are the class
                    ' absences reloaded for the new class.
                    If dtpTo.Visible = False Then
                        showhidecontrols(False)
                        ShowClassAbsents()
                    End If

                    AddHandler dgvStudents.SelectionChanged, AddressOf dgvStudents_SelectionChanged
                Else
                    lblNoData.Text = "Δεν υπάρχουν δεδομένα..."
                    lblNoData.Visible = True
                End If
            End If

        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub dgvStudents_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvStudents.CellDoubleClick
        Cursor = Cursors.WaitCursor
        Dim am As Integer = dgvStudents.CurrentRow.Cells("AM").Value
        ' First throws InvalidOperationException if no row in Students_ has the clicked AM.
        Dim studentId = (From Students In Students_
                         Where Students("AM") = dgvStudents.CurrentRow.Cells("AM").Value
                         Select Students("StudentID")).First()

        Dim studentForm As New frmStudentAbsenceDetails
        studentForm.chkCurrentTeacherOnly.Checked = False
        studentForm.chkShowTotalAbsents.Checked = True
        studentForm.lblID.Text = studentId
        studentForm.ShowDialog()

        Cursor = Cursors.Default
        studentForm.Dispose()
        studentForm = Nothing
    End Sub

    Private Sub dgvStudents_SelectionChanged(sender As Object, e As EventArgs) Handles dgvStudents.SelectionChanged
        Dim studclass As String

        If IsNothing(sender.currentrow) = False Then
            ' Controls are shown and the pickers reset on every selection change, even for the
            ' same student.
            showhidecontrols(True)
            SetDtpToFirstDayOfWeek()

            ' AM, last name and first name, each followed by a space, form the key compared
            ' against lblStudent.
            studclass = dgvStudents.Item("AM", sender.currentrow.index).Value & " "
            studclass = studclass + dgvStudents.Item("Επίθετο", sender.currentrow.index).Value & " "
            studclass = studclass + dgvStudents.Item("Όνομα", sender.currentrow.index).Value & " "
            If studclass <> lblStudent.Text Then
                lblStudent.Text = studclass
                ' Days from dtpFrom to the server date, capped at 4. With dtpFrom a Monday and the
                ' server on Wednesday, dateDif is 2 and lastDay is Wednesday. Ten days later it is
                ' 4 and lastDay is Friday.
                Dim dateDif As Integer = DateDiff(DateInterval.Day, dtpFrom.Value, GetDateTimeFromSQLServer())
                Dim lastDay = dtpFrom.Value.AddDays(If(dateDif < 4, dateDif, 4))
                Dim dateStr = lastDay.ToString("yyyy/MM/dd")
                ' dtpTo is put on that date when it holds another, as a Monday in dtpFrom puts it on
                ' the Friday, and the week is loaded for the new student. Comparing formatted
                ' strings ignores the time of day.
                If dateStr <> dtpTo.Value.ToString("yyyy/MM/dd") Then dtpTo.Value = lastDay
                dgvWeek.Enabled = True
                ShowWeek()
            End If
        End If
    End Sub
End Class
