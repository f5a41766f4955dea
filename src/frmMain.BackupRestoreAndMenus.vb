' Implements the main form's administrative and navigation menu actions: a full SQL Server backup
' and restore through a shared backup folder, plus handlers that open the program's other dialogs.
' Backup asks the server to write Absence.bak into the folder taken from the decrypted
' DatabasePath setting and polls until the file appears. It then gzips the file with Compress,
' copies the .gz to the user's chosen location and unpacks it there with Decompress, so the user
' ends up with a plain .bak. Restore goes the other way: it copies a plain .bak into the same
' folder, switches the database to single-user and restores it, then rebuilds the DatabaseLogin
' principal and restarts the program. Both need the folder reachable from the client and from the
' SQL Server service at once, and both grant the service account full control over it first. The
' worker-completion handler enables backup and restore only when My.Settings.local is True, and
' automatic backup runs only in that case.
Imports System.IO
Imports System.Net.Security
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports System.Threading
Imports System.Net
Imports System.IO.Compression

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "ΔΙΑΧΕΙΡΙΣΗ"
#Region "ΔΙΑΧΕΙΡΙΣΗ ΒΑΣΗΣ ΔΕΔΟΜΕΝΩΝ"
    ''' <summary>
    ''' Takes a full copy-only backup of the current database and delivers it to a file the user
    ''' picks. The variable t is set before each stage so a failure message names the last stage
    ''' reached; for example "Error: 7" means the polling loop threw. Every stage runs inside one
    ''' Try, so any exception ends the handler with that message and resets the cursor.
    ''' </summary>
    Private Sub MsMainMenu_Admin_AdminSettings_BackUp_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_AdminSettings_BackUp.Click
        Me.Cursor = Cursors.WaitCursor
        Dim SaveFileBackup = New SaveFileDialog With {
             .Filter = "bak files (*.bak)|*.bak|All files (*.*)|*.*",
             .FilterIndex = 1,
             .RestoreDirectory = True,
             .FileName = "Absence.bak"
            }
        Dim t As Integer = 0
        Try
            If MsgBox("Η διαδικασία εφεδρικής αποθήκευσης μπορεί να διαρκέσει από μερικά δευτερόλεπτα μέχρι και αρκετά λεπτά (σε αργό δίκτυο).
Θέλετε να προχωρήσετε;", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                If SaveFileBackup.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Call ConnectToRemoteServer()
                    t = 1
                    Dim wc As New System.Net.WebClient
                    ' sPath is the shared backup folder from the decrypted DatabasePath setting.
                    ' Because "Absence.bak" and "Absence.bak.gz" are appended to it directly, it
                    ' has to end with a path separator; for example "\\SRV\Share\" gives
                    ' "\\SRV\Share\Absence.bak".
                    Dim sPath As String = Decrypt(My.Settings.DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER")
                    Dim DestFileName As String = SaveFileBackup.FileName
                    Dim SqlCommand As String
                    Dim ServiceAccount As Object
                    Dim SQLBackupPath As String
                    Dim FinalPath As String
                    Dim BackUpDirectory As System.IO.DirectoryInfo
                    Dim SQLCreateFinished As Boolean
                    Dim BackUpCreateTime As System.Diagnostics.Stopwatch
                    ' The instance name is read from the class-level DataSource, between the first
                    ' backslash and the first comma; for example "PC01\SQLEXPRESS,1433" gives
                    ' "SQLEXPRESS". A DataSource without a backslash throws here and is reported
                    ' as step 1. Single quotes are doubled so the name stays inside the SQL string
                    ' literal.
                    SqlCommand = "SELECT  DSS.service_account FROM    sys.dm_server_services AS DSS WHERE DSS.servicename='SQL Server (" & Replace(Split(Split(DataSource, "\")(1), ",")(0), "'", "''") & ")';"
                    ' Rows(0) throws when no service matches, which also ends the backup with step
                    ' 1.
                    ServiceAccount = RunSqlAccessR(SqlCommand, -10, 0).Rows(0).Item(0)
                    t = 2
                    ' The SQL Server service, not the client, writes the .bak file, so its account
                    ' gets full control of the folder before the BACKUP statement runs.
                    Call AddFileSecurity(sPath, ServiceAccount, "FullControl")
                    t = 3
                    SQLBackupPath = sPath
                    ' A path not starting with "\\" is taken as relative to the program folder;
                    ' for example "Backup\" becomes StartupPath & "\Backup\". A UNC path is used
                    ' as is. The server and the client must both resolve this same location.
                    If Not Microsoft.VisualBasic.Left(sPath, 2) = "\\" Then
                        SQLBackupPath = Application.StartupPath + "\" + sPath
                    End If
                    t = 4
                    ' Any "]" in the catalog name is doubled to keep it inside the bracketed
                    ' identifier. COPY_ONLY keeps this backup out of the server's regular backup
                    ' sequence, and INIT overwrites earlier backup sets in an existing
                    ' Absence.bak.
                    SqlCommand = "BACKUP DATABASE [" & Replace(InitialCatalog, "]", "]]") & "] TO  DISK = N'" + Replace(SQLBackupPath, "'", "''") + "Absence.bak' WITH COPY_ONLY, NOFORMAT, INIT,  NAME = N'Absence-Full Database Backup', SKIP, NOREWIND, NOUNLOAD,  STATS = 10"
                    RunSqlAccessR(SqlCommand, -10, 0)
                    t = 5
                    FinalPath = SQLBackupPath
                    BackUpDirectory = New System.IO.DirectoryInfo(FinalPath)
                    t = 6
                    SQLCreateFinished = False
                    BackUpCreateTime = New System.Diagnostics.Stopwatch()
                    Dim FileInfo As System.IO.FileInfo()
                    BackUpCreateTime.Start()
                    t = 7
                    ' Polls the folder for up to two minutes until Absence.bak shows up. The file
                    ' found is gzipped next to itself as Absence.bak.gz and the original is
                    ' deleted; Compress has closed both its streams on return, so its own handles
                    ' do not block the delete. Only an exact name match counts, so a leftover
                    ' Absence.bak.gz is never picked up here.
                    While SQLCreateFinished = False And BackUpCreateTime.Elapsed.TotalMinutes < 2
                        FileInfo = BackUpDirectory.GetFiles()
                        For Each singleFileInfo As System.IO.FileInfo In FileInfo
                            If singleFileInfo.Name = "Absence.bak" Then
                                Call Compress(singleFileInfo)
                                File.Delete(singleFileInfo.FullName)
                                SQLCreateFinished = True
                            End If
                        Next singleFileInfo
                    End While
                    t = 8
                    BackUpCreateTime.Stop()
                    t = 9
                    ' If two minutes pass without the file, the user is told it could not be found
                    ' and the handler returns early. It resets the cursor itself, because the line
                    ' after End Try is skipped.
                    If SQLCreateFinished = False Then
                        MsgBox("Η διαδικασία δημιουργίας αντιγράφου ασφαλείας Απέτυχε.
Δεν ήταν δυνατός ο εντοισμός του αρχείου *.bak στον Server.
Δοκιμάστε ξανά και αν το πρόβλημα συνεχιστεί επικοινωνήστε με το διαχειριστή του προγράμματος", MsgBoxStyle.Critical, "Αντίγραφο ασφαλείας")
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    t = 10
                    ' WebClient copies the compressed file from the backup folder to the chosen
                    ' name plus ".gz"; for example choosing "D:\Backups\Absence.bak" receives
                    ' "D:\Backups\Absence.bak.gz". Moving the gzipped file rather than the raw
                    ' backup keeps the transfer smaller.
                    wc.DownloadFile(sPath & "Absence.bak.gz", SaveFileBackup.FileName & ".gz")
                    t = 11
                    ' Removes the compressed copy left in the shared folder once it has been
                    ' copied out.
                    For Each singleFileInfo As System.IO.FileInfo In BackUpDirectory.GetFiles("*.gz")
                        If singleFileInfo.Name = "Absence.bak.gz" Then
                            File.Delete(singleFileInfo.FullName)
                        End If
                    Next singleFileInfo
                    t = 12
                    Call EndConnectToRemoteServer()
                    t = 13
                    FinalPath = SaveFileBackup.FileName
                    ' The folder of the chosen file. For example, "D:\Backups\Absence.bak" gives
                    ' "D:\Backups".
                    FinalPath = Path.GetDirectoryName(FinalPath)
                    BackUpDirectory = New System.IO.DirectoryInfo(FinalPath)

                    t = 14
                    ' Looks in the destination folder for exactly the file just copied. Decompress
                    ' writes it back without the ".gz" suffix, which gives the chosen .bak name,
                    ' and the .gz is then deleted so only the plain backup remains.
                    For Each singleFileInfo As System.IO.FileInfo In BackUpDirectory.GetFiles("*.gz")
                        If singleFileInfo.FullName = SaveFileBackup.FileName & ".gz" Then
                            Call Decompress(singleFileInfo)
                            File.Delete(singleFileInfo.FullName)
                        End If
                    Next singleFileInfo
                    t = 15
                    MsgBox("Η διαδικασία δημιουργίας αντιγράφου ασφαλείας ολοκληρώθηκε.", MsgBoxStyle.Information, "Αντίγραφο ασφαλείας")
                End If
            End If
        Catch ex As Exception
            MsgBox("Η διαδικασία δημιουργίας αντιγράφου ασφαλείας Απέτυχε.
Error: " & t & vbNewLine & ex.Message & "
Δοκιμάστε ξανά και αν το πρόβλημα συνεχιστεί επικοινωνήστε με το διαχειριστή του προγράμματος", MsgBoxStyle.Critical, "Αντίγραφο ασφαλείας")
            Me.Cursor = Cursors.Default
        End Try
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Gzips one file to the same path plus ".gz". Hidden files and files already ending in ".gz"
    ''' are skipped and produce no output. The source stream is opened before that check, so an
    ''' unreadable file throws even when it would be skipped.
    ''' </summary>
    Private Sub Compress(ByVal fi As FileInfo)
        ' Get the stream of the source file.
        Using inFile As FileStream = fi.OpenRead()
            ' Prevent compressing hidden and already compressed files.
            If (File.GetAttributes(fi.FullName) And FileAttributes.Hidden) _
                    <> FileAttributes.Hidden And fi.Extension <> ".gz" Then
                ' Create the compressed file.
                Using outFile As FileStream = File.Create(fi.FullName & ".gz")
                    ' The brackets let this local share the method's name. Disposing the
                    ' GZipStream at End Using writes the gzip trailer and closes outFile.
                    Using [Compress] As New GZipStream(outFile,
                            CompressionMode.Compress)
                        ' Copy the source file into 
                        ' the compression stream.
                        inFile.CopyTo([Compress])
                        Console.WriteLine("Compressed {0} from {1} to {2} bytes.",
                        fi.Name, fi.Length.ToString(), outFile.Length.ToString())
                    End Using
                End Using
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Reverses Compress: reads a gzip file and writes its contents to the same path without the
    ''' last extension, replacing any existing file there.
    ''' </summary>
    Private Sub Decompress(ByVal fi As FileInfo)
        ' Get the stream of the source file.
        Using inFile As FileStream = fi.OpenRead()
            ' Get original file extension, for example
            ' "doc" from report.doc.gz.
            Dim curFile As String = fi.FullName
            ' Strips fi.Extension from the end of the full path; for example
            ' "D:\Backups\Absence.bak.gz", whose extension is ".gz", becomes
            ' "D:\Backups\Absence.bak".
            Dim origName As String = curFile.Remove(curFile.Length - fi.Extension.Length)

            ' Create the decompressed file.
            Using outFile As FileStream = File.Create(origName)
                ' Disposing the decompressing stream also closes inFile, so the caller can delete
                ' the .gz as soon as this returns.
                Using Decompress As New GZipStream(inFile,
                        CompressionMode.Decompress)
                    ' Copy the decompression stream 
                    ' into the output file.
                    Decompress.CopyTo(outFile)
                    Console.WriteLine("Decompressed: {0}", fi.Name)
                End Using
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Replaces the current database with a .bak file the user picks, then restarts the program.
    ''' There is no outer Try here, so errors from the copy, the SQL steps or the file cleanup
    ''' propagate out of this event handler.
    ''' </summary>
    Private Sub MsMainMenu_Admin_AdminSettings_Restore_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_AdminSettings_Restore.Click
        Me.Cursor = Cursors.WaitCursor
        ' The picked file must be a plain .bak, which is what the backup handler leaves after
        ' unpacking; a .gz file would be copied unchanged and handed to RESTORE.
        Dim RestoreBackUp = New System.Windows.Forms.OpenFileDialog With {
 .Filter = "bak files (*.bak)|*.bak|All files (*.*)|*.*",
 .FilterIndex = 1,
 .RestoreDirectory = True,
 .FileName = "Absence.bak"
}
        If MsgBox("Η διαδικασία Ανάκτησης από εφεδρικό αντίγραφο μπορεί να διαρκέσει από μερικά δευτερόλεπτα μέχρι και αρκετά λεπτά (σε αργό δίκτυο).
Θέλετε να προχωρήσετε;", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
            If RestoreBackUp.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Call ConnectToRemoteServer()
                Dim wc As New System.Net.WebClient
                Dim sPath As String = Decrypt(My.Settings.DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER")
                Dim DestFileName As String = RestoreBackUp.FileName
                Dim SqlCommand As String
                Dim ServiceAccount As Object
                Dim DataSource As String
                Dim SQLServerVertion As String
                Dim SQLBackupPath As String
                Dim FinalPath As String
                Dim BackUpDirectory As System.IO.DirectoryInfo
                Dim SafeCatalog As String
                ' DataSource is decrypted into a local here, rather than read from the class-level
                ' value the backup handler uses.
                DataSource = Decrypt(My.Settings.DataSource, "ENCRYPTION_KEY_PLACEHOLDER")
                ' DataSource must have the form server\instance. The part after the first
                ' backslash names the instance, and the service name is built from it. For
                ' example, "PC01\SQLEXPRESS,1433" looks up "SQL Server (SQLEXPRESS)". This handler has
                ' no Try, so a DataSource without a backslash throws out of it.
                SQLServerVertion = DataSource.Split(("\"))(1).Split(","c)(0)
                SqlCommand = "SELECT  DSS.service_account FROM    sys.dm_server_services AS DSS WHERE DSS.servicename='SQL Server (" & Replace(SQLServerVertion, "'", "''") & ")';"
                ' Same lookup as in the backup handler; Rows(0) throws when no service row
                ' matches.
                ServiceAccount = RunSqlAccessR(SqlCommand, -10, 0).Rows(0).Item(0)
                ' RESTORE reads the .bak on the server side, so the service account needs access
                ' to this folder before the statement runs.
                Call AddFileSecurity(sPath, ServiceAccount, "FullControl")
                SQLBackupPath = sPath
                ' Same path rule as in the backup: anything not starting with "\\" is resolved
                ' under the program folder.
                If Not Microsoft.VisualBasic.Left(sPath, 2) = "\\" Then
                    SQLBackupPath = Application.StartupPath + "\" + sPath
                End If
                FinalPath = SQLBackupPath
                BackUpDirectory = New System.IO.DirectoryInfo(FinalPath)
                ' Copies the chosen backup into the shared folder as Absence.bak, the fixed name
                ' the RESTORE statement below reads.
                wc.DownloadFile(RestoreBackUp.FileName, sPath & "Absence.bak")
                SafeCatalog = "[" & Replace(InitialCatalog, "]", "]]") & "]"
                ' SINGLE_USER WITH ROLLBACK IMMEDIATE rolls back and disconnects other sessions so
                ' RESTORE can take the database exclusively. Both statements go through
                ' RunSqlAccessRestore, not RunSqlAccessR, and must run in this order.
                SqlCommand = "ALTER DATABASE " & SafeCatalog & " SET SINGLE_USER WITH ROLLBACK IMMEDIATE"
                RunSqlAccessRestore(SqlCommand, 0)
                SqlCommand = "RESTORE DATABASE " & SafeCatalog & " FROM  DISK = N'" + Replace(SQLBackupPath, "'", "''") + "Absence.bak'"
                RunSqlAccessRestore(SqlCommand, 0)
                ' Deletes the copied Absence.bak from the shared folder after the restore
                ' statement has returned.
                For Each singleFileInfo As System.IO.FileInfo In BackUpDirectory.GetFiles("*.bak")
                    If singleFileInfo.Name = "Absence.bak" Then
                        File.Delete(singleFileInfo.FullName)
                    End If
                Next singleFileInfo
                Call EndConnectToRemoteServer()
                ' Unless the current login is DatabaseLogin itself, the DatabaseLogin database
                ' user and server login are dropped and created again. The new user is mapped to
                ' the new login and placed in db_denydatareader and db_denydatawriter, which deny
                ' direct table reads and writes; CreateStoredProcedure runs afterwards. The empty
                ' Catch means any failure in this block is ignored and the success message still
                ' appears.
                Try
                    If Not UserID = "DatabaseLogin" Then
                        SqlCommand = "If EXISTS(SELECT * FROM sys.database_principals WHERE name = N'DatabaseLogin') DROP USER [DatabaseLogin]"
                        RunSqlAccessR(SqlCommand, -10, 0)
                        SqlCommand = "If EXISTS(SELECT name FROM master.sys.server_principals WHERE name = 'DatabaseLogin') DROP LOGIN [DatabaseLogin]"
                        RunSqlAccessR(SqlCommand, -10, 0)
                        ' The login's default database is the bracket-escaped catalog, and each IF
                        ' NOT EXISTS guard skips creation when that principal already exists.
                        SqlCommand = "If NOT EXISTS(SELECT name FROM master.sys.server_principals WHERE name = 'DatabaseLogin') CREATE LOGIN DatabaseLogin  WITH  Password = 'DATABASE_LOGIN_PASSWORD_PLACEHOLDER',  DEFAULT_DATABASE = " & SafeCatalog & ", DEFAULT_LANGUAGE = us_english, CHECK_POLICY = OFF, CHECK_EXPIRATION = OFF " &
                                           "If NOT EXISTS(SELECT * FROM sys.database_principals WHERE name = N'DatabaseLogin') create user DatabaseLogin from login DatabaseLogin; exec sp_addrolemember 'db_denydatareader', 'DatabaseLogin'; exec sp_addrolemember 'db_denydatawriter', 'DatabaseLogin';"
                        RunSqlAccessR(SqlCommand, -10, 0)
                        CreateStoredProcedure()
                    End If
                Catch ex As Exception

                End Try
                ' The main form closes first, and then Melvirel.exe is started by its bare file
                ' name.
                MsgBox("Η διαδικασία Ανάκτησης ολοκληρώθηκε." & vbNewLine & "Η εφαρμογή θα επανεκκινήσει.", MsgBoxStyle.Information, "Ανάκτηση αντιγράφου ασφαλείας")
                Me.Close()
                Process.Start("Melvirel.exe")
            End If
        End If
        ' Reached when the user declines the prompt or cancels the file dialog; after a restore
        ' the form has already been closed.
        Me.Cursor = Cursors.Default
    End Sub
#End Region
#Region "Μετατροπή Συνδρομής Σε Excel"
    ''' <summary>
    ''' frmShowSynd is the form's default instance. Disposing it after the modal dialog closes means
    ''' the next menu click gets a fresh instance with reset state; the other default-instance
    ''' handlers in this file follow the same show-then-dispose pattern.
    ''' </summary>
    Private Sub MsMainMenu_Admin_AdminSettings_ExportSynd2Excel_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_AdminSettings_ExportSynd2Excel.Click
        frmShowSynd.ShowDialog()
        frmShowSynd.Dispose()
    End Sub
#End Region
#Region "Αποτέλεσμα ανωνύμων ελέγχων ύλης"
    ''' <summary>
    ''' Runs on the BackgroundWorker's thread, so SendUsageStatistics must not touch form controls
    ''' directly.
    ''' </summary>
    Private Sub BwSendUsageStatistics_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwSendUsageStatistics.DoWork
        Call SendUsageStatistics()
    End Sub
    Private Sub MsMainMenu_Admin_AdminSettings_OrphanTmSynd_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_AdminSettings_OrphanTmSynd.Click
        Me.Cursor = Cursors.WaitCursor
        frmOrphanTests.ShowDialog()
        frmOrphanTests.Dispose()
        Me.Cursor = Cursors.Default
    End Sub
#End Region
#Region "Διαγραφή Μη Μαθητών"
    Private Sub MsMainMenu_Admin_AdminSettings_DeleteNonStudents_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_AdminSettings_DeleteNonStudents.Click
        frmRemoveNonTeachers.ShowDialog()
        frmRemoveNonTeachers.Dispose()
    End Sub
#End Region
#Region "Special Duties / Alternate Changes"
    Private Sub MsMainMenu_Admin_ViewEditSpecialDuties_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_ViewEditSpecialDuties.Click
        ' The Admin menu passes True here and the Search handler passes False to the same form.
        ' This instance is released but not disposed.
        Dim Frm = New FrmViewEditSpecialDuties(True)
        Frm.ShowDialog()
        Frm = Nothing
    End Sub

    Private Sub MsMainMenu_Admin_ViewAlternateChanges_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_ViewAlternateChanges.Click
        Dim Frm = New frmViewAlternateChanges()
        Frm.ShowDialog()
        Frm.Dispose()
    End Sub
#End Region
#End Region

#Region "Substitutes"
    ''' <summary>
    ''' Both copy routines run, absent teachers first, before the substitutes form opens; the View
    ''' and My Substitutes handlers repeat the same two calls in the same order.
    ''' </summary>
    Private Sub MsMainMenu_Substitutes_Create_Click(sender As Object, e As EventArgs) Handles msMainMenu_Substitutes_Create.Click
        CopyTableAbscentTeachers_()
        CopyTableSubstitutes_()
        Dim Frm = New FrmSubstitutes()
        Frm.ShowDialog()
        Frm.Dispose()
    End Sub

    Private Sub MsMainMenu_Substitutes_View_Click(sender As Object, e As EventArgs) Handles msMainMenu_Substitutes_View.Click
        Me.Cursor = Cursors.WaitCursor
        CopyTableAbscentTeachers_()
        CopyTableSubstitutes_()
        ' Reuses FrmSubstitutes as a read-only view: every top-level control is hidden, a fixed
        ' set is shown again, and the grid is disabled so it cannot be edited.
        Dim Frm = New FrmSubstitutes()
        For Each ctrl As Control In Frm.Controls
            ctrl.Visible = False
        Next ctrl
        Frm.DateTimePicker1.Visible = True
        Frm.dgvAbscent.Visible = True
        Frm.dgvAbscent.Enabled = False
        Frm.cmdExportToExcel.Visible = True
        Frm.cmdPrint.Visible = True
        Frm.cmdPrint2.Visible = True
        Frm.MenuStrip1.Visible = True
        Frm.dgvAbscent.Left = 0
        Frm.dgvAbscent.Width = Frm.Width
        ' Places the grid 30 pixels under the export button and lets it fill the rest of the form.
        ' For example, a button with Top 10 and Height 25 gives grid Top 65, and on a
        ' 600-pixel-high form a Height of 535. Anchoring on all four sides keeps the grid sized
        ' when the form is resized.
        Frm.dgvAbscent.Top = Frm.cmdExportToExcel.Top + Frm.cmdExportToExcel.Height + 30
        Frm.dgvAbscent.Height = Frm.Height - Frm.dgvAbscent.Top
        Frm.dgvAbscent.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Frm.ShowDialog()
        Frm = Nothing
        Me.Cursor = Cursors.Default
    End Sub
#End Region

#Region "Help"
    Private Sub MsMainMenu_Help_About_Click(sender As Object, e As EventArgs) Handles msMainMenu_Help_About.Click
        Me.Cursor = Cursors.WaitCursor
        frmAbout.ShowDialog()
        frmAbout.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MsMainMenu_MouseMove(sender As Object, e As MouseEventArgs) Handles msMainMenu.MouseMove
    End Sub
#End Region

#Region "Search"
    Private Sub MsMainMenu_Search_Room_Click(sender As Object, e As EventArgs) Handles msMainMenu_Search_Room.Click
        Dim Frm = New frmTTRooms()
        Frm.ShowDialog()
        Frm = Nothing
    End Sub

    Private Sub MsMainMenu_Search_Student_Click(sender As Object, e As EventArgs) Handles msMainMenu_Search_Student.Click
        Dim Frm = New FrmTTStudents()
        Frm.ShowDialog()
        Frm = Nothing
    End Sub

    Private Sub MsMainMenu_Search_Teacher_Click(sender As Object, e As EventArgs) Handles msMainMenu_Search_Teacher.Click
        Dim Frm = New frmTTTeacher()
        Frm.ShowDialog()
        Frm = Nothing
    End Sub

    Private Sub MsMainMenu_Search_SpecialDuties_Click(sender As Object, e As EventArgs) Handles msMainMenu_Search_SpecialDuties.Click
        Dim Frm = New FrmViewEditSpecialDuties(False)
        Frm.ShowDialog()
        Frm = Nothing
    End Sub
#End Region

#Region "Offense"
    Private Sub MsMainMenu_Offense_New_Click(sender As Object, e As EventArgs) Handles msMainMenu_Offense_New.Click
        Dim Frm = New Frmoffense(-1)
        Frm.ShowDialog()
        Frm = Nothing
    End Sub

    Private Sub MsMainMenu_Offense_Open_Click(sender As Object, e As EventArgs) Handles msMainMenu_Offense_Open.Click
        Dim Frm = New frmViewEditOffences(-1)
        Frm.ShowDialog()
        Frm.Dispose()
    End Sub

    Private Sub MsMainMenu_Offense_History_Click(sender As Object, e As EventArgs) Handles msMainMenu_Offense_History.Click
        Dim Frm = New FrmViewStudentPunishments(0, False)
        Frm.ShowDialog()
        Frm.Dispose()
    End Sub
#End Region

#Region "Παιδαγωγικές Ομάδες"
    Private Sub MsMainMenu_PO_EnterData_Click(sender As Object, e As EventArgs) Handles msMainMenu_PO_EnterData.Click
        Dim Frm = New frmPaidagogikesOmades()
        Frm.ShowDialog()
        Frm.Dispose()
    End Sub

    Private Sub MsMainMenu_PO_ViewData_Click(sender As Object, e As EventArgs) Handles msMainMenu_PO_ViewData.Click
        Dim Frm = New FrmPaidagogikesOmadesOverview()
        Frm.ShowDialog()
        Frm.Dispose()
    End Sub
#End Region

#Region "ΕΚΤΥΠΩΣΗ"

    Private Sub MsMainMenu_Print_PhotoCatalog_Click(sender As Object, e As EventArgs) Handles msMainMenu_Print_PhotoCatalog.Click
        Dim frmPhotoCatalog = New frmPrintClassPhotoCatalog(-1)
        frmPhotoCatalog.ShowDialog()
        frmPhotoCatalog.Dispose()
    End Sub

#End Region

#Region "SMS"
    Private Sub MsMainMenu_SMS_Send_Click(sender As Object, e As EventArgs) Handles msMainMenu_SMS_Send.Click
        Me.Cursor = Cursors.WaitCursor
        frmSMS.ShowDialog()
        frmSMS.Dispose()
        Me.Cursor = Cursors.Default
    End Sub
#End Region
#Region "Γενικές Ρυθμίσεις"
    ''' <summary>
    ''' After the settings dialog closes, the session timeout is reloaded from the first row of
    ''' Settings and converted from minutes to seconds; for example 5 gives 300. A NULL falls back
    ''' to 10 minutes, or 600 seconds, and an empty Settings table makes Rows(0) throw.
    ''' </summary>
    Private Sub MsMainMenu_Admin_AdminSettings_GeneralSettings_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_AdminSettings_GeneralSettings.Click
        Me.Cursor = Cursors.WaitCursor
        FrmGeneralSettings.ShowDialog()
        FrmGeneralSettings.Dispose()
        Dim SqlCommand As String
        SqlCommand = "SELECT TimeOut FROM Settings"
        Dim dt As DataTable
        dt = RunSqlAccessR(SqlCommand, -10, 0)
        If Not IsDBNull(dt.Rows(0)("TimeOut")) Then
            TimeOutSeconds = dt.Rows(0)("TimeOut") * 60
        Else
            TimeOutSeconds = 10 * 60
        End If

        Me.Cursor = Cursors.Default
    End Sub
#End Region

#Region "YT Menu"
    Private Sub MsMainMenu_Print_ClassAbsence_Class_Click(sender As Object, e As EventArgs) Handles msMainMenu_Print_ClassAbsence_Class.Click
        ' Both print handlers open frmPrintClassAbsenceSheet and differ only in ClassTeacher: 1
        ' here and 2 in the next.
        Dim PrintSheet As New frmPrintClassAbsenceSheet
        PrintSheet.ClassTeacher = 1
        PrintSheet.ShowDialog()
        PrintSheet.Dispose()
    End Sub
    Private Sub MsMainMenu_Print_ClassAbsence_Teacher_Click(sender As Object, e As EventArgs) Handles msMainMenu_Print_ClassAbsence_Teacher.Click
        Dim PrintSheet As New frmPrintClassAbsenceSheet
        PrintSheet.ClassTeacher = 2
        PrintSheet.ShowDialog()
        PrintSheet.Dispose()
    End Sub
    ''' <summary>
    ''' These three handlers have no Handles clause, so they run only for items attached to them at
    ''' run time. Here and in the justify handler, the class name is whatever sender.ToString
    ''' returns.
    ''' </summary>
    Private Sub MsMainMenu_YT_ClassAbsence_Item_Clicked(sender As Object, e As EventArgs)
        Me.Cursor = Cursors.WaitCursor
        Dim Frm = New frmClassTotals()
        Frm.lblClass.Text = sender.ToString
        Frm.ShowDialog()
        Frm = Nothing
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub MsMainMenu_YT_JustifyAbsence_Item_Clicked(sender As Object, e As EventArgs)
        Me.Cursor = Cursors.WaitCursor
        Dim Frm = New frmAbsenceJustify()
        Frm.YTClass = sender.ToString
        Frm.ShowDialog()
        Frm = Nothing
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub MsMainMenu_YT_StudentProfile_Class_Item_Clicked(sender As Object, e As EventArgs)
        Me.Cursor = Cursors.WaitCursor
        Dim Frm = New frmStudentProfile()
        ' sender.tag is resolved late-bound at run time, so the sender must carry the student ID
        ' in its Tag; a sender without a Tag member throws.
        Frm.StudentID = sender.tag
        Frm.ShowDialog()
        Frm = Nothing
        Me.Cursor = Cursors.Default
    End Sub
#End Region

#Region "School Name"
    Private Sub LblSchoolName_Click(sender As Object, e As EventArgs) Handles lblSchoolName.Click
        ' Only users for whom UserPrivilages returns 0 can open the school settings. The MouseMove
        ' handler shows the hand cursor under the same check, and MouseLeave restores the default.
        If UserPrivilages() = 0 Then
            Dim SetSchoolDetails = New frmSettings
            SetSchoolDetails.ShowDialog()
            SetSchoolDetails = Nothing
        End If
    End Sub

    Private Sub LblSchoolName_MouseMove(sender As Object, e As MouseEventArgs) Handles lblSchoolName.MouseMove
        If UserPrivilages() = 0 Then Me.Cursor = Cursors.Hand
    End Sub

    Private Sub LblSchoolName_MouseLeave(sender As Object, e As EventArgs) Handles lblSchoolName.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub
#End Region

    ''' <summary>
    ''' When this worker finishes, My.Settings.local decides two things. The login form's
    ''' change-school label is shown only when it is False, and the backup and restore items are
    ''' enabled only when it is True.
    ''' </summary>
    Private Sub BwChangeBackToLocal_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwChangeBackToLocal.RunWorkerCompleted
        If My.Settings.local = False Then
            FrmLogin.lblChangeSchool.Visible = True
        Else
            FrmLogin.lblChangeSchool.Visible = False
        End If
        If My.Settings.local = False Then
            msMainMenu_Admin_AdminSettings_BackUp.Enabled = False
            msMainMenu_Admin_AdminSettings_Restore.Enabled = False
        Else
            msMainMenu_Admin_AdminSettings_BackUp.Enabled = True
            msMainMenu_Admin_AdminSettings_Restore.Enabled = True
        End If
    End Sub

#Region "Menu Epilogwn"
    Private Sub MsMainMenu_Admin_AdminSettings_EditStudentSynd_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_AdminSettings_EditStudentSynd.Click
        frmEditStudentsSynd.ShowDialog()
        frmEditStudentsSynd.Dispose()
    End Sub
#End Region
#Region "Print StudentTimeTable"
    Private Sub MsMainMenu_Print_StudentTimeTable_Click(sender As Object, e As EventArgs) Handles msMainMenu_Print_StudentTimeTable.Click
        frmPrintStudentTimeTable.ShowDialog()
        frmPrintStudentTimeTable.Dispose()
    End Sub
#End Region
#Region "Print TeacherTimeTable"
    Private Sub MsMainMenu_Print_TeacherTimeTable_Click(sender As Object, e As EventArgs) Handles msMainMenu_Print_TeacherTimeTable.Click
        frmPrintTeacherTimeTable.ShowDialog()
        frmPrintTeacherTimeTable.Dispose()
    End Sub
#End Region
    Private Sub PbReport_VisibleChanged(sender As Object, e As EventArgs) Handles pbReport.VisibleChanged
        ' While pbReport is visible, the class-absence and Print5x menus are disabled; hiding it
        ' enables them again.
        If pbReport.Visible = True Then
            msMainMenu_Print_ClassAbsence.Enabled = False
            msMainMenu_Print_Print5x.Enabled = False
        Else
            msMainMenu_Print_ClassAbsence.Enabled = True
            msMainMenu_Print_Print5x.Enabled = True
        End If
    End Sub
    Private Sub BwAutoBackUp_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwAutoBackUp.DoWork
        ' Automatic backup runs on the worker's thread, and only in the local case, the same
        ' condition that enables the manual backup menu.
        If My.Settings.local = True Then
            AutoBackUpDatabase()
        End If
    End Sub
#Region "My Substitutes"
    Private Sub MsMainMenu_Substitutes_My_Click(sender As Object, e As EventArgs) Handles msMainMenu_Substitutes_My.Click
        CopyTableAbscentTeachers_()
        CopyTableSubstitutes_()
        Dim Frm = New frmSubTotals()
        ' ShowOnlyMe is set before ShowDialog, so it is already in place when the form loads.
        Frm.ShowOnlyMe = True
        Frm.ShowDialog()
        Frm.Dispose()
    End Sub
#End Region

#Region "SMS"
    ''' <summary>
    ''' Every handler from here to the end of the class shows the wait cursor while its form is
    ''' built and shown modally, and disposes the form after it closes. The cursor is reset only if
    ''' ShowDialog returns without throwing.
    ''' </summary>
    Private Sub MsMainMenu_SMS_Settings_ProviderSettings_Click(sender As Object, e As EventArgs) Handles msMainMenu_SMS_Settings_ProviderSettings.Click
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New frmSMSsettings
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MsMainMenu_SMS_Settings_EditPhoneNumbers_Click(sender As Object, e As EventArgs) Handles msMainMenu_SMS_Settings_EditPhoneNumbers.Click
        Me.Cursor = Cursors.WaitCursor
        Dim Frm = New frmEditPhoneNumbers()
        Frm.ShowDialog()
        Frm.Dispose()
        Frm = Nothing
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MsMainMenu_SMS_Settings_EditGroups_Click(sender As Object, e As EventArgs) Handles msMainMenu_SMS_Settings_EditGroups.Click
        Me.Cursor = Cursors.WaitCursor
        Dim Frm = New frmEditSMSGroups()
        Frm.ShowDialog()
        Frm.Dispose()
        Frm = Nothing
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MsMainMenu_SMS_Sent_Click(sender As Object, e As EventArgs) Handles msMainMenu_SMS_Sent.Click
        Me.Cursor = Cursors.WaitCursor
        Dim Frm = New frmSentSMS()
        Frm.ShowDialog()
        Frm.Dispose()
        Frm = Nothing
        Me.Cursor = Cursors.Default
    End Sub
#End Region

#Region "FaultReport"
    Private Sub CmdFaultReport_Click(sender As Object, e As EventArgs) Handles cmdFaultReport.Click
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New FrmFaultReport
        frm.ShowDialog()
        frm.Dispose()
        Me.Cursor = Cursors.Default
    End Sub
#End Region

#Region "Student Usernames"
    Private Sub MsMainMenu_Admin_AdminSettings_EditSyudentUsers_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_AdminSettings_EditSyudentUsers.Click
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New frmStudentUsers_CreateCodes
        frm.ShowDialog()
        frm.Dispose()
        Me.Cursor = Cursors.Default
    End Sub
#End Region

#Region "Student Access Settings"
    Private Sub MsMainMenu_Admin_AdminSettings_StudentAccessSettings_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_AdminSettings_StudentAccessSettings.Click
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New FrmStudentAccessSettings
        frm.ShowDialog()
        frm.Dispose()
        Me.Cursor = Cursors.Default
    End Sub
#End Region
#Region "Exams"
    ''' <summary>
    ''' Handles cmdExams.Click; opens FrmExams modally and disposes it afterwards.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles cmdExams.Click
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New FrmExams
        frm.ShowDialog()
        frm.Dispose()
        Me.Cursor = Cursors.Default
    End Sub
#End Region
#Region "Student Registration"
    Private Sub CmdRegistration_Click(sender As Object, e As EventArgs) Handles cmdRegistration.Click
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New frmRegistration_RegisterStudent
        frm.ShowDialog()
        frm.Dispose()
        Me.Cursor = Cursors.Default
    End Sub
#End Region

    Private Sub CmdExcusePermit_Click(sender As Object, e As EventArgs) Handles cmdExcusePermit.Click
        Me.Cursor = Cursors.WaitCursor
        Dim frm = New FrmExcusePermit()
        frm.ShowDialog()
        frm.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

End Class
