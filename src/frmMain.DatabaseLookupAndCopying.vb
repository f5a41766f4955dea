' Holds the main form's button handlers, its startup database lookup, and the BackgroundWorker
' DoWork handlers that copy data tables. LookUpDatabase connects to SQL Server using the shared
' DataSource, InitialCatalog, UserID and Password values. On failure it switches between the local
' and remote data sources stored in My.Settings. If that also fails, it fetches connection
' settings from a central server, by this machine's public IP or by the school the user picks,
' saves them and loops to try again. Each DoWork handler runs one copy routine on a worker thread
' and, on any exception, shows an error and closes the form on the UI thread.
Imports System.ComponentModel

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Events"

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Forces an immediate repaint of the whole form rather than waiting for the next paint
        ' message.
        Me.Refresh()
    End Sub

    Private Sub CmdReports_Click(ByVal sender As System.Object,
                                 ByVal e As System.EventArgs) Handles cmdReports.Click
        ' The wait cursor covers the construction of the report form, which may be slow. It is
        ' reset once the modal dialog returns.
        Me.Cursor = Cursors.WaitCursor
        Dim frmForm As New frmReport
        frmForm.ShowDialog()
        ' Disposing after ShowDialog releases the dialog's handles, because a form shown modally
        ' is not disposed when it closes.
        frmForm.Dispose()
        frmForm = Nothing
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdYlh_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) Handles cmdYlh.Click
        ' Same pattern as the reports button: the wait cursor is shown while the form loads, and
        ' control returns here when the modal dialog is closed.
        Me.Cursor = Cursors.WaitCursor
        Dim frmForm As New frmYlh
        frmForm.ShowDialog()
        frmForm = Nothing
        Me.Cursor = Cursors.Default
    End Sub

    Public Sub LookUpDatabase()

        Dim OleDBCommand As SqlClient.SqlCommand
        Dim OleDBDataAdapter As SqlClient.SqlDataAdapter
        Dim SQL As String
        Dim fl As Boolean = False
        Dim sld As Boolean = False
        Dim strLocalIC As String
        Dim strLocalUID As String
        Dim strLocalPSW As String
        Dim strLocalDS As String

        ' The loop normally runs once and leaves through Exit Do. It repeats only through Continue
        ' Do, after new connection settings have been fetched and saved, so the whole connect
        ' sequence runs again with them.
        Do
            SQL = "EXEC SelectSchoolNameAndYearSettings"
            ' The stored procedure is used only for the "DatabaseLogin" account; every other login
            ' reads the Settings table directly. SQL is reset on each pass because the recovery
            ' branch overwrites it with its own queries.
            If Not UserID = "DatabaseLogin" Then SQL = "SELECT * FROM Settings"
            Dim OleDBConnection As SqlClient.SqlConnection = Nothing
            Dim ds As New DataTable
            Try
                ' An empty DataSource is turned into an exception on purpose, so it goes through
                ' the same local/remote fallback as a failed connection.
                If Not DataSource = "" Then
                    OleDBConnection = New SqlClient.SqlConnection("Data Source=" & DataSource & ";Initial Catalog=" & InitialCatalog & ";User ID=" & UserID & ";Password=" & Password & ";")
                    OleDBConnection.Open()
                    OleDBCommand = New SqlClient.SqlCommand(SQL, OleDBConnection)
                    OleDBCommand.CommandType = CommandType.Text
                    OleDBDataAdapter = New SqlClient.SqlDataAdapter(OleDBCommand)
                    OleDBDataAdapter.Fill(ds)
                    OleDBConnection.Close()
                    ' Assumes the application's splash screen is a frmSplash and is still
                    ' available, since the status text is written through that cast.
                    CType(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Επιτυχία επικοινωνίας με τη βάση δεδομένων...")
                Else
                    Throw New Exception("DataSource Is Nothing.")
                End If
            Catch ex As Exception
                ' Fallback attempt: it flips My.Settings.local and retries once against the other
                ' server. It keeps the same catalog and credentials.
                Try

                    ' Coming from the local server, it tries the remote one. local is saved as
                    ' False so the flag records which server was tried last. If RemoteDataSource
                    ' is empty, DataSource keeps its old value and the retry hits the same server
                    ' again.
                    If My.Settings.local Then
                        CType(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Προσπάθεια επικοινωνίας με τον απομακρυσμένο Server...")
                        My.Settings.local = False
                        My.Settings.Save()
                        If Not My.Settings.RemoteDataSource = "" Then
                            DataSource = Decrypt(My.Settings.RemoteDataSource, "ENCRYPTION_KEY_PLACEHOLDER")
                        End If
                    Else
                        ' Coming from the remote server or from an unknown state, it switches back
                        ' to the stored local data source.
                        My.Settings.local = True
                        CType(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Προσπάθεια επικοινωνίας με τον τοπικό Server...")
                        My.Settings.Save()
                        DataSource = Decrypt(My.Settings.DataSource, "ENCRYPTION_KEY_PLACEHOLDER")
                    End If
                    'Shorten the server name
                    Dim sds As String = DataSource
                    ' Strips an instance name or port, e.g. "HOST\SQLEXPRESS" gives "HOST" and
                    ' "HOST,1433" gives "HOST". The comma cut reads from DataSource, so for
                    ' "HOST\INST,1433" the first cut already yields "HOST".
                    If InStr(DataSource, "\") > 0 Then sds = Strings.Left(DataSource, InStr(DataSource, "\") - 1)
                    If sds.Contains(",") Then sds = Strings.Left(DataSource, InStr(DataSource, ",") - 1)
                    ' Closes the connection from the first attempt, if it was created, before it
                    ' is replaced by the retry connection.
                    If OleDBConnection IsNot Nothing Then
                        OleDBConnection.Close()
                    End If

                    OleDBConnection = New SqlClient.SqlConnection("Data Source=" & DataSource & ";Initial Catalog=" & InitialCatalog & ";User ID=" & UserID & ";Password=" & Password & ";")
                    OleDBConnection.Open()
                    OleDBCommand = New SqlClient.SqlCommand(SQL, OleDBConnection)
                    OleDBCommand.CommandType = CommandType.Text
                    OleDBDataAdapter = New SqlClient.SqlDataAdapter(OleDBCommand)
                    OleDBDataAdapter.Fill(ds)
                    OleDBConnection.Close()
                    CType(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Επιτυχία επικοινωνίας με τη βάση δεδομένων...")
                Catch ex1 As Exception
                    ' Checks whether the current Windows user belongs to the built-in
                    ' Administrators role.
                    Dim myIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
                    Dim myPrincipal As New System.Security.Principal.WindowsPrincipal(myIdentity)
                    Dim isElevated = myPrincipal.IsInRole(Security.Principal.WindowsBuiltInRole.Administrator)
                    ' Holding Ctrl+Shift+Alt while both connection attempts fail opens manual
                    ' database selection instead of the automatic settings recovery.
                    If My.Computer.Keyboard.ShiftKeyDown And My.Computer.Keyboard.CtrlKeyDown And My.Computer.Keyboard.AltKeyDown Then
                        MessageBox.Show("Η επικοινωνία με την βάση δεδομένων δεν είναι δυνατή. Επιλέξτε τη βάση δεδομένων.",
                                    "Σφάλμα",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.None,
                                    MessageBoxDefaultButton.Button1,
                                    MessageBoxOptions.ServiceNotification, False)
                        ' Uses the default form instance; is_Dirty reports whether the user
                        ' changed the database settings in that dialog.
                        frmSelectDatabase.ShowDialog()
                        If frmSelectDatabase.is_Dirty Then
                            MessageBox.Show("Η εφαρμογή θα επανεκκινήσει για να εφαρμοστούν οι αλλαγές.",
                                    "Επανεκκίνηση",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.None,
                                    MessageBoxDefaultButton.Button1,
                                    MessageBoxOptions.ServiceNotification, False)
                            ' A new process is started and End then kills this one at once, so the
                            ' changed settings are loaded by a fresh start.
                            Process.Start("Melvirel.exe")
                            End
                        Else
                            MessageBox.Show("Δεν έχουν γίνει αλλαγές στη βάση δεδομένων. Η εφαρμογή δεν μπορεί να συνεχίσει χωρίς τη βάση δεδομένων και θα τερματιστεί.",
                                    "Σφάλμα",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.None,
                                    MessageBoxDefaultButton.Button1,
                                    MessageBoxOptions.ServiceNotification, False)
                        End If
                        ' Reached only when nothing was changed. The application closes because it
                        ' cannot run without a database.
                        Me.Close()
                        End
                    Else
                        ' fl is False on the first recovery only. sld is True when the previous
                        ' recovery matched exactly one school by IP but connecting with those
                        ' settings still failed. Trace: pass 1 matches by IP, sets sld, saves and
                        ' loops. If that fails, pass 2 enters here again, forces the school picker
                        ' and clears sld. If that fails too, fl is True and sld False, so the else
                        ' branch terminates.
                        If fl = False Or sld = True Then
                            CType(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Προσπάθεια ανάκτησης ρυθμίσεων από τον απομακρυσμένο Server...")
                            fl = True
                            Dim strIP As String = GetPublicIP()
                            strLocalDS = DS_Public
                            ' When this machine's public IP equals IP_Public, it shares a network
                            ' with the settings server, so the local address DS_Local is used
                            ' instead of DS_Public.
                            If strIP = IP_Public Then
                                strLocalDS = DS_Local
                            End If
                            strLocalIC = IC_Public_A
                            strLocalUID = UID_Public
                            strLocalPSW = PSW_Public
                            ' Looks up the school registered for this public IP. Single quotes in
                            ' the IP are doubled so they stay inside the SQL string literal.
                            SQL = "SELECT SchoolSettingsID, SchoolPublicIP, SchoolName, ServerUserName, DatabasePath, " &
                                  "ServerPassword, DataSource, InitialCatalog, UserID, Password, RemoteDataSource " &
                                  "FROM tblSchoolSettings WHERE SchoolPublicIP=" & "'" & Replace(strIP, "'", "''") & "'"
                            ds = RunSqlOnRemoteServer(SQL, strLocalDS, strLocalIC, strLocalUID, strLocalPSW, 0)
                            ' Zero matches, more than one match, or a forced retry all make the
                            ' user pick the school by hand. Exactly one match is accepted, and sld
                            ' is set so a later failure forces the picker.
                            If ds.Rows.Count = 0 Or sld = True Or ds.Rows.Count > 1 Then
                                sld = False
                                Dim frm As New frmSelectSchool
                                frm.ShowDialog()
                                ' SchoolID stays -1 unless the picker closes with OK, and the
                                ' query then uses -1 as the ID.
                                Dim SchoolID As Integer = -1
                                If frm.DialogResult = Windows.Forms.DialogResult.OK Then
                                    SchoolID = CInt(frm.cbSchoolName.SelectedValue)
                                End If
                                frm = Nothing
                                SQL = "SELECT SchoolSettingsID, SchoolPublicIP, SchoolName, ServerUserName, DatabasePath, " &
                                      "ServerPassword, DataSource, InitialCatalog, UserID, Password, RemoteDataSource " &
                                      "FROM tblSchoolSettings WHERE SchoolSettingsID=" & SchoolID & ""
                                ds = RunSqlOnRemoteServer(SQL, strLocalDS, strLocalIC, strLocalUID, strLocalPSW, 0)
                            Else
                                sld = True
                            End If
                            ' Only the first row is used. Its values become the live connection
                            ' settings and are stored encrypted in My.Settings, so the next start
                            ' uses them directly.
                            If ds.Rows.Count > 0 Then
                                DataSource = ds.Rows(0)("DataSource")
                                ' Marks the new settings as the local server, so that if
                                ' connecting to them fails the fallback above switches to the
                                ' RemoteDataSource saved just below.
                                My.Settings.local = True
                                InitialCatalog = ds.Rows(0)("InitialCatalog")
                                UserID = ds.Rows(0)("UserID")
                                Password = ds.Rows(0)("Password")
                                My.Settings.DataSource = Encrypt(DataSource, "ENCRYPTION_KEY_PLACEHOLDER")
                                My.Settings.InitialCatalog = Encrypt(InitialCatalog, "ENCRYPTION_KEY_PLACEHOLDER")
                                My.Settings.UserID = Encrypt(UserID, "ENCRYPTION_KEY_PLACEHOLDER")
                                My.Settings.Password = Encrypt(Password, "ENCRYPTION_KEY_PLACEHOLDER")
                                My.Settings.RemoteDataSource = Encrypt(ds.Rows(0)("RemoteDataSource"), "ENCRYPTION_KEY_PLACEHOLDER")
                                Dim strDatabasePath As String = ds.Rows(0)("DatabasePath")
                                Dim strServerPassword As String = ds.Rows(0)("ServerPassword")
                                Dim strServerUserName As String = ds.Rows(0)("ServerUserName")
                                My.Settings.ServerUserName = Encrypt(strServerUserName, "ENCRYPTION_KEY_PLACEHOLDER")
                                My.Settings.DatabasePath = Encrypt(strDatabasePath, "ENCRYPTION_KEY_PLACEHOLDER")
                                My.Settings.ServerPassword = Encrypt(strServerPassword, "ENCRYPTION_KEY_PLACEHOLDER")
                                My.Settings.Save()
                                CType(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Προσπάθεια επικοινωνίας με τον τοπικό Server...")
                                ' Restarts the loop, which rebuilds the SQL and connects with the
                                ' settings just saved.
                                Continue Do
                            Else
                                ' No school settings were found. With no way to connect, the
                                ' process is ended.
                                MessageBox.Show("Η εφαρμογή δεν μπορεί να συνεχίσει χωρίς τη βάση δεδομένων και θα τερματιστεί." + vbCrLf + Err.Description,
                                            "Σφάλμα",
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.None,
                                            MessageBoxDefaultButton.Button1,
                                            MessageBoxOptions.ServiceNotification, False)
                                End
                            End If
                        Else
                            ' Recovery was already tried and has failed again, so the application
                            ' stops instead of looping forever.
                            MessageBox.Show("Η εφαρμογή δεν μπορεί να συνεχίσει χωρίς τη βάση δεδομένων και θα τερματιστεί." + vbCrLf + Err.Description,
                                        "Σφάλμα",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.None,
                                        MessageBoxDefaultButton.Button1,
                                        MessageBoxOptions.ServiceNotification, False)
                            End
                        End If
                    End If
                Finally
                    ' Closes the retry connection on every path out of the fallback, including
                    ' failures partway through the retry.
                    If OleDBConnection IsNot Nothing Then
                        OleDBConnection.Close()
                    End If
                End Try
            Finally
                ' Closes the first-attempt connection when the primary attempt succeeded or the
                ' fallback did not replace it.
                If OleDBConnection IsNot Nothing Then
                    OleDBConnection.Close()
                End If
            End Try
            ' Reached after a successful connection; only Continue Do skips it.
            Exit Do
        Loop

    End Sub

    Private Sub CmdDeclareTest_Click(ByVal sender As System.Object,
                                     ByVal e As System.EventArgs) Handles cmdDeclareTest.Click

        Dim frmForm = New frmDeclareTest
        ' Shown modally, so this handler waits for the dialog to close before disposing of it.
        frmForm.ShowDialog()
        frmForm.Dispose()

    End Sub

    ''' <summary>
    ''' Each DoWork handler runs on a BackgroundWorker thread. On any exception the message box is
    ''' shown from that thread, and closing the form is posted to the UI thread with BeginInvoke,
    ''' because a form must be closed on the thread that owns it.
    ''' </summary>
    Private Sub BwCopyTableTaughtMaterial__DoWork(ByVal sender As Object,
                                             ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwCopyTableTaughtMaterial_.DoWork
        Dim er As Exception
        Try
            CopyTableTaughtMaterial_()
        Catch ex As Exception
            er = ex
            MsgBox("Παρουσιάστηκε σφάλμα διαβάζοντας τη βάση δεδομένων. Το πρόγραμμα θα τερατιστεί." + vbCrLf + er.Message + vbCrLf + "Ξεκινήστε ξανά το πρόγραμμα. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με το διαχειριστή του προγράμματος.", vbOKOnly + vbCritical, "Κρίσιμο Σφάλμα")
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        End Try
    End Sub

    Private Sub BwCopyTableAbsence__DoWork(ByVal sender As Object,
                                           ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwCopyTableAbsence_.DoWork
        Dim er As Exception
        Try
            CopyTableAbsence_()
        Catch ex As Exception
            er = ex
            MsgBox("Παρουσιάστηκε σφάλμα διαβάζοντας τη βάση δεδομένων. Το πρόγραμμα θα τερατιστεί." + vbCrLf + er.Message + vbCrLf + "Ξεκινήστε ξανά το πρόγραμμα. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με το διαχειριστή του προγράμματος.", vbOKOnly + vbCritical, "Κρίσιμο Σφάλμα")
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when My.Settings.local is False. It reads the Absence table in pages and merges
    ''' them into Absence_ by AbsenceID.
    ''' </summary>
    Private Sub BwCopyTableAbsentsForAllTeachers_DoWork(sender As Object, e As DoWorkEventArgs) Handles bwCopyTableAbsentsForAllTeachers.DoWork

        Dim er As Exception
        Try
            If Not My.Settings.local Then
                Dim sql As String
                Dim dtAbsents As DataTable
                Dim dtAbsentAP As DataTable = Nothing
                sql = "SELECT COUNT(*) AS CountOfAbsence FROM Absence"
                dtAbsents = RunSqlAccessR(sql, -10, 0)
                Dim absenceCount As Integer = CInt(dtAbsents.Rows(0)("CountOfAbsence"))
                Dim TotalRows As Integer = 10000
                Dim RowStart As Integer = 0
                Dim RowEnd As Integer = RowStart
                ' Pages are inclusive ROW_NUMBER ranges: 0–10000, then 10001–20001, and so on,
                ' stepping by TotalRows + 1 so no row is read twice. With 25000 rows there are
                ' three pages, reporting 40, 80 and then 120, which is capped at 100. The loop
                ' stops when RowStart reaches 30003. With a count of zero it still runs once and
                ' reports 100.
                Do Until RowStart > absenceCount
                    RowEnd = RowEnd + TotalRows
                    ' Progress is the share of rows requested so far, floored and capped at 100
                    ' because the last page usually runs past the row count.
                    bwCopyTableAbsentsForAllTeachers.ReportProgress(CInt(If(Int(RowEnd / absenceCount * 100) < 100, Int(RowEnd / absenceCount * 100), 100)))
                    sql = "SELECT * FROM(SELECT *, ROW_NUMBER() OVER (ORDER BY AbsenceID) As RowNum From Absence) AS MyDerivedTable WHERE MyDerivedTable.RowNum BETWEEN " + RowStart.ToString + " And " + (RowStart + TotalRows).ToString
                    If IsNothing(dtAbsentAP) Then
                        dtAbsentAP = RunSqlAccessR(sql, -10, 0)
                    Else
                        ' The primary key has to be set before Merge so that incoming rows are
                        ' matched by AbsenceID. Without it, rows are only appended.
                        dtAbsentAP.PrimaryKey = New DataColumn() {dtAbsentAP.Columns("AbsenceID")}
                        dtAbsentAP.Merge(CType(RunSqlAccessR(sql, -10, 0), DataTable))
                    End If
                    RowStart = RowStart + (TotalRows + 1)
                Loop
                ' Merging into Absence_ on AbsenceID updates rows that already exist and adds new
                ' ones, instead of replacing the table.
                Absence_.PrimaryKey = New DataColumn() {Absence_.Columns("AbsenceID")}
                Absence_.Merge(dtAbsentAP)
            End If
        Catch ex As Exception
            er = ex
            MsgBox("Παρουσιάστηκε σφάλμα διαβάζοντας τη βάση δεδομένων. Το πρόγραμμα θα τερατιστεί." + vbCrLf + er.Message + vbCrLf + "Ξεκινήστε ξανά το πρόγραμμα. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με το διαχειριστή του προγράμματος.", vbOKOnly + vbCritical, "Κρίσιμο Σφάλμα")
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        End Try

    End Sub

    Private Sub BwCopyTableStudents__DoWork(ByVal sender As Object,
                                            ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwCopyTableStudents_.DoWork
        ' Same error pattern as the other copy workers: the exception is kept in er and shown with
        ' its message, then the form is closed on the UI thread.
        Dim er As Exception
        Try
            CopyTableStudents_()
        Catch ex As Exception
            er = ex
            MsgBox("Παρουσιάστηκε σφάλμα διαβάζοντας τη βάση δεδομένων. Το πρόγραμμα θα τερατιστεί." + vbCrLf + er.Message + vbCrLf + "Ξεκινήστε ξανά το πρόγραμμα. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με το διαχειριστή του προγράμματος.", vbOKOnly + vbCritical, "Κρίσιμο Σφάλμα")
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        End Try
    End Sub

    Private Sub BwCopyTableStudentChoices__DoWork(ByVal sender As Object,
                                                  ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwCopyTableStudentChoices_.DoWork
        Dim er As Exception
        Try
            CopyTableStudentChoices_()
        Catch ex As Exception
            er = ex
            MsgBox("Παρουσιάστηκε σφάλμα διαβάζοντας τη βάση δεδομένων. Το πρόγραμμα θα τερατιστεί." + vbCrLf + er.Message + vbCrLf + "Ξεκινήστε ξανά το πρόγραμμα. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με το διαχειριστή του προγράμματος.", vbOKOnly + vbCritical, "Κρίσιμο Σφάλμα")
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        End Try
    End Sub

    Private Sub BwCopyTableTimeTable__DoWork(ByVal sender As Object,
                                             ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwCopyTableTimeTable_.DoWork
        Dim er As Exception
        Try
            ' Copies the timetable on the worker thread. Any failure ends the program through the
            ' same message box and UI-thread close.
            CopyTableTimeTable_()
        Catch ex As Exception
            er = ex
            MsgBox("Παρουσιάστηκε σφάλμα διαβάζοντας τη βάση δεδομένων. Το πρόγραμμα θα τερατιστεί." + vbCrLf + er.Message + vbCrLf + "Ξεκινήστε ξανά το πρόγραμμα. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με το διαχειριστή του προγράμματος.", vbOKOnly + vbCritical, "Κρίσιμο Σφάλμα")
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        End Try
    End Sub

    Private Sub BwCopytblDeclareTestTable__DoWork(ByVal sender As Object,
                                                  ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwCopytblDeclareTestTable_.DoWork
        Dim er As Exception
        Try
            CopytblDeclareTestTable_()
        Catch ex As Exception
            er = ex
            MsgBox("Παρουσιάστηκε σφάλμα διαβάζοντας τη βάση δεδομένων. Το πρόγραμμα θα τερατιστεί." + vbCrLf + er.Message + vbCrLf + "Ξεκινήστε ξανά το πρόγραμμα. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με το διαχειριστή του προγράμματος.", vbOKOnly + vbCritical, "Κρίσιμο Σφάλμα")
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        End Try
    End Sub

    Private Sub BwCopytblUsersTable__DoWork(ByVal sender As Object,
                                            ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwCopytblUsersTable_.DoWork
        Dim er As Exception
        Try
            CopytblUsersTable_()
        Catch ex As Exception
            er = ex
            MsgBox("Παρουσιάστηκε σφάλμα διαβάζοντας τη βάση δεδομένων. Το πρόγραμμα θα τερατιστεί." + vbCrLf + er.Message + vbCrLf + "Ξεκινήστε ξανά το πρόγραμμα. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με το διαχειριστή του προγράμματος.", vbOKOnly + vbCritical, "Κρίσιμο Σφάλμα")
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        End Try
    End Sub

    Private Sub BwCopyTableSettings__DoWork(ByVal sender As Object,
                                            ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwCopyTableSettings_.DoWork
        Dim er As Exception
        Try
            ' The settings copy follows the same worker pattern: any exception shows the critical
            ' message and closes the main form through BeginInvoke.
            CopyTableSettings_()
        Catch ex As Exception
            er = ex
            MsgBox("Παρουσιάστηκε σφάλμα διαβάζοντας τη βάση δεδομένων. Το πρόγραμμα θα τερατιστεί." + vbCrLf + er.Message + vbCrLf + "Ξεκινήστε ξανά το πρόγραμμα. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με το διαχειριστή του προγράμματος.", vbOKOnly + vbCritical, "Κρίσιμο Σφάλμα")
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        End Try
    End Sub

    Private Sub BwCopyTableTeachers__DoWork(ByVal sender As Object,
                                            ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwCopyTableTeachers_.DoWork
        Dim er As Exception
        Try
            CopyTableTeachers_()
        Catch ex As Exception
            er = ex
            MsgBox("Παρουσιάστηκε σφάλμα διαβάζοντας τη βάση δεδομένων. Το πρόγραμμα θα τερατιστεί." + vbCrLf + er.Message + vbCrLf + "Ξεκινήστε ξανά το πρόγραμμα. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με το διαχειριστή του προγράμματος.", vbOKOnly + vbCritical, "Κρίσιμο Σφάλμα")
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        End Try
    End Sub

    Private Sub BwCopyTableActivities__DoWork(ByVal sender As Object,
                                              ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwCopyTableActivities_.DoWork
        Dim er As Exception
        Try
            ' Copies the activities table on the worker thread and reports failures the same way
            ' as the other copy handlers.
            CopyTableActivities_()
        Catch ex As Exception
            er = ex
            MsgBox("Παρουσιάστηκε σφάλμα διαβάζοντας τη βάση δεδομένων. Το πρόγραμμα θα τερατιστεί." + vbCrLf + er.Message + vbCrLf + "Ξεκινήστε ξανά το πρόγραμμα. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με το διαχειριστή του προγράμματος.", vbOKOnly + vbCritical, "Κρίσιμο Σφάλμα")
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        End Try
    End Sub

#End Region

End Class
