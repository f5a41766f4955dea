' Rebuilds each teacher's row in the dgvTeacherAvailability grid from the teaching timetable,
' writing 0 or 1 into every non-name cell. The click handler first loads the TimeTable_,
' Teachers_, tblUsers_ and Settings_ tables if they are not yet loaded. It then takes the
' teacher's timetable entries, zeroing the whole row for exactly 40 entries, a whole day for a
' full day, or the morning or afternoon slots of a day that holds a consecutive run of periods.
' GetConsecutiveNumbers supplies that run.
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grid rows are matched to timetable teachers by comparing the "Ονοματεπώνυμο" cell with
    ''' TeacherName, and day columns are matched by their header text, so both must use the same
    ''' spelling.
    ''' </summary>
    Private Sub cmdLoadAvailableTeachersFromTimeTable_Click(sender As Object, e As EventArgs) Handles cmdLoadAvailableTeachersFromTimeTable.Click
        Me.Cursor = Cursors.WaitCursor
        ' Each source table is loaded only on first use and then reused on later clicks.
        If IsNothing(TimeTable_) Then
            CopyTableTimeTable_()
        End If
        If IsNothing(Teachers_) Then
            CopyTableTeachers_()
        End If
        If IsNothing(tblUsers_) Then
            CopytblUsersTable_()
        End If
        If IsNothing(Settings_) Then
            CopyTableSettings_()
        End If
        ' Only days8 from the first settings row is read below; it lists the day names that have
        ' eight periods.
        Dim reusableListOfSubsPeriods = (From st In Settings_
                                         Select per7 = st("per7"), per8 = st("per8"), days8 = st("days8")).ToList

        ' Days are taken from the whole timetable, not per teacher, so every teacher is checked
        ' against the same ordered day list.
        Dim uniqueDays As List(Of Object) = (From tt In TimeTable_ Order By tt("Day") Select tt("Day")).Distinct.ToList
        Dim uniqueTeacherNames = (From tt In TimeTable_ Order By tt("TeacherName") Select tt("TeacherName")).Distinct.ToList
        For Each teacherName As String In uniqueTeacherNames

            For Each row As DataGridViewRow In dgvTeacherAvailability.Rows
                If row.Cells("Ονοματεπώνυμο").Value = teacherName Then
                    Dim hasZero As Boolean = False
                    For Each column As DataGridViewColumn In dgvTeacherAvailability.Columns
                        If column.HeaderText <> "Ονοματεπώνυμο" Then
                            ' If any slot in the row is already 1, the loop stops early and the
                            ' next block sets every slot in the row to 1.
                            If dgvTeacherAvailability(column.Index, row.Index).Value = 1 Then
                                hasZero = True
                                Exit For
                            End If
                        End If
                    Next

                    If hasZero Then
                        For Each column As DataGridViewColumn In dgvTeacherAvailability.Columns
                            If column.HeaderText <> "Ονοματεπώνυμο" Then
                                dgvTeacherAvailability(column.Index, row.Index).Value = 1
                            End If
                        Next
                    End If
                End If
            Next

            ' The inner joins keep only entries whose teacher has a Teachers_ row whose PMP
            ' matches a tblUsers_ userPMP. Unmatched teachers therefore yield zero entries and
            ' keep their row unchanged.
            Dim teacherPeriods = (From tt In TimeTable_
                                  Join tch In Teachers_ On tt("TeacherName") Equals tch("FullName")
                                  Join tbu In tblUsers_ On tch("PMP") Equals tbu("userPMP")
                                  Where tt("TeacherName") = teacherName
                                  Select Day = tt("Day"), Period = tt("Period")
                                 ).ToList

            ' Exactly 40 entries zero every slot. A teacher with zero or one entry falls through
            ' both branches untouched.
            If teacherPeriods.Count = 40 Then
                For Each row As DataGridViewRow In dgvTeacherAvailability.Rows
                    If row.Cells("Ονοματεπώνυμο").Value = teacherName Then

                        For Each column As DataGridViewColumn In dgvTeacherAvailability.Columns
                            If column.HeaderText <> "Ονοματεπώνυμο" Then
                                dgvTeacherAvailability(column.Index, row.Index).Value = 0
                            End If
                        Next
                    End If
                Next
            ElseIf teacherPeriods.Count > 1 Then
                For Each dayToFind As String In uniqueDays

                    Dim days = (From ta In teacherPeriods
                                Where ta.Day = dayToFind
                                Select ta).ToList

                    ' A day with a single entry is never zeroed.
                    If days.Count > 1 Then
                        Dim amount As Integer = 7

                        ' The day counts as full at 8 entries when its name appears inside the
                        ' days8 text, otherwise at 7.
                        If reusableListOfSubsPeriods.FirstOrDefault.days8.ToString.Contains(dayToFind) Then
                            amount = 8
                        End If

                        ' A day whose entry count equals the full amount has all its columns
                        ' zeroed. Any other count goes to the consecutive-run check.
                        If days.Count = amount Then

                            For Each row As DataGridViewRow In dgvTeacherAvailability.Rows
                                If row.Cells("Ονοματεπώνυμο").Value = teacherName Then
                                    For Each column As DataGridViewColumn In dgvTeacherAvailability.Columns
                                        If column.HeaderText <> "Ονοματεπώνυμο" Then

                                            ' Columns are matched to the day by the first three
                                            ' de-accented, upper-cased letters of the header and
                                            ' of the day name. Example: "Τρίτη" matches a header
                                            ' starting "Τρί".
                                            Dim day2Check = frmSelectTeacher.RemoveDiacritics(Strings.Left(column.HeaderText, 3)).ToString.ToUpper
                                            Dim day2Compare = frmSelectTeacher.RemoveDiacritics(dayToFind).ToString.ToUpper
                                            day2Compare = Strings.Left(day2Compare, 3)
                                            If day2Check = day2Compare Then

                                                dgvTeacherAvailability(column.Index, row.Index).Value = 0
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        Else
                            Dim periodFall1_8 As Boolean = False
                            Dim periodFall7_13 As Boolean = False
                            ' Sorting matters because GetConsecutiveNumbers only finds runs of
                            ' adjacent list items that go up by one.
                            Dim groupedPeriods = (From a In days
                                                  Order By a.Period
                                                  Select a.Period
                                             ).ToList

                            'WE TAKE THE LONGEST RUN OF CONSECUTIVE PERIODS
                            Dim periodsMissing As List(Of Integer) = GetConsecutiveNumbers(groupedPeriods)


                            Dim containsConsecutives As Boolean = False
                            ' Only a run of two or more periods can zero part of a day.
                            If periodsMissing.Count > 1 Then
                                containsConsecutives = True
                            End If
                            If containsConsecutives Then

                                Dim teachersWithPeriodsToLookat = (From a In days
                                                                   Where periodsMissing.Contains(a.Period) AndAlso a.Period >= 1 AndAlso a.Period <= 8).ToList
                                ' Example run [8,9]: one period falls in 1..8, so the fallback
                                ' range 7..15 is checked. It finds both periods, so the morning
                                ' flag is set.
                                If teachersWithPeriodsToLookat.Count <= 1 Then
                                    Dim teachersWithPeriodsToLookatCover1to8other = (From a In days
                                                                                     Where periodsMissing.Contains(a.Period) AndAlso a.Period >= 7 AndAlso a.Period <= 15).ToList

                                    If teachersWithPeriodsToLookatCover1to8other.Count > 0 Then
                                        periodFall1_8 = True
                                    End If
                                Else
                                    periodFall1_8 = True
                                End If

                                ' For the same run [8,9], only 9 is in 9..15, and the 7..15
                                ' fallback again sets the afternoon flag, so both halves are
                                ' zeroed. A run such as [3,4] sets only the morning flag.
                                teachersWithPeriodsToLookat = (From a In days
                                                               Where periodsMissing.Contains(a.Period) AndAlso a.Period >= 9 AndAlso a.Period <= 15).ToList
                                If teachersWithPeriodsToLookat.Count <= 1 Then
                                    Dim teachersWithPeriodsToLookatCover7to15other = (From a In days
                                                                                      Where periodsMissing.Contains(a.Period) AndAlso a.Period >= 7 AndAlso a.Period <= 15).ToList

                                    If teachersWithPeriodsToLookatCover7to15other.Count > 0 Then
                                        periodFall7_13 = True
                                    End If
                                Else
                                    periodFall7_13 = True
                                End If
                            End If

                            If periodFall1_8 = True Or periodFall7_13 = True Then
                                For Each row As DataGridViewRow In dgvTeacherAvailability.Rows
                                    If row.Cells("Ονοματεπώνυμο").Value = teacherName Then
                                        For Each column As DataGridViewColumn In dgvTeacherAvailability.Columns
                                            If column.HeaderText <> "Ονοματεπώνυμο" Then
                                                Dim day2Check As String = frmSelectTeacher.RemoveDiacritics(Strings.Left(column.HeaderText, 3)).ToString.ToUpper
                                                Dim day2Compare As String = frmSelectTeacher.RemoveDiacritics(dayToFind).ToString.ToUpper
                                                day2Compare = Strings.Left(day2Compare, 3)
                                                If day2Check = day2Compare Then
                                                    ' The last five characters of the header are read as
                                                    ' a time. For example, a header ending "08:15" gives
                                                    ' hour 8.
                                                    Dim period As DateTime = Strings.Right(column.HeaderText, 5)
                                                    ' Morning columns are those up to hour 8 and
                                                    ' afternoon columns those from hour 10, so a column
                                                    ' at hour 9 is never zeroed here.
                                                    If period.Hour <= 8 And periodFall1_8 = True Then
                                                        dgvTeacherAvailability(column.Index, row.Index).Value = 0
                                                    End If

                                                    If period.Hour >= 10 And periodFall7_13 = True Then
                                                        dgvTeacherAvailability(column.Index, row.Index).Value = 0
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            End If

                        End If
                        Dim periodsCounted As Integer = 0
                    End If
                Next
            End If
        Next
        ' The wait cursor set at the start is restored only when the loop completes.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns the longest run of adjacent items that each rise by one over the previous item.
    ''' Example: [1,2,4,5,6] gives [4,5,6]. An empty input gives an empty list.
    ''' </summary>
    Public Function GetConsecutiveNumbers(numbers As List(Of Object)) As List(Of Integer)

        Dim result As New List(Of Integer)()
        Dim currentConsecutive As New List(Of Integer)()

        ' Cast unboxes rather than converts, so every item must already be a boxed Integer.
        Dim numberList As List(Of Integer) = numbers.Cast(Of Integer)().ToList()

        For i As Integer = 0 To numberList.Count - 1
            ' The first item always starts a run. A duplicate breaks the run, so [2,2,3] yields
            ' [2,3].
            If i = 0 OrElse numberList(i) = numberList(i - 1) + 1 Then
                currentConsecutive.Add(numberList(i))
            Else
                ' The strict comparison means that of two equally long runs the earlier one is
                ' kept. For example, [1,2,4,5] gives [1,2].
                If currentConsecutive.Count > result.Count Then
                    ' A copy is stored because currentConsecutive is cleared and reused on the
                    ' next line.
                    result = New List(Of Integer)(currentConsecutive)
                End If
                currentConsecutive.Clear()
                currentConsecutive.Add(numberList(i))
            End If
        Next

        ' The last run is never followed by a break inside the loop, so it is compared here.
        If currentConsecutive.Count > result.Count Then
            result = New List(Of Integer)(currentConsecutive)
        End If

        Return result
    End Function

End Class
