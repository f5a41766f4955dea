Public Class frmFaultReport__ReportedProblem
    ''' <summary>
    ''' The bound table is kept here so Save can read which rows were added, edited or deleted.
    ''' It is Nothing while no device type is chosen, and Save then has nothing to save.
    ''' </summary>
    Dim dgvReportedProblem_DataSource As DataTable

    Private Sub dgvReportedProblem_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvReportedProblem.DataSourceChanged
        For Each col As DataGridViewColumn In sender.Columns
            ' The ID is the database key, so it is kept narrow and read-only. All other columns
            ' fill the width.
            If sender.name = "dgvReportedProblem" And col.Name = "ID" Then
                col.Width = 50
                col.ReadOnly = True
            Else
                col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End If
        Next col

    End Sub

    Private Sub frmFaultReport_AddDeviceType_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadStartScreen()
    End Sub


#Region "Functions/Procedures"
    Private Sub LoadStartScreen()
        'Load Device Type
        Dim strSQL As String = "SELECT tblPCProblems_DeviceTypeID, DeviceType FROM tblPCProblems_DeviceType ORDER BY DeviceType"
        Dim DTable As DataTable = RunSqlAccessR(strSQL)
        If DTable.Rows.Count > 0 Then
            ' Detached while binding so that setting DataSource and clearing the selection do not
            ' reload the grid from a half-set value.
            RemoveHandler cbDeviceType.SelectedIndexChanged, AddressOf cbDeviceType_SelectedIndexChanged
            cbDeviceType.DataSource = DTable
            cbDeviceType.DisplayMember = "DeviceType"
            cbDeviceType.ValueMember = "tblPCProblems_DeviceTypeID"
            ' Starts with no type chosen, so LoadProblems below leaves the grid unbound.
            cbDeviceType.SelectedIndex = -1
            AddHandler cbDeviceType.SelectedIndexChanged, AddressOf cbDeviceType_SelectedIndexChanged
        End If

        'Load Problems
        LoadProblems()
    End Sub

    Private Sub LoadProblems()
        Dim strSQL As String
        Dim deviceTypeID As Integer = -1

        If Not IsNothing(cbDeviceType.SelectedValue) Then
            deviceTypeID = cbDeviceType.SelectedValue
            strSQL = "SELECT tblPCProblems_ReportedProblemID AS ID, ReportedProblem AS [Περιγραφή Προβλήματος] FROM tblPCProblems_ReportedProblem WHERE DeviceType = " & deviceTypeID
            dgvReportedProblem_DataSource = RunSqlAccessR(strSQL)
            dgvReportedProblem.DataSource = dgvReportedProblem_DataSource

            'If there are no entries then reseed the PID
            strSQL = "SELECT tblPCProblems_ReportedProblemID AS ID, ReportedProblem AS [Περιγραφή Προβλήματος] FROM tblPCProblems_ReportedProblem"
            Dim dgv_DataSource As DataTable = RunSqlAccessR(strSQL)
            ' This counts problems of every type, so the reseed runs only when the whole table is
            ' empty. The next insert then gets ID 1.
            If dgv_DataSource.Rows.Count = 0 Then
                strSQL = "DELETE FROM tblPCProblems_ReportedProblem"
                RunSqlAccessR(strSQL)
                strSQL = "DBCC CHECKIDENT(tblPCProblems_ReportedProblem, RESEED, 0);"
                RunSqlAccessR(strSQL)
            End If
        Else
            dgvReportedProblem_DataSource = Nothing
            dgvReportedProblem.DataSource = Nothing
        End If
    End Sub
