Public Class FrmAddRoom

    Private dgvRooms_DataSource As DataTable

    Private Sub FrmAddRoom_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadStartScreen()
    End Sub

    Private Sub LoadStartScreen()
        Dim strSql As String

        dgvRooms_DataSource = New DataTable
        'load the current selected datagridview with the data source from above
        strSql = "SELECT tblExtraRoomsID AS ID, RoomName AS [Όνομα Αίθουσας]," &
            " RoomCode AS [Κωδικός Αίθουσας], RoomLocation AS Τοποθεσία" &
            " FROM tblExtraRooms ORDER BY RoomCode"
        dgvRooms_DataSource = RunSqlAccessR(strSql, -10, 0)
        dgvRooms.DataSource = dgvRooms_DataSource

        'if there are no rooms, reset the ID to start from 1
        If dgvRooms_DataSource.Rows.Count = 0 Then
            strSql = "DELETE FROM tblExtraRooms"
            RunSqlAccessR(strSql, -10, 0)
            ' Only runs when the table has no rows, so in SQL Server the next inserted room gets
            ' ID 1 after reseeding to 0.
            strSql = "DBCC CHECKIDENT(tblExtraRooms, RESEED, 0);"
            RunSqlAccessR(strSql, -10, 0)
        End If

        'change the "Τοποθεσία" to combobox 
        changedgvColumnToCombo(dgvRooms, "Τοποθεσία", RoomLocation)
        'fit the datagridview to the width of the cntroller accordingly
        dgvRooms.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        'hide the column KEY
        dgvRooms.Columns("ID").Visible = False

    End Sub

    ''' <summary>
    ''' Replaces a text column with a combo box column at the same position. Keys of Values are the
    ''' stored values and their strings are what is shown.
    ''' </summary>
    Private Sub changedgvColumnToCombo(Datagridview1 As DataGridView, ColumnName As String, Values As Dictionary(Of Integer, String))

        'create a temporary datatable with the options availiable for the comboxbox
        Dim dt As New DataTable
        Dim dr As DataRow

        'add the two columns to the datatable
        dt.Columns.Add("key", Type.GetType("System.Int32"))
        dt.Columns.Add(ColumnName, Type.GetType("System.String"))

        'read the elements of the library values
        For Each kvp As KeyValuePair(Of Integer, String) In Values
            dr = dt.NewRow
            dr("key") = kvp.Key
            dr(ColumnName) = kvp.Value
            dt.Rows.Add(dr)
        Next

        Dim c As Integer
        c = 0

        ' If no column matches, c stays 0.
        For Each col As DataGridViewColumn In Datagridview1.Columns
            If col.Name = ColumnName Then
                c = col.Index
                Exit For
            End If
        Next
        Datagridview1.Columns.Remove(ColumnName)

        'create instance for combobox column
        Dim Combocolumn As New DataGridViewComboBoxColumn

        With Combocolumn
            ' Binding to the same field name keeps the combo editing the original data column.
            .DataPropertyName = ColumnName
            .HeaderText = ColumnName
            .Name = ColumnName

            'binding the column to datasource provided by our temp table
            .DataSource = dt
            ' The cell stores the integer key, not the text, so "Τοποθεσία" holds a number and is
            ' written into the SQL without quotes.
            .ValueMember = "key"
            .DisplayMember = ColumnName

        End With

        'adding the column to our datagridview
        Datagridview1.Columns.Insert(c, Combocolumn)
    End Sub

    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim strSql As String
        Dim c As Integer
        Dim dtUpdatedRecords As DataTable

        'For each deleted row
        dtUpdatedRecords = dgvRooms_DataSource.GetChanges(DataRowState.Deleted)
        If Not IsNothing(dtUpdatedRecords) Then
            For Each row As DataRow In dtUpdatedRecords.Rows
                ' Deleted rows can only be read through their Original version, which is why this
                ' reads DataRowVersion.Original and not the current value.
                strSql = "DELETE FROM tblExtraRooms WHERE tblExtraRoomsID = " & row("ID", DataRowVersion.Original)
                RunSqlAccessR(strSql, c, 0)
            Next
        End If

        'for every modified row
        dtUpdatedRecords = dgvRooms_DataSource.GetChanges(DataRowState.Modified)
        If Not IsNothing(dtUpdatedRecords) Then
            For Each row As DataRow In dtUpdatedRecords.Rows
                ' Text fields have single quotes doubled so they can sit inside SQL string
                ' literals.
                strSql = "UPDATE tblExtraRooms SET" &
                    " RoomName='" & row("Όνομα Αίθουσας").ToString.Replace("'", "''") & "', RoomCode ='" & row("Κωδικός Αίθουσας").ToString.Replace("'", "''") & "', RoomLocation=" & row("Τοποθεσία") &
                    " WHERE tblExtraRoomsID = " & row("ID")
                RunSqlAccessR(strSql, c, 0)
            Next
        End If

        'for every added row
        dtUpdatedRecords = dgvRooms_DataSource.GetChanges(DataRowState.Added)
        If Not IsNothing(dtUpdatedRecords) Then
            'check every added row before inserting any of them
            For Each row As DataRow In dtUpdatedRecords.Rows
                If row("Τοποθεσία").ToString = "" Then
                    MsgBox("Η στήλη τοποθεσία δεν μπορεί να είναι κενή. Επιλέξτε από τη λίστα και δοκιμάστε ξανά", MsgBoxStyle.OkOnly, "Σφάλμα")
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            Next
            For Each row As DataRow In dtUpdatedRecords.Rows
                'check if the "Τοποθεσία" is null
                If row("Τοποθεσία").ToString = "" Then
                    MsgBox("Η στήλη τοποθεσία δεν μπορεί να είναι κενή. Επιλέξτε από τη λίστα και δοκιμάστε ξανά", MsgBoxStyle.OkOnly, "Σφάλμα")
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                strSql = "INSERT INTO tblExtraRooms (RoomName, RoomCode, RoomLocation)" &
                    " VALUES ('" & row("Όνομα Αίθουσας").ToString.Replace("'", "''") & "', '" & row("Κωδικός Αίθουσας").ToString.Replace("'", "''") & "', " & row("Τοποθεσία") & ")"
                RunSqlAccessR(strSql, c, 0)

                'check if the row was inserted
                If c = 0 Then
                    'delete the created empty row
                    Dim strSql2 As String
                    strSql2 = "DELETE FROM tblExtraRooms WHERE tblExtraRoomsID = " & c
                    RunSqlAccessR(strSql2, c, 0)
                    'rerun the msg tha was created
                    strSql = "INSERT INTO tblExtraRooms (RoomName, RoomCode, RoomLocation)" &
                        " VALUES ('" & row("Όνομα Αίθουσας").ToString.Replace("'", "''") & "', '" & row("Κωδικός Αίθουσας").ToString.Replace("'", "''") & "', " & row("Τοποθεσία") & ")"
                    RunSqlAccessR(strSql, c, 0)
                End If

            Next
        End If

        ' Refresh tblExtraRooms_ with the saved table, then rebuild the grid. The new DataTable
        ' starts with no pending changes, and added rows get their database IDs.
        strSql = "SELECT * FROM [tblExtraRooms]"
        tblExtraRooms_ = RunSqlAccessR(strSql, -10, 0)

        LoadStartScreen()
    End Sub

    Private Sub DgvRooms_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvRooms.DataSourceChanged
        'make the ID column narrow and read-only, fill the others
        For Each Column As DataGridViewColumn In sender.Columns
            ' ID is narrowed and made read-only only on dgvRooms. Every other column fills the
            ' width.
            If sender.name = "dgvRooms" And Column.Name = "ID" Then
                Column.Width = 50
                Column.ReadOnly = True
            Else
                Column.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End If
        Next

    End Sub

    Private Sub DgvRooms_KeyPress(sender As Object, e As KeyPressEventArgs) Handles dgvRooms.KeyPress
        ' '.' removes the selected row without confirmation. The deletion reaches the database
        ' only on Save. Rows are deleted from the bound table (Mono's grid, asked to remove a bound
        ' row, removes only its own row).
        If dgvRooms.CurrentRow.Selected AndAlso Not dgvRooms.CurrentRow.IsNewRow Then
            If e.KeyChar = "."c Then
                CType(dgvRooms.CurrentRow.DataBoundItem, DataRowView).Delete()
            End If
        End If
    End Sub

    Private Sub BtnDeleteOne_Click(sender As Object, e As EventArgs) Handles btnDeleteOne.Click
        If IsNothing(dgvRooms.CurrentRow) Then
            Exit Sub
        End If
        ' The new-row placeholder cannot be removed, so it is skipped.
        If dgvRooms.CurrentRow.IsNewRow Then
            Exit Sub
        End If

        Dim retOK As MsgBoxResult
        retOK = MsgBox("Πρόκειται να διαγράψετε μια αίθουσα." & vbNewLine & "Σίγουρα θέλετε να προχωρήσετε με τη διαγραφή;", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "Διαγραφή")

        If retOK = MsgBoxResult.Yes Then
            CType(dgvRooms.CurrentRow.DataBoundItem, DataRowView).Delete()
        Else
            MsgBox("Η διαγραφή ακυρώθηκε.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Διαγραφή")
        End If
    End Sub

    Private Sub BtnDeleteAll_Click(sender As Object, e As EventArgs) Handles btnDeleteAll.Click
        Dim retOK As MsgBoxResult
        retOK = MsgBox("Πρόκειται να διαγράψετε όλες τις αίθουσες." & vbNewLine & "Σίγουρα θέλετε να προχωρήσετε με τη διαγραφή;", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "Διαγραφή όλων")

        If retOK = MsgBoxResult.Yes Then
            ' Stopping at one row leaves the new-row placeholder, which cannot be removed.
            Do While dgvRooms.RowCount > 1
                CType(dgvRooms.Rows(0).DataBoundItem, DataRowView).Delete()
            Loop
        Else
            MsgBox("Η διαγραφή ακυρώθηκε.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Διαγραφή όλων")
        End If
    End Sub
End Class
