' Colours each row of dgvAllOrAvailableDates by how the group selected in dgvClassesITeach relates
' to the declared tests and activities on that row's date. SetColoursToPossibleDates collects the
' group's student AMs once, then makes two passes over tblDeclareTest_ for each date: first by
' test date, then by return date. Check_If_Student_In_Declare_Test_Row does the date match in both
' passes. Colours are laid in a fixed order (green, orange, olive, purple, then dark goldenrod for
' Activities_), so each later step either overrides an earlier colour or checks it first.
Imports System.Text.RegularExpressions

Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Printing
Partial Public Class frmDeclareTest
    Inherits System.Windows.Forms.Form

    ' The date columns of tblDeclareTest read in the two passes below: the test date, then the
    ' return date.
    Private Const StartDateInColumnInQuery As String = "tstTestDate"
    Private Const EndDateInColumnInQuery As String = "tstRetDate"

    ''' <summary>
    ''' True when the test row's date in DateColumn is LDateAsString ("yyyy/MM/dd"). A row
    ''' without that date, or a call without a date, gives False.
    ''' </summary>
    Private Function Check_If_Student_In_Declare_Test_Row(tblDeclareTest As DataRow, Optional LDateAsString As String = Nothing, Optional DateColumn As String = StartDateInColumnInQuery) As Boolean
        ' AndAlso stops at a missing date or a DBNull cell, so only a real value reaches the
        ' string comparison.
        Return LDateAsString IsNot Nothing AndAlso Not IsDBNull(tblDeclareTest(DateColumn)) AndAlso tblDeclareTest(DateColumn) = LDateAsString
    End Function

    ''' <summary>
    ''' Does nothing when dgvClassesITeach has no current row, so colours from an earlier call stay
    ''' as they were.
    ''' </summary>
    Private Sub SetColoursToPossibleDates()
        If IsNothing(dgvClassesITeach.CurrentRow) = False Then



            Dim LErgasiaNumber As String = dgvClassesITeach.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value
            ' Takes students whose Class is the selected group, or who chose it in
            ' StudentChoices_; the left join keeps students who have no choices. Distinct drops a
            ' student matched through several choices, and only the last AM_Length characters of
            ' each AM are kept.
            Dim LStudentsOfErgasia As List(Of String) = (From Students In Students_ Group Join StudentChoices In StudentChoices_ On Students!StudentID Equals StudentChoices!StudentID Into Group From StudentChoices In Group.DefaultIfEmpty Where Students!Class = LErgasiaNumber OrElse (StudentChoices IsNot Nothing AndAlso StudentChoices!Choice = LErgasiaNumber) Order By Students!LastName, Students!FirstName Select Strings.Right(Students("AM"), AM_Length)).Distinct.ToList
            For Each DgvRow As DataGridViewRow In dgvAllOrAvailableDates.Rows
                ' The same "yyyy/MM/dd" form that Check_If_Student_In_Declare_Test_Row compares
                ' against.
                Dim LDateAsString As String = CDate(DgvRow.Cells("Ημερομηνία").Value).ToString("yyyy/MM/dd")


                ' Pass 1 matches tests by test date and pass 2 by return date; pass 2 must come
                ' second because it reads the colour pass 1 left.
                For i As Integer = 1 To 2
                    ' Starts empty, since the check is False for every row when no date is given;
                    ' the branch below refills it.
                    Dim LStudents_For_Day_In_Declare_Test As List(Of Object) = ((From tblDeclareTest As DataRow In tblDeclareTest_ Where Check_If_Student_In_Declare_Test_Row(tblDeclareTest) Select tblDeclareTest("tstTmSynd")).ToList)

                    If i = 1 Then
                        LStudents_For_Day_In_Declare_Test = ((From tblDeclareTest As DataRow In tblDeclareTest_ Where Check_If_Student_In_Declare_Test_Row(tblDeclareTest, LDateAsString, StartDateInColumnInQuery) Select tblDeclareTest("tstTmSynd")).ToList)
                    Else
                        LStudents_For_Day_In_Declare_Test = ((From tblDeclareTest As DataRow In tblDeclareTest_ Where Check_If_Student_In_Declare_Test_Row(tblDeclareTest, LDateAsString, EndDateInColumnInQuery) Select tblDeclareTest("tstTmSynd")).ToList)

                    End If
                    ' The green reset runs only in pass 1, so colours from pass 1 survive into
                    ' pass 2.
                    If i = 1 Then
                        For Each DgvCell As DataGridViewCell In DgvRow.Cells

                            DgvCell.Style.BackColor = System.Drawing.Color.Green
                            DgvCell.Style.ForeColor = System.Drawing.Color.White
                        Next
                    End If
                    If LStudents_For_Day_In_Declare_Test.Count > 0 Then
                        ' Keeps students whose StudentID equals one of the tstTmSynd values found
                        ' for the day.
                        Dim LStudentIDsInTest As List(Of Object) = (From Students In Students_ Where LStudents_For_Day_In_Declare_Test.Contains(Students!StudentID) Select Students("StudentID")).ToList
                        ' Collects the classes whose tests fall on this date. If the selected
                        ' group is not among them, the students of those classes replace the list
                        ' above.
                        Dim LStudentsInClassesOfStudentInTest As List(Of Object) = (From Student In Students_ Join tblDeclareTest In tblDeclareTest_ On Student!Class Equals tblDeclareTest!tstTmSynd Where Check_If_Student_In_Declare_Test_Row(tblDeclareTest, LDateAsString, If(i = 1, StartDateInColumnInQuery, EndDateInColumnInQuery)) Select Student("Class")).Distinct.ToList
                        If LStudentsInClassesOfStudentInTest.Contains(dgvClassesITeach.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value) = False Then
                            LStudentIDsInTest = (From Students In Students_ Where LStudentsInClassesOfStudentInTest.Contains(Students!Class) Select Students("StudentID")).ToList
                        End If
                        ' Students whose choice appears among the day's tests.
                        Dim LStudentIDsInErgasiesInTest As List(Of Object) = (From StudentChoices In StudentChoices_ Where LStudents_For_Day_In_Declare_Test.Contains(StudentChoices!Choice) Select StudentChoices("StudentID")).ToList
                        ' True when any student found through either list also belongs to the
                        ' selected group, compared by the trimmed AM.
                        Dim thisClassContainsStudentsInTest As Boolean = (From Students In Students_ Where (LStudentIDsInTest.Contains(Students!StudentID) Or LStudentIDsInErgasiesInTest.Contains(Students!StudentID)) And LStudentsOfErgasia.Contains(Strings.Right(Students("AM"), AM_Length)) Select Students("AM")).Count > 0
                        If i = 1 Then
                            If thisClassContainsStudentsInTest = True Then
                                For Each DgvCell As DataGridViewCell In DgvRow.Cells

                                    DgvCell.Style.BackColor = System.Drawing.Color.Orange

                                Next
                            End If
                        Else
                            'na sigkrinetai kai me oti happens as phase 1 - na mi ginei auto to phase 2
                            If thisClassContainsStudentsInTest = True And DgvRow.Cells("Περ.").Style.BackColor <> Color.Orange Then
                                For Each DgvCell As DataGridViewCell In DgvRow.Cells

                                    DgvCell.Style.BackColor = System.Drawing.Color.Olive

                                Next
                            End If

                        End If
                        ' Always checks the test date, even in pass 2. Purple is set after orange
                        ' and olive, so it overrides them when the group itself has a test that
                        ' day.
                        Dim thisClassHasTestThisDay As Boolean = (From tblDeclareTest As DataRow In tblDeclareTest_ Where tblDeclareTest("tstTmSynd").ToString = LErgasiaNumber And Check_If_Student_In_Declare_Test_Row(tblDeclareTest, LDateAsString, StartDateInColumnInQuery) Select tblDeclareTest("tstTmSynd")).ToList.Count > 0
                        If thisClassHasTestThisDay Then
                            For Each DgvCell As DataGridViewCell In DgvRow.Cells

                                DgvCell.Style.BackColor = System.Drawing.Color.Purple

                            Next
                        End If
                    End If

                Next

                ' ActDate holds ";"-separated dates and ActAM holds ","-separated AMs; for
                ' example, "12,345" gives the two values 12 and 345.
                Dim LActivitiesAMs = From Activity In Activities_ Where Split(Activity!ActDate, ";").Contains(LDateAsString) Select Split(Activity("ActAM"), ",")
                For Each LAMs As String() In LActivitiesAMs
                    For Each LAM As Integer In LAMs
                        If LStudentsOfErgasia.Contains(LAM) Then
                            For Each DgvCell As DataGridViewCell In DgvRow.Cells
                                ' Column 0 keeps an orange, olive or purple colour, while every
                                ' other cell turns dark goldenrod.
                                If Not (DgvCell.Style.BackColor <> System.Drawing.Color.White And DgvCell.Style.BackColor <> System.Drawing.Color.Green And DgvCell.ColumnIndex = 0) Then
                                    DgvCell.Style.BackColor = System.Drawing.Color.DarkGoldenrod
                                End If
                            Next
                            ' Leaves only the AM loop of this activity, after the row has been
                            ' painted once for it.
                            Exit For
                        End If
                    Next
                Next

            Next

        End If

    End Sub

End Class
