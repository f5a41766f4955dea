' Handles the pedagogical-measure (punishment) cells of the students grid: deleting a measure
' together with every measure recorded after it in the same row, opening the assignment dialog for
' one measure, printing a class summary, and classifying the current cell. Cells to the right of
' the "Καθυστερήσεις" column hold text: a measure cell carries "ofID: " followed by the offence
' ID, and a delay cell carries "ID: " with no "ofID: ". Each handler reads the offence ID back
' from the text after that marker. After a deletion the grid is reloaded, which may change its
' size, so the selection is re-fitted before the colours are redrawn.
Partial Public Class FrmAbsence_Delay
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------ Παιδαγωγικά μέτρα ----
    Private Sub CmdDeletePun_Click(sender As Object, e As EventArgs) Handles cmdDeletePun.Click
        Cursor = Cursors.WaitCursor
        If IsNothing(dgvStudents.CurrentCell) = False Then
            Dim Found As Boolean = False
            Dim mCell As DataGridViewCell = dgvStudents.CurrentCell
            Dim xCol As Integer = mCell.ColumnIndex
            Dim xRow As Integer = mCell.RowIndex
            If MsgBox("Διαγράφοντας το παιδαγωγικό μέτρο θα διαγραφούν και όσα παιδαγωγικά μέτρα έχουν επιβληθεί μετά απο αυτό." & vbNewLine &
                      "Σίγουρα θέλετε να προχωρήσετε με τη διαγραφή;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Ενημέρωση") = MsgBoxResult.Yes Then
                ' Scans from the selected cell to the end of the row, so every measure at or after
                ' it is deleted, as the confirmation message warns.
                For col As Integer = xCol To dgvStudents.ColumnCount - 1
                    mCell = dgvStudents(col, xRow)
                    If IsDBNull(mCell.Value) = False AndAlso mCell.ColumnIndex > dgvStudents.Columns("Καθυστερήσεις").Index AndAlso mCell.Value <> "" Then
                        Try
                            ' For "… ofID: 42", mIndex points at "o" and Remove(0, mIndex + 6)
                            ' drops everything up to and including the marker, leaving "42". If
                            ' what is left is not a number, CInt throws, the catch swallows it,
                            ' and the cell is skipped.
                            Dim mIndex As Integer = mCell.Value.ToString.IndexOf("ofID: ")
                            Dim xID As Integer = CInt(mCell.Value.ToString.Remove(0, mIndex + 6))
                            ' The offence row is deleted first, then its student links. Then any
                            ' Absence_Delay_Punishments row whose offence no longer exists is
                            ' removed, and the cached table is re-read, so the later reload sees
                            ' the new state.
                            Dim sql As String = "DELETE FROM tblOffences WHERE OffenceID=" & xID
                            RunSqlAccessR(sql, -10, 0)
                            sql = "DELETE FROM tblOffences_Students WHERE of_st_OffenceID=" & xID
                            RunSqlAccessR(sql, -10, 0)
                            sql = "DELETE FROM Absence_Delay_Punishments WHERE OffenceID NOT IN (SELECT OffenceID FROM tblOffences)"
                            RunSqlAccessR(sql, -10, 0)
                            sql = "SELECT * FROM Absence_Delay_Punishments"
                            Absence_Delay_Punishments_ = RunSqlAccessR(sql, -10, 0)
                            Found = True
                        Catch ex As Exception
                        End Try
                    End If
                Next
            End If
            If Found = False Then
                MsgBox("Αδύνατη διαγραφή. Το κελί που επιλέξατε δεν περιέχει παιδαγωγικό μέτρο.", 64, "Σφάλμα")
            Else
                LoaddgvStudents()
                ' The reload can return fewer rows or columns, for example when only unpunished
                ' students are shown. The old position is stepped back until it fits: with 5 rows
                ' and xRow = 5, xRow becomes 4.
                While dgvStudents.RowCount <= xRow And dgvStudents.RowCount > 0
                    xRow = xRow - 1
                End While
                While dgvStudents.ColumnCount <= xCol And dgvStudents.ColumnCount > 0
                    xCol = xCol - 1
                End While
                dgvStudents.CurrentCell = dgvStudents(xCol, xRow)
                AddColoursToClasses()
                AddColoursToStudents()
            End If
            ' Called directly with the grid as sender and no event arguments, whether or not
            ' anything was deleted.
            DgvStudents_SelectionChanged(dgvStudents, Nothing)
        End If
        Cursor = Cursors.Default
    End Sub
    Private Sub ChkShowOnlyUnPunished_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowOnlyUnPunished.CheckedChanged
        LoaddgvStudents()
    End Sub
    Private Sub LlblOffence_Assign_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblOffence_Assign.LinkClicked
        Cursor = Cursors.WaitCursor
        If IsNothing(dgvStudents.CurrentCell) = False Then
            Dim dgvCell As DataGridViewCell = dgvStudents.CurrentCell
            Dim xCol As Integer = dgvCell.ColumnIndex
            Dim xRow As Integer = dgvCell.RowIndex
            ' Re-reads the same cell by its column and row indexes.
            dgvCell = dgvStudents(xCol, xRow)
            If IsDBNull(dgvCell.Value) = False AndAlso dgvCell.ColumnIndex > dgvStudents.Columns("Καθυστερήσεις").Index AndAlso dgvCell.Value <> "" Then
                Try
                    Dim mIndex As Integer = dgvCell.Value.ToString.IndexOf("ofID: ")
                    ' The offence ID is parsed from the text after "ofID: ", and the student ID
                    ' comes from the row's "ID" column. Either conversion failing lands in the
                    ' catch below.
                    Dim offenceID As Integer = CInt(dgvCell.Value.ToString.Remove(0, mIndex + 6))
                    Dim StudentID As Integer = CInt(dgvStudents("ID", xRow).Value)
                    ' The third argument is True when UserPrivilages() returns 3 or less. The
                    ' dialog is modal and is disposed explicitly once it closes.
                    With New frmOffence_Assign(StudentID, offenceID, UserPrivilages() <= 3)
                        .ShowDialog()
                        .Dispose()
                    End With
                Catch ex As Exception
                    MsgBox("Αδύνατη ανάθεση παιδαγωγικού μέτρου. Το κελί που επιλέξατε δεν περιέχει παιδαγωγικό μέτρο.", 64, "Σφάλμα")
                End Try
            Else
                MsgBox("Αδύνατη ανάθεση παιδαγωγικού μέτρου. Το κελί που επιλέξατε δεν περιέχει παιδαγωγικό μέτρο.", 64, "Σφάλμα")
            End If
        End If
        Cursor = Cursors.Default
    End Sub
    '------------------------------------------------------------------------------------ MENU ----
    Private Sub MnuPrint_ClassOverview_Click(sender As Object, e As EventArgs) Handles mnuPrint_ClassOverview.Click
        Dim mClasses As New List(Of String)
        If IsNothing(dgvClasses.CurrentCell) = False Then
            ' Only the selected class, taken from its "Τμήμα" cell, is printed, using the same
            ' unpunished-only filter as the grid.
            mClasses.Add(dgvClasses.CurrentRow.Cells("Τμήμα").Value)
            Dim ShowOnlyNotPunished As Boolean = chkShowOnlyUnPunished.Checked
            PrintAbsenceDelaySummary(mClasses, ShowOnlyNotPunished)
        End If
    End Sub
    '------------------------------------------------------------------------------------ ΚΑΘΥΣΤΕΡΗΣΕΙΣ---ΠΑΙΔΑΓΩΓΙΚΑ ΜΕΤΡΑ ----
    Private Function IsCellDelay()
        Dim Result As Boolean = False
        If Not IsNothing(dgvStudents.CurrentCell) Then
            Dim dgvCell As DataGridViewCell = dgvStudents.CurrentCell
            ' A delay cell lies past the delays column, is non-empty and has no "ofID: ". This
            ' check runs first because "ID: " also occurs inside "ofID: ".
            If Not IsDBNull(dgvCell.Value) AndAlso dgvCell.ColumnIndex > dgvStudents.Columns("Καθυστερήσεις").Index AndAlso dgvCell.Value <> "" AndAlso dgvCell.Value.ToString.IndexOf("ofID: ") = -1 Then
                Try
                    Dim mIndex As Integer = dgvCell.Value.ToString.IndexOf("ID: ")
                    ' StudentID and AM are not used afterwards. The result is True only if the
                    ' cell's trailing ID and both row columns convert to integers.
                    Dim xID As Integer = CInt(dgvCell.Value.ToString.Remove(0, mIndex + 4))
                    Dim StudentID As Integer = CInt(dgvStudents("ID", dgvCell.RowIndex).Value)
                    Dim AM As Integer = CInt(dgvStudents("ΑΜ", dgvCell.RowIndex).Value)
                    Result = True
                Catch ex As Exception
                    Result = False
                End Try
            Else
                Result = False
            End If
        End If
        Return Result
    End Function
    Private Function IsCellPunishment()
        Dim Result As Boolean = False
        If Not IsNothing(dgvStudents.CurrentCell) Then
            Dim dgvCell As DataGridViewCell = dgvStudents.CurrentCell
            If Not IsDBNull(dgvCell.Value) AndAlso dgvCell.ColumnIndex > dgvStudents.Columns("Καθυστερήσεις").Index AndAlso dgvCell.Value <> "" Then
                Try
                    ' True when the text after "ofID: " converts to an integer. Any conversion
                    ' failure gives False.
                    Dim mIndex As Integer = dgvCell.Value.ToString.IndexOf("ofID: ")
                    Dim xID As Integer = CInt(dgvCell.Value.ToString.Remove(0, mIndex + 6))
                    Result = True
                Catch ex As Exception
                    Result = False
                End Try
            Else
                Result = False
            End If
        End If
        Return Result
    End Function
    ''' <summary>
    ''' True only when the current cell is a delay and some cell from it to the end of its row holds
    ''' a measure with a parseable offence ID.
    ''' </summary>
    Private Function IsPunishedLater()
        Dim Result As Boolean = False
        If IsCellDelay() Then
            Dim Found As Boolean = False
            Dim dgvCell As DataGridViewCell = dgvStudents.CurrentCell
            Dim xCol As Integer = dgvCell.ColumnIndex
            Dim xRow As Integer = dgvCell.RowIndex
            For col As Integer = xCol To dgvStudents.ColumnCount - 1
                dgvCell = dgvStudents(col, xRow)
                If IsDBNull(dgvCell.Value) = False AndAlso dgvCell.ColumnIndex > dgvStudents.Columns("Καθυστερήσεις").Index AndAlso dgvCell.Value <> "" Then
                    Try
                        Dim mIndex As Integer = dgvCell.Value.ToString.IndexOf("ofID: ")
                        Dim xID As Integer = CInt(dgvCell.Value.ToString.Remove(0, mIndex + 6))
                        Found = True
                    Catch ex As Exception
                    End Try
                End If
            Next
            If Found Then Result = True
        End If
        Return Result
    End Function
End Class
