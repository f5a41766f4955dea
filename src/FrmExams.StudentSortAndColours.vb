' Sorts the exam student table and colours rows in three grids on the form, marking students with
' facilities and grouping subjects by exam slot. Sort_Students reorders a DataTable according to
' sort_mode and points the caller's variable at the sorted copy. AddColorToFacilities walks
' dgvStudentsPerRoom in six-column blocks and queries tblExams_Students and
' tblSpecialNeedsStudents for each occupied seat to choose that seat's colour. The other two
' methods colour dgvStudentParameters and dgvSubjectProperties, either every row or only the row
' given by RowIndex.
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' dt is ByRef because CopyToDataTable builds a new table, so the caller's variable ends up on
    ''' the sorted copy; any sort_mode other than 1 or 2 leaves dt as it was, and CopyToDataTable
    ''' throws if dt has no rows.
    ''' </summary>
    Private Sub Sort_Students(ByRef dt As DataTable)
        'Sort Students on the basis of "sort_mode"
        Select Case sort_mode
            Case 1
                dt = (From d As DataRow In dt
                      Order By d("Μάθημα"), d("Επίθετο"), d("Όνομα"), d("Τμήμα"), d("AM")
                      Select d).CopyToDataTable
            Case 2
                dt = (From d As DataRow In dt
                      Order By d("Μάθημα"), d("AM")
                      Select d).CopyToDataTable
        End Select
    End Sub
    Private Sub AddColorToFacilities()
        ' Each room takes a block of six columns starting at column 1: AM at m, subject at m+4,
        ' and colours go on m..m+4; for example, m=1 reads columns 1 and 5, colours 1-5, and the
        ' next block starts at 7.
        Dim max_col As Integer = dgvStudentsPerRoom.ColumnCount - 1

        Dim m As Integer = 1
        While m <= max_col
            Dim r As Integer = 0

            ' Only the first Room_Vacancies rows are visited, one seat per row.
            Do While r <= Room_Vacancies - 1
                If Not IsDBNull(dgvStudentsPerRoom.Item(m, r).Value) Then
                    Dim am As String = dgvStudentsPerRoom.Item(m, r).Value
                    Dim subj As String = dgvStudentsPerRoom.Item(m + 4, r).Value  'Subject

                    ' A subject such as "A | B" is reduced to "A" before the lookup.
                    If InStr(subj, " | ") <> 0 Then subj = Split(subj, " | ")(0)

                    Dim sql As String
                    Dim dt As DataTable
                    ' Doubling single quotes keeps an AM or subject containing an apostrophe
                    ' inside the SQL string literal.
                    sql = "SELECT Facilities FROM tblExams_Students WHERE AM='" & Replace(am, "'", "''") & "' AND ExamsSubject='" & Replace(subj, "'", "''") & "' AND Facilities<>1"
                    dt = RunSqlAccessR(sql, -10, 0)

                    ' A matching row with Facilities other than 1 makes the seat light green, and
                    ' the two checks below can then override it to light blue.
                    If dt.Rows.Count > 0 Then
                        For c As Integer = m To m + 4
                            dgvStudentsPerRoom(c, r).Style.BackColor = Color.LightGreen
                        Next

                        ' The subset with Facilities of 900 or more is shown light blue instead of
                        ' green.
                        sql = "SELECT Facilities FROM tblExams_Students WHERE AM='" & Replace(am, "'", "''") & "' AND ExamsSubject='" & Replace(subj, "'", "''") & "' AND Facilities<>1 AND Facilities>=900"
                        Dim dt2 As DataTable = RunSqlAccessR(sql, -10, 0)
                        If dt2.Rows.Count > 0 Then
                            For c As Integer = m To m + 4
                                dgvStudentsPerRoom(c, r).Style.BackColor = Color.LightBlue
                            Next
                        End If

                        ' Wrapping diefkolynseis in commas lets "2, 4" become ",2, 4," and match
                        ' '%, 4,%', and lets "4" alone match '%,4,%'; the student turns blue only
                        ' when the category contains ΚΟ and 4 is not in that list.
                        sql = "SELECT * FROM tblSpecialNeedsStudents WHERE AM = '" & Replace(am, "'", "''") & "' AND category LIKE '%ΚΟ%' AND NOT ((',' + diefkolynseis + ',') LIKE '%, 4,%' OR (',' + diefkolynseis + ',') LIKE '%,4,%')"
                        Dim dt3 = RunSqlAccessR(sql, -10, 0)
                        If dt3.Rows.Count > 0 Then
                            For c As Integer = m To m + 4
                                dgvStudentsPerRoom(c, r).Style.BackColor = Color.LightBlue
                            Next
                        End If

                    Else
                        If dt.Rows.Count = 0 Then
                            For c As Integer = m To m + 4
                                dgvStudentsPerRoom(c, r).Style.BackColor = Color.White
                            Next
                        End If
                    End If
                Else
                    ' Empty seats are reset to white so colours from an earlier pass do not
                    ' remain.
                    For c As Integer = m To m + 4
                        dgvStudentsPerRoom(c, r).Style.BackColor = Color.White
                    Next
                End If
                r += 1
            Loop
            m += 6
        End While
    End Sub
    ''' <summary>
    ''' The row is first reset to white, then turns entirely light green if any column whose name
    ''' starts with "Δ" holds a number other than 1; passing RowIndex limits this to that one row.
    ''' </summary>
    Private Sub AddColorToFacilities_StudentParameters(Optional RowIndex As Integer = -1)
        'If rows exist, select first row of dgvStudentParameters
        Dim minRow As Integer = 0
        Dim maxRow As Integer = dgvStudentParameters.Rows.Count - 1
        'In case a specific Row Index is given, use this index to avoid reformatting all cells in dgvStudentParameters
        If RowIndex <> -1 Then
            minRow = RowIndex
            maxRow = RowIndex
        End If
        For r As Integer = minRow To maxRow
            Dim row As DataGridViewRow = dgvStudentParameters.Rows(r)
            'Make background white
            For Each cell As DataGridViewCell In row.Cells
                cell.Style.BackColor = Color.White
            Next
            'If row has value other than 1 then make background lightgreen
            For Each cell As DataGridViewCell In row.Cells
                'Change color only in cells starting with "Δ" (Facilities)
                If Strings.Left(cell.OwningColumn.Name, 1) = "Δ" Then
                    ' AndAlso skips the comparison for non-numeric values such as empty cells.
                    If IsNumeric(cell.Value) AndAlso cell.Value <> 1 Then
                        For Each cell1 As DataGridViewCell In row.Cells
                            cell1.Style.BackColor = Color.LightGreen
                        Next
                        ' One qualifying cell is enough, so the remaining cells are not checked.
                        Exit For
                    End If
                End If
            Next
        Next
    End Sub
    Private Sub AddColorToSubjectProperties(Optional RowIndex As Integer = -1)
        ' Indices 0-2 form a green band and 3-5 a blue band; the bands alternate from one exam
        ' date to the next.
        Dim colors() As Color = {Color.DarkGreen, Color.Green, Color.LightGreen, Color.DarkBlue, Color.Blue, Color.LightBlue}

        'If rows exist, select first row of dgvSubjectProperties
        Dim minRow As Integer = 0
        Dim maxRow As Integer = dgvSubjectProperties.Rows.Count - 1
        'In case a specific Row Index is given, use this index to avoid reformatting all cells in dgvSubjectProperties
        If RowIndex <> -1 Then
            minRow = RowIndex
            maxRow = RowIndex
        End If

        Dim sort_mode As Integer = 0

        ' Only the date-and-time sort (sort_mode 2) applies colours; the other choices leave the
        ' cell styles unchanged.
        Select Case cbSubjectsSort.Text
            Case "Αλφαβητικά"
                sort_mode = 1
            Case "Ανά Ημερομηνία και Ώρα εξέτασης"
                sort_mode = 2
            Case "Ημερομηνία - Ώρα εξέτασης - Τάξη - Μάθημα"
                sort_mode = 3
            Case Else

        End Select

        'Define row and column for dgvSubjectProperties
        If sort_mode <> 0 And dgvSubjectProperties.Rows.Count > 0 Then
            If sort_mode = 2 Then
                ' The first row in the range always gets colour index 0, dark green.
                Dim row As DataGridViewRow = dgvSubjectProperties.Rows(minRow)
                Dim dateValue As Date = row.Cells("Ώρα Έναρξης").Value
                Dim date_End As Date = row.Cells("Ώρα Λήξης").Value
                Dim dateValue_Date As Date = row.Cells("Ημ. Εξέτασης").Value

                Dim index As Integer = 0
                'Format first row of dgvSubjectProperties
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.BackColor = colors(index)
                    cell.Style.ForeColor = Color.White
                Next
                'Format rest of the rows of dgvSubjectProperties
                For r As Integer = minRow + 1 To maxRow
                    row = dgvSubjectProperties.Rows(r)
                    ' Same date and start time keep the colour, and a new start time on the same
                    ' date moves to the next shade; for example, 9:00, 9:00, 11:00 on one day give
                    ' 0, 0, 1, and the next day switches to 3.
                    If dateValue_Date = row.Cells("Ημ. Εξέτασης").Value Then
                        If dateValue = row.Cells("Ώρα Έναρξης").Value Then
                            index = index 'dateValue as first cell
                        Else 'different startdate than before
                            index += 1
                            ' Shades stop at index 5, so a sixth or later start time on one date
                            ' repeats light blue.
                            If index > colors.Length - 1 Then index = colors.Length - 1 'Avoid error while changing color on the last consecutive date
                        End If
                    Else
                        ' A new date flips the band: from any blue (3-5) back to dark green 0, or
                        ' from any green (0-2) to dark blue 3.
                        If index >= 3 Then
                            index = 0
                        Else
                            index = 3
                        End If
                    End If
                    'Format every row of dgvSubjectProperties
                    For Each cell As DataGridViewCell In row.Cells
                        cell.Style.BackColor = colors(index)
                        cell.Style.ForeColor = Color.White
                    Next
                    dateValue = row.Cells("Ώρα Έναρξης").Value
                    dateValue_Date = row.Cells("Ημ. Εξέτασης").Value
                Next
            End If
        End If
    End Sub
End Class
