''' <summary>
''' Lists the rows of tblSchooSchedule in a grid and lets the user add, edit and delete them. The
''' field tblSchooScheduleID sets the mode. btnEdit_Click stores a row's ID and loads that row into
''' the inputs, btnSave_Click runs an UPDATE or an INSERT depending on that ID, and cancelEdit puts
''' it back to -1. After each save or delete the grid is queried again through
''' Load_dgvCurrentScheduleDataSource and fill_dgvCurrentSchedule. The tetramino and xr_type columns
''' hold the keys of SemesterNamesDic and XronodiagrammaTypeDic, and the grid shows the matching
''' values instead.
''' </summary>
Public Class frmXronodiagramma
    ''' <summary>
    ''' -1 means no row is being edited, so Save inserts a new row; any other value is the ID that
    ''' Save updates.
    ''' </summary>
    Dim tblSchooScheduleID As Integer = -1

    Private Sub frmXronodiagramma_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadcbTetramino()
        LoadcbXronodiagrammaType()
        fill_dgvCurrentSchedule(Load_dgvCurrentScheduleDataSource)
    End Sub

    Private Sub LoadcbTetramino()

        cbTetramino.DisplayMember = "Value"
        cbTetramino.ValueMember = "Key"
        ' The items are key/value pairs: the Value text is shown, and SelectedValue returns the
        ' Key stored in the table.
        cbTetramino.DataSource = New BindingSource(SemesterNamesDic, Nothing)
    End Sub

    Private Sub LoadcbXronodiagrammaType()

        cbXronodiagrammaType.DisplayMember = "Value"
        cbXronodiagrammaType.ValueMember = "Key"
        cbXronodiagrammaType.DataSource = New BindingSource(XronodiagrammaTypeDic, Nothing)
    End Sub

    Private Function Load_dgvCurrentScheduleDataSource()

        ' tetramino and xr_type are converted to varchar so that the loop below can write display
        ' text into those columns.
        Dim sqlQuery As String = "SELECT [tblSchooScheduleID],CONVERT(varchar, [tetramino] ) AS Τετράμηνο,CONVERT(varchar,[xr_type]) AS Τύπος,[Description] AS Περιγραφή,[StartDate] AS [Ημ. Έναρξης],[EndDate] AS [Ημ. Λήξης],CASE NoSchoolForStudents WHEN 1 THEN 'ΝΑΙ' ELSE 'ΟΧΙ' END AS [Αργία (για μαθητές)] FROM tblSchooSchedule ORDER BY StartDate"
        Dim SqlResult As DataTable = RunSqlAccessR(sqlQuery, -10, 0)
        For Each dr As DataRow In SqlResult.Rows
            ' Replaces each stored key with its display text from the dictionary, in place, before
            ' the table reaches the grid.
            dr("Τετράμηνο") = SemesterNamesDic(dr("Τετράμηνο"))
            dr("Τύπος") = XronodiagrammaTypeDic(dr("Τύπος"))
        Next
        Return SqlResult
    End Function

    Private Sub fill_dgvCurrentSchedule(sqlResult As DataTable)

        ' Clearing the source first makes the grid drop its old columns before the new table is
        ' bound.
        dgvCurrentSchedule.DataSource = Nothing
        dgvCurrentSchedule.DataSource = sqlResult
        ' The ID stays in the table because edit, delete and SelectionLoad read it from
        ' CurrentRow; it is only hidden.
        dgvCurrentSchedule.Columns("tblSchooScheduleID").Visible = False
        ' Shows the weekday name before the day/month/year.
        dgvCurrentSchedule.Columns("Ημ. Έναρξης").DefaultCellStyle.Format = "dddd, dd/MM/yyyy"
        dgvCurrentSchedule.Columns("Ημ. Λήξης").DefaultCellStyle.Format = "dddd, dd/MM/yyyy"
        dgvCurrentSchedule.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Key 0 counts as no selection; ClearScreen sets both combos to 0.
        If cbTetramino.SelectedValue = 0 Then
            MsgBox("Δεν έχετε επιλέξει τετράμηνο. Παρακαλώ διορθώσε. Η αποθήκευση ακυρώθηκε.", vbOKOnly, "Σφάλμα")
            Exit Sub
        ElseIf cbXronodiagrammaType.SelectedValue = 0 Then
            MsgBox("Δεν έχετε επιλέξει τύπο. Παρακαλώ διορθώσε. Η αποθήκευση ακυρώθηκε.", vbOKOnly, "Σφάλμα")
            Exit Sub
        End If

        Dim tetraminoID As Integer = CType(cbTetramino.SelectedValue, Integer)
        Dim xrontypeID As Integer = CType(cbXronodiagrammaType.SelectedValue, Integer)
        Dim descr As String = txtDescription.Text
        ' Going through a "yyyy/MM/dd" string drops the time, so 14:30 on a day becomes midnight
        ' of that day.
        Dim stardDate As Date = CType(dtpStart.Value.ToString("yyyy/MM/dd"), Date)
        Dim endDate As Date = CType(dtpEnd.Value.ToString("yyyy/MM/dd"), Date)

        Dim NoSchool As Boolean = chkNoSchoolForStudents.Checked
        Dim sql As String
        If tblSchooScheduleID = -1 Then
            ' Single quotes in the description are doubled so they stay inside the SQL string
            ' literal; the check box is written as 1 or 0.
            sql = "INSERT INTO tblSchooSchedule (tetramino, xr_type, Description, StartDate, EndDate, NoSchoolForStudents) VALUES (" & tetraminoID & ", " & xrontypeID & ",'" & descr.Replace("'", "''") & "','" & stardDate.ToString("yyyy/MM/dd") & "','" & endDate.ToString("yyyy/MM/dd") & "'," & If(NoSchool = True, 1, 0) & ")"
        Else
            sql = "UPDATE tblSchooSchedule SET tetramino = " & tetraminoID & ",xr_type = " & xrontypeID & ", Description = '" & descr.Replace("'", "''") & "', StartDate = '" & stardDate.ToString("yyyy/MM/dd") & "', EndDate = '" & endDate.ToString("yyyy/MM/dd") & "', NoSchoolForStudents = " & If(NoSchool = True, 1, 0) & " WHERE tblSchooScheduleID=" & tblSchooScheduleID
        End If

        Dim sqlResult As DataTable = RunSqlAccessR(sql, -10, 0)
        ' Querying again shows the saved row with its display text; cancelEdit then clears the
        ' inputs and returns to insert mode.
        fill_dgvCurrentSchedule(Load_dgvCurrentScheduleDataSource)
        cancelEdit()
    End Sub

    Private Sub SelectionLoad()
        Dim sql As String
        Dim sqlResult As DataTable = Nothing
        If IsNothing(dgvCurrentSchedule.CurrentRow) = False Then
            ' This is the row btnEdit_Click took the ID from; the grid is disabled while editing,
            ' so the current row can't change.
            Dim scheduleID As Integer = dgvCurrentSchedule.CurrentRow.Cells("tblSchooScheduleID").Value
            sql = "SELECT * FROM tblSchooSchedule WHERE tblSchooScheduleID=" & scheduleID
            sqlResult = RunSqlAccessR(sql, -10, 0)
            If sqlResult.Rows.Count > 0 Then
                cbTetramino.SelectedValue = sqlResult.Rows(0)("tetramino")
                cbXronodiagrammaType.SelectedValue = sqlResult.Rows(0)("xr_type")
                txtDescription.Text = sqlResult.Rows(0)("Description")
                dtpStart.Value = sqlResult.Rows(0)("StartDate")
                dtpEnd.Value = sqlResult.Rows(0)("EndDate")
                chkNoSchoolForStudents.Checked = sqlResult.Rows(0)("NoSchoolForStudents")
            End If
        End If
    End Sub

    Private Sub dtpStart_ValueChanged(sender As Object, e As EventArgs) Handles dtpStart.ValueChanged
        ' While the end date is disabled it follows the start date, so a single-day entry saves
        ' equal start and end dates.
        If dtpEnd.Enabled = False Then
            dtpEnd.Value = dtpStart.Value
        End If

    End Sub

    Private Sub chkEndDate_CheckedChanged(sender As Object, e As EventArgs) Handles chkEndDate.CheckedChanged
        ' Unchecking puts the end date back to the start date, even if a different end was picked
        ' earlier.
        dtpEnd.Enabled = chkEndDate.Checked
        If chkEndDate.Checked = False Then
            dtpEnd.Value = dtpStart.Value
        End If
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim sql As String
        Dim sqlResult As DataTable = Nothing
        If IsNothing(dgvCurrentSchedule.CurrentRow) = False Then
            Dim scheduleID As Integer = dgvCurrentSchedule.CurrentRow.Cells("tblSchooScheduleID").Value
            sql = "DELETE FROM tblSchooSchedule WHERE tblSchooScheduleID=" & scheduleID
            sqlResult = RunSqlAccessR(sql, -10, 0)
            ' The index is read before the grid is bound again, because that rebuilds its rows.
            Dim selectedRow As Integer = dgvCurrentSchedule.CurrentRow.Index
            fill_dgvCurrentSchedule(Load_dgvCurrentScheduleDataSource)
            If dgvCurrentSchedule.RowCount > 0 Then
                ' Steps the index back until it fits the new row count. Deleting index 4 of 5 rows
                ' leaves 4 rows, so the selection moves to index 3.
                Do While dgvCurrentSchedule.RowCount - 1 < selectedRow
                    selectedRow = selectedRow - 1
                Loop
                dgvCurrentSchedule.CurrentCell = dgvCurrentSchedule.Rows(selectedRow).Cells("Τετράμηνο")
                dgvCurrentSchedule.Rows(selectedRow).Selected = True
            End If

            ' The grid is empty after the delete, so the inputs are cleared.
            If IsNothing(dgvCurrentSchedule.CurrentRow) = True Then
                ClearScreen()
            End If
            ' Deleting the row being edited ends the edit.
            If tblSchooScheduleID <> -1 Then cancelEdit()
        End If
    End Sub

    Private Sub ClearScreen()
        cbTetramino.SelectedValue = 0
        cbXronodiagrammaType.SelectedValue = 0
        txtDescription.Text = ""
        dtpStart.Value = GetDateTimeFromSQLServer()
        dtpEnd.Value = dtpStart.Value
        chkEndDate.Checked = False
        chkNoSchoolForStudents.Checked = False
    End Sub

    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        If IsNothing(dgvCurrentSchedule.CurrentRow) = False Then
            ' The grid is locked so the selection stays on the row whose ID is being edited until
            ' Save or Cancel.
            dgvCurrentSchedule.Enabled = False
            btnCancelEdit.Visible = True
            btnSave.Text = "Ενημέρωση"
            tblSchooScheduleID = dgvCurrentSchedule.CurrentRow.Cells("tblSchooScheduleID").Value
            SelectionLoad()
        Else
            ' With no current row the form stays in insert mode.
            tblSchooScheduleID = -1
        End If
    End Sub

    Private Sub btnCancelEdit_Click(sender As Object, e As EventArgs) Handles btnCancelEdit.Click
        cancelEdit()
    End Sub

    Private Sub cancelEdit()
        ' The inputs are cleared before the mode flag is reset to -1 for the next insert.
        ClearScreen()
        dgvCurrentSchedule.Enabled = True
        btnCancelEdit.Visible = False
        btnSave.Text = "Αποθήκευση"
        tblSchooScheduleID = -1
    End Sub
End Class
