''' <summary>
''' Lets the user move students between two grids, those not excluded and those flagged as excluded,
''' by switching the Exclude column of tblRegistration_Students. Both grids are filled by
''' near-identical queries that differ only in the Exclude value they match and in the grid they
''' fill. Double-clicking a row in either grid writes the opposite flag and then reloads both grids,
''' so the student leaves one grid and, subject to the school-year filter, appears in the other. The
''' search box filters only the open grid, while the excluded grid is always reloaded unfiltered.
''' </summary>
Public Class frmRegistration_Exclude
    Private Sub frmRegistration_Exclude_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Both grids start unfiltered by text but with the school-year restriction on, since
        ' ShowAll is False.
        Call LoadStudents("", False)
        Call LoadExcluded("", False)
    End Sub
    ''' <summary>
    ''' Fills dgvOpen with students whose Exclude is 0 and whose AM, ID, sex or any name field
    ''' contains SearchString; with ShowAll False it further keeps only AMs that have a registration
    ''' row outside the current school year.
    ''' </summary>
    Private Sub LoadStudents(SearchString As String, ShowAll As Boolean)
        ' Doubling each apostrophe keeps a name like O'Neil inside the quoted SQL literal instead
        ' of ending it early.
        SearchString = Replace(SearchString, "'", "''")
        Dim mydatetime As Integer = GetDateTimeFromSQLServer.Year
        ' Builds the current school-year label from the server's year, so 2024 gives "2024-2025".
        Dim tmpSchoolYear As String = mydatetime & "-" & mydatetime + 1
        ' An AM qualifies if any one of its registration rows has neither SchoolYear nor
        ' reSchoolYear equal to that label, even if another of its rows is in the current year.
        Dim strCondition As String = "And AM IN (SELECT DISTINCT AM FROM tblRegistration_Registration WHERE SchoolYear<>'" & tmpSchoolYear & "' AND reSchoolYear<>'" & tmpSchoolYear & "')"
        If ShowAll = True Then
            strCondition = ""
        End If

        Dim sql As String = "SELECT tblRegistration_StudentsID, AM, ID AS [Αρ. Ταυτότητας], Sex AS Φύλο, LastName AS Επίθετο, FirstName AS Όνομα, FatherName AS [Όνομα Πατέρα], MotherName AS [Όνομα Μητέρας], Exclude " &
                            "FROM tblRegistration_Students " &
                            "WHERE Exclude=0 AND (AM Like '%" & SearchString & "%' OR ID Like '%" & SearchString & "%' OR Sex Like '%" & SearchString & "%' OR LastName Like '%" & SearchString & "%' OR FirstName Like '%" & SearchString & "%' OR FatherName Like '%" & SearchString & "%' OR MotherName Like '%" & SearchString & "%') " & strCondition
        ' With an empty SearchString every Like '%%' matches any non-null value, so only the
        ' Exclude flag and the year condition filter the rows.
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
        dgvOpen.DataSource = dt
        ' The ID column is hidden but kept in the table because the double-click handler reads it
        ' from the current row; Exclude is the same for every row here, so it is hidden too.
        dgvOpen.Columns.Item("tblRegistration_StudentsID").Visible = False
        dgvOpen.Columns.Item("Exclude").Visible = False
        dgvOpen.AutoSizeColumnsMode = DataGridViewAutoSizeColumnMode.AllCells
    End Sub
    ''' <summary>
    ''' Same query as LoadStudents but matching Exclude=1 and filling dgvExcluded; keep the two in
    ''' step when changing columns or filters.
    ''' </summary>
    Private Sub LoadExcluded(SearchString As String, ShowAll As Boolean)
        SearchString = Replace(SearchString, "'", "''")
        Dim mydatetime As Integer = GetDateTimeFromSQLServer.Year
        Dim tmpSchoolYear As String = mydatetime & "-" & mydatetime + 1
        Dim strCondition As String = "And AM IN (SELECT DISTINCT AM FROM tblRegistration_Registration WHERE SchoolYear<>'" & tmpSchoolYear & "' AND reSchoolYear<>'" & tmpSchoolYear & "')"
        If ShowAll = True Then
            strCondition = ""
        End If

        Dim sql As String = "SELECT tblRegistration_StudentsID, AM, ID AS [Αρ. Ταυτότητας], Sex AS Φύλο, LastName AS Επίθετο, FirstName AS Όνομα, FatherName AS [Όνομα Πατέρα], MotherName AS [Όνομα Μητέρας], Exclude " &
                            "FROM tblRegistration_Students " &
                            "WHERE Exclude=1 AND (AM Like '%" & SearchString & "%' OR ID Like '%" & SearchString & "%' OR Sex Like '%" & SearchString & "%' OR LastName Like '%" & SearchString & "%' OR FirstName Like '%" & SearchString & "%' OR FatherName Like '%" & SearchString & "%' OR MotherName Like '%" & SearchString & "%') " & strCondition
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
        dgvExcluded.DataSource = dt
        dgvExcluded.Columns.Item("tblRegistration_StudentsID").Visible = False
        dgvExcluded.Columns.Item("Exclude").Visible = False
        dgvExcluded.AutoSizeColumnsMode = DataGridViewAutoSizeColumnMode.AllCells
    End Sub

    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        ' Every keystroke reruns the database query, and only for the open grid.
        Call LoadStudents(txtSearch.Text, False)
    End Sub

    Private Sub dgvOpen_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvOpen.CellDoubleClick
        ' Clicks on the column header give RowIndex -1 and are ignored.
        If e.RowIndex < 0 OrElse dgvOpen.CurrentRow Is Nothing Then Exit Sub
        Dim sql As String = "UPDATE tblRegistration_Students SET Exclude=1 WHERE tblRegistration_StudentsID = '" & dgvOpen.CurrentRow.Cells.Item("tblRegistration_StudentsID").Value & "'"
        Call RunSqlAccessR(sql, -10, 0)
        ' The open grid is reloaded with the current search text, while the excluded grid is reset
        ' to unfiltered.
        Call LoadStudents(txtSearch.Text, False)
        Call LoadExcluded("", False)
    End Sub

    Private Sub dgvExcluded_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvExcluded.CellDoubleClick
        If e.RowIndex < 0 OrElse dgvExcluded.CurrentRow Is Nothing Then Exit Sub
        ' Reverses the flag, returning the student to the open grid.
        Dim sql As String = "UPDATE tblRegistration_Students SET Exclude=0 WHERE tblRegistration_StudentsID = '" & dgvExcluded.CurrentRow.Cells.Item("tblRegistration_StudentsID").Value & "'"
        Call RunSqlAccessR(sql, -10, 0)
        Call LoadStudents(txtSearch.Text, False)
        Call LoadExcluded("", False)
    End Sub
End Class
