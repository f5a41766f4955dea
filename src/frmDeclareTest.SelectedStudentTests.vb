' Refreshes the selected student's tests and activity notice each time a different row is picked
' in dgvStudents. It collects the student's classes and activity choices from Students_ and
' StudentChoices_ and binds every matching test in tblDeclareTest_ to dgvStudentTests. It then
' searches Activities_ for an activity on the chosen date and shows it in txtActivityMessage. The
' date and class come either from the custom-declaration controls or from the current rows of
' dgvAllOrAvailableDates and dgvClassesITeach, so nothing runs until dgvAllOrAvailableDates has a
' DataSource.
Partial Public Class frmDeclareTest
    Inherits System.Windows.Forms.Form

    Private Sub dgvStudents_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvStudents.SelectionChanged
        ' While the grid is rebound, or the form disposed, Mono raises this with no current row.
        If dgvStudents.Rows.Count > 0 AndAlso dgvStudents.CurrentRow IsNot Nothing AndAlso Not Disposing Then
            ' With no bound dates grid there is no date to check, so both the test list and the
            ' activity message are left unchanged.
            If Not IsNothing(dgvAllOrAvailableDates.DataSource) Then
                'Έλεγχος για δραστηριότητα που πρέπει να προσέξει ο καθηγητής, έτσι ώστε ο μαθητής να μην απουσιάσει από το διαγώνισμα
                'Ελέγχει τόσο για δηλωμένα διαγωνίσματα όσο και για διαγωνίσματα που σκοπεύει ο καθηγητής να δηλώσει

                'Μεταβλητές
                Dim ParseFrCalendar As Date
                Dim dSelTmSynd As String
                Dim dSelPeriod As Integer
                Dim dSelStudentAM As Integer


                ' Custom mode reads the typed date and class instead of grid rows, so it still
                ' works when the wanted date is not listed in dgvAllOrAvailableDates.
                If chkCustomDeclaration.Checked = True Then
                    'Πάρε την ημερομηνία
                    ParseFrCalendar = dtAllOrAvailableDatesDate.Value

                    dSelTmSynd = cbClassesITeachTmSynd.Text
                    dSelPeriod = Val(cbAllOrAvailableDatesPeriod.Text)
                Else
                    'Πάρε την ημερομηνία
                    ParseFrCalendar = CDate(dgvAllOrAvailableDates.CurrentRow.Cells("Ημερομηνία").Value)

                    dSelTmSynd = dgvClassesITeach.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value
                    dSelPeriod = dgvAllOrAvailableDates.CurrentRow.Cells("Περ.").Value
                End If

                ' AM is the key used below against Students_ and against the comma-separated ActAM
                ' lists.
                dSelStudentAM = dgvStudents.CurrentRow.Cells("AM").Value
                ' In a .NET custom format "/" becomes the current culture's date separator, so
                ' this string equals ActDate only if ActDate was stored with the same separator.
                Dim SelectedDate As String = ParseFrCalendar.ToString("yyyy/MM/dd")

                ' The student's chosen activity names are later compared with tstTmSynd, so a
                ' chosen activity pulls in its tests just as a class does.
                Dim Activities = (From StudentChoices In StudentChoices_.AsEnumerable() Join Students In Students_.AsEnumerable() On StudentChoices("StudentID") Equals Students("StudentID") Where Students("AM") = dSelStudentAM Select StudentChoices("Choice")).ToList

                ' "From g In Group" flattens the groups back into rows, so a class listed twice
                ' for the student appears twice; this is harmless because the list is only used
                ' with Contains.
                Dim Tmsyndlessons = (From Students In Students_.AsEnumerable() Group By AM = Students("AM"), [Class] = Students("Class") Into Group From g In Group Where g("AM") = dSelStudentAM Select g("Class")).ToList

                Dim DeclaredClasses = (From Student In Students_.AsEnumerable() Join tblDeclareTest In tblDeclareTest_.AsEnumerable() On Student("Class") Equals tblDeclareTest("tstTmSynd") Where Student("AM") = dSelStudentAM Select Student("Class")).Distinct.ToList
                If Not DeclaredClasses.Contains(dSelTmSynd) Then
                    Tmsyndlessons = (From Students In Students_.AsEnumerable() Group By AM = Students("AM"), [Class] = Students("Class") Into Group From g In Group Where g("AM") = dSelStudentAM Select g("Class")).ToList
                End If

                ' A test is kept if its tstTmSynd is one of the student's classes or one of the
                ' student's activity choices; the date is not filtered, so all declared tests are
                ' listed.
                Dim tstDeclare = (From tblDeclareTest In tblDeclareTest_.AsEnumerable() Where Tmsyndlessons.Contains(tblDeclareTest("tstTmSynd")) OrElse Activities.Contains(tblDeclareTest("tstTmSynd")) Select ΤμήμαΣυνδιδασκαλία = tblDeclareTest("tstTmSynd"), Μάθημα = tblDeclareTest("tstSubject"), ΗμΔιαγωνίσματος = tblDeclareTest("tstTestDate"), Περίοδος = tblDeclareTest("tstPeriod"), Καθηγητής = tblDeclareTest("tstTeacher"), testType = tblDeclareTest("TestType"))

                Dim dt As New DataTable
                dt.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
                dt.Columns.Add("Μάθημα", Type.GetType("System.String"))
                dt.Columns.Add("Ημ. Διαγωνίσματος", Type.GetType("System.DateTime"))
                dt.Columns.Add("Περίοδος", Type.GetType("System.Int32"))
                dt.Columns.Add("Καθηγητής", Type.GetType("System.String"))
                dt.Columns.Add("Τύπος", Type.GetType("System.String"))

                For Each itm In tstDeclare
                    Dim dr As DataRow = dt.NewRow()
                    dr("Τμήμα/Συνδιδασκαλία") = itm.ΤμήμαΣυνδιδασκαλία
                    dr("Μάθημα") = itm.Μάθημα
                    dr("Ημ. Διαγωνίσματος") = itm.ΗμΔιαγωνίσματος
                    dr("Περίοδος") = itm.Περίοδος
                    dr("Καθηγητής") = itm.Καθηγητής
                    ' TestType 1 shows "45 Λεπτά" and 2 shows "20 Λεπτά"; any other value, for
                    ' example 3 or 0, falls through to "90 Λεπτά".
                    dr("Τύπος") = If(itm.testType = 1, "45 Λεπτά", If(itm.testType = 2, "20 Λεπτά", "90 Λεπτά"))
                    dt.Rows.Add(dr)
                Next

                ' Rebinding and ClearSelection raise SelectionChanged on dgvStudentTests, so its
                ' handler is detached until the new table is in place and nothing is selected.
                RemoveHandler dgvStudentTests.SelectionChanged, AddressOf dgvStudentTests_SelectionChanged
                dgvStudentTests.DataSource = dt
                For Each c As DataGridViewColumn In dgvStudentTests.Columns
                    c.SortMode = DataGridViewColumnSortMode.NotSortable
                Next
                dgvStudentTests.ClearSelection()
                AddHandler dgvStudentTests.SelectionChanged, AddressOf dgvStudentTests_SelectionChanged

                ' Rows with ActAM "0" apply to all students, and listed students must be in the
                ' list; both must also match SelectedDate. Each result is that row's
                ' comma-separated AM list.
                Dim ActivitiesInDay = Activities_.AsEnumerable().Where(Function(a) (a("ActAM") = "0" OrElse Split(a("ActAM").ToString, ",").Contains(dSelStudentAM.ToString)) AndAlso a("ActDate") = SelectedDate).Select(Function(a) Split(a("ActAM"), ","))

                Dim FlagDeclareActivity As Boolean = False
                Dim ActCount As Integer = 0
                ' ActCount tracks the position of the current activity row, so it can pick the
                ' same row out of Acts below.
                For Each itActivities In ActivitiesInDay
                    ActCount += 1
                    For Each am As String In itActivities
                        Dim am_int As Integer = CInt(am)
                        If dSelStudentAM = am_int OrElse am_int = 0 Then
                            'Κράτα την δραστηριότητα του συγκεκριμένου ID που τη βρήκες
                            Dim Acts = (From Activity In Activities_.AsEnumerable() Where (Activity("ActAM") = "0" OrElse Split(Activity("ActAM").ToString, ",").Contains(dSelStudentAM.ToString)) AndAlso Activity("ActDate") = SelectedDate Select ActName = Activity("ActName"), ActDesc = Activity("ActDesc"), ActPeriod = Activity("ActPeriod"), ActSupervisor = Activity("ActSupervisor"))
                            txtActivityMessage.Visible = True
                            Dim DeclareActivityMessage = ""
                            DeclareActivityMessage += "Μαθητής: " & dgvStudents.CurrentRow.Cells("Επίθετο").Value & " " & dgvStudents.CurrentRow.Cells("Όνομα").Value & vbCrLf
                            DeclareActivityMessage += "Δραστηριότητα: " & Acts(ActCount - 1).ActName & vbCrLf
                            ' ActPeriod holds ';'-separated periods, and only the first and last
                            ' are shown, e.g. "2;3;4" gives "2 - 4" and "5" gives "5 - 5".
                            DeclareActivityMessage += "Περίοδοι: " & Split(Acts(ActCount - 1).ActPeriod, ";")(0) & " - " & Split(Acts(ActCount - 1).ActPeriod, ";")(Split(Acts(ActCount - 1).ActPeriod, ";").Length - 1) & vbCrLf
                            ' Empty description and supervisor fields are replaced by fixed Greek
                            ' placeholders, so every line of the message has a value.
                            DeclareActivityMessage += "Περιγραφή: " & If(Acts(ActCount - 1).ActDesc <> "", Acts(ActCount - 1).ActDesc, "Δεν Υπάρχει Περιγραφή") & vbCrLf
                            DeclareActivityMessage += "Υπεύθυνος: " & If(Acts(ActCount - 1).ActSupervisor <> "", Acts(ActCount - 1).ActSupervisor, "Δεν έχει οριστεί υπεύθυνος")
                            txtActivityMessage.Text = DeclareActivityMessage
                            FlagDeclareActivity = True
                            Exit For
                        End If
                    Next
                    If FlagDeclareActivity = True Then
                        Exit For
                    End If
                Next

                ' With no activity that day, the message left over from the previous student is
                ' hidden.
                If FlagDeclareActivity = False Then
                    txtActivityMessage.Visible = False
                End If
            End If
        End If

    End Sub
End Class
