' Flags the subjects in which one student's absences have reached five times the subject's weekly
' periods, and returns them as a table. Calculate5x copies the timetable and both absence sources
' into local DataTables, uppercasing subjects and stripping their diacritics. It then counts the
' student's weekly periods per subject from the timetable groups that match the student's choices
' and class, and counts the student's absences per subject. The two counts are joined on subject
' and AM. It reads the form's StudentID and the shared tables in mdCopyTablesToPublicVar, and
' shows the wait cursor while it runs.
Partial Public Class frmStudentProfile
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns a DataTable with one row per flagged subject: the subject, the absence total, the
    ''' weekly periods and a limit of seven times the weekly periods. A subject under the threshold
    ''' gets no row, so an empty table means nothing was flagged.
    ''' </summary>
    Private Function Calculate5x()
        Me.Cursor = Cursors.WaitCursor
        Dim StudentClass As String

        Dim sql As String = "SELECT Class FROM Students WHERE StudentID= " & StudentID
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
        ' Requires a Students row for StudentID; with none, Rows(0) throws before any counting
        ' starts.
        StudentClass = dt.Rows(0)("Class")

        '5> check
        Dim dvTmSynd = (From TimeTable In mdCopyTablesToPublicVar.TimeTable_
                        Select
                            TimeTableID = TimeTable("TimeTableID"),
                            TeacherName = TimeTable("TeacherName"),
                            [Day] = TimeTable("Day"),
                            Period = TimeTable("Period"),
                            [Subject] = TimeTable("Subject"),
                            Room = TimeTable("Room"),
                            TmSynd = TimeTable("TmSynd"))
        ' Typed local copy of the timetable, so the subject can be rewritten into the normalized
        ' form that the later joins compare against.
        Dim TmSyndDT As New DataTable
        TmSyndDT.Columns.Add("TimeTableID", Type.GetType("System.Int32"))
        TmSyndDT.Columns.Add("TeacherName", Type.GetType("System.String"))
        TmSyndDT.Columns.Add("Day", Type.GetType("System.String"))
        TmSyndDT.Columns.Add("Period", Type.GetType("System.Int32"))
        TmSyndDT.Columns.Add("Subject", Type.GetType("System.String"))
        TmSyndDT.Columns.Add("Room", Type.GetType("System.String"))
        TmSyndDT.Columns.Add("TmSynd", Type.GetType("System.String"))

        For Each TimeTable In dvTmSynd
            Dim dr As DataRow = TmSyndDT.NewRow
            dr("TimeTableID") = TimeTable.TimeTableID
            dr("TeacherName") = TimeTable.TeacherName
            dr("Day") = TimeTable.Day
            dr("Period") = TimeTable.Period
            ' Subjects are uppercased and stripped of diacritics on both the timetable side and
            ' the absence side, so the same subject typed with different accents or case still
            ' matches in the join on Μάθημα.
            dr("Subject") = UCase(frmSelectTeacher.RemoveDiacritics(TimeTable.Subject))
            dr("Room") = TimeTable.Room
            dr("TmSynd") = TimeTable.TmSynd
            TmSyndDT.Rows.Add(dr)
        Next

        ' The distinct TmSynd values the student chose; each is matched against timetable groups
        ' below.
        Dim dvStudentChoices = (From StudentChoices In mdCopyTablesToPublicVar.StudentChoices_
                                Join Students In mdCopyTablesToPublicVar.Students_
                                On StudentChoices("StudentID") Equals Students("StudentID")
                                Where StudentChoices("StudentID") = StudentID
                                Select AM = Students("AM"), StudentID = StudentChoices("StudentID"), Choice = StudentChoices("Choice")).Distinct

        ' Adds the student's class as one more TmSynd value, so class-wide lessons are counted
        ' too. Because the class comes through the join with StudentChoices_, a student with no
        ' choice rows contributes no class either, and the whole result is then empty.
        Dim dvStudentsClasses = (From StudentChoices In mdCopyTablesToPublicVar.StudentChoices_
                                 Join Students In mdCopyTablesToPublicVar.Students_
                                 On StudentChoices("StudentID") Equals Students("StudentID")
                                 Where StudentChoices("StudentID") = StudentID
                                 Select AM = Students("AM"), StudentID = Students("StudentID"), Choice = Students("Class")).Distinct

        Dim dvStudentChoicesAndClasses = dvStudentChoices.Concat(dvStudentsClasses)

        ' Counts, per AM and subject, the timetable rows whose TmSynd is one of the student's
        ' choices or the class, ignoring blank subjects; that count serves as the periods per
        ' week. Example: three timetable rows for MATHS in the student's class give
        ' ΠερίοδοιαναΕβδομάδα = 3. The From g clause re-expands each group so every member row
        ' carries the group count before Distinct.
        Dim dvTmSyndCount = (From StudentChoicesAndClasses In dvStudentChoicesAndClasses.AsEnumerable
                             Join TimeTable In TmSyndDT.AsEnumerable
                             On StudentChoicesAndClasses.Choice Equals TimeTable("TmSynd")
                             Where TimeTable("Subject") <> "" And StudentChoicesAndClasses.StudentID = StudentID
                             Group By AM = StudentChoicesAndClasses.AM, Subject = TimeTable("Subject") Into Group, Count()
                             From g In Group.AsEnumerable
                             Select AM = g.StudentChoicesAndClasses.AM,
                                    ΠερίοδοιαναΕβδομάδα = Group.Count(),
                                    Μάθημα = g.TimeTable("Subject")).Distinct

        Dim Absence_ = (From Absence In mdCopyTablesToPublicVar.Absence_)

        Dim AbsenceDT As New DataTable
        AbsenceDT.Columns.Add("AbsenceID", Type.GetType("System.Int32"))
        AbsenceDT.Columns.Add("StudentID", Type.GetType("System.Int32"))
        AbsenceDT.Columns.Add("AbDate", Type.GetType("System.DateTime"))
        AbsenceDT.Columns.Add("TmSynd", Type.GetType("System.String"))
        AbsenceDT.Columns.Add("Subject", Type.GetType("System.String"))
        AbsenceDT.Columns.Add("Period", Type.GetType("System.Int32"))
        AbsenceDT.Columns.Add("Teacher", Type.GetType("System.String"))
        AbsenceDT.Columns.Add("Delay", Type.GetType("System.Int32"))
        AbsenceDT.Columns.Add("ExcusePermit", Type.GetType("System.Boolean"))
        AbsenceDT.Columns.Add("Uniform", Type.GetType("System.Boolean"))
        AbsenceDT.Columns.Add("Disturb", Type.GetType("System.Boolean"))
        AbsenceDT.Columns.Add("GoneToActivity", Type.GetType("System.Boolean"))

        ' Absence rows and the Absence_Delay rows below go into one table with the same columns,
        ' so both kinds are counted together.
        For Each Absence In Absence_
            Dim dr As DataRow = AbsenceDT.NewRow
            dr("AbsenceID") = Absence("AbsenceID")
            dr("StudentID") = Absence("StudentID")
            dr("AbDate") = Absence("AbDate")
            dr("TmSynd") = Absence("TmSynd")
            dr("Subject") = UCase(frmSelectTeacher.RemoveDiacritics(Absence("Subject")))
            dr("Period") = Absence("Period")
            dr("Teacher") = Absence("Teacher")
            dr("Delay") = Absence("Delay")
            dr("ExcusePermit") = Absence("ExcusePermit")
            dr("Uniform") = Absence("Uniform")
            dr("Disturb") = Absence("Disturb")
            dr("GoneToActivity") = Absence("GoneToActivity")
            AbsenceDT.Rows.Add(dr)
        Next

        ' Absence_Delay is read straight from the database rather than from the shared copies; its
        ' Absence_DelayID goes into the AbsenceID column.
        Dim sql2 As String = "SELECT * FROM Absence_Delay;"
        Dim dtAbsence_Delay As DataTable = RunSqlAccessR(sql2, -10, 0)
        Dim dvAbsence_Delay = From Absence_Delay In dtAbsence_Delay

        For Each Absence_Delay In dvAbsence_Delay
            Dim dr As DataRow = AbsenceDT.NewRow
            dr("AbsenceID") = Absence_Delay("Absence_DelayID")
            dr("StudentID") = Absence_Delay("StudentID")
            dr("AbDate") = Absence_Delay("AbDate")
            dr("TmSynd") = Absence_Delay("TmSynd")
            dr("Subject") = UCase(frmSelectTeacher.RemoveDiacritics(Absence_Delay("Subject")))
            dr("Period") = Absence_Delay("Period")
            dr("Teacher") = Absence_Delay("Teacher")
            dr("Delay") = Absence_Delay("Delay")
            dr("ExcusePermit") = Absence_Delay("ExcusePermit")
            dr("Uniform") = Absence_Delay("Uniform")
            dr("Disturb") = Absence_Delay("Disturb")
            dr("GoneToActivity") = Absence_Delay("GoneToActivity")
            AbsenceDT.Rows.Add(dr)
        Next

        ' Counts the student's combined absence rows per subject, each row counting as one
        ' whatever its Delay, ExcusePermit or other flags hold. Name and class are part of the
        ' grouping key so they are available for the output.
        Dim dvAbsenceTotals = (From Absence In AbsenceDT.AsEnumerable
                               Join Students In mdCopyTablesToPublicVar.Students_
                               On Absence("StudentID") Equals Students("StudentID")
                               Where Absence("StudentID") = StudentID
                               Group By AM = Students("AM"),
                                        LastName = Students("LastName"),
                                        FirstName = Students("FirstName"),
                                        [Class] = Students("Class"),
                                        Subject = Absence("Subject") Into Group, Count()
                               From g In Group.AsEnumerable
                               Select ΑΜ = g.Students("AM"),
                                      Επίθετο = g.Students("LastName"),
                                      Ονομα = g.Students("FirstName"),
                                      Τμήμα = g.Students("Class"),
                                      Μάθημα = g.Absence("Subject"),
                                      ΣύνολοΑπουσιών = Group.Count()).Distinct

        ' Keeps a subject when its absences reach five times its weekly periods. Example: MATHS
        ' with 3 periods per week is kept at 15 or more absences, and its Όριο is 7 × 3 = 21. A
        ' subject with absences but no matching timetable row drops out in the join. Rows are
        ' ordered by last name, then first name.
        Dim AbsenceTotalsDTGrouped = (From AbsenceTotals In dvAbsenceTotals.AsEnumerable
                                      Join TmSyndCount In dvTmSyndCount.AsEnumerable
                                      On AbsenceTotals.Μάθημα Equals TmSyndCount.Μάθημα And AbsenceTotals.ΑΜ Equals TmSyndCount.AM
                                      Where AbsenceTotals.ΣύνολοΑπουσιών >= 5 * TmSyndCount.ΠερίοδοιαναΕβδομάδα
                                      Group By ΑΜ = AbsenceTotals.ΑΜ Into Group
                                      From g In Group
                                      Order By g.AbsenceTotals.Επίθετο, g.AbsenceTotals.Ονομα
                                      Select g.AbsenceTotals.ΑΜ,
                                             g.AbsenceTotals.Επίθετο,
                                             g.AbsenceTotals.Ονομα,
                                             g.AbsenceTotals.Τμήμα,
                                             g.AbsenceTotals.Μάθημα,
                                             g.AbsenceTotals.ΣύνολοΑπουσιών,
                                             g.TmSyndCount.ΠερίοδοιαναΕβδομάδα,
                                             Όριο = (7 * g.TmSyndCount.ΠερίοδοιαναΕβδομάδα)).Distinct

        ' Column names embed vbNewLine; the rows below are filled using the same concatenated
        ' names, and any code reading this table must build them the same way.
        Dim Table As New DataTable
        Table.Columns.Add("Μάθημα", Type.GetType("System.String"))
        Table.Columns.Add("Σύνολο" & vbNewLine & "Απουσιών", Type.GetType("System.Int32"))
        Table.Columns.Add("Περίοδοι" & vbNewLine & "ανα" & vbNewLine & "Εβδομάδα", Type.GetType("System.Int32"))
        Table.Columns.Add("Όριο", Type.GetType("System.Int32"))

        For Each row In AbsenceTotalsDTGrouped
            Dim dr As DataRow = Table.NewRow
            dr("Μάθημα") = row.Μάθημα
            dr("Σύνολο" & vbNewLine & "Απουσιών") = row.ΣύνολοΑπουσιών
            dr("Περίοδοι" & vbNewLine & "ανα" & vbNewLine & "Εβδομάδα") = row.ΠερίοδοιαναΕβδομάδα
            dr("Όριο") = row.Όριο
            Table.Rows.Add(dr)
        Next

        ' Restores the normal cursor, replacing the wait cursor set at the start, once the table
        ' is built.
        Me.Cursor = Cursors.Default
        Return Table
    End Function

End Class
