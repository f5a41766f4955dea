''' <summary>
''' Shows the teacher rows held in Teachers_ in an editable grid and writes each edit back to both
''' the Teachers database table and the matching Teachers_ row. Load copies TotSub, TPforSub,
''' TPforSub2 and NoSubs into a new DataTable with display headers and binds it to the grid.
''' CellEnter remembers the current name so that CellValueChanged can put it back, since names may
''' not change. Any other edit builds an UPDATE from all of the current row's cells and then copies
''' the same values into Teachers_.
''' </summary>
Public Class frmSubEditTeachers
    ''' <summary>
    ''' Name cell value captured on CellEnter and written back when a name edit is rejected.
    ''' </summary>
    Private Old_Name As String

    Private Sub frmEditTeachers_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' EndEdit commits an edit still in progress, which raises CellValueChanged so the last
        ' change is saved before the form closes.
        dgvEditTeachers.EndEdit()
    End Sub

    Private Sub frmEditTeachers_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim w As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim h As Integer = Screen.PrimaryScreen.Bounds.Height

        ' Screens narrower than 1000 or shorter than 600 get a scrolling window at 75% of each
        ' dimension. For example, an 800x600 screen gives a 600x450 window.
        If w < 1000 Or h < 600 Then
            Me.AutoScroll = True
            Me.Size = New Drawing.Size(CInt(w * 0.75), CInt(h * 0.75))
        End If


        Dim TeachersT = (From Teachers In Teachers_
                      Select TeacherID = Teachers.Item("TeacherID"),
                      FullName = Teachers.Item("FullName"),
                      TotSub = Teachers.Item("TotSub"),
                      TPforSub = Teachers.Item("TPforSub"),
                      NoSubs = Teachers.Item("NoSubs"),
                      TPforSub2 = Teachers.Item("TPforSub2"))

        ' The column headers are what the grid shows. TeacherID stays in the table but is hidden,
        ' so each grid row can still be matched to its database row.
        Dim dtTeachers As New DataTable

        dtTeachers.Columns.Add("TeacherID", Type.GetType("System.Int32"))
        dtTeachers.Columns.Add("Όνομα", Type.GetType("System.String"))
        dtTeachers.Columns.Add("Σύνολο Αναπληρώσεων", Type.GetType("System.Int32"))
        dtTeachers.Columns.Add("Περίοδοι που δόθηκαν για αναπλήρωση 1o Τετ", Type.GetType("System.Int32"))
        dtTeachers.Columns.Add("Περίοδοι που δόθηκαν για αναπλήρωση 2ο Τετ", Type.GetType("System.Int32"))
        dtTeachers.Columns.Add("Δεν κάνει αναπληρώσεις", Type.GetType("System.Boolean"))

        For Each row In TeachersT
            Dim newrow As DataRow = dtTeachers.NewRow
            newrow("TeacherID") = row.TeacherID
            newrow("Όνομα") = row.FullName
            newrow("Σύνολο Αναπληρώσεων") = row.TotSub
            newrow("Περίοδοι που δόθηκαν για αναπλήρωση 1o Τετ") = row.TPforSub
            newrow("Περίοδοι που δόθηκαν για αναπλήρωση 2ο Τετ") = row.TPforSub2
            newrow("Δεν κάνει αναπληρώσεις") = row.NoSubs
            dtTeachers.Rows.Add(newrow)
        Next

        dgvEditTeachers.DataSource = dtTeachers

        dgvEditTeachers.Columns("TeacherID").Visible = False
        dgvEditTeachers.AutoResizeColumns()
        dgvEditTeachers.Columns("Όνομα").ReadOnly = True

        SetSelect(Me)

    End Sub
    Private Sub dgvEditTeachers_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEditTeachers.CellEnter
        ' A DBNull name is not captured, so Old_Name keeps the last name recorded.
        If e.ColumnIndex = dgvEditTeachers.Columns("Όνομα").Index Then
            If Not IsDBNull(dgvEditTeachers.CurrentCell.Value) Then Old_Name = CStr(dgvEditTeachers.CurrentCell.Value)
        End If
    End Sub
    Private Sub dgvEditTeachers_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEditTeachers.CellValueChanged

        If e.ColumnIndex = dgvEditTeachers.Columns("Όνομα").Index Then
            MsgBox("Δεν μπορείτε να τροποποιήσετε τα ονόματα των καθηγητών", MsgBoxStyle.OkOnly, "Απαγόρευση")
            ' The handler is detached during the restore so that the assignment does not re-enter
            ' this method and show the message again.
            RemoveHandler dgvEditTeachers.CellValueChanged, AddressOf dgvEditTeachers_CellValueChanged
            dgvEditTeachers.CurrentCell.Value = Old_Name
            AddHandler dgvEditTeachers.CellValueChanged, AddressOf dgvEditTeachers_CellValueChanged
        Else
            ' A cleared figure is saved as 0, the column's default.
            If IsDBNull(dgvEditTeachers.CurrentCell.Value) Then
                RemoveHandler dgvEditTeachers.CellValueChanged, AddressOf dgvEditTeachers_CellValueChanged
                dgvEditTeachers.CurrentCell.Value = 0
                AddHandler dgvEditTeachers.CellValueChanged, AddressOf dgvEditTeachers_CellValueChanged
            End If

            ' Every edit writes all four figures of the current row, not just the changed cell.
            ' The checkbox is stored as 1 or 0.
            Dim MySQLquery As String =
             "UPDATE Teachers SET TotSub = " & dgvEditTeachers.CurrentRow.Cells("Σύνολο Αναπληρώσεων").Value &
             ", TPforSub = " & dgvEditTeachers.CurrentRow.Cells("Περίοδοι που δόθηκαν για αναπλήρωση 1o Τετ").Value &
             ", NoSubs = " & If(CBool(dgvEditTeachers.CurrentRow.Cells("Δεν κάνει αναπληρώσεις").Value), 1, 0) &
             ", TPforSub2 = " & dgvEditTeachers.CurrentRow.Cells("Περίοδοι που δόθηκαν για αναπλήρωση 2ο Τετ").Value &
             " WHERE TeacherID=" & dgvEditTeachers.CurrentRow.Cells("TeacherID").Value & ";"

            RunSqlAccessR(MySQLquery, -10, 0)

            Dim drr As DataRow()
            Dim sqlfilter As String

            ' The filter finds the cached row for this teacher. If no row has this TeacherID, the
            ' loop does nothing and only the database changes.
            sqlfilter = "TeacherID=" & dgvEditTeachers.CurrentRow.Cells("TeacherID").Value & ""
            drr = Teachers_.Select(sqlfilter)

            For Each dr As DataRow In drr

                dr("TotSub") = dgvEditTeachers.CurrentRow.Cells("Σύνολο Αναπληρώσεων").Value
                dr("TPforSub") = dgvEditTeachers.CurrentRow.Cells("Περίοδοι που δόθηκαν για αναπλήρωση 1o Τετ").Value
                dr("TPforSub2") = dgvEditTeachers.CurrentRow.Cells("Περίοδοι που δόθηκαν για αναπλήρωση 2ο Τετ").Value
                ' NoSubs is cached as 1 or 0, the same form that was written to the database.
                dr("NoSubs") = If(CBool(dgvEditTeachers.CurrentRow.Cells("Δεν κάνει αναπληρώσεις").Value), 1, 0)

            Next

        End If

    End Sub
End Class
