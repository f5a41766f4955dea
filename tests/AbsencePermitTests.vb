' xUnit tests drive the short-leave, teacher-visit and excuse-permit forms through the main menu,
' as a user would, and check both the forms' grids and the database rows they leave behind. Each
' test follows the same order: log in, clear and seed its own rows with direct SQL, call
' LoadTables, then open the form inside a WhenShown block whose callback clicks buttons and sets
' cells. Nested WhenShown blocks answer the dialogs a form opens in turn. Each test keeps to its
' own teacher name, student numbers and class codes, so its deletes touch only its own rows.
' GetCurrentPeriod and the private CalcPeriod are also called directly with chosen times.
Imports Xunit
Imports Melvirel
Imports Melvirel.mdCopyTablesToPublicVar

Namespace Absences

    ''' <summary>
    ''' Excuse permits, a student's short leave from class, the teachers' visiting hours, and the rule
    ''' that finds the running period.
    ''' </summary>
    Public Class AbsencePermitTests

        ''' <summary>
        ''' A teacher logs a student's short leave (the student picked in frmSelectStudent, a reason);
        ''' the archive and the investigation of leaves count it.
        ''' </summary>
        <Fact>
        Public Sub FrmStudentSmallLeave_LogsALeaveAndTheInvestigationCountsIt()
            ' The teacher name is the key for both the cleanup and the final query, so leaves from
            ' earlier runs are removed and exactly one row is expected at the end.
            Const Teacher As String = "Αποχωρήσεις Πρώτος"
            Login(Teacher)
            ' Student rows are deleted before their leaves, because they are found through
            ' LeaveID, which the next statement removes.
            Sql("DELETE FROM tblSmallLeave_Students WHERE LeaveID IN (SELECT tblSmallLeave_LeaveID FROM tblSmallLeave_Leave WHERE slTeacherName=@p0)", Teacher)
            Sql("DELETE FROM tblSmallLeave_Leave WHERE slTeacherName=@p0", Teacher)
            ' Removes any leftover leave rows for student 8301, including ones logged by other
            ' teachers.
            Sql("DELETE FROM tblSmallLeave_Students WHERE slAM=8301")
            AddStudent(8301, "Γαβριήλ", "Γιάννα", "Τ99")
            Sql("DELETE FROM tblExtraDuties WHERE dtClass=N'Τ99'")
            ' Gives class Τ99 one approved duty row. The values are used exactly as the form's
            ' code expects them.
            Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (N'Υπεύθυνος Τ99', 3, N'Τ99', 1)")
            ' LoadTables comes after every direct SQL change and before any form opens, so the
            ' forms read the seeded rows.
            LoadTables()

            ' The callback runs when frmStudentSmallLeave appears. That happens only through the
            ' MainMenu call at the end of this block.
            Using dlg As New WhenShown(Of frmStudentSmallLeave)(
                Sub(d)
                    ' This inner handler answers the student picker that btnSelectStudents opens.
                    ' The picker takes its students as "AM Last First" text and closes on OK.
                    Using pick As New WhenShown(Of frmSelectStudent)(
                        Sub(s)
                            s.txtOffenders.Text = "8301 Γαβριήλ Γιάννα"
                            s.cmdOK.PerformClick()
                        End Sub)
                        d.btnSelectStudents.PerformClick()
                    End Using
                    Assert.Equal({"8301"}, Column(d.dgvStudents, "ΑΜ"))
                    ' Choosing the reason is done by moving the current cell to the row whose
                    ' Λόγος is Τουαλέτα; nothing else is clicked.
                    d.dgvleaveReason.CurrentCell = RowOf(d.dgvleaveReason, "Λόγος", "Τουαλέτα").Cells("Λόγος")
                    d.btnSave.PerformClick()
                    Assert.Equal(1, d.dgvLeaveArchive.Rows.Count)
                    Assert.Equal("Τουαλέτα", CStr(d.dgvLeaveArchive.Rows(0).Cells("Λόγος Αποχώρησης").Value))
                    ' The investigation form is opened through its menu handler, called with
                    ' Handle. Its grid counts one leave for 8301 and shows the student's class.
                    Using inv As New WhenShown(Of frmStudentSmallLeave_Investigate)(
                        Sub(i)
                            Dim row = RowOf(i.dgvStudentWithLeaves, "ΑΜ", 8301)
                            Assert.Equal(1, CInt(row.Cells("Πλήθος").Value))
                            Assert.Equal("Τ99", row.Cells("Τμήμα").Value)
                            i.Close()
                        End Sub)
                        Handle(d, "mnuMain_Investigate_Investigate_Click", d.mnuMain_Investigate_Investigate, EventArgs.Empty)
                    End Using
                    d.Close()
                End Sub)
                MainMenu("btnStudentSmallLeave_Click")
            End Using
            ' Single() fails unless the join yields exactly one leave with one student and a
            ' matching reason row.
            Dim leave = Sql("SELECT l.slReason, r.slReason AS ReasonText, s.slAM, s.slReturnDateTime, l.slLeaveDateTime FROM tblSmallLeave_Leave l JOIN tblSmallLeave_Students s ON s.LeaveID = l.tblSmallLeave_LeaveID JOIN tblSmallLeave_Reasons r ON r.tblSmallLeave_ReasonsID = l.slReason WHERE l.slTeacherName=@p0", Teacher).Rows.Cast(Of DataRow).Single()
            Assert.Equal("Τουαλέτα", leave("ReasonText"))
            Assert.Equal(8301, CInt(leave("slAM")))
            ' No return time is entered, yet the saved return is 5 minutes after the leave time.
            ' For example, a leave at 10:00 is stored with a return of 10:05.
            Assert.Equal(5, CInt((CDate(leave("slReturnDateTime")) - CDate(leave("slLeaveDateTime"))).TotalMinutes))
        End Sub

        ''' <summary>
        ''' The archive of short leaves: a leave of two students saved through the form shows their
        ''' return times; a changed return time is saved, «Διαγραφή μαθητή» removes one student and
        ''' «Διαγραφή αποχώρησης» the leave.
        ''' </summary>
        <Fact>
        Public Sub FrmStudentSmallLeave_ArchiveMarksReturnAndDeletes()
            Const Teacher As String = "Αποχωρήσεις Αρχείο"
            Login(Teacher)
            ' Only the leaves are cleared by teacher. The student rows of 8321 and 8322 are
            ' cleared by AM on the next line.
            Sql("DELETE FROM tblSmallLeave_Leave WHERE slTeacherName=@p0", Teacher)
            Sql("DELETE FROM tblSmallLeave_Students WHERE slAM IN (8321, 8322)")
            AddStudent(8321, "Ηλιάδη", "Ήρα", "Τ9Ρ")
            AddStudent(8322, "Θεοδώρου", "Θάλεια", "Τ9Ρ")
            Sql("DELETE FROM tblExtraDuties WHERE dtClass=N'Τ9Ρ'")
            Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (N'Υπεύθυνος Τ9Ρ', 3, N'Τ9Ρ', 1)")
            LoadTables()
            Using dlg As New WhenShown(Of frmStudentSmallLeave)(
                Sub(d)
                    Using pick As New WhenShown(Of frmSelectStudent)(
                        Sub(s)
                            s.txtOffenders.Text = "8321 Ηλιάδη Ήρα, 8322 Θεοδώρου Θάλεια"
                            s.cmdOK.PerformClick()
                        End Sub)
                        d.btnSelectStudents.PerformClick()
                    End Using
                    ' The reason chosen here differs from the first test. The saved leave then
                    ' holds both students picked at 83.
                    d.dgvleaveReason.CurrentCell = RowOf(d.dgvleaveReason, "Λόγος", "Άλλος Λόγος").Cells("Λόγος")
                    d.btnSave.PerformClick()
                    ' Selecting the archive row fills dgvSelectedLeaveStudents with that leave's
                    ' students. The assertion after it expects 8322 listed before 8321.
                    d.dgvLeaveArchive.CurrentCell = d.dgvLeaveArchive.Rows(0).Cells("Λόγος Αποχώρησης")
                    Assert.Equal({"8322", "8321"}, Column(d.dgvSelectedLeaveStudents, "ΑΜ"))
                    Dim leaveTime = CDate(Sql("SELECT slLeaveDateTime FROM tblSmallLeave_Leave WHERE slTeacherName=@p0", Teacher).Rows(0)(0))
                    ' Drops the seconds of the stored leave time and adds 20 minutes, so the
                    ' expected return is a whole minute. For example, a leave at 10:37:42 gives
                    ' 10:57:00.
                    Dim back = leaveTime.Date.AddHours(leaveTime.Hour).AddMinutes(leaveTime.Minute + 20)
                    RowOf(d.dgvSelectedLeaveStudents, "ΑΜ", 8321).Cells("Ώρα Επιστροφής").Value = back
                    ' btnDeleteStudent acts on the current row, so the current cell is moved to
                    ' 8322 first.
                    d.dgvSelectedLeaveStudents.CurrentCell = RowOf(d.dgvSelectedLeaveStudents, "ΑΜ", 8322).Cells("ΑΜ")
                    d.btnDeleteStudent.PerformClick()
                    Assert.Equal({"8321"}, Column(d.dgvSelectedLeaveStudents, "ΑΜ"))
                    Assert.Equal(back, CDate(Sql("SELECT slReturnDateTime FROM tblSmallLeave_Students WHERE slAM=N'8321'").Rows(0)(0)))
                    Assert.Empty(Sql("SELECT * FROM tblSmallLeave_Students WHERE slAM=N'8322'").Rows)
                    d.btnDeleteLeave.PerformClick()
                    Assert.Equal(0, d.dgvLeaveArchive.Rows.Count)
                    d.Close()
                End Sub)
                MainMenu("btnStudentSmallLeave_Click")
            End Using
            Assert.Empty(Sql("SELECT * FROM tblSmallLeave_Leave WHERE slTeacherName=@p0", Teacher).Rows)
        End Sub

        ''' <summary>
        ''' A return time typed for a leave of an earlier day (the cell holds a time, on today's date)
        ''' is saved on the day of the leave.
        ''' </summary>
        <Fact>
        Public Sub FrmStudentSmallLeave_AReturnTimeOfAnEarlierLeaveStaysOnItsDay()
            Const Teacher As String = "Αποχωρήσεις Προχθές"
            Login(Teacher)
            Sql("DELETE FROM tblSmallLeave_Leave WHERE slTeacherName=@p0", Teacher)
            Sql("DELETE FROM tblSmallLeave_Students WHERE slAM=8331")
            AddStudent(8331, "Ιωσήφ", "Ίρις", "Τ9Ρ")
            ' The leave is two days before today at 09:00. It is written with minute precision, in
            ' the same text format as its return time at 09:05.
            Dim leaveTime = Date.Today.AddDays(-2).AddHours(9)
            Sql("INSERT INTO tblSmallLeave_Leave (slTeacherName, slLeaveDateTime, slReason) VALUES (@p0, @p1, N'1')", Teacher, leaveTime.ToString("yyyy/MM/dd H:mm"))
            Dim leaveID = Sql("SELECT tblSmallLeave_LeaveID FROM tblSmallLeave_Leave WHERE slTeacherName=@p0", Teacher).Rows(0)(0)
            Sql("INSERT INTO tblSmallLeave_Students (LeaveID, slAM, slReturnDateTime) VALUES (@p0, 8331, @p1)", leaveID, leaveTime.AddMinutes(5).ToString("yyyy/MM/dd H:mm"))
            LoadTables()
            Using dlg As New WhenShown(Of frmStudentSmallLeave)(
                Sub(d)
                    d.dgvLeaveArchive.CurrentCell = d.dgvLeaveArchive.Rows(0).Cells("Λόγος Αποχώρησης")
                    ' The typed value carries today's date and 09:20. The assertion at 133 expects
                    ' the leave's own day at 09:20, which is leaveTime plus 20 minutes.
                    RowOf(d.dgvSelectedLeaveStudents, "ΑΜ", 8331).Cells("Ώρα Επιστροφής").Value = Date.Today.AddHours(9).AddMinutes(20)
                    d.Close()
                End Sub)
                MainMenu("btnStudentSmallLeave_Click")
            End Using
            Assert.Equal(leaveTime.AddMinutes(20), CDate(Sql("SELECT slReturnDateTime FROM tblSmallLeave_Students WHERE slAM=8331").Rows(0)(0)))
        End Sub

        ''' <summary>The administrator ticks a teacher's visiting periods per day; they are saved and shown again.</summary>
        <Fact>
        Public Sub FrmTeacherVisitHours_SavesATeachersVisitingPeriods()
            Const Teacher As String = "Επισκέψεις Πρώτος"
            Login(Teacher)
            ' The teacher is recreated with a single Tuesday period-5 visit, so the form starts
            ' from a known state.
            Sql("DELETE FROM Teachers WHERE FullName=@p0", Teacher)
            Sql("DELETE FROM Teachers_Visits WHERE vTeacherName=@p0", Teacher)
            Sql("INSERT INTO Teachers (PMP, FullName) VALUES (N'EP1', @p0)", Teacher)
            Sql("INSERT INTO Teachers_Visits (vTeacherName, vDayName, vPeriod) VALUES (@p0, N'Τρίτη', 5)", Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of FrmTeacherVisitHours)(
                Sub(d)
                    ' Selecting the teacher's row loads that teacher's ticks into the per-day
                    ' grids.
                    d.dgvTeachers.CurrentCell = RowOf(d.dgvTeachers, "Καθηγητής", Teacher).Cells(0)
                    ' The column names follow this pattern: per25 is Tuesday period 5 and per13 is
                    ' Monday period 3, matching the Δευτέρα 3 row expected at 159.
                    Assert.True(CBool(d.dgvTuesday.Rows(0).Cells("per25").Value))
                    Assert.False(CBool(d.dgvMonday.Rows(0).Cells("per13").Value))
                    d.dgvMonday.Rows(0).Cells("per13").Value = True
                    d.dgvTuesday.Rows(0).Cells("per25").Value = False
                    ' After one tick is added and one removed, the saved visits are exactly the
                    ' new Monday period 3.
                    d.cmdSave.PerformClick()
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_Admin_TeachersVisits_Click")
            End Using
            Dim visits = Sql("SELECT vDayName, vPeriod FROM Teachers_Visits WHERE vTeacherName=@p0", Teacher).Rows.Cast(Of DataRow).Select(Function(r) r("vDayName") & " " & r("vPeriod")).ToArray()
            Assert.Equal({"Δευτέρα 3"}, visits)
        End Sub

        ''' <summary>Saving a teacher's stored visiting period again keeps it one row.</summary>
        <Fact>
        Public Sub FrmTeacherVisitHours_SavesAStoredPeriodOnce()
            Const Teacher As String = "Επισκέψεις Δεύτερος"
            Login(Teacher)
            Sql("DELETE FROM Teachers WHERE FullName=@p0", Teacher)
            Sql("DELETE FROM Teachers_Visits WHERE vTeacherName=@p0", Teacher)
            Sql("INSERT INTO Teachers (PMP, FullName) VALUES (N'EP2', @p0)", Teacher)
            Sql("INSERT INTO Teachers_Visits (vTeacherName, vDayName, vPeriod) VALUES (@p0, N'Τρίτη', 5)", Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of FrmTeacherVisitHours)(
                Sub(d)
                    d.dgvTeachers.CurrentCell = RowOf(d.dgvTeachers, "Καθηγητής", Teacher).Cells(0)
                    d.cmdSave.PerformClick()
                    d.cmdSave.PerformClick()
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_Admin_TeachersVisits_Click")
            End Using
            Dim visits = Sql("SELECT vDayName, vPeriod FROM Teachers_Visits WHERE vTeacherName=@p0", Teacher).Rows.Cast(Of DataRow).Select(Function(r) r("vDayName") & " " & r("vPeriod")).ToArray()
            Assert.Equal({"Τρίτη 5"}, visits)
        End Sub

        ''' <summary>
        ''' GetCurrentPeriod: the period whose hours hold the time, the next period during a break, and 0
        ''' before the first and after the last period (Settings.per7).
        ''' </summary>
        <Fact>
        Public Sub GetCurrentPeriod_FindsThePeriodOfATime()
            Login("Ωρολόγιο Πρώτος")
            ' The day is taken from the SQL Server clock, so the tested times fall on the server's
            ' date.
            Dim day = MyModule.GetDateTimeFromSQLServer().Date
            ' With days8 empty, no day counts as an eight-period day. The last period is therefore
            ' the seventh, and 14:00 gives 0.
            Using WithSetting("days8", "")
                Assert.Equal(1, MyModule.GetCurrentPeriod(day.AddHours(7).AddMinutes(45)))
                Assert.Equal(2, MyModule.GetCurrentPeriod(day.AddHours(8).AddMinutes(20)))
                ' 09:00-09:15 is the break after the second period: it counts as the third.
                Assert.Equal(3, MyModule.GetCurrentPeriod(day.AddHours(9).AddMinutes(5)))
                ' 13:00 falls in the seventh period; 07:00 is before the first period and 14:00
                ' after the last, so both give 0.
                Assert.Equal(7, MyModule.GetCurrentPeriod(day.AddHours(13)))
                Assert.Equal(0, MyModule.GetCurrentPeriod(day.AddHours(7)))
                Assert.Equal(0, MyModule.GetCurrentPeriod(day.AddHours(14)))
            End Using
        End Sub

        ''' <summary>
        ''' A permit to leave school: the student is ticked in the class tree, given a reason, a day
        ''' other than today and the hours, saved (tblExcusePermit, that day in both the leave and the
        ''' return), then found again through «Άνοιγμα» (frmExcusePermit_Open).
        ''' </summary>
        <Fact>
        Public Sub FrmExcusePermit_IssuesAPermitAndOpensItAgain()
            Const Teacher As String = "Άδειες Πρώτος"
            Login(Teacher)
            ' The returned id is compared at 266 with the StudentID stored in the permit.
            Dim id = AddStudent(8311, "Δελή", "Δέσποινα", "Τ9Α")
            AddStudent(8312, "Ευθυμίου", "Έλλη", "Τ9Α")
            ' Old permits and the registration row of 8311 are removed, so the insert below is the
            ' only contact record.
            Sql("DELETE FROM tblExcusePermit WHERE AM=N'8311'")
            Sql("DELETE FROM tblRegistration_Students WHERE AM=8311")
            ' A guardian's first name without a last name (NULL), as the MySchool import leaves a row made in «Μαθητές».
            Sql("INSERT INTO tblRegistration_Students (AM, LastName, FirstName, FatherName, FatherLastName, F_MobPhone, M_MobPhone, StMobNo, HomeAddress, DefaultTel, GuardianName, GuardianProperty) VALUES (8311, N'Δελή', N'Δέσποινα', N'Δημήτρης', N'Δελής', N'99831101', N'', N'', N'Οδός Αθηνάς 1', NULL, N'Γεώργιος', N'Θείος')")
            Dim today = MyModule.GetDateTimeFromSQLServer().Date
            ' The leave day is a week after today, so the test can check that the date picker's
            ' day, not today, is saved.
            Dim day = today.AddDays(7)
            ' A test of the class in a period of the leave and a two-day activity of a classmate: the
            ' permit marks them, and must not stumble on them.
            Sql("DELETE FROM tblDeclareTest WHERE tstTmSynd=N'Τ9Α'")
            ' The class test is in period 5 on the leave day, inside the 10:00-12:00 leave.
            Sql("INSERT INTO tblDeclareTest (tstTmSynd, tstSubject, tstTestDate, tstPeriod, tstTeacher) VALUES (N'Τ9Α', N'Χημεία', @p0, 5, N'Χημικός')", day)
            Sql("DELETE FROM Activities WHERE ActAM=N'8312'")
            ' ActDate holds two dates joined by a semicolon (the leave day and the next), and
            ' ActPeriod holds all seven periods joined the same way.
            Sql("INSERT INTO Activities (ActDate, ActPeriod, ActAM) VALUES (@p0, N'1;2;3;4;5;6;7', N'8312')", day.ToString("yyyy/MM/dd") & ";" & day.AddDays(1).ToString("yyyy/MM/dd"))
            LoadTables()
            Try
                Using dlg As New WhenShown(Of FrmExcusePermit)(
                    Sub(d)
                        ' The node must sit under the class node Τ9Α, since AllNodes also returns
                        ' class nodes and the same student text could appear elsewhere.
                        Dim node = AllNodes(d.tvStudents.Nodes).First(Function(n) n.Text = "8311 Δελή Δέσποινα" AndAlso n.Parent.Text = "Τ9Α")
                        node.Checked = True
                        Assert.Equal({"8311"}, Column(d.dgvStudents, "AM"))
                        ' The contact box shows the father's name and mobile, a mother's section
                        ' even though her mobile is empty, and the guardian's property.
                        Assert.Contains("Δημήτρης", d.rtbContactDetails.Text)
                        Assert.Contains("99831101", d.rtbContactDetails.Text)
                        Assert.Contains("Στοιχεία Μητέρας", d.rtbContactDetails.Text)
                        Assert.Contains("Ιδιότητα: Θείος", d.rtbContactDetails.Text)
                        d.txtReason.Text = "Ιατρικό ραντεβού"
                        d.dtpLeaveDateTime_Date.Value = day
                        d.dtpLeaveDateTime_Time.Value = today.AddHours(10)
                        d.dtpReturnDateTime.Value = today.AddHours(12)
                        d.tsbSave.PerformClick()
                        ' TestHost.Messages collects the message texts the form showed; success is
                        ' checked by its text.
                        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η Αποθήκευση ολοκληρώθηκε με επιτυχία."))

                        ' A new permit empties the form; «Άνοιγμα» brings the saved one back.
                        d.tsbNew.PerformClick()
                        Assert.Equal(0, d.dgvStudents.Rows.Count)
                        Using open As New WhenShown(Of frmExcusePermit_Open)(
                            Sub(o)
                                o.txtSearch.Text = "8311"
                                Dim row = RowOf(o.dgvPermits, "AM", "8311")
                                Assert.Equal("Ιατρικό ραντεβού", row.Cells("Λόγος").Value)
                                o.dgvPermits.CurrentCell = row.Cells("AM")
                                ' The double-click handler is called with column 0 and the found
                                ' row's index. That is what loads the permit back into the main
                                ' form.
                                Handle(o, "dgvPermits_CellDoubleClick", o.dgvPermits, New DataGridViewCellEventArgs(0, row.Index))
                            End Sub)
                            ' tsbOpen opens frmExcusePermit_Open, which the handler above answers.
                            d.tsbOpen.PerformClick()
                        End Using
                        Assert.Equal({"8311"}, Column(d.dgvStudents, "AM"))
                        Assert.Equal("Ιατρικό ραντεβού", d.txtReason.Text)
                        ' After reopening, the return picker holds the leave day, not today's date
                        ' set at 241.
                        Assert.Equal(day.AddHours(12), d.dtpReturnDateTime.Value)
                        d.Close()
                    End Sub)
                    MainMenu("CmdExcusePermit_Click")
                End Using
                Dim permit = Sql("SELECT StudentID, Reason, LeaveDateTime, ReturnDateTime, TeacherName, GroupID, tblExcusePermitID FROM tblExcusePermit WHERE AM=N'8311'").Rows.Cast(Of DataRow).Single()
                Assert.Equal(id, CInt(permit("StudentID")))
                Assert.Equal(day.AddHours(10), CDate(permit("LeaveDateTime")))
                Assert.Equal(day.AddHours(12), CDate(permit("ReturnDateTime")))
                Assert.Equal(Teacher, permit("TeacherName"))
                ' A permit saved for a single student has a GroupID equal to its own ID.
                Assert.Equal(permit("tblExcusePermitID"), permit("GroupID"))
            Finally
                Sql("DELETE FROM tblDeclareTest WHERE tstTmSynd=N'Τ9Α'")
                Sql("DELETE FROM Activities WHERE ActAM=N'8312'")
            End Try
        End Sub

        ''' <summary>
        ''' The late-entry tab: a student entering late is saved in tblExcusePermit_In with its
        ''' justification and the person contacted, and the permit is printed.
        ''' </summary>
        <Fact>
        Public Sub FrmExcusePermit_IssuesALateEntryAndPrintsIt()
            Const Teacher As String = "Άδειες Δεύτερος"
            Login(Teacher)
            Dim id = AddStudent(8313, "Ζαχαράκη", "Ζωή", "Τ9Σ")
            Sql("DELETE FROM tblExcusePermit_In WHERE AM=N'8313'")
            Dim today = MyModule.GetDateTimeFromSQLServer().Date
            LoadTables()
            Using dlg As New WhenShown(Of FrmExcusePermit)(
                Sub(d)
                    ' Index 1 selects the late-entry tab. DoEvents lets its pending messages run
                    ' before its tree is searched.
                    d.TabControl1.SelectedIndex = 1
                    Application.DoEvents()
                    Dim node = AllNodes(d.tvStudents_In.Nodes).First(Function(n) n.Text = "8313 Ζαχαράκη Ζωή" AndAlso n.Parent.Text = "Τ9Σ")
                    node.Checked = True
                    ' The late-entry grid lists AM in its column AM_In, not AM.
                    Assert.Equal({"8313"}, Column(d.dgvStudents_In, "AM_In"))
                    d.txtReason_In.Text = "Καθυστέρηση λεωφορείου"
                    d.txtContacted.Text = "Μητέρα"
                    d.cbJustify_In.SelectedValue = 1
                    d.dtpLeaveDateTime_Time_In.Value = today.AddHours(9)
                    d.tsbSave.PerformClick()
                    Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η Αποθήκευση ολοκληρώθηκε με επιτυχία."))
                    ' The permit's page is drawn as it prints (Mono's libgdiplus leaves its text out of
                    ' the PDF, so the page is not read back).
                    Using print As New WhenShown(Of Form)(Sub(p) CType(p.AcceptButton, Button).PerformClick(), Function(p) p.GetType().Name = "DialogForm" AndAlso p.AcceptButton IsNot Nothing)
                        d.tsbPrint.PerformClick()
                    End Using
                    d.Close()
                End Sub)
                MainMenu("CmdExcusePermit_Click")
            End Using
            Dim permit = Sql("SELECT StudentID, Reason, LeaveDateTime, TeacherName, Contacted, Justified FROM tblExcusePermit_In WHERE AM=N'8313'").Rows.Cast(Of DataRow).Single()
            Assert.Equal(id, CInt(permit("StudentID")))
            Assert.Equal("Καθυστέρηση λεωφορείου", permit("Reason"))
            ' Only the time picker is set. The saved LeaveDateTime is today at 09:00.
            Assert.Equal(today.AddHours(9), CDate(permit("LeaveDateTime")))
            Assert.Equal("Μητέρα", permit("Contacted"))
            Assert.Equal(1, CInt(permit("Justified")))
            Assert.Equal(Teacher, permit("TeacherName"))
        End Sub

        ''' <summary>
        ''' A saved permit to leave school prints one upright A4 page a student (Mono's libgdiplus
        ''' keeps none of its text, and it draws no box); an unsaved one is not printed.
        ''' </summary>
        <Fact>
        Public Sub FrmExcusePermit_PrintsTheLeavePermit()
            Const Teacher As String = "Άδειες Εκτύπωση"
            Login(Teacher)
            AddStudent(8331, "Ιωάννου", "Ιουλία", "Τ9Τ")
            Sql("DELETE FROM tblExcusePermit WHERE AM=N'8331'")
            Dim today = MyModule.GetDateTimeFromSQLServer().Date
            LoadTables()
            Using dlg As New WhenShown(Of FrmExcusePermit)(
                Sub(d)
                    AllNodes(d.tvStudents.Nodes).First(Function(n) n.Text = "8331 Ιωάννου Ιουλία" AndAlso n.Parent.Text = "Τ9Τ").Checked = True
                    d.txtReason.Text = "Αγώνες"
                    d.dtpLeaveDateTime_Time.Value = today.AddHours(10)
                    d.dtpReturnDateTime.Value = today.AddHours(13)
                    ' Printing before saving shows the message checked next, and no page is
                    ' expected.
                    d.tsbPrint.PerformClick()
                    Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η εγγραφή δεν είναι αποθηκευμένη και δεν μπορεί να εκτυπωθεί."))
                    d.tsbSave.PerformClick()
                    ' The saved permit is printed through PrintedPage, which checks a page of 595
                    ' x 841.
                    RegistrationHost.PrintedPage(Sub() d.tsbPrint.PerformClick(), "595 x 841", 0)
                    d.Close()
                End Sub)
                MainMenu("CmdExcusePermit_Click")
            End Using
        End Sub

        ''' <summary>
        ''' The window around a class's declared tests comes from Settings.Days_Plan_Before/After (NULL:
        ''' the test's day alone). A test of Τ9Ω in the third period and none of Τ9Ψ: a leave in periods
        ''' 3-4 of that day marks the Τ9Ω student red, one in periods 6-7 or on the next day no one.
        ''' </summary>
        <Fact>
        Public Sub FrmExcusePermit_MarksByTheTestWindowOfTheSettings()
            Const Teacher As String = "Άδειες Παράθυρο"
            Login(Teacher)
            ' Each of the two new students gets the same StudentChoices row. The ids come straight
            ' from AddStudent.
            For Each id In {AddStudent(8315, "Θεοδώρου", "Θάλεια", "Τ9Ω"), AddStudent(8316, "Ιωαννίδη", "Ίριδα", "Τ9Ψ")}
                Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, N'Γαλλικά')", id)
            Next
            Dim day = MyModule.GetDateTimeFromSQLServer().Date.AddDays(2)
            Sql("DELETE FROM tblDeclareTest WHERE tstTmSynd=N'Τ9Ω'")
            Sql("INSERT INTO tblDeclareTest (tstTmSynd, tstSubject, tstTestDate, tstPeriod, tstTeacher) VALUES (N'Τ9Ω', N'Ιστορία', @p0, 3, N'Ιστορικός')", day)
            LoadTables()
            ' Both window settings are set to Nothing for the block, so only the test's own day
            ' counts.
            Using before = WithSetting("Days_Plan_Before", Nothing), after = WithSetting("Days_Plan_After", Nothing)
                Using dlg As New WhenShown(Of FrmExcusePermit)(
                    Sub(d)
                        ' The marks are read from the background colour name of the first cell of
                        ' each student's row, in the order 8315, 8316.
                        Dim marks = Function() {8315, 8316}.Select(Function(am) RowOf(d.dgvStudents, "AM", am).Cells(0).Style.BackColor.Name).ToArray()
                        d.dtpLeaveDateTime_Date.Value = day
                        ' A leave from 09:30 to 10:30 covers period 3, the period of the Τ9Ω test,
                        ' so only 8315 is marked Red.
                        d.dtpLeaveDateTime_Time.Value = day.AddHours(9).AddMinutes(30)
                        d.dtpReturnDateTime.Value = day.AddHours(10).AddMinutes(30)
                        AllNodes(d.tvStudents.Nodes).First(Function(n) n.Text = "8315 Θεοδώρου Θάλεια").Checked = True
                        AllNodes(d.tvStudents.Nodes).First(Function(n) n.Text = "8316 Ιωαννίδη Ίριδα").Checked = True
                        Assert.Equal({"Red", "White"}, marks())
                        ' The return time is moved first, then the leave time. This keeps the
                        ' leave before the return at every step, and the 12:00-13:00 leave covers
                        ' no tested period.
                        d.dtpReturnDateTime.Value = day.AddHours(13)
                        d.dtpLeaveDateTime_Time.Value = day.AddHours(12)
                        Assert.Equal({"White", "White"}, marks())
                        ' The leave time goes back to 09:30 before the date moves, so only the day
                        ' differs from the red case. The next day, outside the window, marks no
                        ' one.
                        d.dtpLeaveDateTime_Time.Value = day.AddHours(9).AddMinutes(30)
                        d.dtpLeaveDateTime_Date.Value = day.AddDays(1)
                        Assert.Equal({"White", "White"}, marks())
                        d.Close()
                    End Sub)
                    MainMenu("CmdExcusePermit_Click")
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Walks the tree depth-first, yielding each node before its children, so class nodes and
        ''' student nodes both come out. Recursion gives any depth.
        ''' </summary>
        Private Shared Iterator Function AllNodes(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
            For Each n As TreeNode In nodes
                Yield n
                For Each c In AllNodes(n.Nodes)
                    Yield c
                Next
            Next
        End Function

        ''' <summary>
        ''' On a day of eight periods (Settings.days8 holds it) the permit finds the period of a time of
        ''' that day: the lesson that holds it, and the next one during a break.
        ''' </summary>
        <Fact>
        Public Sub FrmExcusePermit_FindsThePeriodOnADayOfEightPeriods()
            Login("Άδειες Οκτάωρο")
            Dim day = MyModule.GetDateTimeFromSQLServer().Date
            ' days8 holds today's day name, making today an eight-period day. The private
            ' CalcPeriod then returns 8 for 13:00, where GetCurrentPeriod returned 7 with days8
            ' empty.
            Using WithSetting("days8", MyModule.GetDayNameByDate(day))
                Using f As New FrmExcusePermit
                    ' CallPrivate calls the form's private CalcPeriod on an instance that is never
                    ' shown.
                    Assert.Equal(1, CInt(CallPrivate(f, "CalcPeriod", day.AddHours(7).AddMinutes(45))))
                    ' 09:00 is taken as period 3 on the eight-period day.
                    Assert.Equal(3, CInt(CallPrivate(f, "CalcPeriod", day.AddHours(9))))
                    Assert.Equal(8, CInt(CallPrivate(f, "CalcPeriod", day.AddHours(13))))
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Late entries of two students: the print dialog is cancelled, so the preview opens, and
        ''' printing from it again gives both students' pages, not only the last one's.
        ''' </summary>
        <Fact>
        Public Sub FrmExcusePermit_LateEntriesPrintedFromThePreview_HaveEveryStudent()
            Login("Άδειες Προεπισκόπηση")
            AddStudent(8341, "Κωνσταντίνου", "Κική", "Τ9Φ")
            AddStudent(8342, "Λαμπράκη", "Λήδα", "Τ9Φ")
            Sql("DELETE FROM tblExcusePermit_In WHERE AM IN (N'8341', N'8342')")
            Dim today = MyModule.GetDateTimeFromSQLServer().Date
            LoadTables()
            Dim pages As New List(Of Integer)
            Using dlg As New WhenShown(Of FrmExcusePermit)(
                Sub(d)
                    d.TabControl1.SelectedIndex = 1
                    Application.DoEvents()
                    For Each name In {"8341 Κωνσταντίνου Κική", "8342 Λαμπράκη Λήδα"}
                        AllNodes(d.tvStudents_In.Nodes).First(Function(n) n.Text = name).Checked = True
                    Next
                    d.txtReason_In.Text = "Καθυστέρηση λεωφορείου"
                    d.txtContacted.Text = "Πατέρας"
                    d.cbJustify_In.SelectedValue = 1
                    d.dtpLeaveDateTime_Time_In.Value = today.AddHours(9)
                    d.tsbSave.PerformClick()
                    ' PreviewRenderedTwice drives the print of two late entries and returns one
                    ' result per rendering. The length of each is kept as its page count.
                    pages.AddRange(PreviewRenderedTwice(Sub() d.tsbPrint.PerformClick()).Select(Function(r) r.Length))
                    d.Close()
                End Sub)
                MainMenu("CmdExcusePermit_Click")
            End Using
            ' Both renderings must hold two pages, one per student, so the second print still
            ' includes the first student.
            Assert.Equal({2, 2}, pages.ToArray())
        End Sub
    End Class
End Namespace
