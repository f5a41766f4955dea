' Builds a week grid for the student selected in dgvStudents, with one row per period and one
' column per weekday of the week that starts at dtpFrom. The timetable lessons that match the
' student's choices and classes are placed first, and slots of related longer AMs override them.
' Absence records are then joined in to show who actually took the lesson, and red text marks
' slots with no such record. Last, the student's own absence rows recolour their cells and adjust
' the lblTotal and lblDelay counters. Cells dated after the server's current date are blanked at
' the end.
Imports System.Data.OleDb
Imports System.Globalization

Partial Public Class frmReport
    Inherits Form

    Private Sub ShowWeek()

        ' A disabled grid leaves the whole view untouched, including the labels and the previous
        ' data.
        If dgvWeek.Enabled = False Then Exit Sub

        ' Old columns are dropped so that the later binding to TimeTable_Temp builds a fresh
        ' column set, and so the grid stays empty if the Try block fails before binding.
        dgvWeek.Columns.Clear()

        Me.Cursor = Cursors.WaitCursor

        ' The no-data label starts visible and is hidden only when at least one timetable or
        ' absence row is drawn.
        lblNoData.Text = "Δεν υπάρχουν δεδομένα..."
        lblNoData.Visible = True
        dgvWeek.DataSource = Nothing
        ' Both labels act as counters below and are changed through late-bound arithmetic on their
        ' Text, so they must start as a numeric string.
        lblDelay.Text = 0
        lblTotal.Text = 0


        ' This code make temporary datatable with days as columns.

        Dim TimeTable_Temp As DataTable = GetTable()
        ' A non-empty days8 value in the first Settings_ row gives 8 rows, otherwise 7. Each row
        ' stands for one period, so period P lands in row P - 1.
        Dim NumOfDays = If(Settings_.AsEnumerable.Select(Function(Settings) Settings("days8")).ElementAtOrDefault(0) <> "", 8, 7)

        ' The empty rows must exist before any cell is written, since later code indexes
        ' TimeTable_Temp.Rows(Period) directly.
        For I As Integer = 1 To NumOfDays
            TimeTable_Temp.Rows.Add()
        Next

        ' ----------------

        Try

            ' With no selected student, the grid keeps no columns and the no-data message stays
            ' on, but the date-clearing loop after the Try block still runs.
            If IsNothing(dgvStudents.CurrentRow) = False Then

                ' This AM value is matched below against the students' AM.
                Dim Student As Long = dgvStudents.CurrentRow.Cells("AM").Value

                ' The student's choices. Only timetable lessons whose Subject is one of them are
                ' kept.
                Dim Choices As List(Of Object) = StudentChoices_.AsEnumerable.Join(Students_.AsEnumerable, Function(StudentChoices) StudentChoices("StudentID"), Function(Students) Students("StudentID"), Function(StudentChoices, Students) New With {StudentChoices, Students}).Where(Function(a) a.Students("AM") = Student).Select(Function(a) a.StudentChoices("Choice")).ToList
                ' These are the distinct classes of the student that also appear as TmSynd in
                ' TimeTable_, because the join drops classes that have no timetable rows. They are
                ' ordered by class.
                Dim SynLyk As List(Of Object) = Students_.AsEnumerable.Join(TimeTable_.AsEnumerable, Function(Students) Students("Class"), Function(TimeTable) TimeTable("TmSynd"), Function(Students, TimeTable) New With {Students, TimeTable}).Where(Function(a) a.Students("AM") = Student).OrderBy(Function(a) a.Students("Class")).Select(Function(a) a.Students("Class")).Distinct.ToList

                If Student.ToString.Length > AM_Length Then

                    SynLyk = Students_.AsEnumerable.Join(TimeTable_.AsEnumerable, Function(Students) Students("Class"), Function(TimeTable) TimeTable("TmSynd"), Function(Students, TimeTable) New With {Students, TimeTable}).Where(Function(a) a.Students("AM") = Student).OrderBy(Function(a) a.Students("Class")).Select(Function(a) a.Students("Class")).Distinct.ToList

                End If

                ' These are the timetable rows for the student's classes whose Subject is one of
                ' the choices and whose Period is set, ordered by period. This query is deferred
                ' and runs when the loop below enumerates it.
                Dim AbsenceTeacher = From TimeTable In TimeTable_
                                     Where Choices.Any(Function(f) f = TimeTable("Subject")) _
                                         AndAlso SynLyk.Any(Function(f) f = TimeTable("TmSynd")) _
                                         AndAlso TimeTable("Period") <> Nothing
                                     Order By TimeTable("Period")
                                     Select TeacherName = TimeTable("TeacherName"), Day = TimeTable("Day"), Period = TimeTable("Period"), TmSynd = TimeTable("TmSynd"), Subject = TimeTable("Subject")

                ' The query results are copied into a DataTable so that later steps can overwrite
                ' a slot's teacher, subject and class in place.
                Dim AbsenceDataTable As New DataTable
                AbsenceDataTable.Columns.Add("TeacherName", Type.GetType("System.String"))
                AbsenceDataTable.Columns.Add("Day", Type.GetType("System.String"))
                AbsenceDataTable.Columns.Add("Period", Type.GetType("System.Int32"))
                AbsenceDataTable.Columns.Add("TmSynd", Type.GetType("System.String"))
                AbsenceDataTable.Columns.Add("Subject", Type.GetType("System.String"))

                For Each TimeTable2 In AbsenceTeacher
                    Dim AbsenceRow_ As DataRow = AbsenceDataTable.NewRow
                    AbsenceRow_("TeacherName") = TimeTable2.TeacherName
                    AbsenceRow_("Day") = TimeTable2.Day
                    AbsenceRow_("Period") = TimeTable2.Period
                    AbsenceRow_("TmSynd") = TimeTable2.TmSynd
                    AbsenceRow_("Subject") = TimeTable2.Subject

                    AbsenceDataTable.Rows.Add(AbsenceRow_)

                Next

                ' This gathers every student whose AM text begins with the selected AM, so the
                ' selected AM itself and any longer AM built on it.
                Dim StudentsList As List(Of Object) = Students_.AsEnumerable.Where(Function(Students) Students("AM").ToString.StartsWith(Student.ToString)).Select(Function(Students) Students("AM")).ToList

                If Student.ToString.Length > AM_Length Then

                    ' For a long selected AM, the prefix is cut to its first six characters so
                    ' that the base AM and its other long variants are found too.
                    StudentsList = Students_.AsEnumerable.Where(Function(Students) Students("AM").ToString.StartsWith(Student.ToString.Substring(0, 6))).Select(Function(Students) Students("AM")).ToList

                End If

                Dim ReplacedPeriods(,) As String = Nothing
                Dim ReplacedCount As Integer = 0

                ' A single match means there are no related AMs, so no slot is replaced.
                If StudentsList.Count > 1 Then

                    For I As Integer = 0 To StudentsList.Count - 1

                        ' Only the longer AMs contribute override lessons. The base AM's lessons
                        ' are already in AbsenceDataTable.
                        If StudentsList(I).ToString.Length > AM_Length Then

                            ' Choices are looked up under the six-character AM, while
                            ' classes are looked up under the full longer AM.
                            Dim StudentChoices2 As List(Of Object) = StudentChoices_.AsEnumerable.Join(Students_.AsEnumerable, Function(StudentChoices) StudentChoices("StudentID"), Function(Students) Students("StudentID"), Function(StudentChoices, Students) New With {StudentChoices, Students}).Where(Function(a) a.Students("AM") = StudentsList(I).ToString.Substring(0, 6)).Select(Function(a) a.StudentChoices("Choice")).ToList
                            ' Classes are looked up under the full long AM, unlike the choices.
                            Dim SynLyk2 As List(Of Object) = Students_.AsEnumerable.Join(TimeTable_.AsEnumerable, Function(Students) Students("Class"), Function(TimeTable) TimeTable("TmSynd"), Function(Students, TimeTable) New With {Students, TimeTable}).Where(Function(a) a.Students("AM") = StudentsList(I)).OrderBy(Function(a) a.Students("Class")).Select(Function(a) a.Students("Class")).Distinct.ToList

                            Dim AbsenceTeacher2 = From TimeTable In TimeTable_
                                                  Where StudentChoices2.Any(Function(f) f = TimeTable("Subject")) _
                                                      AndAlso SynLyk2.Any(Function(f) f = TimeTable("TmSynd")) _
                                                      AndAlso TimeTable("Period") <> Nothing
                                                  Order By TimeTable("Period")
                                                  Select TeacherName = TimeTable("TeacherName"), Day = TimeTable("Day"), Period = TimeTable("Period"), TmSynd = TimeTable("TmSynd"), Subject = TimeTable("Subject")

                            ' Each override lesson replaces every base row with the same Period
                            ' and Day. If several long AMs hit one slot, the last one processed
                            ' wins.
                            For Each ChoiceTeacher In AbsenceTeacher2
                                For Each AbsenceRow As DataRow In AbsenceDataTable.Rows
                                    If AbsenceRow("Period") = ChoiceTeacher.Period And AbsenceRow("Day") = ChoiceTeacher.Day Then
                                        AbsenceRow("TeacherName") = ChoiceTeacher.TeacherName
                                        AbsenceRow("Subject") = ChoiceTeacher.Subject
                                        AbsenceRow("TmSynd") = ChoiceTeacher.TmSynd
                                        ' ReDim Preserve can only grow the last dimension, so the
                                        ' entry count is the second index. After two replacements
                                        ' the array is (1,1), with periods in (0,0) and (0,1) and
                                        ' day names in (1,0) and (1,1).
                                        ReDim Preserve ReplacedPeriods(1, ReplacedCount)
                                        ReplacedPeriods(0, ReplacedCount) = ChoiceTeacher.Period
                                        ReplacedPeriods(1, ReplacedCount) = ChoiceTeacher.Day
                                        ReplacedCount += 1
                                    End If
                                Next
                            Next

                        End If

                    Next

                End If

                ' Absences recorded for the student's classes are grouped by weekday, teacher and
                ' period. Each record is then re-emitted with its group's size as
                ' CountOfAbsenceID. For example, three records for one teacher in period 2 on
                ' three different Mondays give three rows, each with count 3. Distinct then
                ' removes records that match in every field.
                Dim TeacherPresence = Absence_.AsEnumerable.Where(Function(Absence) SynLyk.Any(Function(f) f = Absence("TmSynd"))).
                    GroupBy(Function(Absence) New With {Key .DayOfWeek = Absence("AbDate").DayOfWeek, Key .Teacher = Absence("Teacher"), Key .Period = Absence("Period")},
                            Function(Absence) Absence,
                            Function(a, c) New With {a.DayOfWeek, a.Teacher, a.Period, .Group = c, .Count = c.Count}).
                    SelectMany(Function(a) a.Group,
                               Function(a, g) New With {Key .CountOfAbsenceID = a.Group.Count, Key .Day = g("AbDate"), Key .Teacher = g("Teacher"), Key .Period = g("Period"), Key .TmSynd = g("TmSynd"), Key .Subject = g("Subject")}).
                    Distinct.ToList

                ' Day is held as a weekday name rather than a date, so that it can be joined to
                ' the timetable's Day values.
                Dim PresenceTable As New DataTable
                PresenceTable.Columns.Add("CountOfAbsenceID", Type.GetType("System.Int32"))
                PresenceTable.Columns.Add("Day", Type.GetType("System.String"))
                PresenceTable.Columns.Add("Teacher", Type.GetType("System.String"))
                PresenceTable.Columns.Add("Period", Type.GetType("System.Int32"))
                PresenceTable.Columns.Add("TmSynd", Type.GetType("System.String"))
                PresenceTable.Columns.Add("Subject", Type.GetType("System.String"))

                For Each Presence In TeacherPresence

                    Dim NotReplaced As Boolean = True
                    ' The record's weekday name is compared with the names stored in
                    ' ReplacedPeriods, which came from the timetable Day field.
                    Dim DayName As String = GetDayNameByDate(CDate(Presence.Day))

                    ' A record is dropped when its period and weekday were taken over by a related
                    ' AM's lesson, so the override lesson keeps its own teacher and subject.
                    For J As Integer = 0 To ReplacedCount - 1
                        If ReplacedPeriods(0, J) = Presence.Period And ReplacedPeriods(1, J) = DayName Then
                            NotReplaced = False
                            Exit For
                        End If
                    Next

                    If NotReplaced Then
                        Dim PresenceRow As DataRow = PresenceTable.NewRow
                        PresenceRow("CountOfAbsenceID") = Presence.CountOfAbsenceID
                        Dim Culture As New CultureInfo("el-Gr", True)
                        ' Weekday with a Sunday start returns 1 for Sunday, and the Greek DayNames
                        ' array starts at Sunday at index 0. A Monday date gives 2, which picks
                        ' DayNames(1). These names must equal the timetable Day text for the join
                        ' at 207 to pair them.
                        Dim DayNumber As Integer = Weekday(CDate(Presence.Day), FirstDayOfWeek.Sunday)
                        PresenceRow("Day") = Culture.DateTimeFormat.DayNames(DayNumber - 1)
                        PresenceRow("Teacher") = Presence.Teacher
                        PresenceRow("Period") = Presence.Period
                        PresenceRow("TmSynd") = Presence.TmSynd
                        PresenceRow("Subject") = Presence.Subject
                        PresenceTable.Rows.Add(PresenceRow)
                    End If

                Next

                ' This reads the selected AM's own Class values. Absences recorded for each of
                ' these classes are added without the replaced-slot check.
                Dim Classes As List(Of Object) = Students_.AsEnumerable.Where(Function(Students) Students("AM") = Student).Select(Function(Students) Students("Class")).ToList

                If Classes.Count > 0 Then

                    For K As Integer = 0 To Classes.Count - 1

                        ' The grouping is the same as for TeacherPresence, but it is limited to
                        ' one class per pass. The query is deferred and runs in the loop below,
                        ' where Classes(K) still holds this pass's class.
                        Dim ClassPresence = Absence_.AsEnumerable.Where(Function(Absence) Absence("TmSynd") = Classes(K)).
                            GroupBy(Function(Absence) New With {Key .DayOfWeek = Absence("AbDate").DayOfWeek, Key .Teacher = Absence("Teacher"), Key .Period = Absence("Period")},
                                    Function(Absence) Absence,
                                    Function(a, c) New With {a.DayOfWeek, a.Teacher, a.Period, .Group = c, .Count = c.Count}).
                            SelectMany(Function(a) a.Group,
                                       Function(a, g) New With {Key .CountOfAbsenceID = a.Group.Count, Key .Day = g("AbDate"), Key .Teacher = g("Teacher"), Key .Period = g("Period"), Key .TmSynd = g("TmSynd"), Key .Subject = g("Subject")}).
                            Distinct

                        For Each ClassAbsence In ClassPresence
                            Dim ClassRow As DataRow = PresenceTable.NewRow
                            ClassRow("CountOfAbsenceID") = ClassAbsence.CountOfAbsenceID
                            ClassRow("Day") = GetDayNameByDate(CDate(ClassAbsence.Day))
                            ClassRow("Teacher") = ClassAbsence.Teacher
                            ClassRow("Period") = ClassAbsence.Period
                            ClassRow("TmSynd") = ClassAbsence.TmSynd
                            ClassRow("Subject") = ClassAbsence.Subject
                            PresenceTable.Rows.Add(ClassRow)
                        Next

                    Next

                End If

                ' This row is the default for timetable slots with no matching record. It is never
                ' added to PresenceTable. Its empty strings make the fallbacks at 224, 227 and 228
                ' keep the timetable values, and its DBNull count later marks the slot red.
                Dim EmptyPresence As DataRow = PresenceTable.NewRow
                EmptyPresence("CountOfAbsenceID") = DBNull.Value
                EmptyPresence("Day") = ""
                EmptyPresence("Teacher") = ""
                EmptyPresence("Period") = DBNull.Value
                EmptyPresence("TmSynd") = ""
                EmptyPresence("Subject") = ""

                ' This is a left outer join on Period and Day. A slot with no record gives one row
                ' carrying EmptyPresence. A slot with several records gives one row per record,
                ' and these later write into the same grid cell, so the last one enumerated is
                ' shown.
                Dim MergedProgram = From CreateClassProgram In AbsenceDataTable
                                    Group Join WhenTeacherTookPresence In PresenceTable
                                        On CreateClassProgram("Period") Equals WhenTeacherTookPresence("Period") And CreateClassProgram("Day") Equals WhenTeacherTookPresence("Day")
                                        Into Group
                                    From g In Group.DefaultIfEmpty(EmptyPresence)
                                    Select Teacher = g("Teacher"), TeacherName = CreateClassProgram("TeacherName"), Day = CreateClassProgram("Day"), Period = CreateClassProgram("Period"), TmSynd = CreateClassProgram("TmSynd"), Subject = CreateClassProgram("Subject"), CountOfAbsenceID = g("CountOfAbsenceID"), TmSynd2 = g("TmSynd"), Subject2 = g("Subject")

                ' Period is stored as text here and is converted back to a number by the
                ' late-bound subtraction at 240.
                Dim WeekTable As New DataTable
                WeekTable.Columns.Add("TeacherName", Type.GetType("System.String"))
                WeekTable.Columns.Add("Day", Type.GetType("System.String"))
                WeekTable.Columns.Add("Period", Type.GetType("System.String"))
                WeekTable.Columns.Add("TmSynd", Type.GetType("System.String"))
                WeekTable.Columns.Add("Subject", Type.GetType("System.String"))
                WeekTable.Columns.Add("CountOfAbsenceID", Type.GetType("System.Int32"))

                For Each MergedRow In MergedProgram
                    Dim ProgramRow As DataRow = WeekTable.NewRow
                    ' A recorded teacher, class or subject is shown in place of the scheduled one,
                    ' because the record tells who actually held the period.
                    ProgramRow("TeacherName") = If(MergedRow.Teacher <> "", MergedRow.Teacher, MergedRow.TeacherName)
                    ProgramRow("Day") = MergedRow.Day
                    ProgramRow("Period") = MergedRow.Period
                    ProgramRow("TmSynd") = If(MergedRow.TmSynd2 <> "", MergedRow.TmSynd2, MergedRow.TmSynd)
                    ProgramRow("Subject") = If(MergedRow.Subject2 <> "", MergedRow.Subject2, MergedRow.Subject)
                    ProgramRow("CountOfAbsenceID") = MergedRow.CountOfAbsenceID
                    WeekTable.Rows.Add(ProgramRow)
                Next

                ' This code adds period to time table datatable

                If WeekTable.Rows.Count > 0 Then

                    For Each WeekRow As DataRow In WeekTable.Rows

                        ' Day names other than the five weekdays below match no case and are not
                        ' drawn.
                        Dim Day As String = WeekRow.Item("Day")
                        ' Rows are zero-based, so period 3 writes to row 2.
                        Dim Period As Integer = WeekRow.Item("Period") - 1
                        Dim DgvColumn As String

                        ' dtpFrom is treated as the Monday of the week. Each later weekday's
                        ' column name adds its offset in days. For example, Wednesday uses dtpFrom
                        ' plus 2 days, formatted dd/MM/yyyy after the day name and " - ".
                        Select Case Day

                            Case "Δευτέρα"
                                DgvColumn = Day & " - " & dtpFrom.Value.ToString("dd/MM/yyyy")
                                ' The radio buttons pick what the cell shows: the teacher,
                                ' otherwise the class (TmSynd), otherwise the subject.
                                TimeTable_Temp.Rows(Period).Item(DgvColumn) = IIf(rbWeekTeacher.Checked, WeekRow("TeacherName"), IIf(rbWeekSynd.Checked, WeekRow("TmSynd"), WeekRow("Subject")))

                                ' The grid must be bound before dgvWeek.Item can address the named
                                ' column, because its columns were cleared at the start.
                                dgvWeek.DataSource = TimeTable_Temp

                                ' A DBNull count comes only from EmptyPresence, so red text marks
                                ' a scheduled period with no absence record.
                                If IsDBNull(WeekRow("CountOfAbsenceID")) Then
                                    dgvWeek.Item(DgvColumn, Period).Style.ForeColor = Color.Red
                                Else
                                    dgvWeek.Item(DgvColumn, Period).Style.ForeColor = Color.Black
                                End If

                            Case "Τρίτη"
                                DgvColumn = Day & " - " & dtpFrom.Value.AddDays(1).ToString("dd/MM/yyyy")
                                TimeTable_Temp.Rows(Period).Item(DgvColumn) = IIf(rbWeekTeacher.Checked, WeekRow("TeacherName"), IIf(rbWeekSynd.Checked, WeekRow("TmSynd"), WeekRow("Subject")))

                                dgvWeek.DataSource = TimeTable_Temp

                                If IsDBNull(WeekRow("CountOfAbsenceID")) Then
                                    dgvWeek.Item(DgvColumn, Period).Style.ForeColor = Color.Red
                                Else
                                    dgvWeek.Item(DgvColumn, Period).Style.ForeColor = Color.Black
                                End If

                            Case "Τετάρτη"
                                DgvColumn = Day & " - " & dtpFrom.Value.AddDays(2).ToString("dd/MM/yyyy")
                                TimeTable_Temp.Rows(Period).Item(DgvColumn) = IIf(rbWeekTeacher.Checked, WeekRow("TeacherName"), IIf(rbWeekSynd.Checked, WeekRow("TmSynd"), WeekRow("Subject")))

                                dgvWeek.DataSource = TimeTable_Temp

                                If IsDBNull(WeekRow("CountOfAbsenceID")) Then
                                    dgvWeek.Item(DgvColumn, Period).Style.ForeColor = Color.Red
                                Else
                                    dgvWeek.Item(DgvColumn, Period).Style.ForeColor = Color.Black
                                End If

                            Case "Πέμπτη"
                                DgvColumn = Day & " - " & dtpFrom.Value.AddDays(3).ToString("dd/MM/yyyy")
                                TimeTable_Temp.Rows(Period).Item(DgvColumn) = IIf(rbWeekTeacher.Checked, WeekRow("TeacherName"), IIf(rbWeekSynd.Checked, WeekRow("TmSynd"), WeekRow("Subject")))

                                dgvWeek.DataSource = TimeTable_Temp

                                If IsDBNull(WeekRow("CountOfAbsenceID")) Then
                                    dgvWeek.Item(DgvColumn, Period).Style.ForeColor = Color.Red
                                Else
                                    dgvWeek.Item(DgvColumn, Period).Style.ForeColor = Color.Black
                                End If

                            Case "Παρασκευή"
                                DgvColumn = Day & " - " & dtpFrom.Value.AddDays(4).ToString("dd/MM/yyyy")
                                TimeTable_Temp.Rows(Period).Item(DgvColumn) = IIf(rbWeekTeacher.Checked, WeekRow("TeacherName"), IIf(rbWeekSynd.Checked, WeekRow("TmSynd"), WeekRow("Subject")))

                                dgvWeek.DataSource = TimeTable_Temp

                                If IsDBNull(WeekRow("CountOfAbsenceID")) Then
                                    dgvWeek.Item(DgvColumn, Period).Style.ForeColor = Color.Red
                                Else
                                    dgvWeek.Item(DgvColumn, Period).Style.ForeColor = Color.Black
                                End If

                        End Select

                    Next

                    ' This final binding and the hidden no-data label apply only when some
                    ' timetable row was drawn.
                    dgvWeek.DataSource = TimeTable_Temp
                    lblNoData.Visible = False

                End If

                ' These are the absence records of the selected AM and its related AMs. They are
                ' not filtered by date here, because the date match happens at 362.
                Dim StudentAbsences = Absence_.AsEnumerable.Join(Students_.AsEnumerable, Function(Absence) Absence("StudentID"), Function(Students) Students("StudentID"), Function(Absence, Students) New With {Absence, Students}).
                    Where(Function(a) StudentsList.Any(Function(f) f = a.Students("AM"))).
                    Select(Function(a) New With {.AM = a.Students("AM"), .LastName = a.Students("LastName"), .FirstName = a.Students("FirstName"), .AbDate = a.Absence("AbDate"), .TmSynd = a.Absence("TmSynd"), .Subject = a.Absence("Subject"), .Period = a.Absence("Period"), .Teacher = a.Absence("Teacher"), .Delay = a.Absence("Delay"), .ExcusePermit = a.Absence("ExcusePermit"), .Uniform = a.Absence("Uniform"), .Disturb = a.Absence("Disturb"), .GoneToActivity = a.Absence("GoneToActivity")})

                ' WeekTable is rebuilt with the absence columns. The timetable rows are no longer
                ' needed once they are written into TimeTable_Temp.
                WeekTable = New DataTable
                WeekTable.Columns.Add("AM", Type.GetType("System.String"))
                WeekTable.Columns.Add("LastName", Type.GetType("System.String"))
                WeekTable.Columns.Add("FirstName", Type.GetType("System.String"))
                WeekTable.Columns.Add("AbDate", Type.GetType("System.String"))
                WeekTable.Columns.Add("TmSynd", Type.GetType("System.String"))
                WeekTable.Columns.Add("Subject", Type.GetType("System.String"))
                WeekTable.Columns.Add("Period", Type.GetType("System.Int32"))
                WeekTable.Columns.Add("Teacher", Type.GetType("System.String"))
                WeekTable.Columns.Add("Delay", Type.GetType("System.Int32"))
                WeekTable.Columns.Add("ExcusePermit", Type.GetType("System.Boolean"))
                WeekTable.Columns.Add("Uniform", Type.GetType("System.Boolean"))
                WeekTable.Columns.Add("Disturb", Type.GetType("System.Boolean"))
                WeekTable.Columns.Add("GoneToActivity", Type.GetType("System.Boolean"))

                For Each StudentAbsence In StudentAbsences
                    Dim NewAbsenceRow As DataRow = WeekTable.NewRow
                    NewAbsenceRow("AM") = StudentAbsence.AM
                    NewAbsenceRow("LastName") = StudentAbsence.LastName
                    NewAbsenceRow("FirstName") = StudentAbsence.FirstName
                    NewAbsenceRow("AbDate") = StudentAbsence.AbDate
                    NewAbsenceRow("TmSynd") = StudentAbsence.TmSynd
                    NewAbsenceRow("Subject") = StudentAbsence.Subject
                    NewAbsenceRow("Period") = StudentAbsence.Period
                    NewAbsenceRow("Teacher") = StudentAbsence.Teacher
                    ' DBNull flags become 0 or False so that the numeric and Boolean tests in the
                    ' colouring steps can evaluate every row.
                    NewAbsenceRow("Delay") = If(IsDBNull(StudentAbsence.Delay), 0, StudentAbsence.Delay)
                    NewAbsenceRow("ExcusePermit") = If(IsDBNull(StudentAbsence.ExcusePermit), False, StudentAbsence.ExcusePermit)
                    NewAbsenceRow("Uniform") = If(IsDBNull(StudentAbsence.Uniform), False, StudentAbsence.Uniform)
                    NewAbsenceRow("Disturb") = If(IsDBNull(StudentAbsence.Disturb), False, StudentAbsence.Disturb)
                    NewAbsenceRow("GoneToActivity") = If(IsDBNull(StudentAbsence.GoneToActivity), False, StudentAbsence.GoneToActivity)
                    WeekTable.Rows.Add(NewAbsenceRow)
                Next

                If WeekTable.Rows.Count > 0 Then

                    For Each AbsenceRow As DataRow In WeekTable.Rows

                        ' The counter goes up for each absence row before its date is matched, so
                        ' rows dated outside the shown week are counted as well.
                        lblTotal.Text += 1

                        ' AbDate was stored as text at 322, so it is converted back to a Date here
                        ' under the current culture.
                        Dim AbDate As Date = AbsenceRow("AbDate")
                        Dim Period As Integer = AbsenceRow("Period") - 1
                        Dim AbDateText As String = AbDate.ToString("yyyy/MM/dd")
                        Dim DgvColumn As String

                        ' Both sides are formatted the same way, so the match compares calendar
                        ' days only and ignores time of day. Dates outside dtpFrom through dtpFrom
                        ' plus 4 days match no case.
                        Select Case AbDateText

                            ' Each case has the same rules. Red is the base colour, green marks a
                            ' delay and sets a minutes tooltip, and PaleVioletRed for ExcusePermit
                            ' overrides green. Yellow for Uniform or Disturb and DarkGoldenrod for
                            ' GoneToActivity each apply only when Delay is 0, and each one takes
                            ' one from lblTotal. For example, a zero-delay row with both Uniform
                            ' and GoneToActivity ends DarkGoldenrod and leaves lblTotal one lower
                            ' than before the row.
                            Case dtpFrom.Value.AddDays(0).ToString("yyyy/MM/dd")
                                DgvColumn = "Δευτέρα - " & dtpFrom.Value.AddDays(0).ToString("dd/MM/yyyy")
                                ' The absence value overwrites whatever the timetable step put in
                                ' this cell.
                                TimeTable_Temp.Rows(Period).Item(DgvColumn) = IIf(rbWeekTeacher.Checked, AbsenceRow("Teacher"), IIf(rbWeekSynd.Checked, AbsenceRow("TmSynd"), AbsenceRow("Subject")))

                                dgvWeek.DataSource = TimeTable_Temp

                                dgvWeek.Item(DgvColumn, Period).Style.ForeColor = Color.Black
                                dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.Red

                                ' Delay was already defaulted to 0 at 343, so only a positive
                                ' delay turns the cell green and adds one to lblDelay.
                                If Not IsDBNull(AbsenceRow("Delay")) Then
                                    If AbsenceRow("Delay") > 0 Then
                                        dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.Green
                                        dgvWeek.Item(DgvColumn, Period).ToolTipText = AbsenceRow("Delay") & " λεπτά καθυστέρηση."
                                        lblDelay.Text += 1
                                    End If
                                End If

                                If AbsenceRow("ExcusePermit") Then dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.PaleVioletRed

                                ' Or and And on Booleans here evaluate both sides. Delay is never
                                ' DBNull at this point, so the comparison is always valid.
                                If (AbsenceRow("Uniform") Or AbsenceRow("Disturb")) And AbsenceRow("Delay") = 0 Then
                                    dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.Yellow
                                    lblTotal.Text -= 1
                                End If

                                If AbsenceRow("GoneToActivity") And AbsenceRow("Delay") = 0 Then
                                    dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.DarkGoldenrod
                                    lblTotal.Text -= 1
                                End If

                            Case dtpFrom.Value.AddDays(1).ToString("yyyy/MM/dd")
                                DgvColumn = "Τρίτη - " & dtpFrom.Value.AddDays(1).ToString("dd/MM/yyyy")
                                TimeTable_Temp.Rows(Period).Item(DgvColumn) = IIf(rbWeekTeacher.Checked, AbsenceRow("Teacher"), IIf(rbWeekSynd.Checked, AbsenceRow("TmSynd"), AbsenceRow("Subject")))

                                dgvWeek.DataSource = TimeTable_Temp

                                dgvWeek.Item(DgvColumn, Period).Style.ForeColor = Color.Black
                                dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.Red

                                If Not IsDBNull(AbsenceRow("Delay")) Then
                                    If AbsenceRow("Delay") > 0 Then
                                        dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.Green
                                        dgvWeek.Item(DgvColumn, Period).ToolTipText = AbsenceRow("Delay") & " λεπτά καθυστέρηση."
                                        lblDelay.Text += 1
                                    End If
                                End If

                                If AbsenceRow("ExcusePermit") Then dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.PaleVioletRed

                                If (AbsenceRow("Uniform") Or AbsenceRow("Disturb")) And AbsenceRow("Delay") = 0 Then
                                    dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.Yellow
                                    lblTotal.Text -= 1
                                End If

                                If AbsenceRow("GoneToActivity") And AbsenceRow("Delay") = 0 Then
                                    dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.DarkGoldenrod
                                    lblTotal.Text -= 1
                                End If

                            Case dtpFrom.Value.AddDays(2).ToString("yyyy/MM/dd")
                                DgvColumn = "Τετάρτη - " & dtpFrom.Value.AddDays(2).ToString("dd/MM/yyyy")
                                TimeTable_Temp.Rows(Period).Item(DgvColumn) = IIf(rbWeekTeacher.Checked, AbsenceRow("Teacher"), IIf(rbWeekSynd.Checked, AbsenceRow("TmSynd"), AbsenceRow("Subject")))

                                dgvWeek.DataSource = TimeTable_Temp

                                dgvWeek.Item(DgvColumn, Period).Style.ForeColor = Color.Black
                                dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.Red

                                If Not IsDBNull(AbsenceRow("Delay")) Then
                                    If AbsenceRow("Delay") > 0 Then
                                        dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.Green
                                        dgvWeek.Item(DgvColumn, Period).ToolTipText = AbsenceRow("Delay") & " λεπτά καθυστέρηση."
                                        lblDelay.Text += 1
                                    End If
                                End If

                                If AbsenceRow("ExcusePermit") Then dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.PaleVioletRed

                                If (AbsenceRow("Uniform") Or AbsenceRow("Disturb")) And AbsenceRow("Delay") = 0 Then
                                    dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.Yellow
                                    lblTotal.Text -= 1
                                End If

                                If AbsenceRow("GoneToActivity") And AbsenceRow("Delay") = 0 Then
                                    dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.DarkGoldenrod
                                    lblTotal.Text -= 1
                                End If

                            Case dtpFrom.Value.AddDays(3).ToString("yyyy/MM/dd")
                                DgvColumn = "Πέμπτη - " & dtpFrom.Value.AddDays(3).ToString("dd/MM/yyyy")
                                TimeTable_Temp.Rows(Period).Item(DgvColumn) = IIf(rbWeekTeacher.Checked, AbsenceRow("Teacher"), IIf(rbWeekSynd.Checked, AbsenceRow("TmSynd"), AbsenceRow("Subject")))

                                dgvWeek.DataSource = TimeTable_Temp

                                dgvWeek.Item(DgvColumn, Period).Style.ForeColor = Color.Black
                                dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.Red

                                If Not IsDBNull(AbsenceRow("Delay")) Then
                                    If AbsenceRow("Delay") > 0 Then
                                        dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.Green
                                        dgvWeek.Item(DgvColumn, Period).ToolTipText = AbsenceRow("Delay") & " λεπτά καθυστέρηση."
                                        lblDelay.Text += 1
                                    End If
                                End If

                                If AbsenceRow("ExcusePermit") Then dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.PaleVioletRed

                                If (AbsenceRow("Uniform") Or AbsenceRow("Disturb")) And AbsenceRow("Delay") = 0 Then
                                    dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.Yellow
                                    lblTotal.Text -= 1
                                End If

                                If AbsenceRow("GoneToActivity") And AbsenceRow("Delay") = 0 Then
                                    dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.DarkGoldenrod
                                    lblTotal.Text -= 1
                                End If

                            Case dtpFrom.Value.AddDays(4).ToString("yyyy/MM/dd")
                                DgvColumn = "Παρασκευή - " & dtpFrom.Value.AddDays(4).ToString("dd/MM/yyyy")
                                TimeTable_Temp.Rows(Period).Item(DgvColumn) = IIf(rbWeekTeacher.Checked, AbsenceRow("Teacher"), IIf(rbWeekSynd.Checked, AbsenceRow("TmSynd"), AbsenceRow("Subject")))

                                dgvWeek.DataSource = TimeTable_Temp

                                dgvWeek.Item(DgvColumn, Period).Style.ForeColor = Color.Black
                                dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.Red

                                If Not IsDBNull(AbsenceRow("Delay")) Then
                                    If AbsenceRow("Delay") > 0 Then
                                        dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.Green
                                        dgvWeek.Item(DgvColumn, Period).ToolTipText = AbsenceRow("Delay") & " λεπτά καθυστέρηση."
                                        lblDelay.Text += 1
                                    End If
                                End If

                                If AbsenceRow("ExcusePermit") Then dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.PaleVioletRed

                                If (AbsenceRow("Uniform") Or AbsenceRow("Disturb")) And AbsenceRow("Delay") = 0 Then
                                    dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.Yellow
                                    lblTotal.Text -= 1
                                End If

                                If AbsenceRow("GoneToActivity") And AbsenceRow("Delay") = 0 Then
                                    dgvWeek.Item(DgvColumn, Period).Style.BackColor = Color.DarkGoldenrod
                                    lblTotal.Text -= 1
                                End If

                        End Select

                    Next

                    ' The no-data label is also hidden when only absence rows were drawn and no
                    ' timetable rows were.
                    dgvWeek.DataSource = TimeTable_Temp
                    lblNoData.Visible = False

                End If

                ' Columns are stretched to fill the grid only when something was drawn.
                If Not lblNoData.Visible Then dgvWeek.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            End If

        Catch ex As Exception

            ' Any failure, such as a period beyond the rows created at 28, ends the build here
            ' with a message. Cells drawn before the failure stay, and the code below still runs.
            MsgBox(Err.Description, MsgBoxStyle.Critical, "Error: " & Err.Number)

        End Try

        ' The cursor is reset after the Try block so that it also returns to normal after an
        ' error.
        Me.Cursor = Cursors.Default

        ' This code clears the cells of dates after the current server date

        For Each col As DataGridViewColumn In dgvWeek.Columns
            ' Sorting is turned off so that rows stay in period order, with row index P - 1 for
            ' period P.
            col.SortMode = DataGridViewColumnSortMode.NotSortable
            ' Each column name is taken to end in a ten-character dd/MM/yyyy date. The date is
            ' parsed with CDate and compared with the server's current date and time.
            If CDate(Strings.Right(col.Name, 10)) > GetDateTimeFromSQLServer() Then
                For Each drw As DataGridViewRow In dgvWeek.Rows
                    ' Cells in columns dated after the server date are blanked, but any colours
                    ' set above are kept.
                    drw.Cells(col.Name).Value = ""
                Next
            End If
        Next

        ' The handler is called directly with Nothing for both arguments, because the DataSource
        ' may have been set to the same table several times.
        dgvWeek_DataSourceChanged(Nothing, Nothing)

        ' Selection is cleared so that no cell shows the selection highlight over its status
        ' colour.
        dgvWeek.ClearSelection()

    End Sub

End Class
