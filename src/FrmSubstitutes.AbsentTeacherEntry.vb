' Records a teacher or a class as absent for the date in DateTimePicker1. One of the two fills
' loads dgvTeachers with teacher full names from Teachers_ or with class names from Students_, and
' a double-click passes the chosen value to AddTeacherClassToAbscents. That method reads the day's
' lessons from TimeTable_, lays them out one row per period and takes class and room pairs p1/r1
' to p8/r8. It checks AbscentTeachers_ and Substitutes_ for the same name and date, then inserts
' the row in the database and in AbscentTeachers_. Clicks on dgvAbscent lead to filling and
' colouring the period grid dgvP_R.
Imports System.Data.SqlClient
Imports Microsoft.Win32
Partial Public Class FrmSubstitutes
    Inherits System.Windows.Forms.Form

    Private Sub FilldgvTeachersWithTeachers()

        ' Teachers_ is copied in only while it is still Nothing; every later call reads the same
        ' in-memory table.
        If IsNothing(Teachers_) Then CopyTableTeachers_()
        Dim ds = (From Teachers In Teachers_ Select Teachers("FullName"))
        Dim Teacher = New DataTable
        Dim newrow As DataRow
        ' The grid gets one column holding only names, so the double-click handler can read the
        ' current cell as the name to record.
        Teacher.Columns.Add("Καθηγητής", Type.GetType("System.String"))
        For Each Scan In ds
            newrow = Teacher.NewRow
            newrow("Καθηγητής") = Scan
            Teacher.Rows.Add(newrow)
        Next
        dgvTeachers.DataSource = Teacher
        dgvTeachers.ClearSelection()
        dgvTeachers.AutoResizeColumns()

        FilldgvAbscent()

    End Sub

    Private Sub FilldgvTeachersWithClasses()

        If IsNothing(Students_) Then CopyTableStudents_()
        ' Empty class values are dropped and the rest deduplicated, so each class is listed once;
        ' the double-click path then treats the chosen value as a class.
        Dim ds = (From Students In Students_ Order By Students("Class") Where Students("Class") <> "" Select Students("Class")).Distinct
        Dim daClass = New DataTable
        Dim newrow As DataRow
        daClass.Columns.Add("Τμήμα", Type.GetType("System.String"))
        For Each Scan In ds
            newrow = daClass.NewRow
            newrow("Τμήμα") = Scan
            daClass.Rows.Add(newrow)
        Next
        dgvTeachers.DataSource = daClass
        dgvTeachers.ClearSelection()
        dgvTeachers.AutoResizeColumns()

        FilldgvAbscent()

    End Sub

    Private Sub AddTeacherClassToAbscents(stFullName As String, dt As DateTime)

        ' The day name is compared with the Day column of TimeTable_ in both lookups below.
        Dim DayOfWeek As String = GetDayNameByDate(dt)
        Dim insertQuery As String
        Dim M As Integer
        Dim stDte As String = dt.ToString("yyyy/MM/dd")
        Dim ThereIsRecord = (From TimeTable In TimeTable_ Where TimeTable("TeacherName") = stFullName And TimeTable("Day") = DayOfWeek Order By TimeTable("Period") Select TeacherName = TimeTable("TeacherName"), Day = TimeTable("Day"), Period = TimeTable("Period"), TmSynd = TimeTable("TmSynd"), Room = TimeTable("Room"))
        ' No timetable rows under this name for the day, so the name is looked up as the class
        ' of students and the day's lessons of that class are used instead.
        If ThereIsRecord.Count = 0 Then

            'A ΤΜΗΜΑΤΑΡΧΗΣ BLOCK
            Dim Classes = (From Students In Students_ Where Students("Class") = stFullName Select Students("Class")).Distinct.ToList
            ' This branch needs at least one student whose Class equals stFullName, because
            ' Classes(0) and StIDs(0) are read without a count check.
            Dim StIDs = (From Students In Students_ Where Students("Class") = stFullName Select Students("StudentID")).ToList
            Dim Choices = (From StudentChoices In StudentChoices_ Where StudentChoices("StudentID") = StIDs(0) Select StudentChoices("Choice")).Distinct.ToList
            ' Here TeacherName is taken from TmSynd, which equals Classes(0) and therefore
            ' stFullName, so the loop below copies the class and room for each lesson period.
            ThereIsRecord = (From TimeTable In TimeTable_ Where TimeTable("Day") = DayOfWeek And TimeTable("TmSynd") = Classes(0) Order By TimeTable("Period") Select TeacherName = TimeTable("TmSynd"), Day = TimeTable("Day"), Period = TimeTable("Period"), TmSynd = TimeTable("TmSynd"), Room = TimeTable("Room"))
            'M! ΤΜΗΜΑΤΑΡΧΗΣ BLOCK

        End If

        ' One row is made for each period from 1 to NoOfPer, in order, and rows are only edited in
        ' place afterwards, so row index i always stands for period i+1. The p/r reads below
        ' depend on this.
        Dim Abs_Tch_final As New DataTable
        Dim newrow As DataRow
        Abs_Tch_final.Columns.Add("TeacherName", Type.GetType("System.String"))
        Abs_Tch_final.Columns.Add("Day", Type.GetType("System.String"))
        Abs_Tch_final.Columns.Add("Period", Type.GetType("System.Int32"))
        Abs_Tch_final.Columns.Add("TmSynd", Type.GetType("System.String"))
        Abs_Tch_final.Columns.Add("Room", Type.GetType("System.String"))

        For M = 1 To NoOfPer
            newrow = Abs_Tch_final.NewRow
            newrow("TeacherName") = ""
            newrow("TmSynd") = ""
            newrow("Room") = ""
            newrow("Day") = DayOfWeek
            newrow("Period") = M
            Abs_Tch_final.Rows.Add(newrow)
        Next

        For Each row In ThereIsRecord
            ' Timetable periods outside 1..NoOfPer match no row and are dropped. For example, with
            ' NoOfPer = 7 a period-8 lesson never reaches p8.
            Dim Row_to_change = Abs_Tch_final.Select("Period=" & row.Period)
            If Row_to_change.Length > 0 Then
                If row.TeacherName <> stFullName Then
                    Row_to_change(0)("TeacherName") = stFullName
                    Row_to_change(0)("TmSynd") = ""
                    Row_to_change(0)("Room") = ""
                Else
                    Row_to_change(0)("TeacherName") = row.TeacherName
                    Row_to_change(0)("TmSynd") = row.TmSynd
                    Row_to_change(0)("Room") = row.Room
                End If
                Row_to_change(0)("Day") = row.Day
                Row_to_change(0)("Period") = row.Period
            End If
        Next

        Dim p1 As String
        Dim r1 As String

        Dim p2 As String
        Dim r2 As String

        Dim p3 As String
        Dim r3 As String

        Dim p4 As String
        Dim r4 As String

        Dim p5 As String
        Dim r5 As String

        Dim p6 As String
        Dim r6 As String

        Dim p7 As String
        Dim r7 As String

        Dim p8 As String
        Dim r8 As String

        ' The count is zero only when NoOfPer is below 1. In that case nothing is checked or
        ' saved, and the absent grid is not refreshed.
        If Abs_Tch_final.Rows.Count > 0 Then

            For i = 0 To Abs_Tch_final.Rows.Count - 1
                For Z = 0 To Abs_Tch_final.Columns.Count - 1
                    ' "---" cells are emptied so they are stored as a blank class or room.
                    If (Abs_Tch_final.Rows(i)(Z).ToString = "---") Then
                        Abs_Tch_final.Rows(i)(Z) = ""
                    End If
                Next
            Next

            ' p1..p7 read rows 0..6, which are periods 1..7; a period with no row gives "".
            p1 = Abs_Tch_final.Rows(0)("TmSynd")
            r1 = Abs_Tch_final.Rows(0)("Room")

            p2 = If(Abs_Tch_final.Rows.Count > 1, Abs_Tch_final.Rows(1)("TmSynd"), "")
            r2 = If(Abs_Tch_final.Rows.Count > 1, Abs_Tch_final.Rows(1)("Room"), "")

            p3 = If(Abs_Tch_final.Rows.Count > 2, Abs_Tch_final.Rows(2)("TmSynd"), "")
            r3 = If(Abs_Tch_final.Rows.Count > 2, Abs_Tch_final.Rows(2)("Room"), "")

            p4 = If(Abs_Tch_final.Rows.Count > 3, Abs_Tch_final.Rows(3)("TmSynd"), "")
            r4 = If(Abs_Tch_final.Rows.Count > 3, Abs_Tch_final.Rows(3)("Room"), "")

            p5 = If(Abs_Tch_final.Rows.Count > 4, Abs_Tch_final.Rows(4)("TmSynd"), "")
            r5 = If(Abs_Tch_final.Rows.Count > 4, Abs_Tch_final.Rows(4)("Room"), "")

            p6 = If(Abs_Tch_final.Rows.Count > 5, Abs_Tch_final.Rows(5)("TmSynd"), "")
            r6 = If(Abs_Tch_final.Rows.Count > 5, Abs_Tch_final.Rows(5)("Room"), "")

            p7 = If(Abs_Tch_final.Rows.Count > 6, Abs_Tch_final.Rows(6)("TmSynd"), "")
            r7 = If(Abs_Tch_final.Rows.Count > 6, Abs_Tch_final.Rows(6)("Room"), "")

            p8 = ""
            r8 = ""

            ' p8 and r8 stay empty unless NoOfPer is 8. With NoOfPer = 8 the table already has
            ' eight rows, so period 8 comes from row 7; the padding row is added only when exactly
            ' seven rows exist.
            If NoOfPer = 8 Then

                If Abs_Tch_final.Rows.Count < 8 And Abs_Tch_final.Rows.Count > 6 Then

                    Dim rw As DataRow
                    rw = Abs_Tch_final.NewRow
                    rw("TeacherName") = Abs_Tch_final.Rows(6)("TeacherName")
                    rw("Day") = Abs_Tch_final.Rows(6)("Day")
                    rw("Period") = 8
                    rw("TmSynd") = ""
                    rw("Room") = ""
                    Abs_Tch_final.Rows.Add(rw)

                End If

                p8 = If(Abs_Tch_final.Rows.Count > 7, Abs_Tch_final.Rows(7)("TmSynd"), "")
                r8 = If(Abs_Tch_final.Rows.Count > 7, Abs_Tch_final.Rows(7)("Room"), "")

            End If

            ' *********** Παρακάτω φτιάχνεται το "Abs_Tch_final", DataTable με τους καθηγητές που ΕΧΟΥΝ ΗΔΗ ΔΗΛΩΘΕΙ για Απουσία ή Αναπλήρωση με ημερομηνία ίδια με την ημερομηνία υπό δήλωση  *************

            Dim AbTch = (From AbscentTeachers In AbscentTeachers_ Where AbscentTeachers("AbDate") = dt.Date And AbscentTeachers("FullName") = stFullName Select FullName = AbscentTeachers("FullName"), AbDate = AbscentTeachers("AbDate"))

            ' From here the table holds the absence already recorded for this name on dt. Any row
            ' blocks the insert below.
            Abs_Tch_final = New DataTable
            Abs_Tch_final.Columns.Add("FullName", Type.GetType("System.String"))
            Abs_Tch_final.Columns.Add("AbDate", Type.GetType("System.DateTime"))

            For Each Teachers In AbTch
                newrow = Abs_Tch_final.NewRow
                newrow("FullName") = Teachers.FullName
                newrow("AbDate") = Teachers.AbDate
                Abs_Tch_final.Rows.Add(newrow)
            Next

            Dim Substitutes_final As DataTable

            ' Substitute entries of this name for dt. Any row leads to the check below.
            Dim Substitutes_tmp = (From Substitutes In Substitutes_ Where Substitutes("dte") = dt.ToString("yyyy/MM/dd") And Substitutes("FullName") = stFullName Select FullName = Substitutes("FullName"), dte = Substitutes("dte"), Period = Substitutes("Period"), SubToWho = Substitutes("SubToWho"))
            Substitutes_final = New DataTable
            Substitutes_final.Columns.Add("FullName", Type.GetType("System.String"))
            Substitutes_final.Columns.Add("dte", Type.GetType("System.DateTime"))
            Substitutes_final.Columns.Add("Period", Type.GetType("System.Int32"))
            Substitutes_final.Columns.Add("SubToWho", Type.GetType("System.String"))

            For Each Subs In Substitutes_tmp
                newrow = Substitutes_final.NewRow
                newrow("FullName") = Subs.FullName
                newrow("dte") = Subs.dte
                newrow("Period") = Subs.Period
                newrow("SubToWho") = Subs.SubToWho
                Substitutes_final.Rows.Add(newrow)
            Next

            ' Saving is on by default; only the substitute check below can turn it off.
            Dim bSaveRecord = True

            ' When auto is set this check is skipped, and the absence is saved even if the name
            ' already substitutes on that date.
            If Not auto And Substitutes_final.Rows.Count > 0 Then

                ' OrElse stops at the first true test. A name equal to Sub_ExoBD is refused
                ' without a prompt; any other name is saved only if the user answers Yes.
                If stFullName = Sub_ExoBD OrElse MsgBox("Το όνομα " & stFullName & " έχει δηλωθεί ήδη ως αναπληρωτής." & vbCrLf _
                              & "Σίγουρα θέλετε να τον/την δηλώσετε ως Απών/Απούσα;",
                              MsgBoxStyle.YesNo, "Εμπλοκή σε Αναπλήρωση/Αλλαγή") <> MsgBoxResult.Yes Then
                    bSaveRecord = False
                End If

            End If

            ' An existing absence takes priority: the duplicate message is shown and nothing is
            ' inserted, whatever bSaveRecord holds.
            If Abs_Tch_final.Rows.Count > 0 Then

                MsgBox("Το όνομα έχει δηλωθεί ήδη ως απών", , "Διπλή καταχώρηση")

            ElseIf bSaveRecord Then

                ' Esc doubles single quotes so that a name, class or room containing an apostrophe
                ' does not end the SQL string literal early.
                Dim Esc = Function(s As String) Replace(s, "'", "''")

                ' The date takes the same yyyy/MM/dd form as the in-memory row below, so both
                ' copies match.
                insertQuery = "INSERT INTO AbscentTeachers (FullName, AbDate, " &
                                                 "p1, r1, " &
                                                 "p2, r2, " &
                                                 "p3, r3, " &
                                                 "p4, r4, " &
                                                 "p5, r5, " &
                                                 "p6, r6, " &
                                                 "p7, r7, " &
                                                 "p8, r8) " &
                          "SELECT '" & Esc(stFullName) & "' ," &
                                     "'" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' ," &
                                     "'" & Esc(p1) & "' ,'" & Esc(r1) & "' ," &
                                     "'" & Esc(p2) & "' ,'" & Esc(r2) & "' ," &
                                     "'" & Esc(p3) & "' ,'" & Esc(r3) & "' ," &
                                     "'" & Esc(p4) & "' ,'" & Esc(r4) & "' ," &
                                     "'" & Esc(p5) & "' ,'" & Esc(r5) & "' ," &
                                     "'" & Esc(p6) & "' ,'" & Esc(r6) & "' ," &
                                     "'" & Esc(p7) & "' ,'" & Esc(r7) & "' ," &
                                     "'" & Esc(p8) & "' ,'" & Esc(r8) & "';"

                ' The stored date comes from DateTimePicker1, not dt. The double-click caller
                ' passes DateTimePicker1.Value, so the two agree there; any other caller must keep
                ' them equal, or the date saved differs from the date checked above.
                Abs_Tch_final = RunSqlAccessR(insertQuery, -10, 0)
                UpdateLastDateTimeSaved()

                ' The in-memory AbscentTeachers_ gets the same row, so a second double-click on
                ' this date is caught above without reloading.
                Dim row = AbscentTeachers_.NewRow
                row("FullName") = stFullName
                row("AbDate") = DateTimePicker1.Value.ToString("yyyy/MM/dd")
                row("p1") = p1
                row("r1") = r1
                row("p2") = p2
                row("r2") = r2
                row("p3") = p3
                row("r3") = r3
                row("p4") = p4
                row("r4") = r4
                row("p5") = p5
                row("r5") = r5
                row("p6") = p6
                row("r6") = r6
                row("p7") = p7
                row("r7") = r7
                row("p8") = p8
                row("r8") = r8
                AbscentTeachers_.Rows.Add(row)

            End If

            ' The absent grid is refreshed whether a row was added or the duplicate message was
            ' shown.
            FilldgvAbscent()

        End If

    End Sub

    ''' <summary>
    ''' The cell holds a teacher's full name or a class name, depending on which fill last set the
    ''' grid. Row -1 is the header, which names no one.
    ''' </summary>
    Private Sub DgvTeachers_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTeachers.CellDoubleClick

        If e.RowIndex = -1 Then Exit Sub
        ' The grid holds a single column, so the current cell carries the teacher name or class
        ' set by the last fill.
        Dim stFullName As String = dgvTeachers.CurrentCell.Value

        AddTeacherClassToAbscents(stFullName, DateTimePicker1.Value)

    End Sub

    Private Sub DgvAbscent_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvAbscent.CellClick
        ' A Nothing argument, which can come only from a direct call, is handled like a click on
        ' the header row in column 0.
        If Not IsNothing(e) Then
            dgvAbscent_Cell_SelectionChanged_Clicked(e.RowIndex, e.ColumnIndex)
        Else
            dgvAbscent_Cell_SelectionChanged_Clicked(-1, 0)
        End If
    End Sub

    Private Sub FilldgvP_RandAddColorCodes(ByVal ColumnIndex As Integer, ByVal RowIndex As Integer)

        ' Only a data row outside column 0 loads dgvP_R and colours it, and the wait cursor covers
        ' both calls. For example, (column 2, row -1) changes nothing.
        If RowIndex <> -1 And ColumnIndex <> 0 Then
            Me.Cursor = Cursors.WaitCursor
            FilldgvP_R(ColumnIndex, RowIndex)
            AddColourCodesTodgvP_R(ColumnIndex, RowIndex)
            Me.Cursor = Cursors.Default
        End If

        ' Column 0 clears both detail grids and the label on any row, so (column 0, row 3) leaves
        ' them empty.
        If ColumnIndex = 0 Then
            dgvP_R.DataSource = Nothing
            dgvDayProg.DataSource = Nothing
            lblTeacherName.Text = Nothing
        End If

    End Sub

End Class
