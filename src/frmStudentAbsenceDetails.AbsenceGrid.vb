' Fills the absence-details form for the student whose ID sits in lblID. It reloads settings,
' delay rows and justifications, merges them with the in-memory Absence_ and Students_ tables, and
' shows the result as one grid row per date with one column per teaching period. The subject combo
' and the current-teacher checkbox choose one of four filter sets. The same filtered sequence r
' then feeds two tables: a flat one used only to rebuild the subject list, and the per-date one
' bound to DataGridView2. Summary labels are computed only when chkShowTotalAbsents is checked,
' and the justification totals only when the current-teacher option is off.
Partial Public Class frmStudentAbsenceDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs lblID to hold the student's numeric ID, the Settings query to return at least one row,
    ''' and the student to exist in Students_, because row 0 of each of these results is read
    ''' without a check.
    ''' </summary>
    Private Sub ShowDGV()
        Dim PasswordDB As String = Decrypt(My.Settings.DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER")
        Dim SelectedSubject As String
        Dim dgv As DataTable

        ' Both pickers are detached first so that reassigning their values below does not raise
        ' ValueChanged from inside this routine; they are attached again right after.
        RemoveHandler dtpFrom.ValueChanged, AddressOf dtpFrom_ValueChanged
        RemoveHandler dtpTo.ValueChanged, AddressOf dtpTo_ValueChanged
        ' Formatting to a date-only string and assigning it back through implicit conversion drops
        ' the time part, so a value at 14:25 becomes the same day at 00:00 and the range
        ' comparisons below work on whole days.
        dtpFrom.Value = dtpFrom.Value.ToString("yyyy/MM/dd")
        dtpTo.Value = dtpTo.Value.ToString("yyyy/MM/dd")
        AddHandler dtpFrom.ValueChanged, AddressOf dtpFrom_ValueChanged
        AddHandler dtpTo.ValueChanged, AddressOf dtpTo_ValueChanged

        Dim greekCulture As New System.Globalization.CultureInfo("el-GR")

        ' Val reads the leading number of the label text and yields 0 when the text starts with no
        ' digits, so every query below then filters on StudentID 0.
        Dim lblIDonShow As Integer = Val(lblID.Text)
        Me.Cursor = Cursors.WaitCursor
        ' Delay2Count stays 0 when the setting is Null or 0, and only a non-zero value makes the
        ' second-delay title and count visible.
        Dim Delay2Count As Integer = 0
        Dim dt As DataTable
        Dim sqlDelay2Count = "SELECT Delay2Count FROM Settings"
        dt = RunSqlAccessR(sqlDelay2Count)
        ' Only the first Settings row is read, and an empty result would make Rows(0) throw.
        If Not IsDBNull(dt.Rows(0).Item("Delay2Count")) Then
            If dt.Rows(0).Item("Delay2Count") <> 0 Then
                Delay2Count = dt.Rows(0).Item("Delay2Count")
            End If
        End If
        Dim Delay2 As DataTable
        Dim sqlDelay2 = "SELECT * FROM Absence_Delay;"
        ' Every Absence_Delay row is loaded, and the student, subject and teacher filters are
        ' applied in memory by the queries below.
        Delay2 = RunSqlAccessR(sqlDelay2)

        If chkShowTotalAbsents.Checked Then

            Label4.Visible = True
            Label5.Visible = True
            Label6.Visible = True
            lbltotAbs.Visible = True
            lblTotDel.Visible = True
            lblUnc.Visible = True
            Label10.Visible = True
            Label11.Visible = True
            Label13.Visible = True
            Label14.Visible = True
            Label15.Visible = True
            Label16.Visible = True
            Label17.Visible = True
            lblUnjustified.Visible = True
            lblJustified.Visible = True
            lblJustifyDoctor.Visible = True
            lblJustifyParent.Visible = True
            lblExpelled.Visible = True
            lblNotClassified.Visible = True

            If Delay2Count > 0 Then
                lblDelay2CountTitle.Visible = True
                lblDelay2Count.Visible = True
            Else
                lblDelay2CountTitle.Visible = False
                lblDelay2Count.Visible = False
            End If

            ' Index 0 of the combo is the all-subjects row inserted further down, so only an index
            ' above 0 means a specific subject.
            If cbSubject.SelectedIndex > 0 Then

                SelectedSubject = cbSubject.Text

                ' Grouping by AbsenceID and counting the groups gives the number of distinct
                ' AbsenceID values for this student and subject. The inner join with Students_
                ' drops absences whose student is missing from Students_.
                Dim TotalAbsence = (From Absence In mdCopyTablesToPublicVar.Absence_ Join Students In mdCopyTablesToPublicVar.Students_ On Absence("StudentID") Equals Students("StudentID")
                                    Where Absence("StudentID") = lblIDonShow And Absence("Subject") = SelectedSubject
                                    Group By AbsenceID = Absence("AbsenceID") Into Group, Count()
                                    Select Group.Count).Count

                ' Every delay row for the same student and subject, counted in full.
                Dim TotalAbsenceDelay2 = (From Absence_Delay In Delay2
                                          Where Absence_Delay("StudentID") = lblIDonShow And Absence_Delay("Subject") = SelectedSubject
                                          Select Absence_Delay("StudentID")).ToList

                ' Delay rows that also appear in Absence_ with the same date, period and student.
                ' Subtracting them makes an hour present in both tables add only once.
                Dim TotalAbsenceNotDelay2 = (From Absence_Delay In Delay2
                                             Join Absence In mdCopyTablesToPublicVar.Absence_
                                             On New With {Key .AbDate = Absence_Delay("AbDate"), Key .Period = Absence_Delay("Period"), Key .StudentID = Absence_Delay("StudentID")} Equals
                                             New With {Key .AbDate = Absence("AbDate"), Key .Period = Absence("Period"), Key .StudentID = Absence("StudentID")}
                                             Where Absence_Delay("StudentID") = lblIDonShow And Absence_Delay("Subject") = SelectedSubject
                                             Select Absence_Delay("StudentID")).ToList

                ' For example, 12 distinct absence IDs and 3 delay rows, 1 of which matches
                ' Absence_, give 12 + (3 - 1) = 14.
                TotalAbsence = TotalAbsence + (TotalAbsenceDelay2.Count - TotalAbsenceNotDelay2.Count)
                lbltotAbs.Text = TotalAbsence
                ' Any non-zero Delay counts as a delay here. The next query counts only Delay
                ' values above 1, and its result feeds the second-delay label.
                Dim TotalDelays = (From Absence In mdCopyTablesToPublicVar.Absence_ Join Students In mdCopyTablesToPublicVar.Students_ On Absence("StudentID") Equals Students("StudentID")
                                   Where Absence("StudentID") = lblIDonShow And Absence("Delay") <> 0 And Absence("Subject") = SelectedSubject
                                   Group By AbsenceID = Absence("AbsenceID") Into Group, Count()
                                   Select Group.Count).Count
                lblTotDel.Text = TotalDelays
                Dim TotalDelays2 = (From Absence In mdCopyTablesToPublicVar.Absence_ Join Students In mdCopyTablesToPublicVar.Students_ On Absence("StudentID") Equals Students("StudentID")
                                    Where Absence("StudentID") = lblIDonShow And Absence("Delay") > 1 And Absence("Subject") = SelectedSubject
                                    Group By AbsenceID = Absence("AbsenceID") Into Group, Count()
                                    Select Group.Count).Count
                lblDelay2Count.Text = TotalDelays2
            Else
                ' The same three counts as above without the subject filter, used when the
                ' all-subjects row is selected.
                Dim TotalAbsence = (From Absence In mdCopyTablesToPublicVar.Absence_ Join Students In mdCopyTablesToPublicVar.Students_ On Absence("StudentID") Equals Students("StudentID")
                                    Where Absence("StudentID") = lblIDonShow
                                    Group By AbsenceID = Absence("AbsenceID") Into Group, Count()
                                    Select Group.Count).Count

                Dim TotalAbsenceDelay2 = (From Absence_Delay In Delay2
                                          Where Absence_Delay("StudentID") = lblIDonShow
                                          Select Absence_Delay("StudentID")).ToList

                Dim TotalAbsenceNotDelay2 = (From Absence_Delay In Delay2
                                             Join Absence In mdCopyTablesToPublicVar.Absence_
                                             On New With {Key .AbDate = Absence_Delay("AbDate"), Key .Period = Absence_Delay("Period"), Key .StudentID = Absence_Delay("StudentID")} Equals
                                             New With {Key .AbDate = Absence("AbDate"), Key .Period = Absence("Period"), Key .StudentID = Absence("StudentID")}
                                             Where Absence_Delay("StudentID") = lblIDonShow
                                             Select Absence_Delay("StudentID")).ToList

                TotalAbsence = TotalAbsence + (TotalAbsenceDelay2.Count - TotalAbsenceNotDelay2.Count)

                lbltotAbs.Text = TotalAbsence
                Dim TotalDelays = (From Absence In mdCopyTablesToPublicVar.Absence_ Join Students In mdCopyTablesToPublicVar.Students_ On Absence("StudentID") Equals Students("StudentID")
                                   Where Absence("StudentID") = lblIDonShow And Absence("Delay") <> 0
                                   Group By AbsenceID = Absence("AbsenceID") Into Group, Count()
                                   Select Group.Count).Count
                lblTotDel.Text = TotalDelays
                Dim TotalDelays2 = (From Absence In mdCopyTablesToPublicVar.Absence_ Join Students In mdCopyTablesToPublicVar.Students_ On Absence("StudentID") Equals Students("StudentID")
                                    Where Absence("StudentID") = lblIDonShow And Absence("Delay") > 1
                                    Group By AbsenceID = Absence("AbsenceID") Into Group, Count()
                                    Select Group.Count).Count
                lblDelay2Count.Text = TotalDelays2
            End If

            ' Counts distinct AbDate values inside the picker range across all of Absence_. The
            ' grouping has no student filter, so any student's absence on a day makes that day
            ' count.
            Dim TotalUnc = (From Absence In mdCopyTablesToPublicVar.Absence_ Where Absence("AbDate") >= dtpFrom.Value And Absence("AbDate") <= dtpTo.Value
                            Group By AbDate = Absence("AbDate") Into Group, Count()
                            Select Group.Count).Count

            ' Each counted day is taken as 7 periods, so 4 distinct days give 28.
            lblUnc.Text = 7 * TotalUnc

            ' The student's choices and class below are the TmSynd values treated as lessons this
            ' student attends.
            Dim StudentChoice = (From StudentChoices In mdCopyTablesToPublicVar.StudentChoices_ Where StudentChoices("StudentID") = lblIDonShow
                                 Select StudentChoices("Choice")).ToList

            Dim Students_Classes = (From Students In mdCopyTablesToPublicVar.Students_ Where Students("StudentID") = lblIDonShow
                                    Select Students("Class")).ToList

            ' Counts distinct (Period, AbDate) slots in the range whose TmSynd is the student's
            ' class or one of the student's choices, whichever student the absence row belongs to.
            Dim TotalRegistered = (From Absence In mdCopyTablesToPublicVar.Absence_
                                   Where Absence("AbDate") >= dtpFrom.Value And Absence("AbDate") <= dtpTo.Value And (Students_Classes.Contains(Absence("TmSynd")) Or StudentChoice.Contains(Absence("TmSynd")))
                                   Group By Period = Absence("Period"), AbDate = Absence("AbDate") Into Group, Count()
                                   Select Group.Count).Count

            ' Implicit conversion turns the label text back into a number, so 28 possible slots
            ' with 20 registered leave 8 in the label.
            lblUnc.Text = lblUnc.Text - TotalRegistered

        End If

        ' The teacher title and name are visible only with the current-teacher option on, but the
        ' name text is refreshed either way.
        Label3.Visible = chkCurrentTeacherOnly.Checked
        lblTeacherName.Visible = chkCurrentTeacherOnly.Checked
        lblTeacherName.Text = TeacherName

        ' r is declared without a type, so it is Object. Every later access to its fields,
        ' including in both For Each loops, is resolved late-bound.
        Dim r = Nothing
        Dim s As String
        s = "SELECT * FROM tblJustifyAbsence;"
        ' The justification table is reloaded on every call and serves as the right side of the
        ' left joins below.
        Dim dtJustify As DataTable = RunSqlAccessR(s)

        ' Read again here because the earlier assignment only runs when the totals are shown.
        SelectedSubject = cbSubject.Text

        ' The four branches build the same queries and differ only in the subject and teacher
        ' filters. The current-teacher option also changes the labels above and decides whether
        ' totals are recalculated at the end.
        If chkCurrentTeacherOnly.Checked And cbSubject.SelectedIndex > 0 Then
            ' Group Join followed by From g In Group.DefaultIfEmpty forms a left outer join on
            ' student, period and date. An absence with no justification row still appears, with g
            ' Nothing and an empty AbJustification.
            r = From Absence In mdCopyTablesToPublicVar.Absence_
                Group Join AbsenceJustify In dtJustify
                      On New With {Key .StudnetID = Absence("StudentID"), Key .Period = Absence("Period"), Key .AbDate = Absence("AbDate")} Equals
                      New With {Key .StudnetID = AbsenceJustify("StudentID"), Key .Period = AbsenceJustify("Period"), Key .AbDate = AbsenceJustify("AbDate")} Into Group
                Join Students In mdCopyTablesToPublicVar.Students_ On Absence("StudentID") Equals Students("StudentID")
                Where Absence("StudentID") = lblIDonShow And Absence("Subject") = SelectedSubject And Absence("Teacher") = TeacherName
                Order By Absence("AbDate"), Absence("Period")
                From g In Group.DefaultIfEmpty
                Select StudentID = Absence("StudentID"), AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName"),
                       [Class] = Students("Class"), AbDate = Absence("AbDate"), Period = Absence("Period"), TmSynd = Absence("TmSynd"), Subject = Absence("Subject"),
                       Delay = Absence("Delay"), Teacher = Absence("Teacher"),
                       AbJustification = If(g Is Nothing, "", g("AbJustification"))

            ' Absence_Delay rows go through the same join and projection, so both sequences share
            ' one anonymous type. Delay rows without a justification get a fixed Greek label
            ' instead of an empty string.
            Dim b2 = From Absence_Delay In Delay2
                     Group Join AbsenceJustify In dtJustify
                           On New With {Key .StudentID = Absence_Delay("StudentID"), Key .Period = Absence_Delay("Period"), Key .AbDate = Absence_Delay("AbDate")} Equals
                           New With {Key .StudentID = AbsenceJustify("StudentID"), Key .Period = AbsenceJustify("Period"), Key .AbDate = AbsenceJustify("AbDate")} Into Group
                     Join Students In mdCopyTablesToPublicVar.Students_ On Absence_Delay("StudentID") Equals Students("StudentID")
                     Where Absence_Delay("StudentID") = lblIDonShow And Absence_Delay("Subject") = SelectedSubject And Absence_Delay("Teacher") = TeacherName
                     Order By Absence_Delay("AbDate"), Absence_Delay("Period")
                     From g In Group.DefaultIfEmpty
                     Select StudentID = Absence_Delay("StudentID"), AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName"),
                            [Class] = Students("Class"), AbDate = Absence_Delay("AbDate"), Period = Absence_Delay("Period"), TmSynd = Absence_Delay("TmSynd"), Subject = Absence_Delay("Subject"),
                            Delay = Absence_Delay("Delay"), Teacher = Absence_Delay("Teacher"),
                            AbJustification = If(g Is Nothing, "Αποβολή", g("AbJustification"))

            ' ToList runs the combined query once at this point, so later passes over r read the
            ' stored list rather than re-evaluating the joins.
            Dim b = b2.Union(r).ToList
            ' Sorting again by date and then period is needed because the combined list places all
            ' delay rows before the absence rows. The per-date table below relies on this order
            ' for its numbering.
            r = From qsad In b Order By qsad.AbDate, qsad.Period
                Select qsad.StudentID, qsad.AM, qsad.LastName, qsad.FirstName, qsad.Class, qsad.AbDate,
                       qsad.Period, qsad.TmSynd, qsad.Subject, qsad.Delay, qsad.Teacher, qsad.AbJustification

        ElseIf chkCurrentTeacherOnly.Checked And cbSubject.SelectedIndex <= 0 Then

            r = From Absence In mdCopyTablesToPublicVar.Absence_
                Group Join AbsenceJustify In dtJustify
                      On New With {Key .StudnetID = Absence("StudentID"), Key .Period = Absence("Period"), Key .AbDate = Absence("AbDate")} Equals
                      New With {Key .StudnetID = AbsenceJustify("StudentID"), Key .Period = AbsenceJustify("Period"), Key .AbDate = AbsenceJustify("AbDate")} Into Group
                Join Students In mdCopyTablesToPublicVar.Students_ On Absence("StudentID") Equals Students("StudentID")
                Where Absence("StudentID") = lblIDonShow And Absence("Teacher") = TeacherName
                Order By Absence("AbDate"), Absence("Period")
                From g In Group.DefaultIfEmpty
                Select StudentID = Absence("StudentID"), AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName"),
                       [Class] = Students("Class"), AbDate = Absence("AbDate"), Period = Absence("Period"), TmSynd = Absence("TmSynd"), Subject = Absence("Subject"),
                       Delay = Absence("Delay"), Teacher = Absence("Teacher"),
                       AbJustification = If(g Is Nothing, "", g("AbJustification"))

            Dim b2 = From Absence_Delay In Delay2
                     Group Join AbsenceJustify In dtJustify
                           On New With {Key .StudentID = Absence_Delay("StudentID"), Key .Period = Absence_Delay("Period"), Key .AbDate = Absence_Delay("AbDate")} Equals
                           New With {Key .StudentID = AbsenceJustify("StudentID"), Key .Period = AbsenceJustify("Period"), Key .AbDate = AbsenceJustify("AbDate")} Into Group
                     Join Students In mdCopyTablesToPublicVar.Students_ On Absence_Delay("StudentID") Equals Students("StudentID")
                     Where Absence_Delay("StudentID") = lblIDonShow And Absence_Delay("Teacher") = TeacherName
                     Order By Absence_Delay("AbDate"), Absence_Delay("Period")
                     From g In Group.DefaultIfEmpty
                     Select StudentID = Absence_Delay("StudentID"), AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName"),
                            [Class] = Students("Class"), AbDate = Absence_Delay("AbDate"), Period = Absence_Delay("Period"), TmSynd = Absence_Delay("TmSynd"), Subject = Absence_Delay("Subject"),
                            Delay = Absence_Delay("Delay"), Teacher = Absence_Delay("Teacher"),
                            AbJustification = If(g Is Nothing, "Αποβολή", g("AbJustification"))

            Dim b = b2.Union(r).ToList
            r = From qsad In b Order By qsad.AbDate, qsad.Period
                Select qsad.StudentID, qsad.AM, qsad.LastName, qsad.FirstName, qsad.Class, qsad.AbDate,
                       qsad.Period, qsad.TmSynd, qsad.Subject, qsad.Delay, qsad.Teacher, qsad.AbJustification

        ElseIf chkCurrentTeacherOnly.Checked = False And cbSubject.SelectedIndex > 0 Then

            r = From Absence In mdCopyTablesToPublicVar.Absence_
                Group Join AbsenceJustify In dtJustify
                      On New With {Key .StudnetID = Absence("StudentID"), Key .Period = Absence("Period"), Key .AbDate = Absence("AbDate")} Equals
                      New With {Key .StudnetID = AbsenceJustify("StudentID"), Key .Period = AbsenceJustify("Period"), Key .AbDate = AbsenceJustify("AbDate")} Into Group
                Join Students In mdCopyTablesToPublicVar.Students_ On Absence("StudentID") Equals Students("StudentID")
                Where Absence("StudentID") = lblIDonShow And Absence("Subject") = SelectedSubject
                Order By Absence("AbDate"), Absence("Period")
                From g In Group.DefaultIfEmpty
                Select StudentID = Absence("StudentID"), AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName"),
                       [Class] = Students("Class"), AbDate = Absence("AbDate"), Period = Absence("Period"), TmSynd = Absence("TmSynd"), Subject = Absence("Subject"),
                       Delay = Absence("Delay"), Teacher = Absence("Teacher"),
                       AbJustification = If(g Is Nothing, "", g("AbJustification"))

            Dim b2 = From Absence_Delay In Delay2
                     Group Join AbsenceJustify In dtJustify
                           On New With {Key .StudentID = Absence_Delay("StudentID"), Key .Period = Absence_Delay("Period"), Key .AbDate = Absence_Delay("AbDate")} Equals
                           New With {Key .StudentID = AbsenceJustify("StudentID"), Key .Period = AbsenceJustify("Period"), Key .AbDate = AbsenceJustify("AbDate")} Into Group
                     Join Students In mdCopyTablesToPublicVar.Students_ On Absence_Delay("StudentID") Equals Students("StudentID")
                     Where Absence_Delay("StudentID") = lblIDonShow And Absence_Delay("Subject") = SelectedSubject
                     Order By Absence_Delay("AbDate"), Absence_Delay("Period")
                     From g In Group.DefaultIfEmpty
                     Select StudentID = Absence_Delay("StudentID"), AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName"),
                            [Class] = Students("Class"), AbDate = Absence_Delay("AbDate"), Period = Absence_Delay("Period"), TmSynd = Absence_Delay("TmSynd"), Subject = Absence_Delay("Subject"),
                            Delay = Absence_Delay("Delay"), Teacher = Absence_Delay("Teacher"),
                            AbJustification = If(g Is Nothing, "Αποβολή", g("AbJustification"))

            Dim b = b2.Union(r).ToList
            r = From qsad In b Order By qsad.AbDate, qsad.Period
                Select qsad.StudentID, qsad.AM, qsad.LastName, qsad.FirstName, qsad.Class, qsad.AbDate,
                       qsad.Period, qsad.TmSynd, qsad.Subject, qsad.Delay, qsad.Teacher, qsad.AbJustification

        ElseIf chkCurrentTeacherOnly.Checked = False And cbSubject.SelectedIndex <= 0 Then

            ' With neither filter, every absence and delay row of this student is listed.
            r = From Absence In mdCopyTablesToPublicVar.Absence_
                Group Join AbsenceJustify In dtJustify
                      On New With {Key .StudnetID = Absence("StudentID"), Key .Period = Absence("Period"), Key .AbDate = Absence("AbDate")} Equals
                      New With {Key .StudnetID = AbsenceJustify("StudentID"), Key .Period = AbsenceJustify("Period"), Key .AbDate = AbsenceJustify("AbDate")} Into Group
                Join Students In mdCopyTablesToPublicVar.Students_ On Absence("StudentID") Equals Students("StudentID")
                Where Absence("StudentID") = lblIDonShow
                Order By Absence("AbDate"), Absence("Period")
                From g In Group.DefaultIfEmpty
                Select StudentID = Absence("StudentID"), AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName"),
                       [Class] = Students("Class"), AbDate = Absence("AbDate"), Period = Absence("Period"), TmSynd = Absence("TmSynd"), Subject = Absence("Subject"),
                       Delay = Absence("Delay"), Teacher = Absence("Teacher"),
                       AbJustification = If(g Is Nothing, "", g("AbJustification"))

            Dim b2 = From Absence_Delay In Delay2
                     Group Join AbsenceJustify In dtJustify
                           On New With {Key .StudentID = Absence_Delay("StudentID"), Key .Period = Absence_Delay("Period"), Key .AbDate = Absence_Delay("AbDate")} Equals
                           New With {Key .StudentID = AbsenceJustify("StudentID"), Key .Period = AbsenceJustify("Period"), Key .AbDate = AbsenceJustify("AbDate")} Into Group
                     Join Students In mdCopyTablesToPublicVar.Students_ On Absence_Delay("StudentID") Equals Students("StudentID")
                     Where Absence_Delay("StudentID") = lblIDonShow
                     Order By Absence_Delay("AbDate"), Absence_Delay("Period")
                     From g In Group.DefaultIfEmpty
                     Select StudentID = Absence_Delay("StudentID"), AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName"),
                            [Class] = Students("Class"), AbDate = Absence_Delay("AbDate"), Period = Absence_Delay("Period"), TmSynd = Absence_Delay("TmSynd"), Subject = Absence_Delay("Subject"),
                            Delay = Absence_Delay("Delay"), Teacher = Absence_Delay("Teacher"),
                            AbJustification = If(g Is Nothing, "Αποβολή", g("AbJustification"))

            Dim b = b2.Union(r).ToList
            r = From qsad In b Order By qsad.AbDate, qsad.Period
                Select qsad.StudentID, qsad.AM, qsad.LastName, qsad.FirstName, qsad.Class, qsad.AbDate,
                       qsad.Period, qsad.TmSynd, qsad.Subject, qsad.Delay, qsad.Teacher, qsad.AbJustification

        End If
        ' This first table holds every row of r in flat form. Only its subject column is used, to
        ' rebuild the subject combo, and dgv is then replaced by the per-date table.
        dgv = New DataTable
        dgv.Columns.Add("StudentID", Type.GetType("System.Int32"))
        dgv.Columns.Add("AM", Type.GetType("System.String"))
        dgv.Columns.Add("LastName", Type.GetType("System.String"))
        dgv.Columns.Add("FirstName", Type.GetType("System.String"))
        dgv.Columns.Add("Class", Type.GetType("System.String"))
        dgv.Columns.Add("Ημερομηνία" + vbCrLf + "Απουσίας", Type.GetType("System.DateTime"))
        dgv.Columns.Add("Ημέρα", Type.GetType("System.String"))
        dgv.Columns.Add("Περ", Type.GetType("System.String"))
        dgv.Columns.Add("Τμήμα/" + vbCrLf + "Συνδιδασκαλία", Type.GetType("System.String"))
        dgv.Columns.Add("Μάθημα", Type.GetType("System.String"))
        dgv.Columns.Add("Καθ", Type.GetType("System.String"))
        dgv.Columns.Add("Καθηγητής", Type.GetType("System.String"))
        dgv.Columns.Add("Χαρακτηρισμός", Type.GetType("System.String"))

        ' The loop reads r's fields by name through late binding, so the names must match those
        ' projected in the branches above.
        For Each FilteredAbsences In r
            Dim row = dgv.NewRow
            Dim AbDate1 As Date
            row("StudentID") = FilteredAbsences.StudentID
            row("AM") = FilteredAbsences.AM
            row("LastName") = FilteredAbsences.LastName
            row("FirstName") = FilteredAbsences.FirstName
            row("Class") = FilteredAbsences.Class
            AbDate1 = FilteredAbsences.AbDate
            ' The date is written as dd/MM/yyyy text into a DateTime column and converted there,
            ' while the day-name column takes the weekday name from the same Date value.
            row("Ημερομηνία" + vbCrLf + "Απουσίας") = AbDate1.ToString("dd/MM/yyyy")
            row("Ημέρα") = AbDate1.ToString("dddd")
            row("Περ") = FilteredAbsences.Period
            row("Τμήμα/" + vbCrLf + "Συνδιδασκαλία") = FilteredAbsences.TmSynd
            row("Μάθημα") = FilteredAbsences.Subject
            row("Καθ") = FilteredAbsences.Delay
            row("Καθηγητής") = FilteredAbsences.Teacher
            row("Χαρακτηρισμός") = FilteredAbsences.AbJustification
            dgv.Rows.Add(row)
        Next

        ' Captured before rebinding, because assigning a new DataSource changes cbSubject.Text.
        Dim SelectedTemp = cbSubject.Text
        Dim dtSubject As New DataTable
        Dim drSubject As DataRow
        drSubject = dtSubject.NewRow

        ' Sorting the view and taking a distinct copy of its subject column lists each subject
        ' found in r once, in ascending order. When a subject is already selected, r holds only
        ' that subject, so the list shrinks to it plus the all-subjects row.
        dgv.DefaultView.Sort = "Μάθημα ASC"
        dtSubject = New DataTable
        dtSubject = dgv.DefaultView.ToTable(True, "Μάθημα")

        ' The all-subjects row goes in at index 0, which the SelectedIndex > 0 and <= 0 tests
        ' throughout this routine rely on.
        drSubject = dtSubject.NewRow
        drSubject.Item("Μάθημα") = "Όλα τα Μαθήματα"
        dtSubject.Rows.InsertAt(drSubject, 0)

        ' Detached so that rebinding and reselecting do not raise SelectedIndexChanged while this
        ' routine is still running.
        RemoveHandler Me.cbSubject.SelectedIndexChanged, AddressOf Me.cbSubject_SelectedIndexChanged
        cbSubject.DataSource = dtSubject
        cbSubject.DisplayMember = "Μάθημα"
        ' FindStringExact returns -1 when the previous text is missing from the new list. The
        ' check below then falls back to the all-subjects row, as it also does when nothing was
        ' selected.
        cbSubject.SelectedIndex = cbSubject.FindStringExact(SelectedTemp)
        If cbSubject.SelectedIndex = -1 Or SelectedTemp = "" Then
            cbSubject.SelectedIndex = 0
        End If
        AddHandler Me.cbSubject.SelectedIndexChanged, AddressOf Me.cbSubject_SelectedIndexChanged


        ' The table actually shown has one row per absence date, with A/A numbering, the weekday,
        ' the date and one text column per period named by its number.
        dgv = New DataTable
        dgv.Columns.Add("A/A", Type.GetType("System.Int32"))
        dgv.Columns.Add("Ημέρα", Type.GetType("System.String"))
        dgv.Columns.Add("Ημ/νία", Type.GetType("System.DateTime"))
        dgv.Columns.Add("1η Περ.", Type.GetType("System.String"))
        dgv.Columns.Add("2η Περ.", Type.GetType("System.String"))
        dgv.Columns.Add("3η Περ.", Type.GetType("System.String"))
        dgv.Columns.Add("4η Περ.", Type.GetType("System.String"))
        dgv.Columns.Add("5η Περ.", Type.GetType("System.String"))
        dgv.Columns.Add("6η Περ.", Type.GetType("System.String"))
        dgv.Columns.Add("7η Περ.", Type.GetType("System.String"))

        ' Only the first Settings_ value of days8 is looked at. Any non-empty text adds an eighth
        ' period column, and an empty string keeps seven.
        Dim Nr = From Settings In mdCopyTablesToPublicVar.Settings_ Select Settings("days8")
        Dim Days As Integer = If(Nr(0) <> "", 8, 7)
        If Days = 8 Then
            dgv.Columns.Add("8η Περ.", Type.GetType("System.String"))
        End If

        ' n numbers date rows as they are created. Because r is ordered by date, A/A rises with
        ' the dates.
        Dim n As Integer = 0
        For Each FilteredAbsences In r
            Dim AbDate2 As Date = FilteredAbsences.AbDate

            ' A DataTable filter needs the date as a #...# literal, and the search finds the row
            ' already created for this date, if any.
            Dim filter = "[Ημ/νία] = #" & AbDate2.ToString("yyyy/MM/dd") & "#"
            Dim dr = dgv.Select(filter)
            If dr.Count > 0 Then
                ' The target column comes from Period, so Period 3 writes into the 3η Περ. column,
                ' and a Period with no matching column makes the item lookup throw. A later entry
                ' for the same date and period overwrites the earlier one, and a Delay of 0 is
                ' shown as --.
                dr(0).Item(FilteredAbsences.Period & "η Περ.") = FilteredAbsences.TmSynd & vbCrLf _
                        & FilteredAbsences.Subject & vbCrLf & "Καθ:" _
                        & If(FilteredAbsences.Delay = 0, "--", FilteredAbsences.Delay) & " | Χαρ: " _
                        & Characterism(FilteredAbsences.AbJustification) & vbCrLf _
                        & FilteredAbsences.Teacher
            Else
                ' First entry for this date, so a new numbered row is started and the period cell
                ' is filled the same way as above.
                n = n + 1
                Dim row = dgv.NewRow
                row("A/A") = n
                row("Ημέρα") = AbDate2.ToString("dddd")
                row("Ημ/νία") = AbDate2.ToString("dd/MM/yyyy")
                row.Item(FilteredAbsences.Period & "η Περ.") = FilteredAbsences.TmSynd & vbCrLf _
                        & FilteredAbsences.Subject & vbCrLf & "Καθ:" _
                        & If(FilteredAbsences.Delay = 0, "--", FilteredAbsences.Delay) & " | Χαρ: " _
                        & Characterism(FilteredAbsences.AbJustification) & vbCrLf _
                        & FilteredAbsences.Teacher
                dgv.Rows.Add(row)
            End If
        Next
        ' Binding the new table replaces whatever the grid showed from the previous run.
        DataGridView2.DataSource = dgv
        FixDgvSize()

        ' Row 0 is read without a check, so the student must exist in Students_ or the header
        ' labels cannot be filled.
        Dim FilteredStudent = From Students In mdCopyTablesToPublicVar.Students_ Where Students("StudentID") = lblIDonShow
                              Select AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName"), [Class] = Students("Class")

        lblAM.Text = FilteredStudent(0).AM
        lblLastName.Text = FilteredStudent(0).LastName
        lblFirstName.Text = FilteredStudent(0).FirstName
        lblClass.Text = FilteredStudent(0).Class

        ' GrayAbsenceNotRegistered is called only when the grid has at least one row.
        If DataGridView2.RowCount > 0 Then
            GrayAbsenceNotRegistered()
        End If

        ' Justification totals are refreshed only with the current-teacher option off. Otherwise
        ' these labels keep the values from the previous run.
        Dim absTot As New List(Of Integer)
        If Not chkCurrentTeacherOnly.Checked And cbSubject.SelectedIndex > 0 Then

            absTot = CalculateAbsenceTotals(lblIDonShow, SelectedSubject, dtpFrom.Value, dtpTo.Value)
            lblUnjustified.Text = absTot(5)
            lblExpelled.Text = absTot(6)
            lblJustifyDoctor.Text = absTot(7)
            lblJustifyParent.Text = absTot(8)
            ' Justified is the sum of indices 7 and 8, and not-classified is index 0 minus both.
            ' With 10, 3 and 2 the labels show 5 justified and 5 not classified.
            lblJustified.Text = absTot(7) + absTot(8)
            lblNotClassified.Text = absTot(0) - absTot(7) - absTot(8)
        ElseIf Not chkCurrentTeacherOnly.Checked And cbSubject.SelectedIndex <= 0 Then

            ' Nothing is passed as the subject when the all-subjects row is selected, and the same
            ' label arithmetic follows.
            absTot = CalculateAbsenceTotals(lblIDonShow, Nothing, dtpFrom.Value, dtpTo.Value)
            lblUnjustified.Text = absTot(5)
            lblExpelled.Text = absTot(6)
            lblJustifyDoctor.Text = absTot(7)
            lblJustifyParent.Text = absTot(8)
            lblJustified.Text = absTot(7) + absTot(8)
            lblNotClassified.Text = absTot(0) - absTot(7) - absTot(8)

        End If
        ' The wait cursor set near the start is restored only when the routine reaches this line.
        Me.Cursor = Cursors.Default

    End Sub
End Class
