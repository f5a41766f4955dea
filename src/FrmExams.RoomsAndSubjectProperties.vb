' Fills the exam-room grid and edits each subject's exam settings: whether it is taken separately,
' and its start and end times. FillRooms and the editing handler bind each room column to
' GetAvailableRooms, leaving out rooms already chosen in other columns, so a room is not offered
' twice. AutoAssignRooms and LoadRoomFromSaved fill the same grid from rooms saved in
' tblExams_Students, looked up by the AM and subject in matching columns of dgvStudentsPerRoom.
' The properties tab loads a merged subject list when it appears and offers to save edited rows
' when it is hidden. The SQL here runs through RunSqlAccessR.
Imports Melvirel.PublicClass
Imports Melvirel.MyModule

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebinds every combo column so it lists only rooms not chosen elsewhere, while keeping the
    ''' room the column already holds. Example: columns hold A and B. Column A's list excludes only
    ''' B, and A is put back afterwards.
    ''' </summary>
    Private Sub FillRooms()

        Dim CurrRooms() As String = Nothing

        ' First pass: collect every non-empty combo value in every row. A room chosen twice
        ' appears twice.
        For Each col As DataGridViewColumn In dgvRooms.Columns
            If col.CellType Is GetType(DataGridViewComboBoxCell) Then
                For Each row As DataGridViewRow In dgvRooms.Rows
                    If Not IsNothing(row.Cells(col.Index).Value) Then
                        ' The array stays Nothing until the first value is found, then grows by
                        ' one per value.
                        If IsNothing(CurrRooms) Then ReDim CurrRooms(0) Else ReDim Preserve CurrRooms(CurrRooms.Length)
                        CurrRooms(CurrRooms.Length - 1) = row.Cells(col.Index).Value
                    End If
                Next
            End If
        Next

        For Each col As DataGridViewColumn In dgvRooms.Columns
            If col.CellType Is GetType(DataGridViewComboBoxCell) Then
                Dim cb As DataGridViewComboBoxColumn = col
                Dim Excl() As String = CurrRooms
                ' Only row 0 is read for the column's own current room.
                Dim P = CStr(dgvRooms.Rows(0).Cells(col.Index).Value)

                If Not IsNothing(P) Then
                    ' The cell is cleared before its list is replaced and refilled below, so it
                    ' never holds a room missing from the list in use.
                    dgvRooms.Rows(0).Cells(col.Index).Value = Nothing
                    If CurrRooms.Contains(P) Then
                        Dim tmp() As String = Nothing
                        ' Removes every copy of the column's own room from the exclusions, so it
                        ' stays selectable in its own column.
                        For Each x As String In CurrRooms
                            If x <> P Then
                                If IsNothing(tmp) Then ReDim tmp(0) Else ReDim Preserve tmp(tmp.Length)
                                tmp(tmp.Length - 1) = x
                            End If
                        Next
                        Excl = tmp
                    End If
                End If

                ' Resetting to Nothing first makes the new table replace the old binding.
                cb.DataSource = Nothing
                cb.DataSource = GetAvailableRooms(Excl)
                cb.DisplayMember = "Room"

                If Not IsNothing(P) Then dgvRooms.Rows(0).Cells(col.Index).Value = P
            End If
        Next

    End Sub

    ''' <summary>
    ''' Runs when a room combo opens for editing. Its list is rebuilt from rooms chosen in other
    ''' cells, and the typed text is kept. Only odd column indexes are treated as room columns.
    ''' </summary>
    Private Sub DgvRooms_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvRooms.EditingControlShowing
        If dgvRooms.CurrentCell.ColumnIndex Mod 2 = 1 Then
            Dim cb = CType(e.Control, ComboBox)
            If cb IsNot Nothing Then
                Dim P = cb.Text
                Dim CurrRooms() As String = Nothing
                For Each col As DataGridViewColumn In dgvRooms.Columns
                    If col.CellType Is GetType(DataGridViewComboBoxCell) Then
                        For Each row As DataGridViewRow In dgvRooms.Rows
                            If Not IsNothing(row.Cells(col.Index).Value) Then
                                ' Values equal to the combo's current text are skipped, so the
                                ' room being edited is not excluded from its own list.
                                If cb.Text <> row.Cells(col.Index).Value Then
                                    If IsNothing(CurrRooms) Then ReDim CurrRooms(0) Else ReDim Preserve CurrRooms(CurrRooms.Length)
                                    CurrRooms(CurrRooms.Length - 1) = row.Cells(col.Index).Value
                                End If
                            End If
                        Next
                    End If
                Next
                cb.DataSource = GetAvailableRooms(CurrRooms)
                ' The text is read before rebinding and restored after it, because the new
                ' DataSource can reset it.
                cb.Text = P
            End If
            ' Marks the room grid as edited once any room combo has been opened.
            dgvRooms_Changed = True
        End If
    End Sub

    ''' <summary>
    ''' Loads the properties grid when the tab appears. When the tab is hidden, asks whether to save
    ''' modified rows.
    ''' </summary>
    Private Sub TabPage4_VisibleChanged(sender As Object, e As System.EventArgs) Handles TabPage4.VisibleChanged
        If TabPage4.Visible Then
            Me.Cursor = Cursors.WaitCursor
            LoadClassesProperties()
            ' LoadClassesProperties rewrites the time cells, which marks rows Modified. Accepting
            ' the changes here means GetChanges below only sees the user's own edits.
            dgvSubjectProperties.DataSource.AcceptChanges
            Me.Cursor = Cursors.Default
        Else
            If Not IsNothing(dgvSubjectProperties.DataSource) Then
                Dim DT As DataTable = dgvSubjectProperties.DataSource.GetChanges(DataRowState.Modified)
                If Not IsNothing(DT) Then
                    ' The message says there are unsaved changes and asks whether to save them.
                    ' Yes goes through the button handler, so the wait cursor is shown too.
                    If MsgBox("Υπάρχουν αλλαγές που δεν έχετε αποθηκεύσει." & vbNewLine & "Θέλετε να αποθηκεύσετε τις αλλαγές;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Αποθήκευση") = MsgBoxResult.Yes Then
                        CmdSaveProperties_Click(Nothing, Nothing)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the subject list: subjects with stored settings, plus subjects that only appear in
    ''' tblExams_TimeTable, which get Separate 0. Each row carries its first exam date. The list is
    ''' shown in a typed table with only the Separate and time columns editable.
    ''' </summary>
    Private Sub LoadClassesProperties()

        ' Removes settings rows whose subject is in neither tblExams_TimeTable nor the table named
        ' by TimeTable2Use, so deleted subjects do not reappear.
        Dim StrSQL As String = "DELETE FROM tblExams_Subjects WHERE ExamsSubject NOT IN (SELECT ExamsSubject FROM tblExams_TimeTable UNION SELECT Subject FROM " & TimeTable2Use & ")"
        RunSqlAccessR(StrSQL, -10, 0)

        Dim DT As DataTable
        Dim Order As String = "ORDER BY Μάθημα"

        ' Maps the sort choice in cbSubjectsSort to an ORDER BY clause. Any other text keeps
        ' alphabetical order.
        Select Case cbSubjectsSort.Text
            Case "Αλφαβητικά"
                Order = "ORDER BY Μάθημα"
            Case "Ανά Ημερομηνία και Ώρα εξέτασης"
                Order = "ORDER BY [Ημ. Εξέτασης], [Ώρα Έναρξης], Μάθημα"
            Case "Ημερομηνία - Ώρα εξέτασης - Τάξη - Μάθημα"
                Order = "ORDER BY [Ημ. Εξέτασης], [Ώρα Έναρξης], taxi, Μάθημα"
        End Select

        StrSQL = "SELECT DISTINCT(ExamsSubject) AS Μάθημα, Separate AS Ξεχωριστά, StartTime AS [Ώρα Έναρξης], EndTime AS [Ώρα Λήξης], " _
             & "(SELECT TOP(1) ExamDate FROM tblExams_TimeTable WHERE ExamsSubject=tblExams_Subjects.ExamsSubject) AS [Ημ. Εξέτασης] " _
             & "FROM tblExams_Subjects " & vbNewLine _
             & "UNION" & vbNewLine _
             & "SELECT ExamsSubject, 0 AS Ξεχωριστά, StartTime AS [Ώρα Έναρξης], EndTime AS [Ώρα Λήξης], ExamDate AS [Ημ. Εξέτασης] FROM tblExams_TimeTable" & vbNewLine _
             & "WHERE ExamsSubject NOT IN (SELECT DISTINCT(ExamsSubject) FROM tblExams_Subjects )" & vbNewLine _
             & " " & Order

        ' The join to Students adds the first character of Class as Taxi. The third sort option
        ' orders by it, and it yields one row per subject per Taxi value.
        StrSQL = "SELECT DISTINCT Μάθημα, Ξεχωριστά, [Ώρα Έναρξης], [Ώρα Λήξης], [Ημ. Εξέτασης], LEFT(Class,1) AS Taxi FROM" & vbNewLine _
             & "(" & vbNewLine _
             & "SELECT DISTINCT(ExamsSubject) AS Μάθημα, Separate AS Ξεχωριστά, StartTime AS [Ώρα Έναρξης], EndTime AS [Ώρα Λήξης], " _
             & "(SELECT TOP(1) ExamDate FROM tblExams_TimeTable WHERE ExamsSubject=tblExams_Subjects.ExamsSubject) AS [Ημ. Εξέτασης] " _
             & "FROM tblExams_Subjects " & vbNewLine _
             & "UNION" & vbNewLine _
             & "SELECT ExamsSubject, 0 AS Ξεχωριστά, StartTime AS [Ώρα Έναρξης], EndTime AS [Ώρα Λήξης], ExamDate AS [Ημ. Εξέτασης] FROM tblExams_TimeTable" & vbNewLine _
             & "WHERE ExamsSubject NOT IN (SELECT DISTINCT(ExamsSubject) FROM tblExams_Subjects )" & vbNewLine _
             & " " & vbNewLine _
             & " ) AS Set1 LEFT JOIN tblExams_Students on Μάθημα=tblExams_Students.ExamsSubject LEFT JOIN Students ON tblExams_Students.AM=Students.AM" & vbNewLine _
             & " " & Order
        DT = RunSqlAccessR(StrSQL, -10, 0)

        ' A typed copy without Taxi, so that grid edits to the time columns are parsed as
        ' DateTime. The rows that differed only in Taxi are merged into one per subject.
        ' Διάρκεια is not filled in this method.
        Dim dt1 As New DataTable
        dt1.Columns.Add("Μάθημα", Type.GetType("System.String"))
        dt1.Columns.Add("Ξεχωριστά", Type.GetType("System.Int32"))
        dt1.Columns.Add("Ώρα Έναρξης", Type.GetType("System.DateTime"))
        dt1.Columns.Add("Ώρα Λήξης", Type.GetType("System.DateTime"))
        dt1.Columns.Add("Διάρκεια", Type.GetType("System.String"))
        dt1.Columns.Add("Ημ. Εξέτασης", Type.GetType("System.DateTime"))
        For Each row As DataRow In DT.Rows
            Dim dr As DataRow = dt1.NewRow
            dr("Μάθημα") = row("Μάθημα")
            dr("Ξεχωριστά") = row("Ξεχωριστά")
            dr("Ώρα Έναρξης") = row("Ώρα Έναρξης")
            dr("Ώρα Λήξης") = row("Ώρα Λήξης")
            dr("Ημ. Εξέτασης") = row("Ημ. Εξέτασης")
            dt1.Rows.Add(dr)
        Next
        ' A distinct copy over every column but Taxi collapses the per-class duplicates into one
        ' row per subject and settings.
        dt1 = dt1.DefaultView.ToTable(True, "Μάθημα", "Ξεχωριστά", "Ώρα Έναρξης", "Ώρα Λήξης", "Διάρκεια", "Ημ. Εξέτασης")
        dgvSubjectProperties.DataSource = dt1

        dgvSubjectProperties.Columns("Ημ. Εξέτασης").DefaultCellStyle.Format = "dd MMMM yyyy, dddd"

        For Each col As DataGridViewColumn In dgvSubjectProperties.Columns
            ' Every column except Separate, start time and end time becomes read-only. Those three
            ' are the values SaveSubjectProperties writes.
            If col.Name <> "Ξεχωριστά" And col.Name <> "Ώρα Έναρξης" And col.Name <> "Ώρα Λήξης" Then
                col.ReadOnly = True
                col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            End If
        Next

        dgvSubjectProperties.Columns("Ώρα Έναρξης").DefaultCellStyle.Format = "HH:mm"
        dgvSubjectProperties.Columns("Ώρα Λήξης").DefaultCellStyle.Format = "HH:mm"

        For Each of_row As DataGridViewRow In dgvSubjectProperties.Rows
            ' Empty times are shown as 00:00. Writing the HH:mm text back into the DateTime column
            ' drops any seconds.
            Dim d1 As Date = If(IsDBNull(of_row.Cells("Ώρα Έναρξης").Value), "00:00", of_row.Cells("Ώρα Έναρξης").Value)
            Dim d2 As Date = If(IsDBNull(of_row.Cells("Ώρα Λήξης").Value), "00:00", of_row.Cells("Ώρα Λήξης").Value)
            of_row.Cells("Ώρα Έναρξης").Value = d1.ToString("HH:mm")
            of_row.Cells("Ώρα Λήξης").Value = d2.ToString("HH:mm")
        Next

        dgvSubjectProperties.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        AddColorToSubjectProperties(-1)

    End Sub

    Private Sub CmdSaveProperties_Click(sender As System.Object, e As System.EventArgs) Handles cmdSaveProperties.Click
        Me.Cursor = Cursors.WaitCursor
        SaveSubjectProperties()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes every row of the grid table, not only changed ones. Separate goes to
    ''' tblExams_Subjects; the times go to tblExams_Subjects and tblExams_TimeTable; the start time
    ''' alone goes to tblExams_ExtraRooms.
    ''' </summary>
    Private Sub SaveSubjectProperties()

        Dim StrSQL As String
        Dim Dt As DataTable

        Dim PropertiesTbl As DataTable
        PropertiesTbl = dgvSubjectProperties.DataSource

        For Each DtRow2 As DataRow In PropertiesTbl.Rows

            ' An empty Separate cell is saved as 1. Empty times are saved as 00:00.
            Dim Separate As Integer = CInt(If(Not IsDBNull(DtRow2("Ξεχωριστά")), DtRow2("Ξεχωριστά"), 1))
            Dim Subject As String = CStr(DtRow2("Μάθημα"))
            Dim StartT As String = If(IsDBNull(DtRow2("Ώρα Έναρξης")), "00:00", CDate(DtRow2("Ώρα Έναρξης")).ToString("HH:mm"))
            Dim EndT As String = If(IsDBNull(DtRow2("Ώρα Λήξης")), "00:00", CDate(DtRow2("Ώρα Λήξης")).ToString("HH:mm"))

            ' Single quotes in the subject are doubled so the name stays one SQL string literal.
            ' Each matching row is then updated by its ID.
            StrSQL = "SELECT tblExams_SubjectsID, ExamsSubject FROM tblExams_Subjects WHERE ExamsSubject='" & Replace(Subject, "'", "''") & "'"
            Dt = RunSqlAccessR(StrSQL, -10, 0)
            Dim SubjectID As Integer
            ' A subject with no tblExams_Subjects row gets no new row here, so its Separate value
            ' is not stored.
            For Each DtRow As DataRow In Dt.Rows
                SubjectID = CInt(DtRow("tblExams_SubjectsID"))
                StrSQL = "UPDATE tblExams_Subjects SET Separate = " & Separate & ",StartTime = '" & StartT & "', EndTime = '" & EndT & "' WHERE tblExams_SubjectsID=" & SubjectID
                RunSqlAccessR(StrSQL, -10, 0)
            Next

            StrSQL = "SELECT tblExams_TimeTableID FROM tblExams_TimeTable WHERE ExamsSubject='" & Replace(Subject, "'", "''") & "'"
            Dt = RunSqlAccessR(StrSQL, -10, 0)
            Dim SubjectID2 As Integer
            For Each DtRow As DataRow In Dt.Rows
                SubjectID2 = CInt(DtRow("tblExams_TimeTableID"))
                StrSQL = "UPDATE tblExams_TimeTable SET StartTime = '" & StartT & "', EndTime = '" & EndT & "' WHERE tblExams_TimeTableID=" & SubjectID2
                RunSqlAccessR(StrSQL, -10, 0)
            Next

            StrSQL = "UPDATE tblExams_ExtraRooms SET StartTime = '" & StartT & "' WHERE ExamsSubject = '" & Replace(Subject, "'", "''") & "'"
            RunSqlAccessR(StrSQL, -10, 0)

        Next

        ' The success message is shown after the loop, whatever the updates returned.
        MsgBox("Οι αλλαγές αποθηκεύτηκαν με επιτυχία", MsgBoxStyle.Information, "Αποθήκευση")

    End Sub


    ''' <summary>
    ''' Restores saved rooms into row 0 of dgvRooms. The source columns of dgvStudentsPerRoom come
    ''' in groups of six. Example: j = 7 reads AM from column 7 and the subject from column 11, then
    ''' writes to dgvRooms column "7".
    ''' </summary>
    Private Sub LoadRoomFromSaved()

        For j As Integer = 1 To dgvStudentsPerRoom.ColumnCount - 1 Step 6
            Dim AM As String = CStr(dgvStudentsPerRoom.Item(j, 0).Value)
            Dim Subject As String = CStr(dgvStudentsPerRoom.Item(j + 4, 0).Value)
            Dim StrSQL As String
            ' A combined subject label keeps only the text before the first " | " for the lookup.
            If Subject.Contains(" | ") Then
                StrSQL = "SELECT ExamRoom FROM tblExams_Students WHERE AM='" & Replace(AM, "'", "''") & "' AND ExamsSubject='" & Replace(Split(Subject, " | ")(0), "'", "''") & "'"
            Else
                StrSQL = "SELECT ExamRoom FROM tblExams_Students WHERE AM='" & Replace(AM, "'", "''") & "' AND ExamsSubject='" & Replace(Subject, "'", "''") & "'"
            End If

            Dim DtRooms As DataTable = RunSqlAccessR(StrSQL, -10, 0)
            ' An empty saved room leaves the cell unchanged.
            If DtRooms.Rows.Count > 0 AndAlso DtRooms.Rows(0)("ExamRoom") <> "" Then
                dgvRooms(Convert.ToString(j), 0).Value = DtRooms.Rows(0)("ExamRoom")
            End If

        Next

    End Sub


    ''' <summary>
    ''' Picks a room for every combo cell and records each pick in SelectedRooms, so later cells
    ''' cannot reuse it. The order of preference is: the room saved for this AM and subject, then
    ''' any saved room for this AM, then the next free room.
    ''' </summary>
    Private Sub AutoAssignRooms()

        Dim SelectedRooms() As String = Nothing
        Dim StrSQL As String
        Dim DT As DataTable

        DT = GetAvailableRooms(SelectedRooms)

        For Each col As DataGridViewColumn In dgvRooms.Columns
            If col.CellType Is GetType(DataGridViewComboBoxCell) Then
                For Each row As DataGridViewRow In dgvRooms.Rows
                    If dgvStudentsPerRoom.Rows(0).Cells(col.Name).Value <> "" Then
                        Dim AM As String = CStr(dgvStudentsPerRoom.Rows(0).Cells(col.Name).Value)
                        ' The subject sits four columns after the AM, using the column's name as a
                        ' number. Example: column "1" reads the subject from column "5".
                        Dim Subject As String = CStr(dgvStudentsPerRoom.Rows(0).Cells(Convert.ToString(Val(col.Name) + 4)).Value)
                        StrSQL = "SELECT ExamRoom FROM tblExams_Students WHERE AM=" & AM & " AND ExamsSubject='" & Replace(Subject, "'", "''") & "' AND ExamRoom<>''"
                        Dim DtRooms As DataTable = RunSqlAccessR(StrSQL, -10, 0)
                        ' The saved room is used unless another column already holds it.
                        If DtRooms.Rows.Count > 0 AndAlso DtRooms.Rows(0)("ExamRoom") <> "" AndAlso (IsNothing(SelectedRooms) OrElse Not SelectedRooms.Contains(CStr(DtRooms.Rows(0)("ExamRoom")))) Then
                            Dim s As String = DtRooms.Rows(0)("ExamRoom")
                            If IsNothing(SelectedRooms) Then
                                ReDim SelectedRooms(0)
                            Else
                                ReDim Preserve SelectedRooms(SelectedRooms.Length)
                            End If
                            SelectedRooms(SelectedRooms.Length - 1) = s
                            row.Cells(col.Index).Value = s
                        Else
                            StrSQL = "SELECT ExamRoom FROM tblExams_Students WHERE AM=" & AM & " AND ExamRoom<>''"
                            DtRooms = RunSqlAccessR(StrSQL, -10, 0)
                            ' Uses the same "not yet taken" test as the first branch, here on any
                            ' saved room of the student.
                            If DtRooms.Rows.Count > 0 AndAlso DtRooms.Rows(0)("ExamRoom") <> "" AndAlso ((Not IsNothing(SelectedRooms) AndAlso Not SelectedRooms.Contains(CStr(DtRooms.Rows(0)("ExamRoom")))) Or IsNothing(SelectedRooms)) Then
                                Dim s As String = DtRooms.Rows(0)("ExamRoom")
                                If IsNothing(SelectedRooms) Then
                                    ReDim SelectedRooms(0)
                                Else
                                    ReDim Preserve SelectedRooms(SelectedRooms.Length)
                                End If
                                SelectedRooms(SelectedRooms.Length - 1) = s
                                row.Cells(col.Index).Value = s
                            Else
                                DT = GetAvailableRooms(SelectedRooms)
                                ' The second row of the available-room table is used, so Rows(0)
                                ' is never assigned. Fewer than two rows shows a message saying
                                ' there are not enough rooms and suggesting adding rooms or
                                ' checking accommodations.
                                If DT.Rows.Count > 1 Then
                                    row.Cells(col.Index).Value = DT.Rows(1)("Room")
                                    If IsNothing(SelectedRooms) Then
                                        ReDim SelectedRooms(0)
                                    Else
                                        ReDim Preserve SelectedRooms(SelectedRooms.Length)
                                    End If
                                    SelectedRooms(SelectedRooms.Length - 1) = DT.Rows(1)("Room")
                                Else
                                    MessageBox.Show("Δεν υπάρχουν αρκετές αίθουσες για να καλύψουν τις ανάγκες τις εξέτασης. Μπορείτε είτε να προσθέσετε αίθουσες, είτε να ελέγξετε για πιθανά λάθη στις διευκολύνσεις.", "Δεν υπάρχουν αίθουσες", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                End If
                            End If
                        End If
                    Else
                        ' With no AM in the matching column, the next free room is assigned. No
                        ' message is shown when none is left.
                        DT = GetAvailableRooms(SelectedRooms)
                        If DT.Rows.Count > 1 Then
                            row.Cells(col.Index).Value = DT.Rows(1)("Room")
                            If IsNothing(SelectedRooms) Then
                                ReDim SelectedRooms(0)
                            Else
                                ReDim Preserve SelectedRooms(SelectedRooms.Length)
                            End If
                            SelectedRooms(SelectedRooms.Length - 1) = DT.Rows(1)("Room")
                        End If
                    End If

                Next
            End If
        Next

    End Sub

End Class
