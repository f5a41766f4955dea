''' <summary>
''' Presents a searchable list of students for the user to pick one, returning the choice through
''' StudentID after the form closes. LoadStudents builds the list from the search box and the
''' show-all checkbox and reruns whenever either changes. A double-click or Enter stores the current
''' row's ID in _StudentID and closes the form, unless the row's Exclude flag is set, in which case
''' a message is shown and the form stays open. Closing the form any other way leaves _StudentID at
''' its initial -1. Arrow keys pressed outside the grid move its selection, so the user can keep
''' typing in the search box.
''' </summary>
Public Class frmRegistration_OpenStudent

    ''' <summary>
    ''' The getter and setter convert between this String property and the Integer field, so values
    ''' assigned here must be numeric.
    ''' </summary>
    Public Property StudentID As String
        Get
            Return _StudentID
        End Get
        Set(value As String)
            _StudentID = value
        End Set
    End Property
    ''' <summary>
    ''' A value of -1 means no student was chosen.
    ''' </summary>
    Public _StudentID As Integer = -1
    ''' <summary>
    ''' Also called from the Enter key handler with Nothing arguments, which works because it reads
    ''' only CurrentRow and never e.
    ''' </summary>
    Private Sub DgvOpen_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvOpen.CellDoubleClick
        If Not IsNothing(dgvOpen.CurrentRow) Then
            ' A null Exclude is treated as not excluded.
            If Not IsDBNull(dgvOpen.CurrentRow.Cells.Item("Exclude").Value) Then
                If dgvOpen.CurrentRow.Cells.Item("Exclude").Value = True Then
                    MsgBox("Η εγγραφή του μαθητή έχει ιδιαιτερότητα." & vbNewLine & "Παρακαλώ επικοινωνήστε με τον υπεύθυνο εγγραφών", 64, "Επικοινωνήστε με τον υπεύθυνο εγγραφών")
                    Exit Sub
                End If
            End If

            ' Storing the ID just before closing is what hands the result back to the code that
            ' opened the form.
            _StudentID = dgvOpen.CurrentRow.Cells.Item("tblRegistration_StudentsID").Value
            Me.Close()
        End If

    End Sub

    Private Sub FrmRegistration_OpenStudent_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call LoadStudents("", chkShowAll.Checked)
        ' Focus goes to the search box so typing filters straight away.
        txtSearch.Select()
    End Sub
    Private Sub LoadStudents(SearchString As String, ShowAll As Boolean)
        ' Apostrophes are removed rather than doubled, so searching O'Neil looks for ONeil.
        SearchString = Replace(SearchString, "'", "")
        Dim mydatetime As Integer = GetDateTimeFromSQLServer.Year
        Dim tmpSchoolYear As String = mydatetime & "-" & mydatetime + 1
        ' Without ShowAll, lists students that have a registration outside the current school year
        ' and none in it, plus every student whose AM is '0'.
        Dim strCondition As String = "And (AM IN (SELECT DISTINCT AM FROM tblRegistration_Registration WHERE SchoolYear<>'" & tmpSchoolYear & "' AND reSchoolYear<>'" & tmpSchoolYear & "' AND AM NOT IN (SELECT DISTINCT AM FROM tblRegistration_Registration WHERE SchoolYear='" & tmpSchoolYear & "' OR reSchoolYear='" & tmpSchoolYear & "')) OR AM='0')"
        If ShowAll = True Then
            strCondition = ""
        End If

        ' Exclude is not filtered here, so excluded students are listed but blocked on selection;
        ' results are sorted by last name, then first name.
        Dim sql As String = "SELECT tblRegistration_StudentsID, AM, ID AS [Αρ. Ταυτότητας], Sex AS Φύλο, LastName AS Επίθετο, FirstName AS Όνομα, FatherName AS [Όνομα Πατέρα], MotherName AS [Όνομα Μητέρας], Exclude " &
                            "FROM tblRegistration_Students " &
                            "WHERE (AM Like '%" & SearchString & "%' OR ID Like '%" & SearchString & "%' OR Sex Like '%" & SearchString & "%' OR LastName Like '%" & SearchString & "%' OR FirstName Like '%" & SearchString & "%' OR FatherName Like '%" & SearchString & "%' OR MotherName Like '%" & SearchString & "%') " & strCondition & " ORDER BY LastName, FirstName"
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
        dgvOpen.DataSource = dt
        dgvOpen.Columns.Item("tblRegistration_StudentsID").Visible = False
        dgvOpen.Columns.Item("Exclude").Visible = False
        dgvOpen.AutoSizeColumnsMode = DataGridViewAutoSizeColumnMode.AllCells
    End Sub

    Private Sub ChkShowAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAll.CheckedChanged
        Call LoadStudents(txtSearch.Text, chkShowAll.Checked)
    End Sub

    Private Sub TxtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        Call LoadStudents(txtSearch.Text, chkShowAll.Checked)
    End Sub

    Private Sub FrmRegistration_OpenStudent_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Escape cancels, leaving _StudentID at -1.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

        If e.KeyCode = Keys.Enter Then
            If Not IsNothing(dgvOpen.CurrentRow) Then
                Call DgvOpen_CellDoubleClick(Nothing, Nothing)
            End If

        End If

        ' Up and Down move the current cell in the AM column only when the grid lacks focus, so
        ' the grid's own arrow handling is not doubled.
        If e.KeyCode = Keys.Down And dgvOpen.Focused = False Then
            If Not IsNothing(dgvOpen.CurrentRow) Then 'something is selected
                ' With 5 rows and the current row at index 4, 5 > 5 fails, so the selection stops
                ' at the last row.
                If dgvOpen.RowCount > dgvOpen.CurrentRow.Index + 1 Then
                    dgvOpen.CurrentCell = dgvOpen.Item("AM", dgvOpen.CurrentCell.RowIndex + 1)
                End If
            End If
        End If

        If e.KeyCode = Keys.Up And dgvOpen.Focused = False Then
            If Not IsNothing(dgvOpen.CurrentRow) Then 'something is selected
                If dgvOpen.CurrentRow.Index > 0 Then
                    dgvOpen.CurrentCell = dgvOpen.Item("AM", dgvOpen.CurrentCell.RowIndex - 1)
                End If
            End If
        End If
    End Sub


End Class
