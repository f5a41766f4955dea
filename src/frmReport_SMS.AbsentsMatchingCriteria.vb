' Builds, for this form, a table of student absences by joining Absence_ to Students_ and
' filtering by period, date and the exit-permit flag. GetAbsentsMatchingCriteria first takes
' absences in any of AbPeriods. Unless AtLeastOneAb is set, it then narrows to students absent in
' every listed period, and filters on PrPeriods: it either drops students absent in all their
' PrPeriods slots or keeps those present in each. Presence is inferred from Absence_ itself: a
' section counts as having met in a period only if some absence was recorded for it then, and its
' members from Students_ and StudentChoices_ are taken as expected there. ExcusePermit reads the
' flag for the AbPeriods queries, and the surviving rows are copied into a string-typed DataTable.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data.EnumerableRowCollectionExtensions
Imports System.Data.DataTableExtensions

Partial Public Class frmReport_SMS
    Inherits Form

    ' Whether an absence was taken with an exit permit; ExcusePermitColumn is the Absence column that says so.
    Private Enum ExcusePermitDateEnum
        NoExcuse
        ExcusePermit
    End Enum
    Private Const ExcusePermitColumn As String = "ExcusePermit"
    ''' <summary>
    ''' Treats DBNull as no permit; any other value goes through CBool, so True maps to ExcusePermit
    ''' and False to NoExcuse.
    ''' </summary>
    Private Function ExcusePermit(Absence As DataRow, ColumnName As String) As ExcusePermitDateEnum
        Return If(Not IsDBNull(Absence(ColumnName)) AndAlso CBool(Absence(ColumnName)), ExcusePermitDateEnum.ExcusePermit, ExcusePermitDateEnum.NoExcuse)
    End Function

    ''' <summary>
    ''' Builds the report of students absent in AbPeriods. With AtLeastOneAb, a Nothing AbPeriods
    ''' means every period.
    ''' An empty AbDate means every date in Absence_. The result is a DataTable whose rows are
    ''' sorted only through its DefaultView.
    ''' </summary>
    Private Function GetAbsentsMatchingCriteria(AbPeriods() As Integer, PrPeriods() As Integer, AtLeastOnePr As Boolean, AtLeastOneAb As Boolean, AbDate As String, ShowExcusePermit As Boolean)

        Dim dtAbsents As DataTable = Nothing

        ' The wait cursor stays on through the queries below and is set back to Default just
        ' before the return.
        Cursor = Cursors.WaitCursor

        '----------------------------------------------------------------------------
        '------------------------- Εύρεση Απόντων -----------------------------------
        '----------------------------------------------------------------------------
        Dim GetAbsents_ = From Absence In Absence_ Join Students In Students_
                          On Absence("StudentID") Equals Students("StudentID")
                          Where If(IsNothing(AbPeriods) OrElse AbPeriods.Length > 1,
                          IsNothing(AbPeriods) OrElse AbPeriods.Contains(CInt(Absence("Period"))),
                          CInt(Absence("Period")) = AbPeriods(0)) AndAlso If(AbDate <> "",
                          CDate(Absence("AbDate")) = CDate(AbDate), ExcusePermit(Absence, ExcusePermitColumn) <> If(ShowExcusePermit,
                          ExcusePermitDateEnum.NoExcuse, ExcusePermitDateEnum.ExcusePermit))

        ' In the query above, a Nothing AbPeriods lets every period through and a one-element
        ' array is compared directly; any other non-Nothing array is read at index 0, so it needs
        ' at least one element. With AbDate given, rows match on that date alone and the permit
        ' test is not applied. With AbDate empty, ShowExcusePermit True keeps only permit absences
        ' and False only the others. The query runs when ToList enumerates it here, projecting
        ' student and absence columns under the report's column names.
        Dim GetAbsents = (From a In GetAbsents_
                          Select StudentID = a.Students("StudentID"),
                          AM = a.Students("AM"),
                          Επίθετο = a.Students("LastName"),
                          Όνομα = a.Students("FirstName"),
                          Τάξη = a.Students("Class"),
                          Περίοδος = a.Absence("Period"),
                          ΤμήμαΣυνδιδασκαλία = a.Absence("TmSynd"),
                          Μάθημα = a.Absence("Subject"),
                          Καθηγητής = a.Absence("Teacher")
                          ).Distinct.ToList

        ' With AtLeastOneAb set, the any-period list above is returned as it is, and PrPeriods
        ' and AtLeastOnePr have no effect. Here the list is rebuilt with the same excuse
        ' filter as above.
        If Not AtLeastOneAb Then

            '----------------------------------------------------------------------------
            '------------------------- Εύρεση Απόντων στην είσοδο -----------------------
            '----------------------------------------------------------------------------
            GetAbsents_ = From Absence In Absence_ Join Students In Students_
                          On Absence("StudentID") Equals Students("StudentID")
                          Where If(Not IsNothing(AbPeriods) AndAlso AbPeriods.Length > 1,
                          AbPeriods.Contains(CInt(Absence("Period"))),
                          CInt(Absence("Period")) = AbPeriods(0)) AndAlso If(AbDate <> "",
                          CDate(Absence("AbDate")) = CDate(AbDate), ExcusePermit(Absence, ExcusePermitColumn) <> If(ShowExcusePermit, ExcusePermitDateEnum.NoExcuse, ExcusePermitDateEnum.ExcusePermit))

            ' On this path AbPeriods is read at index 0 whenever it is not an array of two or
            ' more, so a Nothing AbPeriods is not accepted here; for a non-Nothing array the rows
            ' match the same periods as the first query.
            GetAbsents = (From a In GetAbsents_
                          Select StudentID = a.Students("StudentID"),
                          AM = a.Students("AM"),
                          Επίθετο = a.Students("LastName"),
                          Όνομα = a.Students("FirstName"),
                          Τάξη = a.Students("Class"),
                          Περίοδος = a.Absence("Period"),
                          ΤμήμαΣυνδιδασκαλία = a.Absence("TmSynd"),
                          Μάθημα = a.Absence("Subject"),
                          Καθηγητής = a.Absence("Teacher")
                          ).Distinct.ToList

            ' Only with two or more periods does the list narrow to students absent in every one
            ' of them; with a single period the list just built stands.
            If Not IsNothing(AbPeriods) Then
                If AbPeriods.Length > 1 Then

                    ' Seeds the chain with absences in the first listed period, under the same
                    ' date or permit test.
                    GetAbsents_ = From Absence In Absence_ Join Students In Students_
                                  On Absence("StudentID") Equals Students("StudentID")
                                  Where CInt(Absence("Period")) = AbPeriods(0) AndAlso If(AbDate <> "",
                                  CDate(Absence("AbDate")) = CDate(AbDate), ExcusePermit(Absence, ExcusePermitColumn) <> If(ShowExcusePermit, ExcusePermitDateEnum.NoExcuse, ExcusePermitDateEnum.ExcusePermit))

                    ' AM is kept next to StudentID because the next step links students through it
                    ' rather than through the ID.
                    Dim GetAbsentsStudents = (From a In GetAbsents_
                                              Select StudentID = a.Students("StudentID"),
                                              AM = a.Students("AM")).Distinct.ToList

                    ' Widens the absent students to every Students_ row whose AM ends in the same
                    ' last AM_Length characters, so absences recorded under any of those
                    ' StudentIDs count in the next period. Strings.Right returns the whole AM when
                    ' it is shorter than AM_Length.
                    Dim GetAbsentsNewPeriod = (From Students In Students_ Join st In GetAbsentsStudents
                                               On Strings.Right(CStr(Students("AM")), MyModule.AM_Length) Equals Strings.Right(CStr(st.AM), MyModule.AM_Length)
                                               Select Students("StudentID")).ToList

                    ' Each pass keeps only students who also have a matching absence in period
                    ' AbPeriods(p), so after the loop the set is the intersection over all
                    ' periods. Example: AbPeriods = {1, 3}, A absent in 1 and 3, B only in 1; the
                    ' seed holds A and B, and the pass for period 3 keeps only A.
                    For p = 1 To AbPeriods.Length - 1

                        Dim GetAbsents__ = From Absence In Absence_ Join Students In Students_
                                           On Absence("StudentID") Equals Students("StudentID")
                                           Where CInt(Absence("Period")) = AbPeriods(p) AndAlso
                                           GetAbsentsNewPeriod.Contains(Absence("StudentID")) AndAlso If(AbDate <> "",
                                           CDate(Absence("AbDate")) = CDate(AbDate), ExcusePermit(Absence, ExcusePermitColumn) <> If(ShowExcusePermit, ExcusePermitDateEnum.NoExcuse, ExcusePermitDateEnum.ExcusePermit))

                        ' Recomputed from this pass's absences only, then widened by AM suffix
                        ' again before the next pass.
                        GetAbsentsStudents = (From a In GetAbsents__
                                              Select StudentID = a.Students("StudentID"),
                                              AM = a.Students("AM")).Distinct.ToList

                        GetAbsentsNewPeriod = (From Students In Students_ Join st In GetAbsentsStudents
                                               On Strings.Right(CStr(Students("AM")), MyModule.AM_Length) Equals Strings.Right(CStr(st.AM), MyModule.AM_Length)
                                               Select Students("StudentID")).ToList

                    Next

                    ' Lists every matching absence of the surviving students in any of AbPeriods;
                    ' in the example above, A's rows for periods 1 and 3 come back and B has none.
                    GetAbsents_ = From Absence In Absence_ Join Students In Students_
                                  On Absence("StudentID") Equals Students("StudentID")
                                  Where AbPeriods.Contains(CInt(Absence("Period"))) AndAlso
                                  GetAbsentsNewPeriod.Contains(Absence("StudentID")) AndAlso If(AbDate <> "",
                                  CDate(Absence("AbDate")) = CDate(AbDate), ExcusePermit(Absence, ExcusePermitColumn) <> If(ShowExcusePermit, ExcusePermitDateEnum.NoExcuse, ExcusePermitDateEnum.ExcusePermit))

                    ' Replaces the any-period list in the same projected shape, so the PrPeriods
                    ' filters and the table fill read it unchanged.
                    GetAbsents = (From a In GetAbsents_
                                  Select StudentID = a.Students("StudentID"),
                                  AM = a.Students("AM"),
                                  Επίθετο = a.Students("LastName"),
                                  Όνομα = a.Students("FirstName"),
                                  Τάξη = a.Students("Class"),
                                  Περίοδος = a.Absence("Period"),
                                  ΤμήμαΣυνδιδασκαλία = a.Absence("TmSynd"),
                                  Μάθημα = a.Absence("Subject"),
                                  Καθηγητής = a.Absence("Teacher")
                                  ).Distinct.ToList

                End If
            End If

            ' AtLeastOnePr removes students absent in every PrPeriods slot they are expected to
            ' attend, keeping those present in at least one.
            If AtLeastOnePr Then

                Dim AbsentsNumOccur = (From q In GetAbsents Select q.StudentID Distinct).ToList

                Dim AbsentsClasses = (From st In Students_
                                      Where AbsentsNumOccur.Contains(st("StudentID"))
                                      Select StudentID = st("StudentID"), TmSynd = st("Class")).Union(
                                      (From sc In StudentChoices_
                                       Where AbsentsNumOccur.Contains(sc("StudentID"))
                                       Select StudentID = sc("StudentID"), TmSynd = sc("Choice")))

                Dim AbsentsTmSynd = (From ts In AbsentsClasses
                                     Order By ts.TmSynd
                                     Select ts.TmSynd Distinct).ToList

                '----------------------------------------------------------------------------
                '------------------------- Εύρεση Παρόντων ----------------------------------
                '----------------------------------------------------------------------------
                Dim PrClassPeriods = (From ab In Absence_
                                      Where Not IsNothing(PrPeriods) AndAlso PrPeriods.Contains(CInt(ab("Period"))) AndAlso
                                      If(AbDate <> "", CDate(ab("AbDate")) = CDate(AbDate), True)
                                      Order By ab("Period"), ab("TmSynd")
                                      Select Period = ab("Period"), TmSynd = ab("TmSynd") Distinct).ToList

                ' PrClassPeriods, above, holds each period and section that appear in Absence_ for
                ' PrPeriods on the chosen date, or any date when AbDate is empty, with no permit
                ' test; a Nothing PrPeriods leaves it empty. Here each pair expands to the
                ' students whose Class is that section.
                Dim PrStudents = (From pt In PrClassPeriods
                                  Join st In Students_ On pt.TmSynd Equals st("Class")
                                  Select pt.Period, StudentID = st("StudentID"), TmSynd = st("Class") Distinct)

                ' Adds students whose StudentChoices_ Choice names the section, so PrStudents
                ' lists each period and student expected there, by class or by choice.
                PrStudents = PrStudents.Union((From pt In PrClassPeriods
                                               Join sc In StudentChoices_ On pt.TmSynd Equals sc("Choice")
                                               Select pt.Period, StudentID = sc("StudentID"), TmSynd = sc("Choice") Distinct)).ToList

                ' The absences to set against PrStudents: one entry per period, student and
                ' section, on the same date test.
                Dim PrAbsents = (From ab In Absence_
                                 Where Not IsNothing(PrPeriods) AndAlso PrPeriods.Contains(CInt(ab("Period"))) AndAlso
                                 If(AbDate <> "", CDate(ab("AbDate")) = CDate(AbDate), True)
                                 Order By ab("Period"), ab("TmSynd")
                                 Select Period = ab("Period"), StudentID = ab("StudentID"), TmSynd = ab("TmSynd") Distinct).ToList

                ' A student is dropped when their PrPeriods absences number at least their
                ' expected slots. Example: expected in periods 2 and 4 and absent in both gives 2
                ' >= 2, so dropped; absent only in 2 gives 1 < 2, so kept. Students with no
                ' PrPeriods absences form no group and are not dropped here; one with absences but
                ' no PrStudents entry compares against zero and is dropped.
                Dim PrAbsentsCount = From npst In PrAbsents
                                     Group npst By Key = npst.StudentID Into Group
                                     Where Group.Count >= PrStudents.Count(Function(ps) ps.StudentID.Equals(Key))
                                     Select StudentID = Key, numbersCount = Group.Count

                Dim AbsentInAllPrPeriods = (From fnpst In PrAbsentsCount Select fnpst.StudentID).ToList

                ' Only the students found above are removed; each remaining absence row keeps its
                ' columns.
                GetAbsents = (From q In GetAbsents
                              Where Not AbsentInAllPrPeriods.Contains(q.StudentID)
                              Select q.StudentID, q.AM, q.Επίθετο, q.Όνομα, q.Τάξη, q.Περίοδος, q.ΤμήμαΣυνδιδασκαλία, q.Μάθημα, q.Καθηγητής).ToList

            End If

            ' Without AtLeastOnePr, this filter keeps only students present in every period
            ' of PrPeriods.
            If Not AtLeastOnePr AndAlso Not IsNothing(PrPeriods) Then

                Dim AbsentsIDs = (From q In GetAbsents Select q.StudentID Distinct).ToList

                Dim AbsentsSynd = (From st In Students_
                                   Where AbsentsIDs.Contains(st("StudentID"))
                                   Select StudentID = st("StudentID"), TmSynd = st("Class")).Union(
                                   (From sc In StudentChoices_
                                    Where AbsentsIDs.Contains(sc("StudentID"))
                                    Select StudentID = sc("StudentID"), TmSynd = sc("Choice")))

                Dim AbsentsSyndList = (From ts In AbsentsSynd
                                       Order By ts.TmSynd
                                       Select ts.TmSynd Distinct).ToList

                ' Sections that met are inferred the same way as in the AtLeastOnePr branch;
                ' PrPeriods is known to be non-Nothing on this path, so it needs no guard.
                Dim PrPeriodClasses = (From ab In Absence_
                                       Where PrPeriods.Contains(CInt(ab("Period"))) AndAlso
                                       If(AbDate <> "", CDate(ab("AbDate")) = CDate(AbDate), True)
                                       Order By ab("Period"), ab("TmSynd")
                                       Select Period = ab("Period"), TmSynd = ab("TmSynd") Distinct).ToList

                ' Expected attendees by class; students expected through a choice are added next.
                Dim PrPeriodStudents = (From pt In PrPeriodClasses
                                        Join st In Students_ On pt.TmSynd Equals st("Class")
                                        Select pt.Period, StudentID = st("StudentID"), TmSynd = st("Class") Distinct)

                PrPeriodStudents = PrPeriodStudents.Union((From pt In PrPeriodClasses
                                                           Join sc In StudentChoices_ On pt.TmSynd Equals sc("Choice")
                                                           Select pt.Period, StudentID = sc("StudentID"), TmSynd = sc("Choice") Distinct)).ToList

                ' Absences per period, student and section, used per period in the loop below.
                Dim PrPeriodAbsents = (From ab In Absence_
                                       Where PrPeriods.Contains(CInt(ab("Period"))) AndAlso
                                       If(AbDate <> "", CDate(ab("AbDate")) = CDate(AbDate), True)
                                       Order By ab("Period"), ab("TmSynd")
                                       Select Period = ab("Period"), StudentID = ab("StudentID"), TmSynd = ab("TmSynd") Distinct).ToList

                ' Each period narrows GetAbsents further, so a student survives only if present in
                ' every PrPeriods entry. A period with no Absence_ rows on the date has no
                ' sections, so its PresentInPeriod is empty and the whole list empties; a student
                ' with no class or choice among a period's sections is dropped as well.
                For Each PrPeriod In PrPeriods

                    Dim AbsentInPeriod = (From npst In PrPeriodAbsents
                                          Where CInt(npst.Period) = PrPeriod
                                          Select npst.StudentID).ToList

                    ' Present means expected in that period through PrPeriodStudents and not
                    ' listed as absent in it.
                    Dim PresentInPeriod = (From pst In PrPeriodStudents
                                           Where CInt(pst.Period) = PrPeriod AndAlso Not AbsentInPeriod.Contains(pst.StudentID)
                                           Select pst.StudentID).ToList

                    GetAbsents = (From q In GetAbsents
                                  Where PresentInPeriod.Contains(q.StudentID)
                                  Select q.StudentID, q.AM, q.Επίθετο, q.Όνομα, q.Τάξη, q.Περίοδος, q.ΤμήμαΣυνδιδασκαλία, q.Μάθημα, q.Καθηγητής).ToList

                Next

            End If
        End If

        ' Every column is String; StudentID, which the filters above rely on, is not carried into
        ' the table.
        dtAbsents = New DataTable
        dtAbsents.Columns.Add("AM", Type.GetType("System.String"))
        dtAbsents.Columns.Add("Επίθετο", Type.GetType("System.String"))
        dtAbsents.Columns.Add("Όνομα", Type.GetType("System.String"))
        dtAbsents.Columns.Add("Τάξη", Type.GetType("System.String"))
        dtAbsents.Columns.Add("Περίοδος", Type.GetType("System.String"))
        dtAbsents.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
        dtAbsents.Columns.Add("Μάθημα", Type.GetType("System.String"))
        dtAbsents.Columns.Add("Καθηγητής", Type.GetType("System.String"))

        ' One row per entry left in GetAbsents, in list order.
        For Each Absent In GetAbsents
            Dim dr As DataRow = dtAbsents.NewRow
            dr("AM") = Absent.AM
            dr("Επίθετο") = Absent.Επίθετο
            dr("Όνομα") = Absent.Όνομα
            dr("Τάξη") = Absent.Τάξη
            dr("Περίοδος") = Absent.Περίοδος
            dr("Τμήμα/Συνδιδασκαλία") = Absent.ΤμήμαΣυνδιδασκαλία
            dr("Μάθημα") = Absent.Μάθημα
            dr("Καθηγητής") = Absent.Καθηγητής
            dtAbsents.Rows.Add(dr)
        Next

        dtAbsents.DefaultView.Sort = "Τάξη ASC, Επίθετο ASC, Όνομα ASC, Περίοδος ASC"

        Cursor = Cursors.Default

        ' The cursor has already been restored, so the caller gets the table with the form back to
        ' its normal cursor.
        Return dtAbsents

    End Function
End Class
