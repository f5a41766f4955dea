Imports System.Globalization
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    Private Sub DgvExamDates_RowStateChanged(sender As Object, e As DataGridViewRowStateChangedEventArgs) Handles dgvExamDates.RowStateChanged
        'The event handler below concerns students per room and is fired while the screen is loading.
        'Check that the selected item indeed changed, not just that the grid is reloading
        If Not e.Row.Selected Then
            'Check that there are no changes waiting to be saved
            If Not IsNothing(dgvStudentsPerRoom.DataSource) Then
                ' GetChanges returns Nothing when no row is modified; only edited rows count here,
                ' not added or deleted ones.
                Dim changedRecords As DataTable = dgvStudentsPerRoom.DataSource.GetChanges(DataRowState.Modified)

                If Not IsNothing(changedRecords) Then
                    If MsgBox("Υπάρχουν αλλαγές που δεν έχετε αποθηκεύσει." & vbNewLine &
                              "Θέλετε να αποθηκεύσετε τις αλλαγές;",
                              MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Αποθήκευση") = MsgBoxResult.Yes Then
                        ' The save handler is called directly, so it must not rely on sender or e.
                        CmdSaveRooms_Click(Nothing, Nothing)
                    Else
                        ' Answering No commits the edits in memory only, so GetChanges stops
                        ' reporting them and the prompt does not repeat.
                        dgvStudentsPerRoom.DataSource.AcceptChanges()
                    End If
                End If
            End If

            If dgvRooms_Changed Then
                If MsgBox("Υπάρχουν αλλαγές που δεν έχετε αποθηκεύσει." & vbNewLine &
                          "Θέλετε να αποθηκεύσετε τις αλλαγές;",
                          MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Αποθήκευση") = MsgBoxResult.Yes Then
                    CmdSaveRooms_Click(Nothing, Nothing)
                Else
                    ' Declining only clears the flag; the grid's values are not reverted here.
                    dgvRooms_Changed = False
                End If
            End If
        End If
    End Sub

    Private Sub DgvRoomsPerDateTime_RowStateChanged(sender As Object, e As DataGridViewRowStateChangedEventArgs) Handles dgvRoomsPerDateTime.RowStateChanged
        'The event handler below concerns the table showing which rooms should be used for exams on a specific date and time,
        'and is fired while the screen is loading. Check that the selected item indeed changed, not just that the grid is reloading
        If Not e.Row.Selected Then
            'Check that there are no changes waiting to be saved
            If dgvRoomsForExams_Changed Then
                If MsgBox("Υπάρχουν αλλαγές που δεν έχετε αποθηκεύσει." & vbNewLine &
                          "Θέλετε να αποθηκεύσετε τις αλλαγές;",
                          MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Αποθήκευση") = MsgBoxResult.Yes Then
                    CmdSaveSups_Click(Nothing, Nothing)
                Else
                    dgvRoomsForExams_Changed = False
                End If
            End If
        End If
    End Sub

    Private Sub DgvRoomsPerDateTime_SelectionChanged(sender As Object, e As EventArgs) Handles dgvRoomsPerDateTime.SelectionChanged
        ' Every exit path below must restore the default cursor.
        Cursor = Cursors.WaitCursor
        'First remove all columns from the room schedule frame so that it can be reloaded
        For i = 0 To dgvRoomsForExams.ColumnCount - 1
            dgvRoomsForExams.Columns.RemoveAt(0)
        Next i

        ' With no current row, the room grid is left empty.
        If IsNothing(dgvRoomsPerDateTime.CurrentRow) Then
            Cursor = Cursors.Default
            Exit Sub
        End If

        Dim day As String = dgvRoomsPerDateTime.CurrentRow.Cells("Ημερομηνία").Value
        ' Accepts any pattern in format, using invariant culture rather than the user's locale; a
        ' date matching none throws FormatException.
        Dim thisDateValue As DateTime = DateTime.ParseExact(day, format,
                                                            DateTimeFormatInfo.InvariantInfo, DateTimeStyles.None)
        Dim time As DateTime = CDate(dgvRoomsPerDateTime.CurrentRow.Cells("Ώρα Έναρξης").Value)
        dgvRoomsForExams_Date = day : dgvRoomsForExams_Time = time

        Dim dt As DataTable = GetRoomsForDateTime(day, time)

        'Add columns to datatable to be fed to grid and rename To meaningful names
        Dim dtRooms As New DataTable()
        dtRooms.Columns.Add("tblExams_ExtraRoomsID", Type.GetType("System.Int32"))
        dtRooms.Columns.Add("Α/Α", Type.GetType("System.Int32"))
        dtRooms.Columns.Add("Αίθουσα", Type.GetType("System.String"))
        dtRooms.Columns.Add("Μαθ.", Type.GetType("System.Int32"))
        dtRooms.Columns.Add("Σχόλια", Type.GetType("System.String"))
        dtRooms.Columns.Add("Μάθημα", Type.GetType("System.String"))

        Dim x As Integer = 1
        For Each dr As DataRow In dt.Rows
            Dim row As DataRow = dtRooms.NewRow
            row("tblExams_ExtraRoomsID") = dr("tblExams_ExtraRoomsID")
            ' Display counter starting at 1 in query order, not a database ID. For example, the
            ' third room gets 3.
            row("Α/Α") = x
            x += 1
            row("Αίθουσα") = dr("Αίθουσα")
            row("Μαθ.") = dr("cnt")
            row("Σχόλια") = dr("Σχόλια")
            row("Μάθημα") = dr("Μάθημα")
            dtRooms.Rows.Add(row)
        Next

        'Now populate dgvRooms Table
        dgvRoomsForExams.DataSource = dtRooms
        dgvRoomsForExams.Columns("tblExams_ExtraRoomsID").Visible = False 'Make room programmatically inserted column invisible

        'Add combobox column with teacher names
        Dim col As New DataGridViewComboBoxColumn()
        col.DataPropertyName = "Επιτηρητής" 'this is connected to DB
        col.HeaderText = "Επιτηρητής" 'this is displayer, can have spaces
        col.Name = "Επιτηρητής" 'this name will be used within CODE,must not have spaces
        col.DisplayMember = "FullName"

        'First add foreign teachers
        Dim dtForeignTeachers As DataTable = GetForeignTeachers()
        ' Foreign teachers are added first, so they head the drop-down list, ahead of the
        ' available internal teachers.
        For Each dr As DataRow In dtForeignTeachers.Rows
            col.Items.Add(dr("Supervisor"))
        Next

        'Second add internal teachers
        Dim dtTeachers As DataTable = CalculateEpitirites(thisDateValue, time)
        For Each dr As DataRow In dtTeachers.Rows
            col.Items.Add(dr("FullName"))
        Next
        dgvRoomsForExams.Columns.Add(col)

        'Now resize different columns
        For Each column As DataGridViewColumn In dgvRoomsForExams.Columns
            ' Every column is locked first, and only the supervisor column is unlocked in the Case
            ' below.
            column.ReadOnly = True
            Select Case column.Name
                Case "Α/Α"
                    column.Width = 48
                Case "Αίθουσα"
                    column.Width = 100
                Case "Μαθ."
                    column.Width = 45
                Case "Σχόλια"
                    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Case "Επιτηρητής"
                    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    column.ReadOnly = False
            End Select
        Next

        'Clear any previous remaining rows of supervisors before visualising teacher lists based on availability
        If dgvExtraSup.ColumnCount > 0 Then
            ' Once the grid has any column, it must have at least four columns and a first row.
            dgvExtraSup(0, 0).Value = ""
            dgvExtraSup(1, 0).Value = ""
            dgvExtraSup(2, 0).Value = Nothing
            dgvExtraSup(3, 0).Value = ""
        End If

        'Now load exam proctors that have already been saved for the selected date/time
        LoadSavedSups()
        ' Cleared after loading, so the saved supervisors just loaded do not count as unsaved
        ' edits.
        dgvRoomsForExams_Changed = False

        ColorRoomsWithFacilities()
        'Now load teacher colours so you can quickly spot who is available, who isn't
        setColourToUsedTeachers()
        LoadDgvTotals(False)

        Cursor = Cursors.Default
    End Sub
End Class
