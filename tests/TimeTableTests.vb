Imports Xunit
Imports Melvirel.Tests.SubstitutesFixture

''' <summary>The timetable windows: the teacher's week, searches by teacher, room and student, and the prints.</summary>
Public Class TimeTableTests
    ''' <summary>
    ''' frmMain's timetable button shows the logged-in teacher's week: class, subject and room per
    ''' period and day. A locked alternate-week swap (tblAlternateWeeks) shows the partner's class in
    ''' the weeks of its parity only (GetRightTmSynd).
    ''' </summary>
    <Fact>
    Public Sub MyTimeTable_ShowsTheWeek_WithAlternateWeekSwaps()
        LogInAdmin()
        Dim teacher = "Ρούσσος Ρένος"
        AddTeacher(teacher, "Πέμπτη", {"ΤΑ1/Ρ1", "", "ΤΑ2/Ρ2", "", "", "", "ΤΑ3/Ρ3"})
        Global.Melvirel.MyModule.TeacherName = teacher
        FillCaches()
        Dim parity = DatePart(DateInterval.WeekOfYear, Today, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Mod 2
        Sql("INSERT INTO tblAlternateWeeks (AWDate, DayName, AWPeriod, FirstTeacher, FirstTmSynd, SecondTeacher, SecondTmSynd, AWWeekOddEven, AWLocked) VALUES (@p0, N'Πέμπτη', 3, @p1, N'ΤΑ2', N'Άλλος Καθηγητής', N'ΤΑ9', @p2, 1)", Today, teacher, parity)
        Try
            Assert.True(OpenFromMain(Of Global.Melvirel.frmTimeTable)(Sub(m) Raise(m.cmdTimeTable, "OnClick", EventArgs.Empty),
                Sub(f)
                    Assert.Equal(teacher, f.lblTeacher.Text)
                    Assert.Equal(7, f.DataGridView1.Rows.Count)
                    Assert.Equal("ΤΑ1" & vbCrLf & "Μάθημα" & vbCrLf & "Ρ1", f.DataGridView1.Rows(0).Cells("Πέμπτη").Value)
                    Assert.Equal("", f.DataGridView1.Rows(1).Cells("Πέμπτη").Value)
                    ' This week the swap is on: the partner's class.
                    Assert.Equal("ΤΑ9" & vbCrLf & "Μάθημα" & vbCrLf & "Ρ2", f.DataGridView1.Rows(2).Cells("Πέμπτη").Value)
                    Assert.Equal("ΤΑ3" & vbCrLf & "Μάθημα" & vbCrLf & "Ρ3", f.DataGridView1.Rows(6).Cells("Πέμπτη").Value)
                    Assert.Equal("", f.DataGridView1.Rows(0).Cells("Δευτέρα").Value)
                End Sub))
            ' In the weeks of the other parity the own class stays.
            Sql("UPDATE tblAlternateWeeks SET AWWeekOddEven=@p0 WHERE FirstTeacher=@p1", 1 - parity, teacher)
            Assert.True(OpenFromMain(Of Global.Melvirel.frmTimeTable)(Sub(m) Raise(m.cmdTimeTable, "OnClick", EventArgs.Empty),
                Sub(f) Assert.Equal("ΤΑ2" & vbCrLf & "Μάθημα" & vbCrLf & "Ρ2", f.DataGridView1.Rows(2).Cells("Πέμπτη").Value)))
            ' Unlocked, the swap does not apply.
            Sql("UPDATE tblAlternateWeeks SET AWWeekOddEven=@p0, AWLocked=0 WHERE FirstTeacher=@p1", parity, teacher)
            Assert.True(OpenFromMain(Of Global.Melvirel.frmTimeTable)(Sub(m) Raise(m.cmdTimeTable, "OnClick", EventArgs.Empty),
                Sub(f) Assert.Equal("ΤΑ2" & vbCrLf & "Μάθημα" & vbCrLf & "Ρ2", f.DataGridView1.Rows(2).Cells("Πέμπτη").Value)))
        Finally
            Sql("DELETE FROM tblAlternateWeeks WHERE FirstTeacher=@p0", teacher)
        End Try
    End Sub

    ''' <summary>
    ''' Search > Teacher: one selected teacher shows class, subject and room per period; several
    ''' selected show "Teacher (class)" lines in each cell; the teacher's last-seen computer is read
    ''' from tblComputerUsers.
    ''' </summary>
    <Fact>
    Public Sub SearchTeacher_ShowsOneOrSeveralTeachersWeeks_AndWhereLastSeen()
        LogInAdmin()
        Dim one = "Σαββίδης Σίμος", two = "Τζαννετάκη Τόνια"
        AddTeacher(one, "Τρίτη", {"ΤΒ1/ΡΒ1", "", "", "", "", "", ""})
        AddTeacher(two, "Τρίτη", {"ΤΒ2/ΡΒ2", "ΤΒ3/ΡΒ3", "", "", "", "", ""})
        Sql("INSERT INTO tblComputerUsers (PID, CurrentRoom, CurrentTeacher, LastTeacherName, CurrentRoomCount, CurrentTeacherCount, LastAccessDate) VALUES (N'PC-ΒΑ', N'ΡΒ1', N'', @p0, 12, 0, @p1)", one, New DateTime(2026, 12, 1, 9, 30, 0))
        FillCaches()
        Assert.True(OpenFromMain(Of Global.Melvirel.frmTTTeacher)(Sub(m) m.msMainMenu_Search_Teacher.PerformClick(),
            Sub(f)
                Dim r1 = GridRow(f.dgvTeachers, 0, one), r2 = GridRow(f.dgvTeachers, 0, two)
                f.dgvTeachers.ClearSelection()
                f.dgvTeachers.CurrentCell = f.dgvTeachers.Item(0, r1)
                Application.DoEvents()
                Dim week = f.dgvTeacherProgram
                Assert.Equal("ΤΒ1" & vbCrLf & "Μάθημα" & vbCrLf & "ΡΒ1", week.Rows(0).Cells("Τρίτη").Value)
                Assert.Equal(one, f.lblTeacherName.Text)
                Assert.Equal("Ο υπολογιστής βρίκεται στην αίθουσα: ΡΒ1", f.lblRoom.Text)

                f.dgvTeachers.Item(0, r2).Selected = True
                Raise(f.dgvTeachers, "OnSelectionChanged", EventArgs.Empty)
                Application.DoEvents()
                Assert.Equal(2, f.dgvTeachers.SelectedCells.Count)
                week = f.dgvTeacherProgram
                Dim cell = CStr(week.Rows(0).Cells("Τρίτη").Value)
                Assert.Contains(one & " (ΤΒ1)", cell)
                Assert.Contains(two & " (ΤΒ2)", cell)
                Assert.Equal(two & " (ΤΒ3)" & vbCrLf, week.Rows(1).Cells("Τρίτη").Value)
            End Sub))
    End Sub

    ''' <summary>
    ''' Search > Room: the free rooms of a date and period, the free periods of a room, and a room's
    ''' programme for the day.
    ''' </summary>
    <Fact>
    Public Sub SearchRoom_FreeRooms_FreePeriods_AndTheRoomsDay()
        LogInAdmin()
        Dim one = "Υφαντής Υάκινθος", two = "Φραγκιαδάκη Φιλιώ"
        AddTeacher(one, "Τρίτη", {"ΤΔ1/ΡΔ-Α", "ΤΔ2/ΡΔ-Β", "", "", "", "", ""})
        AddTeacher(two, "Τρίτη", {"ΤΔ3/ΡΔ-Γ", "", "", "", "", "", ""})
        FillCaches()
        Dim tuesday As New Date(2026, 12, 8)
        InGreek(
            Sub()
                Assert.True(OpenFromMain(Of Global.Melvirel.frmTTRooms)(Sub(m) m.msMainMenu_Search_Room.PerformClick(),
                    Sub(f)
                        f.rbFreeRoom.Checked = True
                        f.DateTimePicker1.Value = tuesday
                        f.cmbPeriod.SelectedIndex = f.cmbPeriod.FindStringExact("1")
                        Application.DoEvents()
                        Dim free = ColumnValues(f.dgvFreeRoom, "Διαθέσιμες Αίθουσες")
                        Assert.Contains("ΡΔ-Β", free)
                        Assert.DoesNotContain("ΡΔ-Α", free)
                        Assert.DoesNotContain("ΡΔ-Γ", free)
                        Assert.Equal("Υπάρχουν " & free.Count & " διαθέσιμες αίθουσες.", f.lblRooms.Text)

                        f.rbFreePeriod.Checked = True
                        f.cmbRoom.SelectedIndex = f.cmbRoom.FindStringExact("ΡΔ-Α")
                        Application.DoEvents()
                        Dim slots = f.dgvFreePeriod.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Μέρα").Value) & CStr(r.Cells("Περίοδος").Value)).ToList()
                        Assert.DoesNotContain("Τρίτη1", slots)
                        Assert.Contains("Τρίτη2", slots)
                        Assert.Contains("Δευτέρα1", slots)

                        f.rbRoomProgram.Checked = True
                        Application.DoEvents()
                        Dim prog = f.dgvFreePeriod.Rows.Cast(Of DataGridViewRow).Single()
                        Assert.Equal(1, CInt(prog.Cells("Περίοδος").Value))
                        Assert.Equal(one, prog.Cells("Καθηγητής").Value)
                        Assert.Equal("ΤΔ1", prog.Cells("Τμήμα/Συνδιδασκαλία").Value)
                        Assert.Equal("Πρόγραμμα για την αίθουσα: ΡΔ-Α για τη μέρα Τρίτη", f.lblPeriodoi.Text)
                    End Sub))
            End Sub)
    End Sub

    ''' <summary>
    ''' Search > Student: where a class is at a period (one summary row when all its students are in
    ''' one lesson), and a student's whole day by AM, with the lessons of the groups they chose,
    ''' printed from the grid.
    ''' </summary>
    <Fact>
    Public Sub SearchStudent_ClassAtAPeriod_AndAStudentsDay()
        LogInAdmin()
        Global.Melvirel.MyModule.AM_Length = 4
        Dim one = "Χατζής Χάρης", two = "Ψυχογιού Ψωμή"
        AddTeacher(one, "Τετάρτη", {"", "", "ΤΓ1/ΡΓ1", "", "", "", ""})
        AddTeacher(two, "Τετάρτη", {"", "", "", "ΤΓ1-ΓΑΛ/ΡΓ2", "", "", ""})
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (9501, N'Αρβανίτη', N'Άννα', N'ΤΓ1'), (9502, N'Βαλαωρίτης', N'Βύρων', N'ΤΓ1')")
        Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, N'ΤΓ1-ΓΑΛ' FROM Students WHERE AM=9502")
        FillCaches()
        Dim wednesday As New Date(2026, 12, 9)
        InGreek(
            Sub()
                Assert.True(OpenFromMain(Of Global.Melvirel.FrmTTStudents)(Sub(m) m.msMainMenu_Search_Student.PerformClick(),
                    Sub(f)
                        f.DateTimePicker1.Value = wednesday
                        f.rbClass.Checked = True
                        f.cmbPeriod.SelectedIndex = f.cmbPeriod.FindStringExact("3")
                        f.cmbClass.SelectedIndex = f.cmbClass.FindStringExact("ΤΓ1")
                        Application.DoEvents()
                        Dim row = f.DataGridView1.Rows.Cast(Of DataGridViewRow).Single()
                        Assert.Equal("ΡΓ1", row.Cells("Αίθουσα").Value)
                        Assert.Equal(one, row.Cells("Καθηγητής/τρια").Value)

                        f.rbamstnm.Checked = True
                        f.txtAM.Text = "9502"
                        Application.DoEvents()
                        Dim day = f.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Περίοδος").Value) & " " & CStr(r.Cells("Τμήμα/Συνδιδασκαλία").Value) & " " & CStr(r.Cells("Αίθουσα").Value) & " " & CStr(r.Cells("Καθηγητής").Value)).ToList()
                        Assert.Contains("3 ΤΓ1 ΡΓ1 " & one, day)
                        Assert.Contains("4 ΤΓ1-ΓΑΛ ΡΓ2 " & two, day)
                        Assert.Equal(2, day.Count)

                        ' The day shown is printed, one row per lesson (TimeTableGridPrintTests).
                        Dim since = DateTime.Now
                        OkThePrintDialog()
                        f.cmdPrint.PerformClick()
                        Assert.NotNull(TimeTableGridPrintTests.PrintedGrid(since, 1, 2, TimeTableGridPrintTests.VisibleColumns(f.DataGridView1)))
                    End Sub))
            End Sub)
    End Sub

    ''' <summary>
    ''' Runs a print with the school name set to a marker of its own, and waits for the PDF that
    ''' cups-pdf makes of it. Mono's printing (libgdiplus) draws no text laid out in a rectangle
    ''' below the page's top lines, so each PDF is known by the school name in its header.
    ''' </summary>
    Private Shared Sub PrintsWithSchool(marker As String, print As Action)
        Sql("UPDATE Settings SET SchoolName=@p0", marker)
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        Try
            Dim since = DateTime.Now
            print()
            Assert.NotNull(RegistrationHost.WaitForPdf(since, marker))
        Finally
            Sql("UPDATE Settings SET SchoolName=N'Σχολείο'")
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        End Try
    End Sub

    ''' <summary>
    ''' The timetable prints: the teacher's own week (frmTimeTable), and the Print menu's teacher,
    ''' student and room timetables, each picked in its tree (the count of picks is shown).
    ''' </summary>
    <Fact>
    Public Sub Prints_MyWeek_Teachers_Students_Rooms_ToPdf()
        LogInAdmin()
        Global.Melvirel.MyModule.AM_Length = 4
        Dim teacher = "Ωρολογάς Ωκεανός"
        AddTeacher(teacher, "Παρασκευή", {"ΤΕ1/ΡΕ-1", "", "", "", "", "", ""})
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (9601, N'Γαλάνη', N'Γεωργία', N'ΤΕ1')")
        Global.Melvirel.MyModule.TeacherName = teacher
        FillCaches()

        PrintsWithSchool("PRINTWEEK1",
            Sub() Assert.True(OpenFromMain(Of Global.Melvirel.frmTimeTable)(Sub(m) Raise(m.cmdTimeTable, "OnClick", EventArgs.Empty),
                Sub(f)
                    OkThePrintDialog()
                    f.cmdPrint.PerformClick()
                End Sub)))

        PrintsWithSchool("PRINTTEACHERS2",
            Sub() Assert.True(OpenFromMain(Of Global.Melvirel.frmPrintTeacherTimeTable)(Sub(m) m.msMainMenu_Print_TeacherTimeTable.PerformClick(),
                Sub(f)
                    FindNode(f.tvTeachers.Nodes, teacher).Checked = True
                    Assert.Equal("1", f.lblNumberOfSelectedStudents.Text)
                    OkThePrintDialog()
                    f.cmdPrint.PerformClick()
                End Sub)))

        PrintsWithSchool("PRINTSTUDENTS3",
            Sub() Assert.True(OpenFromMain(Of Global.Melvirel.frmPrintStudentTimeTable)(Sub(m) m.msMainMenu_Print_StudentTimeTable.PerformClick(),
                Sub(f)
                    ' The class node ticks its students.
                    FindNode(f.tvStudents.Nodes, "ΤΕ1").Checked = True
                    Assert.Equal("1", f.lblNumberOfSelectedStudents.Text)
                    OkThePrintDialog()
                    f.cmdPrint.PerformClick()
                End Sub)))

        PrintsWithSchool("PRINTROOMS4",
            Sub() Assert.True(OpenFromMain(Of Global.Melvirel.frmPrintRoomTimeTable)(Sub(m) m.msMainMenu_Print_RoomTimeTable.PerformClick(),
                Sub(f)
                    FindNode(f.tvRooms.Nodes, "ΡΕ-1").Checked = True
                    OkThePrintDialog()
                    f.cmdPrint.PerformClick()
                End Sub)))
    End Sub

    ''' <summary>
    ''' The teacher print's specialty view puts a teacher whose specialty is an empty string, like
    ''' one with none, in the one «Άγνωστη Ειδικότητα» group. The view is loaded under a watchdog,
    ''' so that a load that never ends fails the test instead of hanging the run.
    ''' </summary>
    <Fact>
    Public Sub PrintTeachers_BySpecialty_GroupsAnEmptySpecialtyAsUnknown()
        LogInAdmin()
        Dim teacher = "Κενίδης Κλεάνθης"
        AddTeacher(teacher, "Δευτέρα", {"ΤΚ1/ΡΚ1", "", "", "", "", "", ""})
        Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved) SELECT N'kenidis', N'Κλεάνθης', N'Κενίδης', PMP, N'', N'x', N'kenidis-guid', 0, 1 FROM Teachers WHERE FullName=@p0", teacher)
        FillCaches()
        Assert.True(OpenFromMain(Of Global.Melvirel.frmPrintTeacherTimeTable)(Sub(m) m.msMainMenu_Print_TeacherTimeTable.PerformClick(),
            Sub(f)
                Dim loader = Threading.Thread.CurrentThread
                Dim loaded = False
                Using watchdog As New Threading.Timer(Sub(s) If Not Threading.Volatile.Read(loaded) Then loader.Abort(), Nothing, 60000, Threading.Timeout.Infinite)
                    Try
                        f.rbSpecialty.Checked = True
                        Threading.Volatile.Write(loaded, True)
                    Catch ex As Threading.ThreadAbortException
                        Threading.Thread.ResetAbort()
                        Assert.Fail("The specialty view was still loading after a minute.")
                    End Try
                End Using
                Dim unknown = f.tvTeachers.Nodes(0).Nodes.Cast(Of TreeNode).Where(Function(n) n.Text = "Άγνωστη Ειδικότητα").ToList()
                Assert.Single(unknown)
                Assert.Contains(teacher, unknown(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            End Sub))
    End Sub

    ''' <summary>
    ''' The teacher timetable printed from its preview (the print dialog cancelled, the preview
    ''' rendered) comes out with the teacher's page, as a straight print does. Mono's preview print
    ''' button does nothing and leaves its own print controller on the document, so the previewed
    ''' document is printed as the Windows preview's button prints it: Document.Print through the
    ''' standard controller a straight print uses.
    ''' </summary>
    <Fact>
    Public Sub PrintTeachers_FromThePreviewPrintsTheTimetable()
        LogInAdmin()
        Dim teacher = "Προεπισκόπου Πέτρος"
        AddTeacher(teacher, "Τετάρτη", {"ΤΠ1/ΡΠ1", "", "", "", "", "", ""})
        FillCaches()
        PrintsWithSchool("PRINTTEACHERS8",
            Sub() Assert.True(OpenFromMain(Of Global.Melvirel.frmPrintTeacherTimeTable)(Sub(m) m.msMainMenu_Print_TeacherTimeTable.PerformClick(),
                Sub(f)
                    FindNode(f.tvTeachers.Nodes, teacher).Checked = True
                    WhenShown(Function(d) d.GetType().FullName = "System.Windows.Forms.CommonDialog+DialogForm" AndAlso d.Text = "Print", Sub(d) d.DialogResult = DialogResult.Cancel)
                    WhenShown(Function(d) TypeOf d Is PrintPreviewDialog,
                        Sub(d)
                            Dim p = DirectCast(d, PrintPreviewDialog)
                            p.PrintPreviewControl.Refresh()
                            p.Document.PrintController = New Drawing.Printing.StandardPrintController
                            p.Document.Print()
                            p.Close()
                        End Sub)
                    f.cmdPrint.PerformClick()
                End Sub)))
    End Sub

    ''' <summary>A room whose name has an apostrophe («Β' Εργαστήριο») prints its timetable.</summary>
    <Fact>
    Public Sub Prints_ARoomWithAnApostropheInItsName()
        LogInAdmin()
        AddTeacher("Κεραίας Κίμων", "Τρίτη", {"ΤΨ1/Β' Εργαστήριο", "", "", "", "", "", ""})
        FillCaches()
        PrintsWithSchool("PRINTROOMS6",
            Sub() Assert.True(OpenFromMain(Of Global.Melvirel.frmPrintRoomTimeTable)(Sub(m) m.msMainMenu_Print_RoomTimeTable.PerformClick(),
                Sub(f)
                    FindNode(f.tvRooms.Nodes, "Β' Εργαστήριο").Checked = True
                    OkThePrintDialog()
                    f.cmdPrint.PerformClick()
                End Sub)))
    End Sub

    ''' <summary>
    ''' Three students, two a page, the third of a class without lessons (nothing to print for him):
    ''' one page, with no empty page after it.
    ''' </summary>
    <Fact>
    Public Sub Prints_StudentsWithoutLessons_AddNoPage()
        LogInAdmin()
        Global.Melvirel.MyModule.AM_Length = 4
        AddTeacher("Σελιδάς Σπύρος", "Τρίτη", {"ΤΨ3/ΡΨ3", "", "", "", "", "", ""})
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (9611, N'Άλφα', N'Άννα', N'ΤΨ3'), (9612, N'Βήτα', N'Βάσω', N'ΤΨ3'), (9613, N'Γάμμα', N'Γιώτα', N'ΤΨ4')")
        FillCaches()
        Dim since = DateTime.Now
        PrintsWithSchool("PRINTSTUDENTS7",
            Sub() Assert.True(OpenFromMain(Of Global.Melvirel.frmPrintStudentTimeTable)(Sub(m) m.msMainMenu_Print_StudentTimeTable.PerformClick(),
                Sub(f)
                    FindNode(f.tvStudents.Nodes, "ΤΨ3").Checked = True
                    FindNode(f.tvStudents.Nodes, "ΤΨ4").Checked = True
                    Assert.Equal("3", f.lblNumberOfSelectedStudents.Text)
                    OkThePrintDialog()
                    f.cmdPrint.PerformClick()
                End Sub)))
        Assert.Equal(1, RegistrationHost.PdfPages(RegistrationHost.WaitForPdf(since, "PRINTSTUDENTS7")))
    End Sub
End Class
