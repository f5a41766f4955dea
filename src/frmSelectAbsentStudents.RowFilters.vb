' Predicates used to pick rows from DataTables for the absent-student selection form. Each
' predicate reads fields set on its filter object beforehand, and some also read the period shown
' in the owner form's lblPeriod label. PeriodAbsenceFilter matches absence, excuse and suspension
' rows by date and period, then matches student rows by selected ID. ActivityFilter matches
' activity rows whose delimited lists contain a student AM, a date and the current period.
' ScheduleFilter matches students and student/timetable pairs by class, day and period, and tests
' membership in AM and exclusion lists, none of which are created by the class.
Partial Public Class frmSelectAbsentStudents
    Inherits Form

    Partial Friend NotInheritable Class PeriodAbsenceFilter
        Public AbsenceDate As String
        Public SelectedStudentIDs As List(Of Object)
        Public OwnerForm As frmSelectAbsentStudents

        ''' <summary>
        ''' Matches delay rows from the period before the one shown: label "3" gives Val 3, so
        ''' Period 2 matches. Rows flagged Uniform or Disturb are left out.
        ''' </summary>
        Friend Function IsPreviousPeriodDelay(Absence As DataRow) As Boolean
            Return Absence("AbDate") = AbsenceDate AndAlso Absence("Period") = Val(OwnerForm.lblPeriod.Text) - 1 AndAlso Not (Absence("Uniform") Or Absence("Disturb")) AndAlso Absence("Delay") <> 0
        End Function

        ''' <summary>
        ''' The non-short-circuit And evaluates both tests, and students whose AM equals AM_Kanenas
        ''' are dropped even when selected.
        ''' </summary>
        Friend Function IsSelectedDelayStudent(Student As DataRow) As Boolean
            Return SelectedStudentIDs.Contains(Student("studentID")) And Student("AM") <> AM_Kanenas
        End Function

        ''' <summary>
        ''' Counterpart of IsPreviousPeriodDelay: needs Uniform or Disturb with zero Delay, so a row
        ''' with a flag and a nonzero Delay matches neither.
        ''' </summary>
        Friend Function IsPreviousPeriodRemark(Absence As DataRow) As Boolean
            Return Absence("AbDate") = AbsenceDate AndAlso Absence("Period") = Val(OwnerForm.lblPeriod.Text) - 1 AndAlso (Absence("Uniform") Or Absence("Disturb")) AndAlso Absence("Delay") = 0
        End Function

        Friend Function IsSelectedRemarkStudent(Student As DataRow) As Boolean
            Return SelectedStudentIDs.Contains(Student("studentID")) And Student("AM") <> AM_Kanenas
        End Function

        ''' <summary>
        ''' Only the leave date is compared with AbsenceDate, so AbsenceDate must use the yyyy/MM/dd
        ''' form. The period then must lie within the permit, for example leave in period 2 and
        ''' return in period 4 cover label 3.
        ''' </summary>
        Friend Function IsExcusedInPeriod(ExcusePermit As DataRow) As Boolean
            Return CDate(ExcusePermit("LeaveDateTime")).ToString("yyyy/MM/dd") = AbsenceDate AndAlso
                   (OwnerForm.CalcPeriod(CDate(ExcusePermit("LeaveDateTime"))) <= Val(OwnerForm.lblPeriod.Text) AndAlso
                    OwnerForm.CalcPeriod(CDate(ExcusePermit("ReturnDateTime"))) >= Val(OwnerForm.lblPeriod.Text))
        End Function

        Friend Function IsSelectedExcusedStudent(Student As DataRow) As Boolean
            Return SelectedStudentIDs.Contains(Student("studentID")) And Student("AM") <> AM_Kanenas
        End Function

        ''' <summary>
        ''' Unlike the delay and remark tests, suspension is checked in the current period, not the
        ''' previous one.
        ''' </summary>
        Friend Function IsSuspendedInPeriod(Absence_Delay As DataRow) As Boolean
            Return Absence_Delay("AbDate") = AbsenceDate AndAlso Absence_Delay("Period") = Val(OwnerForm.lblPeriod.Text) AndAlso (Absence_Delay("Suspended"))
        End Function

        Friend Function IsSelectedSuspendedStudent(Student As DataRow) As Boolean
            Return SelectedStudentIDs.Contains(Student("studentID")) And Student("AM") <> AM_Kanenas
        End Function
    End Class

    Friend NotInheritable Class ActivityFilter
        Public StudentAM As String
        Public ActivityDate As String
        Public OwnerForm As frmSelectAbsentStudents

        ''' <summary>
        ''' OwnerForm is not copied, so it must be assigned before IsActivityOfStudent runs on the
        ''' copy.
        ''' </summary>
        Public Sub New(arg0 As ActivityFilter)
            If arg0 IsNot Nothing Then
                Me.StudentAM = arg0.StudentAM
                Me.ActivityDate = arg0.ActivityDate
            End If
        End Sub

        ''' <summary>
        ''' ActAM is split on commas, while ActDate and ActPeriod are split on semicolons. Entries
        ''' must equal the values exactly, so ActPeriod "2;3" matches label "3".
        ''' </summary>
        Friend Function IsActivityOfStudent(Activity As DataRow) As Boolean
            Return (Split(Activity("ActAM"), ",").Contains(StudentAM) And
             Split(Activity("ActDate"), ";").Contains(ActivityDate) _
             And Split(Activity("ActPeriod"), ";").Contains(OwnerForm.lblPeriod.Text))
        End Function

        ''' <summary>
        ''' Only the trailing AM_Length characters of the student's AM are compared, so any leading
        ''' part is ignored.
        ''' </summary>
        Friend Function MatchesStudentAM(Student As DataRow) As Boolean
            Return Microsoft.VisualBasic.Right(Student("AM"), AM_Length) = StudentAM
        End Function

        Friend Function MatchesActivityStudentAM(Student As DataRow) As Boolean
            Return Microsoft.VisualBasic.Right(Student("AM"), AM_Length) = StudentAM
        End Function
    End Class

    ''' <summary>
    ''' Holds a student row and a timetable row together so that joined pairs can be filtered.
    ''' </summary>
    Friend Class StudentTimeTablePair(Of TSt, TTt)
        Public st As TSt
        Public tt As TTt
    End Class

    Friend NotInheritable Class ScheduleFilter
        Public ClassName As String
        Public DayName As String
        Public PeriodNumber As Integer
        Public CurrentPeriodAMs As List(Of String)
        Public NextPeriodAMs As List(Of String)
        Public CurrentExcluded As List(Of Object)
        Public NextExcluded As List(Of Object)
        Public CurrentNamesExcluded As List(Of Object)
        Public NextNamesExcluded As List(Of Object)

        Public Sub New()
        End Sub

        Friend Function IsInClass(st As DataRow) As Boolean
            Return st("Class") = ClassName
        End Function
        Friend Function IsInChoice(sc As DataRow) As Boolean
            Return sc("Choice") = ClassName
        End Function
        ''' <summary>
        ''' Requires an AM longer than AM_Length and a timetable slot on DayName at PeriodNumber.
        ''' IsNextPeriodSlot tests PeriodNumber + 1 instead.
        ''' </summary>
        Friend Function IsCurrentPeriodSlot(a As StudentTimeTablePair(Of DataRow, DataRow)) As Boolean
            Return a.st("AM").ToString.Length > AM_Length And a.tt("Day") = DayName And a.tt("Period") = PeriodNumber
        End Function
        Friend Function IsNextPeriodSlot(a As StudentTimeTablePair(Of DataRow, DataRow)) As Boolean
            Return a.st("AM").ToString.Length > AM_Length And a.tt("Day") = DayName And a.tt("Period") = PeriodNumber + 1
        End Function
        Friend Function IsInCurrentPeriodAMs(st As DataRow) As Boolean
            Return CurrentPeriodAMs.Contains(st("AM"))
        End Function
        Friend Function IsInNextPeriodAMs(st As DataRow) As Boolean
            Return NextPeriodAMs.Contains(st("AM"))
        End Function
        ''' <summary>
        ''' The exclusion lists hold Objects, so List.Contains compares with Equals against whatever
        ''' was stored.
        ''' </summary>
        Friend Function NotInCurrentExcluded(st As Object) As Boolean
            Return Not CurrentExcluded.Contains(st)
        End Function
        Friend Function NotInNextExcluded(st As Object) As Boolean
            Return Not NextExcluded.Contains(st)
        End Function
        Friend Function NameNotInCurrentExcluded(stn As Object) As Boolean
            Return Not CurrentNamesExcluded.Contains(stn)
        End Function
        Friend Function NameNotInNextExcluded(stn As Object) As Boolean
            Return Not NextNamesExcluded.Contains(stn)
        End Function
    End Class

End Class
