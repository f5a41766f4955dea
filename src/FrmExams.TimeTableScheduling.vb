' Builds an exam timetable in dgvExamTimeTable, where each column is a date and each cell holds
' one subject or several joined with " | ", and keeps a one-row totals grid aligned under it.
' Adding a subject puts it on the picked date, either in a free cell, merged into cells whose
' students it covers, or in a new row, and then rebuilds the totals. The totals count the distinct
' students examined on each date and how many of them also sit an exam on the calendar day before
' or after. Student-subject pairs come from tblExams_Students through RunSqlAccessR. The
' DataTables bound to the grids are the only state these methods share.
Imports System.Globalization
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills dgvTimeTableTotals with one row whose cells match the timetable columns by name, each
    ''' reading "&lt;-P | C | N-&gt;". Example: a column sat by 12 distinct students, 3 of whom also
    ''' sit the previous column's subjects dated exactly one day earlier, with a next column two
    ''' days later, gives "&lt;-3 | 12 | 0-&gt;".
    ''' </summary>
    Private Sub CalculateTimeTableTotals()
        Dim dtExamTimeTableTotals As New DataTable
        Dim dtExamTimeTable As DataTable = dgvExamTimeTable.DataSource

        ' aParts collects one column's subjects, with combined cells split so each subject gets
        ' its own slot; quotes are doubled because the names go inside SQL string literals.
        Dim aParts() As String = Nothing
        If Not IsNothing(dtExamTimeTable) Then

            For iColumns As Integer = 0 To dtExamTimeTable.Columns.Count - 1

                Dim dcColumn As DataColumn = dtExamTimeTable.Columns(iColumns)
                aParts = Nothing
                ' Totals columns reuse the timetable's column names so the width-copying loop at
                ' the end can pair them.
                dtExamTimeTableTotals.Columns.Add(dcColumn.ColumnName, Type.GetType("System.String"))

                For Each drRow As DataRow In dtExamTimeTable.Rows
                    If Not IsDBNull(drRow(dcColumn)) Then
                        If IsNothing(aParts) Then
                            ReDim aParts(0 To 0)
                        Else
                            ReDim Preserve aParts(0 To aParts.Length)
                        End If
                        If InStr(drRow(dcColumn), " | ") Then
                            Dim aDateSubjects() As String = Split(drRow(dcColumn), " | ")
                            For Each sSubject As String In aDateSubjects
                                aParts(aParts.Length - 1) = Replace(sSubject, "'", "''")
                                ReDim Preserve aParts(0 To aParts.Length)
                            Next
                        Else
                            aParts(aParts.Length - 1) = Replace(drRow(dcColumn), "'", "''")
                        End If
                    End If
                Next

                ' Joining with "', '" inside the surrounding quotes yields an IN list such as
                ' ('A', 'B').
                Dim sParts As String = Join(aParts, "', '")
                Dim msSQL As String = "SELECT COUNT(DISTINCT AM) AS cnt FROM tblExams_Students WHERE ExamsSubject IN ('" & sParts & "')"
                ' Kept as text rather than run, so the neighbour queries can embed it as a
                ' subquery that limits their counts to this date's students.
                Dim msSQLCurrDate As String = "SELECT DISTINCT AM FROM tblExams_Students WHERE ExamsSubject IN ('" & sParts & "')"

                Dim dtStudents As DataTable = RunSqlAccessR(msSQL, -10, 0)
                Dim iCurrDateStudents As Integer = dtStudents.Rows(0)("cnt")

                Dim PreviousDates As Integer = 0
                ' The first column has no left neighbour, so PreviousDates stays 0.
                If iColumns > 0 Then
                    ' dcColumn is pointed at the previous column so the collection loop below
                    ' reads its cells; it is reset to the current column before the totals cell is
                    ' written.
                    dcColumn = dtExamTimeTable.Columns(iColumns - 1)
                    ' The last 8 characters of a "ddd dd/MM/yy" column name are its date part;
                    ' both are parsed with the shared format field under the invariant culture, so
                    ' a name that does not match it throws.
                    Dim sPreviousDateName As String = Microsoft.VisualBasic.Right(dtExamTimeTable.Columns(iColumns - 1).ColumnName, 8)
                    Dim sPreviousDateSubject As String = Microsoft.VisualBasic.Right(dtExamTimeTable.Columns(iColumns).ColumnName, 8)
                    sPreviousDateName = Date.ParseExact(sPreviousDateName, format, DateTimeFormatInfo.InvariantInfo, DateTimeStyles.None).ToString("yyyy/MM/dd")
                    sPreviousDateSubject = Date.ParseExact(sPreviousDateSubject, format, DateTimeFormatInfo.InvariantInfo, DateTimeStyles.None).ToString("yyyy/MM/dd")
                    Dim dtPrevDate As Date = CDate(sPreviousDateName)
                    dtPrevDate = dtPrevDate.AddDays(+1)
                    Dim sPrevDate As String = dtPrevDate.ToString("yyyy/MM/dd")
                    Dim dtPrevDateSub As Date = CDate(sPreviousDateSubject)
                    ' The neighbour counts only if it is exactly the previous calendar day;
                    ' adjacent columns several days apart give 0.
                    If sPrevDate = dtPrevDateSub.ToString("yyyy/MM/dd") Then
                        aParts = Nothing
                        For Each drRow As DataRow In dtExamTimeTable.Rows
                            If Not IsDBNull(drRow(dcColumn)) Then
                                If IsNothing(aParts) Then
                                    ReDim aParts(0 To 0)
                                Else
                                    ReDim Preserve aParts(0 To aParts.Length)
                                End If
                                If InStr(drRow(dcColumn), " | ") Then
                                    Dim aDateSubjects() As String = Split(drRow(dcColumn), " | ")
                                    For Each sSubject As String In aDateSubjects
                                        aParts(aParts.Length - 1) = Replace(sSubject, "'", "''")
                                        ReDim Preserve aParts(0 To aParts.Length)
                                    Next
                                Else
                                    aParts(aParts.Length - 1) = Replace(drRow(dcColumn), "'", "''")
                                End If
                            End If
                        Next

                        sParts = Join(aParts, "', '")
                        ' Counts distinct students who sit a previous-day subject and are also
                        ' among this date's students.
                        msSQL = "SELECT COUNT(DISTINCT AM) AS cnt FROM tblExams_Students WHERE ExamsSubject IN ('" & sParts & "') AND AM IN (" & msSQLCurrDate & ")"

                        dtStudents = RunSqlAccessR(msSQL, -10, 0)
                        PreviousDates = dtStudents.Rows(0)("cnt")
                    Else
                        PreviousDates = 0
                    End If
                End If

                Dim NextDates As Integer = 0
                ' Mirror of the previous-day block: the last column has no right neighbour, and
                ' the next column must be exactly one day later.
                If iColumns < dtExamTimeTable.Columns.Count - 1 Then
                    dcColumn = dtExamTimeTable.Columns(iColumns + 1)
                    Dim sNextDateName As String = Microsoft.VisualBasic.Right(dtExamTimeTable.Columns(iColumns + 1).ColumnName, 8)
                    Dim sNextDateSubject As String = Microsoft.VisualBasic.Right(dtExamTimeTable.Columns(iColumns).ColumnName, 8)
                    sNextDateName = Date.ParseExact(sNextDateName, format, DateTimeFormatInfo.InvariantInfo, DateTimeStyles.None).ToString("yyyy/MM/dd")
                    sNextDateSubject = Date.ParseExact(sNextDateSubject, format, DateTimeFormatInfo.InvariantInfo, DateTimeStyles.None).ToString("yyyy/MM/dd")
                    Dim dtNextDate As Date = CDate(sNextDateName)
                    dtNextDate = dtNextDate.AddDays(-1)
                    Dim sNextDate As String = dtNextDate.ToString("yyyy/MM/dd")
                    Dim dtNextDateSub As Date = CDate(sNextDateSubject)
                    If sNextDate = dtNextDateSub.ToString("yyyy/MM/dd") Then
                        aParts = Nothing
                        For Each drRow As DataRow In dtExamTimeTable.Rows
                            If Not IsDBNull(drRow(dcColumn)) Then
                                If IsNothing(aParts) Then
                                    ReDim aParts(0 To 0)
                                Else
                                    ReDim Preserve aParts(0 To aParts.Length)
                                End If
                                If InStr(drRow(dcColumn), " | ") Then
                                    Dim aDateSubjects() As String = Split(drRow(dcColumn), " | ")
                                    For Each sSubject As String In aDateSubjects
                                        aParts(aParts.Length - 1) = Replace(sSubject, "'", "''")
                                        ReDim Preserve aParts(0 To aParts.Length)
                                    Next
                                Else
                                    aParts(aParts.Length - 1) = Replace(drRow(dcColumn), "'", "''")
                                End If
                            End If
                        Next

                        sParts = Join(aParts, "', '")
                        msSQL = "SELECT COUNT(DISTINCT AM) AS cnt FROM tblExams_Students WHERE ExamsSubject IN ('" & sParts & "') AND AM IN (" & msSQLCurrDate & ")"

                        dtStudents = RunSqlAccessR(msSQL, -10, 0)
                        NextDates = dtStudents.Rows(0)("cnt")
                    Else
                        NextDates = 0
                    End If
                End If

                dcColumn = dtExamTimeTable.Columns(iColumns)
                ' The single totals row is created for the first column and updated in place for
                ' every later one.
                If dtExamTimeTableTotals.Rows.Count = 0 Then
                    Dim drRow As DataRow = dtExamTimeTableTotals.NewRow
                    drRow(dcColumn.ColumnName) = "<-" & PreviousDates & " | " & iCurrDateStudents & " | " & NextDates & "->"
                    dtExamTimeTableTotals.Rows.Add(drRow)
                Else
                    dtExamTimeTableTotals.Rows(0)(dcColumn.ColumnName) = "<-" & PreviousDates & " | " & iCurrDateStudents & " | " & NextDates & "->"
                End If
            Next

            dgvTimeTableTotals.DataSource = dtExamTimeTableTotals
            ' Copies each timetable column's width to the totals column of the same name so the
            ' counts sit under their dates.
            For Each totalColumn As DataGridViewColumn In dgvTimeTableTotals.Columns
                For Each timeTableColumn As DataGridViewColumn In dgvExamTimeTable.Columns
                    If totalColumn.Name = timeTableColumn.Name Then
                        totalColumn.Width = timeTableColumn.Width
                        totalColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Exit For
                    End If
                Next
            Next
        Else
            ' With no timetable bound, the totals grid is cleared.
            dgvTimeTableTotals.DataSource = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Puts Subject into the column named after dt in "ddd dd/MM/yy" form, adding the column if
    ''' absent. The scan may take an empty cell, or gather merge candidates from filled cells.
    ''' Candidates are joined with Subject into " | " cells. If neither happens, a new row is added.
    ''' The totals are optionally recomputed at the end.
    ''' </summary>
    Private Sub AddToExamTimeTable(Subject As String, dt As Date, Optional CalculateTotals As Boolean = True)
        Dim aParts() As String = Nothing
        Dim dtExamTimeTable As New DataTable
        ' With no bound table, a fresh empty one is used, so the first subject creates the first
        ' column.
        If Not IsNothing(dgvExamTimeTable.DataSource) Then dtExamTimeTable = dgvExamTimeTable.DataSource
        Dim sColumnToFind As String = dt.ToString("ddd dd/MM/yy")
        Dim bColumnFound As Boolean = False

        For Each dcColumn As DataColumn In dtExamTimeTable.Columns
            If dcColumn.ColumnName = sColumnToFind Then
                Dim bFound As Boolean = False
                For Each drRow As DataRow In dtExamTimeTable.Rows
                    ' An empty cell is taken only while no earlier row of the column has produced
                    ' a merge candidate; `And` evaluates both operands.
                    If IsDBNull(drRow(dcColumn)) And IsNothing(aParts) Then
                        drRow(dcColumn) = Subject
                        bFound = True
                        Exit For
                    Else
                        If Not IsDBNull(drRow(dcColumn)) Then
                            Dim sDate As String = drRow(dcColumn).ToString
                            ' Only the first subject of a combined cell is compared with the new
                            ' one.
                            If sDate.Contains(" | ") Then
                                Dim daParts() As String = Split(sDate, " | ")
                                sDate = daParts(0)
                            End If
                            ' Inner join of the two student sets; a count of 0 means the subjects
                            ' share no students and the cell is left alone.
                            Dim msSQLCompare As String = "SELECT COUNT(*) AS cnt FROM (SELECT AM FROM tblExams_Students WHERE ExamsSubject='" & Replace(sDate, "'", "''") & "') AS SetA JOIN (SELECT AM FROM tblExams_Students WHERE ExamsSubject='" & Replace(Subject, "'", "''") & "') AS SetB On SetA.AM=SetB.AM"
                            Dim dtCompare As DataTable = RunSqlAccessR(msSQLCompare, -10, 0)
                            If dtCompare.Rows(0)("cnt") > 0 Then
                                ' An EXCEPT count of zero means every student of the cell's first
                                ' subject also takes Subject, making the cell a candidate.
                                Dim msSQLCompareFiner As String = "SELECT COUNT(*) AS cnt FROM (SELECT AM FROM tblExams_Students WHERE ExamsSubject='" & Replace(sDate, "'", "''") & "' EXCEPT  SELECT AM FROM tblExams_Students WHERE ExamsSubject='" & Replace(Subject, "'", "''") & "') AS Set1"
                                Dim dtCompareFiner As DataTable = RunSqlAccessR(msSQLCompareFiner, -10, 0)
                                If dtCompareFiner.Rows(0)("cnt") = 0 Then
                                    ' Subject is stored first, so a joined cell starts with the
                                    ' new subject followed by each candidate's full text in row
                                    ' order, e.g. "New | Old".
                                    If IsNothing(aParts) Then
                                        ReDim aParts(0 To 0)
                                        aParts(0) = Subject
                                    End If
                                    ReDim Preserve aParts(0 To aParts.Length)
                                    aParts(aParts.Length - 1) = drRow(dcColumn)
                                End If
                            End If
                        End If
                    End If
                Next
                If Not bFound Then
                    If Not IsNothing(aParts) AndAlso aParts.Length > 1 Then
                        For Each dcColumn2 As DataColumn In dtExamTimeTable.Columns
                            If dcColumn2.ColumnName = sColumnToFind Then
                                For Each drRow As DataRow In dtExamTimeTable.Rows
                                    If Not IsDBNull(drRow(dcColumn2)) Then
                                        ' Each cell whose whole text equals a collected entry is
                                        ' overwritten with the same joined string.
                                        If aParts.Contains(drRow(dcColumn2)) Then
                                            drRow(dcColumn2) = Join(aParts, " | ")
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    Else
                        If Not IsNothing(aParts) AndAlso aParts.Length > 2 Then
                            MsgBox("Conflict", vbOKOnly, "Conflict")
                            bColumnFound = True
                            Exit For
                        End If
                        ' No free cell was taken and no candidates were found, so Subject gets a
                        ' row of its own.
                        Dim dr As DataRow = dtExamTimeTable.NewRow
                        dr.Item(sColumnToFind) = Subject
                        dtExamTimeTable.Rows.Add(dr)
                    End If
                End If
                ' Marks the date column as handled so the block below does not add it again.
                bColumnFound = True
            End If
        Next

        If Not bColumnFound Then
            dtExamTimeTable.Columns.Add(sColumnToFind, Type.GetType("System.String"))
            ' A newly added column is empty in every row, so row 0 can be reused instead of adding
            ' a row.
            If dtExamTimeTable.Rows.Count > 0 Then
                dtExamTimeTable.Rows(0)(sColumnToFind) = Subject
            Else
                Dim dr As DataRow = dtExamTimeTable.NewRow
                dr.Item(sColumnToFind) = Subject
                dtExamTimeTable.Rows.Add(dr)
            End If
        End If

        ' Mono's grid shows no column added to its bound table, so the table is bound anew.
        dgvExamTimeTable.DataSource = Nothing
        dgvExamTimeTable.DataSource = dtExamTimeTable
        dgvExamTimeTable.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        ' Click sorting is turned off on every timetable column.
        For Each dcColumn As DataGridViewColumn In dgvExamTimeTable.Columns
            dcColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ' Passing False skips the totals queries; the double-click handler passes True.
        If CalculateTotals Then
            CalculateTimeTableTotals()
        End If
    End Sub

    ''' <summary>
    ''' Column 0 of the double-clicked row supplies the subject for the date in dtExamDate; header
    ''' clicks (row -1) add nothing but the list still reloads.
    ''' </summary>
    Private Sub DgvExamSubjects_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvExamSubjects.CellDoubleClick
        Cursor = Cursors.WaitCursor
        If e.RowIndex <> -1 Then
            AddToExamTimeTable(dgvExamSubjects.Item(0, e.RowIndex).Value, dtExamDate.Value, True)
        End If
        LoadExamSubjects()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns a flat array of every subject in every timetable cell, combined cells split, or
    ''' Nothing when no table is bound or all cells are empty. The return type is untyped (Object),
    ''' and quotes are not doubled here, unlike the totals code.
    ''' </summary>
    Private Function GetOtherDatesExamed()
        Dim aParts() As String = Nothing
        Dim dtExamTimeTable As DataTable = dgvExamTimeTable.DataSource
        If Not IsNothing(dtExamTimeTable) Then
            For Each dcColumn As DataColumn In dtExamTimeTable.Columns
                For Each drRow As DataRow In dtExamTimeTable.Rows
                    If Not IsDBNull(drRow(dcColumn)) Then
                        If IsNothing(aParts) Then
                            ReDim aParts(0 To 0)
                        Else
                            ReDim Preserve aParts(0 To aParts.Length)
                        End If
                        If InStr(drRow(dcColumn), " | ") Then
                            Dim aDateSubjects() As String = Split(drRow(dcColumn), " | ")
                            For Each sSubject As String In aDateSubjects
                                aParts(aParts.Length - 1) = sSubject
                                ReDim Preserve aParts(0 To aParts.Length)
                            Next
                        Else
                            aParts(aParts.Length - 1) = drRow(dcColumn)
                        End If
                    End If
                Next
            Next
        End If
        Return aParts
    End Function

    ''' <summary>
    ''' Narrows the subject list for the picked date: for each filled cell in that date's column,
    ''' every subject sat by any student of the cell's subjects is removed from a copy of
    ''' dgvExamSubjects' table. What remains shares no students with that day's exams. Rows are
    ''' removed from the copy while the original's rows are enumerated, so neither loop's collection
    ''' changes under it.
    ''' </summary>
    Private Sub DgvExamSubjectsRowsRemove()
        Dim dtExamTimeTable As DataTable = dgvExamTimeTable.DataSource
        Dim sColumnName As String = dtExamDate.Value.ToString("ddd dd/MM/yy")

        Dim dtExamSubjects As DataTable = dgvExamSubjects.DataSource
        Dim dtExamSubjectsNew As DataTable = dtExamSubjects.Copy

        ' When there is no timetable or no column for the date, the subject list is left as is,
        ' but totals are still recomputed.
        If Not IsNothing(dtExamTimeTable) AndAlso dtExamTimeTable.Columns.Contains(sColumnName) Then
            For Each drExamTimeTable As DataRow In dtExamTimeTable.Rows
                If Not IsDBNull(drExamTimeTable(sColumnName)) Then
                    Dim aSubjectsOfInterest() As String = Split(Replace(drExamTimeTable(sColumnName), "'", "''"), " | ")
                    Dim sSubjectsOfInterest As String = Join(aSubjectsOfInterest, "','")
                    ' The subquery picks the students of the cell's subjects; the outer query
                    ' lists all their subjects, which includes the cell's own.
                    Dim msSQL As String = "SELECT DISTINCT(ExamsSubject) AS Μάθημα FROM tblExams_Students WHERE AM IN (SELECT DISTINCT(AM) AS AM FROM tblExams_Students WHERE ExamsSubject IN ('" & sSubjectsOfInterest & "'))"
                    Dim dtAllTogetherExamed As DataTable = RunSqlAccessR(msSQL, -10, 0)

                    For Each drAllTogetherExamed In dtAllTogetherExamed.Rows
                        For Each drExamSubject As DataRow In dtExamSubjects.Rows
                            If drExamSubject.Item("Μάθημα") = drAllTogetherExamed("Μάθημα") Then
                                ' DataTable.Select filters need quotes doubled as well; only the
                                ' first matching row is removed each time.
                                Dim drFoundRow() As DataRow = dtExamSubjectsNew.Select("Μάθημα ='" & Replace(drAllTogetherExamed("Μάθημα"), "'", "''") & "'")
                                If drFoundRow.Length > 0 Then
                                    dtExamSubjectsNew.Rows.Remove(drFoundRow.FirstOrDefault)
                                End If
                            End If
                        Next
                    Next
                End If
            Next
            dgvExamSubjects.DataSource = dtExamSubjectsNew
        End If
        CalculateTimeTableTotals()
    End Sub

    ''' <summary>
    ''' Changing cbTaxi reloads the subject list under a wait cursor.
    ''' </summary>
    Private Sub CbTaxi_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTaxi.SelectedIndexChanged
        Cursor = Cursors.WaitCursor
        LoadExamSubjects()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Picking another exam date reloads the subject list under a wait cursor.
    ''' </summary>
    Private Sub DtExamDate_ValueChanged(sender As Object, e As EventArgs) Handles dtExamDate.ValueChanged
        Cursor = Cursors.WaitCursor
        LoadExamSubjects()
        Cursor = Cursors.Default
    End Sub
End Class
