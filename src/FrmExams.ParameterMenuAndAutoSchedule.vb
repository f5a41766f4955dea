' Holds two parts of the exam form: a context-menu handler that writes a picked value into the
' student-parameter grid or copies a chosen start or end hour to the selected subjects, and an
' automatic exam scheduler. The scheduler empties tblExams_TimeTable and then fills
' dtExamTimeTable, with one column per exam day and one row per slot, class by class. A subject is
' placed in a day only when none of its students already sits a subject in that day's column.
' GetAlreadyExamed reads dtExamTimeTable back on each round to leave out subjects already placed,
' and a final pass stores every filled cell with the server date moved forward by its column
' index.
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

#Region "#s30 Establishment"

#Region "#ss3 MouseClicks"

    Private Sub DgvStudentParametersContextMenu_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles dgvStudentParametersContextMenu.ItemClicked

        If TabPage6.Visible = True Then

            Dim ColInd As Integer = dgvStudentParameters.CurrentCell.ColumnIndex
            Dim RowInd As Integer = dgvStudentParameters.CurrentCell.RowIndex

            ' Only the first line of the item text is compared, so any further lines in a menu
            ' entry do not affect which case runs.
            Dim temp() As String = Split(e.ClickedItem.Text, vbNewLine)

            Select Case temp(0)

                Case "Διαγραφή"
                    dgvStudentParameters.CurrentCell.Value = ""
                    ' The column to the right of the edited cell holds a flag: 0 after a delete, 1
                    ' after a plain value is chosen.
                    dgvStudentParameters(ColInd + 1, RowInd).Value = 0

                ' The separator and the show-all entry leave the grid as it is.
                Case "-----------------"

                Case "Εμφάνιση Όλων"

                Case Else
                    If temp(0).Contains(" @ ") Then
                        ' InStr gives the 1-based start p of " @ ", so Right keeps the
                        ' Length-(p+2) characters after it: "Math @ 3" gives p=5 and 8-7=1, so "3"
                        ' is kept. The tail is stored through an Integer, so it must be numeric,
                        ' and in this branch the flag column is not changed.
                        Dim frm As Integer = InStr(temp(0), " @ ")
                        frm = Strings.Right(temp(0), temp(0).Length - (frm + 2))
                        dgvStudentParameters.CurrentCell.Value = frm
                    Else
                        dgvStudentParameters.CurrentCell.Value = temp(0)
                        dgvStudentParameters(ColInd + 1, RowInd).Value = 1
                    End If

            End Select

        End If

        ' This check is separate from the TabPage6 one, so it runs whether or not that branch ran.
        If TabPage5.Visible = True Then

            Dim temp() As String = Split(e.ClickedItem.Text, vbNewLine)

            ' The menu text is matched by its fixed prefix, and the hour is read from the end of
            ' the same text.
            Dim c As String = Strings.Left(temp(0), Len("Να οριστεί στα επιλεγμένα ως ώρα έναρξης η: "))
            If c = "Να οριστεί στα επιλεγμένα ως ώρα έναρξης η: " Then

                ' The last five characters are taken as the hour, so an entry ending in "09:30"
                ' stores "09:30".
                Dim Hr As String = Strings.Right(temp(0), 5)
                Dim arrSubjects() As String = Nothing
                ' Each selected cell adds the subject of its row, so several selected cells in one
                ' row add the same name more than once, which only repeats the same writes.
                For Each CellSel As DataGridViewCell In dgvSubjectProperties.SelectedCells
                    Dim dgvrw As DataGridViewRow = dgvSubjectProperties.Rows(CellSel.RowIndex)
                    Dim dgvSub As DataGridViewCell = dgvrw.Cells("Μάθημα")
                    If IsNothing(arrSubjects) Then
                        ReDim arrSubjects(0)
                        arrSubjects(0) = dgvSub.Value
                    Else
                        ReDim Preserve arrSubjects(arrSubjects.Length)
                        arrSubjects(arrSubjects.Length - 1) = dgvSub.Value
                    End If
                Next

                ' Every row whose subject matches gets the hour, including rows that are not
                ' selected.
                For Each Sub1 As String In arrSubjects
                    For Each dgvWorkingRow As DataGridViewRow In dgvSubjectProperties.Rows
                        If dgvWorkingRow.Cells("Μάθημα").Value = Sub1 Then
                            dgvWorkingRow.Cells("Ώρα Έναρξης").Value = Hr
                        End If
                    Next
                Next

            End If

            ' The end-hour entry follows the same steps but writes to the end-time column.
            c = Strings.Left(temp(0), Len("Να οριστεί στα επιλεγμένα ως ώρα λήξης η: "))
            If c = "Να οριστεί στα επιλεγμένα ως ώρα λήξης η: " Then

                Dim Hr As String = Strings.Right(temp(0), 5)
                Dim arrSubjects() As String = Nothing
                For Each CellSel As DataGridViewCell In dgvSubjectProperties.SelectedCells
                    Dim dgvrw As DataGridViewRow = dgvSubjectProperties.Rows(CellSel.RowIndex)
                    Dim dgvSub As DataGridViewCell = dgvrw.Cells("Μάθημα")
                    If IsNothing(arrSubjects) Then
                        ReDim arrSubjects(0)
                        arrSubjects(0) = dgvSub.Value
                    Else
                        ReDim Preserve arrSubjects(arrSubjects.Length)
                        arrSubjects(arrSubjects.Length - 1) = dgvSub.Value
                    End If
                Next

                For Each Sub1 As String In arrSubjects
                    For Each dgvWorkingRow As DataGridViewRow In dgvSubjectProperties.Rows
                        If dgvWorkingRow.Cells("Μάθημα").Value = Sub1 Then
                            dgvWorkingRow.Cells("Ώρα Λήξης").Value = Hr
                        End If
                    Next
                Next

            End If

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Collects every subject name placed in dtExamTimeTable, reading column by column, as a flat
    ''' array.
    ''' </summary>
    Private Function GetAlreadyExamed()

        Dim AlreadyExamed() As String = Nothing

        If Not IsNothing(dtExamTimeTable) Then
            For Each ColX As DataColumn In dtExamTimeTable.Columns
                For Each rowD As DataRow In dtExamTimeTable.Rows
                    If Not IsDBNull(rowD(ColX)) Then
                        If IsNothing(AlreadyExamed) Then
                            ReDim AlreadyExamed(0)
                        Else
                            ReDim Preserve AlreadyExamed(AlreadyExamed.Length)
                        End If
                        ' A cell holding several subjects joined by " | " is split so that each
                        ' piece gets its own slot.
                        If InStr(rowD(ColX), " | ") Then
                            Dim arr() As String = Split(rowD(ColX), " | ")
                            For Each element2 As String In arr
                                AlreadyExamed(AlreadyExamed.Length - 1) = element2
                                ReDim Preserve AlreadyExamed(AlreadyExamed.Length)
                            Next
                        Else
                            AlreadyExamed(AlreadyExamed.Length - 1) = rowD(ColX)
                        End If
                    End If
                Next
            Next
        End If

        ' Returns Nothing when the table is unset or holds no values, which the caller treats as
        ' nothing scheduled yet.
        Return AlreadyExamed

    End Function

    Private Sub CmdAuto_Click(sender As Object, e As EventArgs) Handles cmdAuto.Click

        Cursor = Cursors.WaitCursor

        ' The saved timetable is cleared first and its identity is reseeded to 0, so the rows
        ' added at the end are numbered from the start again.
        Dim sql As String = "DELETE FROM tblExams_TimeTable"
        RunSqlAccessR(sql, -10, 0)

        sql = "DBCC CHECKIDENT(tblExams_TimeTable, RESEED, 0);"
        RunSqlAccessR(sql, -10, 0)

        TabPage2_VisibleChanged(Nothing, Nothing)

        ' The wait cursor is set again after the tab refresh, before the long scheduling loop.
        Cursor = Cursors.WaitCursor

        ' A fresh table means that on the first round GetAlreadyExamed returns Nothing for every
        ' class.
        dtExamTimeTable = New DataTable

        ' A class is the first character of the Class field, and students whose AM is longer than
        ' AM_Length are left out.
        Dim DistinctClasses = (From st In Students_ Where st("Class") <> "" And st("AM").ToString.Length <= AM_Length Select Strings.Left(st("Class"), 1)).Distinct

        Dim MaxHours As Integer = 0
        Dim i As Integer = 0
        Dim j As Integer = 0

        ' Each class gets its own run of columns, added after those of the previous class, so two
        ' classes never share a day column.
        For Each DistClass As String In DistinctClasses

            Dim Examed As Boolean = False

            Do

                ' Each pass of this loop opens a new day column j, and i restarts at the top row.
                dtExamTimeTable.Columns.Add()

                j = dtExamTimeTable.Columns.Count - 1

                i = 0

                Dim ContinueScheduling As Boolean = True

                Do

                    Dim ExamedSubjects() As String = Nothing
                    ExamedSubjects = GetAlreadyExamed()
                    Dim AlExm As String = Join(ExamedSubjects, "','")
                    ' AlExm keeps the names as they are for GetSortedExamsUbjects, while AlExmSql
                    ' doubles single quotes for the SQL literal; with nothing placed both are
                    ' empty, which gives NOT IN ('').
                    Dim AlExmSql As String = If(IsNothing(ExamedSubjects), AlExm, Join(ExamedSubjects.Select(Function(sbj) Replace(sbj, "'", "''")).ToArray(), "','"))

                    sql = "SELECT DISTINCT(A.ExamsSubject) AS Μάθημα, LEFT(ExamsSubjectOMP,1) AS Τάξη, [Αρ. Μαθητών] FROM tblExams_Subjects AS A JOIN (SELECT ExamsSubject, COUNT(*) AS [Αρ. Μαθητών] FROM tblExams_Students GROUP BY [ExamsSubject] ) AS B ON A.ExamsSubject = B.ExamsSubject WHERE LEFT(ExamsSubjectOMP,1)='" & Replace(DistClass, "'", "''") & "'  AND A.ExamsSubject NOT IN ('" & AlExmSql & "') ORDER BY Τάξη, A.ExamsSubject"

                    Dim dtUnscheduled As DataTable

                    dtUnscheduled = RunSqlAccessR(sql, -10, 0)

                    ' When no unplaced subject is left for this class, the outer loop stops after
                    ' this column.
                    If dtUnscheduled.Rows.Count = 0 Then
                        Examed = True
                    End If

                    Dim SortedSubjectsPerClass() As String = Nothing

                    For Each rr As DataRow In dtUnscheduled.Rows

                        If IsNothing(SortedSubjectsPerClass) Then
                            ReDim SortedSubjectsPerClass(0)
                            SortedSubjectsPerClass(0) = rr("Μάθημα")
                        Else
                            ReDim Preserve SortedSubjectsPerClass(SortedSubjectsPerClass.Length)
                            SortedSubjectsPerClass(SortedSubjectsPerClass.Length - 1) = rr("Μάθημα")
                        End If
                    Next

                    ' The order in which candidates are tried comes from GetSortedExamsUbjects.
                    SortedSubjectsPerClass = GetSortedExamsUbjects(DistClass, AlExm)

                    ' Only the current day column is checked: each subject sharing a student with
                    ' a subject already in it is removed from the candidates.
                    If Not IsNothing(dtExamTimeTable) Then
                        For Each row0 As DataRow In dtExamTimeTable.Rows
                            Dim indexOfLastColumn As Integer = dtExamTimeTable.Columns.Count - 1
                            If Not IsDBNull(row0(indexOfLastColumn)) Then
                                Dim vls() As String = Split(Replace(row0(indexOfLastColumn), "'", "''"), " | ")
                                Dim strSbs As String = Join(vls, "','")
                                ' This returns every subject taken by any student of the day's
                                ' subjects, including those subjects themselves, so already placed
                                ' ones drop out too.
                                sql = "SELECT DISTINCT(ExamsSubject) AS Μάθημα FROM tblExams_Students WHERE AM IN (SELECT DISTINCT(AM) AS AM FROM tblExams_Students WHERE ExamsSubject IN ('" & strSbs & "'))"
                                dtUnscheduled = RunSqlAccessR(sql, -10, 0)
                                For Each row2 As Object In dtUnscheduled.Rows
                                    If Not IsNothing(SortedSubjectsPerClass) AndAlso SortedSubjectsPerClass.Contains(row2("Μάθημα")) Then
                                        Dim rk() As String = Nothing
                                        For Each ad As String In SortedSubjectsPerClass
                                            If ad <> row2("Μάθημα") Then
                                                If IsNothing(rk) Then
                                                    ReDim rk(0)
                                                    rk(0) = ad
                                                Else
                                                    ReDim Preserve rk(rk.Length)
                                                    rk(rk.Length - 1) = ad
                                                End If
                                            End If
                                        Next
                                        If Not IsNothing(rk) Then
                                            ReDim SortedSubjectsPerClass(rk.Length - 1)
                                            SortedSubjectsPerClass = rk
                                        Else
                                            ' Removing the last candidate leaves Nothing, and that
                                            ' ends this day below.
                                            SortedSubjectsPerClass = Nothing
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If

                    If Not IsNothing(SortedSubjectsPerClass) AndAlso SortedSubjectsPerClass.Length > 0 Then
                        ' The row count always equals MaxHours, so a row is added only when this
                        ' column goes deeper than every earlier one; for example, with columns of
                        ' 3 and then 2 subjects, the second column adds no rows.
                        If i >= MaxHours Then
                            dtExamTimeTable.Rows.Add()
                        End If
                        dtExamTimeTable.Rows(i)(j) = SortedSubjectsPerClass(0)
                        i += 1
                        MaxHours = Math.Max(MaxHours, i)
                    Else
                        ' With no candidate left, the day is closed and, unless the class is
                        ' finished, the next column is opened.
                        ContinueScheduling = False
                    End If

                Loop While ContinueScheduling

            Loop Until Examed = True

        Next

        For x As Integer = 0 To dtExamTimeTable.Columns.Count - 1
            For xx As Integer = 0 To dtExamTimeTable.Rows.Count - 1
                If Not IsDBNull(dtExamTimeTable.Rows(xx)(x)) Then
                    ' The server date is read for each cell, and column x is stored at that date
                    ' plus x days.
                    Dim wd As Date = GetDateTimeFromSQLServer()
                    AddToExamTimeTable(dtExamTimeTable.Rows(xx)(x), wd.AddDays(x), True)
                End If
            Next
        Next

        ' The subject list is reloaded once all placed exams are stored.
        LoadExamSubjects()
        Cursor = Cursors.Default

    End Sub

#End Region

End Class
