Imports System.Data
Imports System.Globalization

Partial Public Class frmSelectAbsentStudents
    Inherits System.Windows.Forms.Form

    Private Sub SaveAbsents()
        If DataGridView2.Enabled Then
            Dim sSQL As String
            Dim tableTaught As DataTable = New DataTable
            Dim datestr As String = DateTimePicker1.Value.ToString("yyyy/MM/dd") 'Date string from DatePicker Control
            Dim absPeriods(0) As Integer 'Total absence periods
            absPeriods(0) = Val(lblPeriod.Text) 'Add the current period (this), though if we create multiple periods, it will be re-defined in the "if-block" below

            'Check the number of periods to be saved
            '1. If we have a ΕΚΔΡΟΜΗ as Subject
            If lblSubject.Text = "Εκδρομή" Then

                'CALL FUNCTION TO ACQUIRE NUMER OF PERIODS
                DecideOrario()

                Dim x As MsgBoxResult = MsgBox("Έχετε δηλώσει εκδρομή." & vbNewLine & "Θέλετε να μεταφερθούν οι απουσίες και στις " & NoOfPer & " περιόδους;", MsgBoxStyle.YesNo, "Μεταφορά απουσιών")
                If x = MsgBoxResult.Yes Then
                    'We need to expand the absPeriods, and put the correct values
                    absPeriods(0) = 1 'Don't forget, that we have already a default value of 1 on "this period"
                    For i = 1 To NoOfPer - 1
                        ReDim Preserve absPeriods(i)
                        absPeriods(i) = absPeriods(i - 1) + 1
                    Next

                End If

            Else

                'Check if the we have to insert absences for TWO consecutive periods.

                'Return If to search for absence entry for the next class period, i.e. period + 1, has only ONE entry in DataTable
                '1a. If the AUTO saving of absences has been STOPPED. Necessary: disableautoabsence = TRUE in Settings Table

                If Val(lblPeriod.Text) = 1 Or Val(lblPeriod.Text) = 3 Or Val(lblPeriod.Text) = 5 Or Val(lblPeriod.Text) = 7 Then

                    Dim culture As CultureInfo = New CultureInfo("el-Gr", True)

                    Dim datstr As String = DateTimePicker1.Value.ToShortDateString 'Convert DatePicker1 value to String
                    Dim dayofweek As Integer = Weekday(CType(datstr, Date), FirstDayOfWeek.Sunday) 'Computer the number of weekday
                    Dim day As String = culture.DateTimeFormat.DayNames(dayofweek - 1) 'Convert namber of weekday to dayname

                    'Check if we need to update absences to if we have to insert absences for a to next class period ,However if the students is thesame.
                    'Does TeacherName has the same Tmhmata in the next class period, i.e. peiod + 1

                    Dim today As String = MyModule.GetRightTmSynd(TeacherName, DateTimePicker1.Value, lnk_lblTmhmaSyndidaskalia.Text)

                    'Check how many classes have our TeacherName in the next period, Τm
                    'Store the results in an Array of strings
                    Dim filters = From TimeTable In TimeTable_.AsEnumerable Where TimeTable("TeacherName") = TeacherName And
                                                                                  TimeTable("Period") = Val(lblPeriod.Text) + 1 And
                                                                                  TimeTable("Day") = day And
                                                                                  TimeTable("TmSynd") = today
                                  Select TimeTable("TmSynd")

                    sSQL = "SELECT disableautoabsence FROM Settings"
                    Dim DisableAuto As DataTable = MyModule.RunSqlAccessR(sSQL, -10, 0)

                    Dim DisAuto As Boolean = False
                    If Not IsDBNull(DisableAuto.Rows(0)("disableautoabsence")) Then
                        DisAuto = DisableAuto.Rows(0)("disableautoabsence")
                    End If
                    Dim bExist As Boolean = Not (MathitesSeStirixi(day, today, CInt(lblPeriod.Text)))

                    'If we have 2 lessons with our Teacher for the next period and if the auto-save feature is not disabled,
                    'and if there are no absence entries for the next class period
                    'and if our Teacher is not in the exceptional list of class periods (Stirixi) then add Teacher
                    If filters.Count = 2 And DisAuto = False And bExist = True Then
                        Dim msg As MsgBoxResult

                        msg = MsgBox("Έχετε με τους ίδιους μαθητές και την επόμενη περίοδο." & vbNewLine & "Θέλετε να μεταφερθούν οι απουσίες και στην επόμενη περίοδο;", MsgBoxStyle.YesNo, "Μεταφορά απουσιών")
                        If msg = MsgBoxResult.Yes Then
                            'Expand array
                            ReDim Preserve absPeriods(1)
                            absPeriods(1) = absPeriods(0) + 1 'Absence for the next period

                        End If

                    End If

                End If

            End If


            For Each absper In absPeriods

                Dim collectStudents As List(Of String) = New List(Of String)
                For Each rowStudent As DataGridViewRow In DataGridView2.Rows
                    If rowStudent.Cells("ΑΜ").Value <> MyModule.AM_Kanenas Then
                        collectStudents.Add(rowStudent.Cells("ΑΜ").Value)
                    End If
                Next

                Dim AllStudentsAM As List(Of Object) = (From Student In Students_.AsEnumerable Where collectStudents.Contains(Student("AM"))
                                                        Select Student("StudentID")).ToList

                Dim AllStudentsClass = From Student In Students_.AsEnumerable Where collectStudents.Contains(Student("AM"))
                                       Select Student("Class")

                Dim AllStudentsChoices = From StudentChoice In StudentChoices_.AsEnumerable Where AllStudentsAM.Contains(StudentChoice("StudentID"))
                                         Select StudentChoice("Choice")

                Dim MegeStudents As List(Of Object) = AllStudentsClass.Union(AllStudentsChoices).ToList()

                'Check if a specific students has already absence from the same class and period, but from the different teacher.
                'The reason for this, is to check if we enter the absences for the correct period. 
                'Νotice: The checking is made for every students found absent added to the MainGrid
                Dim sStr As String = "SELECT * FROM Absence WHERE AbDate='" & datestr & "' AND Period = " & absper & " AND Teacher <> '" & TeacherName & "'"
                Dim RunSQL As DataTable = MyModule.RunSqlAccessR(sStr, -10, 0)
                Dim absentQ = From Absence In RunSQL.AsEnumerable Where AllStudentsAM.Contains(Absence("StudentID")) And MegeStudents.Contains(Absence("TmSynd")) And Absence("Period") = absper
                              Select StudentID = Absence("StudentID"), TmSynd = Absence("TmSynd"), Subject = Absence("Subject"), Teacher = Absence("Teacher")

                If absentQ.Count > 0 Then
                    MsgBox("Κάποιος άλλος έχει ήδη πάρει παρουσίες για μερικούς ή όλους τους μαθητές για αυτή τη περίοδο. Παρακλώ επιβεβαιώστε ότι λαμβάνετε παρουσίες για τη σωστή περίοδο και τους σωστούς μαθητές." & vbNewLine &
                           "   - Καθηγητής/τρια: " & absentQ(0).Teacher & " " & vbNewLine &
                           "   - Τμήμα/Συνδιδασκαλία: " & absentQ(0).TmSynd & " " & vbNewLine &
                           "   - Μάθημα: " & absentQ(0).Subject & vbNewLine &
                           "Παρακαλώ διευκρινήστε με τη γραμματεία και τον/την " & absentQ(0).Teacher & vbNewLine &
                           "Οι απουσίες σας θα καταχωρηθούν κανονικά.", MsgBoxStyle.Critical, "Διπλή καταγραφή παρουσιών")
                End If


                If Not AddTmSynd Then

                    sSQL = "DELETE FROM Absence WHERE (((Absence.AbDate)='" & datestr & "') AND ((Absence.Period)=" & absper & ") AND ((Absence.Teacher)='" & TeacherName & "'));"

                    RunSqlAccessR(sSQL, -10, 0)

                    'Delete entries from the TempTabelAbsence, i.e. the DataTable "Absence_" in which we merge the newly inserted absence entries
                    'Realize the task with the ".Select.Where" method, instead of the ".Delete" , because this seems to a bug.
                    Dim condition = "Teacher = '" & TeacherName & "' And AbDate = '" & datestr & "' And Period = " & absper & ""
                    Dim resultrows = Absence_.Select(condition)

                    For row = 0 To resultrows.Count - 1
                        Absence_.Rows.Remove(resultrows(row))
                    Next
                Else

                    sSQL = "DELETE FROM Absence WHERE (((Absence.AbDate)='" & datestr & "') AND ((Absence.Period)=" & absper & ") AND ((Absence.Teacher)='" & TeacherName & "') AND ((Absence.TmSynd)='" & lnk_lblTmhmaSyndidaskalia.Text & "'));"
                    RunSqlAccessR(sSQL, -10, 0)

                    'Delete entries from the TempTabelAbsence, i.e. the DataTable "Absence_" in which we merge the newly inserted absence entries
                    'Realize the task with the ".Select.Where" method, instead of the ".Delete" , because this seems to a bug.
                    Dim condition = "Teacher = '" & TeacherName & "' And AbDate = '" & datestr & "' And Period = " & absper & " And TmSynd = '" & lnk_lblTmhmaSyndidaskalia.Text & "'"
                    Dim resultrows = Absence_.Select(condition)

                    For row = 0 To resultrows.Count - 1
                        Absence_.Rows.Remove(resultrows(row))
                    Next

                End If

                'Checked-Marked students to delete them from grid, and then add them in database.
                Dim DVexcludes As DataTable

                DVexcludes = DataGridView2.DataSource

                Dim filterExcludes As String = "Απών = true"
                Dim rowExcludes As DataRow() = DVexcludes.Select(filterExcludes)

                Dim r As DataRow
                Dim Str As String

                Str = Nothing
                For Each r In rowExcludes
                    Str = Str & r.Item("ΑΜ").ToString & ","
                Next
                If Not IsNothing(Str) Then
                    Str = Strings.Left(Str, Len(Str) - 1)
                End If

                'Set few variable to pass later to Taught Material table
                Dim DateAnggliaGr As DateTime
                Dim dateAbsInsert As Date
                Dim formats As String
                Dim culture As CultureInfo = New CultureInfo("el-Gr", True)
                dateAbsInsert = DateTimePicker1.Value.ToShortDateString 'Convert DatePicker1 value to String
                DateAnggliaGr = DateTime.ParseExact(dateAbsInsert, "d/M/yyyy", culture)
                formats = culture.DateTimeFormat.DayNames(Weekday(dateAbsInsert, FirstDayOfWeek.Sunday) - 1)

                Dim sSubject As String
                sSubject = lblSubject.Text
                Dim excArray() As String

                excArray = Split(Str, ",")

                Dim AllStudentIDExclude = From Students In Students_.AsEnumerable Where excArray.Contains(Students("AM"))
                                          Select Students("StudentID")

                Dim StudentIDs As List(Of Object) = AllStudentIDExclude.ToList

                'If explodes group can be entered n the Absence table with an AM = "99",then
                ' I can insert everyone the directly into Absence table.
                Dim dbPath As String = MyModule.Decrypt(My.Settings.DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER")

                sSQL = "INSERT INTO Absence ( StudentID, AbDate, TmSynd, Subject, Period, Teacher, Delay, ExcusePermit, Uniform, Disturb, GoneToActivity ) SELECT Students.StudentID, '" & datestr & "', '" & lnk_lblTmhmaSyndidaskalia.Text & "', '" & sSubject & "', " & absper & ", '" & TeacherName & "', " & 0 & ", " & 0 & ", " & 0 & ", " & 0 & ", " & 0 & " FROM Students WHERE (((Students.[AM]) In (" & Str & ")));"
                RunSqlAccessR(sSQL, -10, 0)

                sSQL = "SELECT * FROM Absence WHERE AbDate='" & datestr & "' and TmSynd= '" & lnk_lblTmhmaSyndidaskalia.Text & "' And Subject= '" & sSubject & "' And Period = " & absper & " And Teacher='" & TeacherName & "'"

                Dim goneToAct As String
                Dim goneToActivity As Boolean = False
                Dim table As DataTable

                goneToAct = "SELECT GoneToActivity FROM Settings"
                table = MyModule.RunSqlAccessR(goneToAct, -10, 0)

                If Not IsDBNull(table.Rows(0)("GoneToActivity")) Then
                    If table.Rows(0)("GoneToActivity") Then
                        goneToActivity = True
                    End If
                End If
                'If goneToActivity is true then GoneToActivity = 1 for the absent students found in Activities.ActAM
                If goneToActivity = True And Not (sSubject = "Υπευθυνότητα Τμήματος" Or sSubject = "Εκδρομή" Or sSubject = "Εκκλησιασμός" Or sSubject = "Εκδήλωση") Then

                    Dim absenceTeacherAll As DataTable
                    Dim allActivityArray As DataTable
                    Dim AM_Student As String
                    Dim AMActivity As Long

                    absenceTeacherAll = MyModule.RunSqlAccessR(sSQL, -10, 0) 'The completed table

                    allActivityArray = MyModule.RunSqlAccessR("SELECT ActPeriod, ActDate, ActTmSynd, ActAM FROM Activities WHERE AbsenceSetByClassTeacher=0", -10, 0) 'get everything from Activities

                    'This step replaces the ";" separated list of the ActPeriod field with a "first - last" range
                    For Each rowAct As DataRow In allActivityArray.Rows
                        rowAct("ActPeriod") = Split(rowAct("ActPeriod"), ";")(0) & " - " & Split(rowAct("ActPeriod"), ";")(Split(rowAct("ActPeriod"), ";").Length - 1)

                        If rowAct("ActPeriod") = "99 - 99" Then
                            rowAct("ActPeriod") = "Εκτός ωραρίου σχολείου"
                        End If
                    Next

                    'This step removes from the allActivityArray, the dates, on which the absence teacher exists
                    Dim absenceDeleted() As DataRow = Nothing

                    For Each rowAct As DataRow In allActivityArray.Rows
                        Dim allDatesArray() As String

                        Dim TwoArr() As String 'Array, which holds periods, derived from the Activities, in which the specific class is selected
                        Dim Loop2 As Integer = 0 'Counter for the Loop assigning values to TwoArr

                        allDatesArray = Split(rowAct("ActDate"), ";") 'Array, which holds all dates of each Activity chosen
                        TwoArr = Nothing
                        If rowAct("ActPeriod") = "Εκτός ωραρίου σχολείου" Then
                            ReDim TwoArr(0)
                            TwoArr(0) = "99"
                        Else
                            For num As Object = Int(Split(rowAct("ActPeriod"), "-")(0)) To Int(Split(rowAct("ActPeriod"), "-")(1))
                                ReDim Preserve TwoArr(Loop2)
                                TwoArr(Loop2) = num
                                Loop2 += 1
                            Next

                        End If

                        'Check if the absence entry for the specific teacher's date and period exists in the Activities
                        'If not, then mark it for removal
                        Dim DelNext As Boolean = False

                        If Not allDatesArray.Contains(datestr) Then
                            If IsNothing(absenceDeleted) Then
                                ReDim absenceDeleted(0)
                            Else
                                ReDim Preserve absenceDeleted(absenceDeleted.Count)
                            End If
                            absenceDeleted(absenceDeleted.Count - 1) = rowAct
                            DelNext = True

                        End If

                        If DelNext = False Then
                            If Not TwoArr.Contains(CStr(absper)) Then
                                If IsNothing(absenceDeleted) Then
                                    ReDim absenceDeleted(0)
                                Else
                                    ReDim Preserve absenceDeleted(absenceDeleted.Count)
                                End If
                                absenceDeleted(absenceDeleted.Count - 1) = rowAct
                            End If
                        End If

                    Next

                    'Remove absence entries in the table, meaning, useless for the rest of the actions
                    If Not IsNothing(absenceDeleted) Then
                        For Each act In absenceDeleted
                            allActivityArray.Rows.Remove(act)
                        Next
                    End If

                    'Update the absence with the value of 1 on the GoneToActivity field
                    For Each absentAct In allActivityArray.Rows

                        For Each absStudent In absenceTeacherAll.Rows

                            sStr = "SELECT AM From Students Where StudentID = " & absStudent("StudentID")
                            AM_Student = CType(MyModule.RunSqlAccessR(sStr, -10, 0), DataTable).Rows(0)("AM")

                            Dim amstr As String = Microsoft.VisualBasic.Strings.Right(AM_Student, AM_Length)
                            Long.TryParse(amstr, AMActivity)

                            If Split(absentAct("ActAM").ToString, ",").Any(Function(a) Val(Microsoft.VisualBasic.Right(a, AM_Length)) = AMActivity) Then
                                sStr = "UPDATE Absence SET GoneToActivity = 1 WHERE AbsenceID= " & absStudent("AbsenceID")
                                RunSqlAccessR(sStr, -10, 0)
                            End If
                        Next

                    Next

                End If

                'Check if ExcusePermit is TRUE in Settings.ExcusePermit
                'Then update the absence by searching for student in ExcusePermits
                'If a student is registered in the list, then the procedure READ-ONLY for the students and set "YES" in the ExcusePermit field
                sSQL = "SELECT ExcusePermit FROM Settings"
                Dim table2 As DataTable
                table2 = MyModule.RunSqlAccessR(sSQL, -10, 0)

                Dim bExcusePermit As Boolean = False
                If Not IsDBNull(table2.Rows(0)("ExcusePermit")) Then
                    If table2.Rows(0)("ExcusePermit") Then
                        bExcusePermit = True
                    End If
                End If
                If bExcusePermit = True Then
                    'We have to set the entry ExcusePermit to TRUE for the students in the tblExcusePermits
                    'Get the absences for all the students
                    'Extract list of students who are in the ExcusePermit list and set to 'yes' for the corresponding students
                    sSQL = "SELECT * FROM Absence WHERE AbDate='" & datestr & "' and TmSynd= '" & lnk_lblTmhmaSyndidaskalia.Text & "' And Subject= '" & sSubject & "' And Period = " & absper & " And Teacher='" & TeacherName & "'"
                    Dim absenceTeacherAll As DataTable
                    absenceTeacherAll = MyModule.RunSqlAccessR(sSQL, -10, 0)

                    CopyTabletblExcusePermit_()
                    Dim ExcPerQuery = From ExcusePermit In tblExcusePermit_.AsEnumerable Where ExcusePermit("WeekDay") = datestr
                                      Select ExcusePermit("studentID")
                    Dim listExps As List(Of Object) = ExcPerQuery.ToList

                    'Create the list with the students for special reasons. Before their leave
                    Dim StudentsAMExc = From Student In Students_.AsEnumerable Where listExps.Contains(Student("StudentID"))
                                        Select Microsoft.VisualBasic.Right(Student("AM"), MyModule.AM_Length)

                    Dim listExcPer As List(Of String) = StudentsAMExc.ToList

                    For i As Integer = 0 To listExcPer.Count - 1
                        For Each exs In absenceTeacherAll.Rows
                            sStr = "SELECT AM From Students Where StudentID = " & exs("StudentID")
                            Dim AMR As String = CType(MyModule.RunSqlAccessR(sStr, -10, 0), DataTable).Rows(0)("AM")

                            If listExcPer(i) = Microsoft.VisualBasic.Right(AMR, MyModule.AM_Length) Then
                                Dim UpdateExcusePermit As String
                                UpdateExcusePermit = "UPDATE Absence SET ExcusePermit = 1 WHERE AbsenceID= " & exs("AbsenceID")
                                MyModule.RunSqlAccessR(UpdateExcusePermit, -10, 0)
                            End If
                        Next
                    Next

                End If


                'Merge the saved absences into Absence_
                sSQL = "SELECT * FROM Absence WHERE AbDate='" & datestr & "' and TmSynd= '" & lnk_lblTmhmaSyndidaskalia.Text & "' And Subject= '" & sSubject & "' And Period = " & absper & " And Teacher='" & TeacherName & "'"
                Absence_.PrimaryKey = {Absence_.Columns("AbsenceID")}
                Absence_.Merge(CType(MyModule.RunSqlAccessR(sSQL, -10, 0), DataTable))

                'Check if the taughtmaterial exists in TaughtMaterial table
                Dim filterBookSubject As String = "Dte = #" & dateAbsInsert.ToString("yyyy/MM/dd") & "# And Teacher = '" & TeacherName & "' And Period =" & absper

                Dim bookSbj() As DataRow = TaughtMaterial_.Select(filterBookSubject)

                If bookSbj.Count > 0 Then
                    bookSbj(0)("Subject") = sSubject
                    bookSbj(0)("TmSynd") = lnk_lblTmhmaSyndidaskalia.Text
                    sSQL = "UPDATE TaughtMaterial SET Subject = '" & sSubject & "', TmSynd = '" & lnk_lblTmhmaSyndidaskalia.Text & "' WHERE Dte = '" & dateAbsInsert.ToString("yyyy/MM/dd") & "' And Teacher = '" & TeacherName & "' And Period =" & absper & ";"
                    MyModule.RunSqlAccessR(sSQL, -10, 0)
                End If

            Next

        End If

    End Sub

End Class
