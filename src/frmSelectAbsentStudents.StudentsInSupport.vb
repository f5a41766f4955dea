Partial Public Class frmSelectAbsentStudents
    Inherits Form

    ''' <summary>
    ''' Returns True when at least one of the two ID lists below has an entry, and False when
    ''' both are empty.
    ''' </summary>
    Private Function MathitesSeStirixi(ByVal stDay As String, ByVal TmSynd As String, ByVal Period As Integer) As Boolean
        Dim TotalStudents, TotalStudents2 As List(Of String)
        Dim TotalStudentsID, StudentsKanenasID, StudentsKanenasID2 As List(Of Object)
        Dim TotalStudentsIDΑπόΨυχαγωγία, TotalStudentsIDΆλλοΔίκτυο As List(Of Object)
        Dim StudentWithAbs, StudentWithAbs1 As List(Of Object)

        'First we Create a List with all students from Students Table
        'and StudentChoices Table
        TotalStudentsID = (From st In Students_
                           Where MyModule.Class_send.Contains(st.Item("Class"))
                           Select st.Item("StudentID")).Union(
                          From sc In StudentChoices_
                          Where MyModule.Class_send.Contains(sc.Item("Choice"))
                          Select sc.Item("StudentID")).ToList

        'Create a List of Student's AM
        TotalStudents = (From st In Students_
                         Join tt In TimeTable_ On st.Item("Class") Equals tt.Item("TmSynd")
                         Where tt.Item("Day") = stDay And
                               tt.Item("Period") = Strings.Right(Period, 1)
                         Select Strings.Right(st.Item("AM"), AM_Length)).ToList

        ' Strings.Right returns a String, and adding 1 converts it to a number, so "3" + 1
        ' gives 4, not "31". Only the last digit of Period is kept, so Period 12 compares
        ' against period 2 here and 3 on this line.
        TotalStudents2 = (From st In Students_
                          Join tt In TimeTable_ On st.Item("Class") Equals tt.Item("TmSynd")
                          Where tt.Item("Day") = stDay And
                                tt.Item("Period") = Strings.Right(Period, 1) + 1
                          Select Strings.Right(st.Item("AM"), AM_Length)).ToList

        StudentsKanenasID = (From st In Students_
                             Where st.Item("AM") = AM_Kanenas OrElse
                                   TotalStudents.Contains(Strings.Right(st.Item("AM"), AM_Length))
                             Select st.Item("StudentID")).ToList

        StudentsKanenasID2 = (From st In Students_
                              Where st.Item("AM") = AM_Kanenas OrElse
                                    TotalStudents2.Contains(Strings.Right(st.Item("AM"), AM_Length))
                              Select st.Item("StudentID")).ToList

        ' TotalStudentsID is built with Union, so a student found in both Students_ and
        ' StudentChoices_ appears once. Rows whose AM equals AM_Kanenas, and students with a
        ' lesson in the compared period, are dropped.
        TotalStudentsIDΑπόΨυχαγωγία = (From st In TotalStudentsID
                                         Where Not StudentsKanenasID.Contains(st)
                                         Select st).ToList

        TotalStudentsIDΆλλοΔίκτυο = (From st In TotalStudentsID
                                       Where Not StudentsKanenasID2.Contains(st)
                                       Select st).ToList

        'Create a List with ΔΙΑΘΕΣΙΜΟΙ
        StudentWithAbs = (From stn In TotalStudentsIDΑπόΨυχαγωγία
                          Where Not TotalStudentsIDΆλλοΔίκτυο.Contains(stn)
                          Select stn).ToList

        'Make the same for Period+1
        StudentWithAbs1 = (From stn In TotalStudentsIDΆλλοΔίκτυο
                           Where Not TotalStudentsIDΑπόΨυχαγωγία.Contains(stn)
                           Select stn).ToList

        'Όταν και οι 2 λίστες είναι κενές δλδ τα συγκεκριμένα περιεχόμενα μέσα στο Calss_Send.Contains
        If StudentWithAbs.Count = 0 And StudentWithAbs1.Count = 0 Then
            ' An empty Class_send gives two empty lists, so the result is False.
            Return False
        Else
            Return True
        End If
    End Function
End Class
