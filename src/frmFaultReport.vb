' Runs a Windows Forms screen for filing, viewing and printing equipment fault reports, with all
' data going through RunSqlAccessR queries and stored procedures. While _PCProblemsID stays at -1
' the form collects a new report, and BtnSave_Click sends it to SavePCProblem. Once an ID is set,
' Load makes the fields read-only and LoadProblem fills them, the solution grid and the summed
' repair time from LoadPCProblem and LoadPCSolution. Solutions are added or opened in a modal
' frmFaultReport_Solution, after which LoadStartScreen and then LoadProblem run again to refresh
' the screen. Printing builds a PrintDocument whose PrintPage handler pages through solutions
' using two shared counters: five rows fit on the first page and twelve on each later one.
Imports System.Drawing.Printing


Public Class FrmFaultReport
    ''' <summary>
    ''' String view of the Integer report ID held in _PCProblemsID. The getter and setter rely on VB
    ''' implicit conversion between String and Integer.
    ''' </summary>
    Public Property PCProblemsID As String
        Get
            Return _PCProblemsID
        End Get
        Set(value As String)
            _PCProblemsID = value
        End Set
    End Property
    ''' <summary>
    ''' Report ID that picks the form's mode. At -1 Load sets up a new report. Any other value makes
    ''' Load open that report read-only, with its solutions. The field is Public, so callers can set
    ''' it directly before showing the form.
    ''' </summary>
    Public _PCProblemsID As Integer = -1
    ''' <summary>
    ''' Report ID that PrintDocument2_PrintPage queries on every page. MainMenu_Print_One_Click
    ''' copies _PCProblemsID into it before printing starts.
    ''' </summary>
    Private PCProblemsIDToPrint As Integer
    ''' <summary>
    ''' Seeds the device-type and reported-problem lookup tables with a fixed list, seven types and
    ''' their problems. Load calls it only after emptying both tables.
    ''' </summary>
    Public Sub FillDeviceTypesAndProblems()
        Dim sqlCode As String
        Dim DeviceTypeID As Integer
        ' Each device-type insert must run before its problem insert. DeviceTypeID is handed to
        ' RunSqlAccessR here and is then used as the DeviceType foreign key in the following
        ' multi-row insert. The problem rows therefore depend on that call leaving the new type's
        ' ID in the variable.
        sqlCode = "INSERT INTO tblPCProblems_DeviceType (DeviceType) VALUES ('Ηλεκτρονικός Υπολογιστής')"
        RunSqlAccessR(sqlCode, DeviceTypeID, 0)
        ' One INSERT with a multi-row VALUES list adds all problems for the current type in a
        ' single round trip. The doubled quotes are VB escaping, so SQL receives plain double
        ' quotes inside the single-quoted literal.
        sqlCode = "INSERT INTO tblPCProblems_ReportedProblem (DeviceType, ReportedProblem) VALUES " &
                          "(" & DeviceTypeID & ", 'Πρόβλημα με λογισμικό - Κάποιο λογισμικό δεν λειτουργεί σωστά'), " &
                          "(" & DeviceTypeID & ", 'Πρόβλημα με λογισμικό - Χρειάζεται εγκατάσταση νέου λογισμικού'), " &
                          "(" & DeviceTypeID & ", 'Δεν ξεκινά'), " &
                          "(" & DeviceTypeID & ", 'Ξεκινά αλλά ""μαγκώνει""'), " &
                          "(" & DeviceTypeID & ", 'Ξεκινά αλλά δεν εμφανίζεται εικόνα στην οθόνη'), " &
                          "(" & DeviceTypeID & ", 'Πρόβλημα με πληκτρολόγιο'), " &
                          "(" & DeviceTypeID & ", 'Πρόβλημα με ποντίκι'), " &
                          "(" & DeviceTypeID & ", 'Πρόβλημα με οθόνη'), " &
                          "(" & DeviceTypeID & ", 'Πρόβλημα με καλώδια'), " &
                          "(" & DeviceTypeID & ", 'Άλλο πρόβλημα')"
        RunSqlAccessR(sqlCode, DeviceTypeID, 0)
        sqlCode = "INSERT INTO tblPCProblems_DeviceType (DeviceType) VALUES ('Εκτυπωτής')"
        RunSqlAccessR(sqlCode, DeviceTypeID, 0)
        sqlCode = "INSERT INTO tblPCProblems_ReportedProblem (DeviceType, ReportedProblem) VALUES " &
                          "(" & DeviceTypeID & ", 'Δεν ξεκινά'), " &
                          "(" & DeviceTypeID & ", 'Δεν Εκτυπώνει'), " &
                          "(" & DeviceTypeID & ", 'Τυπώνει αλλά η ποιότητα εκτύπωσης δεν είναι καλή'), " &
                          "(" & DeviceTypeID & ", 'Άλλο πρόβλημα')"
        RunSqlAccessR(sqlCode, DeviceTypeID, 0)
        sqlCode = "INSERT INTO tblPCProblems_DeviceType (DeviceType) VALUES ('Σαρωτής')"
        RunSqlAccessR(sqlCode, DeviceTypeID, 0)
        sqlCode = "INSERT INTO tblPCProblems_ReportedProblem (DeviceType, ReportedProblem) VALUES " &
                          "(" & DeviceTypeID & ", 'Δεν ξεκινά'), " &
                          "(" & DeviceTypeID & ", 'Δεν σαρώνει'), " &
                          "(" & DeviceTypeID & ", 'Δεν υπάρχει λογισμικό στον υπολογιστή για σάρωση'), " &
                          "(" & DeviceTypeID & ", 'Άλλο πρόβλημα')"
        RunSqlAccessR(sqlCode, DeviceTypeID, 0)
        sqlCode = "INSERT INTO tblPCProblems_DeviceType (DeviceType) VALUES ('Βιντεοπροβολέας')"
        RunSqlAccessR(sqlCode, DeviceTypeID, 0)
        sqlCode = "INSERT INTO tblPCProblems_ReportedProblem (DeviceType, ReportedProblem) VALUES " &
                        "(" & DeviceTypeID & ", 'Δεν ξεκινά'), " &
                        "(" & DeviceTypeID & ", 'Δεν υπάρχει επικοινωνία με τον υπολογιστή'), " &
                        "(" & DeviceTypeID & ", 'Η ποιότητα της εικόνας δεν είναι καλή'), " &
                        "(" & DeviceTypeID & ", 'Άλλο πρόβλημα')"
        RunSqlAccessR(sqlCode, DeviceTypeID, 0)
        sqlCode = "INSERT INTO tblPCProblems_DeviceType (DeviceType) VALUES ('Διαδρατικός Πίνακας')"
        RunSqlAccessR(sqlCode, DeviceTypeID, 0)
        sqlCode = "INSERT INTO tblPCProblems_ReportedProblem (DeviceType, ReportedProblem) VALUES " &
                        "(" & DeviceTypeID & ", 'Δεν ξεκινά'), " &
                        "(" & DeviceTypeID & ", 'Δεν υπάρχει επικοινωνία με τον υπολογιστή'), " &
                        "(" & DeviceTypeID & ", 'Δεν αναγνωρίζει την αφή'), " &
                        "(" & DeviceTypeID & ", 'Αναγνωρίζει την αφή αλλά σε λάθος σημείο'), " &
                        "(" & DeviceTypeID & ", 'Άλλο πρόβλημα')"
        RunSqlAccessR(sqlCode, DeviceTypeID, 0)
        sqlCode = "INSERT INTO tblPCProblems_DeviceType (DeviceType) VALUES ('Δίκτυο')"
        RunSqlAccessR(sqlCode, DeviceTypeID, 0)
        sqlCode = "INSERT INTO tblPCProblems_ReportedProblem (DeviceType, ReportedProblem) VALUES " &
                        "(" & DeviceTypeID & ", 'Δεν υπάρχει πρόσβαση στο διαδίκτυο'), " &
                        "(" & DeviceTypeID & ", 'Υπάρχει πρόσβαση στο διαδίκτυο αλλά είναι πολύ αργό'), " &
                        "(" & DeviceTypeID & ", 'Δεν υπάρχει επικοινωνία με άλλους υπολογιστές'), " &
                        "(" & DeviceTypeID & ", 'Άλλο πρόβλημα')"
        RunSqlAccessR(sqlCode, DeviceTypeID, 0)
        sqlCode = "INSERT INTO tblPCProblems_DeviceType (DeviceType) VALUES ('Άλλη Συσκευή / Αίτημα')"
        RunSqlAccessR(sqlCode, DeviceTypeID, 0)
        sqlCode = "INSERT INTO tblPCProblems_ReportedProblem (DeviceType, ReportedProblem) VALUES " &
                        "(" & DeviceTypeID & ", 'Άλλο Πρόβλημα / Αίτημα')"
        RunSqlAccessR(sqlCode, DeviceTypeID, 0)
    End Sub

    ''' <summary>
    ''' Picks the form's mode from _PCProblemsID and the user's privileges. It also makes sure the
    ''' lookup tables hold data before any combo box is bound.
    ''' </summary>
    Private Sub FrmFaultReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sql As String
        Dim dt As DataTable
        Dim rc As Integer
        sql = "SELECT tblPCProblems_DeviceTypeID FROM tblPCProblems_DeviceType"
        ' An empty device-type table triggers a full reseed. Both lookup tables are cleared so
        ' that no old problem row keeps pointing at a type ID that is about to be reused.
        dt = RunSqlAccessR(sql, -10, 0)
        If dt.Rows.Count = 0 Then
            sql = "DELETE FROM tblPCProblems_DeviceType"
            RunSqlAccessR(sql, -10, 0)
            ' In SQL Server, RESEED 0 on a table that has had rows makes the next identity value
            ' 1. The fresh types and problems are therefore numbered from 1 again.
            sql = "DBCC CHECKIDENT(tblPCProblems_DeviceType, RESEED, 0);"    'reset identity seed back to "0"
            RunSqlAccessR(sql, -10, 0)
            sql = "DELETE FROM tblPCProblems_ReportedProblem"
            RunSqlAccessR(sql, -10, 0)
            sql = "DBCC CHECKIDENT(tblPCProblems_ReportedProblem, RESEED, 0);"    'reset identity seed back to "0"
            RunSqlAccessR(sql, -10, 0)
            FillDeviceTypesAndProblems()
        End If
        ' A return of 0 from UserPrivilages is treated as the fully privileged case, per the
        ' comment in the branch below. Any other value hides the delete-all and add-solution
        ' buttons.
        rc = UserPrivilages()
        If rc <> 0 Then
            btnDeleteAll.Visible = False
            btnAddSolution.Visible = False
        End If
        If (_PCProblemsID = -1) Then
            'Is for adding a report, is not printing or changing a report
            If rc <> 0 Then
                MainMenu_Settings.Visible = False
            End If
            LoadStartScreen()
            btnAddSolution.Visible = False
        Else
            MainMenu_MyReports.Visible = False
            MainMenu_Print.Visible = True
            btnDeleteAll.Visible = False
            ' The LINQ query below reads tblExtraDuties_, so it must be refreshed first.
            CopyTabletblExtraDuties_()
            ' True when the current teacher holds any duty of type 8.
            ' CbRoomCodeName_SelectedIndexChanged uses the same type (with dtApproved=1) to find a
            ' room's responsible teacher. Such a teacher gets the same editing rights as a
            ' privileged user.
            Dim bo As Boolean = (From ted In tblExtraDuties_ Where ted("dtTeacherName") = TeacherName And ted("dtType") = 8
                           Select ted
                           ).Count > 0
            If rc = 0 Or bo = True Then
                'Admin, windows admin or Supervisor of maintenance
                dgvSolution.Visible = True
                Label13.Visible = True
                Label14.Visible = True
                Label12.Visible = True
                lblTimeNeeded.Visible = True
                txtMarkedAsFinishedComments.Visible = True
                chkMarkedAsFinished.Visible = True
            Else
                dgvSolution.Visible = True
                dgvSolution.ReadOnly = True
                Label13.Visible = True
                Label14.Visible = True
                Label12.Visible = True
                lblTimeNeeded.Visible = True
                txtMarkedAsFinishedComments.Visible = True
                txtMarkedAsFinishedComments.ReadOnly = True
                chkMarkedAsFinished.Visible = False
            End If
            ' Me.Controls holds only the form's direct children, so text boxes nested inside
            ' containers keep their own ReadOnly state.
            For Each currentControl As Control In Me.Controls
                If TypeOf (currentControl) Is TextBox Then
                    DirectCast(currentControl, TextBox).ReadOnly = True
                End If
            Next
            btnSave.Visible = False
            MainMenu_Settings.Visible = False
            btnExit.Enabled = True
            ' LoadStartScreen must run first, because it binds the combo boxes that LoadProblem
            ' then sets by SelectedValue.
            LoadStartScreen()
            LoadProblem()
        End If
    End Sub
    ''' <summary>
    ''' Fills the header labels and binds the room and device-type combo boxes. It runs both for new
    ''' reports and before every LoadProblem refresh, so each call rebinds the lists and clears
    ''' their selection.
    ''' </summary>
    Private Sub LoadStartScreen()
        Dim sql As String
        Dim dt As DataTable
        lblTeacherName.Text = TeacherName
        ' The specialty label is looked up by the xGUID stored in the application settings. If no
        ' user row matches, the label keeps its designer text.
        sql = "SELECT userSpecialty FROM tblUsers WHERE xGUID ='" & My.Settings.xGUID & "'"
        dt = RunSqlAccessR(sql, -10, 0)
        If dt.Rows.Count > 0 Then lblSpecialty.Text = dt.Rows(0).Item("userSpecialty")
        ' UNION removes duplicates, so a room code listed both in the timetable and in
        ' tblExtraRooms appears only once. Blank timetable rooms are excluded.
        sql = "SELECT DISTINCT(Room) FROM TimeTable WHERE Room<>'' UNION SELECT RoomCode AS Room FROM tblExtraRooms ORDER BY Room"
        dt = RunSqlAccessR(sql, -10, 0)
        If dt.Rows.Count > 0 Then
            ' The handler is detached while binding. Setting DataSource and resetting
            ' SelectedIndex would otherwise run the room lookup and overwrite the
            ' responsible-teacher and room-name fields.
            RemoveHandler cbRoomCodeName.SelectedIndexChanged, AddressOf CbRoomCodeName_SelectedIndexChanged
            cbRoomCodeName.DataSource = dt
            cbRoomCodeName.DisplayMember = "Room"
            cbRoomCodeName.SelectedIndex = -1
            AddHandler cbRoomCodeName.SelectedIndexChanged, AddressOf CbRoomCodeName_SelectedIndexChanged
        End If
        ' The CASE sorts the one named device type as ' 1'. A leading space sorts before names
        ' that start with a letter, so that type is listed first and the rest follow
        ' alphabetically.
        sql = "SELECT tblPCProblems_DeviceTypeID, DeviceType FROM tblPCProblems_DeviceType ORDER BY CASE WHEN DeviceType = 'Άλλη Συσκευή / Αίτημα' THEN ' 1' ELSE DeviceType END ASC"
        dt = RunSqlAccessR(sql, -10, 0)
        If dt.Rows.Count > 0 Then
            RemoveHandler cbDeviceType.SelectedIndexChanged, AddressOf CbDeviceType_SelectedIndexChanged
            cbDeviceType.DataSource = dt
            cbDeviceType.DisplayMember = "DeviceType"
            cbDeviceType.ValueMember = "tblPCProblems_DeviceTypeID"
            ' Index -1 leaves the list blank, so BtnSave_Click sees Nothing as SelectedValue and
            ' reports a missing device type until the user picks one.
            cbDeviceType.SelectedIndex = -1
            AddHandler cbDeviceType.SelectedIndexChanged, AddressOf CbDeviceType_SelectedIndexChanged
        End If
        ' The report date comes from the database server's clock rather than the local PC's, here
        ' and in BtnSave_Click.
        lblReportDate.Text = GetDateTimeFromSQLServer.ToString("dddd, dd/MM/yyyy")
    End Sub


    'Opens a report
    Private Sub LoadProblem()
        Dim sql As String
        Dim dt, dtSolution As DataTable
        sql = "EXECUTE LoadPCProblem N'" & My.Settings.xGUID & "', " & _PCProblemsID
        dt = RunSqlAccessR(sql, -10, 0)
        lblTeacherName.Text = dt.Rows(0).Item("Καθηγητής")
        lblSpecialty.Text = dt.Rows(0).Item("Ειδικότητα")
        ' The room name is filled before the room code on purpose. Setting cbRoomCodeName.Text can
        ' fire its SelectedIndexChanged handler, and that handler looks up the room name only when
        ' this text box is empty.
        txtRoomFullName.Text = dt.Rows(0).Item("Αίθουσα")
        cbRoomCodeName.Text = dt.Rows(0).Item("Κωδ. Αίθουσας")
        ' Setting the device type fires CbDeviceType_SelectedIndexChanged, which binds the problem
        ' list for that type. That must happen before the next line can select the stored problem
        ' by its ID.
        cbDeviceType.SelectedValue = dt.Rows(0).Item("Τύπος Συσκευής")
        cbReportedProblem.SelectedValue = dt.Rows(0).Item("Πρόβλημα")
        txtDeviceNameAsReported.Text = dt.Rows(0).Item("Όνομα Συσκευής")
        lblReportDate.Text = dt.Rows(0).Item("Ημ. Αναφοράς")
        If dt.Rows(0).Item("Παραλήφθηκε") Then lblSeenDate.Text = dt.Rows(0).Item("Ημ. Παραλαβής")
        txtReportedProblemDescription.Text = dt.Rows(0).Item("Περιγραφή Προβλήματος")
        ' Runs after the room code is set, so the stored responsible teacher replaces whatever the
        ' room handler may have written.
        lblResponsibleTeacherName.Text = dt.Rows(0).Item("Υπεύθυνος Καθηγητής")

        If dt.Rows(0).Item("Σχόλια") <> "" Then txtMarkedAsFinishedComments.Text = dt.Rows(0).Item("Σχόλια")
        ' Detaching the handler lets the stored state be shown without prompting, saving, or
        ' changing the completion date.
        RemoveHandler chkMarkedAsFinished.CheckedChanged, AddressOf ChkMarkedAsFinished_CheckedChanged
        chkMarkedAsFinished.Checked = dt.Rows(0).Item("Ολοκληρώθηκε")
        AddHandler chkMarkedAsFinished.CheckedChanged, AddressOf ChkMarkedAsFinished_CheckedChanged

        SolutionSolved()

        ' Each top-level combo box is hidden behind a read-only text box named "txt" plus the
        ' combo's name, placed at the same bounds. On a later reload (after a solution dialog),
        ' the existing box is found by that name and only its text is updated, so no duplicates
        ' are added.
        For Each currentControl As Control In Me.Controls
            If TypeOf (currentControl) Is ComboBox Then
                If Me.Controls.ContainsKey("txt" + currentControl.Name) Then
                    Me.Controls("txt" + currentControl.Name).Text = currentControl.Text
                    Continue For
                End If
                Dim txtNew As New TextBox
                With txtNew
                    .Name = "txt" + currentControl.Name
                    .Text = currentControl.Text
                    .Location = New Point(currentControl.Left, currentControl.Top)
                    .Size = New Size(currentControl.Width, currentControl.Height)
                    .ReadOnly = True
                End With
                Me.Controls.Add(txtNew)
                DirectCast(currentControl, ComboBox).Visible = False
            End If
        Next

        ' LoadPCSolution is called with -1 and the rows are then filtered on the client by C_ID,
        ' the report ID.
        sql = "EXECUTE LoadPCSolution N'" & My.Settings.xGUID & "', " & -1
        dt = RunSqlAccessR(sql, -10, 0)
        dtSolution = Nothing
        Try
            ' CopyToDataTable throws when Select finds no rows. The empty catch then leaves
            ' dtSolution as Nothing, the grid gets no data source, and the column setup and time
            ' total below are skipped.
            dtSolution = dt.Select("C_ID=" & _PCProblemsID).CopyToDataTable()
        Catch ex As Exception
        End Try
        dgvSolution.DataSource = dtSolution
        If Not IsNothing(dgvSolution.DataSource) Then
            dgvSolution.Columns("ID").Visible = False
            dgvSolution.Columns("C_ID").Visible = False
            dgvSolution.Columns("Τύπος Συσκευής").Visible = False
            dgvSolution.Columns("Πρόβλημα").Visible = False
            Dim hours As Integer = 0
            Dim minutes As Integer = 0
            Dim seconds As Integer = 0
            ' Adds up every "h:m:s" repair time and carries overflow after each row. Example:
            ' 01:50:40 plus 00:20:30 gives 2 h 70 m 70 s, which becomes 2 h 71 m 10 s and then 2 h
            ' 11 m 10 s. Values that do not split into three parts, such as an empty cell, are
            ' skipped.
            For Each dgr As DataGridViewRow In dgvSolution.Rows
                Dim parts() As String = Split(Convert.ToString(dgr.Cells("Χρόνος Λύσης").Value), ":")
                If parts.Length = 3 Then
                    hours = hours + parts(0)
                    minutes = minutes + parts(1)
                    seconds = seconds + parts(2)
                    minutes += seconds \ 60
                    seconds = seconds Mod 60
                    hours += minutes \ 60
                    minutes = minutes Mod 60
                End If
            Next
            ' Each unit below 10 gets a leading "0" prepended, so 2 h 11 m 5 s shows as
            ' "02:11:05". Hours of 100 or more are printed in full.
            If hours < 10 Then
                lblTimeNeeded.Text = 0 & hours
            Else
                lblTimeNeeded.Text = hours
            End If
            If minutes < 10 Then
                lblTimeNeeded.Text &= ":" & 0 & minutes
            Else
                lblTimeNeeded.Text &= ":" & minutes
            End If
            If seconds < 10 Then
                lblTimeNeeded.Text &= ":" & 0 & seconds
            Else
                lblTimeNeeded.Text &= ":" & seconds
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the device-type editor modally and disposes it when it closes. The lists on this form
    ''' are not reloaded here.
    ''' </summary>
    Private Sub MainMenu_Settings_DeviceType_Click(sender As Object, e As EventArgs) Handles MainMenu_Settings_DeviceType.Click
        Dim frmFaultReport_AddDeviceType As New frmFaultReport_AddDeviceType
        frmFaultReport_AddDeviceType.ShowDialog()
        frmFaultReport_AddDeviceType.Dispose()
    End Sub

    Private Sub MainMenu_Settings_ReportedProblem_Click(sender As Object, e As EventArgs) Handles MainMenu_Settings_ReportedProblem.Click
        Dim frmFaultReport__ReportedProblem As New frmFaultReport__ReportedProblem
        frmFaultReport__ReportedProblem.ShowDialog()
        frmFaultReport__ReportedProblem.Dispose()
    End Sub

    ''' <summary>
    ''' Rebinds the problem list to the problems of the selected device type and selects the first
    ''' one. If the type has no problems, cbReportedProblem keeps its previous list and selection.
    ''' </summary>
    Private Sub CbDeviceType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbDeviceType.SelectedIndexChanged
        Dim sql As String
        Dim dt As DataTable
        Dim DeviceTypeID As Integer = -1
        DeviceTypeID = cbDeviceType.SelectedValue
        ' Two named entries are sorted first, as ' 1' and ' 2', by the same leading-space trick
        ' used for device types. All other problems follow alphabetically.
        sql = "SELECT tblPCProblems_ReportedProblemID AS ID, ReportedProblem AS [Περιγραφή Προβλήματος] FROM tblPCProblems_ReportedProblem WHERE DeviceType = " & DeviceTypeID & " ORDER BY CASE WHEN ReportedProblem = 'Άλλο πρόβλημα' THEN ' 1' WHEN ReportedProblem = 'Άλλο Πρόβλημα / Αίτημα' THEN ' 2' ELSE ReportedProblem END ASC"
        dt = RunSqlAccessR(sql, -10, 0)
        If dt.Rows.Count > 0 Then
            cbReportedProblem.DataSource = dt
            cbReportedProblem.DisplayMember = "Περιγραφή Προβλήματος"
            cbReportedProblem.ValueMember = "ID"
            cbReportedProblem.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' When a room is chosen, shows its responsible teacher and, if the room-name box is still
    ''' empty, fills in the room's full name.
    ''' </summary>
    Private Sub CbRoomCodeName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbRoomCodeName.SelectedIndexChanged
        Dim sql As String
        Dim dt As DataTable
        ' The first approved type-8 duty whose dtClass equals the room code names the responsible
        ' teacher. Doubling single quotes keeps codes that contain an apostrophe valid inside the
        ' SQL literal.
        sql = "SELECT dtTeacherName FROM tblExtraDuties WHERE dtType=8 AND dtApproved=1 AND dtClass='" & Replace(cbRoomCodeName.Text, "'", "''") & "'"
        dt = RunSqlAccessR(sql, -10, 0)
        If dt.Rows.Count > 0 Then
            lblResponsibleTeacherName.Text = dt.Rows(0).Item("dtTeacherName")
        Else
            lblResponsibleTeacherName.Text = "Δεν έχει οριστεί υπεύθυνος"
        End If
        ' The full name is filled only while the box is empty, and only when exactly one
        ' tblExtraRooms row matches. After that, picking another room leaves the typed or
        ' looked-up name in place.
        If txtRoomFullName.Text = "" Then
            ' Find the name of the room from the code name
            sql = "SELECT RoomName FROM tblExtraRooms WHERE RoomCode ='" & Replace(cbRoomCodeName.Text, "'", "''") & "'"
            dt = RunSqlAccessR(sql, -10, 0)
            If dt.Rows.Count = 1 Then txtRoomFullName.Text = dt.Rows(0).Item("RoomName")
        End If
    End Sub

    ''' <summary>
    ''' Validates the new report, sends it to SavePCProblem, and closes the form. A report is always
    ''' saved as unfinished, with its seen date equal to its report date.
    ''' </summary>
    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim sql As String
        Dim TeacherName, Specialty, FullRoomName, CodeName As String,
             DeviceType, ReportedProblem As Integer, DeviceNameAsReported, ReportDate, SeenDate,
            ReportedProblemDescription, ResponsibleTeacherName, MarkedAsFinishedTeacherName As String, MarkedAsFinished As Boolean,
            MarkedAsFinishedComments As String, MarkedAsFinishedDate As String, CreatedUser, CreatedDate As String
        Me.Cursor = Cursors.WaitCursor
        TeacherName = Replace(lblTeacherName.Text, "'", "''")                                               'Username
        Specialty = Replace(lblSpecialty.Text, "'", "''")
        ' Free-text fields the user types have single quotes removed, while the label and code
        ' values have them doubled. Either way the values fit inside the N'...' literals of the
        ' EXEC string.
        FullRoomName = Replace(txtRoomFullName.Text, "'", "")
        CodeName = Replace(cbRoomCodeName.Text, "'", "''")
        ' An empty selection becomes -1, which the checks below treat as a missing field.
        DeviceType = If(IsNothing(cbDeviceType.SelectedValue), -1, cbDeviceType.SelectedValue)
        DeviceNameAsReported = Replace(txtDeviceNameAsReported.Text, "'", "")
        ReportDate = GetDateTimeFromSQLServer.ToString("yyyy/MM/dd HH:mm:ss")
        SeenDate = ReportDate
        ReportedProblem = If(IsNothing(cbReportedProblem.SelectedValue), -1, cbReportedProblem.SelectedValue)
        ReportedProblemDescription = Replace(txtReportedProblemDescription.Text, "'", "")
        ResponsibleTeacherName = Replace(lblResponsibleTeacherName.Text, "'", "''")
        MarkedAsFinished = False
        MarkedAsFinishedTeacherName = ""
        MarkedAsFinishedComments = ""
        MarkedAsFinishedDate = ""
        CreatedUser = ReportDate
        Me.Cursor = Cursors.Default
        ' Checks run in this order: room code, then device type, then problem. Only the first
        ' failing check shows a message, and nothing is saved until all three pass.
        If Trim(CodeName) = "" Then
            MsgBox("Το πεδίο 'Αρ. Αίθουσας' πρέπει να είναι συμπληρωμένο." & vbNewLine & "Παρακαλώ διορθώστε και δοκιμάστε ξανά." & vbNewLine & "Η αποθήκευση δεν μπορεί να συνεχίσει.", vbInformation, "Αδύνατη αποθήκευση")
        ElseIf DeviceType = -1 Then
            MsgBox("Το πεδίο 'Τύπος Συσκευής/Προβλήματος:' πρέπει να είναι συμπληρωμένο." & vbNewLine & "Παρακαλώ διορθώστε και δοκιμάστε ξανά." & vbNewLine & "Η αποθήκευση δεν μπορεί να συνεχίσει.", vbInformation, "Αδύνατη αποθήκευση")
        ElseIf ReportedProblem = -1 Then
            MsgBox("Το πεδίο 'Πρόβλημα:' πρέπει να είναι συμπληρωμένο." & vbNewLine & "Παρακαλώ διορθώστε και δοκιμάστε ξανά." & vbNewLine & "Η αποθήκευση δεν μπορεί να συνεχίσει.", vbInformation, "Αδύνατη αποθήκευση")
        Else
            Me.Cursor = Cursors.WaitCursor
            ' The values are passed by position, so their order has to match the parameter list of
            ' SavePCProblem exactly.
            sql = "EXEC SavePCProblem N'" & My.Settings.xGUID & "', N'" & TeacherName & "', N'" & Specialty & "', N'" & FullRoomName & "', N'" & CodeName & "', " &
                DeviceType & ", N'" & DeviceNameAsReported & "', N'" & ReportDate & "', N'" & SeenDate & "', " & ReportedProblem & ", N'" &
                ReportedProblemDescription & "', N'" & ResponsibleTeacherName & "', " & If(MarkedAsFinished = True, 1, 0) & ", N'" &
                MarkedAsFinishedTeacherName & "', " & If(MarkedAsFinished = True, 1, 0) & ", N'" & MarkedAsFinishedTeacherName & "', N'" & MarkedAsFinishedComments & "', N'" & MarkedAsFinishedDate & "'"
            RunSqlAccessR(sql, -10, 0)
            MsgBox("Η αναφορά αποθηκεύτηκε με επιτυχία.", vbInformation, "Αποθήκευση")
            Me.Cursor = Cursors.Default
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' After a Yes confirmation, deletes every report and every solution and reseeds both
    ''' identities. The device-type and problem lookup tables are kept.
    ''' </summary>
    Private Sub BtnDeleteAll_Click(sender As Object, e As EventArgs) Handles btnDeleteAll.Click
        Dim sql As String
        Dim msgResult As MsgBoxResult
        msgResult = MsgBox("Σίγουρα θέλετε να διαγράψετε όλες τις αναφορές που έχουν γίνει μέχρι τώρα;" & vbNewLine &
                           "Αν διαγραφούν οι αναφορές δεν μπορούν να ανακτηθούν.", vbYesNo + vbCritical, "Διαγραφή όλων")
        If msgResult = vbYes Then
            sql = "DELETE FROM tblPCProblems"
            RunSqlAccessR(sql, -10, 0)
            sql = "DBCC CHECKIDENT(tblPCProblems, RESEED, 0);"    'reset identity seed back to "0"
            RunSqlAccessR(sql, -10, 0)
            sql = "DELETE FROM tblPCProblems_Solution"
            RunSqlAccessR(sql, -10, 0)
            sql = "DBCC CHECKIDENT(tblPCProblems_Solution, RESEED, 0);"    'reset identity seed back to "0"
            RunSqlAccessR(sql, -10, 0)
            MsgBox("Οι αναφορές έχουν διαγραφεί με επιτυχία.", vbInformation, "Διαγραφή όλων")
        Else
            MsgBox("Η διαγραφή ακυρώθηκε.", vbInformation, "Διαγραφή όλων")
        End If
    End Sub

    Private Sub BtnAddSolution_Click(sender As Object, e As EventArgs) Handles btnAddSolution.Click
        AddNewSolution()
    End Sub

    ''' <summary>
    ''' Decides whether a grid click adds a solution or opens one. It adds when the grid is editable
    ''' and the current row is the new-row placeholder or the grid is empty, or when there are no
    ''' rows and no current row. Any other click goes to OpenSolution, which makes its own checks.
    ''' </summary>
    Private Sub DgvSolution_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSolution.CellClick
        If (Not dgvSolution.ReadOnly And (Not IsNothing(dgvSolution.CurrentRow) AndAlso (dgvSolution.Rows.Count = 0 OrElse dgvSolution.CurrentRow.IsNewRow))) Or (IsNothing(dgvSolution.CurrentRow) And dgvSolution.Rows.Count = 0) Then
            AddNewSolution()
        Else
            OpenSolution()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing once the report is marked finished. Otherwise it opens the solution dialog
    ''' bound to this report. Afterwards it reruns LoadStartScreen then LoadProblem, which refreshes
    ''' the grid and the total time and restores the combo overlays.
    ''' </summary>
    Private Sub AddNewSolution()
        If chkMarkedAsFinished.Checked = False Then
            Dim frmFaultReport_Solution As New frmFaultReport_Solution
            frmFaultReport_Solution._PCProblems_ReportedProblemID = _PCProblemsID
            frmFaultReport_Solution.ShowDialog()
            frmFaultReport_Solution.Dispose()
            LoadStartScreen()
            LoadProblem()
        End If
    End Sub

    Private Sub OpenSolution()
        ' No dialog opens on the placeholder row of a read-only grid or when no row is current.
        ' The hidden ID column supplies the solution to edit.
        If Not IsNothing(dgvSolution.CurrentRow) AndAlso Not (dgvSolution.ReadOnly And dgvSolution.CurrentRow.IsNewRow) Then
            Dim frmFaultReport_Solution As New frmFaultReport_Solution
            frmFaultReport_Solution._PCProblems_ReportedProblemID = _PCProblemsID
            frmFaultReport_Solution._PCProblems_SolutionID = dgvSolution.CurrentRow.Cells("ID").Value
            frmFaultReport_Solution.ShowDialog()
            frmFaultReport_Solution.Dispose()
            LoadStartScreen()
            LoadProblem()
        End If
    End Sub

    ''' <summary>
    ''' A grid with no rows has no cells to receive CellClick, so a plain click is forwarded there.
    ''' CellClick never reads its event argument, so passing Nothing works.
    ''' </summary>
    Private Sub DgvSolution_Click(sender As Object, e As EventArgs) Handles dgvSolution.Click
        If dgvSolution.Rows.Count = 0 Then
            DgvSolution_CellClick(sender, Nothing)
        End If
    End Sub


    Private Sub MainMenu_MyReports_OpenPrintReport_Click(sender As Object, e As EventArgs) Handles MainMenu_MyReports_OpenPrintReport.Click
        Dim frmFaultReport_OpenPrint As New frmFaultReport_OpenPrint
        frmFaultReport_OpenPrint.ShowDialog()
        frmFaultReport_OpenPrint.Dispose()
    End Sub

    ''' <summary>
    ''' The grid is made visible only when an existing report is opened, so viewing a report always
    ''' maximizes the form.
    ''' </summary>
    Private Sub DgvSolution_VisibleChanged(sender As Object, e As EventArgs) Handles dgvSolution.VisibleChanged
        If dgvSolution.Visible = True Then WindowState = FormWindowState.Maximized
    End Sub


    ''' <summary>
    ''' Saves the finished state when the box is ticked. When it is unticked, it asks for
    ''' confirmation and either saves the reopened state or restores the tick. The comments text
    ''' box's TextChanged handler is detached throughout, so these programmatic text changes do not
    ''' show the save-comments link.
    ''' </summary>
    Private Sub ChkMarkedAsFinished_CheckedChanged(sender As Object, e As EventArgs) Handles chkMarkedAsFinished.CheckedChanged
        RemoveHandler txtMarkedAsFinishedComments.TextChanged, AddressOf TxtMarkedAsFinishedComments_TextChanged
        If chkMarkedAsFinished.Checked = True Then
            ' The box's own caption becomes the starting completion comment, and the comments
            ' become editable so the user can extend them.
            txtMarkedAsFinishedComments.Text = chkMarkedAsFinished.Text
            txtMarkedAsFinishedComments.ReadOnly = False
            SaveFinished()
        Else
            ' Unticking saves a new MarkedAsFinishedDate through SaveFinished, which is why the
            ' user is asked first.
            If MsgBox("ΠΡΟΣΟΧΗ" & vbNewLine &
                      "Απενεργοποιόντας την επιλογή αυτή, αλλάζει η ημερομηνία επίλυσης του προβλήματος." & vbNewLine &
                      "Σίγουρα θέλετε να απενεργοποιήσετε την επιλογή;", vbYesNo + vbCritical, "ΠΡΟΣΟΧΗ") = vbYes Then
                txtMarkedAsFinishedComments.Text = "Οι ενέργειες για την επίλυση του προβλήματος συνεχίζονται"
                txtMarkedAsFinishedComments.ReadOnly = True
                SaveFinished()
            Else
                ' On No, the tick is restored with the handler detached, so this method does not
                ' run again and nothing is saved.
                RemoveHandler chkMarkedAsFinished.CheckedChanged, AddressOf ChkMarkedAsFinished_CheckedChanged
                chkMarkedAsFinished.Checked = True
                AddHandler chkMarkedAsFinished.CheckedChanged, AddressOf ChkMarkedAsFinished_CheckedChanged
            End If
        End If
        SolutionSolved()
        AddHandler txtMarkedAsFinishedComments.TextChanged, AddressOf TxtMarkedAsFinishedComments_TextChanged
    End Sub


    ''' <summary>
    ''' Writes the checkbox state, the current TeacherName, the comment text and the server time
    ''' onto the report row. It runs both when the finished state changes and when comments are
    ''' saved through the link. Each call therefore replaces the stored teacher and date.
    ''' </summary>
    Private Sub SaveFinished()
        Dim sql As String
        Dim MarkedAsFinished As Integer
        Dim MarkedAsFinishedTeacher As String
        Dim MarkedAsFinishedComments As String
        Dim MarkedAsFinishedDate As String

        MarkedAsFinished = If(chkMarkedAsFinished.Checked, 1, 0)
        MarkedAsFinishedTeacher = TeacherName
        MarkedAsFinishedComments = Replace(txtMarkedAsFinishedComments.Text, "'", "''")
        MarkedAsFinishedDate = GetDateTimeFromSQLServer.ToString("yyyy/MM/dd HH:mm:ss")
        sql = "UPDATE tblPCProblems SET MarkedAsFinished=" & MarkedAsFinished & ", " &
              "MarkedAsFinishedTeacherName='" & Replace(TeacherName, "'", "''") & "', " &
              "MarkedAsFinishedComments='" & MarkedAsFinishedComments & "', " &
              "MarkedAsFinishedDate='" & MarkedAsFinishedDate & "' " &
              "WHERE PCProblemsID=" & _PCProblemsID
        RunSqlAccessR(sql, -10, 0)
    End Sub

    ''' <summary>
    ''' Any user edit to the completion comments reveals the link that saves them.
    ''' </summary>
    Private Sub TxtMarkedAsFinishedComments_TextChanged(sender As Object, e As EventArgs) Handles txtMarkedAsFinishedComments.TextChanged
        llblSaveComments.Visible = True
    End Sub

    ''' <summary>
    ''' Saves the comments with the current finished state and hides the link until the text changes
    ''' again.
    ''' </summary>
    Private Sub LlblSaveComments_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblSaveComments.LinkClicked
        SaveFinished()
        llblSaveComments.Visible = False
    End Sub

    ''' <summary>
    ''' Keeps the add controls in step with the finished state. A finished report accepts no new
    ''' solutions from either the button or the grid's new row, and AddNewSolution also checks the
    ''' box itself.
    ''' </summary>
    Private Sub SolutionSolved()
        If chkMarkedAsFinished.Checked = True Then
            btnAddSolution.Enabled = False
            dgvSolution.AllowUserToAddRows = False
            llblSaveComments.Visible = False
        Else
            btnAddSolution.Enabled = True
            dgvSolution.AllowUserToAddRows = True
        End If
    End Sub

    ''' <summary>
    ''' Sets up printing of the open report: solution numbering starts at 1, and up to 5 solutions
    ''' fit on the first page.
    ''' </summary>
    Private Sub MainMenu_Print_One_Click(sender As Object, e As EventArgs) Handles MainMenu_Print_One.Click
        PCProblemsIDToPrint = _PCProblemsID
        sqlResult_Solution_Count = 1
        max_sqlResult_Solution_Count = 5
        PrintProblem()
    End Sub

    ''' <summary>
    ''' Prints the selected report on A4 when the printer offers that size, with fixed margins. If
    ''' the print dialog is not confirmed, the same document is shown in a preview window instead.
    ''' </summary>
    Public Sub PrintProblem()
        Dim pd As New PrintDocument
        AddHandler pd.PrintPage, New PrintPageEventHandler(AddressOf PrintDocument2_PrintPage)
        ' The counters are reset at the start of every print job. A preview and a later print (or
        ' repeated preview renders) therefore each start again from the first solution.
        AddHandler pd.BeginPrint, Sub(s As Object, ev As PrintEventArgs)
                                      sqlResult_Solution_Count = 1
                                      max_sqlResult_Solution_Count = 5
                                  End Sub
        Dim printOK As New PrintDialog
        ' Keeps the printer's default paper size when no A4 entry is found.
        For i As Integer = 0 To pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If pd.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = PaperKind.A4 Then
                pd.DefaultPageSettings.PaperSize = pd.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next
        ' PrintDocument margins are in hundredths of an inch, so 54 is 0.54 in at the sides and 50
        ' is 0.5 in at the top and bottom.
        pd.DefaultPageSettings.Margins.Left = 54
        pd.DefaultPageSettings.Margins.Right = 54
        pd.DefaultPageSettings.Margins.Top = 50
        pd.DefaultPageSettings.Margins.Bottom = 50
        printOK.Document = pd
        Dim res As Windows.Forms.DialogResult = printOK.ShowDialog
        If res = DialogResult.OK Then
            pd.Print()
        Else
            Dim previewDial As New PrintPreviewDialog
            previewDial.Document = pd
            previewDial.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' 1-based number of the next solution row to draw. It is shared across PrintPage calls, and a
    ''' value of 1 marks the first page.
    ''' </summary>
    Dim sqlResult_Solution_Count As Integer
    ''' <summary>
    ''' Highest solution number allowed on the current page: 5 on page one, then 12 more for each
    ''' following page.
    ''' </summary>
    Dim max_sqlResult_Solution_Count As Integer
    ''' <summary>
    ''' Draws one page of the report form. Page one carries the school header, the report details,
    ''' and the totals, dates and comments block. Every page carries the solutions table, the
    ''' signature area and the page counter. The two shared counters choose which solution rows fall
    ''' on this page and whether another page follows.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage(ByVal sender As System.Object,
                                        ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim position, gap, _xPosition As Single
        Dim headerFontSize As Integer = 12
        Dim FontName As String = "Arial"
        Dim FontStyle1 As FontStyle = FontStyle.Bold
        Dim FontStyle2 As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim FontStyle3 As FontStyle = FontStyle.Bold Or FontStyle.Italic
        position = e.MarginBounds.Top
        _xPosition = e.MarginBounds.Left

        Dim rectangle As RectangleF
        Dim offSet, blockHeight As Single
        Dim dt, dtProblem, dtSolution As DataTable
        Dim sql As String

        Dim header1Font As New Font(FontName, headerFontSize, FontStyle1)
        Dim header2Font As New Font(FontName, headerFontSize, FontStyle2)
        Dim normal1Font As New Font(FontName, 8, FontStyle1)
        Dim normal2Font As New Font(FontName, 8, FontStyle3)
        Dim normal3Font As New Font(FontName, 6, FontStyle1)
        Dim textBrush As Brush = Brushes.Black

        Dim stringformat As New StringFormat(StringFormatFlags.LineLimit) With {.LineAlignment = StringAlignment.Center, .Alignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter}
        Dim line1, line2 As Boolean

        Dim pen As Pen = New Pen(Color.Black)
        pen.DashPattern = {1, 2}
        Dim dottedPen As Pen = pen
        Dim borderPens(3) As Boolean

        'Print School Name and School Year
        Dim schoolNameYear = From Settings In Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")
        dt = New DataTable
        dt.Columns.Add("SchoolName", Type.GetType("System.String"))
        dt.Columns.Add("SchoolYear", Type.GetType("System.String"))
        Dim dr As DataRow
        For Each Settings In schoolNameYear
            dr = dt.NewRow()
            dr("SchoolName") = Settings.SchoolName
            dr("SchoolYear") = Settings.SchoolYear
            dt.Rows.Add(dr)
        Next
        If dt.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine &
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", vbInformation, "Όνομα Σχολείου και Σχολική χρονιά")
        Else

            stringformat.Alignment = StringAlignment.Near
            rectangle = New RectangleF(_xPosition, position, 400, 22)
            ' School name and year share one line: the name is left-aligned in a 400-wide box and
            ' the year right-aligned across the full margin width.
            e.Graphics.DrawString(dt.Rows(0).Item("SchoolName"), normal1Font, Brushes.Black, rectangle, stringformat)
            stringformat.Alignment = StringAlignment.Far
            rectangle = New RectangleF(_xPosition, position, e.MarginBounds.Width, 22)
            e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dt.Rows(0).Item("SchoolYear"), normal1Font, Brushes.Black, rectangle, stringformat)
            position += rectangle.Height


            ' The report and its solutions are queried again on every page, using
            ' PCProblemsIDToPrint rather than the form's controls.
            sql = "EXECUTE LoadPCProblem N'" & My.Settings.xGUID & "', " & PCProblemsIDToPrint
            dtProblem = RunSqlAccessR(sql, -10, 0)

            sql = "EXECUTE LoadPCSolution N'" & My.Settings.xGUID & "', " & -1
            dt = RunSqlAccessR(sql, -10, 0)
            dtSolution = Nothing
            Try
                dtSolution = dt.Select("C_ID=" & PCProblemsIDToPrint).CopyToDataTable()
            Catch ex As Exception
            End Try
            ' The report-details block is drawn only while no solution has been printed yet, which
            ' happens only on the first page.
            line1 = (sqlResult_Solution_Count = 1)
            If line1 Then
                stringformat.Alignment = StringAlignment.Center
                rectangle = New RectangleF(_xPosition, position, e.MarginBounds.Width, 22)
                e.Graphics.DrawString("E1. ΕΝΤΥΠΟ ΑΝΑΦΟΡΑΣ / ΕΠΙΛΥΣΗΣ ΠΡΟΒΛΗΜΑΤΟΣ", header1Font, Brushes.Black, rectangle, stringformat)
                position += rectangle.Height
                stringformat.Alignment = StringAlignment.Near
                _xPosition = e.MarginBounds.Left
                rectangle = New RectangleF(_xPosition, position, 240, 22)
                e.Graphics.DrawString("ΟΝΟΜΑ ΕΚΠΑΙΔΕΥΤΙΚΟΥ ΚΑΙ ΥΠΟΓΡΑΦΗ:", normal1Font, Brushes.Black, rectangle, stringformat)
                _xPosition += rectangle.Width
                rectangle = New RectangleF(_xPosition, position, 300, 22)
                e.Graphics.DrawString(dtProblem.Rows(0).Item("Καθηγητής"), normal2Font, Brushes.Black, rectangle, stringformat)
                position += rectangle.Height
                stringformat.Alignment = StringAlignment.Near
                _xPosition = e.MarginBounds.Left
                rectangle = New RectangleF(_xPosition, position, 170, 22)
                e.Graphics.DrawString("ΑΡΙΘΜΟΣ/ΟΝΟΜΑ ΑΙΘΟΥΣΑΣ:", normal1Font, Brushes.Black, rectangle, stringformat)
                _xPosition += rectangle.Width
                rectangle = New RectangleF(_xPosition, position, 300, 22)
                e.Graphics.DrawString(If(dtProblem.Rows(0).Item("Κωδ. Αίθουσας") = "", " --- ", dtProblem.Rows(0).Item("Κωδ. Αίθουσας")) & "/" & dtProblem.Rows(0).Item("Αίθουσα"), normal2Font, Brushes.Black, rectangle, stringformat)
                position += rectangle.Height
                stringformat.Alignment = StringAlignment.Near
                _xPosition = e.MarginBounds.Left
                rectangle = New RectangleF(_xPosition, position, 160, 22)
                e.Graphics.DrawString("ΑΡΙΘΜΟΣ Η/Υ - ΕΚΤΥΠΩΤΗ:", normal1Font, Brushes.Black, rectangle, stringformat)
                _xPosition += rectangle.Width
                rectangle = New RectangleF(_xPosition, position, 300, 22)
                e.Graphics.DrawString(If(dtProblem.Rows(0).Item("Όνομα Συσκευής") = "", " --- ", dtProblem.Rows(0).Item("Όνομα Συσκευής")), normal2Font, Brushes.Black, rectangle, stringformat)
                position += rectangle.Height
                stringformat.Alignment = StringAlignment.Near
                _xPosition = e.MarginBounds.Left
                rectangle = New RectangleF(_xPosition, position, 160, 22)
                e.Graphics.DrawString("ΗΜΕΡΟΜΗΝΙΑ ΑΝΑΦΟΡΑΣ:", normal1Font, Brushes.Black, rectangle, stringformat)
                _xPosition += rectangle.Width
                rectangle = New RectangleF(_xPosition, position, 300, 22)
                e.Graphics.DrawString(dtProblem.Rows(0).Item("Ημ. Αναφοράς"), normal2Font, Brushes.Black, rectangle, stringformat)
                position += rectangle.Height
                stringformat.Alignment = StringAlignment.Center
                _xPosition = e.MarginBounds.Left
                rectangle = New RectangleF(_xPosition, position, e.MarginBounds.Width, 22)
                e.Graphics.DrawString("ΠΕΡΙΓΡΑΦΗ ΠΡΟΒΛΗΜΑΤΟΣ", header1Font, Brushes.Black, rectangle, stringformat)
                position += rectangle.Height
                stringformat.Alignment = StringAlignment.Near
                _xPosition = e.MarginBounds.Left
                rectangle = New RectangleF(_xPosition, position, 120, 22)
                e.Graphics.DrawString("ΤΥΠΟΣ ΣΥΣΚΕΥΗΣ:", normal1Font, Brushes.Black, rectangle, stringformat)
                _xPosition += rectangle.Width
                rectangle = New RectangleF(_xPosition, position, 300, 22)
                e.Graphics.DrawString(dtProblem.Rows(0).Item("Συσκευή"), normal2Font, Brushes.Black, rectangle, stringformat)
                position += rectangle.Height
                stringformat.Alignment = StringAlignment.Near
                _xPosition = e.MarginBounds.Left
                rectangle = New RectangleF(_xPosition, position, 100, 22)
                e.Graphics.DrawString("ΠΡΟΒΛΗΜΑ ΜΕ:", normal1Font, Brushes.Black, rectangle, stringformat)
                _xPosition += rectangle.Width
                rectangle = New RectangleF(_xPosition, position, e.MarginBounds.Width - _xPosition, 22)
                e.Graphics.DrawString(dtProblem.Rows(0).Item("Πρόβλημα που Αναφέρθηκε"), normal2Font, Brushes.Black, rectangle, stringformat)
                position += rectangle.Height
                stringformat.Alignment = StringAlignment.Near
                stringformat.LineAlignment = StringAlignment.Near
                _xPosition = e.MarginBounds.Left
                rectangle = New RectangleF(_xPosition, position, 150, 22)
                e.Graphics.DrawString("Περιγραφή Προβλήματος:", normal1Font, Brushes.Black, rectangle, stringformat)
                _xPosition += rectangle.Width
                ' The description box is seven 22-unit lines tall (154 units). The text is
                ' top-aligned inside it, and the alignment is set back to centre afterwards for
                ' the rows that follow.
                rectangle = New RectangleF(_xPosition, position, e.MarginBounds.Width - _xPosition, 7 * rectangle.Height)
                e.Graphics.DrawRectangle(Pens.Black, rectangle.X, rectangle.Y, rectangle.Width, rectangle.Height)
                e.Graphics.DrawString(dtProblem.Rows(0).Item("Περιγραφή Προβλήματος"), normal2Font, Brushes.Black, rectangle, stringformat)
                position += rectangle.Height
                stringformat.LineAlignment = StringAlignment.Center
                stringformat.Alignment = StringAlignment.Center
                _xPosition = e.MarginBounds.Left
                rectangle = New RectangleF(_xPosition, position, e.MarginBounds.Width, 22)
                e.Graphics.DrawString("ΓΙΑ ΤΟΝ ΥΠΕΥΘΥΝΟ ΣΥΝΤΗΡΗΣΗΣ Η ΥΠΕΥΘΥΝΟ ΔΙΚΤΥΟΥ", header1Font, Brushes.Black, rectangle, stringformat)
                position += rectangle.Height
            End If

            stringformat.Alignment = StringAlignment.Center
            _xPosition = e.MarginBounds.Left
            rectangle = New RectangleF(_xPosition, position, e.MarginBounds.Width, 22)
            e.Graphics.DrawString("ΕΝΕΡΓΕΙΕΣ ΓΙΑ ΤΗΝ ΕΠΙΛΥΣΗ ΤΟΥ ΠΡΟΒΛΗΜΑΤΟΣ", header1Font, Brushes.Black, rectangle, stringformat)
            position += rectangle.Height
            ' Later pages mark the table heading as a continuation.
            If Not line1 Then
                stringformat.Alignment = StringAlignment.Center
                _xPosition = e.MarginBounds.Left
                rectangle = New RectangleF(_xPosition, position, e.MarginBounds.Width, 22)
                e.Graphics.DrawString("(Συνέχεια)", header1Font, Brushes.Black, rectangle, stringformat)
                position += rectangle.Height
            End If
            stringformat.Alignment = StringAlignment.Center
            _xPosition = e.MarginBounds.Left
            rectangle = New RectangleF(_xPosition, position, 120, 22)
            e.Graphics.DrawRectangle(Pens.Black, rectangle.X, rectangle.Y, rectangle.Width, rectangle.Height)
            e.Graphics.DrawString("ΚΑΘΗΓΗΤΗΣ", normal1Font, Brushes.Black, rectangle, stringformat)
            stringformat.Alignment = StringAlignment.Center
            _xPosition += rectangle.Width
            rectangle = New RectangleF(_xPosition, position, 220, 22)
            e.Graphics.DrawRectangle(Pens.Black, rectangle.X, rectangle.Y, rectangle.Width, rectangle.Height)
            e.Graphics.DrawString("ΠΡΟΒΛΗΜΑ ΠΟΥ ΕΝΤΟΠΙΣΤΗΚΕ", normal1Font, Brushes.Black, rectangle, stringformat)
            stringformat.Alignment = StringAlignment.Center
            _xPosition += rectangle.Width
            rectangle = New RectangleF(_xPosition, position, 220, 22)
            e.Graphics.DrawRectangle(Pens.Black, rectangle.X, rectangle.Y, rectangle.Width, rectangle.Height)
            e.Graphics.DrawString("ΛΥΣΗ ΠΟΥ ΕΦΑΡΜΟΣΤΗΚΕ", normal1Font, Brushes.Black, rectangle, stringformat)
            stringformat.Alignment = StringAlignment.Center
            _xPosition += rectangle.Width
            rectangle = New RectangleF(_xPosition, position, e.MarginBounds.Width - _xPosition, 22)
            e.Graphics.DrawRectangle(Pens.Black, rectangle.X, rectangle.Y, rectangle.Width, rectangle.Height)
            e.Graphics.DrawString("ΗΜΕΡΟΜΗΝΙΑ", normal1Font, Brushes.Black, rectangle, stringformat)
            position += rectangle.Height

            Dim hours As Integer = 0
            Dim minutes As Integer = 0
            Dim seconds As Integer = 0
            Dim piv As Integer = 1
            If Not IsNothing(dtSolution) Then
                For Each solutionRow As DataRow In dtSolution.Rows
                    ' piv is the 1-based number of the row being looked at. A row is drawn only if
                    ' it has not been drawn yet (counter <= piv) and it still fits on this page
                    ' (counter <= max). Example with 8 solutions: page one draws rows 1 to 5 and
                    ' leaves the counter at 6, and page two (max 17) draws rows 6 to 8.
                    If sqlResult_Solution_Count <= piv And sqlResult_Solution_Count <= max_sqlResult_Solution_Count Then
                        Dim height As Integer = 66
                        stringformat.Alignment = StringAlignment.Near
                        _xPosition = e.MarginBounds.Left
                        rectangle = New RectangleF(_xPosition, position, 120, height)
                        e.Graphics.DrawRectangle(Pens.Black, rectangle.X, rectangle.Y, rectangle.Width, rectangle.Height)
                        e.Graphics.DrawString(solutionRow.Item("Καθηγητής"), normal1Font, Brushes.Black, rectangle, stringformat)
                        stringformat.Alignment = StringAlignment.Near
                        _xPosition += rectangle.Width
                        rectangle = New RectangleF(_xPosition, position, 220, height)
                        e.Graphics.DrawRectangle(Pens.Black, rectangle.X, rectangle.Y, rectangle.Width, rectangle.Height)
                        e.Graphics.DrawString(solutionRow.Item("Πρόβλημα που εντοπίστηκε"), normal1Font, Brushes.Black, rectangle, stringformat)
                        stringformat.Alignment = StringAlignment.Near
                        _xPosition += rectangle.Width
                        rectangle = New RectangleF(_xPosition, position, 220, height)
                        e.Graphics.DrawRectangle(Pens.Black, rectangle.X, rectangle.Y, rectangle.Width, rectangle.Height)
                        e.Graphics.DrawString(solutionRow.Item("Λύση"), normal1Font, Brushes.Black, rectangle, stringformat)
                        stringformat.Alignment = StringAlignment.Near
                        _xPosition += rectangle.Width
                        rectangle = New RectangleF(_xPosition, position, e.MarginBounds.Width - _xPosition, height)
                        e.Graphics.DrawRectangle(Pens.Black, rectangle.X, rectangle.Y, rectangle.Width, rectangle.Height)
                        e.Graphics.DrawString(solutionRow.Item("Ημ. Επίλυσης"), normal1Font, Brushes.Black, rectangle, stringformat)
                        position += rectangle.Height
                        sqlResult_Solution_Count += 1
                    End If
                    ' Repair time is summed over all solutions on every page, with the same carry
                    ' rules as LoadProblem, so the total printed on page one covers rows that
                    ' appear on later pages.
                    Dim timeParts() As String = Split(Convert.ToString(solutionRow.Item("Χρόνος Λύσης")), ":")
                    If timeParts.Length = 3 Then
                        hours = hours + timeParts(0)
                        minutes = minutes + timeParts(1)
                        seconds = seconds + timeParts(2)
                        minutes += seconds \ 60
                        seconds = seconds Mod 60
                        hours += minutes \ 60
                        minutes = minutes Mod 60
                    End If
                    piv += 1
                Next
            End If
            ' After the loop piv is the row count plus one, so a value above the counter means
            ' undrawn rows remain. With 8 solutions, page one ends with piv 9 and counter 6.
            If piv > sqlResult_Solution_Count Then
                stringformat.Alignment = StringAlignment.Near
                _xPosition = e.MarginBounds.Left
                rectangle = New RectangleF(_xPosition, position, 450, 22)
                e.Graphics.DrawString("(Συνέχεια στην επόμενη σελίδα...)", normal1Font, Brushes.Black, rectangle, stringformat)
                position += rectangle.Height
            End If

            Dim TotalTime As String = ""
            If hours < 10 Then
                TotalTime = 0 & hours
            Else
                TotalTime = hours
            End If
            If minutes < 10 Then
                TotalTime &= ":" & 0 & minutes
            Else
                TotalTime &= ":" & minutes
            End If
            If seconds < 10 Then
                TotalTime &= ":" & 0 & seconds
            Else
                TotalTime &= ":" & seconds
            End If
            ' The total time, the seen and finished dates and the comments appear only on the
            ' first page.
            If line1 = True Then
                stringformat.Alignment = StringAlignment.Near
                _xPosition = e.MarginBounds.Left
                rectangle = New RectangleF(_xPosition, position, 450, 22)
                e.Graphics.DrawString("ΣΥΝΟΛΙΚΟΣ ΧΡΟΝΟΣ ΠΟΥ ΧΡΕΙΑΣΤΗΚΕ ΓΙΑ ΤΗΝ ΕΠΙΛΥΣΗ ΤΟΥ ΠΡΟΒΛΗΜΑΤΟΣ:", normal1Font, Brushes.Black, rectangle, stringformat)
                stringformat.Alignment = StringAlignment.Near
                _xPosition += rectangle.Width
                rectangle = New RectangleF(_xPosition, position, e.MarginBounds.Width - _xPosition, 22)
                e.Graphics.DrawString(TotalTime, normal1Font, Brushes.Black, rectangle, stringformat)
                position += rectangle.Height
                stringformat.Alignment = StringAlignment.Near
                _xPosition = e.MarginBounds.Left
                rectangle = New RectangleF(_xPosition, position, 225, 22)
                e.Graphics.DrawString("ΗΜΕΡΟΜΗΝΙΑ ΠΑΡΑΛΑΒΗΣ ΕΝΤΥΠΟΥ:", normal1Font, Brushes.Black, rectangle, stringformat)
                stringformat.Alignment = StringAlignment.Near
                _xPosition += rectangle.Width
                rectangle = New RectangleF(_xPosition, position, e.MarginBounds.Width - _xPosition, 22)
                e.Graphics.DrawString(dtProblem.Rows(0).Item("Ημ. Παραλαβής"), normal1Font, Brushes.Black, rectangle, stringformat)
                position += rectangle.Height
                stringformat.Alignment = StringAlignment.Near
                _xPosition = e.MarginBounds.Left
                rectangle = New RectangleF(_xPosition, position, 240, 22)
                e.Graphics.DrawString("ΗΜΕΡΟΜΗΝΙΑ ΕΠΙΛΥΣΗΣ ΠΡΟΒΛΗΜΑΤΟΣ:", normal1Font, Brushes.Black, rectangle, stringformat)
                stringformat.Alignment = StringAlignment.Near
                _xPosition += rectangle.Width
                rectangle = New RectangleF(_xPosition, position, e.MarginBounds.Width - _xPosition, 22)
                ' The completion date is printed only when the report is marked finished.
                ' Otherwise the space stays blank.
                If dtProblem.Rows(0).Item("Ολοκληρώθηκε") Then
                    e.Graphics.DrawString(dtProblem.Rows(0).Item("Ημ. Ολοκλήρωσης"), normal1Font, Brushes.Black, rectangle, stringformat)
                End If
                position += rectangle.Height
                stringformat.Alignment = StringAlignment.Near
                _xPosition = e.MarginBounds.Left
                rectangle = New RectangleF(_xPosition, position, 70, 22)
                e.Graphics.DrawString("ΣΧΟΛΙΑ:", normal1Font, Brushes.Black, rectangle, stringformat)
                stringformat.Alignment = StringAlignment.Near
                stringformat.LineAlignment = StringAlignment.Near
                _xPosition += rectangle.Width
                rectangle = New RectangleF(_xPosition, position, e.MarginBounds.Width - _xPosition, 5 * rectangle.Height)
                e.Graphics.DrawRectangle(Pens.Black, rectangle.X, rectangle.Y, rectangle.Width, rectangle.Height)
                ' An unfinished report with no comments shows the same default "in progress" text
                ' that ChkMarkedAsFinished_CheckedChanged writes when a report is reopened.
                If dtProblem.Rows(0).Item("Σχόλια") = "" And Not dtProblem.Rows(0).Item("Ολοκληρώθηκε") Then
                    e.Graphics.DrawString("Οι ενέργειες για την επίλυση του προβλήματος συνεχίζονται", normal1Font, Brushes.Black, rectangle, stringformat)
                Else
                    e.Graphics.DrawString(dtProblem.Rows(0).Item("Σχόλια"), normal1Font, Brushes.Black, rectangle, stringformat)
                End If
                stringformat.LineAlignment = StringAlignment.Center
                position += rectangle.Height
            End If

            ' The signature block and page counter are placed from the page's margin height, not
            ' from where the table ended, so they sit in the same spot on every page.
            position = e.MarginBounds.Height - 66
            stringformat.Alignment = StringAlignment.Center
            _xPosition = e.MarginBounds.Left
            rectangle = New RectangleF(e.MarginBounds.Width - 250, position, 250, 22)
            e.Graphics.DrawString("Ο ΥΠΕΥΘΥΝΟΣ ΚΑΘΗΓΗΤΗΣ", normal1Font, Brushes.Black, rectangle, stringformat)
            position += 4 * rectangle.Height
            stringformat.Alignment = StringAlignment.Center
            rectangle = New RectangleF(e.MarginBounds.Width - 250, position, 250, 22)
            e.Graphics.DrawString(dtProblem.Rows(0).Item("Υπεύθυνος Καθηγητής"), normal1Font, Brushes.Black, rectangle, stringformat)
            Dim _currentPage As Integer = 0
            ' The current page number comes from how many rows have been drawn so far: one page
            ' for the first 5, then one more per started group of 12. Example: after 8 rows, 5
            ' gives page 1 and the remaining 3 give page 2. With no solutions the value 1 yields
            ' page 1.
            Dim _recordsToProcess As Integer = If(IsNothing(dtSolution), 1, sqlResult_Solution_Count - 1)
            If _recordsToProcess >= 5 Then
                _currentPage += 1
                _recordsToProcess -= 5
            End If
            Do While _recordsToProcess > 0
                _currentPage += 1
                _recordsToProcess -= 12
            Loop

            Dim _lastPage As Integer = 0
            ' The same count is applied to the total number of solutions to get the last page, so
            ' 8 solutions give 2 pages and 5 give 1.
            _recordsToProcess = If(IsNothing(dtSolution), 1, dtSolution.Rows.Count)
            If _recordsToProcess >= 5 Then
                _lastPage += 1
                _recordsToProcess -= 5
            End If
            Do While _recordsToProcess > 0
                _lastPage += 1
                _recordsToProcess -= 12
            Loop
            stringformat.Alignment = StringAlignment.Near
            stringformat.LineAlignment = StringAlignment.Center
            _xPosition = e.MarginBounds.Left
            rectangle = New RectangleF(_xPosition, position, 100, 22)
            e.Graphics.DrawString("Σελίδα " & _currentPage & " από " & _lastPage, normal1Font, Brushes.Black, rectangle, stringformat)
            stringformat.LineAlignment = StringAlignment.Center

            ' Raising the limit by 12 lets the next PrintPage call draw the following twelve rows.
            ' HasMorePages asks the print system for that call.
            If piv > sqlResult_Solution_Count Then
                piv -= 1
                max_sqlResult_Solution_Count += 12
                e.HasMorePages = True
            End If
        End If
        ' The fonts and pen are created on each page call and passed to DisposeAll at the end,
        ' including when the page was skipped for missing school settings.
        DisposeAll(header1Font, header2Font, normal1Font, normal2Font, normal3Font, pen)
    End Sub

    ''' <summary>
    ''' Opens the room editor modally and disposes it afterwards. The room list here is refreshed
    ''' only on the next LoadStartScreen call.
    ''' </summary>
    Private Sub MainMenu_Settings_AddRoom_Click(sender As Object, e As EventArgs) Handles MainMenu_Settings_AddRoom.Click
        Dim FrmAddRoom As New FrmAddRoom
        FrmAddRoom.ShowDialog()
        FrmAddRoom.Dispose()
    End Sub
End Class
