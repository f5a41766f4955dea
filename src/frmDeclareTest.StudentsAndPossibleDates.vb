' Two routines fill grids from the row selected in dgvClassesITeach, and both read its
' "Τμήμα/Συνδιδασκαλία" cell. One lists the students of that class. The other lists the timetable
' slots for that class and subject and repeats them for each week up to the end of June, giving
' each copy a date. Each builds a DataTable, binds it and makes every column unsortable, or clears
' the grid when nothing matches. Dates come from GetDateTimeFromSQLServer.
Option Explicit On
Imports System

Partial Public Class frmDeclareTest
    Inherits System.Windows.Forms.Form

    Private Sub ShowStudentsForSelectedClass()
        If Not IsNothing(dgvClassesITeach.CurrentRow) Then
            Dim class_ = CType(dgvClassesITeach.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value, String)
            ' The Group Join with DefaultIfEmpty acts as a left outer join, so a student matches
            ' either by home class or by any choice row equal to the selected class. Distinct
            ' collapses the repeated rows that a student with several choice rows would otherwise
            ' produce.
            Dim ResultStudents = (From Students In Students_
                                 Group Join StudentChoices In StudentChoices_
                                 On Students("StudentID") Equals StudentChoices("StudentID") Into Grouping = Group
                                 From x In Grouping.DefaultIfEmpty
                                 Where Students("Class") = class_ OrElse (x IsNot Nothing AndAlso x("Choice") = class_)
                                 Order By Students("LastName"), Students("FirstName")
                                 Select AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName"), [Class] = Students("Class")).Distinct

            Dim dt As New DataTable
            dt.Columns.Add("AM", Type.GetType("System.String"))
            dt.Columns.Add("Επίθετο", Type.GetType("System.String"))
            dt.Columns.Add("Όνομα", Type.GetType("System.String"))
            dt.Columns.Add("Τμήμα", Type.GetType("System.String"))

            For Each resultItem In ResultStudents

                Dim dr As DataRow = dt.NewRow
                ' Keeps only the last AM_Length characters of AM. A shorter AM is kept whole.
                dr("AM") = Strings.Right(resultItem.AM, AM_Length)
                dr("Επίθετο") = resultItem.LastName
                dr("Όνομα") = resultItem.FirstName
                dr("Τμήμα") = resultItem.Class
                dt.Rows.Add(dr)
            Next

            If dt.Rows.Count > 0 Then
                dgvStudents.DataSource = dt
                ' Makes the first cell current so that a row is selected after rebinding.
                dgvStudents.CurrentCell = dgvStudents.Item(0, 0) 'set same column selected
                dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
                For Each col As DataGridViewColumn In dgvStudents.Columns 'prevents sorting on click
                    col.SortMode = DataGridViewColumnSortMode.NotSortable
                Next
            Else
                dgvStudents.DataSource = Nothing
            End If
        End If
    End Sub

    Private Sub ShowPossibleDates()
        If Not IsNothing(dgvClassesITeach.CurrentRow) Then
            Dim class_ = CType(dgvClassesITeach.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value, String)
            Dim subject_ = CType(dgvClassesITeach.CurrentRow.Cells("Μάθημα").Value, String)
            ' The sort ranks each slot by how many days after the server date its day name falls.
            ' If today is Monday, Tuesday ranks 1 and Monday falls through to 7. IIf evaluates
            ' every argument, so the server date is fetched for each comparison.
            Dim ResultTimeTable = (From TimeTable In TimeTable_
                                    Where TimeTable("TmSynd") = class_ AndAlso
                                    TimeTable("Subject") = subject_
                                    Order By IIf(TimeTable("Day") = GetDayNameByDate(GetDateTimeFromSQLServer.AddDays(1)), 1,
                                    IIf(TimeTable("Day") = GetDayNameByDate(GetDateTimeFromSQLServer.AddDays(2)), 2,
                                    IIf(TimeTable("Day") = GetDayNameByDate(GetDateTimeFromSQLServer.AddDays(3)), 3,
                                    IIf(TimeTable("Day") = GetDayNameByDate(GetDateTimeFromSQLServer.AddDays(4)), 4,
                                    IIf(TimeTable("Day") = GetDayNameByDate(GetDateTimeFromSQLServer.AddDays(5)), 5,
                                    IIf(TimeTable("Day") = GetDayNameByDate(GetDateTimeFromSQLServer.AddDays(6)), 6, 7))))))
                                    Select Μέρα = TimeTable("Day"), Μάθημα = TimeTable("Subject"), Περ = TimeTable("Period"), Αίθουσα = TimeTable("Room")).Distinct

            Dim dtResults As New DataTable
            dtResults.Columns.Add("Μέρα", Type.GetType("System.String"))
            dtResults.Columns.Add("Μάθημα", Type.GetType("System.String"))
            dtResults.Columns.Add("Περ.", Type.GetType("System.String"))
            dtResults.Columns.Add("Αίθουσα", Type.GetType("System.String"))

            For Each resultItem In ResultTimeTable

                Dim dr As DataRow = dtResults.NewRow
                dr("Μέρα") = resultItem.Μέρα
                dr("Μάθημα") = resultItem.Μάθημα
                dr("Περ.") = resultItem.Περ
                dr("Αίθουσα") = resultItem.Αίθουσα
                dtResults.Rows.Add(dr)
            Next

            If dtResults.Rows.Count > 0 Then
                dtResults.Columns.Add("Ημερομηνία")
                dtResults.Columns("Ημερομηνία").SetOrdinal(0) '< desired column index
                Dim FirstDayOfNextSchoolYear, TodayDate, NextWeekFirstDay As Date
                Dim DifWeeks As Integer

                Dim ss As String = ""
                ' Finds the year of the next June within 1 to 12 months ahead. In September that
                ' is the following calendar year. In May it is the same year. In June itself it is
                ' next year, because only i = 12 lands on June.
                For i = 1 To 12
                    Dim dtDate As Date = GetDateTimeFromSQLServer()
                    dtDate = dtDate.AddMonths(i)
                    If dtDate.Month = 6 Then
                        dtDate = GetDateTimeFromSQLServer()
                        dtDate = dtDate.AddMonths(i)
                        ss = dtDate.Year
                    End If
                Next
                ' The cut-off is 30 June of that year. CDate parses the "year/6/30" string using
                ' the current culture.
                FirstDayOfNextSchoolYear = CDate(ss & "/6/30")

                ' The "w" interval counts the whole weeks from the server date to the cut-off.
                DifWeeks = CInt(DateDiff("w", GetDateTimeFromSQLServer(), FirstDayOfNextSchoolYear, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))

                Dim NumRows As Integer = dtResults.Rows.Count
                ' Indexes 0 to NumRows - 1 always point at the original rows, so each pass appends
                ' one more copy of the weekly slots. With 3 slots and 40 weeks the table ends with
                ' 123 rows.
                For k = 1 To DifWeeks
                    For i = 0 To NumRows - 1
                        dtResults.ImportRow(dtResults.Rows(i))
                    Next
                Next

                TodayDate = GetDateTimeFromSQLServer()
                Dim ij As Integer = 0
                For Each row As DataRow In dtResults.Rows

                    ' Integer division gives the row's week block. With NumRows = 3, row 7 is in
                    ' block 2, so its date is searched from 14 days after today.
                    Dim i1 As Integer = ij \ NumRows
                    Dim WeekDayNumber1 = WeekDayNumber(CType(row("Μέρα"), String))
                    NextWeekFirstDay = TodayDate.AddDays(i1 * 7)
                    ' The ToShortDateString round trip drops the time of day before NextNDay gets
                    ' the start date and the slot's weekday number.
                    Dim NextNDayOfTheWeek = NextNDay(CDate(NextWeekFirstDay.ToShortDateString), WeekDayNumber1)
                    ' The date is written with full day and month names in the current culture.
                    row("Ημερομηνία") = NextNDayOfTheWeek.ToString("dddd, dd MMMM yyyy")
                    ij += 1
                Next

                dgvAllOrAvailableDates.DataSource = dtResults
                ' The date text already names the day, and the subject is fixed by the selection,
                ' so these columns are hidden.
                dgvAllOrAvailableDates.Columns("Μέρα").Visible = False
                dgvAllOrAvailableDates.Columns("Μάθημα").Visible = False
                dgvAllOrAvailableDates.CurrentCell = dgvAllOrAvailableDates.Item(0, 0) 'set same column selected
                dgvAllOrAvailableDates.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
                For Each col As DataGridViewColumn In dgvAllOrAvailableDates.Columns 'prevents sorting on click
                    col.SortMode = DataGridViewColumnSortMode.NotSortable
                Next
            Else
                dgvAllOrAvailableDates.DataSource = Nothing
            End If
            ' This runs after both branches, including when the grid has been cleared.
            SetColoursToPossibleDates()
        End If
    End Sub

End Class
