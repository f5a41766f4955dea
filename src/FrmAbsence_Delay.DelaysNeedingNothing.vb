' Picks out the students of one class whose lateness ("Delay") needs no punishment, and returns
' their AM values. A shared flag, PunishDependingOnMinutesCount, chooses one of two methods. The
' first drops every student with a row in Absence_Delay_Punishments. The second turns each
' student's delays per subject into whole absences, using either minutes or a count. It then
' compares these with the rows already stored in the Absence_Delay table, which it reloads from
' the database. Both methods read the shared tables Students_ and Absence_ and return Nothing when
' no student qualifies.
Imports System.Linq
Imports System.Data.OleDb

Imports System.Threading.Thread
Imports Microsoft.VisualBasic.FileIO


Partial Public Class FrmAbsence_Delay
    Inherits Form

''' <summary>
''' Has no declared return type, so it returns Object: either a List of AM values taken from
''' Students_ in that table's row order, or Nothing. Callers must handle Nothing, which means no
''' student qualified, or no class row is selected in the second method.
''' </summary>
Function LoadAMsWithDelaysThatNeedNothing(stClass As String)

        If PunishDependingOnMinutesCount Then

            ' Gives the IDs of the students in the class; later queries test membership against
            ' this list.
            Dim In_Class_Students_Delay_Punishments = (From st In Students_.AsEnumerable Order By st("LastName"), st("FirstName"), st("AM") Where st("Class") = stClass
                                                       Select st("StudentID")).ToList

            ' Walks punishment rows to their absence and then to the student, so a student is
            ' excluded as soon as any of their absences already has a punishment.
            Dim In_Class_Students_ToExclude = (From adp In Absence_Delay_Punishments_.AsEnumerable Join Absence In Absence_.AsEnumerable
                                             On adp("AbsenceID") Equals Absence("AbsenceID")
                                             Join Students In Students_.AsEnumerable On Absence("StudentID") Equals Students("StudentID") Where Students("Class") = stClass
                                                          Select Students("StudentID")).ToList

            ' Gives one row for each absence of a class student. AbCount counts the rows whose
            ' Delay converts to True, that is, a nonzero delay. AbSum adds up the delay minutes.
            Dim In_Class_Students_Delay_Punishments_List = (From Absence In Absence_.AsEnumerable Join Students In Students_.AsEnumerable On Absence("StudentID") Equals Students("StudentID") Where In_Class_Students_Delay_Punishments.Contains(Absence("StudentID"))
                                       Group By StudentID = Students("StudentID") Into Group
                                       From g In Group
                                       Select AbsenceID = g.Absence("AbsenceID"), StudentID = g.Students("StudentID"), AbCount = Group.Count(Function(v) v.Absence("Delay")),
                                    AbSum = Group.Sum(Function(v) v.Absence("Delay")) Distinct).ToList

            Dim DelaySettings = Settings_.AsEnumerable.Select(Function(s) New With {.DelayMinutes = s("DelayMinutes"), .DelayTotal = s("DelayTotal")}).ToList()
            ' Reads only the first settings row; null values fall back to 80 and 5.
            Dim DelayTotal As Integer = CInt(If(IsDBNull(DelaySettings(0).DelayMinutes), 80, DelaySettings(0).DelayMinutes))
            Dim DelayMaxTotal As Integer = CInt(If(IsDBNull(DelaySettings(0).DelayTotal), 5, DelaySettings(0).DelayTotal))

            ' Keeps the students who have at least one absence row and no punishment; an ID
            ' repeats once for each of its rows.
            Dim In_Class_Students_Delay = (From q1 In In_Class_Students_Delay_Punishments_List Where Not In_Class_Students_ToExclude.Contains(q1.StudentID) Select q1.StudentID).ToList

            Dim In_Class_Students = Nothing

            If In_Class_Students_Delay.Count > 0 Then
                ' Stays Nothing when the list is empty, so the caller gets Nothing instead of an
                ' empty list.
                In_Class_Students = (From st In Students_.AsEnumerable Where In_Class_Students_Delay.Contains(st("StudentID")) Select st("AM")).ToList
            End If

            Return In_Class_Students
        Else
            ' Without a selected class row this method returns Nothing at once.
            If Not IsNothing(dgvClasses.CurrentRow) Then
                Dim In_Class_Students_Delay_Punishments = (From st In Students_.AsEnumerable Order By st("LastName"), st("FirstName"), st("AM") Where st("Class") = stClass
                                                       Select st("StudentID")).ToList

                ' Groups by student and subject. Delay minutes are turned into whole absences by
                ' integer division. For example, 95 minutes with MinutesPerAbsence = 45 gives abse
                ' 2 and smleft 5.
                Dim In_Class_Students_Delay_Punishments_List = (From Absence In Absence_.AsEnumerable Join Students In Students_.AsEnumerable On Absence("StudentID") Equals Students("StudentID") Where In_Class_Students_Delay_Punishments.Contains(Absence("StudentID"))
                                        Group By StudentID = Students("StudentID"), Subject = Absence("Subject") Into Group
                                        From g In Group
                                        Order By g.Absence("Subject")
                                        Select StudentID = g.Students("StudentID"), Subject = g.Absence("Subject"), sm = Group.Sum(Function(v) v.Absence("Delay")),
                                        abse = Group.Sum(Function(v) v.Absence("Delay")) \ MinutesPerAbsence,
                                        smleft = Group.Sum(Function(v) v.Absence("Delay")) - (Group.Sum(Function(v) v.Absence("Delay")) \ MinutesPerAbsence) * MinutesPerAbsence Distinct).ToList


                If Not AbsencePerMinutes Then

                    ' Counts delays instead of adding minutes: 7 delays with DelayPerAbsence = 3
                    ' give abse 2 and smleft 1.
                    In_Class_Students_Delay_Punishments_List = (From Absence In Absence_.AsEnumerable Join Students In Students_.AsEnumerable On Absence("StudentID") Equals Students("StudentID")
                                                    Where In_Class_Students_Delay_Punishments.Contains(Absence("StudentID"))
                                                    Group By StudentID = Students("StudentID"), Subject = Absence("Subject") Into Group
                                                    From g In Group
                                                    Order By g.Absence("Subject")
                                                    Select StudentID = g.Students("StudentID"), Subject = g.Absence("Subject"), sm = Group.Count(Function(v) v.Absence("Delay")),
                                                    abse = Group.Count(Function(v) v.Absence("Delay")) \ DelayPerAbsence,
                                                    smleft = Group.Count(Function(v) v.Absence("Delay")) - (Group.Count(Function(v) v.Absence("Delay")) \ DelayPerAbsence) * DelayPerAbsence Distinct).ToList
                    ' Overwrites the shared MinutesPerAbsence, so smg below, and later calls, use
                    ' DelayPerAbsence as the divisor.
                    MinutesPerAbsence = DelayPerAbsence

                End If


                ' Reloads the absences already recorded, so the comparison uses the stored state,
                ' not a cached copy.
                Absence_Delay_ = MyModule.RunSqlAccessR("SELECT * FROM Absence_Delay")


                ' Count is the number of absences already recorded per student and subject. smg
                ' converts it back to units of MinutesPerAbsence.
                Dim In_Class_Students_Delay_Punishments_List_Δ = (From Absence In Absence_Delay_.AsEnumerable Join Students In Students_.AsEnumerable On Absence("StudentID") Equals Students("StudentID")
                                                    Where In_Class_Students_Delay_Punishments.Contains(Absence("StudentID"))
                                                    Group By StudentID = Students("StudentID"), Subject = Absence("Subject") Into Group
                                                    From g In Group
                                                    Order By g.Absence("Subject")
                                                    Select StudentID = g.Students("StudentID"), Subject = g.Absence("Subject"), Count = Group.Count(),
                                                    smg = Group.Count() * MinutesPerAbsence Distinct).ToList

                ' This is a left join on both student and subject. If nothing is recorded,
                ' CountLeft equals abse. Otherwise it is abse minus the recorded count: abse 2
                ' with 1 recorded leaves CountLeft 1.
                Dim In_Class_Students_Delay_Punishments_List_Ζ = (From q1 In In_Class_Students_Delay_Punishments_List.AsEnumerable
                              Group Join q2 In In_Class_Students_Delay_Punishments_List_Δ.AsEnumerable
                              On q1.Subject Equals q2.Subject And q1.StudentID Equals q2.StudentID Into Group
                              From g In Group.DefaultIfEmpty
                              Select q1.StudentID,
                              q1.Subject,
                              q1.sm,
                              q1.abse,
                              q1.smleft,
                              Count = If(g Is Nothing, 0, g.Count),
                              CountLeft = If(g Is Nothing, q1.abse, q1.abse - g.Count)).ToList

                ' A student who still owes an absence in any single subject counts as needing
                ' punishment.
                Dim stClassStudents_Delay_Punishments = (From q In In_Class_Students_Delay_Punishments_List_Ζ Where q.CountLeft > 0 Select q.StudentID).ToList

                ' What remains are the students for whom every subject has CountLeft of 0 or less.
                Dim stClassStudents_Delay_Nothing = (From q In In_Class_Students_Delay_Punishments_List_Ζ Where Not stClassStudents_Delay_Punishments.Contains(q.StudentID) Select q.StudentID).ToList

                Dim stClassStudents_Delay_Punishments_Μ = Nothing

                If stClassStudents_Delay_Nothing.Count > 0 Then
                    stClassStudents_Delay_Punishments_Μ = (From q In Students_.AsEnumerable Where stClassStudents_Delay_Nothing.Contains(q("StudentID")) Select q("AM")).ToList
                End If

                Return stClassStudents_Delay_Punishments_Μ
            Else
                ' Returned when no class row is selected.
                Return Nothing
            End If
        End If
    End Function

End Class