#End Region

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim strSQL As String
        Dim RaAf As Integer
        Dim tmpTable As DataTable
        If IsNothing(dgvReportedProblem_DataSource) Then Exit Sub

        'DELETED rows
        'Θα διαγραφούν και όλες οι εμφανήσεις.
        tmpTable = dgvReportedProblem_DataSource.GetChanges(DataRowState.Deleted)
        If Not IsNothing(tmpTable) Then
            For Each dr As DataRow In tmpTable.Rows
                ' Deleted rows expose only their Original version, so reading the ID without it
                ' would throw.
                strSQL = "DELETE FROM tblPCProblems_ReportedProblem WHERE tblPCProblems_ReportedProblemID = " & dr("ID", DataRowVersion.Original)
                RunSqlAccessR(strSQL, RaAf)
                strSQL = "DELETE FROM tblPCProblems WHERE ReportedProblem = " & dr("ID", DataRowVersion.Original)
                RunSqlAccessR(strSQL)
                strSQL = "DELETE FROM tblPCProblems_Solution WHERE ReportedProblemAsSolved = " & dr("ID", DataRowVersion.Original)
                RunSqlAccessR(strSQL)
            Next dr
        End If

        'MODIFIED rows
        'Updates (Τα Update πολυ σπάνια αλλάζουν τιμή στο ID και αυτό που μένει φίλτρο στις πράξεις είναι το ID)
        tmpTable = dgvReportedProblem_DataSource.GetChanges(DataRowState.Modified)
        If Not IsNothing(tmpTable) Then
            For Each dr As DataRow In tmpTable.Rows
                ' Edited rows are saved under the type currently selected in the combo box.
                strSQL = "UPDATE tblPCProblems_ReportedProblem SET DeviceType=" & cbDeviceType.SelectedValue &
                                ", ReportedProblem = '" & dr("Περιγραφή Προβλήματος").ToString().Replace("'", "''") & "'" &
                                " WHERE tblPCProblems_ReportedProblemID = " & dr("ID")
                RunSqlAccessR(strSQL, RaAf)
            Next dr
        End If

        'ADDED rows 
        tmpTable = dgvReportedProblem_DataSource.GetChanges(DataRowState.Added)
        If Not IsNothing(tmpTable) Then
            For Each dr As DataRow In tmpTable.Rows
                ' The ID column is not written because the database assigns it.
                strSQL = "INSERT INTO tblPCProblems_ReportedProblem (DeviceType, ReportedProblem) " &
                             "VALUES ('" & cbDeviceType.SelectedValue & "', '" & dr("Περιγραφή Προβλήματος").ToString().Replace("'", "''") & "')"
                RunSqlAccessR(strSQL, RaAf)
            Next dr
        End If


        'Reload current screen
        LoadStartScreen()

    End Sub

    Private Sub dgvReportedProblem_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvReportedProblem.KeyDown
        If dgvReportedProblem.CurrentRow IsNot Nothing AndAlso dgvReportedProblem.CurrentRow.Selected Then
            'DEL key
            If e.KeyCode = Keys.Delete AndAlso Not dgvReportedProblem.CurrentRow.IsNewRow Then
                ' Deleted from the bound table as the delete button does, with the new row taken away
                ' meanwhile; the database follows on Save.
                dgvReportedProblem.AllowUserToAddRows = False
                CType(dgvReportedProblem.CurrentRow.DataBoundItem, DataRowView).Delete()
                dgvReportedProblem.AllowUserToAddRows = True
            End If
            'BACK key
            If e.KeyCode = Keys.Back Then
                dgvReportedProblem.Item("Περιγραφή Προβλήματος", dgvReportedProblem.CurrentRow.Index).Value = ""
            End If
        End If
    End Sub

    Private Sub btnDeleteOne_Click(sender As Object, e As EventArgs) Handles btnDeleteOne.Click
        Select Case MsgBox("Διαγράφοντας ένα πρόβλημα θα διαγρφούν και όλες οι αναφορές που συσχετίζονται με το συγκεκριμένο πρόβλημα." & vbNewLine &
                            "Σίγουρα θέλετε να προχωρήσετε με τη διαγραφή;",
                            vbCritical + vbYesNo,
                            "Διαγραφή προβλήματος")
            Case vbYes
                ' Removal only marks the bound DataRow as Deleted. The database changes only when
                ' Save is pressed, which also deletes the linked reports and solutions. The new row
                ' is taken away meanwhile, so that the current cell of a deleted last row goes to the
                ' row before: Mono's grid would move it onto the new row, which adds a blank row and
                ' fails the reload on Save. With no problem current (no device type chosen, or the
                ' empty new row) there is nothing to delete.
                If dgvReportedProblem.CurrentRow Is Nothing OrElse dgvReportedProblem.CurrentRow.IsNewRow Then Exit Sub
                dgvReportedProblem.AllowUserToAddRows = False
                CType(dgvReportedProblem.CurrentRow.DataBoundItem, DataRowView).Delete()
                dgvReportedProblem.AllowUserToAddRows = True
            Case vbNo
                MsgBox("Η διαγραφή ακυρώθηκε.",
                   vbInformation,
                   "Διαγραφή προβλήματος")
        End Select

    End Sub

    Private Sub btnDeleteAll_Click(sender As Object, e As EventArgs) Handles btnDeleteAll.Click
        Select Case MsgBox("Διαγράφοντας ένα πρόβλημα θα διαγρφούν και όλες οι αναφορές που συσχετίζονται με το συγκεκριμένο πρόβλημα." & vbNewLine &
                            "Σίγουρα θέλετε να προχωρήσετε με τη διαγραφή;",
                            vbCritical + vbYesNo,
                            "Διαγραφή όλων")
            Case vbYes
                ' Stops at one row because the last row is the grid's new-row placeholder, which
                ' cannot be removed. Every earlier row is removed from the bound table the same
                ' way as a single delete.
                Do While dgvReportedProblem.RowCount > 1
                    CType(dgvReportedProblem.Rows(0).DataBoundItem, DataRowView).Delete()
                Loop
            Case vbNo
                MsgBox("Η διαγραφή ακυρώθηκε.",
                   vbInformation,
                   "Διαγραφή όλων")
        End Select

    End Sub

    Private Sub cbDeviceType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbDeviceType.SelectedIndexChanged
        LoadProblems()
    End Sub

End Class
