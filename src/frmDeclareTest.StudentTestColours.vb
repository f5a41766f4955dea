' Colours the student grid so that, for a chosen test date, class and period, each student's row
' shows whether they already have a declared test or an activity that day.
' SetColoursToStudentsWhoHaveTest reads that slot either from the custom-entry controls or from
' the selected grid rows. It then makes two passes over the declared tests: first those of the
' chosen class, then those of other classes at the same date and period. Matching rows turn red in
' the first pass and orange in the second, activity rows then turn dark goldenrod, and any
' still-white cell in that day's column turns light green. The date grid's SelectionChanged
' handler reruns this colouring whenever the selected date changes.
Partial Public Class frmDeclareTest
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does nothing when no date row is selected, so the grid keeps its previous colours.
    ''' </summary>
    Private Sub SetColoursToStudentsWhoHaveTest()
        If Not IsNothing(dgvAllOrAvailableDates.CurrentRow) Then
            Dim DeclDate As Date
            Dim strDeclDate As String
            Dim DeclClass As String
            Dim DeclPeriod As Integer
            ' With custom declaration checked, the slot comes from the date picker and combo
            ' boxes; Val turns a non-numeric period text into 0 instead of throwing.
            If chkCustomDeclaration.Checked = True Then
                DeclDate = dtAllOrAvailableDatesDate.Value
                ' The date is formatted as yyyy/MM/dd because tstTestDate and ActDate are compared
                ' with it as text.
                strDeclDate = DeclDate.ToString("yyyy/MM/dd")
                DeclClass = cbClassesITeachTmSynd.Text
                DeclPeriod = Val(cbAllOrAvailableDatesPeriod.Text)
            Else
                DeclDate = dgvAllOrAvailableDates.CurrentRow.Cells("Ημερομηνία").Value
                strDeclDate = DeclDate.ToString("yyyy/MM/dd")
                DeclClass = dgvClassesITeach.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value
                DeclPeriod = dgvAllOrAvailableDates.CurrentRow.Cells("Περ.").Value
            End If

            ' Pass 1 handles tests declared for the chosen class itself, pass 2 tests of other
            ' classes in the same slot. The order matters, because pass 1 resets every cell to
            ' white and pass 2 only colours rows not already red.
            For intRepeat As Integer = 1 To 2
                Dim AllTmSynd As List(Of Object)
                AllTmSynd = (From tblDeclareTest In tblDeclareTest_ Where tblDeclareTest("tstTestDate") = strDeclDate And tblDeclareTest("tstTmSynd") = DeclClass And tblDeclareTest("tstPeriod") = DeclPeriod Select tblDeclareTest("tstTmSynd")).ToList
                If intRepeat = 1 Then
                    AllTmSynd = (From tblDeclareTest In tblDeclareTest_ Where tblDeclareTest("tstTestDate") = strDeclDate And tblDeclareTest("tstTmSynd") = DeclClass And tblDeclareTest("tstPeriod") = DeclPeriod Select tblDeclareTest("tstTmSynd")).ToList
                Else
                    AllTmSynd = (From tblDeclareTest In tblDeclareTest_ Where tblDeclareTest("tstTestDate") = strDeclDate And tblDeclareTest("tstTmSynd") <> DeclClass And tblDeclareTest("tstPeriod") = DeclPeriod Select tblDeclareTest("tstTmSynd")).ToList
                End If

                ' AllTmSynd holds one entry per matching declaration, so it can repeat a name;
                ' Contains is unaffected by that.
                Dim StudentsID As List(Of Object) = (From Students In Students_
                                                     Where AllTmSynd.Contains(Students("Class"))
                                                     Select Students("StudentID")).ToList

                ' Collects the matched names that are the Class of some student and also have a
                ' declaration, so the check below can tell an ordinary class from a name found
                ' only among student choices.
                Dim DistinctClassesOfAllTestsTmSynd_ As List(Of Object) = (From Student In Students_
                                                                           Join tblDeclareTest In tblDeclareTest_ On Student("Class") Equals tblDeclareTest("tstTmSynd")
                                                                           Where AllTmSynd.Contains(Student("Class"))
                                                                           Select Student("Class")).Distinct.ToList

                ' In pass 2 AllTmSynd never contains DeclClass, so this branch always runs there;
                ' Union also drops duplicate student IDs.
                If Not DistinctClassesOfAllTestsTmSynd_.Contains(DeclClass) Then
                    ' The test is for a co-teaching group: its pupils are those who chose it.
                    StudentsID = StudentsID.Union(From StudentChoices In StudentChoices_
                                                  Where AllTmSynd.Contains(StudentChoices("Choice"))
                                                  Select StudentChoices("StudentID")).ToList
                End If

                Dim StudentsWithChoiceTmSynd_ As List(Of String) = (From Students In Students_
                                                                    Group Join StudentChoices In StudentChoices_ On Students("StudentID") Equals StudentChoices("StudentID") Into Group
                                                                    From g In Group.DefaultIfEmpty
                                                                    Where StudentsID.Contains(Students("StudentID"))
                                                                    Order By Students("LastName"), Students("FirstName")
                                                                    Select Strings.Right(Students("AM"), MyModule.AM_Length)).Distinct.ToList

                Dim AMChosenDates As List(Of Object) = (From StudentChoices In StudentChoices_ Where StudentsID.Contains(StudentChoices("StudentID")) Select StudentChoices("StudentID")).ToList
                ' Keeps only the last MyModule.AM_Length characters of each matched student's AM.
                Dim rowDate As EnumerableRowCollection(Of String) = From Students In Students_
                                                                    Where StudentsID.Contains(Students("StudentID"))
                                                                    Select Strings.Right(Students("AM"), MyModule.AM_Length)

                Dim dataTable_ As DataTable = New DataTable
                ' Storing the AM in an Int32 column converts the text, so "0123" becomes 123 and
                ' the later match against the grid's AM cell is numeric; a non-numeric AM makes
                ' adding the row throw.
                dataTable_.Columns.Add("AM", Type.GetType("System.Int32"))
                For Each strChosenDateAM In rowDate
                    Dim row1 As DataRow
                    row1 = dataTable_.NewRow
                    row1("AM") = strChosenDateAM
                    dataTable_.Rows.Add(row1)
                Next

                If intRepeat = 1 Then
                    ' Pass 1 first whitens every cell, clearing colours from the previous
                    ' selection, then paints a row red when its AM matches any matched student.
                    For Each row As DataGridViewRow In dgvStudents.Rows
                        For checkCell As Integer = 0 To row.Cells.Count - 1
                            row.Cells(checkCell).Style.BackColor = Color.White
                        Next

                        For Each dataRow As DataRow In dataTable_.Rows
                            If row.Cells("AM").Value = dataRow("AM") Then
                                For checkCell As Integer = 0 To row.Cells.Count - 1
                                    row.Cells(checkCell).Style.BackColor = Color.Red
                                Next
                            End If
                        Next
                    Next
                Else
                    For Each row As DataGridViewRow In dgvStudents.Rows
                        For Each dataRow As DataRow In dataTable_.Rows
                            ' Only the AM cell's colour is checked, so a row already red from pass
                            ' 1 stays red even if the student also has another group's test.
                            If row.Cells("AM").Value = dataRow("AM") And row.Cells("AM").Style.BackColor <> Color.Red Then
                                For checkCell As Integer = 0 To row.Cells.Count - 1
                                    row.Cells(checkCell).Style.BackColor = Color.Orange
                                Next
                            End If
                        Next
                    Next
                End If
                ' Calls the student grid's selection handler after each pass, with Nothing as the
                ' event arguments.
                dgvStudents_SelectionChanged(dgvStudents, Nothing)
            Next

            ' Appending a comma to both sides matches an ActDate equal to the date or starting
            ' with "date," but not a longer token sharing the prefix. ActAM is a comma-separated
            ' list of AMs.
            Dim dgvRowChoices_ = From Activity In Activities_ Where (Activity("ActDate") & ",").StartsWith(strDeclDate & ",") Select Split(Activity("ActAM"), ",")
            Dim stoded As Boolean = False
            For Each dgvRowChoice In dgvRowChoices_
                For Each strChoice In dgvRowChoice
                    ' Each comma-separated AM text is converted to Integer here; for example
                    ' "12,15" yields AMs 12 and 15, while a blank or non-numeric entry throws.
                    Dim strChoiceValue As Integer = strChoice
                    For Each row As DataGridViewRow In dgvStudents.Rows
                        If row.Cells("AM").Value = strChoiceValue Then
                            For checkCell As Integer = 0 To row.Cells.Count - 1
                                ' A non-white first cell keeps its red or orange mark while the
                                ' rest of the row turns dark goldenrod, so a student with both a
                                ' test and an activity shows both.
                                If row.Cells(checkCell).Style.BackColor <> Color.White And checkCell = 0 Then
                                Else
                                    row.Cells(checkCell).Style.BackColor = Color.DarkGoldenrod
                                End If
                            Next
                        End If
                    Next
                Next
            Next

            ' The date column is looked for only when the grid has more than four columns; its
            ' name is the date's weekday and day/month, and the weekday text depends on the
            ' current culture.
            If dgvStudents.Columns.Count > 4 Then
                For Each col As DataGridViewColumn In dgvStudents.Columns
                    If col.Name = DeclDate.ToString("dddd, dd/MM") Then
                        For dgvCurRowIdx = 0 To dgvStudents.Rows.Count - 1
                            ' Only cells still white turn light green, so red, orange and
                            ' goldenrod marks in that column are kept.
                            If dgvStudents.Item(col.Index, dgvCurRowIdx).Style.BackColor = Color.White Then
                                dgvStudents.Item(col.Index, dgvCurRowIdx).Style.BackColor = Color.LightGreen
                            End If
                        Next
                    End If
                Next
            End If

        End If
    End Sub

    Private Sub dgvAllOrAvailableDates_SelectionChanged(sender As Object, e As EventArgs) Handles dgvAllOrAvailableDates.SelectionChanged
        ' FindPrevAndAfterTests runs only when cmdShowWeek's Tag equals 1, and always before the
        ' recolouring.
        If cmdShowWeek.Tag = 1 Then FindPrevAndAfterTests()
        SetColoursToStudentsWhoHaveTest()
    End Sub
End Class
