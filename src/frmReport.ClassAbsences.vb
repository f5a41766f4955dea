' Builds a one-day grid in dgvWeek of the selected class's absent students, with one column per
' teaching period, and wires the buttons and controls that move the date or refresh totals.
' ShowClassAbsents collects the class's AM values and widens them to every AM that equals one of
' them or ends in it. It keeps those students with an Absence row on the date and reloads them
' sorted by name. It then fills timetable teachers in red text, overwrites them with recorded
' absences coloured by kind, and finally folds each long-AM row into its matching short-AM row.
' The remaining handlers shift dtpFrom by a week or call showTotals.
Imports System.Data.OleDb

Partial Public Class frmReport
    Inherits System.Windows.Forms.Form

    Private Sub ShowClassAbsents()
        ' The class name is read from the current cell, so nothing is shown until a cell in
        ' dgvClasses is selected.
        If IsNothing(dgvClasses.CurrentCell) Then Exit Sub
        showhidecontrols(False)
        ' Only the date parts are compared, so a differing time of day alone does not reset the
        ' picker to Selected_dt.
        If Not dtpFrom.Value.ToString("yyyy/MM/dd") = Selected_dt.ToString("yyyy/MM/dd") Then dtpFrom.Value = Selected_dt 'Είμαι σαν εκπαιδευτικός ας δουμε
        FrmLogin.DecideOrario(dtpFrom.Value)
        'ΚΛΑΣΣΙΚΟ
        Dim totalperiods As Integer = Int(FrmLogin.orario.Length / 2)
        Dim clas As String = dgvClasses.CurrentCell.Value
        Dim dat As String = dtpFrom.Value.ToString("yyyy/MM/dd")
        Dim dayName As String = GetDayNameByDate(dtpFrom.Value)
        lblClass.Text = "Εμφάνιση απουσιών τμήματος " & clas & " για τη(ν) " & dtpFrom.Value.ToString("dddd, dd/MM/yyyy")
        lblStudent.Text = ""
        Cursor = Cursors.WaitCursor
        'STUDENTCHOICES
        '-------------------------
        Dim sql As String = "SELECT AM FROM Students WHERE Class='" & Replace(clas, "'", "''") & "'"
        Dim dtam As DataTable = RunSqlAccessR(sql, -10, 0)
        Dim stam As String = String.Join(",", dtam.AsEnumerable().Select(Function(row) row("AM")).ToArray())

        ' Matches either an exact AM or one whose rightmost AM_Length characters, cast to bigint,
        ' equal a class AM. For example, if AM_Length were 4, an AM 20251234 would match the class
        ' AM 1234.
        sql = "SELECT AM FROM Students WHERE CAST(RIGHT(AM," & AM_Length & ") AS bigint) IN (" & stam & ")  OR AM IN (" & stam & ")"
        Dim dtamEq As DataTable = RunSqlAccessR(sql, -10, 0)
        Dim stamEq As String = String.Join(",", dtamEq.AsEnumerable().Select(Function(row) row("AM")).ToArray())

        ' DISTINCT is needed because the join with Absence yields one row per absence record on
        ' that date.
        sql = "SELECT DISTINCT Students.StudentID, AM, LastName AS Επώνυμο, FirstName AS Όνομα FROM Students JOIN Absence on Students.StudentID=Absence.StudentID WHERE AM IN (" & stamEq & ") AND AbDate='" & dat & "'"
        Dim dtStudents As DataTable = RunSqlAccessR(sql, -10, 0)
        Dim strStudentID As String = String.Join(",", dtStudents.AsEnumerable().Select(Function(row) row("StudentID")).ToArray())
        'Αρχικά έχω μαζέψει το μεγάλο AM που είναι οι απόντες του τμήματος μη ασχετιζόμενο με μάθημα, και τους παιδιούς με 
        'ΜΙΚΡΟ ΑΜ που είναι απόντες
        Dim arrAMEQ As Object() = dtStudents.AsEnumerable().Select(Function(row) row("AM")).ToArray()
        Dim dr As DataRow()
        ' Only rows with AM above AM_Kanenas are checked for a short-AM counterpart.
        dr = dtStudents.Select("AM>" & AM_Kanenas & "")

        For Each datar In dr
            ' When the short form of a long AM is not already among the absent students, that
            ' short-AM student's StudentID is appended. This lets the merge step further down find
            ' a row to fold the long-AM data into.
            If Not arrAMEQ.Contains(CLng(Strings.Right(datar("AM"), AM_Length))) Then
                strStudentID = strStudentID + ("," & RunSqlAccessR("SELECT StudentID FROM Students WHERE AM = " & CLng(Strings.Right(datar("AM"), AM_Length)), -10, 0).Rows(0).Item("StudentID"))
            End If
        Next
        ' When nobody is absent, dtStudents stays the empty join result, and the grid ends up with
        ' no rows.
        If strStudentID <> "" Then 'Δλδ αν υπάρχουν απόντες, βρες που είναι στο στοχείο
            sql = "SELECT DISTINCT Students.StudentID, AM, LastName AS Επώνυμο, FirstName AS Όνομα FROM Students WHERE StudentID IN (" & strStudentID & ") ORDER BY LastName, FirstName, AM"
            dtStudents = RunSqlAccessR(sql, -10, 0) ' πάρε τους απόντες για να τους εμφανίσεις πρώτα πρώτα
        End If

        ' The handler is detached while the data source and columns are rebuilt; it is invoked
        ' explicitly once the grid is complete.
        RemoveHandler dgvWeek.DataSourceChanged, AddressOf dgvWeek_DataSourceChanged
        dgvWeek.Columns.Clear()
        dgvWeek.DataSource = dtStudents
        AddHandler dgvWeek.DataSourceChanged, AddressOf dgvWeek_DataSourceChanged
        For i = 1 To totalperiods 'εισαγωγή στηλών
            ' Column name and header are the same text, such as "3η Περ.". Every later lookup
            ' rebuilds this name from a Period value, so each Period must lie between 1 and
            ' totalperiods.
            dgvWeek.Columns.Add(i & "η Περ.", i & "η Περ.")
        Next

        'PREPARE DETAILS
        RemoveHandler dgvWeek.CellValueChanged, AddressOf dgvWeek_DataSourceChanged
        Dim dtTimeTableExcuses As DataTable = Nothing
        If Not strStudentID = "" Then
            ' Gets each student's timetable for dayName, both through the student's Class and
            ' through every StudentChoices group, so all scheduled periods are covered.
            sql = "SELECT Studentid, TeacherName, Period, Subject, TimeTable.TmSynd FROM TimeTable JOIN (SELECT StudentID, Class AS TmSynd FROM Students WHERE StudentID IN (" & strStudentID & ") UNION SELECT StudentID, Choice AS TmSynd FROM StudentChoices WHERE StudentID IN (" & strStudentID & ")) AS A on a.TmSynd=TimeTable.TmSynd WHERE Day='" & dayName & "' ORDER BY Period"
            dtTimeTableExcuses = RunSqlAccessR(sql, -10, 0)
        End If
        If Not IsNothing(dtTimeTableExcuses) Then
            For Each rowExc As DataRow In dtTimeTableExcuses.Rows
                For Each rowview As DataGridViewRow In dgvWeek.Rows
                    If rowview.Cells("StudentID").Value = rowExc("StudentID") Then
                        ' Red text marks a period the student is scheduled for. The absence pass
                        ' below overwrites the text and colour where an absence exists.
                        rowview.Cells(rowExc("Period") & "η Περ.").Value = rowExc("TeacherName")
                        rowview.Cells(rowExc("Period") & "η Περ.").Style.ForeColor = Color.Red
                    End If
                Next

            Next
        End If
        Dim dtAbsence As DataTable = Nothing
        If Not strStudentID = "" Then
            ' The first half matches absences by period and by class group. The second half
            ' matches by choice group only. A.StudentID is the scheduled student, and abStudentID
            ' is the student the absence record belongs to.
            sql = "SELECT DISTINCT A.StudentID, Absence.StudentID AS abStudentID, Teacher, Absence.Period, Absence.Subject, Absence.TmSynd, Delay, ExcusePermit, Uniform, Disturb, GoneToActivity FROM Absence JOIN (SELECT Studentid, TeacherName, Period, Subject, TimeTable.TmSynd FROM [TimeTable] JOIN (SELECT StudentID, [Class] AS TmSynd FROM [Students] WHERE StudentID IN (" & strStudentID & ")) AS A on a.TmSynd=TimeTable.TmSynd ) AS A on a.Period=Absence.Period and a.TmSynd=Absence.TmSynd WHERE AbDate='" & dat & "' UNION SELECT DISTINCT A.StudentID, Absence.StudentID AS abStudentID, Teacher, Absence.Period, Absence.Subject, Absence.TmSynd, Delay, ExcusePermit, Uniform, Disturb, GoneToActivity FROM absence JOIN (SELECT Studentid, TeacherName, Period, Subject, TimeTable.TmSynd FROM [TimeTable] JOIN (SELECT StudentID, [Choice] AS TmSynd FROM [StudentChoices] WHERE StudentID IN (" & strStudentID & ")) AS A on a.TmSynd=TimeTable.TmSynd) AS A on a.TmSynd=Absence.TmSynd WHERE AbDate='" & dat & "' ORDER BY Period"
            dtAbsence = RunSqlAccessR(sql, -10, 0)
        End If
        If Not IsNothing(dtAbsence) Then
            For Each rowAbs As DataRow In dtAbsence.Rows
                For Each rowview As DataGridViewRow In dgvWeek.Rows
                    ' For the scheduled student, the teacher who recorded an absence in that
                    ' period is written in black text.
                    If rowview.Cells("StudentID").Value = rowAbs("StudentID") Then
                        rowview.Cells(rowAbs("Period") & "η Περ.").Value = rowAbs("Teacher")
                        rowview.Cells(rowAbs("Period") & "η Περ.").Style.ForeColor = Color.Black
                    End If
                Next
                ' Delay zero means an absence, coloured below; any other value is a delay and is
                ' coloured green. For an absence, the later true flags override earlier colours.
                ' For example, Disturb and ExcusePermit both true end as PaleVioletRed.
                If rowAbs("Delay") = 0 Then
                    'Απουσία διαφορά με καθυστ
                    For Each rowview As DataGridViewRow In dgvWeek.Rows
                        If rowview.Cells("StudentID").Value = rowAbs("abStudentID") Then
                            rowview.Cells(rowAbs("Period") & "η Περ.").Value = rowAbs("Teacher")
                            rowview.Cells(rowAbs("Period") & "η Περ.").Style.BackColor = Color.Red
                        End If
                    Next
                    If rowAbs("Uniform") Or rowAbs("Disturb") Then
                        'Απουσία Διαταραχή & Στολή
                        For Each rowview As DataGridViewRow In dgvWeek.Rows
                            If rowview.Cells("StudentID").Value = rowAbs("abStudentID") Then
                                rowview.Cells(rowAbs("Period") & "η Περ.").Value = rowAbs("Teacher")
                                rowview.Cells(rowAbs("Period") & "η Περ.").Style.BackColor = Color.Yellow
                            End If
                        Next
                    End If
                    If rowAbs("GoneToActivity") Then
                        'Aπουσία Εκτός προγράμματος
                        For Each rowview As DataGridViewRow In dgvWeek.Rows
                            If rowview.Cells("StudentID").Value = rowAbs("abStudentID") Then
                                rowview.Cells(rowAbs("Period") & "η Περ.").Value = rowAbs("Teacher")
                                rowview.Cells(rowAbs("Period") & "η Περ.").Style.BackColor = Color.DarkGoldenrod
                            End If
                        Next
                    End If
                    If rowAbs("ExcusePermit") Then
                        'Aπουσία με εξαίρεση Άδεια
                        For Each rowview As DataGridViewRow In dgvWeek.Rows
                            If rowview.Cells("StudentID").Value = rowAbs("abStudentID") Then
                                rowview.Cells(rowAbs("Period") & "η Περ.").Value = rowAbs("Teacher")
                                rowview.Cells(rowAbs("Period") & "η Περ.").Style.BackColor = Color.PaleVioletRed
                            End If
                        Next
                    End If
                Else
                    'Καθυστέρηση
                    For Each rowview As DataGridViewRow In dgvWeek.Rows
                        If rowview.Cells("StudentID").Value = rowAbs("abStudentID") Then
                            rowview.Cells(rowAbs("Period") & "η Περ.").Value = rowAbs("Teacher")
                            rowview.Cells(rowAbs("Period") & "η Περ.").Style.BackColor = Color.Green
                        End If
                    Next
                End If
            Next
        End If
        'Καθάρισε εγγραφές με AM με μεγάλο μήκος :-(
        Dim boFound As Boolean = False
        ' Removing a row invalidates the For Each over dgvWeek.Rows, so each removal exits both
        ' loops and restarts the scan. The loop ends when a full pass merges nothing.
        While Not boFound
            boFound = True
            For Each row As DataGridViewRow In dgvWeek.Rows
                ' A long-AM row whose short AM has no row in the grid is never matched, so it
                ' stays in the grid.
                If row.Cells("AM").Value.ToString().Length > AM_Length Then
                    'Μεγάλο μήκος λοιπόν!
                    'Βρες που τα στοιχεία
                    For Each rowxL As DataGridViewRow In dgvWeek.Rows
                        ' Looks for the row whose AM equals the rightmost AM_Length digits of the
                        ' long AM.
                        If CDbl(rowxL.Cells("AM").Value.ToString()) = CLng(Strings.Right(row.Cells("AM").Value.ToString(), AM_Length)) Then
                            For Each cell As DataGridViewCell In rowxL.Cells
                                ' Every non-Nothing cell except StudentID and AM is copied with
                                ' its colours, so the name columns also take the long-AM row's
                                ' values.
                                If Not IsNothing(row.Cells(cell.ColumnIndex).Value) And cell.OwningColumn.Name <> "StudentID" And cell.OwningColumn.Name <> "AM" Then 'Αντιγραψε τα πάντα, εκτός από StudentID και AM
                                    rowxL.Cells(cell.ColumnIndex).Value = row.Cells(cell.ColumnIndex).Value
                                    rowxL.Cells(cell.ColumnIndex).Style.ForeColor = row.Cells(cell.ColumnIndex).Style.ForeColor
                                    rowxL.Cells(cell.ColumnIndex).Style.BackColor = row.Cells(cell.ColumnIndex).Style.BackColor
                                End If
                            Next
                            dgvWeek.Rows.Remove(row)
                            boFound = False
                            Exit For
                        End If
                    Next
                    If Not boFound Then Exit For
                End If
            Next
        End While
        AddHandler dgvWeek.CellValueChanged, AddressOf dgvWeek_DataSourceChanged

        If dgvWeek.RowCount > 0 Then
            lblNoData.Visible = False
        Else
            lblNoData.Text = "Δεν υπάρχουν απόντες..."
            lblNoData.Visible = True
        End If
        ' Called directly because the DataSourceChanged handler was detached while the grid was
        ' rebuilt.
        dgvWeek_DataSourceChanged(Nothing, Nothing)
        Cursor = Cursors.Default
    End Sub

    Private Sub cmdPrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrev.Click
        ' Moves the picker back one week. cmdNext_Click below moves it forward one week the same
        ' way.
        dtpFrom.Value = dtpFrom.Value.AddDays(-7)
    End Sub


    Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        dtpFrom.Value = dtpFrom.Value.AddDays(7)
    End Sub

    Private Sub rbAbsentOrDelay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAbsent.CheckedChanged, rbDelay.CheckedChanged
        If sender.name = "rbAbsent" Or sender.name = "rbDelay" Then
            ' Switching between the two radio buttons raises CheckedChanged on both, so only the
            ' newly checked one recalculates the totals.
            If sender.checked Then
                showTotals()
            End If
        End If
    End Sub

    Private Sub dtpTotals_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpTotals.ValueChanged
        ' The wait cursor covers the totals recalculation and is reset to the default once
        ' showTotals returns.
        Cursor = Cursors.WaitCursor
        showTotals()
        Cursor = Cursors.Default
    End Sub


End Class
