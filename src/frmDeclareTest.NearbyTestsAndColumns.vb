Option Explicit On

Partial Public Class frmDeclareTest
    Inherits System.Windows.Forms.Form

    Private Sub FindPrevAndAfterTests()

        Me.Cursor = Cursors.WaitCursor

        Dim lclTmOrSyndForTestDt As Date

        If Not IsNothing(dgvClassesITeach.CurrentRow) AndAlso (chkCustomDeclaration.Checked OrElse Not IsNothing(dgvAllOrAvailableDates.CurrentRow)) Then

            RemoveExtraColumnsFromdgvStudents()

            Dim lclTmOrSyndForTestSere As String
            Dim lclPeriodOfOtherTmOrSynd As Integer

            lclTmOrSyndForTestSere = dgvClassesITeach.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value  'το Τμ. ή την Synd. του επιλεγμένου διαγωνίσματος

            If chkCustomDeclaration.Checked Then
                lclTmOrSyndForTestDt = dtAllOrAvailableDatesDate.Value
                lclTmOrSyndForTestSere = cbClassesITeachTmSynd.Text
                ' Val returns 0 for text that does not start with a number.
                lclPeriodOfOtherTmOrSynd = Val(cbAllOrAvailableDatesPeriod.Text)
            Else  'i.e. chkCustomDeclaration.Checked=False
                ' Without a custom declaration, the date and period come from the current row of
                ' dgvAllOrAvailableDates, which the check above requires.
                lclTmOrSyndForTestDt = dgvAllOrAvailableDates.CurrentRow.Cells("Ημερομηνία").Value
                lclTmOrSyndForTestSere = dgvClassesITeach.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value
                lclPeriodOfOtherTmOrSynd = dgvAllOrAvailableDates.CurrentRow.Cells("Περ.").Value
            End If


            'This Sub assigns value to lclPrevCurrAfterTestsDts, and works as follows:
            'It finds the preceding and immediately following Dates(lclTmOrSyndForTestDt) the students have classes and had tests in lclTmOrSyndForTestSere.
            'The finding Must take into account that a student can have tests on a Date on classes she does not have classes, in case the student is absent when the test is declared.

            Dim lclDaysToShowTestsFor As Integer = cbNumberOfDaysToShowTestsFor.Text - 1
            Dim I As Integer

            'find out the first day
            Dim firstDay As Date = lclTmOrSyndForTestDt
            I = 0
            ' Walks back (N - 1) \ 2 weekdays, N being the combo's number, so the chosen date sits
            ' near the middle of the shown range. For example, with "5" and a Monday, Sunday and
            ' Saturday are skipped and Friday and Thursday are counted, so firstDay ends on
            ' Thursday.
            Do While I < (lclDaysToShowTestsFor \ 2)   'Number of weekdays to show
                firstDay = firstDay.AddDays(-1)
                If Not firstDay.DayOfWeek = DayOfWeek.Saturday And firstDay.DayOfWeek <> DayOfWeek.Sunday Then I += 1
            Loop

            'Skip weekends
            I = 0
            ' The upper bound is inclusive, so the array holds N dates. With "5" and that Monday
            ' they are Thu, Fri, Mon, Tue, Wed. With "1" nothing is walked back, and a weekend
            ' date is replaced by the following Monday.
            Dim lclPrevCurrAfterTestsDts((lclDaysToShowTestsFor)) As Date
            Dim II As Integer = 0
            Do While II <= lclDaysToShowTestsFor
                If Not firstDay.AddDays(I).DayOfWeek = DayOfWeek.Saturday And firstDay.AddDays(I).DayOfWeek <> DayOfWeek.Sunday Then
                    lclPrevCurrAfterTestsDts(II) = firstDay.AddDays(I)
                    II += 1
                End If
                I += 1
            Loop

            For Each testDt In lclPrevCurrAfterTestsDts
                ' ChoiceDate and tstTestDate are compared to this as strings, so they must be
                ' stored in exactly this form. In a .NET custom format "/" is the current
                ' culture's date separator.
                Dim lclTestDtStr = testDt.ToString("yyyy/MM/dd") 'testDt is of type "Date", i.e. includes the time as well. Hence its cast to "String" type in the following code would include the time. To avoid this one uses ToString("yyyy/MM/dd")"

                Dim studentsQuery = From Students In Students_
                                    Group Join StudentChoices In StudentChoices_ On Students!StudentID Equals StudentChoices!StudentID Into Group
                                    From StudentChoices In Group.DefaultIfEmpty
                                    Where Equals(lclTmOrSyndForTestSere, Students!Class) OrElse (StudentChoices IsNot Nothing AndAlso Equals(lclTmOrSyndForTestSere, StudentChoices!Choice))
                                    Order By Students!LastName, Students!FirstName
                                    Select Microsoft.VisualBasic.Right(CStr(Students!AM), AM_Length)

                Dim listOfStudents = studentsQuery.Distinct.ToList

                'if user selects a class for which there are no Students with lclTmOrSyndForTestSere, nor with OtherTmsOrSyndLesson, then dgvStudents.DataSource is Nothing, and should not be refreshed.
                If Not IsNothing(dgvStudents.DataSource) Then


                    Dim lclStudentsDt As New DataTable 'DataTable to add students' 'Classes and Subjects on each Test date
                    lclStudentsDt.Columns.Add("AM", System.Type.GetType("System.String"))
                    lclStudentsDt.Columns.Add(testDt.ToString("dddd, dd/MM"), System.Type.GetType("System.String"))

                    ' Each AM string is converted to Integer here, so a non-numeric AM throws. Any
                    ' leading zeros are lost, and AM is written on the next rows without them.
                    For Each sstudent As Integer In listOfStudents
                        '-----------(start)--find Classes and Subjects each student going to have test on lclTestDtStr--------------------------

                        Dim choices = From StudentChoices In StudentChoices_
                                      Join Students In Students_ On StudentChoices!StudentID Equals Students!StudentID
                                      Where Microsoft.VisualBasic.Right(Students!AM, AM_Length) = sstudent
                                      Select StudentChoices!Choice
                        Dim ChoicesList = choices.ToList
                        '-----------(end)----------------------------------------------------------------------------------------------------------

                        '-----------(starts)--find classes student has tests and we do NOT have classes in lclTestDtStr-----------------------------------
                        Dim StudentClassesDistinct = (From Students In Students_
                                                      Where Microsoft.VisualBasic.Right(Students!AM, AM_Length) = sstudent
                                                      Select Students!Class).Distinct.ToList

                        Dim classes = From Student In Students_
                                      Join tblDeclareTest In tblDeclareTest_ On Student!Class Equals tblDeclareTest!tstTmSynd
                                      Where lclTestDtStr = tblDeclareTest!tstTestDate
                                      Select Student!Class
                        Dim classesDistinctList = classes.Distinct.ToList

                        If Not classesDistinctList.Contains(lclTmOrSyndForTestSere) Then
                            StudentClassesDistinct = (From Students In Students_
                                                      Group By AM = Students!AM, [Class] = Students!Class Into Group
                                                      From Student In Group
                                                      Where Microsoft.VisualBasic.Right(CStr(Student!AM), AM_Length) = sstudent And Not classesDistinctList.Contains(Student!Class)
                                                      Select Student!Class).ToList
                        End If
                        '-----------(ends)----------------------------------------------------------------------------------------------------------

                        Dim lclStudentsSubjectOnDt = From tblDeclareTest In tblDeclareTest_
                                                     Where (StudentClassesDistinct.Contains(tblDeclareTest!tstTmSynd) Or ChoicesList.Contains(tblDeclareTest!tstTmSynd)) And tblDeclareTest!tstTestDate = lclTestDtStr
                                                     Select ΤμήμαΣυνδιδασκαλία = tblDeclareTest!tstTmSynd, Μάθημα = tblDeclareTest!tstSubject, ΗμΔιαγωνίσματος = tblDeclareTest!tstTestDate, Περίοδος = tblDeclareTest!tstPeriod, Καθηγητής = tblDeclareTest!tstTeacher

                        Dim lclRow As DataRow
                        lclRow = lclStudentsDt.NewRow
                        lclRow("AM") = sstudent
                        lclRow(testDt.ToString("dddd, dd/MM")) = ""
                        For Each rw In lclStudentsSubjectOnDt
                            ' Every subject is prefixed with " / ". The next step drops the first
                            ' three characters, so "Math" and "Physics" give " / Math / Physics"
                            ' and then "Math / Physics". A cell with no tests stays "".
                            lclRow(testDt.ToString("dddd, dd/MM")) = lclRow(testDt.ToString("dddd, dd/MM")) & " / " & rw.Μάθημα
                        Next

                        'Truncate leading slash (/) in the following commands:
                        If lclRow(testDt.ToString("dddd, dd/MM")).ToString.Length > 3 Then
                            lclRow(testDt.ToString("dddd, dd/MM")) = Microsoft.VisualBasic.Right(lclRow(testDt.ToString("dddd, dd/MM")), lclRow(testDt.ToString("dddd, dd/MM")).ToString.Length - 3)
                        End If

                        lclStudentsDt.Rows.Add(lclRow)

                    Next

                    Dim tso As DataTable = CType(dgvStudents.DataSource, DataTable)
                    lclStudentsDt.PrimaryKey = New DataColumn() {lclStudentsDt.Columns("AM")}
                    tso.PrimaryKey = New DataColumn() {tso.Columns("AM")}
                    ' Merge matches rows by the AM primary key set on both tables; without the
                    ' keys the rows would be appended. Each date brings its own column, headed
                    ' with the day name, so every date adds one column to dgvStudents' table.
                    tso.Merge(lclStudentsDt)

                    dgvStudents.DataSource = tso

                End If

            Next

        End If

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub dgvClassesITeach_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvClassesITeach.DataSourceChanged, dgvStudents.DataSourceChanged, dgvAllOrAvailableDates.DataSourceChanged, dgvStudentTests.DataSourceChanged

        ' The guard is needed because with no columns the index ColumnCount - 1 would be -1.
        ' sender is a late-bound Object, so this one handler serves all four grids.
        If sender.ColumnCount > 0 Then
            ' After this loop the last column is switched to Fill, which overrides any setting
            ' made here for that column.
            For Each col As DataGridViewColumn In sender.Columns
                If sender.name = "dgvStudentTests" And col.Name = "Ημ. Διαγωνίσματος" Then
                    col.Width = 150
                ElseIf sender.name = "dgvStudents" And col.Name = "Τμήμα" Then
                    col.MinimumWidth = 50
                Else
                    col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                End If
            Next

            'find index of last column and set AutoSizeMode to ‘Fill
            sender.Columns(sender.ColumnCount - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        End If

    End Sub

End Class
