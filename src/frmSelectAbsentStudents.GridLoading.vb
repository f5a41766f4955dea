' Builds the student grid for one date and period and colours its rows by each student's status.
' It first waits for the save and delete background workers to finish. It then gathers the
' students of the selected class or choice group from the in-memory Students_ and StudentChoices_
' tables and ticks those with an absence recorded by this teacher. The rows are copied into a new
' DataTable, and some class students are dropped with a message. The table is bound to
' DataGridView2, and later colour passes overwrite earlier ones: activities, absences, excuse
' permits, home suspensions, then expired COVID tests. The same table is returned.
Imports System.Globalization
Imports System.Runtime.InteropServices

Partial Public Class frmSelectAbsentStudents
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Has no declared return type, so it returns Object, namely tbl, the very table bound to
    ''' DataGridView2, so the caller and the grid share its rows.
    ''' </summary>
    Private Function LoadDatagrid()
        ' DoEvents keeps the UI thread pumping messages, so the workers' completion, which is
        ' raised on this thread, can run and clear IsBusy. Without it the loop could spin forever,
        ' and the grid must not be built while either worker is still running.
        Do While bwDeleteAbsents.IsBusy = True Or bwSaveAbsents.IsBusy = True
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()
        Loop
        Me.Cursor = Cursors.Default
        Me.Cursor = Cursors.WaitCursor

        ' Gets one row per distinct student chosen below; rows may later be removed before
        ' binding.
        Dim tbl As New DataTable

            Dim TheDate As String = DateTimePicker1.Value.ToString("yyyy/MM/dd")
            ' A blank StudentChoices_ row with Choice "" used as the default of the left join, so
            ' a student with no choices still appears when their Class or AM matches.
            Dim newReason As DataRow = StudentChoices_.NewRow
            newReason("Choice") = ""

            Dim Absentdtb As New DataTable
            ' Single quotes in the teacher name are doubled so the DataTable filter expression
            ' stays valid; the period is inserted unquoted and compared as a number.
            Dim TeacherName As String = "Teacher = '" & Replace(MyModule.TeacherName, "'", "''") & "' And AbDate = '" & TheDate & "' And Period = " & lblPeriod.Text & ""
            Dim AbsentRows() As DataRow = Absence_.Select(TeacherName)
            ' CopyToDataTable throws on an empty sequence, hence the guard. With no rows Absentdtb
            ' stays an empty table, AbsentStudents is empty and no box is ticked.
            If AbsentRows.Count > 0 Then
                Absentdtb = AbsentRows.CopyToDataTable
            End If


            Dim AbsentStudents = (From Absence In Absentdtb
                                  Where Absence.Item("AbDate") = TheDate And Absence.Item("Period") = Val(lblPeriod.Text)
                                  Select Absence("studentID")).ToList
            ' The join gives one row per matching choice, so Distinct collapses duplicates of the
            ' same student. The descending 2/1 key puts real students first and the AM_Kanenas row
            ' last. Απών ticks the students whose StudentID has an absence in this period.
            Dim AllStudents = (From Students In Students_
                               Group Join StudentChoices In StudentChoices_
                               On Students("StudentID") Equals StudentChoices("StudentID") Into Group
                               From g In Group.DefaultIfEmpty(newReason)
                               Where g("Choice") = lnk_lblTmhmaSyndidaskalia.Text Or Students("Class") = lnk_lblTmhmaSyndidaskalia.Text Or Students("AM") = MyModule.AM_Kanenas
                               Order By IIf(Students("AM") = MyModule.AM_Kanenas, 1, 2) Descending, Students("LastName"), Students("FirstName")
                               Select Απών = AbsentStudents.Contains(Students("StudentID")), ΑΜ = Students("AM"), Επίθετο = Students("LastName"), Όνομα = Students("FirstName"), Τμήμα = Students("Class")
                               Distinct).ToList

            ' ΑΜ is Int64, so the later Select filters such as "ΑΜ = 1234" compare numbers rather
            ' than text.
            tbl.Columns.Add("Απών", Type.GetType("System.Boolean"))
            tbl.Columns.Add("ΑΜ", Type.GetType("System.Int64"))
            tbl.Columns.Add("Επίθετο", Type.GetType("System.String"))
            tbl.Columns.Add("Όνομα", Type.GetType("System.String"))
            tbl.Columns.Add("Τμήμα", Type.GetType("System.String"))

            For Each rStudents In AllStudents
                    Dim row As DataRow

                    row = tbl.NewRow
                    row("Απών") = rStudents.Απών
                    row("ΑΜ") = rStudents.ΑΜ
                    row("Επίθετο") = rStudents.Επίθετο
                    row("Όνομα") = rStudents.Όνομα
                    row("Τμήμα") = rStudents.Τμήμα
                    tbl.Rows.Add(row)
                Next

            ' The grid is disabled when exactly one row is listed, and enabled otherwise.
            If tbl.Rows.Count = 1 Then
                    DataGridView2.Enabled = False
                Else
                    DataGridView2.Enabled = True
                End If

            Dim MyCI As New CultureInfo("el-Gr", True)
            Dim GrWeekDay As Integer = Weekday(CDate(TheDate), FirstDayOfWeek.Sunday)
            Dim TheGreekDay As String = MyCI.DateTimeFormat.DayNames(GrWeekDay - 1)

            Dim sqlAbsentTeachers As String
            sqlAbsentTeachers = "SELECT AbscentTeachers.FullName " &
                             "FROM AbscentTeachers JOIN Substitutes ON AbDate = dte AND AbscentTeachers.FullName = SubToWho " &
                             "WHERE AbDate='" & TheDate & "' AND p" & lblPeriod.Text & "<>'' " &
                             "AND Substitutes.FullName<>'" & Replace(Sub_ExoBD, "'", "''") & "' AND Period=" & Val(lblPeriod.Text)
        Dim tbl2 As DataTable = RunSqlAccessR(sqlAbsentTeachers, -10, 0)

            Dim AbsentTeach = (From AbTeach In tbl2
                               Select AbTeach.Item("FullName")).ToList
            Dim Timetables = (From Timetable In TimeTable_
                              Where Timetable.Item("TmSynd") = lnk_lblTmhmaSyndidaskalia.Text
                              Select Timetable.Item("TmSynd")).ToList

            ' The AMs of students whose Class equals the selected label; the first character of
            ' each AM is matched against the reason keys and its last AM_Length characters against
            ' the grid's ΑΜ.
            Dim PrintPwsBrethikame = From Students In Students_
                             Where Students.Item("Class") = lnk_lblTmhmaSyndidaskalia.Text
                             Select Students.Item("AM")
            Dim ListPrintPws = PrintPwsBrethikame.ToList

            ' Per reason in ReasonToBeInOtherClass, c counts how many of the class's AMs carrying
            ' that key are still in tbl.
            If ListPrintPws.Count > 0 Then
                Dim c As Integer = 0
                For Each reasons In ReasonToBeInOtherClass
                    c = 0
                    For Each item In ListPrintPws

                        ' If AM_Length were 4, an AM of 71234 would give the filter "ΑΜ = 1234"
                        ' while its key character is "7".
                        Dim itemID As String = "ΑΜ = " & Strings.Right(item, AM_Length)

                        Dim FoundRowID As DataRow() = tbl.Select(itemID)
                        If FoundRowID.Count > 0 Then
                            If Strings.Left(item, 1) = reasons.key Then
                                c = c + 1
                            End If
                        End If
                    Next
                    ' Rows are dropped only when at least one match exists and the subject is not
                    ' in lstOther of frmSelectTmhmaSyndidaskalia, or it starts with "Αναπλήρωση".
                    If c > 0 And (My.Forms.frmSelectTmhmaSyndidaskalia.lstOther.Items.Contains(lblSubject.Text) = False Or Strings.Left(lblSubject.Text, 10) = "Αναπλήρωση") Then
                        ' AllStudents includes one extra entry beyond the counted students, so if
                        ' all the others match, nothing is removed. With 11 entries and c = 10 the
                        ' list stays whole; with c = 3 those three rows are removed.
                        If AllStudents.Count - 1 = c Then
                            'Μην κάνεις τίποτα ...για pws και ειδικό πρόγραμμα
                        Else
                            Dim msg As String = ""
                            For Each item In ListPrintPws
                                If Strings.Left(item, 1) = reasons.key Then
                                    item = Strings.Right(item, AM_Length)
                                    Dim itemAM As String = "ΑΜ = " & item & ""
                                    Dim FoundRowAM As DataRow() = tbl.Select(itemAM)
                                    ' tbl.Select returns a separate array, so removing its rows
                                    ' from tbl.Rows does not disturb this loop.
                                    For Each row As DataRow In FoundRowAM
                                        msg = msg & row("ΑΜ").ToString & " " & row("Επίθετο") & " " & row("Όνομα") & vbNewLine
                                        tbl.Rows.Remove(row)
                                    Next
                                End If
                            Next

                            ' One message per reason, naming the removed students and the reason's
                            ' value.
                            If msg <> "" Then
                                MsgBox("Ο μαθητής(ες):" & vbNewLine & msg & "παρακολουθούν το πρόγραμμα: " & reasons.value & " και έχουν αφαιρεθεί απο τη λίστα με τους μαθητές σας.", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Μαθητές σε Ειδικό Πρόγραμμα")
                            End If
                        End If
                    End If
                Next

            ' A second pass over the same class AMs, ignoring the key character and counting
            ' whatever the first pass left in tbl.
            c = 0
                For Each item In ListPrintPws
                    Dim itemAM As String = "ΑΜ = " & Strings.Right(item, AM_Length) & ""
                    Dim FoundRowAM As DataRow() = tbl.Select(itemAM)
                    If FoundRowAM.Count > 0 Then
                        c = c + 1
                    End If
                Next
                If c > 0 And (My.Forms.frmSelectTmhmaSyndidaskalia.lstOther.Items.Contains(lblSubject.Text) = False Or Strings.Left(lblSubject.Text, 10) = "Αναπλήρωση") Then
                    ' AllStudents.Count is unchanged by the removals above, while c counts only
                    ' rows still present in tbl.
                    If AllStudents.Count - 1 = c Then
                        'Μην κάνεις τίποτα ...για ειδικό πρόγραμμα
                    Else
                        Dim msg As String = ""
                        ' Removes every remaining class student found in tbl and lists them in one
                        ' general message.
                        For Each item In ListPrintPws
                            item = Strings.Right(item, AM_Length)
                            Dim itemAM As String = "ΑΜ = " & item & ""
                            Dim FoundRowAM As DataRow() = tbl.Select(itemAM)
                            For Each row As DataRow In FoundRowAM
                                msg = msg & row("ΑΜ").ToString & " " & row("Επίθετο") & " " & row("Όνομα") & vbNewLine
                                tbl.Rows.Remove(row)
                            Next
                        Next

                        If msg <> "" Then
                        MsgBox("Ο μαθητής(ες):" + vbNewLine + msg + "παρακολουθούν ειδικό πρόγραμμα και έχουν αφαιρεθεί απο τη λίστα με τους μαθητές σας.", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Μαθητές σε Ειδικό Πρόγραμμα")
                    End If
                    End If
                End If
            End If
            ' Bound only after all removals; every colouring pass below works on DataGridView2's
            ' rows, not on tbl.
            DataGridView2.DataSource = tbl


            ' Each ActAM of the activities of this date and period is split on commas, and each
            ' part is compared numerically with the trimmed AM of every grid row.
            Dim Activities = From Activity In Activities_
                             Where Activity.Item("ActAM").ToString <> CStr(MyModule.AM_Kanenas) _
                             AndAlso Split(Activity("ActDate"), ";").Contains(TheDate) AndAlso Split(Activity("ActPeriod"), ";").Contains(lblPeriod.Text)
                             Select Split(Activity.Item("ActAM"), ",")
            ' Each activity yields an array of AM parts, and each part is matched against every
            ' grid row.
            For Each SelectedClassInSelectedActivities In Activities.ToList
                For Each item In SelectedClassInSelectedActivities
                        ' The text part is converted implicitly to Integer for the numeric
                        ' comparison below.
                        Dim TheIntClassToSelect As Integer = item
                        Dim TheStudent As Long
                        For Each rw As DataGridViewRow In DataGridView2.Rows
                            Dim AMString = Strings.Right(rw.Cells("ΑΜ").Value.ToString, AM_Length)
                            ' Long.TryParse sets TheStudent to 0 when the text is not a number, so
                            ' such a row only matches a part equal to 0.
                            Long.TryParse(AMString, TheStudent)
                            If TheStudent = item Then
                                For Each TheCell As DataGridViewCell In rw.Cells
                                    ' All cells of a matching row, the ΑΜ and Απών cells included,
                                    ' are painted, which the later passes test for.
                                    TheCell.Style.BackColor = Color.DarkGoldenrod
                                Next
                            End If
                        Next
                Next
            Next

            ' Unlike AbsentStudents, this absence query is not limited to this teacher, so any
            ' absence in this date and period counts.
            Dim Absentstudents1 = (From Absence In Absence_
                                   Where Absence.Item("AbDate") = TheDate And Absence.Item("Period") = Val(lblPeriod.Text)
                                   Select Absence.Item("studentID")).ToList
            Dim Photo_ToBres_Students = (From Student In Students_
                                         Where Absentstudents1.Contains(Strings.Right(Student.Item("AM").ToString, AM_Length))
                                         Select Strings.Right(Student.Item("AM"), AM_Length)).ToList

            For Each row As DataGridViewRow In DataGridView2.Rows
                Dim rowItem As Long = row.Cells("ΑΜ").Value
                ' The grid's Long AM is compared with the list of AM suffixes taken from
                ' Students_.
                If Photo_ToBres_Students.Contains(rowItem) Then
                For Each cell As DataGridViewCell In row.Cells()
                    ' On rows marked by an activity, the ΑΜ and Απών cells keep DarkGoldenrod, so
                    ' the activity stays visible while the other cells take the new colour.
                    If cell.Style.BackColor = Color.DarkGoldenrod Then
                        If cell.OwningColumn.Name <> "ΑΜ" And cell.OwningColumn.Name <> "Απών" Then
                            cell.Style.BackColor = Color.Red
                        End If
                    Else
                        cell.Style.BackColor = Color.Red
                    End If
                    Next
                End If
            Next


        ' Runs the same absence query as the red pass, so it repaints those rows green, and the
        ' next pass repaints them yellow; the last of the three sets the colour shown.
        Dim Absentstudents2 = (From Absence In Absence_
                               Where Absence.Item("AbDate") = TheDate And Absence.Item("Period") = Val(lblPeriod.Text)
                               Select Absence.Item("studentID")).ToList
        Dim Photo_ToBres_Students2 = (From Student In Students_
                                      Where Absentstudents2.Contains(Strings.Right(Student.Item("AM").ToString, AM_Length))
                                      Select Strings.Right(Student.Item("AM"), AM_Length)).ToList

        For Each row As DataGridViewRow In DataGridView2.Rows
            Dim rowItem As Long = row.Cells("ΑΜ").Value
            If Photo_ToBres_Students2.Contains(rowItem) Then
                For Each cell As DataGridViewCell In row.Cells()
                    If cell.Style.BackColor = Color.DarkGoldenrod Then
                        If cell.OwningColumn.Name <> "ΑΜ" And cell.OwningColumn.Name <> "Απών" Then
                            cell.Style.BackColor = Color.Green
                        End If
                    Else
                        cell.Style.BackColor = Color.Green
                    End If
                Next
            End If
        Next

        Dim Absentstudents3 = (From Absence In Absence_
                               Where Absence.Item("AbDate") = TheDate And Absence.Item("Period") = Val(lblPeriod.Text)
                               Select Absence.Item("studentID")).ToList
        Dim Photo_ToBres_Students3 = (From Student In Students_
                                      Where Absentstudents3.Contains(Strings.Right(Student.Item("AM").ToString, AM_Length))
                                      Select Strings.Right(Student.Item("AM"), AM_Length)).ToList

        For Each row As DataGridViewRow In DataGridView2.Rows
            Dim rowItem As Long = row.Cells("ΑΜ").Value
            If Photo_ToBres_Students3.Contains(rowItem) Then
                For Each cell As DataGridViewCell In row.Cells()
                    If cell.Style.BackColor = Color.DarkGoldenrod Then
                        If cell.OwningColumn.Name <> "ΑΜ" And cell.OwningColumn.Name <> "Απών" Then
                            cell.Style.BackColor = Color.Yellow
                        End If
                    Else
                        cell.Style.BackColor = Color.Yellow
                    End If
                Next
            End If
        Next




        ' Called before tblExcusePermit_ is read. Every studentID in that table is used, with no
        ' date or period filter here.
        CopyTabletblExcusePermit_()
        Dim ExcusePermit = (From ex_Permit In tblExcusePermit_
                            Select ex_Permit.Item("studentID")).ToList

        Dim Photo_ToBres_Students4 = (From Student In Students_
                                      Where ExcusePermit.Contains(Strings.Right(Student.Item("AM").ToString, AM_Length))
                                      Select Strings.Right(Student.Item("AM"), AM_Length)).ToList

        ' The same rule applies here: activity cells in ΑΜ and Απών stay DarkGoldenrod, and every
        ' other cell of the row turns PaleVioletRed.
        For Each row As DataGridViewRow In DataGridView2.Rows
            Dim rowItem As Long = row.Cells("ΑΜ").Value
            If Photo_ToBres_Students4.Contains(rowItem) Then
                For Each cell As DataGridViewCell In row.Cells()
                    If cell.Style.BackColor = Color.DarkGoldenrod Then
                        If cell.OwningColumn.Name <> "ΑΜ" And cell.OwningColumn.Name <> "Απών" Then
                            cell.Style.BackColor = Color.PaleVioletRed
                        End If
                    Else
                        cell.Style.BackColor = Color.PaleVioletRed
                    End If
                Next
            End If
        Next

        ' Selects delay rows for this period flagged Suspended_home = 1. Period is the only filter
        ' in this query, so any date matches.
        Dim sqlDelay As String = "SELECT * FROM Absence_Delay WHERE Period = " & Val(lblPeriod.Text) & " AND Suspended_home=1"
        Dim dtblDelay As DataTable = RunSqlAccessR(sqlDelay, -10, 0)

        Dim DelayPermit = (From h_Delay In dtblDelay
            Select h_Delay.Item("studentID")).ToList

        Dim Photo_ToBres_Students5 = (From Student In Students_
            Where DelayPermit.Contains(Strings.Right(Student.Item("AM").ToString, AM_Length))
            Select Strings.Right(Student.Item("AM"), AM_Length)).ToList

        ' Rows found here are painted Brown, overriding the earlier passes except the activity
        ' colour on ΑΜ and Απών.
        For Each row As DataGridViewRow In DataGridView2.Rows
            Dim rowItem As Long = row.Cells("ΑΜ").Value
            If Photo_ToBres_Students5.Contains(rowItem) Then
                For Each cell As DataGridViewCell In row.Cells()
                    If cell.Style.BackColor = Color.DarkGoldenrod Then
                        If cell.OwningColumn.Name <> "ΑΜ" And cell.OwningColumn.Name <> "Απών" Then
                            cell.Style.BackColor = Color.Brown
                        End If
                    Else
                        cell.Style.BackColor = Color.Brown
                    End If
                Next
            End If
        Next

        'Here we will check if test covid is expired or not so we config to manage the test covid
            Dim sqlCovidtest As String = "SELECT AllowManageOfCovidTests FROM Settings"
            ' Rows(0) requires the Settings table to return at least one row. A DBNull flag is
            ' treated as False.
            Dim dtblChangeCovidTest As DataTable = RunSqlAccessR(sqlCovidtest, -10, 0)
            Dim AllowManageOfCovidTests As Boolean = False
            If Not IsDBNull(dtblChangeCovidTest.Rows(0)("AllowManageOfCovidTests")) Then
                If dtblChangeCovidTest.Rows(0)("AllowManageOfCovidTests") Then
                    AllowManageOfCovidTests = True
                End If
            End If
            If AllowManageOfCovidTests = True Then
                ' Only tests whose ExpiryDate is before the grid's date are read.
                Dim sqlCovidtests As String = "SELECT StudentAM, ExpiryDate FROM COVID_Test WHERE ExpiryDate<'" & TheDate & "'"
                Dim dtblCovidtests As DataTable = RunSqlAccessR(sqlCovidtests, -10, 0)

                ' A deferred query, so it is enumerated again for each grid row's Contains check.
                Dim itemsCtv = From sql In dtblCovidtests
                               Select sql("StudentAM")

                For Each row As DataGridViewRow In DataGridView2.Rows
                    Dim rowItem As Long = row.Cells("ΑΜ").Value
                    If itemsCtv.Contains(rowItem) Then
                        For Each cell As DataGridViewCell In row.Cells()
                            ' A default cell style's BackColor is Color.Empty, which is not a
                            ' named color, so uncoloured rows turn BlueViolet entirely. Rows
                            ' already painted by an earlier pass keep their colour except in
                            ' Επίθετο and Όνομα.
                            If cell.Style.BackColor.IsNamedColor Then
                                If cell.OwningColumn.Name = "Επίθετο" Or cell.OwningColumn.Name = "Όνομα" Then
                                    cell.Style.BackColor = Color.BlueViolet
                                End If
                            Else
                            cell.Style.BackColor = Color.BlueViolet
                            End If
                        Next
                    End If
                Next
            End If

        ' Runs after binding and colouring, once the grid holds its final rows.
        IncreaseRowHeightForWindows8NnoKeyboard()

        ' Restores the cursor set to WaitCursor at the start.
        Me.Cursor = Cursors.Default
        Return tbl
    End Function

End Class
