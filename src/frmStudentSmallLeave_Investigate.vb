''' <summary>
''' Lists the students who took leave between the two date pickers, with a count per student, and
''' shows the individual leave records of the selected student, or of all students when the check
''' box is ticked. Changing either picker rebuilds the summary grid. Selecting a row, or toggling
''' the check box, rebuilds the details grid and the label above it. Both queries build the same
''' day-aligned range from the pickers.
''' </summary>
Public Class frmStudentSmallLeave_Investigate

    Private Sub frmStudentSmallLeave_Investigate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dt As DataTable

        Dim sql As String = "SELECT MIN(slLeaveDateTime) As MinDtTm FROM tblSmallLeave_Leave"
        ' MIN over an empty table still returns one row, with a NULL value, so the NULL check
        ' leaves the picker unchanged when there are no leaves.
        dt = RunSqlAccessR(sql, -10, 0)
        If dt.Rows.Count > 0 And Not IsDBNull(dt.Rows(0)("MinDtTm")) Then
            ' Setting the picker raises dtpFrom_ValueChanged only if the value actually changes.
            dtpFrom.Value = dt.Rows(0)("MinDtTm")
        End If

        ' Called explicitly so the grid is filled even when the picker value did not change.
        LoadStudentsWithLeaves()

    End Sub

    ''' <summary>
    ''' Builds the summary grid, one row per student with leaves in range, sorted by leave count,
    ''' highest first.
    ''' </summary>
    Private Sub LoadStudentsWithLeaves()
        Dim dt As DataTable
        Dim dtpF As Date
        Dim dtpT As Date

        dtpF = dtpFrom.Value
        ' Converting to a string and back to Date drops the time part, so a picker value of 14:30
        ' becomes 0:00 and the range starts at the start of the day.
        dtpF = dtpF.ToString("yyyy/MM/dd")
        Dim s_From As String = dtpF.ToString("yyyy/MM/dd H:mm")

        dtpT = dtpTo.Value
        dtpT = dtpT.ToString("yyyy/MM/dd")
        ' Extends the end bound to 23:59 on the To day, so leaves later that day are included.
        dtpT = dtpT.AddHours(23)
        dtpT = dtpT.AddMinutes(59)
        Dim s_To As String = dtpT.ToString("yyyy/MM/dd H:mm")

        ' The ΑΜ alias must stay as it is, because the selection handler reads the cell by that
        ' name.
        Dim sql As String = "SELECT slAM AS ΑΜ, LastName AS Επώνυμο, FirstName AS Όνομα, Class AS Τμήμα, COUNT(*) AS Πλήθος FROM tblSmallLeave_Students
                    JOIN Students ON AM=slAM
                    JOIN tblSmallLeave_Leave ON LeaveID=tblSmallLeave_LeaveID
                    WHERE slLeaveDateTime>='" & s_From & "' AND slLeaveDateTime<='" & s_To & "'
                    GROUP BY slAM, LastName, FirstName, Class
                    ORDER BY Πλήθος DESC, LastName, FirstName, Class"
        dt = RunSqlAccessR(sql, -10, 0)
        dgvStudentWithLeaves.DataSource = dt
        dgvStudentWithLeaves.AutoResizeColumns()

    End Sub

    Private Sub dtpFrom_ValueChanged(sender As Object, e As EventArgs) Handles dtpFrom.ValueChanged
        LoadStudentsWithLeaves()
    End Sub

    Private Sub dtpTo_ValueChanged(sender As Object, e As EventArgs) Handles dtpTo.ValueChanged
        LoadStudentsWithLeaves()
    End Sub

    Private Sub dgvStudentWithLeaves_SelectionChanged(sender As Object, e As EventArgs) Handles dgvStudentWithLeaves.SelectionChanged
        ' CurrentRow is Nothing when the grid has no rows.
        If IsNothing(dgvStudentWithLeaves.CurrentRow) Then Exit Sub
        Dim AM As Integer = dgvStudentWithLeaves.CurrentRow.Cells("ΑΜ").Value
        LoadSelectedStudentLeave(AM)
    End Sub

    ''' <summary>
    ''' Fills the details grid for one student, or for everyone when chkShowAllStudents is ticked.
    ''' It shows a wait cursor while it runs.
    ''' </summary>
    Private Sub LoadSelectedStudentLeave(AM As Integer)
        Me.Cursor = Cursors.WaitCursor

        If Not IsNothing(dgvStudentWithLeaves.CurrentRow) Then
            Dim dt As DataTable
            Dim dtpF As Date
            Dim dtpT As Date

            dtpF = dtpFrom.Value
            dtpF = dtpF.ToString("yyyy/MM/dd")
            Dim s_From As String = dtpF.ToString("yyyy/MM/dd H:mm")

            dtpT = dtpTo.Value
            dtpT = dtpT.ToString("yyyy/MM/dd")
            dtpT = dtpT.AddHours(23)
            dtpT = dtpT.AddMinutes(59)
            Dim s_To As String = dtpT.ToString("yyyy/MM/dd H:mm")

            Dim alSQL As String
            Dim SQL As String
            Dim AllStudents As Boolean

            ' Prefix to the WHERE clause. It is emptied in all-students mode so that only the date
            ' range filters.
            alSQL = "AM=" & AM & " AND "
            AllStudents = False
            If chkShowAllStudents.Checked Then
                AllStudents = True
                alSQL = ""
            End If

            ' ROW_NUMBER gives a running number in the same newest-first order as the result.
            SQL = "SELECT ROW_NUMBER() OVER(ORDER BY slLeaveDateTime DESC) AS [Α/Α], slAM AS ΑΜ, LastName AS Επώνυμο, FirstName AS Όνομα, Class AS Τμήμα, tblSmallLeave_Reasons.slReason AS Λόγος, slLeaveDateTime AS [Ημ/Ωρα Αποχώρησης], slReturnDateTime AS [Ημ/Ωρα Επιστροφής], slTeacherName AS Καθηγητής FROM tblSmallLeave_Students
                        JOIN Students ON AM=slAM
                        JOIN tblSmallLeave_Leave ON LeaveID=tblSmallLeave_LeaveID
                        JOIN tblSmallLeave_Reasons ON tblSmallLeave_Leave.slReason=tblSmallLeave_ReasonsID
                        WHERE " & alSQL & "slLeaveDateTime>='" & s_From & "' AND slLeaveDateTime<='" & s_To & "'
                        ORDER BY slLeaveDateTime DESC"

            dt = RunSqlAccessR(SQL, -10, 0)

            If dt.Rows.Count > 0 Then
                dgvSelectedStudentLeave.DataSource = dt

                ' In single-student mode the identity columns are hidden, because the label shows
                ' them instead.
                dgvSelectedStudentLeave.Columns("ΑΜ").Visible = False
                dgvSelectedStudentLeave.Columns("Επώνυμο").Visible = False
                dgvSelectedStudentLeave.Columns("Όνομα").Visible = False
                dgvSelectedStudentLeave.Columns("Τμήμα").Visible = False

                If AllStudents Then
                    dgvSelectedStudentLeave.Columns("ΑΜ").Visible = True
                    dgvSelectedStudentLeave.Columns("Επώνυμο").Visible = True
                    dgvSelectedStudentLeave.Columns("Όνομα").Visible = True
                    dgvSelectedStudentLeave.Columns("Τμήμα").Visible = True
                End If


                ' Sex codes Α and Θ choose the two gendered titles. Any other value, including
                ' "Undefined", chooses the neutral title.
                Select Case Sex(AM)
                    Case "Α"
                        lblSelectedStudent_title.Text = "Επιλεγμένος Μαθητής:"
                    Case "Θ"
                        lblSelectedStudent_title.Text = "Επιλεγμένη Μαθήτρια:"
                    Case Else
                        lblSelectedStudent_title.Text = "Επιλεγμένος Μαθητής/τρια:"
                End Select

                ' Takes the student's details from the first row, which is the newest leave.
                lblSelectedStudent.Text = dt.Rows(0)("ΑΜ") & " " & dt.Rows(0)("Επώνυμο") & " " & dt.Rows(0)("Όνομα") & " " & dt.Rows(0)("Τμήμα")
                If chkShowAllStudents.Checked Then
                    lblSelectedStudent_title.Text = ""
                    lblSelectedStudent.Text = "Όλοι οι Μαθητές"
                End If
                dgvSelectedStudentLeave.AutoResizeColumns()

            Else
                ' Only the grid and the student label are cleared. The title label keeps its
                ' previous text.
                dgvSelectedStudentLeave.DataSource = Nothing
                lblSelectedStudent.Text = ""
            End If
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns the stored code, or "Undefined" when there is no registration row or the value is
    ''' NULL.
    ''' </summary>
    Private Function Sex(AM As Integer) As String
        Dim dt As DataTable
        Dim sql As String = "SELECT Sex FROM tblRegistration_Students WHERE AM=" & AM
        dt = RunSqlAccessR(sql, -10, 0)
        If dt.Rows.Count > 0 Then
            If Not IsDBNull(dt.Rows(0)("Sex")) Then
                Return dt.Rows(0)("Sex")
            End If
        End If

        Return "Undefined"

    End Function
    Private Sub chkShowAllStudents_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAllStudents.CheckedChanged
        ' The summary grid is disabled in all-students mode, since selecting a student has no
        ' effect there.
        dgvStudentWithLeaves.Enabled = Not chkShowAllStudents.Checked
        ' Reruns the selection handler to rebuild the details grid. It still needs a current row
        ' in the summary grid.
        dgvStudentWithLeaves_SelectionChanged(Nothing, Nothing)
    End Sub


End Class
