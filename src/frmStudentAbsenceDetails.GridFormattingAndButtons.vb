' Formats the student absence grid and handles the form's buttons. FixDgvSize sizes the fixed
' columns to their content and wraps each period column, and it runs again after every sort.
' GrayAbsenceNotRegistered goes through each grid row and collects that date's absences for the
' student whose ID is shown in lblID. It then writes a "no data" message into every empty period
' cell that has no absence record. Both methods read the "days8" setting to choose seven or eight
' periods, so the grid must have columns "1η Περ." up to that count.
Partial Public Class frmStudentAbsenceDetails
    Inherits System.Windows.Forms.Form

    Private Sub DataGridView2_Sorted(sender As Object, e As EventArgs) Handles DataGridView2.Sorted
        ' Sorting changes the row order, so column sizing and row heights are applied again to the
        ' new layout.
        FixDgvSize()
    End Sub

    Private Sub FixDgvSize()
        Dim CountPeriods As Integer

        ' A non-empty "days8" value in the first settings row means eight periods. An empty value,
        ' or no settings row at all, gives seven.
        If (From Settings In Settings_ Select Settings.Item("days8")).ElementAtOrDefault(0) <> "" Then
            CountPeriods = 8
        Else
            CountPeriods = 7
        End If

        DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

        ' These three columns size to their content, and Fill mode shares the remaining width
        ' among the other columns.
        DataGridView2.Columns("A/A").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DataGridView2.Columns("Ημέρα").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DataGridView2.Columns("Ημ/νία").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        For i = 1 To CountPeriods
            ' Wrapping lets long period text take several lines, and AutoResizeRows then makes
            ' each row tall enough to show it.
            DataGridView2.Columns(i & "η Περ.").DefaultCellStyle.WrapMode = DataGridViewTriState.True
        Next
        DataGridView2.AutoResizeRows()
    End Sub

    Private Sub GrayAbsenceNotRegistered()
        ' The student's ID (lblID), which the queries below compare with StudentID.
        Dim AM As Integer = lblID.Text

        Dim CountPeriods As Integer

        If (From Settings In Settings_ Select Settings.Item("days8")).ElementAtOrDefault(0) <> "" Then
            CountPeriods = 8
        Else
            CountPeriods = 7
        End If

        ' Finds the subjects this student has chosen by joining the student's choices to the
        ' student record.
        Dim dtT = StudentChoices_.AsEnumerable.Join(Students_.AsEnumerable, Function(StudentChoices) StudentChoices("StudentID"), Function(Students) Students("StudentID"), Function(StudentChoices, Students) New With {.StudentChoices = StudentChoices, .Students = Students}).Where(Function(StudentNames) StudentNames.Students.Item("StudentID") = AM)
        Dim StudentChoiceList = (From a In dtT Select a.StudentChoices.Item("Choice")).ToList

        ' Finds the student's class values that also appear as TmSynd in the timetable.
        Dim d = Students_.AsEnumerable.Join(TimeTable_.AsEnumerable, Function(Students) Students("Class"), Function(TimeTable) TimeTable("TmSynd"), Function(Students, TimeTable) New With {.Students = Students, .TimeTable = TimeTable}).Where(Function(StudentNames) StudentNames.Students.Item("StudentID") = AM).OrderBy(Function(a) a.Students.Item("Class"))
        Dim StudentClass = (From a In d Select a.Students.Item("Class")).Distinct.ToList

        Dim dt = From TimeTable In TimeTable_.AsEnumerable Where StudentClass.Contains(TimeTable.Item("TmSynd")) And StudentChoiceList.Contains(TimeTable.Item("Subject")) Order By TimeTable.Item("Period") Select TeacherName = TimeTable.Item("TeacherName"), Day = TimeTable.Item("Day"), Period = TimeTable.Item("Period"), TmSynd = TimeTable.Item("TmSynd"), Subject = TimeTable.Item("Subject")

        For Each r As DataGridViewRow In DataGridView2.Rows
            ' Both dates are formatted as yyyy/MM/dd before they are compared, so the time of day
            ' is ignored.
            Dim DateInGrid As String = CDate(r.Cells("Ημ/νία").Value).ToString("yyyy/MM/dd")

            Dim Aa = From Absence In Absence_ Where CDate(Absence.Item("AbDate")).ToString("yyyy/MM/dd") = DateInGrid And Absence.Item("StudentID") = AM

            Dim AbsenceGroups = From Absence In Aa Group By Absence.Item("AbDate").DayOfWeek, Teacher = Absence.Item("Teacher"), Period = Absence.Item("Period") Into Group, Count()
            Dim Absence2 = From a In AbsenceGroups, g In a.Group Select CountOfAbsenceID = a.Group.Count, Day = g.Item("AbDate"), Teacher = g.Item("Teacher"), Period = g.Item("Period")


            Dim Absence3 = (From a In Absence2 Distinct).ToList
            Dim t As New DataTable
            t.Columns.Add("CountOfAbsenceID", System.Type.GetType("System.Int32"))
            t.Columns.Add("Day", System.Type.GetType("System.String"))
            t.Columns.Add("Teacher", System.Type.GetType("System.String"))
            t.Columns.Add("Period", System.Type.GetType("System.Int32"))
            Dim NewRow As DataRow
            For Each a In Absence3
                NewRow = t.NewRow
                NewRow("CountOfAbsenceID") = a.CountOfAbsenceID
                Dim info = New System.Globalization.CultureInfo("el-Gr", True)
                ' Weekday returns 1 for Sunday, while DayNames starts with Sunday at index 0, so
                ' the index is shifted down by one.
                Dim day = Weekday(a.Day)
                NewRow("Day") = info.DateTimeFormat.DayNames(day - 1)
                NewRow("Teacher") = a.Teacher
                NewRow("Period") = a.Period
                t.Rows.Add(NewRow)
            Next

            For i = 1 To CountPeriods
                Dim sExpression As String = "Period" & "=" & i
                ' A period with no absence row gets the message only if its cell is empty, so
                ' existing content is kept.
                Dim foundRows As DataRow() = t.Select(sExpression)
                If foundRows.Count = 0 Then
                    If IsDBNull(r.Cells(i & "η Περ.").Value) OrElse IsNothing(r.Cells(i & "η Περ.").Value) Then
                        r.Cells(i & "η Περ.").Value = "ΔΕΝ ΥΠΑΡΧΟΥΝ ΣΤΟΙΧΕΙΑ"
                    End If
                End If
            Next
        Next
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdExportToExcel_Click(sender As Object, e As EventArgs) Handles cmdExportToExcel.Click
        ExportDGVtoExcel(DataGridView2)
    End Sub

    Private Sub DataGridView2_DataSourceChanged(sender As Object, e As EventArgs) Handles DataGridView2.DataSourceChanged
        sender.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
    End Sub

    Private Sub cmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        Cursor = Cursors.WaitCursor
        PrintStudentAbsenceDetails()
        Cursor = Cursors.Default
    End Sub
End Class
