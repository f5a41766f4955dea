' Colour-codes candidate substitutes by how many consecutive busy periods an assignment would give
' them. It also handles the grid events that pick, store and refresh substitutions for the date in
' DateTimePicker1. Both colouring methods rebuild a teacher's day from TimeTable_ as a one-column
' table, count the unbroken run of busy slots around the target period, and mark the name cell
' green, orange or red with a tooltip. Double-clicking a dgvP_R row writes that name into
' dgvAbscent's current cell, and that grid's CellValueChanged handler mirrors the change into the
' Substitutes database table and the in-memory Substitutes_ table.
Partial Public Class FrmSubstitutes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each co-change row, rates substitute 1 and, when present, substitute 2 with the same
    ''' scan, reading the new and old period from the matching pair of columns.
    ''' </summary>
    Private Sub AddColourCodesToReplacements()
        Dim DayOfClass = GetDayNameByDate(DateTimePicker1.Value)
        Dim d As DataTable
        Dim dr As DataRow
        For Each row As DataGridViewRow In dgvCoChanges.Rows
            Dim TeacherName As String = row.Cells("Αντικαταστάτης 1").Value
            ' Row index equals period minus one only while the teacher has one row per period.
            Dim y = From TimeTable In TimeTable_ Where TimeTable("TeacherName") = TeacherName And TimeTable("Day") = DayOfClass Order By TimeTable("Period") Select TimeTable("TmSynd")
            ' Rebuilt for each teacher; row n holds the TmSynd of the day's (n+1)th period in
            ' order, and the scans below index it directly.
            d = New DataTable()
            d.Columns.Add(DayOfClass, Type.GetType("System.String")) 'Add more columns as required
            For Each obj In y
                dr = d.NewRow()
                dr(DayOfClass) = obj
                d.Rows.Add(dr)
            Next
            ' Starts at 1 to count the new period itself, so a teacher with no busy neighbours
            ' scores 1.
            Dim newdayno As Int32 = 1
            Dim startperiod As Int32
            Dim endperiod As Int32
            ' The moved lesson frees the old period, so the scan must not count past it. When
            ' moving earlier, the forward scan stops before the old period; otherwise the backward
            ' scan does. Example: new 2 and old 5 give startperiod 0 and endperiod 5, so rows 0
            ' and 2–3 (periods 1, 3 and 4) are scanned.
            If row.Cells("Περίοδος Νέα 1").Value < row.Cells("Περίοδος Παλιά 1").Value Then
                endperiod = row.Cells("Περίοδος Παλιά 1").Value
                startperiod = 0
            Else
                startperiod = row.Cells("Περίοδος Παλιά 1").Value
                endperiod = 7
            End If
            ' Walks backward from the period just before the new one and stops at the first empty
            ' or "---" slot, so only an unbroken run is counted.
            For i = row.Cells("Περίοδος Νέα 1").Value - 2 To startperiod Step -1
                If d.Rows(i).Item(DayOfClass) <> "" And d.Rows(i).Item(DayOfClass) <> "---" Then
                    newdayno = newdayno + 1
                Else
                    Exit For
                End If
            Next
            ' Walks forward from the period just after the new one, up to row endperiod-2.
            ' Example: new 5 and old 2 check rows 3 and 2 backward and row 5 forward; if all are
            ' busy the count is 4, which is orange.
            For k = row.Cells("Περίοδος Νέα 1").Value To endperiod - 2
                If d.Rows(k).Item(DayOfClass) <> "" And d.Rows(k).Item(DayOfClass) <> "---" Then
                    newdayno = newdayno + 1
                Else
                    Exit For
                End If
            Next
            ' More than 4 consecutive periods is red, exactly 4 is orange and anything lower is
            ' green; the tooltip reports the count in every case.
            If newdayno > 4 Then
                dgvCoChanges.Item("Αντικαταστάτης 1", row.Index).Style.BackColor = Color.Red
                dgvCoChanges.Item("Αντικαταστάτης 1", row.Index).ToolTipText = "Δημιουργούνται " & newdayno & " συνεχόμενες περίοδοι."
            ElseIf newdayno > 3 Then
                dgvCoChanges.Item("Αντικαταστάτης 1", row.Index).Style.BackColor = Color.Orange
                dgvCoChanges.Item("Αντικαταστάτης 1", row.Index).ToolTipText = "Δημιουργούνται " & newdayno & " συνεχόμενες περίοδοι."
            Else
                dgvCoChanges.Item("Αντικαταστάτης 1", row.Index).Style.BackColor = Color.Green
                dgvCoChanges.Item("Αντικαταστάτης 1", row.Index).ToolTipText = "Δημιουργούνται " & newdayno & " συνεχόμενες περίοδοι."
            End If
            ' A DBNull second substitute is skipped. Because Visual Basic names are
            ' case-insensitive, the next line overwrites TeacherName, so y2 queries substitute 2.
            If Not IsDBNull(row.Cells("Αντικαταστάτης 2").Value) Then
                teachername = row.Cells("Αντικαταστάτης 2").Value
                Dim y2 = From TimeTable In TimeTable_ Where TimeTable("TeacherName") = TeacherName And TimeTable("Day") = DayOfClass Order By TimeTable("Period") Select TimeTable("TmSynd")
                d = New DataTable()
                d.Columns.Add(DayOfClass, Type.GetType("System.String")) 'Add more columns as required
                For Each obj In y2
                    Dim dr2 As DataRow = d.NewRow()
                    dr2(DayOfClass) = obj
                    d.Rows.Add(dr2)
                Next
                ' Reset so the second substitute's count does not include the first one's.
                newdayno = 1
                If row.Cells("Περίοδος Νέα 2").Value < row.Cells("Περίοδος Παλιά 2").Value Then
                    endperiod = row.Cells("Περίοδος Παλιά 2").Value
                    startperiod = 0
                Else
                    startperiod = row.Cells("Περίοδος Παλιά 2").Value
                    endperiod = 7
                End If
                For i = row.Cells("Περίοδος Νέα 2").Value - 2 To startperiod Step -1
                    If d.Rows(i).Item(DayOfClass) <> "" And d.Rows(i).Item(DayOfClass) <> "---" Then
                        newdayno = newdayno + 1
                    Else
                        Exit For
                    End If
                Next
                For k = row.Cells("Περίοδος Νέα 2").Value To endperiod - 2
                    If d.Rows(k).Item(DayOfClass) <> "" And d.Rows(k).Item(DayOfClass) <> "---" Then
                        newdayno = newdayno + 1
                    Else
                        Exit For
                    End If
                Next
                If newdayno > 4 Then
                    dgvCoChanges.Item("Αντικαταστάτης 2", row.Index).Style.BackColor = Color.Red
                    dgvCoChanges.Item("Αντικαταστάτης 2", row.Index).ToolTipText = "Δημιουργούνται " & newdayno & " συνεχόμενες περίοδοι."
                ElseIf newdayno > 3 Then
                    dgvCoChanges.Item("Αντικαταστάτης 2", row.Index).Style.BackColor = Color.Orange
                    dgvCoChanges.Item("Αντικαταστάτης 2", row.Index).ToolTipText = "Δημιουργούνται " & newdayno & " συνεχόμενες περίοδοι."
                Else
                    dgvCoChanges.Item("Αντικαταστάτης 2", row.Index).Style.BackColor = Color.Green
                    dgvCoChanges.Item("Αντικαταστάτης 2", row.Index).ToolTipText = "Δημιουργούνται " & newdayno & " συνεχόμενες περίοδοι."
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rates every teacher in dgvP_R for a lesson in period ColumnIndex. With no old period to
    ''' bound it, the scan runs backward down to row 0 and forward up to row NoOfPer-1.
    ''' </summary>
    Private Sub AddColourCodesTodgvP_R(ColumnIndex As Int32, RowIndex As Int32)
        Dim DayOfClass As String = GetDayNameByDate(DateTimePicker1.Value)
        For Each row As DataGridViewRow In dgvP_R.Rows
            Dim TeacherName As String = row.Cells("Όνομα").Value
            Dim y = From TimeTable In TimeTable_ Where TimeTable("TeacherName") = TeacherName And TimeTable("Day") = DayOfClass Order By TimeTable("Period") Select TimeTable("TmSynd")
            Dim d = New DataTable()
            d.Columns.Add(DayOfClass, Type.GetType("System.String")) 'Add more columns as required
            For Each obj In y
                Dim dr = d.NewRow()
                dr(DayOfClass) = obj
                d.Rows.Add(dr)
            Next
            Dim newdayno As Int32 = 1
            ' Example: ColumnIndex 3 checks row 1 then row 0 backward and rows 3 onward forward,
            ' and each scan halts at the first empty or "---" slot.
            For i = ColumnIndex - 2 To 0 Step -1
                If d.Rows(i).Item(DayOfClass) <> "" And d.Rows(i).Item(DayOfClass) <> "---" Then
                    newdayno = newdayno + 1
                Else
                    Exit For
                End If
            Next
            For k = ColumnIndex To NoOfPer - 1
                If d.Rows(k).Item(DayOfClass) <> "" And d.Rows(k).Item(DayOfClass) <> "---" Then
                    newdayno = newdayno + 1
                Else
                    Exit For
                End If
            Next
            ' A teacher whose ΑΠΑ value is 0 is red whatever the count, and the tooltip gains a
            ' second line saying so.
            If newdayno > 4 Or row.Cells("ΑΠΑ").Value = 0 Then
                dgvP_R.Item("Όνομα", row.Index).Style.BackColor = Color.Red
                dgvP_R.Item("Όνομα", row.Index).ToolTipText = "Δημιουργούνται " & newdayno & " συνεχόμενες περίοδοι."
                If row.Cells("ΑΠΑ").Value = 0 Then
                    dgvP_R.Item("Όνομα", row.Index).ToolTipText = dgvP_R.Item("Όνομα", row.Index).ToolTipText & vbNewLine & "Έχει συμπληρώσει τον αριθμό των αναπληρώσεων."
                End If
            ElseIf newdayno > 3 Then
                dgvP_R.Item("Όνομα", row.Index).Style.BackColor = Color.Orange
                dgvP_R.Item("Όνομα", row.Index).ToolTipText = "Δημιουργούνται " & newdayno & " συνεχόμενες περίοδοι."
            Else
                dgvP_R.Item("Όνομα", row.Index).Style.BackColor = Color.Green
                dgvP_R.Item("Όνομα", row.Index).ToolTipText = "Δημιουργούνται " & newdayno & " συνεχόμενες περίοδοι."
            End If
        Next
    End Sub

    ''' <summary>
    ''' Both grids are unbound before DecideOrario and FilldgvAbscent run for the newly picked date.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker1.ValueChanged
        dgvP_R.DataSource = Nothing
        dgvDayProg.DataSource = Nothing
        DecideOrario()
        FilldgvAbscent()
    End Sub

    Private Sub DgvP_R_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvP_R.CellClick
        ' CurrentRow is Nothing when no row is current, for example in an empty grid; the guard
        ' avoids reading Cells from it.
        If IsNothing(dgvP_R.CurrentRow) = False Then
            Dim curTeacher As String = dgvP_R.CurrentRow.Cells("Όνομα").Value
            ShowTeacherDayProg(curTeacher)
        End If
    End Sub

    Private Sub DgvP_R_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvP_R.CellDoubleClick
        ' RowIndex -1 is the column header row, which holds no teacher.
        If e.RowIndex = -1 Then
            Exit Sub
        End If
        ' Setting the value raises dgvAbscent.CellValueChanged, so that handler stores the
        ' substitution before FilldgvCoChanges runs.
        dgvAbscent.CurrentCell.Value = dgvP_R.Item(0, e.RowIndex).Value
        FilldgvCoChanges()
    End Sub

    ''' <summary>
    ''' Stores or clears the substitute for one absent-teacher slot. The column index is the period,
    ''' and the absent teacher's name comes from column 0 of the row below the edited one, so the
    ''' edited row must not be the last.
    ''' </summary>
    Private Sub DgvAbscent_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvAbscent.CellValueChanged
        ' The same yyyy/MM/dd string is used in the SQL text, the duplicate query and the
        ' Substitutes_ filter.
        Dim dte = DateTimePicker1.Value.ToString("yyyy/MM/dd")
        Dim FullName As String = dgvAbscent.Item(e.ColumnIndex, e.RowIndex).Value
        Dim s As String
        Dim d As DataTable
        Dim dr As DataRow
        If FullName <> "" Then
            ' This matches the records of this substitute for this date and period that cover
            ' another absence than this slot's. The placeholder Sub_ExoBD is never a duplicate.
            Dim q = From Substitutes In Substitutes_ Where
                    FullName <> Sub_ExoBD And
                    Substitutes("dte") = dte And
                    Substitutes("Period") = e.ColumnIndex And
                    Substitutes("FullName") = FullName And
                    Substitutes("SubToWho") <> dgvAbscent.Item(0, e.RowIndex + 1).Value
                    Select New With {.FullName = Substitutes("FullName"), .dte = Substitutes("dte"), .Period = Substitutes("Period"), .SubToWho = Substitutes("SubToWho")}
            d = New DataTable()
            d.Columns.Add("FullName", Type.GetType("System.String"))
            d.Columns.Add("dte", Type.GetType("System.DateTime"))
            d.Columns.Add("Period", Type.GetType("System.Int32"))
            d.Columns.Add("SubToWho", Type.GetType("System.String"))
            For Each obj In q
                dr = d.NewRow()
                dr("FullName") = obj.FullName
                dr("dte") = obj.dte
                dr("Period") = obj.Period
                dr("SubToWho") = obj.SubToWho
                d.Rows.Add(dr)
            Next
            Dim goahead As Boolean = False
            ' In auto mode duplicates are never confirmed, so they fall to the else branch and the
            ' slot gets Sub_ExoBD without a message.
            If auto = False And d.Rows.Count > 0 Then
                If FullName <> Sub_ExoBD Then
                    If MsgBox("Το όνομα " & FullName & " έχει δηλωθεί ήδη ως αναπληρωτής." & vbCrLf & "Σίγουρα θέλετε να δηλώσετε και άλλη αναπλήρωση;", MsgBoxStyle.YesNo, "Διπλή καταχώρηση") = vbYes Then
                        goahead = True
                    End If
                End If
            End If
            ' Delete-then-insert keeps at most one record per date, period and absent teacher,
            ' both in the database and in Substitutes_. Apostrophes are doubled so names stay
            ' valid SQL literals.
            If d.Rows.Count = 0 OrElse goahead = True Then
                Dim absentTeacher As String = dgvAbscent.Item(0, e.RowIndex + 1).Value
                s = "DELETE FROM Substitutes WHERE dte='" & dte & "' AND Period=" & e.ColumnIndex & " AND SubToWho='" & Replace(absentTeacher, "'", "''") & "';"
                RunSqlAccessR(s, -10, 0) : UpdateLastDateTimeSaved()
                Dim query As String
                query = "dte='" & dte & "' AND Period=" & e.ColumnIndex & " AND SubToWho='" & Replace(absentTeacher, "'", "''") & "'"
                ' Mirrors the DELETE on the cached table so later duplicate checks see the same
                ' data as the database.
                Dim rowsToDelete As DataRow() = Substitutes_.Select(query)
                For Each row As DataRow In rowsToDelete
                    Substitutes_.Rows.Remove(row)
                Next
                ' ViewedByTeacher starts at 0 for each new record.
                s = "INSERT INTO Substitutes ( FullName, dte, Period, SubToWho, ViewedByTeacher ) " &
                "SELECT '" & Replace(FullName, "'", "''") & "', '" & dte & "', '" & e.ColumnIndex & "','" & Replace(absentTeacher, "'", "''") & "'," & 0 & ";"
                RunSqlAccessR(s, -10, 0) : UpdateLastDateTimeSaved()
                Dim t As DataRow
                t = Substitutes_.NewRow()
                t("FullName") = FullName
                t("dte") = dte
                t("Period") = e.ColumnIndex
                t("SubToWho") = absentTeacher
                Substitutes_.Rows.Add(t)
            Else
                ' Writing the placeholder raises CellValueChanged again, so this handler re-runs
                ' for the new value.
                dgvAbscent.Item(e.ColumnIndex, e.RowIndex).Value = Sub_ExoBD
                If auto = False Then
                    MsgBox("Το όνομα " & FullName & " έχει δηλωθεί ήδη ως αναπληρωτής", vbOKOnly, "Διπλή καταχώρηση")
                End If
            End If
        Else
            ' An empty name clears the slot: the record is deleted from the database and from the
            ' cache, and nothing is inserted.
            Dim absentTeacher As String = dgvAbscent.Item(0, e.RowIndex + 1).Value
            s = "DELETE FROM Substitutes WHERE dte='" & dte & "' AND Period=" & e.ColumnIndex & " AND SubToWho='" & Replace(absentTeacher, "'", "''") & "';"
            RunSqlAccessR(s, -10, 0) : UpdateLastDateTimeSaved()
            Dim query As String
            query = "dte='" & dte & "' AND Period=" & e.ColumnIndex & " AND SubToWho='" & Replace(absentTeacher, "'", "''") & "'"
            Dim rowsToDelete As DataRow() = Substitutes_.Select(query)
            For Each row As DataRow In rowsToDelete
                Substitutes_.Rows.Remove(row)
            Next
        End If
        ' Refreshes through the cell-click handler with the same arguments, then resizes the
        ' columns to fit the new name.
        DgvAbscent_CellClick(sender, e)
        dgvAbscent.AutoResizeColumns()
    End Sub

    Private Sub DgvCoChanges_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCoChanges.CellClick
    End Sub

    ''' <summary>
    ''' Applies the co-change for the double-clicked row through PerformCoChange.
    ''' </summary>
    Private Sub DgvCoChanges_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCoChanges.CellDoubleClick
        PerformCoChange(e.RowIndex)
        ' Refreshes dgvAbscent afterwards, passing dgvAbscent as the sender and no event
        ' arguments.
        DgvAbscent_CellClick(dgvAbscent, Nothing)
    End Sub

End Class
