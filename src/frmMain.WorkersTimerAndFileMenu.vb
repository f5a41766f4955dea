' Finishes the start-up copy of tables into shared variables, then runs settings-driven reminders,
' an idle-timeout auto-close, access control for the activities form, a background connection and
' update check, and several File and Admin menu actions. All the copy workers report to one
' completion handler, which goes on only after the last worker has finished. It then re-enables
' the form, starts the SMS worker, and may warn about delays, missing absences or missing taught
' material for the previous day. Timer1 compares the time since the last user input with
' TimeOutSeconds, which Form1_Load reads from Settings.
Imports Melvirel.MyModule
Imports System.Threading
Imports System.Data.SqlClient
Imports System.ComponentModel
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared completion handler for all ten table-copy workers. Each completion enters here, but
    ''' the work below runs only on the call that finds no worker busy and Absence_ loaded.
    ''' </summary>
    Private Sub BwCopyTable__RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bwCopyTableTaughtMaterial_.RunWorkerCompleted, bwCopyTableAbsence_.RunWorkerCompleted, bwCopyTableStudents_.RunWorkerCompleted, bwCopyTableStudentChoices_.RunWorkerCompleted, bwCopyTableTimeTable_.RunWorkerCompleted, bwCopytblDeclareTestTable_.RunWorkerCompleted, bwCopytblUsersTable_.RunWorkerCompleted, bwCopyTableSettings_.RunWorkerCompleted, bwCopyTableTeachers_.RunWorkerCompleted, bwCopyTableActivities_.RunWorkerCompleted
        ' Exits while any copy worker is still busy or Absence_ is still Nothing, so the rest runs
        ' once, after the last worker completes.
        If bwCopyTableAbsence_.IsBusy Or IsNothing(mdCopyTablesToPublicVar.Absence_) Or bwCopyTableSettings_.IsBusy Or bwCopyTableStudentChoices_.IsBusy Or
            bwCopyTableStudents_.IsBusy Or bwCopyTableTaughtMaterial_.IsBusy Or bwCopyTableTeachers_.IsBusy Or bwCopyTableTimeTable_.IsBusy Or
            bwCopytblDeclareTestTable_.IsBusy Or bwCopytblUsersTable_.IsBusy Or bwCopyTableActivities_.IsBusy Then Exit Sub
        ' Re-enables every top-level control and hides the progress bar.
        For Each c As Control In Me.Controls
            c.Enabled = True
            pbReport.Visible = False
        Next
        ' Starts the automatic SMS worker only after every copy has finished; RunWorkerAsync
        ' raises InvalidOperationException if bwAutoSMS is already running.
        bwAutoSMS.RunWorkerAsync()
        ' The absents-for-all-teachers copy is tracked separately. Reports stay disabled, with the
        ' progress bar showing, until that worker's own completion handler re-enables them.
        If bwCopyTableAbsentsForAllTeachers.IsBusy Or IsNothing(mdCopyTablesToPublicVar.Absence_) Then
            cmdReports.Enabled = False
            pbReport.Visible = True
        End If
        Me.Cursor = Cursors.Default
        Dim AutoWarn As Boolean = False
        Dim sqlSettings1 = "SELECT DelayManagement, Absence_DelayDoNotWarnAtLoad FROM Settings"
        ' Reads row 0 directly, so Settings is expected to hold at least one row.
        Dim dtSettings1 As DataTable = RunSqlAccessR(sqlSettings1, -10, 0)
        If Not IsDBNull(dtSettings1.Rows(0).Item("DelayManagement")) Then
            ' DelayManagement 1 turns automatic delay warnings on; 0 or any other value leaves
            ' them off.
            Select Case dtSettings1.Rows(0).Item("DelayManagement")
                Case 0
                    AutoWarn = False
                Case 1
                    AutoWarn = True
            End Select
        End If
        Dim DoNotWarnAtLoad As Boolean = False
        If Not IsDBNull(dtSettings1.Rows(0).Item("Absence_DelayDoNotWarnAtLoad")) Then DoNotWarnAtLoad = dtSettings1.Rows(0).Item("Absence_DelayDoNotWarnAtLoad")
        ' The delay prompt appears only when delay management is on and the do-not-warn-at-load
        ' flag is not set.
        If AutoWarn And DoNotWarnAtLoad = False Then
            ' Lists the distinct classes where this teacher has an approved extra duty of dtType
            ' 3. Single quotes in the name are doubled so they cannot end the SQL literal.
            Dim sqlTxtClasses As String = "Select DISTINCT([dtClass]) AS Τμήμα FROM tblExtraDuties WHERE dtApproved=1 and dtTeacherName='" & Replace(TeacherName, "'", "''") & "' and (dtType=3) ORDER BY dtClass"
            Dim dtClasses As DataTable = RunSqlAccessR(sqlTxtClasses, -10, 0)
            Dim Delay As Integer
            ' For each class, Delay becomes 0 (no delays), 1 (delays that need review) or 2 (every
            ' delayed student needs nothing). The loop stops at the first class with 1.
            For Each r As DataRow In dtClasses.Rows
                Dim strClass As String = r.Item("Τμήμα")
                Delay = 0
                Dim AMs = FrmAbsence_Delay.LoadAMsWithDelays(strClass)
                If Not IsNothing(AMs) Then
                    If AMs.Count > 0 Then
                        Delay = 1
                    End If
                End If
                ' Example: 3 students with delays and 3 needing nothing gives Delay 2, so the
                ' search moves on. 3 students against 1 leaves Delay 1, and the loop exits.
                Dim AMs2 = FrmAbsence_Delay.LoadAMsWithDelaysThatNeedNothing(strClass)
                If Not IsNothing(AMs) Then
                    If Not IsNothing(AMs2) Then
                        If AMs.Count = AMs2.Count Then
                            Delay = 2
                        End If
                    End If
                End If
                If Delay = 1 Then
                    Exit For
                End If
            Next
            ' Because the loop exits on 1, Delay is 1 here only when some class still has delays
            ' to review.
            If Delay = 1 Then
                If MsgBox("Υπάρχει τουλάχιστον ένας μαθητής για τον οποίο πρέπει να ελέγξετε τις καθυστερήσεις." &
                          vbNewLine & "Θέλετε να δείτε τις καθυστερήσεις τώρα;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Καθυστερήσεις") = MsgBoxResult.Yes Then
                    ' Opens the delay form modally and disposes it once it closes.
                    Dim myFrmAbsence_Delay As New FrmAbsence_Delay
                    myFrmAbsence_Delay.ShowDialog()
                    myFrmAbsence_Delay.Dispose()
                End If
            End If
        End If
        ' Absence reminder: checks the previous day, based on the SQL Server clock rather than the
        ' local clock.
        Dim sqlSettings2 = "SELECT ShowMessageForNoAbsence FROM Settings"
        Dim dtSettings2 As DataTable = RunSqlAccessR(sqlSettings2, -10, 0)
        Dim ShowMsg As Boolean = False
        If Not IsDBNull(dtSettings2.Rows(0).Item("ShowMessageForNoAbsence")) Then ShowMsg = dtSettings2.Rows(0).Item("ShowMessageForNoAbsence")
        If ShowMsg Then
            Dim dt As DataTable = frmDailyAbsenceReport.LoadNoAbsence(GetDateTimeFromSQLServer.AddDays(-1))
            ' The warning is considered only if any absence was recorded yesterday at all. AbDate
            ' is matched as yyyy/MM/dd text.
            Dim sqlChkAbsence = "SELECT * FROM Absence WHERE AbDate='" & GetDateTimeFromSQLServer.AddDays(-1).ToString("yyyy/MM/dd") & "'"
            Dim dtAbsence As DataTable = RunSqlAccessR(sqlChkAbsence, -10, 0)
            If dtAbsence.Rows.Count > 0 Then
                Dim inserted As Boolean = False
                Dim dtText As System.Text.StringBuilder = frmDailyAbsenceReport.LoadAbsentTeachers(GetDateTimeFromSQLServer.AddDays(-1))
                ' The absent-teachers text is split on carriage returns. A line containing
                ' TeacherName as a substring counts as the teacher being listed.
                Dim sp As String() = dtText.ToString.Split(Chr(13))
                For Each strr In sp
                    If strr.Contains(TeacherName) Then
                        inserted = True
                        Exit For
                    End If
                Next
                ' Warns at most once, and only when the teacher is not listed above and appears in
                ' the Καθηγητής column of the no-absence table.
                If inserted = False And Not IsNothing(dt) Then
                    For Each r As DataRow In dt.Rows
                        If r.Item("Καθηγητής") = TeacherName Then
                            MsgBox("Υπάρχει το ενδεχόμενο να μην έχετε καταχωρίσει απουσίες για κάποια περίοδο κατά τη χθεσινή μέρα." & vbNewLine & "Παρακαλώ ελέγξετε και διορθώστε αν χρειάζεται.", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Απουσίες")
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
        ' Same flow as the absence reminder, but for taught material, using LoadNoTaughtMaterial.
        Dim sqlSettings3 = "SELECT ShowMessageForNoTaughtMaterial FROM Settings"
        Dim dtSettings3 As DataTable = RunSqlAccessR(sqlSettings3, -10, 0)
        Dim ShowMsg3 As Boolean = False
        If Not IsDBNull(dtSettings3.Rows(0).Item("ShowMessageForNoTaughtMaterial")) Then ShowMsg3 = dtSettings3.Rows(0).Item("ShowMessageForNoTaughtMaterial")
        If ShowMsg3 Then
            Dim dt As DataTable = frmDailyAbsenceReport.LoadNoTaughtMaterial(GetDateTimeFromSQLServer.AddDays(-1))
            Dim sqlChkAbsence = "SELECT * FROM Absence WHERE AbDate='" & GetDateTimeFromSQLServer.AddDays(-1).ToString("yyyy/MM/dd") & "'"
            Dim dtAbsence As DataTable = RunSqlAccessR(sqlChkAbsence, -10, 0)
            If dtAbsence.Rows.Count > 0 Then
                Dim inserted As Boolean = False
                Dim dtText As System.Text.StringBuilder = frmDailyAbsenceReport.LoadAbsentTeachers(GetDateTimeFromSQLServer.AddDays(-1))
                Dim sp As String() = dtText.ToString.Split(Chr(13))
                For Each strr In sp
                    If strr.Contains(TeacherName) Then
                        inserted = True
                        Exit For
                    End If
                Next
                If inserted = False Then
                    For Each r As DataRow In dt.Rows
                        If r.Item("Καθηγητής") = TeacherName Then
                            MsgBox("Υπάρχει το ενδεχόμενο να μην έχετε καταχωρίσει ύλη για κάποια περίοδο κατά τη χθεσινή μέρα." & vbNewLine & "Παρακαλώ ελέγξετε και διορθώστε αν χρειάζεται.", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Ύλη")
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Undoes the reports lock set in the shared copy handler once the absents copy finishes.
    ''' </summary>
    Private Sub BwCopyTableAbsentsForAllTeachers_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bwCopyTableAbsentsForAllTeachers.RunWorkerCompleted
        cmdReports.Enabled = True
        pbReport.Visible = False
    End Sub
    ''' <summary>
    ''' The idle timeout applies only to the sqllogin user. The timer ticks every second.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs)
        If UserID = "sqllogin" Then
            Timer1.Interval = 1000
            Timer1.Start()
            Dim sqlTimeOut = "SELECT TimeOut FROM Settings"
            Dim dt As DataTable = RunSqlAccessR(sqlTimeOut, -10, 0)
            ' TimeOut is stored in minutes, so 15 gives 900 seconds; NULL falls back to 600
            ' seconds.
            If Not IsDBNull(dt.Rows(0).Item("TimeOut")) Then
                TimeOutSeconds = dt.Rows(0).Item("TimeOut") * 60
            Else
                TimeOutSeconds = 600
            End If
        End If
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' GetLastInputInfo requires cbSize to be set to the structure size before the call; dwTime
        ' receives the tick count of the last input.
        lastInputInf.cbSize = System.Runtime.InteropServices.Marshal.SizeOf(lastInputInf)
        lastInputInf.dwTime = 0
        GetLastInputInfo(lastInputInf)
        ' Idle seconds. Example: TickCount 500000 and dwTime 380000 give 120000 ms, which is 120
        ' s.
        Dim lastInput As Integer = (System.Environment.TickCount - lastInputInf.dwTime) / 1000
        ' The timer is stopped while frmAutoClose is open, so ticks cannot stack further dialogs.
        ' Cancel resumes the countdown; any other result closes this form.
        If lastInput > TimeOutSeconds Then
            Timer1.Stop()
            Dim fa As New frmAutoClose
            Dim rslt As DialogResult = fa.ShowDialog()
            If rslt = DialogResult.Cancel Then
                Timer1.Start()
            Else
                Me.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Decides whether FrmActivities opens with True (user may enter activities) or False.
    ''' </summary>
    Private Sub CmdActivities_Click(sender As Object, e As EventArgs) Handles cmdActivities.Click
        Dim sqlText As String = ""
        Dim dt As DataTable
        Dim ActivitiesPeople As Integer = 0
        ' A missing row or NULL leaves ActivitiesPeople at 0, which lets everyone in.
        sqlText = "SELECT PeopleAllowdToEnterActivities FROM Settings"
        dt = RunSqlAccessR(sqlText, -10, 0)
        If dt.Rows.Count > 0 Then
            If Not IsDBNull(dt.Rows(0).Item("PeopleAllowdToEnterActivities")) Then
                ActivitiesPeople = dt.Rows(0).Item("PeopleAllowdToEnterActivities")
            End If
        End If
        Dim UserCanEnterActivity = False
        Dim privilages As Integer = UserPrivilages()
        Dim strPrivilages As String = ""
        ' Lower privilege numbers mean more rights (0 is the administrator). Example: privilege 4
        ' with setting 2 fails the < 4 test, so the message names ΒΔΑ and Διευθυντή.
        Select Case ActivitiesPeople
            Case 0
                UserCanEnterActivity = True
            Case 1
                If privilages < 5 Then
                    UserCanEnterActivity = True
                Else
                    strPrivilages = "στους ΒΔ, ΒΔΑ και Διευθυντή"
                End If
            Case 2
                If privilages < 4 Then
                    UserCanEnterActivity = True
                Else
                    strPrivilages = "στους ΒΔΑ και Διευθυντή"
                End If
            Case 3
                If privilages < 3 Then
                    UserCanEnterActivity = True
                Else
                    strPrivilages = "στον Διευθυντή"
                End If
        End Select
        ' An approved duty of type 19, 1 or 16 grants access whatever the setting says.
        sqlText = "SELECT * FROM tblExtraDuties WHERE dtApproved = 1 And dtTeacherName='" & Replace(TeacherName, "'", "''") & "';"
        dt = RunSqlAccessR(sqlText, -10, 0)
        Dim hasActivityDuty As Boolean = False
        If dt.Rows.Count > 0 Then
            Dim distinctValues = dt.AsEnumerable().Select(Function(row) row("dtType")).Distinct()
            If distinctValues.Contains(19) Or distinctValues.Contains(1) Or distinctValues.Contains(16) Then
                hasActivityDuty = True
            End If
        End If
        ' Both branches open the form; only the argument and the preceding notice differ.
        If UserCanEnterActivity Or hasActivityDuty Then
            Dim frmActs As New FrmActivities(True)
            frmActs.ShowDialog()
            frmActs.Dispose()
        Else
            Dim result As DialogResult = MessageBox.Show("Το σχολείο σας έχει επιλέξει να επιτρέπεται η δήλωση δραστηριότητας μόνο " & strPrivilages, "Ανεπαρκή Δικαιώματα", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            Dim frmActs As New FrmActivities(False)
            frmActs.ShowDialog()
            frmActs.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Background worker. It exits without an internet connection. Otherwise it decides between
    ''' local and remote by probing SQL Server's port, checks for updates, and, when remote,
    ''' refreshes the stored server settings.
    ''' </summary>
    Private Sub BwChangeBackToLocal_DoWork(sender As Object, e As DoWorkEventArgs) Handles bwChangeBackToLocal.DoWork
        Dim a As New AutoUpdate
        If a.CheckForInternetConnection = False Then Exit Sub
        ' local is set True first, then replaced by the result of the port probe.
        My.Settings.local = True
        ' Host is the text before the first backslash, so "srv1\SQLEXPRESS" gives "srv1". Without
        ' a backslash, the whole DataSource is used.
        Dim hostName As String = If(InStr(DataSource, "\") > 0, Strings.Left(DataSource, InStr(DataSource, "\") - 1), DataSource)
        Dim errmsg As String = ""
        ' 1433 is the default SQL Server TCP port. local takes whatever checkport returns, and the
        ' result is saved right away.
        My.Settings.local = checkport(hostName, 1433, errmsg)
        My.Settings.Save()
        ' End terminates the whole process at once when an update is found, so the steps below are
        ' skipped.
        If a.CheckForUpdate(CommandLine) Then
            End
        End If
        Dim dsp As String = ""
        If My.Settings.local = False Then
            If My.Settings.RemoteDataSource <> "" Then
                ' RemoteDataSource is kept encrypted in settings and is decrypted before use.
                dsp = Decrypt(My.Settings.RemoteDataSource, "ENCRYPTION_KEY_PLACEHOLDER")
                If dsp <> "" Then
                    Dim oldip As String = Strings.Left(dsp, InStr(dsp, ",") - 1)
                    Dim newip As String = GetPublicIP()
                    If dsp <> "" Then
                        ' Settings are refreshed only when the stored IP still matches the current
                        ' public IP.
                        If oldip = newip Then
                            ' Uses the local server address when the public IP equals IP_Public,
                            ' and the public address otherwise.
                            Dim dsU = If(newip = IP_Public, DS_Local, DS_Public)
                            Dim icU = IC_Public_A
                            Dim uidU = UID_Public
                            Dim pswU = PSW_Public
                            Dim sql = "SELECT SchoolSettingsID, SchoolPublicIP, SchoolName, ServerUserName, DatabasePath, ServerPassword, DataSource, InitialCatalog, UserID, Password, RemoteDataSource " &
                                "FROM tblSchoolSettings WHERE SchoolPublicIP='" & Replace(newip, "'", "''") & "' AND RemoteDataSource='" & Replace(dsp, "'", "''") & "'"
                            ' Looks up this school by IP and data source. On a match, four
                            ' settings are re-encrypted and saved; with no match, nothing changes.
                            Dim dtt As DataTable = RunSqlOnRemoteServer(sql, dsU, icU, uidU, pswU, 0)
                            If dtt.Rows.Count > 0 Then
                                My.Settings.RemoteDataSource = Encrypt(dtt.Rows(0).Item("RemoteDataSource"), "ENCRYPTION_KEY_PLACEHOLDER")
                                Dim dbPath As String = dtt.Rows(0).Item("DatabasePath")
                                Dim pwd As String = dtt.Rows(0).Item("ServerPassword")
                                Dim usr As String = dtt.Rows(0).Item("ServerUserName")
                                My.Settings.ServerUserName = Encrypt(usr, "ENCRYPTION_KEY_PLACEHOLDER")
                                My.Settings.DatabasePath = Encrypt(dbPath, "ENCRYPTION_KEY_PLACEHOLDER")
                                My.Settings.ServerPassword = Encrypt(pwd, "ENCRYPTION_KEY_PLACEHOLDER")
                                My.Settings.Save()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub BwCopyTableAbsentsForAllTeachers_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bwCopyTableAbsentsForAllTeachers.ProgressChanged
        ' Scales the percentage to the bar's range. Example: Maximum 200 at 45% gives 90.
        pbReport.Value = pbReport.Maximum * e.ProgressPercentage / 100
        Me.Refresh()
    End Sub
    Private Sub BwFetchFromRemoteServerToLocal_DoWork(sender As Object, e As DoWorkEventArgs) Handles bwFetchFromRemoteServerToLocal.DoWork
        Dim a As New AutoUpdate
        ' The whole fetch is delegated to AutoUpdate; this worker adds nothing else.
        Call a.FetchFromRemoteServerToLocal()
    End Sub
    Private Sub MsMainMenu_File_LogOut_Click(sender As Object, e As EventArgs) Handles msMainMenu_File_LogOut.Click
        ' Reuses the button's Click handler so log-out logic lives in one place.
        cmdLogOut.PerformClick()
    End Sub
    Private Sub MsMainMenu_File_Exit_Click(sender As Object, e As EventArgs) Handles msMainMenu_File_Exit.Click
        ' Reuses the Exit button's Click handler.
        cmdExit.PerformClick()
    End Sub
    Private Sub MsMainMenu_Print_Print5x_Click(sender As Object, e As EventArgs) Handles msMainMenu_Print_Print5x.Click
        ' Prints the 5x report for every class by setting up frmTotals and clicking its print
        ' button. Tag is set before the click so the print handler sees "Print All".
        Me.Cursor = Cursors.WaitCursor
        Dim frmTotals As New frmTotals
        frmTotals.chkClass.Checked = True
        frmTotals.rb5x.Checked = True
        frmTotals.Show()
        frmTotals.Tag = "Print All"
        frmTotals.cmdPrint2.PerformClick()
        ' The form is disposed as soon as the print click returns.
        frmTotals.Dispose()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub MsMainMenu_Admin_Students_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_Students.Click
        Me.Cursor = Cursors.WaitCursor
        ' Only privilege 0 may manage students.
        If UserPrivilages() = 0 Then
            Dim frmStud As New frmStudents
            frmStud.ShowDialog()
            frmStud.Dispose()
        Else
            MsgBox("Η επιλογή δίνεται μόνο στο διαχειριστή.", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Δεν δικαιούστε")
        End If
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub MsMainMenu_Admin_Choices_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_Choices.Click
        Me.Cursor = Cursors.WaitCursor
        ' The backup runs before the privilege check, so it happens even when access is then
        ' refused.
        Call BackUpDatabaseOnLocalServer(-1, "")
        If UserPrivilages() = 0 Then
            Dim frmChoices As New FrmStudentChoices
            frmChoices.ShowDialog()
            frmChoices.Dispose()
        Else
            MsgBox("Η επιλογή δίνεται μόνο στο διαχειριστή.", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Δεν δικαιούστε")
        End If
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub MsMainMenu_Admin_AdminSettings_UsersAndSettings_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_AdminSettings_UsersAndSettings.Click
        ' Opens settings modally, with no privilege check.
        Dim frmSet As New frmSettings
        frmSet.ShowDialog()
        frmSet.Dispose()
    End Sub
    Private Sub MsMainMenu_Admin_AdminSettings_ViewEditAbsence_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_AdminSettings_ViewEditAbsence.Click
        Me.Cursor = Cursors.WaitCursor
        ' Uses the default instance. Disposing it makes the next access through the form name
        ' create a fresh form.
        With frmViewDeleteAbsence
            .ShowDialog()
            .Dispose()
        End With
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub MsMainMenu_Admin_AdminSettings_OrphanEntries_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_AdminSettings_OrphanEntries.Click
        Me.Cursor = Cursors.WaitCursor
        ' Same default-instance pattern as the absence viewer above.
        With FrmOrphanEntries
            .ShowDialog()
            .Dispose()
        End With
        Me.Cursor = Cursors.Default
    End Sub
End Class
