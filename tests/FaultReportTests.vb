' Drives the fault-report forms end to end and then checks the tables they write, with xUnit facts
' that share one database. Each fact first calls Seed to clear the report tables and recreate
' three users, a room and its duty-8 row. It then logs in through LogIn and opens FrmFaultReport
' from the main form with ModalScripts.RunFromMain. Forms opened from there are scripted by
' registering ModalScripts.ExpectForm before the handler that shows them is invoked, since they
' open modally. Confirmations are answered from TestHost.Answers, and results are read directly
' with Sql. The helpers Press, SelectRow and Texts feed raw key messages to a grid and read back
' its texts.
Imports System.IO
Imports Xunit

''' <summary>
''' The fault-report jobs opened from frmMain's button: a teacher reports a fault, the teacher in
''' charge of the room (duty 8) sees it, adds solution steps and marks it finished, the statuses,
''' statistics and man-hours that follow, printing one report, deleting, and the device-type and
''' problem lists.
''' </summary>
Public Class FaultReportTests
    ''' <summary>
    ''' Names and GUIDs of the three seeded users. Seed gives Tech the duty-8 row for Room, so Tech
    ''' is the teacher in charge whom the report form shows once Room is picked, and the one whose
    ''' list shows the report under dgvFaultReports_Me.
    ''' </summary>
    Private Const Reporter As String = "Σταύρου Μιχάλης"
    Private Const ReporterGuid As String = "fr-test-teacher"
    Private Const Tech As String = "Ιωάννου Λένα"
    Private Const TechGuid As String = "fr-test-tech"
    Private Const AdminName As String = "Πετρίδης Άρης"
    Private Const AdminGuid As String = "fr-test-admin"
    Private Const Room As String = "ΕΡΓ-83"
    Private Const RoomName As String = "Εργαστήριο Πληροφορικής 83"

    ''' <summary>Three users, a room with its teacher in charge, and no reports yet.</summary>
    Private Shared Sub Seed()
        Prepare()
        ModalScripts.Reset()
        ' Clearing every report and solution step lets the facts use Single(), Rows.Count = 0 and
        ' an id of 1. Device types are deleted by name only, so the types that are already there,
        ' such as the printer and projector used by Report, remain.
        Sql("DELETE FROM tblPCProblems")
        Sql("DELETE FROM tblPCProblems_Solution")
        Sql("DELETE FROM tblPCProblems_DeviceType WHERE DeviceType IN (N'Ηχεία', N'Ηχεία Τάξης', N'Κάμερα')")
        ' Users go by GUID and duties by teacher name, so Seed can run again. It also removes the
        ' extra duty row that AdministratorAddsStepsWhoseTimesAddUp gives AdminName.
        Sql("DELETE FROM tblUsers WHERE xGUID IN (@p0, @p1, @p2)", ReporterGuid, TechGuid, AdminGuid)
        Sql("DELETE FROM tblExtraDuties WHERE dtTeacherName IN (@p0, @p1, @p2)", Tech, Reporter, AdminName)
        Sql("DELETE FROM tblExtraRooms WHERE RoomCode=@p0", Room)
        ' One parameterized insert serves all three users. The last parameter is the privilege
        ' value: 2 for the reporter and Tech, 0 for AdminName. The facts expect MainMenu_Settings
        ' and btnDeleteAll to be visible only for the user seeded with 0.
        Dim add = "INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved) VALUES (@p0, @p1, @p2, @p3, @p4, N'x', @p5, @p6, 1)"
        Sql(add, "frteacher", "Μιχάλης", "Σταύρου", "FR8300", "ΦΙΛ", ReporterGuid, 2)
        Sql(add, "frtech", "Λένα", "Ιωάννου", "FR8301", "ΠΛΗ", TechGuid, 2)
        Sql(add, "fradmin", "Άρης", "Πετρίδης", "FR8302", "ΜΑΘ", AdminGuid, 0)
        ' The duty row ties Tech to Room through dtClass, which holds the room code. Without it,
        ' lblResponsibleTeacherName in Report would not show Tech, and the report would not land
        ' in Tech's dgvFaultReports_Me.
        Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (@p0, 8, @p1, 1)", Tech, Room)
        Sql("INSERT INTO tblExtraRooms (RoomName, RoomCode, RoomLocation) VALUES (@p0, @p1, 0)", RoomName, Room)
    End Sub

    ''' <summary>
    ''' The two copy routines run after every login, so the in-memory settings and duties reflect
    ''' rows inserted by plain SQL after Seed, such as the administrator's extra room duty.
    ''' </summary>
    Private Shared Sub LogIn(name As String, guid As String)
        TestHost.LogIn(name, guid)
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTabletblExtraDuties_()
    End Sub

    ''' <summary>
    ''' Only the value is a parameter; the table and column names are joined into the SQL text.
    ''' Rows(0) throws when no row has that text, so callers create the row first. When several rows
    ''' match, the first row returned is used.
    ''' </summary>
    Private Shared Function Id(table As String, idCol As String, textCol As String, text As String) As Integer
        Return CInt(Sql("SELECT " & idCol & " FROM " & table & " WHERE " & textCol & "=@p0", text).Rows(0)(0))
    End Function

    ''' <summary>Reports a broken printer in the room through FrmFaultReport, as the teacher fills it in.</summary>
    Private Shared Sub Report(device As String, problem As String)
        ' Report always switches to the reporter's session. Facts that act as Tech or AdminName
        ' afterwards must call LogIn again, as they do after each Report call.
        LogIn(Reporter, ReporterGuid)
        ModalScripts.RunFromMain(Of Global.Melvirel.FrmFaultReport)("CmdFaultReport_Click",
            Sub(f)
                ' For this user the settings menu is hidden, and the specialty label is filled
                ' from userSpecialty of the logged-in user.
                Assert.False(f.MainMenu_Settings.Visible)
                Assert.Equal("ΦΙΛ", f.lblSpecialty.Text)
                ' Picking the room by its exact code is what fills the responsible teacher and the
                ' full room name checked by the next two asserts.
                f.cbRoomCodeName.SelectedIndex = f.cbRoomCodeName.FindStringExact(Room)
                Assert.Equal(Tech, f.lblResponsibleTeacherName.Text)
                Assert.Equal(RoomName, f.txtRoomFullName.Text)
                ' The device type is set by id before the problem is searched by text.
                ' FindStringExact returns -1 when the text is not among the items, and setting
                ' SelectedIndex to -1 leaves no problem chosen.
                f.cbDeviceType.SelectedValue = Id("tblPCProblems_DeviceType", "tblPCProblems_DeviceTypeID", "DeviceType", device)
                f.cbReportedProblem.SelectedIndex = f.cbReportedProblem.FindStringExact(problem)
                f.txtDeviceNameAsReported.Text = "HP-83"
                f.txtReportedProblemDescription.Text = "Κολλάει το χαρτί"
                f.btnSave.PerformClick()
            End Sub)
    End Sub

    <Fact>
    Public Sub TeacherReportsAFault()
        Seed()
        ' Without a room the report is refused.
        LogIn(Reporter, ReporterGuid)
        ' Saving straight away, with no room or device chosen, must be refused with a message and
        ' must leave tblPCProblems empty.
        ModalScripts.RunFromMain(Of Global.Melvirel.FrmFaultReport)("CmdFaultReport_Click", Sub(f) f.btnSave.PerformClick())
        Assert.Contains(TestHost.Messages, Function(m) m.StartsWith("Αδύνατη αποθήκευση"))
        Assert.Equal(0, Sql("SELECT * FROM tblPCProblems").Rows.Count)

        Report("Εκτυπωτής", "Δεν Εκτυπώνει")
        ' Single() fails both if the refused save wrote a row and if this save wrote more than
        ' one.
        Dim r = Sql("SELECT * FROM tblPCProblems").Rows.Cast(Of DataRow).Single()
        Assert.Equal(Reporter, r("ReportingTeacherName"))
        Assert.Equal("ΦΙΛ", r("ReportingTeacherSpecialty"))
        Assert.Equal(RoomName, r("RoomFullName"))
        Assert.Equal(Room, r("RoomCodeName"))
        Assert.Equal(Id("tblPCProblems_DeviceType", "tblPCProblems_DeviceTypeID", "DeviceType", "Εκτυπωτής"), CInt(r("DeviceType")))
        ' The report stores the problem as an id of tblPCProblems_ReportedProblem, so the text is
        ' looked up through that table.
        Assert.Equal("Δεν Εκτυπώνει", Sql("SELECT ReportedProblem FROM tblPCProblems_ReportedProblem WHERE tblPCProblems_ReportedProblemID=@p0", r("ReportedProblem")).Rows(0)(0))
        Assert.Equal("HP-83", r("DeviceNameAsReported"))
        Assert.Equal("Κολλάει το χαρτί", r("ReportedProblemDescription"))
        Assert.Equal(Tech, r("ResponsibleTeacherName"))
        ' The date is compared with the database server's date, not the test machine's clock, and
        ' only the date part is compared.
        Assert.Equal(Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date, CDate(r("ReportDate")).Date)
        ' A new report: not seen, not finished, no finishing teacher, comments or date.
        Assert.False(CBool(r("SeenByTeacher")))
        Assert.False(CBool(r("MarkedAsFinished")))
        Assert.Equal("", r("MarkedAsFinishedTeacherName"))
        Assert.Equal("", r("MarkedAsFinishedComments"))
        ' An unfinished report may hold either NULL or an early placeholder date in
        ' MarkedAsFinishedDate, so both are accepted.
        Assert.True(IsDBNull(r("MarkedAsFinishedDate")) OrElse CDate(r("MarkedAsFinishedDate")).Year < 2000)
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η αναφορά αποθηκεύτηκε με επιτυχία"))
        ' The teacher finds it among his own reports only.
        MyReports(
            Sub(op)
                ' The reporter gets a single tab and no delete button. The array compare proves
                ' that exactly this one id is listed.
                Assert.Equal(1, op.TabControl1.TabCount)
                Assert.False(op.btnDelete.Visible)
                Assert.Equal({CInt(r("PCProblemsID"))}, Ids(op.dgvFaultReports_My).ToArray())
            End Sub)
    End Sub

    ''' <summary>Opens the report list from FrmFaultReport's menu and runs body on it.</summary>
    Private Shared Sub MyReports(body As Action(Of Global.Melvirel.frmFaultReport_OpenPrint))
        ' The script for the list form is registered before the private menu handler runs, because
        ' that handler shows the list modally. Try/Finally closes the list even when an assertion
        ' in body throws, so the outer form's script can still end.
        ModalScripts.RunFromMain(Of Global.Melvirel.FrmFaultReport)("CmdFaultReport_Click",
            Sub(f)
                ModalScripts.ExpectForm(Of Global.Melvirel.frmFaultReport_OpenPrint)(
                    Sub(op)
                        Try
                            body(op)
                        Finally
                            op.Close()
                        End Try
                    End Sub)
                ' The handler is called with a Nothing sender, as a menu click would arrive
                ' without a grid.
                CallPrivate(f, "MainMenu_MyReports_OpenPrintReport_Click", Nothing, EventArgs.Empty)
            End Sub)
    End Sub

    ''' <summary>
    ''' An unbound grid gives an empty list instead of failing. The new-row placeholder is skipped
    ''' because its ID cell holds no value.
    ''' </summary>
    Private Shared Function Ids(dgv As DataGridView) As List(Of Integer)
        If dgv.DataSource Is Nothing Then Return New List(Of Integer)
        Return dgv.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CInt(r.Cells("ID").Value)).ToList()
    End Function

    ''' <summary>Opens a report of a list by double-click; body runs on the report.</summary>
    Private Shared Sub OpenReport(op As Global.Melvirel.frmFaultReport_OpenPrint, dgv As DataGridView, id As Integer, body As Action(Of Global.Melvirel.FrmFaultReport))
        ' Single throws if the id is missing from the grid, so an open of the wrong list fails at
        ' once.
        Dim row = dgv.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CInt(r.Cells("ID").Value) = id)
        ' The current cell is moved to the teacher column of that row before the double-click
        ' handler runs, with the same column and row index in its event args.
        dgv.CurrentCell = row.Cells("Καθηγητής")
        ModalScripts.ExpectForm(Of Global.Melvirel.FrmFaultReport)(
            Sub(fr)
                Try
                    body(fr)
                Finally
                    fr.Close()
                End Try
            End Sub)
        CallPrivate(op, "dgvFaultReports_My_CellDoubleClick", dgv, New DataGridViewCellEventArgs(row.Cells("Καθηγητής").ColumnIndex, row.Index))
    End Sub

    ''' <summary>Adds a solution step through frmFaultReport_Solution with the time it took.</summary>
    Private Shared Sub AddSolution(fr As Global.Melvirel.FrmFaultReport, hours As Integer, minutes As Integer, solution As String, Optional withButton As Boolean = False)
        ' The solution form opens modally from the click below, so its script is registered first.
        ' The time picker keeps its date and takes the duration as time of day. For example, 1 and
        ' 30 give 01:30, shown as 01:30:00 and stored as TimeSpent 01:30.
        ModalScripts.ExpectForm(Of Global.Melvirel.frmFaultReport_Solution)(
            Sub(s)
                Assert.Equal("HP-83", s.txtDeviceNameAsReported.Text)
                s.txtSerialNumber.Text = "SN-8383"
                s.txtDiagnosedProblem.Text = "Φθαρμένος κύλινδρος"
                s.txtSolution.Text = solution
                s.dtpTimeSpent.Value = s.dtpTimeSpent.Value.Date.AddHours(hours).AddMinutes(minutes)
                s.btnSave.PerformClick()
            End Sub)
        ' The form offers two ways to add a step: the button, used by the administrator's fact,
        ' and a click on the still-empty step grid, used by Tech's fact.
        If withButton Then
            fr.btnAddSolution.PerformClick()
        Else
            ' A click on the empty list of steps.
            CallPrivate(fr, "DgvSolution_Click", fr.dgvSolution, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' A PC where nobody is logged in (an empty xGUID) reads no reports, even though a user who
    ''' registered and has not logged in yet (RegUser stores an empty xGUID) is in tblUsers.
    ''' </summary>
    <Fact>
    Public Sub PcWithoutASessionSeesNoReports()
        Seed()
        Report("Εκτυπωτής", "Δεν Εκτυπώνει")
        Sql("DELETE FROM tblUsers WHERE UserName=N'frnew'")
        ' RegUser registers a user whose last three arguments are empty strings. The summary names
        ' one of them as the xGUID, so a user with a blank GUID now exists.
        Sql("EXEC RegUser N'frnew', N'Άννα', N'Νέα', N'FR8303', N'ΦΙΛ', N'x', N'5', 1, N'', N'', N''")
        Try
            ' The report exists and the name matches its reporter, so an empty list shows that a
            ' blank GUID is not matched to the new blank-GUID user.
            LogIn(Reporter, "")
            MyReports(Sub(op) Assert.Empty(Ids(op.dgvFaultReports_My)))
        Finally
            ' The registered user is removed even when the assert fails, so no blank-GUID user is
            ' left for other facts.
            Sql("DELETE FROM tblUsers WHERE UserName=N'frnew'")
        End Try
    End Sub

    <Fact>
    Public Sub TeacherInChargeSolvesTheFaultAndTheStatusesAndHoursFollow()
        Seed()
        Report("Εκτυπωτής", "Δεν Εκτυπώνει")
        Dim id = CInt(Sql("SELECT PCProblemsID FROM tblPCProblems").Rows(0)(0))
        ' An earlier report of another room, finished by its own teacher in 45 minutes.
        Sql("INSERT INTO tblPCProblems (ReportingTeacherName, ReportingTeacherSpecialty, RoomFullName, RoomCodeName, DeviceType, DeviceNameAsReported, ReportDate, SeenDate, ReportedProblem, ReportedProblemDescription, ResponsibleTeacherName, SeenByTeacher, SeenByTeacherTeacherName, MarkedAsFinished, MarkedAsFinishedTeacherName, MarkedAsFinishedComments, MarkedAsFinishedDate) SELECT ReportingTeacherName, ReportingTeacherSpecialty, N'Αίθουσα 84', N'Α-84', DeviceType, N'PC-84', ReportDate, SeenDate, ReportedProblem, N'', N'Κυριάκου Νίκος', 1, N'Κυριάκου Νίκος', 1, N'Κυριάκου Νίκος', N'Ολοκληρώθηκε', ReportDate FROM tblPCProblems WHERE PCProblemsID=@p0", id)
        Dim other = CInt(Sql("SELECT MAX(PCProblemsID) FROM tblPCProblems").Rows(0)(0))
        ' TimeSpent is a datetime on the 1900-01-01 base date whose time of day is the duration,
        ' here 45 minutes.
        Sql("INSERT INTO tblPCProblems_Solution (tblPCProblems_ReportedProblemID, DeviceTypeAsSolved, DeviceNameAsSolved, DeviceSerialNumber, ReportedProblemAsSolved, RespondedTeacherName, DiagnosedProblem, Solution, SolvedDate, TimeSpent) SELECT PCProblemsID, DeviceType, DeviceNameAsReported, N'', ReportedProblem, N'Κυριάκου Νίκος', N'', N'Επανεκκίνηση', GETDATE(), '1900-01-01 00:45:00' FROM tblPCProblems WHERE PCProblemsID=@p0", other)
        LogIn(Tech, TechGuid)
        MyReports(
            Sub(op)
                ' Tech sees his own room's report under Me and the other room's under Others. My
                ' is empty because he reported nothing.
                Assert.Equal({id}, Ids(op.dgvFaultReports_Me).ToArray())
                Assert.Equal({other}, Ids(op.dgvFaultReports_Others).ToArray())
                Assert.Empty(Ids(op.dgvFaultReports_My))
                ' New: red; finished: green.
                Assert.Equal(System.Drawing.Color.Red, op.dgvFaultReports_Me.Rows(0).Cells(1).Style.BackColor)
                Assert.Equal(System.Drawing.Color.Green, op.dgvFaultReports_Others.Rows(0).Cells(1).Style.BackColor)
                OpenReport(op, op.dgvFaultReports_Me, id,
                    Sub(fr)
                        ' The finished checkbox is offered to the teacher in charge.
                        Assert.True(fr.chkMarkedAsFinished.Visible)
                        AddSolution(fr, 1, 30, "Αλλαγή κυλίνδρου")
                        ' After one step the grid holds exactly one row besides the new-row
                        ' placeholder.
                        Assert.Equal(1, fr.dgvSolution.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
                        Assert.Equal("01:30:00", fr.lblTimeNeeded.Text)
                        ' Once the report is marked finished, adding further steps is disabled.
                        fr.chkMarkedAsFinished.Checked = True
                        Assert.False(fr.btnAddSolution.Enabled)
                        fr.txtMarkedAsFinishedComments.Text = "Λειτουργεί κανονικά"
                        ' The comments are saved through the link's private handler, with Nothing
                        ' as event args.
                        CallPrivate(fr, "LlblSaveComments_LinkClicked", fr.llblSaveComments, Nothing)
                    End Sub)
                ' Opened by the teacher in charge: received; finished: green.
                Dim p = Sql("SELECT * FROM tblPCProblems WHERE PCProblemsID=@p0", id).Rows(0)
                ' Opening the report as the teacher in charge is enough to mark it seen under his
                ' name. Finishing records his name, comments and the server date.
                Assert.True(CBool(p("SeenByTeacher")))
                Assert.Equal(Tech, p("SeenByTeacherTeacherName"))
                Assert.True(CBool(p("MarkedAsFinished")))
                Assert.Equal(Tech, p("MarkedAsFinishedTeacherName"))
                Assert.Equal("Λειτουργεί κανονικά", p("MarkedAsFinishedComments"))
                Assert.Equal(Global.Melvirel.MyModule.GetDateTimeFromSQLServer().Date, CDate(p("MarkedAsFinishedDate")).Date)
                ' After the report form closes, the list shows the row green, so it was reloaded.
                Assert.Equal(System.Drawing.Color.Green, op.dgvFaultReports_Me.Rows(0).Cells(1).Style.BackColor)
                ' Statistics: two solved problems, one by this teacher in 90 of the 135 minutes.
                Assert.Equal("2", op.lblTotProblemsSolved.Text)
                Dim stat = op.dgvAnalysis.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells("Όνομα Καθηγητή").Value) = Tech)
                Assert.Equal("1", stat.Cells("Προβλήματα που έλυσε").Value)
                Assert.Equal("50%", stat.Cells("Ποσοστό προβλημάτων που έλυσε").Value)
                Assert.Equal("01:30:00", stat.Cells("Χρόνος που χρειάστηκε").Value)
                Assert.Equal("66%", stat.Cells("Ποσοστό συνολικού χρόνου").Value)
                Assert.Equal("2", stat.Cells("Χρόνος σε περιόδους").Value)
                Assert.Equal("02:15", op.lblTotHours.Text)
                Assert.Equal("3", op.lblTotPer.Text)
                ' The man-hours grid has one entry of minutes per step. Its order is not relied
                ' on, so the values are sorted before comparing.
                Assert.Equal({"90", "45"}, op.dgvManHours.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("ΛΕΠΤΑ").Value)).OrderByDescending(Function(m) CInt(m)).ToArray())
                ' Only pending reports: none left.
                op.chkShowOnlyPending.Checked = True
                Assert.Empty(Ids(op.dgvFaultReports_Me))
            End Sub)
        ' Read after the list has closed. The single step is credited to Tech and carries every
        ' field filled in AddSolution, with a duration of 1:30.
        Dim steps = Sql("SELECT * FROM tblPCProblems_Solution WHERE tblPCProblems_ReportedProblemID=@p0", id).Rows
        Assert.Equal(1, steps.Count)
        Assert.Equal(Tech, steps(0)("RespondedTeacherName"))
        Assert.Equal("Αλλαγή κυλίνδρου", steps(0)("Solution"))
        Assert.Equal("Φθαρμένος κύλινδρος", steps(0)("DiagnosedProblem"))
        Assert.Equal("SN-8383", steps(0)("DeviceSerialNumber"))
        Assert.Equal(New TimeSpan(1, 30, 0), CDate(steps(0)("TimeSpent")).TimeOfDay)
    End Sub

    <Fact>
    Public Sub AdministratorAddsStepsWhoseTimesAddUp()
        Seed()
        Report("Εκτυπωτής", "Δεν Εκτυπώνει")
        Dim id = CInt(Sql("SELECT PCProblemsID FROM tblPCProblems").Rows(0)(0))
        ' The administrator is in charge of another room, so he sees this report among the others'.
        Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (@p0, 8, N'Α-84', 1)", AdminName)
        LogIn(AdminName, AdminGuid)
        MyReports(
            Sub(op)
                OpenReport(op, op.dgvFaultReports_Others, id,
                    Sub(fr)
                        ' The add-solution button is visible for this user, who is not in charge
                        ' of the room.
                        Assert.True(fr.btnAddSolution.Visible)
                        AddSolution(fr, 0, 40, "Καθαρισμός", True)
                        AddSolution(fr, 1, 35, "Αλλαγή κυλίνδρου", True)
                        Assert.Equal(2, fr.dgvSolution.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
                        ' The two steps add up: 40 + 95 minutes = 135 minutes = 02:15:00.
                        Assert.Equal("02:15:00", fr.lblTimeNeeded.Text)
                    End Sub)
            End Sub)
        ' Sorting by Solution makes the compare independent of insert order.
        Assert.Equal({"Αλλαγή κυλίνδρου", "Καθαρισμός"}, Sql("SELECT Solution FROM tblPCProblems_Solution WHERE tblPCProblems_ReportedProblemID=@p0 ORDER BY Solution", id).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
        ' DISTINCT collapses the two steps, showing that both are credited to the administrator.
        Assert.Equal({AdminName}, Sql("SELECT DISTINCT RespondedTeacherName FROM tblPCProblems_Solution WHERE tblPCProblems_ReportedProblemID=@p0", id).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
    End Sub

    <Fact>
    Public Sub AllProblemsOfADeviceTypeAreDeletedWithTheirReports()
        Seed()
        Report("Εκτυπωτής", "Δεν Εκτυπώνει")
        ' A camera type with two problems and one camera report. The printer report made first
        ' must survive the delete.
        Sql("INSERT INTO tblPCProblems_DeviceType (DeviceType) VALUES (N'Κάμερα')")
        Dim camera = Id("tblPCProblems_DeviceType", "tblPCProblems_DeviceTypeID", "DeviceType", "Κάμερα")
        Sql("INSERT INTO tblPCProblems_ReportedProblem (DeviceType, ReportedProblem) VALUES (@p0, N'Θολή εικόνα')", camera)
        Sql("INSERT INTO tblPCProblems_ReportedProblem (DeviceType, ReportedProblem) VALUES (@p0, N'Δεν συνδέεται')", camera)
        Report("Κάμερα", "Θολή εικόνα")
        LogIn(AdminName, AdminGuid)
        ModalScripts.RunFromMain(Of Global.Melvirel.FrmFaultReport)("CmdFaultReport_Click",
            Sub(f)
                ModalScripts.ExpectForm(Of Global.Melvirel.frmFaultReport__ReportedProblem)(
                    Sub(d)
                        d.cbDeviceType.SelectedValue = camera
                        ' The Yes is queued before the click, because the confirmation is asked
                        ' during it.
                        TestHost.Answers.Enqueue(DialogResult.Yes)
                        d.btnDeleteAll.PerformClick()
                        ' After Delete All, the grid holds no problem rows; Save then writes the
                        ' deletion.
                        Assert.Equal(0, d.dgvReportedProblem.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
                        d.btnSave.PerformClick()
                        d.Close()
                    End Sub)
                CallPrivate(f, "MainMenu_Settings_ReportedProblem_Click", Nothing, EventArgs.Empty)
            End Sub)
        ' The camera's problems and its report are gone, while the type itself and the printer
        ' report stay.
        Assert.Equal(0, Sql("SELECT * FROM tblPCProblems_ReportedProblem WHERE DeviceType=@p0", camera).Rows.Count)
        Assert.Equal(0, Sql("SELECT * FROM tblPCProblems WHERE DeviceType=@p0", camera).Rows.Count)
        ' The type itself and the other reports stay.
        Assert.Equal(1, Sql("SELECT * FROM tblPCProblems_DeviceType WHERE tblPCProblems_DeviceTypeID=@p0", camera).Rows.Count)
        Assert.Equal(1, Sql("SELECT * FROM tblPCProblems").Rows.Count)
    End Sub

    <Fact>
    Public Sub ReportIsPrintedAndDeleted()
        Seed()
        Report("Εκτυπωτής", "Δεν Εκτυπώνει")
        Report("Βιντεοπροβολέας", "Δεν ξεκινά")
        ' Ordered ids: the first is the printer report, the second the projector report.
        Dim reportIds = Sql("SELECT PCProblemsID FROM tblPCProblems ORDER BY PCProblemsID").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray()
        ' Gives each report one 20-minute step credited to Tech, so the first report prints with a
        ' step and the second is deleted with one.
        Sql("INSERT INTO tblPCProblems_Solution (tblPCProblems_ReportedProblemID, DeviceTypeAsSolved, DeviceNameAsSolved, DeviceSerialNumber, ReportedProblemAsSolved, RespondedTeacherName, DiagnosedProblem, Solution, SolvedDate, TimeSpent) SELECT PCProblemsID, DeviceType, DeviceNameAsReported, N'', ReportedProblem, @p0, N'Σκόνη', N'Καθαρισμός', GETDATE(), '1900-01-01 00:20:00' FROM tblPCProblems", Tech)
        ' The moment before any printing is passed to WaitForPdf at the end, together with a
        ' description text.
        Dim since = DateTime.Now
        LogIn(Tech, TechGuid)
        MyReports(
            Sub(op)
                ' Printed with its solution step.
                OpenReport(op, op.dgvFaultReports_Me, reportIds(0),
                    Sub(fr)
                        Assert.True(fr.MainMenu_Print.Visible)
                        ' The print dialog is accepted ahead of the handler that raises it.
                        ModalScripts.AcceptPrint()
                        CallPrivate(fr, "MainMenu_Print_One_Click", Nothing, EventArgs.Empty)
                    End Sub)
                ' A step is corrected, then removed.
                OpenReport(op, op.dgvFaultReports_Me, reportIds(0),
                    Sub(fr)
                        ' Clicking an existing step reopens it in the solution form, filled from
                        ' the stored step, so its script is registered before the click.
                        ModalScripts.ExpectForm(Of Global.Melvirel.frmFaultReport_Solution)(
                            Sub(sol)
                                Assert.Equal("Καθαρισμός", sol.txtSolution.Text)
                                Assert.Equal(New TimeSpan(0, 20, 0), sol.dtpTimeSpent.Value.TimeOfDay)
                                Assert.True(sol.btnEdit.Visible)
                                ' Edit is pressed before the fields change; the new text and 25
                                ' minutes are then saved.
                                sol.btnEdit.PerformClick()
                                sol.txtSolution.Text = "Καθαρισμός και λίπανση"
                                sol.dtpTimeSpent.Value = sol.dtpTimeSpent.Value.Date.AddMinutes(25)
                                sol.btnSave.PerformClick()
                            End Sub)
                        fr.dgvSolution.CurrentCell = fr.dgvSolution.Rows(0).Cells("Λύση")
                        CallPrivate(fr, "DgvSolution_CellClick", fr.dgvSolution, New DataGridViewCellEventArgs(fr.dgvSolution.Columns("Λύση").Index, 0))
                        ' After the form closes, the total time shows the edited 25 minutes
                        ' instead of the original 20.
                        Assert.Equal("00:25:00", fr.lblTimeNeeded.Text)
                    End Sub)
                Dim fixedStep = Sql("SELECT Solution, TimeSpent FROM tblPCProblems_Solution WHERE tblPCProblems_ReportedProblemID=@p0", reportIds(0)).Rows(0)
                Assert.Equal("Καθαρισμός και λίπανση", fixedStep("Solution"))
                Assert.Equal(New TimeSpan(0, 25, 0), CDate(fixedStep("TimeSpent")).TimeOfDay)
                OpenReport(op, op.dgvFaultReports_Me, reportIds(0),
                    Sub(fr)
                        ModalScripts.ExpectForm(Of Global.Melvirel.frmFaultReport_Solution)(
                            Sub(sol)
                                ' Confirms the step's deletion asked by cmdDelete.
                                TestHost.Answers.Enqueue(DialogResult.Yes)
                                sol.cmdDelete.PerformClick()
                            End Sub)
                        fr.dgvSolution.CurrentCell = fr.dgvSolution.Rows(0).Cells("Λύση")
                        CallPrivate(fr, "DgvSolution_CellClick", fr.dgvSolution, New DataGridViewCellEventArgs(fr.dgvSolution.Columns("Λύση").Index, 0))
                        ' Checked inside the report form, straight from the table, since the
                        ' step's deletion is written when confirmed.
                        Assert.Equal(0, Sql("SELECT * FROM tblPCProblems_Solution WHERE tblPCProblems_ReportedProblemID=@p0", reportIds(0)).Rows.Count)
                    End Sub)
                ' The second report goes, with its solution.
                op.TabControl1.SelectedTab = op.TabPage2
                Dim row = op.dgvFaultReports_Me.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CInt(r.Cells("ID").Value) = reportIds(1))
                op.dgvFaultReports_Me.CurrentCell = row.Cells("Καθηγητής")
                TestHost.Answers.Enqueue(DialogResult.Yes)
                op.btnDelete.PerformClick()
                ' The list reloads with only the first report.
                Assert.Equal({reportIds(0)}, Ids(op.dgvFaultReports_Me).ToArray())
            End Sub)
        Assert.Equal(0, Sql("SELECT * FROM tblPCProblems WHERE PCProblemsID=@p0", reportIds(1)).Rows.Count)
        ' No steps remain: the first report's step was deleted through the form, and the second's
        ' went with its report.
        Assert.Equal(0, Sql("SELECT * FROM tblPCProblems_Solution").Rows.Count)
        ' The description is among the texts that reach the PDF.
        Assert.NotNull(RegistrationHost.WaitForPdf(since, "Κολλάει το χαρτί"))
    End Sub

    <Fact>
    Public Sub AdministratorDeletesAllReports()
        Seed()
        Report("Εκτυπωτής", "Δεν Εκτυπώνει")
        ' A minimal step row, so that deleting all must also clear tblPCProblems_Solution.
        Sql("INSERT INTO tblPCProblems_Solution (tblPCProblems_ReportedProblemID, RespondedTeacherName) SELECT PCProblemsID, @p0 FROM tblPCProblems", Tech)
        LogIn(AdminName, AdminGuid)
        ModalScripts.RunFromMain(Of Global.Melvirel.FrmFaultReport)("CmdFaultReport_Click",
            Sub(f)
                Assert.True(f.btnDeleteAll.Visible)
                ' The first answer, No, must leave the report in place; the second, Yes, deletes
                ' everything.
                TestHost.Answers.Enqueue(DialogResult.No)
                f.btnDeleteAll.PerformClick()
                Assert.Equal(1, Sql("SELECT * FROM tblPCProblems").Rows.Count)
                TestHost.Answers.Enqueue(DialogResult.Yes)
                f.btnDeleteAll.PerformClick()
            End Sub)
        Assert.Equal(0, Sql("SELECT * FROM tblPCProblems").Rows.Count)
        Assert.Equal(0, Sql("SELECT * FROM tblPCProblems_Solution").Rows.Count)
        ' The numbering starts again.
        Report("Εκτυπωτής", "Δεν Εκτυπώνει")
        ' The first new report gets id 1, so deleting all also restarts the table's numbering.
        Assert.Equal(1, CInt(Sql("SELECT PCProblemsID FROM tblPCProblems").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub DeviceTypesAndProblemsAreEditedWithTheirReports()
        Seed()
        LogIn(AdminName, AdminGuid)
        ModalScripts.RunFromMain(Of Global.Melvirel.FrmFaultReport)("CmdFaultReport_Click",
            Sub(f)
                Assert.True(f.MainMenu_Settings.Visible)
                ' A new device type, then renamed.
                ModalScripts.ExpectForm(Of Global.Melvirel.frmFaultReport_AddDeviceType)(
                    Sub(d)
                        ' The grid is bound to a DataTable, so rows are added to it directly: a
                        ' null id first, then the type name.
                        Dim t = CType(d.dgvDeviceTypes.DataSource, DataTable)
                        t.Rows.Add(DBNull.Value, "Κάμερα")
                        t.Rows.Add(DBNull.Value, "Ηχεία")
                        d.btnSave.PerformClick()
                        ' DataSource is read again after Save, so the rename edits the table the
                        ' grid is bound to after saving.
                        t = CType(d.dgvDeviceTypes.DataSource, DataTable)
                        t.Rows.Cast(Of DataRow).Single(Function(r) CStr(r(1)) = "Ηχεία")(1) = "Ηχεία Τάξης"
                        d.btnSave.PerformClick()
                        d.Close()
                    End Sub)
                CallPrivate(f, "MainMenu_Settings_DeviceType_Click", Nothing, EventArgs.Empty)
                ' Looked up by the new name once the dialog has closed, which proves the rename
                ' was saved.
                Dim speakers = Id("tblPCProblems_DeviceType", "tblPCProblems_DeviceTypeID", "DeviceType", "Ηχεία Τάξης")
                ' Its problems.
                ModalScripts.ExpectForm(Of Global.Melvirel.frmFaultReport__ReportedProblem)(
                    Sub(d)
                        ' Choosing the type loads its problems before the two new rows are added
                        ' to the bound table.
                        d.cbDeviceType.SelectedValue = speakers
                        Dim t = CType(d.dgvReportedProblem.DataSource, DataTable)
                        t.Rows.Add(DBNull.Value, "Δεν ακούγεται")
                        t.Rows.Add(DBNull.Value, "Βουίζει")
                        d.btnSave.PerformClick()
                        ' Save again, with the device type cleared by the reload, saves nothing twice.
                        d.btnSave.PerformClick()
                        d.Close()
                    End Sub)
                CallPrivate(f, "MainMenu_Settings_ReportedProblem_Click", Nothing, EventArgs.Empty)
            End Sub)
        Dim speakersId = Id("tblPCProblems_DeviceType", "tblPCProblems_DeviceTypeID", "DeviceType", "Ηχεία Τάξης")
        Assert.Equal({"Βουίζει", "Δεν ακούγεται"}, Sql("SELECT ReportedProblem FROM tblPCProblems_ReportedProblem WHERE DeviceType=@p0 ORDER BY ReportedProblem", speakersId).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
        ' Exactly two rows carry these texts across all types, so the second Save added no copies.
        Assert.Equal(2, Sql("SELECT * FROM tblPCProblems_ReportedProblem WHERE ReportedProblem IN (N'Βουίζει', N'Δεν ακούγεται')").Rows.Count)

        ' A report on the new device; deleting one problem deletes its reports, deleting the type deletes the rest.
        Report("Ηχεία Τάξης", "Βουίζει")
        Report("Ηχεία Τάξης", "Δεν ακούγεται")
        ' Report left the reporter logged in, so the administrator logs in again.
        LogIn(AdminName, AdminGuid)
        ModalScripts.RunFromMain(Of Global.Melvirel.FrmFaultReport)("CmdFaultReport_Click",
            Sub(f)
                ModalScripts.ExpectForm(Of Global.Melvirel.frmFaultReport__ReportedProblem)(
                    Sub(d)
                        d.cbDeviceType.SelectedValue = speakersId
                        ' The problem row is found by its description column and made current
                        ' before Delete One.
                        Dim row = d.dgvReportedProblem.Rows.Cast(Of DataGridViewRow)().Single(Function(r) Not r.IsNewRow AndAlso CStr(r.Cells("Περιγραφή Προβλήματος").Value) = "Βουίζει")
                        d.dgvReportedProblem.CurrentCell = row.Cells("Περιγραφή Προβλήματος")
                        TestHost.Answers.Enqueue(DialogResult.Yes)
                        d.btnDeleteOne.PerformClick()
                        d.btnSave.PerformClick()
                        d.Close()
                    End Sub)
                CallPrivate(f, "MainMenu_Settings_ReportedProblem_Click", Nothing, EventArgs.Empty)
                ' Deleting one problem removed only its report; the report on the other problem
                ' remains.
                Assert.Equal(1, Sql("SELECT * FROM tblPCProblems WHERE DeviceType=@p0", speakersId).Rows.Count)
                ModalScripts.ExpectForm(Of Global.Melvirel.frmFaultReport_AddDeviceType)(
                    Sub(d)
                        Dim row = d.dgvDeviceTypes.Rows.Cast(Of DataGridViewRow)().Single(Function(r) Not r.IsNewRow AndAlso CStr(r.Cells("Τύπος Συσκευής").Value) = "Ηχεία Τάξης")
                        d.dgvDeviceTypes.CurrentCell = row.Cells("Τύπος Συσκευής")
                        TestHost.Answers.Enqueue(DialogResult.Yes)
                        d.btnDeleteOne.PerformClick()
                        d.btnSave.PerformClick()
                        d.Close()
                    End Sub)
                CallPrivate(f, "MainMenu_Settings_DeviceType_Click", Nothing, EventArgs.Empty)
            End Sub)
        ' Deleting the type removed its remaining problem and the last report with it.
        Assert.Equal(0, Sql("SELECT * FROM tblPCProblems_DeviceType WHERE tblPCProblems_DeviceTypeID=@p0", speakersId).Rows.Count)
        Assert.Equal(0, Sql("SELECT * FROM tblPCProblems_ReportedProblem WHERE DeviceType=@p0", speakersId).Rows.Count)
        Assert.Equal(0, Sql("SELECT * FROM tblPCProblems").Rows.Count)
    End Sub

    ''' <summary>A key pressed on a grid as Windows delivers it: WM_KEYDOWN, then WM_CHAR when the key types a character.</summary>
    Private Shared Sub Press(grid As DataGridView, key As Keys, Optional typed As String = Nothing)
        ' WndProc is protected, so it is reached by reflection. 0x100 carries the key code as
        ' wParam, and 0x102, sent only when text is given, carries the typed character code.
        ' Reading grid.Handle creates the handle if needed.
        Dim wndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Try
            wndProc.Invoke(grid, {Message.Create(grid.Handle, &H100, New IntPtr(key), IntPtr.Zero)})
            If typed IsNot Nothing Then wndProc.Invoke(grid, {Message.Create(grid.Handle, &H102, New IntPtr(AscW(typed)), IntPtr.Zero)})
        Catch ex As Reflection.TargetInvocationException
            ' Invoke wraps any exception from the grid's handlers in TargetInvocationException.
            ' Rethrowing the inner exception keeps its own type and stack.
            Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
        End Try
        ' DoEvents lets messages and callbacks queued by the key handlers run before the caller
        ' checks the grid.
        Application.DoEvents()
    End Sub

    ''' <summary>Makes the row with this text current and selects the whole row, as a click on its row header does.</summary>
    Private Shared Sub SelectRow(grid As DataGridView, column As String, text As String)
        ' The current cell moves first. ClearSelection then leaves this row as the only selected
        ' one.
        Dim row = grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) Not r.IsNewRow AndAlso CStr(r.Cells(column).Value) = text)
        grid.CurrentCell = row.Cells(column)
        grid.ClearSelection()
        row.Selected = True
    End Sub

    Private Shared Function Texts(grid As DataGridView, column As String) As String()
        ' DBNull reads as "(null)" and the texts are sorted, so comparisons ignore grid order. An
        ' emptied description sorts first as "".
        Return grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) If(IsDBNull(r.Cells(column).Value), "(null)", CStr(r.Cells(column).Value))).OrderBy(Function(t) t).ToArray()
    End Function

    ''' <summary>
    ''' On a selected row of the device-type and problem lists, a typed period leaves the row where it
    ''' is, the Delete key removes it (and Save deletes it with its problems; on the empty new row it
    ''' removes nothing), and Backspace blanks the problem's description.
    ''' </summary>
    <Fact>
    Public Sub DeleteKeyNotAPeriodRemovesDeviceTypesAndProblems()
        Seed()
        Sql("INSERT INTO tblPCProblems_DeviceType (DeviceType) VALUES (N'Κάμερα')")
        Sql("INSERT INTO tblPCProblems_DeviceType (DeviceType) VALUES (N'Ηχεία')")
        Dim camera = Id("tblPCProblems_DeviceType", "tblPCProblems_DeviceTypeID", "DeviceType", "Κάμερα")
        Dim speakers = Id("tblPCProblems_DeviceType", "tblPCProblems_DeviceTypeID", "DeviceType", "Ηχεία")
        ' Any problems already tied to these two new ids are cleared, so the grid holds exactly
        ' the three inserted next.
        Sql("DELETE FROM tblPCProblems_ReportedProblem WHERE DeviceType IN (@p0, @p1)", camera, speakers)
        Sql("INSERT INTO tblPCProblems_ReportedProblem (DeviceType, ReportedProblem) VALUES (@p0, N'Θολή εικόνα')", camera)
        Sql("INSERT INTO tblPCProblems_ReportedProblem (DeviceType, ReportedProblem) VALUES (@p0, N'Βουίζει')", speakers)
        Sql("INSERT INTO tblPCProblems_ReportedProblem (DeviceType, ReportedProblem) VALUES (@p0, N'Δεν ακούγεται')", speakers)
        LogIn(AdminName, AdminGuid)
        ModalScripts.RunFromMain(Of Global.Melvirel.FrmFaultReport)("CmdFaultReport_Click",
            Sub(f)
                ModalScripts.ExpectForm(Of Global.Melvirel.frmFaultReport__ReportedProblem)(
                    Sub(d)
                        Const Column As String = "Περιγραφή Προβλήματος"
                        ' Before a device type is chosen the list is empty, and a key pressed on it, Save or deleting one does nothing.
                        Press(d.dgvReportedProblem, Keys.Delete)
                        Press(d.dgvReportedProblem, Keys.A, "a")
                        d.btnSave.PerformClick()
                        TestHost.Answers.Enqueue(DialogResult.Yes)
                        d.btnDeleteOne.PerformClick()
                        d.cbDeviceType.SelectedValue = speakers
                        SelectRow(d.dgvReportedProblem, Column, "Βουίζει")
                        ' Backspace with character 8 blanks the description. EndEdit commits the
                        ' empty text, which Texts then lists first.
                        Press(d.dgvReportedProblem, Keys.Back, ChrW(8))
                        d.dgvReportedProblem.EndEdit()
                        Assert.Equal({"", "Δεν ακούγεται"}, Texts(d.dgvReportedProblem, Column))
                        SelectRow(d.dgvReportedProblem, Column, "Δεν ακούγεται")
                        ' A typed period starts an edit. CancelEdit drops it, and the row and its
                        ' text must still be there.
                        Press(d.dgvReportedProblem, Keys.OemPeriod, ".")
                        d.dgvReportedProblem.CancelEdit()
                        Assert.Equal({"", "Δεν ακούγεται"}, Texts(d.dgvReportedProblem, Column))
                        SelectRow(d.dgvReportedProblem, Column, "Δεν ακούγεται")
                        ' Delete on a selected row removes it from the grid; Save then writes the
                        ' removal.
                        Press(d.dgvReportedProblem, Keys.Delete)
                        Assert.Equal({""}, Texts(d.dgvReportedProblem, Column))
                        d.btnSave.PerformClick()
                        d.Close()
                    End Sub)
                CallPrivate(f, "MainMenu_Settings_ReportedProblem_Click", Nothing, EventArgs.Empty)
                ModalScripts.ExpectForm(Of Global.Melvirel.frmFaultReport_AddDeviceType)(
                    Sub(d)
                        Const Column As String = "Τύπος Συσκευής"
                        SelectRow(d.dgvDeviceTypes, Column, "Κάμερα")
                        Press(d.dgvDeviceTypes, Keys.OemPeriod, ".")
                        d.dgvDeviceTypes.CancelEdit()
                        Assert.Contains("Κάμερα", Texts(d.dgvDeviceTypes, Column))
                        ' Delete on the empty new row removes nothing.
                        Dim before = Texts(d.dgvDeviceTypes, Column)
                        ' The new-row placeholder is made current and selected alone, so Delete is
                        ' sent to a row with no data.
                        d.dgvDeviceTypes.CurrentCell = d.dgvDeviceTypes.Rows(d.dgvDeviceTypes.NewRowIndex).Cells(Column)
                        d.dgvDeviceTypes.ClearSelection()
                        d.dgvDeviceTypes.Rows(d.dgvDeviceTypes.NewRowIndex).Selected = True
                        Press(d.dgvDeviceTypes, Keys.Delete)
                        Assert.Equal(before, Texts(d.dgvDeviceTypes, Column))
                        SelectRow(d.dgvDeviceTypes, Column, "Κάμερα")
                        ' Deleting the camera type in the grid leaves the speakers type in place.
                        Press(d.dgvDeviceTypes, Keys.Delete)
                        Assert.DoesNotContain("Κάμερα", Texts(d.dgvDeviceTypes, Column))
                        Assert.Contains("Ηχεία", Texts(d.dgvDeviceTypes, Column))
                        d.btnSave.PerformClick()
                        d.Close()
                    End Sub)
                CallPrivate(f, "MainMenu_Settings_DeviceType_Click", Nothing, EventArgs.Empty)
            End Sub)
        ' Only the blanked description is left for the speakers type. The camera type and its
        ' problem are gone from the tables, while the speakers type stays.
        Assert.Equal({""}, Sql("SELECT ReportedProblem FROM tblPCProblems_ReportedProblem WHERE DeviceType=@p0", speakers).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
        Assert.Equal(0, Sql("SELECT * FROM tblPCProblems_DeviceType WHERE tblPCProblems_DeviceTypeID=@p0", camera).Rows.Count)
        Assert.Equal(0, Sql("SELECT * FROM tblPCProblems_ReportedProblem WHERE DeviceType=@p0", camera).Rows.Count)
        Assert.Equal(1, Sql("SELECT * FROM tblPCProblems_DeviceType WHERE tblPCProblems_DeviceTypeID=@p0", speakers).Rows.Count)
    End Sub
End Class
