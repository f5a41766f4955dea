' Turns co-change rows into substitute assignments in the absence grid, fills the remaining open
' periods automatically on request, and clears a day's data. AutoCreateSubs first reduces
' dgvCoChanges to one row per co-teaching group and passes each row with no red substitute cell to
' PerformCoChange. It then walks every open cell of dgvAbscent, fills dgvP_R with candidates and
' takes the first green-marked one who has no substitution that day. PerformCoChange writes the
' first substitute into the absent teacher's row, may record the co-teaching group itself as
' absent in both the AbscentTeachers table and AbscentTeachers_, and writes the second substitute
' after refilling the grid. The shared auto flag silences PerformCoChange's message while the
' automatic run is active.
Partial Public Class FrmSubstitutes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted Access SQL literal;
    ''' Convert.ToString turns Nothing and DBNull into an empty string, so empty values are stored
    ''' as ''.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Applies one co-change row: finds the teacher named in its "Απών" column and writes
    ''' "substitute Αντί old period" into the "Περίοδος Νέα 1" cell if that cell still holds
    ''' Sub_ExoBD. When there is a second substitute, it first registers the co-teaching group as
    ''' absent for the day, so the second substitute has a row to land in. It ends by refilling
    ''' dgvAbscent, except when the slot was already taken, where it returns early.
    ''' </summary>
    Private Sub PerformCoChange(ByVal CoChangeRowIndex As Integer)
        For Each AbscentTeacherRow As DataGridViewRow In dgvAbscent.Rows
            If Not IsDBNull(AbscentTeacherRow.Cells("Όνομα").value) _
            AndAlso AbscentTeacherRow.Cells("Όνομα").value = dgvCoChanges.Item("Απών", CoChangeRowIndex).Value Then
                ' The period column is chosen by the value in "Περίοδος Νέα 1"; only a cell still
                ' equal to Sub_ExoBD is overwritten, so an earlier assignment is not replaced.
                If dgvAbscent.Item(dgvCoChanges.Item("Περίοδος Νέα 1", CoChangeRowIndex).Value, AbscentTeacherRow.Index - 1).Value = Sub_ExoBD Then
                    'AbscentTeacher Ανάλογα με το πως θα αντικατασταθεί
                    dgvAbscent.Item(dgvCoChanges.Item("Περίοδος Νέα 1", CoChangeRowIndex).Value, AbscentTeacherRow.Index - 1).Value = dgvCoChanges.Item("Αντικαταστάτης 1", CoChangeRowIndex).Value & " Αντί " & dgvCoChanges.Item("Περίοδος Παλιά 1", CoChangeRowIndex).Value


                    ' A second substitute needs a target row, so the co-teaching group, keyed by
                    ' its "Τμήμα/Συνδιδασκαλία" name, becomes an absence record built from its own
                    ' timetable for the selected weekday.
                    If Not IsDBNull(dgvCoChanges.Item("Αντικαταστάτης 2", CoChangeRowIndex).Value) Then
                        Dim sql As String
                        Dim dt As DataTable = Nothing
                        Dim dayname As String = GetDayNameByDate(DateTimePicker1.Value)
                        ' Selects the group's timetable entries for the weekday of
                        ' DateTimePicker1; copying them into a typed DataTable gives Period an
                        ' Int32 type for the Select Case below.
                        Dim TimeTable2 = From TimeTable In TimeTable_ Where TimeTable.Item("TmSynd") = dgvCoChanges.Item("Τμήμα/Συνδιδασκαλία", CoChangeRowIndex).Value AndAlso TimeTable.Item("Day") = dayname Select Day = TimeTable.Item("Day"), Period_ = TimeTable.Item("Period"), TmSynd = TimeTable.Item("TmSynd"), Room = TimeTable.Item("Room")
                        dt = New DataTable
                        dt.Columns.Add("Day", Type.GetType("System.String"))
                        dt.Columns.Add("Period", Type.GetType("System.Int32"))
                        dt.Columns.Add("TmSynd", Type.GetType("System.String"))
                        dt.Columns.Add("Room", Type.GetType("System.String"))
                        For Each row In TimeTable2
                            Dim lDr As DataRow = dt.NewRow()
                            lDr("Day") = row.Day
                            lDr("Period") = row.Period_
                            lDr("TmSynd") = row.TmSynd
                            lDr("Room") = row.Room
                            dt.Rows.Add(lDr)
                        Next
                        Dim Period As Integer
                        Dim T1P1 As String = "", T1P2 As String = "", T2P3 As String = "", T2P4 As String = "", T3P5 As String = "", T3P6 As String = "", T4P7 As String = "", T4P8 As String = ""
                        Dim R1P1 As String = "", R1P2 As String = "", R2P3 As String = "", R2P4 As String = "", R3P5 As String = "", R3P6 As String = "", R4P7 As String = "", R4P8 As String = ""
                        ' Every timetable row is read. Periods outside 1 to 7 match
                        ' no case, and p8/r8 always stay empty.
                        For i As Integer = 0 To dt.Rows.Count - 1 Step 1
                            Period = dt.Rows(i).Item("Period")
                            ' Each period maps to a fixed pair of slot variables, and if two
                            ' entries share a period the later one in dt wins. For example, an
                            ' entry with Period 5, TmSynd "X" and Room "R" sets T3P5 and R3P5,
                            ' which become p5 and r5.
                            Select Case Period
                                Case 1
                                    T1P1 = dt.Rows(i).Item("TmSynd")
                                    R1P1 = dt.Rows(i).Item("Room")
                                Case 2
                                    T1P2 = dt.Rows(i).Item("TmSynd")
                                    R1P2 = dt.Rows(i).Item("Room")
                                Case 3
                                    T2P3 = dt.Rows(i).Item("TmSynd")
                                    R2P3 = dt.Rows(i).Item("Room")
                                Case 4
                                    T2P4 = dt.Rows(i).Item("TmSynd")
                                    R2P4 = dt.Rows(i).Item("Room")
                                Case 5
                                    T3P5 = dt.Rows(i).Item("TmSynd")
                                    R3P5 = dt.Rows(i).Item("Room")
                                Case 6
                                    T3P6 = dt.Rows(i).Item("TmSynd")
                                    R3P6 = dt.Rows(i).Item("Room")
                                Case 7
                                    T4P7 = dt.Rows(i).Item("TmSynd")
                                    R4P7 = dt.Rows(i).Item("Room")
                            End Select
                        Next
                        ' Dates are stored as text in yyyy/MM/dd form, so the lookup compares
                        ' strings; the same format is used for the insert and the in-memory row.
                        sql = "SELECT * FROM AbscentTeachers WHERE FullName='" & SqlText(dgvCoChanges.Item("Τμήμα/Συνδιδασκαλία", CoChangeRowIndex).Value) & "' AND AbDate='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "'"
                        dt = RunSqlAccessR(sql, -10, 0)
                        ' An existing record for the group on that date is left as it is, so
                        ' applying the same co-change twice adds no second absence.
                        If dt.Rows.Count = 0 Then
                            sql = "INSERT INTO AbscentTeachers (FullName, AbDate, p1, r1, p2, r2, p3, r3, p4, r4, p5, r5, p6, r6, p7, r7, p8, r8)" &
                            " SELECT '" & SqlText(dgvCoChanges.Item("Τμήμα/Συνδιδασκαλία", CoChangeRowIndex).Value) & "' ,'" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' ,'" & SqlText(T1P1) & "' ,'" & SqlText(R1P1) & "' ,'" & SqlText(T1P2) & "' ,'" & SqlText(R1P2) & "' ,'" & SqlText(T2P3) & "' ,'" & SqlText(R2P3) & "' ,'" & SqlText(T2P4) & "' ,'" & SqlText(R2P4) & "' ,'" & SqlText(T3P5) & "' ,'" & SqlText(R3P5) & "' ,'" & SqlText(T3P6) & "' ,'" & SqlText(R3P6) & "' ,'" & SqlText(T4P7) & "' ,'" & SqlText(R4P7) & "' ,'" & SqlText(T4P8) & "' ,'" & SqlText(R4P8) & "';"
                            dt = RunSqlAccessR(sql, -10, 0)
                            UpdateLastDateTimeSaved()
                            ' The same values are added to AbscentTeachers_ so the in-memory copy
                            ' matches the row just inserted without reloading the table.
                            Dim dr As DataRow = AbscentTeachers_.NewRow()
                            dr("FullName") = dgvCoChanges.Item("Τμήμα/Συνδιδασκαλία", CoChangeRowIndex).Value
                            dr("AbDate") = DateTimePicker1.Value.ToString("yyyy/MM/dd")
                            dr("p1") = T1P1
                            dr("r1") = R1P1
                            dr("p2") = T1P2
                            dr("r2") = R1P2
                            dr("p3") = T2P3
                            dr("r3") = R2P3
                            dr("p4") = T2P4
                            dr("r4") = R2P4
                            dr("p5") = T3P5
                            dr("r5") = R3P5
                            dr("p6") = T3P6
                            dr("r6") = R3P6
                            dr("p7") = T4P7
                            dr("r7") = R4P7
                            dr("p8") = T4P8
                            dr("r8") = R4P8
                            AbscentTeachers_.Rows.Add(dr)
                        End If
                    End If
                Else
                    ' AutoCreateSubs sets auto, which suppresses this message during the automatic
                    ' run; either way the method returns before FilldgvAbscent, so the grid is not
                    ' refilled.
                    If auto = False Then MsgBox("Έχετε ήδη δηλώσει Αναπληρωση/Αλλαγή για αυτή την περίοδο", vbInformation, "Δεν μπορεί να πραγματοποιηθεί η αλλαγή")
                    Exit Sub
                End If
            End If
        Next

        ' The second substitute is written only after the refill, because the row it targets is
        ' the newly inserted absence of the co-teaching group. The refill refills dgvCoChanges as
        ' well, so the row's values are read before it.
        Dim CoChange As New Dictionary(Of String, Object)
        ' With index -1 the dictionary stays empty and the second-substitute step below is
        ' skipped.
        If CoChangeRowIndex <> -1 Then CoChange = dgvCoChanges.Columns.Cast(Of DataGridViewColumn).ToDictionary(Function(c) c.Name, Function(c) dgvCoChanges.Item(c.Index, CoChangeRowIndex).Value)
        FilldgvAbscent()

        If CoChangeRowIndex <> -1 Then

            If Not IsDBNull(CoChange("Αντικαταστάτης 2")) Then

                For Each AbscentTeacherRow As DataGridViewRow In dgvAbscent.Rows
                    If Not IsDBNull(AbscentTeacherRow.Cells("Όνομα").value) _
                    AndAlso AbscentTeacherRow.Cells("Όνομα").value = CoChange("Τμήμα/Συνδιδασκαλία") Then
                        ' Uses the same "name Αντί period" text as the first substitute, written
                        ' into the group's row, which is found by name in the refilled grid.
                        dgvAbscent.Item(CoChange("Περίοδος Νέα 2"), AbscentTeacherRow.Index - 1).Value = CoChange("Αντικαταστάτης 2") & " Αντί " & CoChange("Περίοδος Παλιά 2")


                    End If
                Next
            End If
        End If


    End Sub


    ''' <summary>
    ''' Runs the automatic assignment, then clears dgvP_R, dgvDayProg and lblTeacherName left from
    ''' the run and restores the default cursor.
    ''' </summary>
    Private Sub CmdAutoCreate_Click(sender As Object, e As EventArgs) Handles cmdAutoCreate.Click
        AutoCreateSubs()

        dgvP_R.DataSource = Nothing
        dgvDayProg.DataSource = Nothing
        lblTeacherName.Text = ""

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub AutoCreateSubs()


        ' auto stays True until the end of the method so PerformCoChange shows no message boxes.
        auto = True

        Dim noDuplicates As Boolean = False


        ' Removes duplicates one at a time and restarts the scan after each removal, because
        ' RemoveAt shifts the indices of later rows. Of two rows for the same group, row i is
        ' dropped if either of its substitute cells is red, otherwise row k is dropped. For
        ' example, rows 0 and 3 for one group with row 0 red leave row 3, now row 2. The loop ends
        ' after a full pass with no match.
        Do Until noDuplicates = True
            noDuplicates = True
            'Αν υπάρχουν πολλές γραμμές  που αναφέρονται στις ιδιες Συνδιδασκαλίες. ΚΡΑΤΑΜΕ ΜΟΝΟΝ ΤΗΝ ΜΙΑ 

            For i As Integer = 0 To dgvCoChanges.Rows.Count - 1 Step 1
                For k As Integer = i + 1 To dgvCoChanges.Rows.Count - 1 Step 1
                    If dgvCoChanges.Item("Τμήμα/Συνδιδασκαλία", i).Value = dgvCoChanges.Item("Τμήμα/Συνδιδασκαλία", k).Value Then
                        If dgvCoChanges.Item("Αντικαταστάτης 1", i).Style.BackColor = Color.Red Or dgvCoChanges.Item("Αντικαταστάτης 2", i).Style.BackColor = Color.Red Then
                            dgvCoChanges.Rows.RemoveAt(i)
                        Else
                            dgvCoChanges.Rows.RemoveAt(k)
                        End If
                        noDuplicates = False
                        Exit For
                    End If
                Next
                If noDuplicates = False Then
                    Exit For
                End If
            Next
        Loop
        ' Rows with a red substitute cell are skipped, so only co-changes with both cells unmarked
        ' are applied.
        For Each CoChangeRow As DataGridViewRow In dgvCoChanges.Rows
            If dgvCoChanges.Item("Αντικαταστάτης 1", CoChangeRow.Index).Style.BackColor <> Color.Red And dgvCoChanges.Item("Αντικαταστάτης 2", CoChangeRow.Index).Style.BackColor <> Color.Red Then
                PerformCoChange(CoChangeRow.Index)
            End If
        Next

        ' Reads the first Settings row; a null or False AutoFirstLast keeps the first and last
        ' periods out of the automatic run.
        Dim sql As String = "SELECT AutoFirstLast FROM Settings"
        Dim dt = RunSqlAccessR(sql, -10, 0)
        Dim AutoFirstLast As Boolean = False
        If Not IsDBNull(dt.Rows(0).Item("AutoFirstLast")) Then If dt.Rows(0).Item("AutoFirstLast") Then AutoFirstLast = True
        For Each row As DataGridViewRow In dgvAbscent.Rows

            For Each col As DataGridViewColumn In dgvAbscent.Columns
                ' A column is processed when it is neither "1" nor the last period NoOfPer, or
                ' when AutoFirstLast is set. With NoOfPer 7 and AutoFirstLast off, column "3"
                ' passes while "1" and "7" are skipped. Only cells still equal to Sub_ExoBD are
                ' considered.
                If ((col.Name <> NoOfPer.ToString And col.Name <> "1") Or AutoFirstLast) _
                AndAlso Not IsDBNull(dgvAbscent.Item(col.Index, row.Index).Value) _
                AndAlso dgvAbscent.Item(col.Index, row.Index).Value = Sub_ExoBD Then

                    ' The loop below reads dgvP_R's name-cell colours and lblStCount as they stand
                    ' after these two calls for this cell.
                    FilldgvP_R(col.Index, row.Index)

                    'Add colour codes
                    AddColourCodesTodgvP_R(col.Index, row.Index)

                    ' The limit defaults to 15 and takes dudMaxOut's text when that is numeric, so
                    ' "12" makes it 12. Val reads a count text with no leading digits as 0, so
                    ' such a cell falls to the Else branch and only gets the count tooltip.
                    Dim MaxNoOfLessons As Integer = 15
                    If IsNumeric(Me.dudMaxOut.Text) Then MaxNoOfLessons = Me.dudMaxOut.Text
                    If Val(lblStCount.Text) > MaxNoOfLessons Then

                        If dgvAbscent.Item(col.Index, row.Index).Value = Sub_ExoBD Then   'Δεν βρέθηκε αναπληρωτής

                            ' Takes the first green-named candidate who has no Substitutes_ entry
                            ' for the date, writes that name into the cell, clears its tooltip and
                            ' stops. Every row passed over sets the "no substitute found" tooltip,
                            ' so that tooltip remains when no candidate qualifies. With an empty
                            ' dgvP_R the tooltip is left unchanged.
                            For Each pRrow As DataGridViewRow In dgvP_R.Rows
                                If dgvP_R.Item("Όνομα", pRrow.Index).Style.BackColor = Color.Green Then

                                    Dim strdate As String = DateTimePicker1.Value.ToString("yyyy/MM/dd")

                                    ' A candidate with any substitution on that date is skipped,
                                    ' whatever the period; dte is compared against the yyyy/MM/dd
                                    ' text.
                                    Dim Substitutes2 = From Substitutes In Substitutes_ Where Substitutes.Item("FullName") = pRrow.Cells("Όνομα").Value AndAlso Substitutes.Item("dte") = strdate Select FullName = Substitutes.Item("FullName"), dte = Substitutes.Item("dte"), Period = Substitutes.Item("Period"), SubToWho = Substitutes.Item("SubToWho")
                                    Dim dt1 As DataTable = New DataTable
                                    dt1.Columns.Add("FullName", Type.GetType("System.String"))
                                    dt1.Columns.Add("dte", Type.GetType("System.DateTime"))
                                    dt1.Columns.Add("Period", Type.GetType("System.Int32"))
                                    dt1.Columns.Add("SubToWho", Type.GetType("System.String"))

                                    For Each row1 In Substitutes2
                                        Dim lDr As DataRow = dt1.NewRow()
                                        lDr("FullName") = row1.FullName
                                        lDr("dte") = row1.dte
                                        lDr("Period") = row1.Period
                                        lDr("SubToWho") = row1.SubToWho
                                        dt1.Rows.Add(lDr)
                                    Next
                                    If dt1.Rows.Count = 0 Then
                                        dgvAbscent.Item(col.Index, row.Index).ToolTipText = ""
                                        dgvAbscent.Item(col.Index, row.Index).Value = dgvP_R.Item("Όνομα", pRrow.Index).Value
                                        Exit For
                                    End If
                                End If
                                dgvAbscent.Item(col.Index, row.Index).ToolTipText = "Δεν βρέθηκε αναπληρωτής που να πληροί τα κριτήρια."
                            Next

                        End If

                    Else
                        ' When the count does not exceed the limit (say 10 against 15), the cell
                        ' keeps Sub_ExoBD and only shows the count as its tooltip.
                        dgvAbscent.Item(col.Index, row.Index).ToolTipText = "Αριθμός μαθητών: " & lblStCount.Text
                    End If

                End If
            Next
        Next
        ' Reset here so co-changes applied by hand show their message again.
        auto = False

    End Sub



    ''' <summary>
    ''' Removes absent teachers who have timetable entries on the selected weekday, one per pass
    ''' through DeleteAbsentTeacher. It then deletes that date's substitutions from the database and
    ''' from Substitutes_, refills the grid and calls the cell-click handler with no event args.
    ''' </summary>
    Private Sub CmdClearRep_Click(sender As Object, e As EventArgs) Handles cmdClearRep.Click
        Dim sql2 As String
        Dim finished As Boolean = False
        If dgvAbscent.Rows.Count = 0 Then finished = True
        ' Loops again only while the last named row examined led to a deletion and rows remain. A
        ' teacher with no lessons that day sets finished to True.
        Do Until finished = True
            ' Έλεγχος για τους απόντες που δεν έχουν περιόδους αυτή την ήμέρα
            For Each AbscentTeacherRow As DataGridViewRow In dgvAbscent.Rows
                If Not IsDBNull(AbscentTeacherRow.Cells("Όνομα").value) _
                AndAlso AbscentTeacherRow.Cells("Όνομα").value <> "" Then

                    ' Distinct group names the teacher teaches on that weekday; only whether any
                    ' exist matters.
                    Dim TimeTable4 = From TimeTable In TimeTable_ Where TimeTable.Item("TeacherName") = AbscentTeacherRow.Cells("Όνομα").value AndAlso TimeTable.Item("Day") = GetDayNameByDate(DateTimePicker1.Value) Select TimeTable.Item("TmSynd") Distinct
                    Dim dt3 = New DataTable
                    dt3.Columns.Add("TmSynd", Type.GetType("System.String"))

                    For Each row In TimeTable4
                        Dim lDr As DataRow = dt3.NewRow()
                        lDr("TmSynd") = row
                        dt3.Rows.Add(lDr)
                    Next
                    If dt3.Rows.Count > 0 Then
                        ' DeleteAbsentTeacher is given column 0 and the matched row's index.
                        DeleteAbsentTeacher(0, AbscentTeacherRow.Index)
                        If dgvAbscent.Rows.Count = 0 Then
                            finished = True
                        Else
                            finished = False
                        End If
                        ' The grid was refilled, so the scan starts again on its new rows.
                        Exit For
                    Else
                        finished = True
                    End If
                End If
            Next
        Loop

        'Αφαιρεση Αναπληρώσεων απο το Substitutes

        Dim strdate As String
        Dim sql As String
        strdate = DateTimePicker1.Value.ToString("yyyy/MM/dd")
        ' Deletes by the same yyyy/MM/dd text that the inserts write.
        sql = "DELETE FROM Substitutes WHERE (((Substitutes.dte)='" & strdate & "'));"
        RunSqlAccessR(sql, -10, 0)
        UpdateLastDateTimeSaved()

        sql2 = "dte='" & strdate & "'"
        ' Select returns an array of matches first, so the rows are removed from Substitutes_
        ' without changing the collection being filtered.
        Dim dr1() As DataRow = Substitutes_.Select(sql2)
        For Each rowdr As DataRow In dr1
            Substitutes_.Rows.Remove(rowdr)
        Next

        FilldgvAbscent()

        DgvAbscent_CellClick(dgvAbscent, Nothing)


    End Sub

End Class
