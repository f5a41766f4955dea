' Rebuilds the per-teacher totals grid dgvTotals and its one-row summary grid dgvTotalSup from
' database queries, then restores the user's sort, scroll position and current cell. LoaddgvTotals
' first records the current teacher and column and, unless it is called after a sort, the sorted
' column and direction. When Shift is not held, it rebinds the grid to the table from
' dgvTotalsPartGR, sums supervisions into dgvTotalSup, derives each teacher's available sessions
' and load ratio, and reselects the teacher before calling addColoursToDates. The Sorted and
' SelectionChanged handlers are detached around the programmatic changes and reattached
' afterwards, and the form-level Settings_, ExtraSup and selected_Teacher_for_addColoursToDates
' are read or written along the way.
Imports System.ComponentModel


Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' When LoadAfterSorting is True, the grid is taken as already bound and sorted. The rebind,
    ''' column sizing and summary rebuild are skipped, and the saved sort is neither captured nor
    ''' re-applied. Only the computed columns, colouring, scroll position and selection are
    ''' refreshed.
    ''' </summary>
    Private Sub LoaddgvTotals(Optional LoadAfterSorting As Boolean = False)
        Me.Cursor = Cursors.WaitCursor

        Dim sTeacher As String = Nothing
        If dgvTotals.CurrentRow IsNot Nothing Then
            sTeacher = dgvTotals.CurrentRow.Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Value.ToString()
        End If
        Dim sColumnName As String = Nothing
        If dgvTotals.CurrentCell IsNot Nothing Then
            sColumnName = dgvTotals.Columns(dgvTotals.CurrentCell.ColumnIndex).Name
        End If


        Dim sortedColName As String = Nothing
        Dim sortDir As ListSortDirection = ListSortDirection.Ascending

        If LoadAfterSorting = False Then

            RemoveHandler dgvTotals.Sorted, AddressOf dgvTotals_Sorted
            If dgvTotals.SortedColumn IsNot Nothing Then
                sortedColName = dgvTotals.SortedColumn.Name
                If dgvTotals.SortOrder = SortOrder.Descending Then
                    sortDir = ListSortDirection.Descending
                End If
            End If
        End If

        If My.Computer.Keyboard.ShiftKeyDown = False Then


            Dim slc As DataGridViewSelectedCellCollection = dgvTotals.SelectedCells
            Dim idex As Integer = 0
            Dim icolendx As Integer = 0
            If slc.Count > 0 Then
                idex = slc(0).RowIndex
                icolendx = slc(0).ColumnIndex


                selected_Teacher_for_addColoursToDates = slc(0).Value
                selected_Teacher_for_addColoursToDates = dgvTotals.Item("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", idex).Value
            End If


            ' The top visible row is remembered so the view can scroll back to it after rebinding.
            ' The value is -1 when no row is displayed.
            Dim rowFI As Integer = dgvTotals.FirstDisplayedScrollingRowIndex

            Dim MaxS As Integer = 15 'δηλωση αρχικης τιμης για την περιπτωση που το NoOfPapersForSup ειναι κενο
            ' Settings_ is queried only once and then cached on the form. Only the first row's
            ' NoOfPapersForSup is read.
            If IsNothing(Settings_) Then
                Settings_ = RunSqlAccessR("SELECT * FROM Settings", -10, 0)
            End If
            Dim ex = From s In Settings_ Select s!NoOfPapersForSup

            If Not IsDBNull(ex(0)) Then
                MaxS = ex(0)
            End If
            ' The date is formatted as yyyy/MM/dd and concatenated into every query below, so only
            ' exams on or after dtpStartCountDate are counted.
            Dim d0_sql_date As String = dtpStartCountDate.Value.ToString("yyyy/MM/dd")


            If LoadAfterSorting = False Then
                Dim pres = " AND AM NOT IN (SELECT AM FROM Students WHERE LEFT(Class,1)='Γ') "
                pres = ""

                If TimeTable2Use = "tblExams_TeacherTimeTable" Then
                    pres = ""
                End If
                '---------------------------------------------------------------------------
                Dim table1 As DataTable = dgvTotalsPartGR()

                RemoveHandler dgvTotals.SelectionChanged, AddressOf dgvTotals_SelectionChanged
                While dgvTotals.Columns.Count > 0
                    dgvTotals.Columns.RemoveAt(0)
                End While

                If Not table1.Columns.Contains("%") Then
                    table1.Columns.Add("%", GetType(Decimal))
                End If
                If Not table1.Columns.Contains("((Γρ./" & MaxS & ")+Ε+Α+Δ+Π+Λ)/Μέγιστο") Then
                    table1.Columns.Add("((Γρ./" & MaxS & ")+Ε+Α+Δ+Π+Λ)/Μέγιστο", GetType(String))
                End If

                dgvTotals.DataSource = table1

                ' SelectionChanged is detached while the previously selected teacher's name cell
                ' is reselected, so these programmatic changes do not trigger it. If no row
                ' matches, dgvTotalsClearSelection runs instead.
                Dim bl As Boolean = False
                dgvTotals.ClearSelection() 'Καθάρισμα επιλογής
                For Each r As DataGridViewRow In dgvTotals.Rows
                    If r.Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Value = selected_Teacher_for_addColoursToDates Then
                        r.Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Selected = True
                        bl = True
                    End If
                Next

                If bl = False Then dgvTotalsClearSelection()

                AddHandler dgvTotals.SelectionChanged, AddressOf dgvTotals_SelectionChanged
                '--------------------------------------------------------------------------------






                Dim ifixedColumnWidth As Integer = 30
                ' The width array is indexed by position and mapped to column names by the Select
                ' Case. dgvTotalSup reuses it, with index 0 applied to its "Σύνολο Επιτηρήσεων"
                ' column. Any column whose name is a key of ExtraSup is set to 30, which overrides
                ' the Select Case.
                Dim fixedColumnWidthArray() As Integer = {200, 50, 40, 30, 30, 40, 30, 30, 30, 30, 40}

                For Each dgvcol As DataGridViewColumn In dgvTotals.Columns

                    Select Case dgvcol.Name
                        Case "ΟΝΟΜΑΤΕΠΩΝΥΜΟ"
                            dgvcol.Width = fixedColumnWidthArray(0)
                        Case "Γρ."
                            dgvcol.Width = fixedColumnWidthArray(1)
                        Case "Ε"
                            dgvcol.Width = fixedColumnWidthArray(2)
                        Case "Α"
                            dgvcol.Width = fixedColumnWidthArray(3)
                        Case "Δ"
                            dgvcol.Width = fixedColumnWidthArray(4)
                        Case "Π"
                            dgvcol.Width = fixedColumnWidthArray(5)
                        Case "Λ"
                            dgvcol.Width = fixedColumnWidthArray(6)
                        Case "L"
                            dgvcol.Width = fixedColumnWidthArray(7)
                        Case "Μ"
                            dgvcol.Width = fixedColumnWidthArray(8)
                        Case "Ο"
                            dgvcol.Width = fixedColumnWidthArray(9)
                        Case "Συν."
                            dgvcol.Width = fixedColumnWidthArray(10)
                    End Select

                    If ExtraSup.ContainsKey(dgvcol.Name) Then
                        dgvcol.Width = ifixedColumnWidth
                    End If
                Next


                ' The name column is kept at least 150 pixels wide. AutoSizeMode is set to None so
                ' that the width is not recalculated.
                If dgvTotals.Columns("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Width < 150 Then
                    dgvTotals.Columns("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                    dgvTotals.Columns("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Width = 150
                End If

                'upload datagridview dgvTotalSup

                'Σύνολο Επιτηρήσεων
                Dim supervisionTotals As Integer = 0
                ' Total supervisions are the distinct date, time and room combinations for
                ' timetabled subjects that have students and a non-empty room, plus every
                ' tblExams_ExtraRooms row from the start date on. For example, 40 + 6 = 46.
                Dim sql As String = "SELECT COUNT(*) AS cnt FROM (SELECT DISTINCT [ExamDate],[StartTime],ExamRoom FROM tblExams_Students JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject = tblExams_TimeTable.ExamsSubject WHERE ExamDate>='" & d0_sql_date & "' AND ExamRoom<>'') AS SetA"
                Dim table2 As DataTable = RunSqlAccessR(sql, -10, 0)
                If table2.Rows.Count > 0 Then
                    supervisionTotals += table2.Rows(0)!cnt
                End If

                sql = "SELECT COUNT(*) AS cnt  FROM (SELECT [ExamDate],[StartTime],[ExamRoom] FROM tblExams_ExtraRooms WHERE ExamDate>='" & d0_sql_date & "') AS SetA"
                table2 = RunSqlAccessR(sql, -10, 0)
                If table2.Rows.Count > 0 Then
                    supervisionTotals += table2.Rows(0)!cnt
                End If

                ' supNew is a single-row summary holding the supervision total, the sum of Γρ. and
                ' the sum of each ExtraSup column found in table1. Compute returns DBNull when
                ' table1 has no rows, so the Γρ. sum falls back to 0.
                Dim supNew As New DataTable
                supNew.Columns.Add("Σύνολο Επιτηρήσεων", Type.GetType("System.Int32"))
                supNew.Columns.Add("Γρ.", Type.GetType("System.Int32"))

                Dim sumGr = table1.Compute("SUM([Γρ.])", "")

                supNew.Rows.Add()
                supNew.Rows(0)("Γρ.") = If(IsDBNull(sumGr), 0, sumGr)


                'create new columns and total all supervisions
                For Each dc As DataColumn In table1.Columns
                    Dim colName As String = dc.ColumnName
                    If ExtraSup.ContainsKey(colName) Then
                        Dim sum = table1.Compute("SUM(" & colName & ")", "")
                        supNew.Columns.Add(colName, Type.GetType("System.Int32"))
                        supNew.Rows(0)(colName) = sum


                    End If

                    Dim NoOfA As Integer = 0
                Next
                supNew.Rows(0)("Σύνολο Επιτηρήσεων") = supervisionTotals


                dgvTotalSup.DataSource = supNew

                For Each dgvcol As DataGridViewColumn In dgvTotalSup.Columns

                    Select Case dgvcol.Name
                        Case "Σύνολο Επιτηρήσεων"
                            dgvcol.Width = fixedColumnWidthArray(0)
                        Case "Γρ."
                            dgvcol.Width = fixedColumnWidthArray(1)
                        Case "Ε"
                            dgvcol.Width = fixedColumnWidthArray(2)
                        Case "Α"
                            dgvcol.Width = fixedColumnWidthArray(3)
                        Case "Δ"
                            dgvcol.Width = fixedColumnWidthArray(4)
                        Case "Π"
                            dgvcol.Width = fixedColumnWidthArray(5)
                        Case "Λ"
                            dgvcol.Width = fixedColumnWidthArray(6)
                        Case "L"
                            dgvcol.Width = fixedColumnWidthArray(7)
                        Case "Μ"
                            dgvcol.Width = fixedColumnWidthArray(8)
                        Case "Ο"
                            dgvcol.Width = fixedColumnWidthArray(9)
                    End Select

                    If ExtraSup.ContainsKey(dgvcol.Name) Then
                        dgvcol.Width = ifixedColumnWidth
                    End If
                Next
            End If
            ' Used teachers are coloured, and unavailable teachers are removed unless
            ' chkShowAllAvailableorNot is checked, before the per-row totals are computed.
            setColourToUsedTeachers()
            If chkShowAllAvailableorNot.Checked = False Then removeNotAvailableTeachers()


            'Σύνολα Διαθεσίμων,Ποσοστό
            Dim d0_sql As String

            ' datesCount is the number of distinct date and time sessions that have a room and
            ' students, plus the distinct 'Παγκύπριες' sessions in tblExams_ExtraRooms. This is
            ' the most sessions any teacher can be available for.
            d0_sql = "SELECT DISTINCT [ExamDate], [StartTime] FROM [tblExams_TimeTable] JOIN tblExams_Students ON tblExams_Students.ExamsSubject = tblExams_TimeTable.ExamsSubject  WHERE ExamDate>='" & d0_sql_date & "' AND ExamRoom<>''"

            Dim tbl0 As DataTable = RunSqlAccessR(d0_sql, -10, 0)
            Dim datesCount As Integer = tbl0.Rows.Count

            Dim d5_sql As String = "SELECT DISTINCT ExamDate, StartTime FROM tblExams_ExtraRooms WHERE Comment='Παγκύπριες' AND ExamDate>='" & d0_sql_date & "'"
            Dim tbl5 As DataTable = RunSqlAccessR(d5_sql, -10, 0)
            Dim CommRoom As Integer = tbl5.Rows.Count
            If CommRoom > 0 Then 'προσθήκη και των ημερομηνιων από Παγκυπριες εξετάσεις
                datesCount = datesCount + CommRoom
            End If

            ' This query lists unavailable (available=0) entries whose concatenated date and time
            ' match a session counted above. The ORDER BY has no effect on the filtering done
            ' later with Select.
            d0_sql = "SELECT [TeacherName],[ExamDate],[StartTime],[available] FROM [tblExams_AvailableTeachers] WHERE available=0 AND (
CONCAT(ExamDate,[StartTime]) IN (SELECT CONCAT([ExamDate],[StartTime]) FROM [tblExams_TimeTable] JOIN tblExams_Students ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject  WHERE ExamDate>='" & d0_sql_date & "' AND ExamRoom<>'')
OR
CONCAT(ExamDate,[StartTime]) IN (SELECT DISTINCT CONCAT([ExamDate],[StartTime]) FROM [tblExams_ExtraRooms] WHERE Comment='Παγκύπριες' AND ExamDate>='" & d0_sql_date & "')
)
ORDER BY TeacherName, ExamDate, StartTime"


            Dim tbl1 As DataTable = RunSqlAccessR(d0_sql, -10, 0)

            Dim sumAvailable As Integer = 0
            d0_sql = "SELECT [FullName], '' AS TotalAvailable, '' AS [percent] FROM [teachers]"
            Dim tbl2 As DataTable = RunSqlAccessR(d0_sql, -10, 0)



            ' For each teacher, TotalAvailable is datesCount minus that teacher's unavailable
            ' entries, and percent is that count over datesCount, rounded. For example, with
            ' datesCount 20 and 5 entries, the values are 15 and 75. Single quotes are doubled so
            ' the name is valid inside the Select filter.
            For Each dts As DataRow In tbl2.Rows
                Dim dtsCriteria As String = "TeacherName='" & Replace(dts!FullName.ToString(), "'", "''") & "'"
                Dim selected() As DataRow = tbl1.Select(dtsCriteria)
                dts!TotalAvailable = datesCount - selected.Length
                dts!percent = Math.Round((datesCount - selected.Length) / datesCount * 100)
                sumAvailable += dts!TotalAvailable
            Next


            ' checkLineBreak is total availability divided by the workload, which is supervisions
            ' plus Γρ./MaxS. For example, 600 / (46 + 210/15) = 600 / 60 = 10. A teacher with 15
            ' available then gets Ceiling(1.5) = 2 as their share. If the workload is 0, the
            ' divisor stays 1. percent is not rescaled.
            Dim checkLineBreak As Decimal = 1
            If dgvTotalSup.Item("Σύνολο Επιτηρήσεων", 0).Value + (dgvTotalSup.Item("Γρ.", 0).Value / MaxS) <> 0 Then
                checkLineBreak = sumAvailable / (dgvTotalSup.Item("Σύνολο Επιτηρήσεων", 0).Value + (dgvTotalSup.Item("Γρ.", 0).Value / MaxS))
            End If
            For Each grp As DataRow In tbl2.Rows
                grp!TotalAvailable = Math.Ceiling(grp!TotalAvailable / checkLineBreak)
            Next

            Dim rowDivider As String = "((Γρ./" & MaxS & ")+Ε+Α+Δ+Π+Λ)/Μέγιστο"
            dgvTotals.Columns(rowDivider).Width = 240

            If Not dgvTotals.Columns.Contains("Σύνολο") Then
                Dim msg As New DataGridViewTextBoxColumn With {
                    .DataPropertyName = "Σύνολο",
                    .HeaderText = "Σύνολο",
                    .Name = "Σύνολο"
                }
                dgvTotals.Columns.Add(msg)
            End If
            If Not dgvTotals.Columns.Contains("Ποσοστό") Then
                Dim kvp As New DataGridViewTextBoxColumn With {
                    .DataPropertyName = "Ποσοστό",
                    .HeaderText = "Ποσοστό",
                    .Name = "Ποσοστό"
                }
                dgvTotals.Columns.Add(kvp)
            End If
            If Not dgvTotals.Columns.Contains("Ε+Δ+Λ+Α+Γρ.+Π") Then
                Dim not2 As New DataGridViewTextBoxColumn With {
                    .DataPropertyName = "Ε+Δ+Λ+Α+Γρ.+Π",
                    .HeaderText = "Ε+Δ+Λ+Α+Γρ.+Π",
                    .Name = "Ε+Δ+Λ+Α+Γρ.+Π"
                }
                dgvTotals.Columns.Add(not2)
            End If

            ' Each row's Σύνολο and Ποσοστό are looked up by FullName in tbl2, falling back to 0
            ' for names that are not in the teachers table.
            For Each dgvr As DataGridViewRow In dgvTotals.Rows
                Dim name As String = dgvr.Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Value
                Dim criteria As String = "FullName='" & Replace(name, "'", "''") & "'"
                Dim selected() As DataRow = tbl2.Select(criteria)
                If selected.Length > 0 Then
                    dgvr.Cells("Σύνολο").Value = Val(selected(0)!TotalAvailable)
                    dgvr.Cells("Ποσοστό").Value = Val(selected(0)!percent)
                Else
                    dgvr.Cells("Σύνολο").Value = 0
                    dgvr.Cells("Ποσοστό").Value = 0

                End If
                ' The load is Ε+Δ+Λ+Α+Π plus Γρ./MaxS, and Math.Round rounds halves to even. For
                ' example, Γρ. 37.5 with MaxS 15 gives 2.5, which rounds to 2. With Ε2 Δ1 Λ0 Α1
                ' Π0, the load is 6.
                dgvr.Cells("Ε+Δ+Λ+Α+Γρ.+Π").Value = dgvr.Cells("Ε").Value + dgvr.Cells("Δ").Value + dgvr.Cells("Λ").Value + dgvr.Cells("Α").Value + Math.Round(dgvr.Cells("Γρ.").Value / MaxS) + dgvr.Cells("Π").Value

                Dim mixedComments As Integer = CountMixedComments(name)
                ' CountMixedComments(name) is subtracted from the load. For example, a load of 6
                ' with 1 mixed comment becomes 5.
                dgvr.Cells("Ε+Δ+Λ+Α+Γρ.+Π").Value = dgvr.Cells("Ε+Δ+Λ+Α+Γρ.+Π").Value - mixedComments

                ' The ratio column shows load " / " share, for example "5 / 8". The % column then
                ' holds Round(5/8*100, 2) = 62.5.
                dgvr.Cells(rowDivider).Value = dgvr.Cells("Ε+Δ+Λ+Α+Γρ.+Π").Value.ToString & " / " & dgvr.Cells("Σύνολο").Value.ToString
                ' A zero share gives 0% and avoids a division by zero.
                If dgvr.Cells("Σύνολο").Value = 0 Then
                    dgvr.Cells("%").Value = 0
                Else
                    dgvr.Cells("%").Value = Math.Round((dgvr.Cells("Ε+Δ+Λ+Α+Γρ.+Π").Value / dgvr.Cells("Σύνολο").Value) * 100, 2)
                End If
            Next

            dgvTotals.Columns("Σύνολο").Visible = False
            dgvTotals.Columns("Ποσοστό").Visible = False
            dgvTotals.Columns("Ε+Δ+Λ+Α+Γρ.+Π").Visible = False

            Dim d6 As String = "SELECT * FROM tblExams_AvailableTeachers"
            Dim table6 As DataTable = RunSqlAccessR(d6, -10, 0)
            ' If tblExams_AvailableTeachers is empty, the ratio column, the three progress bars
            ' and btAutoSup are hidden.
            If table6.Rows.Count = 0 Then
                dgvTotals.Columns(rowDivider).Visible = False
                ProgressBar1.Visible = False
                ProgressBar2.Visible = False
                ProgressBar3.Visible = False
                btAutoSup.Visible = False
            End If

            'μετακίνηση πάνω απο το τέλος του datagridview.
            'επίσης μετα απο ερευνα, φαινεται πως οι αριθμοι δηλ. χ οταν εχει επιλεγει και εχει αποεπιλεγει
            'εμφανιζονται κανονικα με τα απο θαμπο χρωμα οταν ο χρηστης μετακινηθει σε αλλη θεση και ξαναγυρισει
            ' στην προηγουμενη, γιαυτο οταν υπαρχει περιπτωση να κανει scroll πανω απο την δυνατοτητα του datagridview
            ' πρεπει να τον γυρισει στην καλυτερη δυνατη θεση ωστε να παραμενει ο αριθμος ορατος
            If rowFI <> -1 Then

                ' The saved scroll row is restored only if it still exists after the rebuild.
                If dgvTotals.RowCount > 0 And dgvTotals.RowCount > rowFI Then
                    dgvTotals.FirstDisplayedScrollingRowIndex = rowFI
                End If

                Dim bl As Boolean = False
                For Each row As DataGridViewRow In dgvTotals.Rows
                    If row.Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Value = selected_Teacher_for_addColoursToDates Then
                        row.Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Selected = False
                        ' The selection moves from the name cell to the previously selected column
                        ' index, clamped to the last column in case fewer columns now exist.
                        row.Cells(Math.Min(icolendx, dgvTotals.ColumnCount - 1)).Selected = True

                        ' If the row sits in the last visible line or below the visible area, the
                        ' grid scrolls so that this row becomes the first one displayed.
                        If row.Index + 2 > dgvTotals.FirstDisplayedScrollingRowIndex + dgvTotals.DisplayedRowCount(True) Then
                            dgvTotals.FirstDisplayedScrollingRowIndex = row.Index

                        End If

                        bl = True
                    End If
                Next

                If bl = False Then
                    dgvTotalsClearSelection()
                Else
                    Dim colHeader As String = dgvTotals.Columns(Math.Min(icolendx, dgvTotals.ColumnCount - 1)).HeaderText
                    ' The name and Συν. columns pass an empty column header to addColoursToDates.
                    ' Any other column passes its header text.
                    If colHeader = "ΟΝΟΜΑΤΕΠΩΝΥΜΟ" Or colHeader = "Συν." Then
                        addColoursToDates(selected_Teacher_for_addColoursToDates, "")

                    Else
                        addColoursToDates(selected_Teacher_for_addColoursToDates, colHeader)
                    End If

                End If
            End If
        End If
        If LoadAfterSorting = False Then


            ' The saved sort is re-applied only if its column still exists after the rebuild. The
            ' Sorted handler is reattached only after that.
            If Not String.IsNullOrEmpty(sortedColName) Then
                If dgvTotals.Columns.Contains(sortedColName) Then
                    Dim dgvc As DataGridViewColumn = dgvTotals.Columns(sortedColName)
                    dgvTotals.Sort(dgvc, sortDir)


                End If
            End If


            AddHandler dgvTotals.Sorted, AddressOf dgvTotals_Sorted
        End If

        ' The row captured at the start is found by teacher name. If it and the column are both
        ' still present, CurrentCell is set, and the SelectionChanged handler is called directly
        ' with Nothing for both arguments, so it runs for the restored cell.
        Dim rowidx As Integer = -1
        For i As Integer = 0 To dgvTotals.Rows.Count - 1
            If dgvTotals.Rows(i).Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Value.ToString() = sTeacher Then
                rowidx = i
                Exit For
            End If
        Next

        Dim colIdx As Integer = -1
        If Not String.IsNullOrEmpty(sColumnName) Then
            If dgvTotals.Columns.Contains(sColumnName) Then
                colIdx = dgvTotals.Columns(sColumnName).Index
            End If
        End If

        If rowidx >= 0 AndAlso colIdx >= 0 Then
            dgvTotals.CurrentCell = dgvTotals.Rows(rowidx).Cells(colIdx)
            dgvTotals_SelectionChanged(Nothing, Nothing)

        End If

        ' setColourToUsedTeachers runs a second time here, after any re-sort and cell restore,
        ' including when Shift skipped the rebuild.
        setColourToUsedTeachers()

        Me.Cursor = Cursors.Default
    End Sub


End Class
