''' <summary>
''' Lists excuse-permit records in a grid and lets the user pick one, which the caller reads back
''' after the form closes. OutPermit decides which table is used: tblExcusePermit when True,
''' tblExcusePermit_In otherwise. It must be set before the form loads, because the Load handler and
''' every search read it. The choice goes back through tblExcusePermitID, which stays -1 when
''' nothing is chosen, and through OpenAsGroup. The search box rebuilds the grid on each keystroke.
''' Enter, Escape and the arrow keys give keyboard control over choosing and moving between rows.
''' </summary>
Public Class frmExcusePermit_Open

    Public _OutPermit As Boolean = True
    Public _tblExcusePermitID As Integer = -1
    Public _OpenAsGroup As Boolean = False
    Property OutPermit() As Boolean
        Get
            Return _OutPermit
        End Get
        Set(ByVal value As Boolean)
            _OutPermit = value
        End Set
    End Property
    ''' <summary>
    ''' Exposed as String over an Integer field, so the setter converts with CInt and the getter
    ''' converts back. A grid cell value of 42 is stored as 42 and read back as "42".
    ''' </summary>
    Property tblExcusePermitID() As String
        Get
            Return _tblExcusePermitID
        End Get
        Set(ByVal value As String)
            _tblExcusePermitID = CInt(value)
        End Set
    End Property
    Property OpenAsGroup() As Boolean
        Get
            Return _OpenAsGroup
        End Get
        Set(ByVal value As Boolean)
            _OpenAsGroup = value
        End Set
    End Property

    Private Sub frmExcusePermit_Open_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim q As String
        If _OutPermit = True Then
            q = "SELECT tblExcusePermitID,tblExcusePermit.StudentID,tblExcusePermit.AM, LastName AS Επώνυμο, FirstName AS Όνομα, Class AS Τμήμα, Reason AS Λόγος,LeaveDateTime AS [Ημερ./Ώρα Αποχώρησης], ReturnDateTime AS [Ημερ./Ώρα Επιστροφής],TeacherName AS Καθηγητής,CurrentDateTime,GroupID FROM tblExcusePermit JOIN Students ON Students.StudentID = tblExcusePermit.StudentID ORDER BY LeaveDateTime DESC, Class, LastName, FirstName"
        Else
            q = "SELECT tblExcusePermit_InID,tblExcusePermit_In.StudentID,tblExcusePermit_In.AM, LastName AS Επώνυμο, FirstName AS Όνομα, Class AS Τμήμα, Reason AS Λόγος,LeaveDateTime AS [Ημερ./Ώρα Αποχώρησης], TeacherName AS Καθηγητής,CurrentDateTime,GroupID FROM tblExcusePermit_In JOIN Students ON Students.StudentID = tblExcusePermit_In.StudentID ORDER BY LeaveDateTime DESC, Class, LastName, FirstName"
        End If
        ' Any column this handler later hides by name must appear in the matching SELECT list, or
        ' the Columns lookup fails.
        Dim dt As DataTable = RunSqlAccessR(q, -10, 0)
        dgvPermits.DataSource = dt
        ' Hides the key column for the active table, plus the student key, timestamp and group
        ' columns, so only readable fields stay visible.
        If _OutPermit = True Then
            dgvPermits.Columns("tblExcusePermitID").Visible = False
        Else
            dgvPermits.Columns("tblExcusePermit_InID").Visible = False
        End If
        dgvPermits.Columns("StudentID").Visible = False
        dgvPermits.Columns("CurrentDateTime").Visible = False
        dgvPermits.Columns("GroupID").Visible = False
        dgvPermits.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    End Sub

    ''' <summary>
    ''' Also called from the Enter key with Nothing arguments, so it reads only the current row,
    ''' never sender or e.
    ''' </summary>
    Private Sub dgvPermits_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvPermits.CellDoubleClick
        If IsNothing(dgvPermits.CurrentRow) = True Then Exit Sub
        If _OutPermit = True Then
            tblExcusePermitID = dgvPermits.CurrentRow.Cells("tblExcusePermitID").Value
        Else
            tblExcusePermitID = dgvPermits.CurrentRow.Cells("tblExcusePermit_InID").Value
        End If
        ' A permit counts as a group when more than one row shares its GroupID. If rows with
        ' GroupID 7 appear three times, Select returns three and the question is asked.
        Dim GroupID As Integer = dgvPermits.CurrentRow.Cells("GroupID").Value
        Dim dt As DataTable = dgvPermits.DataSource
        ' Counts only rows in the table bound now, so an active search filter can hide other
        ' members of the group.
        If dt.Select("GroupID =" & GroupID).Count > 1 Then
            If MessageBox.Show("Η Άδεια αποτελεί μέρος Ομαδικής άδειας. Θέλετε να ανοίξει όλη η Ομάδα;", "Ομαδική Άδεια", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then OpenAsGroup = True
        End If
        ' Closes whatever the answer, so the caller always gets the chosen ID. OpenAsGroup stays
        ' False unless Yes was picked.
        Me.Close()
    End Sub
    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        LoadStudents(txtSearch.Text)
    End Sub
    Private Sub LoadStudents(SearchString As String)
        ' Single quotes are removed before the text goes into the LIKE patterns, so "O'Brien"
        ' searches for "OBrien" and cannot end the SQL literal early. Empty text gives '%%', which
        ' matches any non-null value.
        SearchString = Replace(SearchString, "'", "")
        Dim q As String
        If _OutPermit = True Then
            ' The outgoing query also searches ReturnDateTime. The incoming table's query has no
            ' such column, so it has one fewer condition.
            q = "SELECT tblExcusePermitID,tblExcusePermit.StudentID,tblExcusePermit.AM, LastName AS Επώνυμο, FirstName AS Όνομα, Class AS Τμήμα, Reason AS Λόγος,LeaveDateTime AS [Ημερ./Ώρα Αποχώρησης], ReturnDateTime AS [Ημερ./Ώρα Επιστροφής],TeacherName AS Καθηγητής,CurrentDateTime,GroupID FROM tblExcusePermit JOIN Students ON Students.StudentID = tblExcusePermit.StudentID WHERE (tblExcusePermit.AM Like '%" & SearchString & "%' OR LastName Like '%" & SearchString & "%' OR FirstName Like '%" & SearchString & "%' OR Class Like '%" & SearchString & "%' OR Reason Like '%" & SearchString & "%' OR LeaveDateTime Like '%" & SearchString & "%' OR ReturnDateTime Like '%" & SearchString & "%')  ORDER BY LeaveDateTime DESC, Class, LastName, FirstName"
        Else
            q = "SELECT tblExcusePermit_InID,tblExcusePermit_In.StudentID,tblExcusePermit_In.AM, LastName AS Επώνυμο, FirstName AS Όνομα, Class AS Τμήμα, Reason AS Λόγος,LeaveDateTime AS [Ημερ./Ώρα Αποχώρησης],TeacherName AS Καθηγητής,CurrentDateTime,GroupID FROM tblExcusePermit_In JOIN Students ON Students.StudentID = tblExcusePermit_In.StudentID WHERE (tblExcusePermit_In.AM Like '%" & SearchString & "%' OR LastName Like '%" & SearchString & "%' OR FirstName Like '%" & SearchString & "%' OR Class Like '%" & SearchString & "%' OR Reason Like '%" & SearchString & "%' OR LeaveDateTime Like '%" & SearchString & "%')  ORDER BY LeaveDateTime DESC, Class, LastName, FirstName"
        End If
        Dim dt As DataTable = RunSqlAccessR(q, -10, 0)
        dgvPermits.DataSource = dt
        If _OutPermit = True Then
            dgvPermits.Columns("tblExcusePermitID").Visible = False
        Else
            dgvPermits.Columns("tblExcusePermit_InID").Visible = False
        End If
        dgvPermits.Columns("StudentID").Visible = False
        dgvPermits.Columns("CurrentDateTime").Visible = False
        dgvPermits.Columns("GroupID").Visible = False
        dgvPermits.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        dgvPermits.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    End Sub

    Private Sub frmExcusePermit_Open_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape closes without choosing anything, which leaves tblExcusePermitID at its last
        ' value, -1 if no row was picked.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
        If e.KeyCode = Keys.Enter Then
            If IsNothing(dgvPermits.CurrentRow) Then Exit Sub
            dgvPermits_CellDoubleClick(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Down Then
            If IsNothing(dgvPermits.CurrentRow) Then Exit Sub
            ' Moves the current cell one row down in the AM column only when a next row exists, so
            ' the last row stays selected.
            If dgvPermits.RowCount > dgvPermits.CurrentRow.Index + 1 Then
                dgvPermits.CurrentCell = dgvPermits.Item("AM", dgvPermits.CurrentCell.RowIndex + 1)
            End If
        End If
        If e.KeyCode = Keys.Up Then
            If IsNothing(dgvPermits.CurrentRow) Then Exit Sub
            ' Moves up only from row 1 or higher, so the first row stays selected.
            If dgvPermits.CurrentRow.Index > 0 Then
                dgvPermits.CurrentCell = dgvPermits.Item("AM", dgvPermits.CurrentCell.RowIndex - 1)
            End If
        End If
    End Sub
End Class
