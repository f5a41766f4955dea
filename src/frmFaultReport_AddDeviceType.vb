''' <summary>
''' Lets the user edit the list of device types in a grid bound to a DataTable, and writes those
''' edits to the database only when Save is clicked. LoadStartScreen fills the table when the form
''' loads and again after each save. The delete keys and buttons only mark rows as deleted in that
''' table. btnSave_Click reads the table's deleted, modified and added rows in that order and runs
''' SQL for each change, including four deletes for each removed type. It then reloads the grid, and
''' the column layout is applied again on each rebinding.
''' </summary>
Public Class frmFaultReport_AddDeviceType

    ''' <summary>
    ''' Holds the table bound to the grid. Its row states are the only record of unsaved edits, and
    ''' each reload replaces it, which drops those states.
    ''' </summary>
    Private dgvDeviceTypes_DataSource As DataTable

    Private Sub dgvDeviceTypes_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvDeviceTypes.DataSourceChanged
        ' Runs on every rebinding. The ID column gets a fixed narrow width and is read-only
        ' because the database assigns it, while every other column fills the remaining width.
        For Each column As DataGridViewColumn In sender.Columns
            If sender.name = "dgvDeviceTypes" And (column.Name = "ID") Then
                column.width = 50
                column.ReadOnly = True
            Else
                column.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End If
        Next
    End Sub

    Private Sub frmFaultReport_AddDeviceType_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        LoadStartScreen()

    End Sub

    Private Sub LoadStartScreen()

        'dgvDeviceTypes

        dgvDeviceTypes_DataSource = New DataTable
        Dim SQL = "SELECT tblPCProblems_DeviceTypeID AS ID, DeviceType AS [Τύπος Συσκευής] FROM tblPCProblems_DeviceType"
        ' The new DataTable created just before is replaced by this result.
        dgvDeviceTypes_DataSource = RunSqlAccessR(SQL, -10, 0)
        dgvDeviceTypes.DataSource = dgvDeviceTypes_DataSource

        ' When no device types remain, the table is emptied and its identity reseeded to 0, so the
        ' next inserted type numbers from the start again.
        If dgvDeviceTypes_DataSource.Rows.Count = 0 Then
            SQL = "DELETE FROM tblPCProblems_DeviceType"
            RunSqlAccessR(SQL, -10, 0)
            SQL = "DBCC CHECKIDENT(tblPCProblems_DeviceType, RESEED, 0);"
            RunSqlAccessR(SQL, -10, 0)
        End If

    End Sub


    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Dim SQL As String

        'Διαγραφή απο πληροφοριακό σύστημα
        Dim dgvDeviceTypes_DataSourceChanges As DataTable = dgvDeviceTypes_DataSource.GetChanges(DataRowState.Deleted)
        ' A deleted row's key can be read only through its Original version, because its current
        ' values are no longer accessible. Each deleted type also takes with it the reported
        ' problems, solutions and problems whose device-type column holds that ID.
        If Not IsNothing(dgvDeviceTypes_DataSourceChanges) Then
            For Each row As DataRow In dgvDeviceTypes_DataSourceChanges.Rows
                SQL = "DELETE FROM tblPCProblems_DeviceType WHERE tblPCProblems_DeviceTypeID = " & row("ID", DataRowVersion.Original)
                RunSqlAccessR(SQL, 0, 0)
                SQL = "DELETE FROM tblPCProblems_ReportedProblem WHERE DeviceType = " & row("ID", DataRowVersion.Original)
                RunSqlAccessR(SQL, 0, 0)
                SQL = "DELETE FROM tblPCProblems_Solution WHERE DeviceTypeAsSolved = " & row("ID", DataRowVersion.Original)
                RunSqlAccessR(SQL, -10, 0)
                SQL = "DELETE FROM tblPCProblems WHERE DeviceType = " & row("ID", DataRowVersion.Original)
                RunSqlAccessR(SQL, -10, 0)
            Next
        End If

        'Τροποποίηση επωνυμίας τύπου συσκευής
        dgvDeviceTypes_DataSourceChanges = dgvDeviceTypes_DataSource.GetChanges(DataRowState.Modified)
        ' Single quotes in the name are doubled so the value stays inside its SQL literal; for
        ' example, it's becomes it''s.
        If Not IsNothing(dgvDeviceTypes_DataSourceChanges) Then
            For Each row As DataRow In dgvDeviceTypes_DataSourceChanges.Rows
                SQL = "UPDATE tblPCProblems_DeviceType SET DeviceType='" & Replace(row("Τύπος Συσκευής").ToString(), "'", "''") & "' WHERE tblPCProblems_DeviceTypeID = " & row("ID")
                RunSqlAccessR(SQL, 0, 0)
            Next
        End If

        'Εισαγωγή νέας συσκευής
        dgvDeviceTypes_DataSourceChanges = dgvDeviceTypes_DataSource.GetChanges(DataRowState.Added)
        ' Only the name is inserted, and the database assigns the new ID.
        If Not IsNothing(dgvDeviceTypes_DataSourceChanges) Then
            For Each row As DataRow In dgvDeviceTypes_DataSourceChanges.Rows
                SQL = "INSERT INTO tblPCProblems_DeviceType (DeviceType) VALUES ('" & Replace(row("Τύπος Συσκευής").ToString(), "'", "''") & "')"
                RunSqlAccessR(SQL, 0, 0)
            Next
        End If

        ' Reloading binds a fresh table with no pending row states, so a second Save does not
        ' repeat these statements.
        LoadStartScreen()

    End Sub

    Private Sub dgvDeviceTypes_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvDeviceTypes.KeyDown

        ' The keys act only when the whole current row is selected, not while a single cell is
        ' focused.
        If dgvDeviceTypes.CurrentRow.Selected Then
            If e.KeyCode = Keys.Delete AndAlso Not dgvDeviceTypes.CurrentRow.IsNewRow Then
                ' Deleted from the bound table as the delete button does, with the new row taken away
                ' meanwhile; the database follows on Save.
                dgvDeviceTypes.AllowUserToAddRows = False
                CType(dgvDeviceTypes.CurrentRow.DataBoundItem, DataRowView).Delete()
                dgvDeviceTypes.AllowUserToAddRows = True
            End If
            ' Backspace blanks the name of the current row, and on Save a saved row becomes an
            ' update to an empty name.
            If e.KeyCode = Keys.Back Then
                dgvDeviceTypes.Item("Τύπος Συσκευής", dgvDeviceTypes.CurrentRow.Index).Value = ""
            End If
        End If

    End Sub

    Private Sub btnDeleteOne_Click(sender As Object, e As EventArgs) Handles btnDeleteOne.Click

        ' The warning is shown before anything is marked. Declining shows a cancellation message
        ' and leaves the table untouched.
        Dim myAnswer As MsgBoxResult = MsgBox("Διαγράφοντας μια συσκευή θα διαγρφούν και όλες οι αναφορές που συσχετίζονται με τη συγκεκριμένη συσκευή." & vbCrLf & "Σίγουρα θέλετε να προχωρήσετε με τη διαγραφή;", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Διαγραφή")
        If myAnswer = MsgBoxResult.Yes Then
            ' This only removes the row from the grid; the device type and its linked reports and
            ' solutions are deleted from the database on Save. The new row is taken away meanwhile,
            ' so that the current cell of a deleted last row goes to the row before: Mono's grid
            ' would move it onto the new row, which adds a blank row and fails the reload on Save.
            dgvDeviceTypes.AllowUserToAddRows = False
            CType(dgvDeviceTypes.CurrentRow.DataBoundItem, DataRowView).Delete()
            dgvDeviceTypes.AllowUserToAddRows = True
        Else
            MsgBox("Η διαγραφή ακυρώθηκε.", MsgBoxStyle.Information, "Διαγραφή")
        End If

    End Sub

    Private Sub btnDeleteAll_Click(sender As Object, e As EventArgs) Handles btnDeleteAll.Click

        Dim myAnswer As MsgBoxResult = MsgBox("Διαγράφοντας μια συσκευή θα διαγρφούν και όλες οι αναφορές που συσχετίζονται με τη συγκεκριμένη συσκευή." & vbCrLf & "Σίγουρα θέλετε να προχωρήσετε με τη διαγραφή;", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Διαγραφή όλων")
        If myAnswer = MsgBoxResult.Yes Then

            ' The grid keeps its new-row placeholder as the last row, so the loop stops when only
            ' that row is left. Each delete removes the bound row from the grid, so index 0 always
            ' reaches the next remaining row.
            While dgvDeviceTypes.RowCount > 1
                CType(dgvDeviceTypes.Rows(0).DataBoundItem, DataRowView).Delete()
            End While

        Else
            MsgBox("Η διαγραφή ακυρώθηκε.", MsgBoxStyle.Information, "Διαγραφή όλων")
        End If

    End Sub
End Class
