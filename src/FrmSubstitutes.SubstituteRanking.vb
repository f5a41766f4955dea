' Ranks the teachers who could cover one period of the absence grid: the clicked block's entry is
' turned into a student count, and the teachers free on that day and period are ordered by how
' much substitution they still owe. FilldgvP_R reads form state throughout. That state is the
' selected date in DateTimePicker1, SemestersDic after LoadNewSemestersDic fills it, and the
' in-memory tables StudentChoices_, Students_, AbscentTeachers_, Substitutes_, TimeTable_,
' Teachers_ and Settings_. Candidates pass three exclusions: absent or already moved teachers,
' teachers with at least TestCounter free slots in the week, and teachers free all day. Each
' remaining candidate then gets an owed total from its weekly quotas, with unmet quota carried
' over when TransferSubs is set. That total minus the slots already covered, with the current
' week's quota and cover, drives the sort whose result is bound to dgvP_R.
Partial Public Class FrmSubstitutes
    Inherits Form

    ''' <summary>
    ''' Fills dgvP_R with ranked substitutes for the period in column ColumnIndex. RowIndex is
    ''' the first row of a three-row block in dgvAbscent. Its next row holds the entry for that
    ''' period, the class or group whose students are counted.
    ''' </summary>
    Private Sub FilldgvP_R(ColumnIndex As Integer, RowIndex As Integer)

        ' LoadNewSemestersDic has to run before the six lookups that follow, which read the
        ' school-year and semester bounds from SemestersDic.
        LoadNewSemestersDic()
        ' SchoolYearStart and SchoolYearEnd bound the first-semester quota walk, and SchoolYearEnd
        ' also decides further down whether the selected date is treated as second semester.
        Dim SchoolYearStart As Date = SemestersDic("A_Start")
        Dim SchoolYearEnd As Date = SemestersDic("A_End")
        Dim SecondSemesterStart As Date = SemestersDic("B_Start")
        Dim SecondSemesterEnd As Date = SemestersDic("B_End")
        Dim ChrA_Start As Date = SemestersDic("Christmas_Start")
        Dim ChrA_End As Date = SemestersDic("Christmas_End")

        Dim PcData As Date = GetDateTimeFromSQLServer()

        Me.Cursor = Cursors.WaitCursor

        ' The result grid, dgvDayProg and the three labels are cleared before any early return, so
        ' an ignored click leaves them empty instead of showing the previous period's figures.
        dgvP_R.DataSource = Nothing
        dgvDayProg.DataSource = Nothing
        lblTeacherName.Text = Nothing
        lblStCount.Text = ""
        lblTS.Text = ""

        ' The entry is read from RowIndex + 1, so a click on the last row has no entry to read;
        ' the method stops here with everything already cleared.
        If RowIndex = dgvAbscent.RowCount - 1 Then Return

        ' A DBNull entry is replaced by an empty string so the text comparisons below never see
        ' DBNull; this write happens even for rows that then fail the block check.
        If IsDBNull(dgvAbscent.Item(ColumnIndex, RowIndex + 1).Value) Then dgvAbscent.Item(ColumnIndex, RowIndex + 1).Value = ""
        ' Only the first row of each three-row block (rows 0, 3, 6, ...) is acted on; a click on
        ' row 4, for example, returns here.
        If Not RowIndex Mod 3 = 0 Then Return

        ' An empty entry means no class or group is set for this period, so there is nothing to
        ' count or rank.
        If dgvAbscent.Item(ColumnIndex, RowIndex + 1).Value = "" Then Return

        Dim choicesTable As DataTable
        Dim X As String

        ' The students of the group taught in the clicked period.
        Dim choicesCount = (From StudentChoices In StudentChoices_
                            Where StudentChoices.Item("Choice") = dgvAbscent.Item(ColumnIndex, RowIndex + 1).Value
                            Select StudentID = StudentChoices.Item("StudentID"), Choice = StudentChoices.Item("Choice")).Distinct

        choicesTable = New DataTable
        choicesTable.Columns.Add("Choice", Type.GetType("System.String"))
        choicesTable.Columns.Add("CountOfStudentID", Type.GetType("System.Int32"))
        ' Every pair shares the same Choice, so one row is enough; its count is the number of
        ' distinct students, e.g. rows for students 7, 7 and 9 give 2.
        If choicesCount.Count > 0 Then
            Dim CTR As DataRow = choicesTable.NewRow
            CTR.Item("Choice") = choicesCount(0).Choice
            CTR.Item("CountOfStudentID") = choicesCount.Count
            choicesTable.Rows.Add(CTR)
        End If

        ' When no student choice matches, the entry is treated as a class name and its students
        ' are counted from Students_; filtering on one class and grouping by it leaves at most one
        ' class row.
        If choicesTable.Rows.Count = 0 Then
            Dim studentClasses = From Students In Students_
                                 Where Students.Item("Class") = dgvAbscent.Item(ColumnIndex, RowIndex + 1).Value
                                 Group By [Class] = Students.Item("Class") Into Group
                                 From g In Group
                                 Select [Class] = g.Item("Class"), Count = Group.Count
                                 Distinct

            choicesTable = New DataTable
            choicesTable.Columns.Add("Choice", Type.GetType("System.String"))
            choicesTable.Columns.Add("CountOfStudentID", Type.GetType("System.Int32"))

            For Each I In studentClasses
                Dim CTR As DataRow = choicesTable.NewRow
                CTR.Item("Choice") = I.Class
                CTR.Item("CountOfStudentID") = I.Count
                choicesTable.Rows.Add(CTR)
            Next

        End If

        ' The labels show the first row only; if neither source matched, both stay blank.
        If choicesTable.Rows.Count > 0 Then
            lblTS.Text = choicesTable.Rows(0).Item("Choice")
            lblStCount.Text = choicesTable.Rows(0).Item("CountOfStudentID")
        End If

        ' Timetable rows match this day only when their Day text equals X.
        X = GetDayNameByDate(DateTimePicker1.Value)

        ' Month and day are padded to two digits, so the text comparisons of AbDate and dte
        ' against these strings follow date order.
        Dim StartDate As String = DateTimePicker1.Value.ToString("yyyy/MM/dd")

        'SUBSTITUTES
        Dim SubstitutesChoices = From AbscentTeachers In AbscentTeachers_
                                 Where AbscentTeachers.Item("AbDate") = StartDate
                                 Select FullName = AbscentTeachers.Item("FullName")

        ' AbsTable only stages the names of teachers absent on the selected date before they are
        ' appended to NotAbsTemp.
        Dim AbsTable = New DataTable
        AbsTable.Columns.Add("FullName", Type.GetType("System.String"))

        For Each I In SubstitutesChoices
            Dim CTR As DataRow = AbsTable.NewRow
            CTR.Item("FullName") = I
            AbsTable.Rows.Add(CTR)
        Next

        'LIST FROM SUBSTITUTES
        Dim NotAbsTemp As String = Nothing
        For Each I In AbsTable.Rows
            ' Each name is wrapped in double quotes and followed by a comma, e.g. ` "AB",`. The
            ' candidate filter looks for the quoted name, so a teacher AB is not matched inside `
            ' "ABC",`.
            NotAbsTemp = NotAbsTemp & " """ & I("FullName").ToString & ""","
        Next

        'LIST FROM SUBSTITUTES
        Dim HasMoved = From Substitutes In Substitutes_
                       Where Substitutes.Item("dte") = StartDate _
                           And Substitutes.Item("Period") = ColumnIndex _
                           And Substitutes.Item("FullName").ToString.Contains("Αντί")
                       Select FullName = Substitutes.Item("FullName"), Period = Substitutes.Item("Period")

        ' AbsTable can be replaced here because its absent names were already appended to
        ' NotAbsTemp above.
        AbsTable = New DataTable : AbsTable.Columns.Add("FullName", Type.GetType("System.String"))
        ' The teacher of each entry containing "Αντί" for this date and period, the text before
        ' " Αντί", is added to the exclusion list alongside the absent teacher.
        For Each I In HasMoved
            If I.FullName.ToString.Contains("Αντί") And ColumnIndex = I.Period Then
                Dim CTR As DataRow = AbsTable.NewRow
                ' Split keeps the text before the first " Αντί", so for an entry "AB Αντί CD" the
                ' teacher AB is the one kept out.
                CTR.Item("FullName") = Split(I.FullName, " Αντί")(0)
                AbsTable.Rows.Add(CTR)
            End If
        Next

        'LIST FROM SUBSTITUTES
        For Each I In AbsTable.Rows
            NotAbsTemp = NotAbsTemp & " """ & I("FullName").ToString & ""","
        Next

        ' NotAbsTemp stays Nothing when nobody is absent or moved; setting it to "" gives the
        ' Contains call in the candidate filter a string to search.
        If IsNothing(NotAbsTemp) Then NotAbsTemp = ""
        ' Only the trailing comma is cut, e.g. ` "AB", "CD",` becomes ` "AB", "CD"`; the quotes
        ' stay for the whole-name match.
        If NotAbsTemp.Length > 0 Then NotAbsTemp = Strings.Left(NotAbsTemp, Len(NotAbsTemp) - 1)

        Dim SchoolYears As IEnumerable(Of Object) =
            From Settings In Settings_
            Select SchoolYear = Settings.Item("SchoolYear")

        Dim FrstYear As String = Strings.Left(SchoolYears(0), 4)

        ' TestCounter is the limit on a teacher's free timetable rows (empty TmSynd) summed over
        ' all days: 35, or 40 when hasoctaoro is set.
        Dim TestCounter As Integer = 35
        If hasoctaoro Then TestCounter += 5

        ' With the limit at 35, a teacher with 35 or more such rows lands in TeachersAtLimit and
        ' is left out of the candidates, while one with 34 stays.
        Dim TeachersAtLimit = (From TimeTable In TimeTable_
                               Where TimeTable.Item("TmSynd") = ""
                               Group By TeacherName = TimeTable.Item("TeacherName") Into Group
                               From g In Group
                               Where Group.Count >= TestCounter
                               Select TeacherName = g.Item("TeacherName")
                               Distinct).ToList

        ' Teachers free in every one of the day's periods (NoOfPer) on day X are not at school
        ' that day and are left out. Only the day's periods are counted, though the timetable may
        ' hold an 8th slot on every day.
        Dim DayPeriods As Integer = NoOfPer

        ' Free rows in periods above DayPeriods do not count toward the total; with DayPeriods 7,
        ' a teacher free in periods 1 to 7 on day X is dropped.
        Dim TeachersFullDay = (From TimeTable In TimeTable_
                               Where TimeTable.Item("Day") = X And TimeTable.Item("TmSynd") = "" And TimeTable.Item("Period") <= DayPeriods
                               Group By TeacherName = TimeTable.Item("TeacherName") Into Group
                               From g In Group
                               Where Group.Count >= DayPeriods
                               Select TeacherName = g.Item("TeacherName")
                               Distinct).ToList

        'RESULTS FROM TIMETABLE
        Dim results = From TimeTable In TimeTable_
                      Join Teachers In Teachers_ On TimeTable.Item("TeacherName") Equals Teachers.Item("FullName")
                      Where TimeTable.Item("Day") = X _
                          AndAlso TimeTable.Item("Period") = ColumnIndex _
                          AndAlso TimeTable.Item("TmSynd") = "" _
                          AndAlso Not NotAbsTemp.Contains(ControlChars.Quote & TimeTable.Item("TeacherName").ToString & ControlChars.Quote) _
                          AndAlso Not TeachersAtLimit.Contains(TimeTable.Item("TeacherName")) _
                          AndAlso Not TeachersFullDay.Contains(TimeTable.Item("TeacherName"))
                      Select TeacherName = TimeTable.Item("TeacherName"), TotSub = Teachers.Item("TotSub"), TPforSub = Teachers.Item("TPforSub"), TPforSub2 = Teachers.Item("TPforSub2")

        ' Candidates are the teachers free (empty TmSynd) on this day and period, matched by
        ' name to Teachers_. A teacher with two such rows appears twice.
        Dim stTable = New DataTable
        ' stTable holds one working row per candidate: the Teachers_ figures, the week counts, the
        ' owed totals and the current week's cover count (stTotvsDonecurrWeek).
        stTable.Columns.Add("TeacherName", Type.GetType("System.String"))
        stTable.Columns.Add("TotSub", Type.GetType("System.Int32"))
        stTable.Columns.Add("TPforSub", Type.GetType("System.Int32"))
        stTable.Columns.Add("TPforSub2", Type.GetType("System.Int32"))
        stTable.Columns.Add("WeeksPassed", Type.GetType("System.Int32"))
        stTable.Columns.Add("WeeksPassed2", Type.GetType("System.Int32"))
        stTable.Columns.Add("ExtraSub", Type.GetType("System.Int32"))
        stTable.Columns.Add("FinalSub", Type.GetType("System.Int32"))
        stTable.Columns.Add("stTotvsDonecurrWeek", Type.GetType("System.Int32"))

        Dim SQL As String = "SELECT TransferSubs FROM Settings"

        ' The TransferSubs setting is read once for all candidates, and dt.Rows(0) is read for
        ' each of them, so the query must return at least one row.
        Dim dt As DataTable = RunSqlAccessR(SQL, -10, 0)

        ' Each candidate gets its week counts, unmetQuota and current-week cover (KatCheck) from
        ' one of the two paths below, and the owed totals are then computed from those.
        For Each T In results

            Dim stR As DataRow = stTable.NewRow
            stR.Item("TeacherName") = T.TeacherName
            stR.Item("TotSub") = T.TotSub
            stR.Item("TPforSub") = T.TPforSub
            stR.Item("TPforSub2") = T.TPforSub2

            Dim unmetQuota As Integer = 0
            Dim weeksPassed As Integer = 0
            Dim weeksPassed2 As Integer = 0
            ' KatCheck ends as the number of slots the teacher covered in the selected date's
            ' week, or 0 when no path sets it.
            Dim KatCheck As Integer = 0

            ' With TransferSubs on, owed hours build up week by week and unmet quota is
            ' carried over. Otherwise the counts come from calendar-week differences and unmetQuota
            ' stays 0. A DBNull setting takes the second path.
            If Not IsDBNull(dt.Rows(0).Item("TransferSubs")) AndAlso dt.Rows(0).Item("TransferSubs") Then

                ' A semester with a zero quota skips its loop below, so this block only fills
                ' KatCheck with the current week's count and counts one week in weeksPassed.
                If (T.TPforSub = 0 And DateTimePicker1.Value <= SchoolYearEnd) Or (T.TPforSub2 = 0 And DateTimePicker1.Value >= SecondSemesterStart) Then

                    ' The selected date is moved back to the Monday of its week: a Thursday goes
                    ' back three days, and a Monday stays where it is.
                    Dim StartDay As Date = DateTimePicker1.Value : Do Until (StartDay).DayOfWeek = DayOfWeek.Monday : StartDay = StartDay.AddDays(-1) : Loop

                    'MAKE THE CHECK ONCE IF THE SUBSTITUTE HAS MORE THAN 1 CHOICE.
                    Dim weekSubs = From c In (From Teachers In Teachers_
                                              Join SC In Substitutes_ On Teachers.Item("FullName") Equals SC.Item("FullName")
                                              Where SC.Item("dte") >= StartDay.ToString("yyyy/MM/dd") _
                                                  AndAlso SC.Item("dte") < StartDay.AddDays(7).ToString("yyyy/MM/dd") _
                                                  AndAlso SC.Item("FullName") = T.TeacherName
                                              Group By FullName = Teachers.Item("FullName"), dte = SC.Item("dte"), Period = SC.Item("Period") Into Group
                                              From g In Group
                                              Where Group.Count > 1
                                              Select FullName = g.Teachers.Item("FullName"), dte = g.SC.Item("dte"), Period = g.SC.Item("Period"), Count = Group.Count
                                              Distinct).Concat(
                                             From Teachers In Teachers_
                                             Join SC In Substitutes_ On Teachers.Item("FullName") Equals SC.Item("FullName")
                                             Where SC.Item("dte") >= StartDay.ToString("yyyy/MM/dd") _
                                                 AndAlso SC.Item("dte") < StartDay.AddDays(7).ToString("yyyy/MM/dd") _
                                                 AndAlso SC.Item("FullName") = T.TeacherName
                                             Group By FullName = Teachers.Item("FullName"), dte = SC.Item("dte"), Period = SC.Item("Period") Into Group
                                             From g In Group
                                             Where Group.Count = 1
                                             Select FullName = g.Teachers.Item("FullName"), dte = g.SC.Item("dte"), Period = g.SC.Item("Period"), Count = Group.Count).AsEnumerable
                                   Group By FullName = c.FullName Into Group
                                   From g In Group
                                   Select FullName = g.FullName, Count = Group.Count
                                   Distinct

                    ' weekSubs counts this teacher's date-and-period slots in Substitutes_ from
                    ' StartDay up to but not including StartDay + 7. For a slot with several rows,
                    ' Distinct keeps one entry; a slot with one row passes through as it is. The
                    ' outer Group By then counts the entries, so two rows for one slot plus one
                    ' row for another give 2.
                    Dim weekSubsTable = New DataTable
                    weekSubsTable.Columns.Add("FullName", Type.GetType("System.String"))
                    weekSubsTable.Columns.Add("CountOfFullName", Type.GetType("System.Int32"))

                    For Each I In weekSubs
                        Dim CTR As DataRow = weekSubsTable.NewRow
                        CTR.Item("FullName") = I.FullName
                        CTR.Item("CountOfFullName") = I.Count
                        weekSubsTable.Rows.Add(CTR)
                    Next

                    ' The query is filtered on this teacher, so it yields at most one row; no row
                    ' means no cover in that week.
                    If weekSubsTable.Rows.Count > 0 Then
                        KatCheck = weekSubsTable.Rows(0).Item("CountOfFullName")
                    Else
                        KatCheck = 0
                    End If

                    StartDay = StartDay.AddDays(7)
                    ' The current week is counted once in weeksPassed, so ExtraSub adds one week
                    ' of TPforSub; with TPforSub 0 that adds nothing.
                    weeksPassed += 1

                End If

                ' First-semester walk: goes week by week from SchoolYearStart to EndDay. Each
                ' finished week adds its shortfall to unmetQuota, and the unfinished last week
                ' gives KatCheck.
                If T.TPforSub > 0 Then

                    Dim StartDay As Date = SchoolYearStart
                    ' EndDay is the earlier of SchoolYearEnd and the selected date, so a date in
                    ' the second semester stops this walk at the first semester's end.
                    Dim EndDay As Date = If(SchoolYearEnd < CDate(StartDate), SchoolYearEnd, CDate(StartDate))

                    ' Example: SchoolYearStart is a Monday and EndDay is 20 days later. The weeks
                    ' at +0 and +7 are finished and the week at +14 is the unfinished one;
                    ' StartDay then reaches +21 and the loop ends with weeksPassed 3.
                    Do

                        ' StartDay moves forward to the first Monday on or after SchoolYearStart;
                        ' on later passes it is already a Monday, so this loop does nothing.
                        Do Until (StartDay).DayOfWeek = DayOfWeek.Monday : StartDay = StartDay.AddDays(1) : Loop

                        'MAKE THE CHECK ONCE IF THE SUBSTITUTE HAS MORE THAN 1 CHOICE.
                        Dim weekSubs = From c In (From Teachers In Teachers_
                                                  Join SC In Substitutes_ On Teachers.Item("FullName") Equals SC.Item("FullName")
                                                  Where SC.Item("dte") >= StartDay.ToString("yyyy/MM/dd") _
                                                      AndAlso SC.Item("dte") < StartDay.AddDays(7).ToString("yyyy/MM/dd") _
                                                      AndAlso SC.Item("FullName") = T.TeacherName
                                                  Group By FullName = Teachers.Item("FullName"), dte = SC.Item("dte"), Period = SC.Item("Period") Into Group
                                                  From g In Group
                                                  Where Group.Count > 1
                                                  Select FullName = g.Teachers.Item("FullName"), dte = g.SC.Item("dte"), Period = g.SC.Item("Period"), Count = Group.Count
                                                  Distinct).Concat(
                                                 From Teachers In Teachers_
                                                 Join SC In Substitutes_ On Teachers.Item("FullName") Equals SC.Item("FullName")
                                                 Where SC.Item("dte") >= StartDay.ToString("yyyy/MM/dd") _
                                                     AndAlso SC.Item("dte") < StartDay.AddDays(7).ToString("yyyy/MM/dd") _
                                                     AndAlso SC.Item("FullName") = T.TeacherName
                                                 Group By FullName = Teachers.Item("FullName"), dte = SC.Item("dte"), Period = SC.Item("Period") Into Group
                                                 From g In Group
                                                 Where Group.Count = 1
                                                 Select FullName = g.Teachers.Item("FullName"), dte = g.SC.Item("dte"), Period = g.SC.Item("Period"), Count = Group.Count).AsEnumerable
                                       Group By FullName = c.FullName Into Group
                                       From g In Group
                                       Select FullName = g.FullName, Count = Group.Count
                                       Distinct

                        Dim weekSubsTable = New DataTable
                        weekSubsTable.Columns.Add("FullName", Type.GetType("System.String"))
                        weekSubsTable.Columns.Add("CountOfFullName", Type.GetType("System.Int32"))

                        For Each I In weekSubs
                            Dim CTR As DataRow = weekSubsTable.NewRow
                            CTR.Item("FullName") = I.FullName
                            CTR.Item("CountOfFullName") = I.Count
                            weekSubsTable.Rows.Add(CTR)
                        Next

                        ' A week is finished when StartDay + 7 <= EndDay. Its shortfall is
                        ' TPforSub minus the count, never below 0: a quota of 2 with 1 covered
                        ' adds 1, and with 3 covered adds 0.
                        If weekSubsTable.Rows.Count > 0 Then
                            If (StartDay).AddDays(7) <= EndDay Then
                                unmetQuota += If(T.TPforSub - weekSubsTable.Rows(0).Item("CountOfFullName") < 0, 0, T.TPforSub - weekSubsTable.Rows(0).Item("CountOfFullName"))
                            Else
                                ' The week holding EndDay sets KatCheck. Once the selected date is
                                ' past SchoolYearEnd, this week is no longer the current one, so
                                ' KatCheck goes back to 0.
                                KatCheck = weekSubsTable.Rows(0).Item("CountOfFullName")
                                If CDate(StartDate) > SchoolYearEnd Then KatCheck = 0
                            End If
                        Else
                            ' A finished week with no cover at all adds the whole TPforSub.
                            If (StartDay).AddDays(7) <= EndDay Then
                                unmetQuota += T.TPforSub
                            End If
                        End If

                        StartDay = StartDay.AddDays(7)
                        ' weeksPassed counts every week visited, including the unfinished last one,
                        ' while weeksPassed2 below counts only finished weeks. Do...Loop Until runs at
                        ' least once, so weeksPassed is at least 1 even when the selected date is
                        ' before SchoolYearStart.
                        weeksPassed += 1

                    Loop Until StartDay > EndDay

                End If

                ' Second-semester walk, run only when the selected date is after
                ' SecondSemesterStart. It uses TPforSub2 and judges finished weeks against the
                ' selected date itself.
                If T.TPforSub2 > 0 Then

                    Dim StartDay As Date = SecondSemesterStart

                    If CDate(StartDate) > StartDay Then

                        ' Example: SecondSemesterStart is a Wednesday, aligned back to Monday M,
                        ' and the selected date is M + 10. Week M is finished (weeksPassed2 1) and
                        ' week M + 7 sets KatCheck; StartDay then reaches M + 14 and the loop
                        ' ends.
                        Do

                            ' Unlike the first walk, the start moves back to the Monday on or
                            ' before SecondSemesterStart, so the semester's opening partial week
                            ' is included.
                            Do Until (StartDay).DayOfWeek = DayOfWeek.Monday : StartDay = StartDay.AddDays(-1) : Loop

                            ' KatCheck is reset on every pass, so it ends with only the count for
                            ' the week that contains the selected date. This replaces any value
                            ' from the first-semester walk.
                            KatCheck = 0

                            Dim weekSubs = From c In (From Teachers In Teachers_
                                                      Join SC In Substitutes_ On Teachers.Item("FullName") Equals SC.Item("FullName")
                                                      Where SC.Item("dte") >= StartDay.ToString("yyyy/MM/dd") _
                                                          AndAlso SC.Item("dte") < StartDay.AddDays(7).ToString("yyyy/MM/dd") _
                                                          AndAlso SC.Item("FullName") = T.TeacherName
                                                      Group By FullName = Teachers.Item("FullName"), dte = SC.Item("dte"), Period = SC.Item("Period") Into Group
                                                      From g In Group
                                                      Where Group.Count > 1
                                                      Select FullName = g.Teachers.Item("FullName"), dte = g.SC.Item("dte"), Period = g.SC.Item("Period"), Count = Group.Count
                                                      Distinct).Concat(
                                                     From Teachers In Teachers_
                                                     Join SC In Substitutes_ On Teachers.Item("FullName") Equals SC.Item("FullName")
                                                     Where SC.Item("dte") >= StartDay.ToString("yyyy/MM/dd") _
                                                         AndAlso SC.Item("dte") < StartDay.AddDays(7).ToString("yyyy/MM/dd") _
                                                         AndAlso SC.Item("FullName") = T.TeacherName
                                                     Group By FullName = Teachers.Item("FullName"), dte = SC.Item("dte"), Period = SC.Item("Period") Into Group
                                                     From g In Group
                                                     Where Group.Count = 1
                                                     Select FullName = g.Teachers.Item("FullName"), dte = g.SC.Item("dte"), Period = g.SC.Item("Period"), Count = Group.Count).AsEnumerable
                                           Group By FullName = c.FullName Into Group
                                           From g In Group
                                           Select FullName = g.FullName, Count = Group.Count
                                           Distinct

                            Dim weekSubsTable = New DataTable
                            weekSubsTable.Columns.Add("FullName", Type.GetType("System.String"))
                            weekSubsTable.Columns.Add("CountOfFullName", Type.GetType("System.Int32"))

                            For Each I In weekSubs
                                Dim CTR As DataRow = weekSubsTable.NewRow
                                CTR.Item("FullName") = I.FullName
                                CTR.Item("CountOfFullName") = I.Count
                                weekSubsTable.Rows.Add(CTR)
                            Next

                            ' Same shortfall rule as the first walk, using TPforSub2 and the
                            ' selected date as the end: a quota of 3 with 1 covered adds 2.
                            If weekSubsTable.Rows.Count > 0 Then
                                If (StartDay).AddDays(7) <= CDate(StartDate) Then
                                    unmetQuota += If(T.TPforSub2 - weekSubsTable.Rows(0).Item("CountOfFullName") < 0, 0, T.TPforSub2 - weekSubsTable.Rows(0).Item("CountOfFullName"))
                                Else
                                    KatCheck = weekSubsTable.Rows(0).Item("CountOfFullName")
                                End If
                            Else
                                If (StartDay).AddDays(7) <= CDate(StartDate) Then
                                    unmetQuota += T.TPforSub2
                                End If
                            End If

                            ' weeksPassed2 counts only weeks that end on or before the selected date.
                            If (StartDay).AddDays(7) <= CDate(StartDate) Then weeksPassed2 += 1
                            StartDay = StartDay.AddDays(7)

                        Loop Until StartDay > CDate(StartDate)

                    End If
                End If

            Else

                ' TransferSubs off: no quota is carried over, and EndDay caps the first-semester
                ' count at SchoolYearEnd.
                Dim EndDay As Date = If(CDate(StartDate) > SchoolYearEnd, SchoolYearEnd, CDate(StartDate))

                ' DateDiff with WeekOfYear counts calendar-week boundaries between the two dates,
                ' not 7-day spans. A date before SchoolYearStart gives a negative value, which is
                ' floored at 0.
                stR.Item("WeeksPassed") = If(DateDiff(DateInterval.WeekOfYear, SchoolYearStart, EndDay) < 0, 0, DateDiff(DateInterval.WeekOfYear, SchoolYearStart, EndDay))

                ' The second-semester week count starts only once the selected date is past
                ' SchoolYearEnd; until then it is 0.
                If CDate(StartDate) > SchoolYearEnd Then
                    stR.Item("WeeksPassed2") = If(DateDiff(DateInterval.WeekOfYear, SecondSemesterStart, CDate(StartDate)) < 0, 0, DateDiff(DateInterval.WeekOfYear, SecondSemesterStart, CDate(StartDate)))
                Else
                    stR.Item("WeeksPassed2") = 0
                End If

                ' The counts are copied into weeksPassed and weeksPassed2 so the shared code after
                ' the If reads the same variables on both paths.
                weeksPassed = stR.Item("WeeksPassed")
                weeksPassed2 = stR.Item("WeeksPassed2")

                ' As on the other path, the selected date's Monday starts the current week, and
                ' that week's count becomes KatCheck.
                Dim StartofWeek2 As Date = DateTimePicker1.Value : Do Until (StartofWeek2).DayOfWeek = DayOfWeek.Monday : StartofWeek2 = StartofWeek2.AddDays(-1) : Loop

                Dim weekSubs = From c In (From Teachers In Teachers_
                                          Join SC In Substitutes_ On Teachers.Item("FullName") Equals SC.Item("FullName")
                                          Where SC.Item("dte") >= StartofWeek2.ToString("yyyy/MM/dd") _
                                              AndAlso SC.Item("dte") < StartofWeek2.AddDays(7).ToString("yyyy/MM/dd") _
                                              AndAlso SC.Item("FullName") = T.TeacherName
                                          Group By FullName = Teachers.Item("FullName"), dte = SC.Item("dte"), Period = SC.Item("Period") Into Group
                                          From g In Group
                                          Where Group.Count > 1
                                          Select FullName = g.Teachers.Item("FullName"), dte = g.SC.Item("dte"), Period = g.SC.Item("Period"), Count = Group.Count
                                          Distinct).Concat(
                                         From Teachers In Teachers_
                                         Join SC In Substitutes_ On Teachers.Item("FullName") Equals SC.Item("FullName")
                                         Where SC.Item("dte") >= StartofWeek2.ToString("yyyy/MM/dd") _
                                             AndAlso SC.Item("dte") < StartofWeek2.AddDays(7).ToString("yyyy/MM/dd") _
                                             AndAlso SC.Item("FullName") = T.TeacherName
                                         Group By FullName = Teachers.Item("FullName"), dte = SC.Item("dte"), Period = SC.Item("Period") Into Group
                                         From g In Group
                                         Where Group.Count = 1
                                         Select FullName = g.Teachers.Item("FullName"), dte = g.SC.Item("dte"), Period = g.SC.Item("Period"), Count = Group.Count).AsEnumerable
                               Group By FullName = c.FullName Into Group
                               From g In Group
                               Select FullName = g.FullName, Count = Group.Count
                               Distinct

                Dim weekSubsTable = New DataTable
                weekSubsTable.Columns.Add("FullName", Type.GetType("System.String"))
                weekSubsTable.Columns.Add("CountOfFullName", Type.GetType("System.Int32"))

                For Each I In weekSubs
                    Dim CTR As DataRow = weekSubsTable.NewRow
                    CTR.Item("FullName") = I.FullName
                    CTR.Item("CountOfFullName") = I.Count
                    weekSubsTable.Rows.Add(CTR)
                Next

                If weekSubsTable.Rows.Count > 0 Then
                    KatCheck = weekSubsTable.Rows(0).Item("CountOfFullName")
                Else
                    KatCheck = 0
                End If

            End If

            ' On the non-transfer path these writes repeat the values already stored; on the
            ' transfer path they store them for the first time.
            stR.Item("WeeksPassed") = weeksPassed
            stR.Item("WeeksPassed2") = weeksPassed2
            ' ExtraSub is the quota owed for the weeks counted, e.g. TPforSub 2 over weeksPassed 10
            ' weeks plus TPforSub2 3 over weeksPassed2 4 weeks gives 20 + 12 = 32. FinalSub is then
            ' TotSub + 32 - unmetQuota, where unmetQuota is the quota left unmet in finished weeks.
            stR.Item("ExtraSub") = (stR.Item("TPforSub") * weeksPassed) + (stR.Item("TPforSub2") * weeksPassed2)
            stR.Item("FinalSub") = stR.Item("TotSub") + stR.Item("ExtraSub") - unmetQuota
            ' stTotvsDonecurrWeek carries KatCheck to the ranking stage as the teacher's cover
            ' count for the current week.
            stR.Item("stTotvsDonecurrWeek") = KatCheck
            ' A teacher with two matching timetable rows gets two rows here, both with the same
            ' figures.
            stTable.Rows.Add(stR)

        Next

        ' Same slot-counting query as weekSubs, but over all teachers and every Substitutes_ date
        ' up to and including the selected date. It gives each teacher's total covered slots so
        ' far.
        Dim classesFromChoicesCount = From c In (From Teachers In Teachers_
                                                 Join SC In Substitutes_ On Teachers.Item("FullName") Equals SC.Item("FullName")
                                                 Where SC.Item("dte") <= DateTimePicker1.Value.ToString("yyyy/MM/dd")
                                                 Group By FullName = Teachers.Item("FullName"), dte = SC.Item("dte"), Period = SC.Item("Period") Into Group
                                                 From g In Group
                                                 Where Group.Count > 1
                                                 Select FullName = g.Teachers.Item("FullName"), dte = g.SC.Item("dte"), Period = g.SC.Item("Period"), Count = Group.Count
                                                 Distinct).Concat(
                                                From Teachers In Teachers_
                                                Join SC In Substitutes_ On Teachers.Item("FullName") Equals SC.Item("FullName")
                                                Where SC.Item("dte") <= DateTimePicker1.Value.ToString("yyyy/MM/dd")
                                                Group By FullName = Teachers.Item("FullName"), dte = SC.Item("dte"), Period = SC.Item("Period") Into Group
                                                From g In Group
                                                Where Group.Count = 1
                                                Select FullName = g.Teachers.Item("FullName"), dte = g.SC.Item("dte"), Period = g.SC.Item("Period"), Count = Group.Count).AsEnumerable
                                      Group By FullName = c.FullName Into Group
                                      From g In Group
                                      Select FullName = g.FullName, Count = Group.Count
                                      Distinct

        Dim classesFromChoicesTable = New DataTable
        classesFromChoicesTable.Columns.Add("FullName", Type.GetType("System.String"))
        classesFromChoicesTable.Columns.Add("CountOfFullName", Type.GetType("System.Int32"))

        For Each I In classesFromChoicesCount
            Dim CTR As DataRow = classesFromChoicesTable.NewRow
            CTR.Item("FullName") = I.FullName
            CTR.Item("CountOfFullName") = I.Count
            classesFromChoicesTable.Rows.Add(CTR)
        Next

        ' TestTableTEST is a detached row with a count of 0. DefaultIfEmpty uses it for candidates
        ' with no cover history, so their balance is FinalSub - 0.
        Dim TestTableTEST As DataRow = classesFromChoicesTable.NewRow
        TestTableTEST.Item("CountOfFullName") = 0

        ' The left join pairs each candidate row with its covered-slot total from
        ' classesFromChoicesTable; a name with no entry pairs with TestTableTEST.
        Dim results32 = From S In stTable
                        Group Join CS In classesFromChoicesTable On S.Item("TeacherName") Equals CS.Item("FullName") Into Group
                        From g In Group.DefaultIfEmpty(TestTableTEST)
                        Order By S.Item("FinalSub") - g.Item("CountOfFullName") Descending
                        Select TeacherName = S.Item("TeacherName"), FinalSub = S.Item("FinalSub"), CountOfFullName = g.Item("CountOfFullName"),
                               ExtraSub = S.Item("ExtraSub"), TPforSub = S.Item("TPforSub"), TPforSub2 = S.Item("TPforSub2"), stTotvsDonecurrWeek = S.Item("stTotvsDonecurrWeek")

        ' Test1 and Test2 mark the first semester: a selected date after Test2 counts as second
        ' semester, and one before Test1 counts as neither.
        Dim Test1 As Date = SchoolYearStart
        Dim Test2 As Date = SchoolYearEnd

        stTable = New DataTable

        stTable.Columns.Add("Όνομα", Type.GetType("System.String"))
        stTable.Columns.Add("ΑΠΑ", Type.GetType("System.Int32"))
        stTable.Columns.Add("HasTpForSub", Type.GetType("System.Int32"))
        stTable.Columns.Add("ΠΔΑ", Type.GetType("System.Int32"))
        stTable.Columns.Add("ΑΤΕ", Type.GetType("System.Int32"))
        stTable.Columns.Add("DothikaMinusEvdomada", Type.GetType("System.Int32"))

        For Each T In results32

            Dim hasTpForSub As Integer = 0
            Dim weeklyQuota As Integer = 0

            ' hasTpForSub and weeklyQuota follow the selected date's semester: TPforSub inside the
            ' first semester, TPforSub2 after it. A teacher whose quota for that semester is 0
            ' keeps both at 0.
            If ((CDate(StartDate) >= Test1 And CDate(StartDate) <= Test2) And T.TPforSub > 0) _
                Or (CDate(StartDate) > Test2 And T.TPforSub2 > 0) Then

                hasTpForSub = 1

                If (CDate(StartDate) >= Test1 And CDate(StartDate) <= Test2) And T.TPforSub > 0 Then
                    weeklyQuota = T.TPforSub
                Else
                    weeklyQuota = T.TPforSub2
                End If

            End If

            ' Example: FinalSub 30 with 25 slots covered gives ΑΠΑ 5. A quota of 2 with 1 covered
            ' this week gives ΠΔΑ 2, ΑΤΕ 1 and DothikaMinusEvdomada 1.
            Dim rankingRow As DataRow = stTable.NewRow

            rankingRow.Item("Όνομα") = T.TeacherName
            rankingRow.Item("ΑΠΑ") = T.FinalSub - T.CountOfFullName
            rankingRow.Item("HasTpForSub") = hasTpForSub
            rankingRow.Item("ΠΔΑ") = weeklyQuota
            rankingRow.Item("ΑΤΕ") = T.stTotvsDonecurrWeek
            rankingRow.Item("DothikaMinusEvdomada") = weeklyQuota - T.stTotvsDonecurrWeek

            stTable.Rows.Add(rankingRow)

        Next

        ' The sort puts the most quota still open this week first. A quota of 2 with 0 covered (2)
        ' comes before a quota of 0 (0), and before -1 for a teacher with no quota who already
        ' covered once; ties go by ΑΠΑ, then by name.
        Dim resultss = New DataView(stTable) With {.Sort = "DothikaMinusEvdomada DESC, ΑΠΑ DESC, Όνομα ASC"}

        ' HasTpForSub and DothikaMinusEvdomada are dropped so they do not reach dgvP_R.
        stTable.Columns.Remove("HasTpForSub")
        stTable.Columns.Remove("DothikaMinusEvdomada")

        ' The table bound to the grid is a new one built from the view.
        stTable = resultss.ToTable()

        dgvP_R.DataSource = stTable
        dgvP_R.ClearSelection()

        ' Widths are fixed at 40 for the name column and 20 for each figure column, and the
        ' minimum width is set to the same value, so columns cannot be made narrower.
        For Each C As DataGridViewColumn In dgvP_R.Columns
            If C.HeaderText = "Όνομα" Then
                C.MinimumWidth = 40
                C.Width = 40
            Else
                C.MinimumWidth = 20
                C.Width = 20
            End If
        Next

    End Sub

End Class
