' Builds the week grid for the student selected in dgvStudents, with one row per period and cells
' addressed by weekday-and-date column names. It starts from the timetable of the student's
' classes and choice groups. Slots that appear in the timetable of a linked record (one whose
' longer AM ends in the same digits) replace the matching slots. Grouped teacher absences of the
' week are then merged in, so a cell can show the absent teacher instead of the timetabled one.
' Declared tests fetched by SQL are marked in bold underline, and the student's own absences
' recolour their cells by delay, permit, uniform, disturbance and activity flags. All steps read
' the shared tables in mdCopyTablesToPublicVar and write into one DataTable, which must be bound
' to dgvWeek before any cell can be styled.
Imports System.Globalization

Partial Public Class frmOffence_Assign

    ''' <summary>
    ''' Rebuilds dgvWeek from scratch on each call and does nothing while the grid is disabled. A
    ''' failure inside the Try is shown in a message box and stops the drawing at that point. The
    ''' column and selection steps after the Try still run on whatever has been bound.
    ''' </summary>
    Private Sub ShowWeek()

        If dgvWeek.Enabled Then

            ' Every lookup below keys on this AM, either on the whole number or on its last
            ' AM_Length digits.
            Dim StudentAM As Integer
            ' The filters of the queries below. A record whose AM is longer than AM_Length belongs
            ' to the student whose AM is its last AM_Length digits. Absences count only in the shown
            ' week, dtpFrom to dtpTo.
            Dim IsStudentCheck = Function(StudentChoices As DataRow, Students As DataRow, AM As Object) CBool(Students("AM") = AM)
            ' Compares the last AM_Length characters of each stored AM with the whole given AM.
            ' With AM_Length 4 and AM 2345, the stored AMs 2345 and 12345 both match. Given 12345,
            ' nothing matches, because all five digits are compared.
            Dim IsStudentCheck2 = Function(Students As DataRow, AM As Object) CBool(Strings.Right(Students("AM"), AM_Length) = AM)
            ' Trims both sides to their last AM_Length characters. With AM_Length 4, the input
            ' 12345 matches 2345, 12345 and 92345 alike.
            Dim IsStudentCheck3 = Function(Students As DataRow, AM As Object) CBool(Strings.Right(Students("AM"), AM_Length) = Strings.Right(AM, AM_Length))
            ' Alias of the whole-AM check, used when the lookups are repeated for each linked
            ' record.
            Dim IsStudentCheck4 = IsStudentCheck
            ' Same as the trimmed check, but keeps only the longer records. For a selected 2345 it
            ' yields 12345, not 2345 itself.
            Dim IsStudentCheck5 = Function(Students As DataRow, AM As Object) Students("AM").ToString.Length > AM_Length AndAlso IsStudentCheck3(Students, AM)
            ' Filters the student-timetable join by the whole AM; the timetable row takes part
            ' only through the join key.
            Dim IsHourCheck = Function(Students As DataRow, TimeTable As DataRow, AM As Object) CBool(Students("AM") = AM)
            Dim IsHourCheck2 = IsHourCheck
            ' A row belongs to the student when its TmSynd names one of the student's choice
            ' groups or one of the student's classes.
            Dim IsTimeTableCheck = Function(TimeTable As DataRow, Choices As List(Of Object), Classes As List(Of Object)) Choices.Contains(TimeTable("TmSynd")) OrElse Classes.Contains(TimeTable("TmSynd"))
            Dim IsTimeTableCheck2 = IsTimeTableCheck
            ' Compares dates only, so an absence at any hour on dtpTo's day still falls inside the
            ' week.
            Dim IsInWeek = Function(Absence As DataRow) CDate(Absence("AbDate")).Date >= dtpFrom.Value.Date AndAlso CDate(Absence("AbDate")).Date <= dtpTo.Value.Date
            ' Reuses the timetable test on absence rows, so an Absence row needs a TmSynd column
            ' holding the same kind of group or class names.
            Dim IsAbsenceCheck = Function(Absence As DataRow, Choices As List(Of Object), Classes As List(Of Object)) IsInWeek(Absence) AndAlso IsTimeTableCheck(Absence, Choices, Classes)
            ' Week absences recorded against one given class, whichever students they belong to.
            Dim IsAbsenceCheck2 = Function(Absence As DataRow, ClassName As Object) IsInWeek(Absence) AndAlso CBool(Absence("TmSynd") = ClassName)
            ' Matches absences of any student whose AM is in the list. It applies no week filter,
            ' so the date chain further down is what limits the drawn cells to the shown week.
            Dim IsAbsenceCheck3 = Function(Absence As DataRow, Students As DataRow, AMs As List(Of Object)) AMs.Contains(Students("AM"))
            ' A declared test belongs in a cell when its date falls on the cell's weekday name and
            ' its tstPeriod, counted from 1, equals the zero-based row index plus one.
            Dim IsTestCheck = Function(Test As DataRow, DayName As String, PeriodIndex As Integer) CBool(GetDayNameByDate(CDate(Test("tstTestDate"))) = DayName AndAlso Test("tstPeriod") = PeriodIndex + 1)

            ' Drops the old columns and binding, so the grid takes its columns from the table that
            ' GetTable returns.
            dgvWeek.Columns.Clear()
            Cursor = Cursors.WaitCursor
            dgvWeek.DataSource = Nothing
            ' The cell writes below address this table by names of the form weekday - dd/MM/yyyy
            ' and by row index period minus one, so it needs those columns.
            Dim table = GetTable()

            'Περνάμε στο πίνακα την γραμμή πληκτρολόγησης με την ώρα που δεν είναι σύμφωνα με το πρόγραμμα 
            Dim PeriodCount = If(mdCopyTablesToPublicVar.Settings_.AsEnumerable.Select(Function(Settings) Settings("days8")).ElementAtOrDefault(0) <> "", 8, 7)
            ' One empty row per period, with period p written to row p - 1 throughout. A period
            ' above PeriodCount fails the row lookup and ends the drawing in the Catch.
            For row = 1 To PeriodCount

                table.Rows.Add()

            Next

            Try
                ' Without a selected student, the grid stays unbound and shows no columns.
                If Not IsNothing(dgvStudents.CurrentRow) Then

                    Dim StudentChoicesList As List(Of Object)
                    Dim StudentClasses As List(Of Object)
                    Dim StudentsAM As List(Of Object)

                    ' CInt throws on an empty or non-numeric AM cell, and the Catch reports it.
                    StudentAM = CInt(dgvStudents.CurrentRow.Cells("AM").Value)

                    ' Each shared table is copied on first use only; the queries below read them
                    ' through mdCopyTablesToPublicVar.
                    If IsNothing(StudentChoices_) Then CopyTableStudentChoices_()
                    If IsNothing(Students_) Then CopyTableStudents_()
                    If IsNothing(TimeTable_) Then CopyTableTimeTable_()
                    If IsNothing(Absence_) Then CopyTableAbsence_()

                    ' The choice groups of the record whose AM equals the selected AM exactly.
                    StudentChoicesList = (From StudentChoices In mdCopyTablesToPublicVar.StudentChoices_.AsEnumerable()
                                          Join Students In mdCopyTablesToPublicVar.Students_.AsEnumerable()
                                          On StudentChoices("StudentID") Equals Students("StudentID")
                                          Where IsStudentCheck(StudentChoices, Students, StudentAM)
                                          Select StudentChoices("Choice")).ToList

                    ' The student's classes, kept only where the timetable has at least one row
                    ' for that class; Distinct removes the repeats the join produces, one per
                    ' timetable row.
                    StudentClasses = (From Students In mdCopyTablesToPublicVar.Students_.AsEnumerable
                                      Join TimeTable In mdCopyTablesToPublicVar.TimeTable_.AsEnumerable
                                      On Students("Class") Equals TimeTable("TmSynd")
                                      Where IsHourCheck(Students, TimeTable, StudentAM)
                                      Order By Students("Class") Ascending
                                      Select Students("Class")).Distinct.ToList

                    ' Deferred query; it is run when the loop below copies its rows into
                    ' CreateClassProgram.
                    Dim format = From TimeTable In mdCopyTablesToPublicVar.TimeTable_.AsEnumerable
                                 Where IsTimeTableCheck(TimeTable, StudentChoicesList, StudentClasses)
                                 Order By TimeTable("Period") Ascending
                                 Select New With {.TeacherName = TimeTable("TeacherName"), .Day = TimeTable("Day"), .Period = TimeTable("Period"), .TmSynd = TimeTable("TmSynd"), .Subject = TimeTable("Subject")}

                    'Create new table to pass in STUDENTS the informations and the CLASS PROGRAM
                    'Δημιουργούμε νέο πίνακα για να περάσουμε στους ΜΑΘΗΤΕΣ τις πληροφορίες και το ΠΡΟΓΡΑΜΜΑ ΤΩΝ ΤΑΞΕΩΝ
                    Dim CreateClassProgram As New DataTable

                    CreateClassProgram.Columns.Add("TeacherName", Type.GetType("System.String"))
                    CreateClassProgram.Columns.Add("Day", Type.GetType("System.String"))
                    ' Period is Int32 here, as in the absence table, because the group join below
                    ' compares boxed values. Copying into this typed column turns whatever numeric
                    ' type the source holds into Int32.
                    CreateClassProgram.Columns.Add("Period", Type.GetType("System.Int32"))
                    CreateClassProgram.Columns.Add("TmSynd", Type.GetType("System.String"))
                    CreateClassProgram.Columns.Add("Subject", Type.GetType("System.String"))

                    ' Every matching timetable slot is copied, so two rows for the same day and
                    ' period both reach the grid and the later one wins the cell.
                    For Each CreateClassProgramClass In format

                        Dim newrow = CreateClassProgram.NewRow()
                        newrow("TeacherName") = CreateClassProgramClass.TeacherName
                        newrow("Day") = CreateClassProgramClass.Day
                        newrow("Period") = CreateClassProgramClass.Period
                        newrow("TmSynd") = CreateClassProgramClass.TmSynd
                        newrow("Subject") = CreateClassProgramClass.Subject
                        CreateClassProgram.Rows.Add(newrow)

                    Next

                    ' Every record whose AM ends in the selected AM, e.g. 2345 and 12345 for a
                    ' selected 2345 with AM_Length 4.
                    StudentsAM = (From Students In mdCopyTablesToPublicVar.Students_.AsEnumerable
                                  Where IsStudentCheck2(Students, StudentAM)
                                  Select Students("AM")).ToList

                    ' A selected AM longer than AM_Length is first cut to its last digits.
                    ' Selecting 12345 then also finds 2345 and any other AM ending in 2345.
                    If StudentAM.ToString.Length > AM_Length Then

                        StudentsAM = (From Students In mdCopyTablesToPublicVar.Students_.AsEnumerable
                                      Where IsStudentCheck3(Students, StudentAM)
                                      Select Students("AM")).ToList

                    End If

                    ' Day and period of each slot taken over from a linked record. Index 0 holds
                    ' the period, index 1 the day, and Field counts the filled entries.
                    Dim WhenTeacherTookPresence(,) As String = Nothing
                    ' Stays 0 when no slot is overridden, which makes the absence filter below
                    ' skip its lookup loop.
                    Dim Field As Integer = 0

                    '-----Start to add periods with student's class---
                    If StudentsAM.Count > 1 Then
                        For index As Integer = 0 To StudentsAM.Count - 1
                            ' Only the longer records contribute their timetable to the overlay.
                            If StudentsAM(index).ToString.Length > AM_Length Then
                                Dim ChoicesOfStudent As List(Of Object)
                                Dim ClassesOfStudent As List(Of Object)

                                ' The same choice and class lookups as for the selected student,
                                ' repeated for this linked AM.
                                ChoicesOfStudent = (From StudentChoices In mdCopyTablesToPublicVar.StudentChoices_.AsEnumerable()
                                                    Join Students In mdCopyTablesToPublicVar.Students_.AsEnumerable()
                                                    On StudentChoices("StudentID") Equals Students("StudentID")
                                                    Where IsStudentCheck4(StudentChoices, Students, StudentsAM(index))
                                                    Select StudentChoices("Choice")).ToList

                                ClassesOfStudent = (From Students In mdCopyTablesToPublicVar.Students_.AsEnumerable
                                                    Join TimeTable In mdCopyTablesToPublicVar.TimeTable_.AsEnumerable
                                                    On Students("Class") Equals TimeTable("TmSynd")
                                                    Where IsHourCheck2(Students, TimeTable, StudentsAM(index))
                                                    Order By Students("Class") Ascending
                                                    Select Students("Class")).Distinct.ToList

                                ' Timetable slots of the linked record, ordered by period like the
                                ' base program.
                                Dim format2 = From TimeTable In mdCopyTablesToPublicVar.TimeTable_.AsEnumerable
                                              Where IsTimeTableCheck2(TimeTable, ChoicesOfStudent, ClassesOfStudent)
                                              Order By TimeTable("Period") Ascending
                                              Select New With {.TeacherName = TimeTable("TeacherName"), .Day = TimeTable("Day"), .Period = TimeTable("Period"), .TmSynd = TimeTable("TmSynd"), .Subject = TimeTable("Subject")}

                                ' Slots of the linked record overwrite base slots with the same
                                ' day and period. Linked slots with no base counterpart are not
                                ' added.
                                For Each newrow In format2

                                    For Each row As DataRow In CreateClassProgram.Rows
                                        ' Both conditions are evaluated because And does not
                                        ' short-circuit. Day must be written the same way in both
                                        ' timetables for the slot to match.
                                        If row("Period") = newrow.Period And row("Day") = newrow.Day Then
                                            row("TeacherName") = newrow.TeacherName
                                            row("Subject") = newrow.Subject
                                            row("TmSynd") = newrow.TmSynd

                                            ' ReDim Preserve may grow only the last dimension,
                                            ' which is why the array is two entries by Field
                                            ' columns.
                                            ReDim Preserve WhenTeacherTookPresence(1, Field)
                                            WhenTeacherTookPresence(0, Field) = newrow.Period
                                            WhenTeacherTookPresence(1, Field) = newrow.Day
                                            ' A slot matched by several base rows is recorded once
                                            ' per match; the lookup below only asks whether any
                                            ' entry matches.
                                            Field = Field + 1

                                        End If
                                    Next

                                Next

                            End If
                        Next
                    End If

                    '------END of Search TimeTable to create-assign Class Program with Teachers that Substitute ---

                    Dim IncrementAbsenceID = (From Absence In mdCopyTablesToPublicVar.Absence_.AsEnumerable
                                              Where IsAbsenceCheck(Absence, StudentChoicesList, StudentClasses)
                                              Group By DayOfWeek = Absence("AbDate").DayOfWeek,
                                                  Teacher = Absence("Teacher"),
                                                  Period = Absence("Period") Into Group, Count()
                                              From AbsenceRow In Group
                                              Select New With {.CountOfAbsenceID = Group.Count,
                                                  .Day = AbsenceRow("AbDate"),
                                                  .Teacher = AbsenceRow("Teacher"),
                                                  .Period = AbsenceRow("Period"),
                                                  .TmSynd = AbsenceRow("TmSynd"),
                                                  .Subject = AbsenceRow("Subject")}).Distinct.ToList

                    'Creating new Table to Pass all the Students of each with their absence
                    'Δημιουργία Νέου Πίνακα για Περάσουμε όλους τους μαθητές του με τα αντίστοιχα άτομα τους.
                    Dim CreateAbsenceTable As New DataTable

                    ' Each absence row carries CountOfAbsenceID, the number of week absence
                    ' records with its weekday, teacher and period. Three records on a Tuesday
                    ' period 2 by one teacher each carry 3.
                    CreateAbsenceTable.Columns.Add("CountOfAbsenceID", Type.GetType("System.Int32"))
                    CreateAbsenceTable.Columns.Add("Day", Type.GetType("System.String"))
                    CreateAbsenceTable.Columns.Add("Teacher", Type.GetType("System.String"))
                    CreateAbsenceTable.Columns.Add("Period", Type.GetType("System.Int32"))
                    CreateAbsenceTable.Columns.Add("TmSynd", Type.GetType("System.String"))
                    CreateAbsenceTable.Columns.Add("Subject", Type.GetType("System.String"))

                    ' Absences in slots already taken over by a linked timetable are left out, so
                    ' those cells keep the linked teacher.
                    For Each IncrementAbsenceCounterPlusOne1 In IncrementAbsenceID

                        ' Stays True unless a recorded overlay slot matches this absence's period
                        ' and weekday name.
                        Dim IncrementAbsenceCounter = True
                        Dim DayName As String = GetDayNameByDate(IncrementAbsenceCounterPlusOne1.Day)

                        For i = 0 To Field - 1

                            ' A match needs both the period and the day name; the array holds them
                            ' as strings.
                            If WhenTeacherTookPresence(0, i) = IncrementAbsenceCounterPlusOne1.Period And WhenTeacherTookPresence(1, i) = DayName Then
                                IncrementAbsenceCounter = False
                                Exit For
                            End If

                        Next

                        If IncrementAbsenceCounter = True Then

                            Dim newrow = CreateAbsenceTable.NewRow()
                            newrow("CountOfAbsenceID") = IncrementAbsenceCounterPlusOne1.CountOfAbsenceID
                            ' Greek day names, so the Day value can meet the timetable's Day in
                            ' the join and the weekday names used for the column headers.
                            Dim culture_ As New CultureInfo("el-Gr", True) 'Initial class with ελληνική υποστήριξη
                            ' Weekday with Sunday first returns 1 for Sunday, and DayNames also
                            ' starts at Sunday. A Wednesday gives 4 and reads DayNames(3).
                            Dim weekdayIndex = Weekday(IncrementAbsenceCounterPlusOne1.Day, FirstDayOfWeek.Sunday)
                            newrow("Day") = culture_.DateTimeFormat.DayNames(weekdayIndex - 1)
                            'Επέστρεφε στο Customizing DatagridView τον συγκεκριμένο εκπαιδευτικό που έλειπε. Εισάγαμε έτσι την απουσία.
                            'Returns to Customizing DatagridView the teacher who was missing. We insert the absence.
                            newrow("Teacher") = IncrementAbsenceCounterPlusOne1.Teacher
                            newrow("Period") = IncrementAbsenceCounterPlusOne1.Period
                            newrow("TmSynd") = IncrementAbsenceCounterPlusOne1.TmSynd
                            newrow("Subject") = IncrementAbsenceCounterPlusOne1.Subject
                            CreateAbsenceTable.Rows.Add(newrow)

                        End If

                    Next

                    'Ενώνει από τους Μαθητές μόνο την πληροφορία ΤΑΞΗ και μαζεύει τις πληροφορίες μαθητών που συμμετέχουν στη συγκεκριμένη Τάξη.
                    Dim contentClass As List(Of Object)

                    ' Classes of the longer records whose last AM_Length digits match the selected
                    ' AM. The week absences of these classes are added as well.
                    contentClass = (From Students In mdCopyTablesToPublicVar.Students_.AsEnumerable()
                                    Where IsStudentCheck5(Students, StudentAM)
                                    Select Students("Class")).ToList

                    ' With no such record, no class absences are added.
                    If contentClass.Count > 0 Then
                        For LoopCountClasses As Integer = 0 To contentClass.Count - 1

                            ' Grouped like the main absence query, but for one class. These rows
                            ' are not checked against the overlay slots.
                            Dim format3 = (From Absence In mdCopyTablesToPublicVar.Absence_.AsEnumerable
                                           Where IsAbsenceCheck2(Absence, contentClass(LoopCountClasses))
                                           Group By DayOfWeek = Absence("AbDate").DayOfWeek,
                                               Teacher = Absence("Teacher"),
                                               Period = Absence("Period") Into Group, Count()
                                           From AbsenceRow In Group
                                           Select New With {.CountOfAbsenceID = Group.Count,
                                               .Day = AbsenceRow("AbDate"),
                                               .Teacher = AbsenceRow("Teacher"),
                                               .Period = AbsenceRow("Period"),
                                               .TmSynd = AbsenceRow("TmSynd"),
                                               .Subject = AbsenceRow("Subject")}).Distinct

                            For Each AbsenceOfClass In format3
                                Dim newrow = CreateAbsenceTable.NewRow()
                                newrow("CountOfAbsenceID") = AbsenceOfClass.CountOfAbsenceID
                                ' This day name comes from GetDayNameByDate, while the rows above
                                ' use el-GR DayNames. The join below matches only when both
                                ' produce the same text as the timetable's Day.
                                newrow("Day") = GetDayNameByDate(AbsenceOfClass.Day)
                                newrow("Teacher") = AbsenceOfClass.Teacher
                                newrow("Period") = AbsenceOfClass.Period
                                newrow("TmSynd") = AbsenceOfClass.TmSynd
                                newrow("Subject") = AbsenceOfClass.Subject
                                CreateAbsenceTable.Rows.Add(newrow)
                            Next

                        Next
                    End If

                    ' Fallback row for the left join. It is never added to CreateAbsenceTable, and
                    ' its DBNull count marks a slot that has no absence.
                    Dim newrow2 = CreateAbsenceTable.NewRow()
                    newrow2("CountOfAbsenceID") = System.DBNull.Value
                    newrow2("Day") = ""
                    newrow2("Teacher") = ""
                    newrow2("Period") = System.DBNull.Value
                    newrow2("TmSynd") = ""
                    newrow2("Subject") = ""

                    'Join Table to Compare Days with Periods
                    Dim tableJoinedResult = From ClassProgram In CreateClassProgram.AsEnumerable()
                                            Group Join AbsenceRow In CreateAbsenceTable.AsEnumerable()
                                            On ClassProgram("Period") Equals AbsenceRow("Period") And ClassProgram("Day") Equals AbsenceRow("Day")
                                            Into Group
                                            From AbsenceRow2 In Group.DefaultIfEmpty(newrow2)
                                            Select New With {.Teacher = AbsenceRow2("Teacher"),
                                                .TeacherName = ClassProgram("TeacherName"),
                                                .Day = ClassProgram("Day"),
                                                .Period = ClassProgram("Period"),
                                                .TmSynd = ClassProgram("TmSynd"),
                                                .Subject = ClassProgram("Subject"),
                                                .CountOfAbsenceID = AbsenceRow2("CountOfAbsenceID"),
                                                .TmSynd2 = AbsenceRow2("TmSynd"),
                                                .Subject2 = AbsenceRow2("Subject")}

                    'Create new table to pass in DATAGRIDVIEW the AbsenceID and creating the COLUMNS of Periods
                    'Δημιουργούμε νέο πίνακα για να περάσουμε στο DATAGRIDVIEW το AbsenceID και να γεμίσουμε τις στήλες με ώρες
                    Dim CreateDatagridRows As New DataTable

                    ' Each timetable slot gives one row per matching absence row, or one row built
                    ' from the fallback when none matches. A slot with two absence rows therefore
                    ' gives two rows for the same cell, and the later one wins.
                    CreateDatagridRows.Columns.Add("TeacherName", Type.GetType("System.String"))
                    CreateDatagridRows.Columns.Add("Day", Type.GetType("System.String"))
                    CreateDatagridRows.Columns.Add("Period", Type.GetType("System.String"))
                    CreateDatagridRows.Columns.Add("TmSynd", Type.GetType("System.String"))
                    CreateDatagridRows.Columns.Add("Subject", Type.GetType("System.String"))
                    CreateDatagridRows.Columns.Add("CountOfAbsenceID", Type.GetType("System.Int32"))

                    For Each JoinedRow In tableJoinedResult
                        Dim newrow = CreateDatagridRows.NewRow()
                        ' Absence values win over timetable values when non-empty; the fallback's
                        ' empty strings let the timetable values through.
                        newrow("TeacherName") = If(JoinedRow.Teacher <> "", JoinedRow.Teacher, JoinedRow.TeacherName)
                        newrow("Day") = JoinedRow.Day
                        newrow("Period") = JoinedRow.Period
                        newrow("TmSynd") = If(JoinedRow.TmSynd2 <> "", JoinedRow.TmSynd2, JoinedRow.TmSynd)
                        newrow("Subject") = If(JoinedRow.Subject2 <> "", JoinedRow.Subject2, JoinedRow.Subject)
                        ' DBNull for a slot without an absence; the drawing loop uses it to pick
                        ' the text colour.
                        newrow("CountOfAbsenceID") = JoinedRow.CountOfAbsenceID
                        CreateDatagridRows.Rows.Add(newrow)
                    Next

                    Dim tbl As DataTable = Nothing
                    Dim SQL_Command_Tbl As String = ""

                    ' Declared tests in the shown week that reach the student either through a
                    ' choice group or through the class. UNION drops the rows that both routes
                    ' return.
                    SQL_Command_Tbl =
"SELECT [DeclareTestID]
      ,[tstTmSynd]
      ,[tstSubject]
      ,[tstTestDate]
      ,[tstRetDate]
      ,[tstDecDate]
      ,[tstPeriod]
      ,[tstTeacher]
      ,[tstWarned]
      ,[tstWarnedTestsHash]
      ,[SSMA_TimeStamp]
      ,[tstActWarned]
      ,[tstComment]
	  ,Students.StudentID
  FROM tblDeclareTest
  JOIN StudentChoices ON StudentChoices.Choice=tstTmSynd
  JOIN Students ON Students.StudentID=StudentChoices.StudentID
  WHERE tstTestDate>='" & dtpFrom.Value.ToString("yyyy/MM/dd") & "' AND tstTestDate<='" & dtpTo.Value.ToString("yyyy/MM/dd") & "' AND AM=" & StudentAM & "

  UNION

  SELECT [DeclareTestID]
      ,[tstTmSynd]
      ,[tstSubject]
      ,[tstTestDate]
      ,[tstRetDate]
      ,[tstDecDate]
      ,[tstPeriod]
      ,[tstTeacher]
      ,[tstWarned]
      ,[tstWarnedTestsHash]
      ,[SSMA_TimeStamp]
      ,[tstActWarned]
      ,[tstComment]
	  ,StudentID
  FROM tblDeclareTest
  JOIN Students ON Students.Class=tstTmSynd
  WHERE tstTestDate>='" & dtpFrom.Value.ToString("yyyy/MM/dd") & "' AND tstTestDate<='" & dtpTo.Value.ToString("yyyy/MM/dd") & "' AND AM=" & StudentAM

                    ' The result is read only by the test check in the drawing loop below.
                    tbl = RunSqlAccessR(SQL_Command_Tbl, -10, 0)

                    'Display the dataGridview Columns names
                    '--------Εμφάνιση των ονομάτων στις στήλες του dataGirdView
                    If CreateDatagridRows.Rows.Count > 0 Then
                        ' Runs only when the timetable produced at least one slot; otherwise the
                        ' grid stays unbound until the absence step.
                        For Each DatagridRow As DataRow In CreateDatagridRows.Rows
                            ' DayOfRow must be one of the five weekday names. Any other value
                            ' leaves ColumnName empty, so the cell write throws and the Catch ends
                            ' the drawing.
                            Dim DayOfRow As String = CStr(DatagridRow("Day"))
                            ' Periods count from 1 and rows from 0, so period 3 goes to row 2.
                            Dim PeriodIndex As Integer = CInt(DatagridRow("Period") - 1)
                            Dim ColumnName As String = ""
                            Dim HasTest As Boolean

                            ' Column dates count from dtpFrom as the first weekday. The Monday
                            ' column uses dtpFrom, and each following day adds one more day, up to
                            ' four for Friday.
                            Select Case DayOfRow
                                Case "Δευτέρα"
                                    ColumnName = DayOfRow & " - " & dtpFrom.Value.ToString("dd/MM/yyyy")
                                Case "Τρίτη"
                                    ColumnName = DayOfRow & " - " & dtpFrom.Value.AddDays(1).ToString("dd/MM/yyyy")
                                Case "Τετάρτη"
                                    ColumnName = DayOfRow & " - " & dtpFrom.Value.AddDays(2).ToString("dd/MM/yyyy")
                                Case "Πέμπτη"
                                    ColumnName = DayOfRow & " - " & dtpFrom.Value.AddDays(3).ToString("dd/MM/yyyy")
                                Case "Παρασκευή"
                                    ColumnName = DayOfRow & " - " & dtpFrom.Value.AddDays(4).ToString("dd/MM/yyyy")
                            End Select

                            ' The radio buttons choose what the cell shows: the teacher, the
                            ' TmSynd, or otherwise the subject.
                            table.Rows(PeriodIndex)(ColumnName) = IIf(rbWeekTeacher.Checked, DatagridRow("TeacherName"), IIf(rbWeekSynd.Checked, DatagridRow("TmSynd"), DatagridRow("Subject")))
                            ' Binds before styling, since dgvWeek(column, row) needs the grid's
                            ' cells to exist.
                            dgvWeek.DataSource = table

                            HasTest = False
                            ' Any declared test of the week on this weekday and period marks the
                            ' cell.
                            HasTest = (From t In tbl.AsEnumerable
                                       Where IsTestCheck(t, DayOfRow, PeriodIndex)
                                       Select t).Count > 0
                            ' Bold and underline mark a declared test, and leave the colour free
                            ' for the absence state.
                            If HasTest Then dgvWeek(ColumnName, PeriodIndex).Style.Font = New Font(dgvWeek.Font, FontStyle.Bold Or FontStyle.Underline)

                            ' Red text marks a slot with no grouped absence row; black text marks
                            ' one that has one.
                            If IsDBNull(DatagridRow("CountOfAbsenceID")) Then
                                dgvWeek(ColumnName, PeriodIndex).Style.ForeColor = Color.Red
                            Else
                                dgvWeek(ColumnName, PeriodIndex).Style.ForeColor = Color.Black
                            End If
                        Next
                        ' Leaves the table bound after the last slot, which the absence step below
                        ' relies on.
                        dgvWeek.DataSource = table
                    End If

                    'Get Absence Datas from Student and pass them into Absence Table
                    Dim formatAbsenceTable = From Absence In mdCopyTablesToPublicVar.Absence_.AsEnumerable
                                             Join Students In mdCopyTablesToPublicVar.Students_.AsEnumerable
                                             On Absence("StudentID") Equals Students("StudentID")
                                             Where IsAbsenceCheck3(Absence, Students, StudentsAM)
                                             Select New With {.AM = Students("AM"),
                                                 .LastName = Students("LastName"),
                                                 .FirstName = Students("FirstName"),
                                                 .AbDate = Absence("AbDate"),
                                                 .TmSynd = Absence("TmSynd"),
                                                 .Subject = Absence("Subject"),
                                                 .Period = Absence("Period"),
                                                 .Teacher = Absence("Teacher"),
                                                 .Delay = Absence("Delay"),
                                                 .ExcusePermit = Absence("ExcusePermit"),
                                                 .Uniform = Absence("Uniform"),
                                                 .Disturb = Absence("Disturb"),
                                                 .GoneToActivity = Absence("GoneToActivity")}

                    ' The variable is reused for a new table holding the absence records of the
                    ' selected AM and its linked AMs, for all dates.
                    CreateDatagridRows = New DataTable
                    CreateDatagridRows.Columns.Add("AM", Type.GetType("System.String"))
                    CreateDatagridRows.Columns.Add("LastName", Type.GetType("System.String"))
                    CreateDatagridRows.Columns.Add("FirstName", Type.GetType("System.String"))
                    CreateDatagridRows.Columns.Add("AbDate", Type.GetType("System.String"))
                    CreateDatagridRows.Columns.Add("TmSynd", Type.GetType("System.String"))
                    CreateDatagridRows.Columns.Add("Subject", Type.GetType("System.String"))
                    ' Period is Int32 so the row index can be taken as Period minus one.
                    CreateDatagridRows.Columns.Add("Period", Type.GetType("System.Int32"))
                    CreateDatagridRows.Columns.Add("Teacher", Type.GetType("System.String"))
                    CreateDatagridRows.Columns.Add("Delay", Type.GetType("System.Int32"))
                    ' The flags may be DBNull; the reads below use nullable Field calls with
                    ' GetValueOrDefault, so DBNull counts as False.
                    CreateDatagridRows.Columns.Add("ExcusePermit", Type.GetType("System.Boolean"))
                    CreateDatagridRows.Columns.Add("Uniform", Type.GetType("System.Boolean"))
                    CreateDatagridRows.Columns.Add("Disturb", Type.GetType("System.Boolean"))
                    CreateDatagridRows.Columns.Add("GoneToActivity", Type.GetType("System.Boolean"))

                    'Pass the values of the tuple of Absence to the Absence Table
                    '---------Περνάμε στα κελιά του Πίνακα Απουσιών τις τιμές από την απάντηση του ερωτήματος
                    For Each AbsenceOfStudent In formatAbsenceTable
                        ' One row per absence record, copied with the student's name and AM.
                        Dim newrow = CreateDatagridRows.NewRow()
                        newrow("AM") = AbsenceOfStudent.AM
                        newrow("LastName") = AbsenceOfStudent.LastName
                        newrow("FirstName") = AbsenceOfStudent.FirstName
                        newrow("AbDate") = AbsenceOfStudent.AbDate
                        newrow("TmSynd") = AbsenceOfStudent.TmSynd
                        newrow("Subject") = AbsenceOfStudent.Subject
                        newrow("Period") = AbsenceOfStudent.Period
                        newrow("Teacher") = AbsenceOfStudent.Teacher
                        newrow("Delay") = AbsenceOfStudent.Delay
                        newrow("ExcusePermit") = AbsenceOfStudent.ExcusePermit
                        newrow("Uniform") = AbsenceOfStudent.Uniform
                        newrow("Disturb") = AbsenceOfStudent.Disturb
                        newrow("GoneToActivity") = AbsenceOfStudent.GoneToActivity
                        CreateDatagridRows.Rows.Add(newrow)
                    Next

                    ' When the student has no absences, the timetable stays as drawn, with no
                    ' absence colours.
                    If CreateDatagridRows.Rows.Count > 0 Then
                        For Each StudentAbsence As DataRow In CreateDatagridRows.Rows
                            ' CDate throws on a non-date AbDate, and the Catch reports it.
                            Dim AbsenceDate As Date = CDate(StudentAbsence("AbDate"))
                            Dim AbsencePeriod As Integer = CInt(StudentAbsence("Period") - 1)
                            ' Only the date part is compared, as yyyy/MM/dd text on both sides, so
                            ' the time of day does not matter.
                            Dim AbsenceDateText As String = AbsenceDate.ToString("yyyy/MM/dd")
                            ' The chain tests dtpFrom plus 0 to 4 days in turn. An absence on any
                            ' other date, including a weekend or another week, draws nothing.
                            Dim IsDayOfWeek As Boolean = AbsenceDateText = dtpFrom.Value.AddDays(0).ToString("yyyy/MM/dd")
                            If IsDayOfWeek Then
                                Dim ColumnName As String = "Δευτέρα - " & dtpFrom.Value.AddDays(0).ToString("dd/MM/yyyy")
                                ' The absence replaces the timetable text with its own teacher,
                                ' TmSynd or subject, following the same radio-button choice.
                                table.Rows(AbsencePeriod)(ColumnName) = IIf(rbWeekTeacher.Checked, StudentAbsence("Teacher"), IIf(rbWeekSynd.Checked, StudentAbsence("TmSynd"), StudentAbsence("Subject")))
                                dgvWeek.DataSource = table
                                ' Base look of an absence: black text on red. The checks that
                                ' follow may replace the background, and the last one that applies
                                ' wins.
                                dgvWeek(ColumnName, AbsencePeriod).Style.ForeColor = Color.Black
                                dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.Red
                                ' A positive delay turns the cell green and puts the minutes in
                                ' the tooltip.
                                If Not IsDBNull(StudentAbsence("Delay")) Then
                                    If StudentAbsence("Delay") > 0 Then
                                        dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.Green
                                        dgvWeek(ColumnName, AbsencePeriod).ToolTipText = StudentAbsence("Delay") & " λεπτά καθυστέρηση."
                                    End If
                                End If
                                ' A permit overrides green; Delay 10 with ExcusePermit ends pale
                                ' violet red but keeps the delay tooltip.
                                If StudentAbsence.Field(Of Boolean?)("ExcusePermit").GetValueOrDefault() Then dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.PaleVioletRed
                                ' Uniform or disturbance turns the cell yellow only without delay.
                                ' Delay 5 with Disturb stays green.
                                If (StudentAbsence.Field(Of Boolean?)("Uniform").GetValueOrDefault() Or StudentAbsence.Field(Of Boolean?)("Disturb").GetValueOrDefault()) And StudentAbsence.Field(Of Integer?)("Delay").GetValueOrDefault() = 0 Then dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.Yellow
                                ' Checked last, so with no delay an activity overrides both yellow
                                ' and the permit colour; ExcusePermit plus GoneToActivity with
                                ' Delay 0 ends dark goldenrod.
                                If StudentAbsence.Field(Of Boolean?)("GoneToActivity").GetValueOrDefault() And StudentAbsence.Field(Of Integer?)("Delay").GetValueOrDefault() = 0 Then dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.DarkGoldenrod
                            Else
                                ' Tuesday repeats Monday's steps one day later. A change to the
                                ' colour rules has to be made in all five day branches.
                                IsDayOfWeek = AbsenceDateText = dtpFrom.Value.AddDays(1).ToString("yyyy/MM/dd")
                                If IsDayOfWeek Then
                                    Dim ColumnName As String = "Τρίτη - " & dtpFrom.Value.AddDays(1).ToString("dd/MM/yyyy")
                                    table.Rows(AbsencePeriod)(ColumnName) = IIf(rbWeekTeacher.Checked, StudentAbsence("Teacher"), IIf(rbWeekSynd.Checked, StudentAbsence("TmSynd"), StudentAbsence("Subject")))
                                    dgvWeek.DataSource = table
                                    dgvWeek(ColumnName, AbsencePeriod).Style.ForeColor = Color.Black
                                    dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.Red
                                    If Not IsDBNull(StudentAbsence("Delay")) Then
                                        If StudentAbsence("Delay") > 0 Then
                                            dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.Green
                                            dgvWeek(ColumnName, AbsencePeriod).ToolTipText = StudentAbsence("Delay") & " λεπτά καθυστέρηση."
                                        End If
                                    End If
                                    If StudentAbsence.Field(Of Boolean?)("ExcusePermit").GetValueOrDefault() Then dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.PaleVioletRed
                                    If (StudentAbsence.Field(Of Boolean?)("Uniform").GetValueOrDefault() Or StudentAbsence.Field(Of Boolean?)("Disturb").GetValueOrDefault()) And StudentAbsence.Field(Of Integer?)("Delay").GetValueOrDefault() = 0 Then dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.Yellow
                                    If StudentAbsence.Field(Of Boolean?)("GoneToActivity").GetValueOrDefault() And StudentAbsence.Field(Of Integer?)("Delay").GetValueOrDefault() = 0 Then dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.DarkGoldenrod
                                Else
                                    ' Wednesday, two days after dtpFrom, with the same steps.
                                    IsDayOfWeek = AbsenceDateText = dtpFrom.Value.AddDays(2).ToString("yyyy/MM/dd")
                                    If IsDayOfWeek Then
                                        Dim ColumnName As String = "Τετάρτη - " & dtpFrom.Value.AddDays(2).ToString("dd/MM/yyyy")
                                        table.Rows(AbsencePeriod)(ColumnName) = IIf(rbWeekTeacher.Checked, StudentAbsence("Teacher"), IIf(rbWeekSynd.Checked, StudentAbsence("TmSynd"), StudentAbsence("Subject")))
                                        dgvWeek.DataSource = table
                                        dgvWeek(ColumnName, AbsencePeriod).Style.ForeColor = Color.Black
                                        dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.Red
                                        If Not IsDBNull(StudentAbsence("Delay")) Then
                                            If StudentAbsence("Delay") > 0 Then
                                                dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.Green
                                                dgvWeek(ColumnName, AbsencePeriod).ToolTipText = StudentAbsence("Delay") & " λεπτά καθυστέρηση."
                                            End If
                                        End If
                                        If StudentAbsence.Field(Of Boolean?)("ExcusePermit").GetValueOrDefault() Then dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.PaleVioletRed
                                        If (StudentAbsence.Field(Of Boolean?)("Uniform").GetValueOrDefault() Or StudentAbsence.Field(Of Boolean?)("Disturb").GetValueOrDefault()) And StudentAbsence.Field(Of Integer?)("Delay").GetValueOrDefault() = 0 Then dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.Yellow
                                        If StudentAbsence.Field(Of Boolean?)("GoneToActivity").GetValueOrDefault() And StudentAbsence.Field(Of Integer?)("Delay").GetValueOrDefault() = 0 Then dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.DarkGoldenrod
                                    Else
                                        ' Thursday, three days after dtpFrom, with the same steps.
                                        IsDayOfWeek = AbsenceDateText = dtpFrom.Value.AddDays(3).ToString("yyyy/MM/dd")
                                        If IsDayOfWeek Then
                                            Dim ColumnName As String = "Πέμπτη - " & dtpFrom.Value.AddDays(3).ToString("dd/MM/yyyy")
                                            table.Rows(AbsencePeriod)(ColumnName) = IIf(rbWeekTeacher.Checked, StudentAbsence("Teacher"), IIf(rbWeekSynd.Checked, StudentAbsence("TmSynd"), StudentAbsence("Subject")))
                                            dgvWeek.DataSource = table
                                            dgvWeek(ColumnName, AbsencePeriod).Style.ForeColor = Color.Black
                                            dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.Red
                                            If Not IsDBNull(StudentAbsence("Delay")) Then
                                                If StudentAbsence("Delay") > 0 Then
                                                    dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.Green
                                                    dgvWeek(ColumnName, AbsencePeriod).ToolTipText = StudentAbsence("Delay") & " λεπτά καθυστέρηση."
                                                End If
                                            End If
                                            If StudentAbsence.Field(Of Boolean?)("ExcusePermit").GetValueOrDefault() Then dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.PaleVioletRed
                                            If (StudentAbsence.Field(Of Boolean?)("Uniform").GetValueOrDefault() Or StudentAbsence.Field(Of Boolean?)("Disturb").GetValueOrDefault()) And StudentAbsence.Field(Of Integer?)("Delay").GetValueOrDefault() = 0 Then dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.Yellow
                                            If StudentAbsence.Field(Of Boolean?)("GoneToActivity").GetValueOrDefault() And StudentAbsence.Field(Of Integer?)("Delay").GetValueOrDefault() = 0 Then dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.DarkGoldenrod
                                        Else
                                            ' Friday, four days after dtpFrom, is the last date
                                            ' tested; no Else follows.
                                            IsDayOfWeek = AbsenceDateText = dtpFrom.Value.AddDays(4).ToString("yyyy/MM/dd")
                                            If IsDayOfWeek Then
                                                Dim ColumnName As String = "Παρασκευή - " & dtpFrom.Value.AddDays(4).ToString("dd/MM/yyyy")
                                                table.Rows(AbsencePeriod)(ColumnName) = IIf(rbWeekTeacher.Checked, StudentAbsence("Teacher"), IIf(rbWeekSynd.Checked, StudentAbsence("TmSynd"), StudentAbsence("Subject")))
                                                dgvWeek.DataSource = table
                                                dgvWeek(ColumnName, AbsencePeriod).Style.ForeColor = Color.Black
                                                dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.Red
                                                If Not IsDBNull(StudentAbsence("Delay")) Then
                                                    If StudentAbsence("Delay") > 0 Then
                                                        dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.Green
                                                        dgvWeek(ColumnName, AbsencePeriod).ToolTipText = StudentAbsence("Delay") & " λεπτά καθυστέρηση."
                                                    End If
                                                End If
                                                If StudentAbsence.Field(Of Boolean?)("ExcusePermit").GetValueOrDefault() Then dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.PaleVioletRed
                                                If (StudentAbsence.Field(Of Boolean?)("Uniform").GetValueOrDefault() Or StudentAbsence.Field(Of Boolean?)("Disturb").GetValueOrDefault()) And StudentAbsence.Field(Of Integer?)("Delay").GetValueOrDefault() = 0 Then dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.Yellow
                                                If StudentAbsence.Field(Of Boolean?)("GoneToActivity").GetValueOrDefault() And StudentAbsence.Field(Of Integer?)("Delay").GetValueOrDefault() = 0 Then dgvWeek(ColumnName, AbsencePeriod).Style.BackColor = Color.DarkGoldenrod
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' Leaves the table bound after the last absence cell is styled.
                        dgvWeek.DataSource = table
                    Else
                        'Αν ο πίνακας των απουσιών ενός μαθητή είναι κενός, δηλαδή ο μαθητής δεν έχει απουσίες
                        'τότε εμφανίζουμε το πρόγραμμα των τάξεων ανοιχτόχρωμα και χωρίς να σημειώσουμε την ώρα της απουσίας με χρώμα.
                    End If

                    ' Columns share the grid width instead of sizing to their contents.
                    dgvWeek.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

                End If
            Catch ex As Exception
                ' Reports through the Err object, which carries the caught exception's message and
                ' number.
                MsgBox(Err.Description, MsgBoxStyle.Critical, "Error: " & Err.Number)

            End Try

            ' Restored whether or not the Try failed.
            Cursor = Cursors.Default

            ' Each column name is cut to its last 10 characters and parsed by CDate under the
            ' current culture, so every column must end in a date. This loop runs outside the Try.
            For Each column As DataGridViewColumn In dgvWeek.Columns

                ' Sorting is off because each row stands for a period by its position.
                column.SortMode = DataGridViewColumnSortMode.NotSortable
                If CDate(Strings.Right(column.Name, 10)) > GetDateTimeFromSQLServer() Then

                    For Each row As DataGridViewRow In dgvWeek.Rows

                    Next

                End If

            Next

            ' Runs the DataSourceChanged handler directly, with Nothing for sender and arguments,
            ' after all binding and styling.
            dgvWeek_DataSourceChanged(Nothing, Nothing)

            ' Leaves no cell selected, so no selection highlight covers a cell's colour.
            dgvWeek.ClearSelection()
        End If

    End Sub


End Class
