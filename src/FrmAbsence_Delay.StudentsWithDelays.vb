' Finds, for one class, the AM values of students whose delays still call for action, in one of
' two modes chosen by PunishDependingOnMinutesCount. Both modes read the cached tables Students_
' and Absence_ and build the result with LINQ over DataRow fields. The first mode refreshes
' missing caches and leaves out absences already linked in Absence_Delay_Punishments. The second
' mode turns each student's per-subject delays into whole absences and subtracts those already
' recorded in Absence_Delay. Either mode returns Nothing, not an empty list, when no student
' qualifies.
Imports System.Data.OleDb

Partial Public Class FrmAbsence_Delay
    Inherits Form

    ''' <summary>
    ''' Returns a List of AM values, with each student at most once and in Students_ order. It
    ''' returns Nothing when no student qualifies or, in the second mode, when dgvClasses has no
    ''' current row.
    ''' </summary>
    Public Function LoadAMsWithDelays(ByVal stClass As String) As Object
        If PunishDependingOnMinutesCount Then
            ' This is read before the cache checks because Absence_ may be stale while the
            ' background copy of absents is running, so it is copied again below even if already
            ' loaded.
            Dim IsCopyingAbsents As Boolean = My.Forms.frmMain.bwCopyTableAbsentsForAllTeachers.IsBusy
            If IsNothing(Students_) Then CopyTableStudents_()
            If IsNothing(Absence_Delay_Punishments_) Then
                Dim SqlStr As String = "SELECT * FROM Absence_Delay_Punishments"
                ' This is loaded only when the field is empty, and later calls reuse the stored
                ' table without querying again.
                Absence_Delay_Punishments_ = CType(RunSqlAccessR(SqlStr, -10, 0), DataTable)
            End If
            If IsNothing(Absence_) Or IsCopyingAbsents Then CopyTableAbsence_()

            Dim OneClassAMsWithDelays_Course = (From st In Students_
                                                Order By st("LastName"), st("FirstName"), st("AM")
                                                Where st("Class") = stClass
                                                Select st("StudentID")).ToList

            ' Collects the AbsenceIDs of this class's absences that already have a punishment row,
            ' so they can be excluded below.
            Dim PunishedAbsences = (From adp In Absence_Delay_Punishments_
                                    Join Absence In Absence_
                                    On adp("AbsenceID") Equals Absence("AbsenceID")
                                    Join Students In Students_
                                    On Absence("StudentID") Equals Students("StudentID")
                                    Where Students("Class") = stClass
                                    Select adp("AbsenceID")).ToList

            ' Selecting AbsenceID keeps one row per unpunished absence, so a student appears once
            ' per absence. Any unpunished absence row qualifies the student, whatever its Delay
            ' value.
            Dim OneClassAMsWithDelays = (From Absence In Absence_
                                         Join Students In Students_
                                         On Absence("StudentID") Equals Students("StudentID")
                                         Where OneClassAMsWithDelays_Course.Contains(Students("StudentID")) And Not PunishedAbsences.Contains(Absence("AbsenceID"))
                                         Group By StudentID = Students("StudentID") Into Group
                                         From g In Group
                                         Select AbsenceID = g.Absence("AbsenceID"),
                                         StudentID = g.Students("StudentID"),
                                         AbCount = Group.Count(Function(v) CBool(v.Absence("Delay"))),
                                         AbSum = Group.Sum(Function(v) CInt(v.Absence("Delay")))
                                         Distinct).ToList

            Dim OneClassAMsWithDelays_Courses = (From q1 In OneClassAMsWithDelays
                                                 Select q1.StudentID).ToList

            Dim AMsList As Object = Nothing
            If OneClassAMsWithDelays_Courses.Count > 0 Then
                ' Walking Students_ instead of the ID list returns each student once, even though
                ' the ID list holds duplicates.
                AMsList = (From st In Students_
                           Where OneClassAMsWithDelays_Courses.Contains(st("StudentID"))
                           Select st("AM")).ToList
            End If
            Return AMsList
        Else
            If Not IsNothing(dgvClasses.CurrentRow) Then
                Dim OneClassStudentIDs = (From st In Students_
                                          Order By st("LastName"), st("FirstName"), st("AM")
                                          Where st("Class") = stClass
                                          Select st("StudentID")).ToList

                ' In minutes mode, sm is the total delay minutes per student and subject, abse is
                ' the whole absences they make, and smleft is the remainder; for example, 50
                ' minutes with MinutesPerAbsence 15 gives abse 3 and smleft 5. The query is
                ' deferred and runs when AbsencesPerSubject is enumerated, where a zero
                ' MinutesPerAbsence makes the integer division throw. Distinct folds the flattened
                ' rows to one per student and subject.
                Dim DelaysPerSubject = From Absence In Absence_
                                       Join Students In Students_
                                       On Absence("StudentID") Equals Students("StudentID")
                                       Where OneClassStudentIDs.Contains(Students("StudentID"))
                                       Group By StudentID = Students("StudentID"), Subject = Absence("Subject") Into Group
                                       From g In Group
                                       Order By g.Absence("Subject")
                                       Select StudentID = g.Students("StudentID"),
                                       Subject = g.Absence("Subject"),
                                       sm = Group.Sum(Function(v) CInt(v.Absence("Delay"))),
                                       abse = Group.Sum(Function(v) CInt(v.Absence("Delay"))) \ MinutesPerAbsence,
                                       smleft = Group.Sum(Function(v) CInt(v.Absence("Delay"))) - (Group.Sum(Function(v) CInt(v.Absence("Delay"))) \ MinutesPerAbsence) * MinutesPerAbsence
                                       Distinct

                If Not AbsencePerMinutes Then
                    ' In count mode, sm counts the rows whose Delay converts to True (nonzero);
                    ' for example, 7 such rows with DelayPerAbsence 3 give abse 2 and smleft 1.
                    DelaysPerSubject = (From Absence In Absence_
                                        Join Students In Students_
                                        On Absence("StudentID") Equals Students("StudentID")
                                        Where OneClassStudentIDs.Contains(Students("StudentID"))
                                        Group By StudentID = Students("StudentID"), Subject = Absence("Subject") Into Group
                                        From g In Group
                                        Order By g.Absence("Subject")
                                        Select StudentID = g.Students("StudentID"),
                                        Subject = g.Absence("Subject"),
                                        sm = Group.Count(Function(v) CBool(v.Absence("Delay"))),
                                        abse = Group.Count(Function(v) CBool(v.Absence("Delay"))) \ DelayPerAbsence,
                                        smleft = Group.Count(Function(v) CBool(v.Absence("Delay"))) - (Group.Count(Function(v) CBool(v.Absence("Delay"))) \ DelayPerAbsence) * DelayPerAbsence
                                        Distinct).ToList
                    ' Overwrites the shared field so that smg below is measured in delays rather
                    ' than minutes; the field stays changed for later calls.
                    MinutesPerAbsence = DelayPerAbsence
                End If

                ' This is reloaded on every call, so rows added to Absence_Delay since the last
                ' call are counted.
                Absence_Delay_ = CType(RunSqlAccessR("SELECT * FROM Absence_Delay", -10, 0), DataTable)

                ' Each Absence_Delay row counts as one absence already issued for that student and
                ' subject, and Distinct leaves one row per pair.
                Dim PunishedPerSubject = From Absence In Absence_Delay_
                                         Join Students In Students_
                                         On Absence("StudentID") Equals Students("StudentID")
                                         Where OneClassStudentIDs.Contains(Students("StudentID"))
                                         Group By StudentID = Students("StudentID"), Subject = Absence("Subject") Into Group
                                         From g In Group
                                         Order By g.Absence("Subject")
                                         Select StudentID = g.Students("StudentID"),
                                         Subject = g.Absence("Subject"),
                                         Count = Group.Count,
                                         smg = Group.Count * MinutesPerAbsence
                                         Distinct

                ' This is a left join, so a student and subject with no issued absences gets Count
                ' 0 and keeps all of abse. For example, abse 3 with 2 issued leaves apk 1, which
                ' qualifies the student.
                Dim AbsencesPerSubject = From q1 In DelaysPerSubject.AsEnumerable
                                         Group Join q2 In PunishedPerSubject.AsEnumerable
                                         On q1.Subject Equals q2.Subject And q1.StudentID Equals q2.StudentID Into Group
                                         From g In Group.DefaultIfEmpty
                                         Select q1.StudentID, q1.Subject, q1.sm, q1.abse, q1.smleft,
                                         Count = If(g Is Nothing, 0, g.Count),
                                         apk = If(g Is Nothing, q1.abse, q1.abse - g.Count)

                ' Only a positive apk qualifies a student, so leftover delays in smleft never
                ' qualify a student on their own.
                Dim OneClassAMsWithDelays_Courses = (From q In AbsencesPerSubject
                                                     Where q.apk > 0
                                                     Select q.StudentID).ToList

                Dim AMsList As Object = Nothing
                If OneClassAMsWithDelays_Courses.Count > 0 Then
                    AMsList = (From st In Students_
                               Where OneClassAMsWithDelays_Courses.Contains(st("StudentID"))
                               Select st("AM")).ToList
                End If
                Return AMsList
            Else
                ' With no selected class row, nothing is computed and the caller receives Nothing.
                Return Nothing
            End If
        End If
    End Function

End Class
