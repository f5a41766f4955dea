' Loads the class list that the offence-assignment form starts from. The constructor stores the
' student id, parsed from a string with CInt, along with the offence id and the view-all flag. The
' Load event moves dtpFrom to the server date, resets the day counters and calls LoadData.
' LoadData picks a class query by privilege level, binds the results to dgvClasses, preselects the
' student's class and marks some classes in red. Both the Load event and LoadData detach the
' selection handlers before changing values in code, reattach them, then call the handlers
' directly once so that dependent views load a single time.
Partial Public Class frmOffence_Assign
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal OffID As String, ByVal _ofstID As Integer, ByVal AllVA As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        StudentID = CInt(OffID)

        AllowViewAll = AllVA
        ofstID = _ofstID

    End Sub

    Dim StudentID As Integer = -1
    Dim ofstID As Integer = -1
    Dim AllowViewAll As Boolean = False
    ''' <summary>
    ''' Set only when an administrator answers No to the prompt; once it is True, later LoadData
    ''' calls skip the prompt.
    ''' </summary>
    Dim ViewAll As Boolean = False
    Dim dgvwk_Back_coulours(5, 7) As Color
    ''' <summary>
    ''' The initializer runs at construction, so it queries the server date once for each form
    ''' instance.
    ''' </summary>
    Dim Selected_dt As Date = GetDateTimeFromSQLServer()
    Dim PrintOptions As Integer = 1
    Dim listtblOffences_StudentsID_toPrint As New List(Of Integer)
    Dim PageNo As Integer = 1
    Dim LastRec As Integer = 0
    Dim LastRec2 As Integer = 0

    Private Sub frmOffence_Assign_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Compares only the date part, as yyyy/MM/dd text, and detaches the handler so that moving
        ' the picker does not fire dtpFrom_ValueChanged.
        If dtpFrom.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then
            'Αλλαγή ημερομηνιών
            RemoveHandler dtpFrom.ValueChanged, AddressOf dtpFrom_ValueChanged
            dtpFrom.Value = GetDateTimeFromSQLServer()
            AddHandler dtpFrom.ValueChanged, AddressOf dtpFrom_ValueChanged
        End If

        lblTotalDays.Text = 0
        lblDaysLeft.Text = 0

        Call LoadData()
        ' Called directly with a Nothing argument so that the grids depending on the class
        ' selection are filled after loading.
        dgvClasses_SelectionChanged(dgvClasses, Nothing)
        dgvPunishments_SelectionChanged(Nothing, Nothing)

    End Sub

    Private Sub LoadData()
        Me.Cursor = Cursors.WaitCursor
        Dim cs As String

        Dim dt As DataTable

        ' Level 0 is the administrator branch; levels 1 to 3 force AllowViewAll to True; any other
        ' level keeps the value passed to the constructor.
        Dim UP As Integer = UserPrivilages()
        If UP = 0 Then
            'Διαχειριστής
            If Not ViewAll Then
                If MsgBox("Ως διαχειριστής μπορείτε να δείτε όλα τα τμήματα ή μόνο τα τμήματα για τα οποία έχετε την υπευθυνότητα." & vbNewLine & "Θέλετε να δείτε μόνο τα τμήματα για τα οποία έχετε την υπευθυνότητα;", vbYesNo + vbInformation, "Διαχειριστής") = MsgBoxResult.No Then
                    'Να δει όλα τα τμήματα
                    ViewAll = True
                End If
            End If
        ElseIf UP <= 3 Then
            AllowViewAll = True
        End If
        ' Example: a user at level 2 has AllowViewAll forced True just above, so gets the full
        ' list; a level 5 user with AllVA True still gets the teacher query, because UP is greater
        ' than 3.
        If (UP > 0 And UP <= 3 And AllowViewAll) Or (UP = 0 And ViewAll) Then
            cs = "SELECT DISTINCT([Class]) AS Τμήμα FROM [Students] Join StudentChoices ON Students.StudentID=StudentChoices.StudentID WHERE Class<>'' AND LEN(Students.AM)<=" & AM_Length & "  ORDER BY Class"
        Else
            ' Apostrophes in the teacher name are doubled for the SQL literal. The UNION adds the
            ' classes of the students already linked to offence ofstID and removes duplicates.
            cs = "Select DISTINCT([dtClass]) AS Τμήμα FROM tblExtraDuties WHERE dtApproved=1 and dtTeacherName='" & TeacherName.Replace("'", "''") & "' and (dtType=2 or dtType=3 or dtType=5) " & vbNewLine &
                "UNION" & vbNewLine &
                "Select DISTINCT(Class) AS Τμήμα FROM Students WHERE StudentID IN (SELECT [ofStudentID] FROM [tblOffences_Students] WHERE of_st_OffenceID=" & ofstID & ")" & vbNewLine &
                "ORDER BY dtClass"
        End If

        dt = RunSqlAccessR(cs, -10)

        ' Detached so that binding the DataSource does not fire the selection handler before the
        ' preselection below.
        RemoveHandler dgvClasses.SelectionChanged, AddressOf dgvClasses_SelectionChanged

        dgvClasses.DataSource = dt

        If dgvClasses.Rows.Count = 0 Then

            MsgBox("Δεν έχετε υπευθυνότητα για κανένα τμήμα." & vbNewLine & "Δεν μπορείτε να δείτε το ιστορικό καταγγελιών", vbInformation + vbOKOnly, "Δεν έχετε υπευθυνότητα")
            ' An empty list means there is nothing to show, so the form closes instead of
            ' continuing.
            Me.Close()

        Else

            dgvClasses.ClearSelection()
            AddHandler dgvClasses.SelectionChanged, AddressOf dgvClasses_SelectionChanged

            dgvClasses.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            cs = "SELECT Class FROM Students WHERE StudentID = " & StudentID

            Dim dtC As DataTable

            dtC = RunSqlAccessR(cs, -10)

            If dtC.Rows.Count > 0 Then

                For Each dr As DataGridViewRow In dgvClasses.Rows
                    ' Stops at the first grid row whose class equals the student's class.
                    If dr.Cells("Τμήμα").Value = dtC.Rows(0)("Class") Then

                        RemoveHandler dgvClasses.SelectionChanged, AddressOf dgvClasses_SelectionChanged
                        dgvClasses.CurrentCell = dgvClasses.Rows(dr.Index.ToString).Cells("Τμήμα")
                        AddHandler dgvClasses.SelectionChanged, AddressOf dgvClasses_SelectionChanged
                        dgvClasses_SelectionChanged(dgvClasses, Nothing)

                        Exit For
                    End If
                Next

            Else
                'Αν δεν έχει εκχωρημένο τμήμα επιλέγουμε το πρώτο
                RemoveHandler dgvClasses.SelectionChanged, AddressOf dgvClasses_SelectionChanged
                dgvClasses.CurrentCell = dgvClasses.Rows(0).Cells("Τμήμα")
                AddHandler dgvClasses.SelectionChanged, AddressOf dgvClasses_SelectionChanged
                dgvClasses_SelectionChanged(dgvClasses, Nothing)
            End If

            ' Makes the current cell show as selected as well, because ClearSelection was called
            ' earlier.
            dgvClasses.Rows(dgvClasses.CurrentCell.RowIndex).Cells(dgvClasses.CurrentCell.ColumnIndex).Selected = True

            cs = "SELECT DISTINCT Class FROM tblOffences_Students Join Students on ofStudentID=StudentID Join tblOffences ON of_st_OffenceID=OffenceID WHERE ofPun_SavedTemp=0 order by Class"

            Dim dtB As DataTable

            dtB = RunSqlAccessR(cs, -10)

            ' Paints a class row red when the class has any student record linked to an offence
            ' with ofPun_SavedTemp=0; the inner loop stops at the first match.
            For Each dr As DataGridViewRow In dgvClasses.Rows
                For Each dx As DataRow In dtB.Rows
                    If dx("Class") = dr.Cells("Τμήμα").Value Then
                        For Each c As DataGridViewCell In dr.Cells
                            c.Style.BackColor = Color.Red
                        Next
                        Exit For
                    End If
                Next
            Next

            ' Turns off header sorting so the rows keep the order set by ORDER BY.
            For Each cc As DataGridViewColumn In dgvClasses.Columns
                cc.SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            SetColorsToClasses()

            Me.Cursor = Cursors.Default

        End If
    End Sub

End Class
