Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' frmOffence_Assign: the weekly timetable of a punished pupil, the suspension periods assigned on
''' it (Absence_Delay) and their removal.
''' </summary>
Public Class OffenceAssignTests
    Private Shared ReadOnly Days As String() = {"Δευτέρα", "Τρίτη", "Τετάρτη", "Πέμπτη", "Παρασκευή"}

    ''' <summary>Class Γ6's timetable: seven periods a day, the subject named after the day and period.</summary>
    Private Shared Sub Timetable()
        TestHost.Sql("DELETE FROM TimeTable WHERE TmSynd=@p0", OffenceFixture.ClassName)
        For Each d In Days
            For p = 1 To 7
                TestHost.Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, @p1, @p2, @p3, @p4, N'Α1')",
                             If(p Mod 2 = 0, OffenceFixture.ClassTeacher, OffenceFixture.Reporter), d, p, "Μάθημα " & d.Substring(0, 3) & p, OffenceFixture.ClassName)
            Next
        Next
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTimeTable_()
    End Sub

    ''' <summary>Monday of the server's week, as the form shows it on opening.</summary>
    Private Shared Function ThisMonday() As Date
        Dim today = Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date
        Return today.AddDays(-((CInt(today.DayOfWeek) + 6) Mod 7))
    End Function

    Private Shared Function Column(f As Global.Melvirel.frmOffence_Assign, dayIndex As Integer) As Integer
        Return f.dgvWeek.Columns(Days(dayIndex) & " - " & ThisMonday().AddDays(dayIndex).ToString("dd/MM/yyyy")).Index
    End Function

    Private Shared Function Open(id As Integer, am As Integer) As Global.Melvirel.frmOffence_Assign
        Dim f As New Global.Melvirel.frmOffence_Assign(StudentId(am), id, False)
        f.Show()
        Pump()
        Return f
    End Function

    <Fact>
    Public Sub Assign_ThreePeriodSuspension_OnTheWeeklyTimetable_AndDeleteIt()
        OffenceFixture.Seed()
        Timetable()
        Dim id = OffenceFixture.FileOffence("Κλοπή κινητού", temp:=False)
        OffenceFixture.Punish(id, 0, 2)     ' 3 περίοδοι αποβολή
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableAbsence_()

        Dim f = Open(id, 6101)
        Assert.Equal(OffenceFixture.ClassName, f.dgvClasses.CurrentRow.Cells("Τμήμα").Value)
        Assert.Equal("6101 Αντωνίου Πέτρος", f.lblStudentsName.Text)
        Dim pun = f.dgvPunishments.CurrentRow
        Assert.NotNull(pun)
        Assert.Equal("3 περίοδοι αποβολή", pun.Cells("Παιδαγωγικό Μέτρο").Value)
        Assert.Equal(Color.Red, pun.Cells("Παράπτωμα").Style.BackColor)
        ' The week shows the pupil's timetable: by teacher, then by subject.
        Dim tue = Column(f, 1)
        Assert.Equal(OffenceFixture.ClassTeacher, f.dgvWeek(tue, 1).Value)
        f.rbWeekSubject.Checked = True
        Pump()
        Assert.Equal("Μάθημα Τρί2", f.dgvWeek(tue, 1).Value)

        ' A click on Tuesday's 6th period assigns 6th and 7th, then the 1st of Wednesday.
        Raise(f.dgvWeek, "OnCellClick", New DataGridViewCellEventArgs(tue, 5))
        Pump()
        Dim rows = TestHost.Sql("SELECT AbDate, Period, TmSynd, Subject, Teacher, Suspended, Suspended_home FROM Absence_Delay WHERE StudentID=@p0 ORDER BY AbDate, Period", StudentId(6101)).Rows.Cast(Of DataRow).ToList()
        Assert.Equal(3, rows.Count)
        Assert.Equal({ThisMonday().AddDays(1), ThisMonday().AddDays(1), ThisMonday().AddDays(2)}, rows.Select(Function(r) CDate(r("AbDate"))).ToArray())
        Assert.Equal({6, 7, 1}, rows.Select(Function(r) CInt(r("Period"))).ToArray())
        Assert.Equal("Μάθημα Τετ1", rows(2)("Subject"))
        Assert.All(rows, Sub(r) Assert.Equal(OffenceFixture.BD, r("Teacher")))
        Assert.All(rows, Sub(r) Assert.True(CBool(r("Suspended"))))
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η αποθήκευση ολοκληρώθηκε με επιτυχία"))
        Assert.Equal(Color.Green, f.dgvPunishments.CurrentRow.Cells("Παράπτωμα").Style.BackColor)
        Assert.Equal(Color.Brown, f.dgvWeek(tue, 5).Style.BackColor)
        Assert.True(f.cmdDelete.Enabled)

        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdDelete.PerformClick()
        Pump()
        Assert.Equal(0, TestHost.Sql("SELECT COUNT(*) FROM Absence_Delay WHERE StudentID=@p0", StudentId(6101)).Rows(0)(0))
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η διαγραφή ολοκληρώθηκε με επιτυχία"))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>
    ''' A two-day suspension split over Monday and Wednesday (non-consecutive days): each day gets its
    ''' seven periods, to be served at home, and the form reads the split back.
    ''' </summary>
    <Fact>
    Public Sub Assign_TwoDaySuspension_OnNonConsecutiveDays()
        OffenceFixture.Seed()
        Timetable()
        Dim id = OffenceFixture.FileOffence("Απειλή σε συμμαθητή", temp:=False)
        OffenceFixture.Punish(id, 1, 1)     ' 2 μέρες αποβολή
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableAbsence_()

        Dim f = Open(id, 6102)
        Assert.Equal("2 μέρες αποβολή", f.dgvPunishments.CurrentRow.Cells("Παιδαγωγικό Μέτρο").Value)
        f.chkNonConsecutiveDays.Checked = True
        Pump()
        Assert.True(f.GroupBox1.Enabled)
        Assert.Equal("2", f.lblTotalDays.Text)
        Dim mon = ThisMonday()
        f.pt1DtpFrom.Value = mon
        f.pt1DtpTo.Value = mon
        f.pt2DtpFrom.Value = mon.AddDays(2)
        f.pt2DtpTo.Value = mon.AddDays(2)
        Pump()
        Assert.Equal("0", f.lblDaysLeft.Text)
        Assert.True(f.btnSaveNonConsecutive.Enabled)
        f.btnSaveNonConsecutive.PerformClick()
        Pump()

        Dim rows = TestHost.Sql("SELECT AbDate, Period, Suspended_home FROM Absence_Delay WHERE StudentID=@p0 ORDER BY AbDate, Period", StudentId(6102)).Rows.Cast(Of DataRow).ToList()
        Assert.Equal(14, rows.Count)
        Assert.Equal({mon, mon.AddDays(2)}, rows.Select(Function(r) CDate(r("AbDate"))).Distinct().ToArray())
        Assert.Equal(Enumerable.Range(1, 7).Concat(Enumerable.Range(1, 7)).ToArray(), rows.Select(Function(r) CInt(r("Period"))).ToArray())
        Assert.All(rows, Sub(r) Assert.True(CBool(r("Suspended_home"))))
        f.Close()
        f.Dispose()

        ' Opened again, the form shows the assignment as two parts.
        f = Open(id, 6102)
        Assert.True(f.chkSuspended_home.Checked)
        Assert.True(f.chkNonConsecutiveDays.Checked)
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>
    ''' The class's lessons are gone from the database while the week still shows them (another user
    ''' cleared the timetable): a click saves nothing and returns, instead of walking the calendar on
    ''' for ever. Were it still walking after 20 s, a lesson comes back and the walk records it.
    ''' </summary>
    <Fact>
    Public Sub Assign_WithNoLessonLeftInTheDatabase_SavesNothingAndReturns()
        OffenceFixture.Seed()
        Timetable()
        Dim id = OffenceFixture.FileOffence("Αντιγραφή στο διαγώνισμα", temp:=False)
        OffenceFixture.Punish(id, 0, 1)     ' 2 περίοδοι αποβολή
        Dim f = Open(id, 6101)
        TestHost.Sql("DELETE FROM TimeTable WHERE TmSynd=@p0", OffenceFixture.ClassName)
        Dim done As New Threading.ManualResetEventSlim
        Dim lessonBack = Threading.Tasks.Task.Run(Sub()
                                                      If Not done.Wait(20000) Then TestHost.Sql("INSERT INTO TimeTable (TeacherName, Day, Period, Subject, TmSynd, Room) VALUES (@p0, N'Δευτέρα', 1, N'Μάθημα', @p1, N'Α1')", OffenceFixture.Reporter, OffenceFixture.ClassName)
                                                  End Sub)
        Raise(f.dgvWeek, "OnCellClick", New DataGridViewCellEventArgs(Column(f, 1), 1))
        Pump()
        done.Set()
        lessonBack.Wait()
        Assert.Equal(0, CInt(TestHost.Sql("SELECT COUNT(*) FROM Absence_Delay WHERE StudentID=@p0", StudentId(6101)).Rows(0)(0)))
        f.Close()
        f.Dispose()
        Timetable()
    End Sub

    ''' <summary>A pupil with a suspension still to be placed on the week stays red, though a later offence of theirs needs no periods.</summary>
    <Fact>
    Public Sub Pupil_WithASuspensionToPlace_StaysRed_AfterALaterOffence()
        OffenceFixture.Seed()
        Timetable()
        Dim id = OffenceFixture.FileOffence("Ύβρεις σε συμμαθητή", temp:=False)
        Dim later = OffenceFixture.FileOffence("Ρίψη χαρτιών", temp:=False)
        OffenceFixture.Punish(id, 0, 1)     ' 2 περίοδοι αποβολή
        TestHost.Sql("UPDATE tblOffences_Students SET ofPun_Punishment=N'Παιδαγωγικός Διάλογος', ofPun_SavedTemp=0 WHERE of_st_OffenceID=@p0", later)
        Dim f = Open(id, 6101)
        Assert.Equal(Color.Red, f.dgvStudents.CurrentRow.Cells("AM").Style.BackColor)
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>The parent letter, the offence report and the SMS preview of an assigned suspension.</summary>
    <Fact>
    Public Sub Assigned_Suspension_IsPrintedAndPreviewedAsSms()
        OffenceFixture.Seed()
        Timetable()
        Dim id = OffenceFixture.FileOffence("Διακοπή μαθήματος", temp:=False)
        OffenceFixture.Punish(id, 0, 1)     ' 2 περίοδοι αποβολή
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableAbsence_()
        Dim f = Open(id, 6101)
        Raise(f.dgvWeek, "OnCellClick", New DataGridViewCellEventArgs(Column(f, 3), 2))
        Pump()
        Assert.Equal(2, CInt(TestHost.Sql("SELECT COUNT(*) FROM Absence_Delay WHERE StudentID=@p0", StudentId(6101)).Rows(0)(0)))

        Dim since = DateTime.Now
        FormDriver.PrintDialogOK()
        f.btnPrint_Offence.PerformClick()
        Pump()
        Assert.NotNull(FormDriver.WaitForPdf(since, "Περιγραφή του συμβάντος: Διακοπή μαθήματος."))

        since = DateTime.Now
        FormDriver.PrintDialogOK()
        f.cmdPrint.PerformClick()
        Pump()
        Assert.NotNull(FormDriver.WaitForPdf(since, "Σχολείο"))

        ' The SMS preview opens frmSMS with the text for the parents and the pupil ticked.
        TestHost.Sql("DELETE FROM tblSMSGroups WHERE ItemText=@p0", "6101 Αντωνίου Πέτρος")
        TestHost.Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'61.', N'Γ6 Offence', N'')")
        TestHost.Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'61.1.', N'6101 Αντωνίου Πέτρος', N'')")
        Dim text As String = Nothing
        Dim ticked As Boolean = False
        FormDriver.OnDialog(Of Global.Melvirel.frmSMS)(
            Sub(s)
                text = s.txtSMS.Text
                ticked = s.tvContacts.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).Any(Function(n) n.Text = "6101 Αντωνίου Πέτρος" AndAlso n.Checked)
                s.Close()
            End Sub)
        f.cmdSMSPreview.PerformClick()
        Pump()
        TestHost.Sql("DELETE FROM tblSMSGroups WHERE ItemNumber LIKE N'61.%'")
        Assert.NotNull(text)
        Assert.Contains("2 περίοδοι αποβολή", text)
        Assert.Contains("Για το παράπτωμα: Διακοπή μαθήματος", text)
        Assert.Contains(OffenceFixture.BD, text)
        Assert.True(ticked)
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>
    ''' The secretary's report of an assigned suspension is printed on portrait A4, with a row for each
    ''' period. The pupil's two suspensions, selected together, give a page each with its own periods,
    ''' also when printed again from the preview.
    ''' </summary>
    <Fact>
    Public Sub Assigned_Suspension_IsPrintedForTheSecretary()
        OffenceFixture.Seed()
        Timetable()
        Dim id = OffenceFixture.FileOffence("Κάπνισμα στην τουαλέτα", temp:=False)
        Dim id2 = OffenceFixture.FileOffence("Ύβρεις στο διάλειμμα", temp:=False)
        OffenceFixture.Punish(id, 0, 1)     ' 2 περίοδοι αποβολή
        OffenceFixture.Punish(id2, 0, 1)
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableAbsence_()
        Dim f = Open(id, 6102)
        Try
            Raise(f.dgvWeek, "OnCellClick", New DataGridViewCellEventArgs(Column(f, 2), 3))
            Pump()
            Assert.Equal(2, CInt(TestHost.Sql("SELECT COUNT(*) FROM Absence_Delay WHERE StudentID=@p0", StudentId(6102)).Rows(0)(0)))
            f.dgvPunishments.CurrentRow.Selected = True
            Dim since = DateTime.Now
            FormDriver.PrintDialogOK()
            f.cmdPrintSecretary.PerformClick()
            Pump()
            Assert.Equal(0, FormDriver.PendingDialogs)
            ' The text is left out by Mono (see RegistrationHost.PrintedPage): a heading bar, then five cells for the heading and each of the two periods.
            Assert.NotNull(RegistrationHost.PrintedPage(since, "595 x 841", 1 + 5 * (1 + 2)))
            f.Close()
            f.Dispose()
            f = Open(id2, 6102)
            Raise(f.dgvWeek, "OnCellClick", New DataGridViewCellEventArgs(Column(f, 3), 3))
            Pump()
            f.dgvPunishments.SelectAll()
            Dim font As New Font("Arial", 8, FontStyle.Bold)
            For Each pages In Absences.PreviewRenderedTwice(Sub() f.cmdPrintSecretary.PerformClick())
                Assert.Equal(2, pages.Length)
                Assert.Contains(pages, Function(p) Absences.Shows(p.Image, "Μάθημα Τετ4", font))
                Assert.Contains(pages, Function(p) Absences.Shows(p.Image, "Μάθημα Πέμ4", font))
            Next
            FormDriver.NoErrors()
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub
End Class
