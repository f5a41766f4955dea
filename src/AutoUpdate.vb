' Decides at startup whether a newer build of the application exists and, if so, downloads a
' separate updater executable and launches it with pipe-joined arguments describing what to
' install. Each source publishes a version file of the form "version|file", which is split on "|"
' and compared against the running version with VersionCompare. validPathSelected must run first:
' it tries the candidate URL sets in order, falls back once to extra sets read from a database
' table, and leaves the chosen set in the four path fields. FetchFromRemoteServerToLocal reads
' those same fields later, and it and CopyThisToLocalServer keep a shared folder, built from the
' decrypted DatabasePath setting, in step with the remote copy.
Imports System.IO  'To use StreamReader
Imports System.Net 'To use WebClient
Imports System.Reflection
Imports System.Windows.Forms

Public Class AutoUpdate
    ''' <summary>
    ''' Start-up values built from UpdateUrl; validPathSelected overwrites all four with whichever
    ''' candidate set it is testing.
    ''' </summary>
    Private AutoUpdatePath As String = My.Settings.UpdateUrl & "autoupdate/AutoUpdate.exe"
    Private AutoUpdateUpdatePath As String = My.Settings.UpdateUrl & "autoupdate/AutoUpdate.dat"
    Private AbsencePath As String = My.Settings.UpdateUrl & "absence/Absence.exe"
    Private AbsenceUpdatePath As String = My.Settings.UpdateUrl & "absence/Update.dat"

    ''' <summary>
    ''' The four arrays are parallel: index i of each forms one source set (index 0 the mirror,
    ''' index 1 the primary URL). validPathSelected indexes all four with the same i, so they must
    ''' always keep the same length.
    ''' </summary>
    Private t_AutoUpdatePath() As String = {My.Settings.UpdateMirrorUrl & "AutoUpdate.exe?raw=1", My.Settings.UpdateUrl & "autoupdate/AutoUpdate.exe"}
    Private t_AutoUpdateUpdatePath() As String = {My.Settings.UpdateMirrorUrl & "AutoUpdate.dat?dl=0", My.Settings.UpdateUrl & "autoupdate/AutoUpdate.dat"}
    Private t_AbsencePath() As String = {My.Settings.UpdateMirrorUrl & "Absence.exe?dl=1", My.Settings.UpdateUrl & "absence/Absence.exe"}
    Private t_AbsenceUpdatePath() As String = {My.Settings.UpdateMirrorUrl & "Update.dat?", My.Settings.UpdateUrl & "absence/Update.dat"}

    Private Function validPathSelected() As Boolean
        Dim sr As StreamReader = Nothing
        Dim p As New Net.WebClient
        Dim validPath As Boolean = False
        Dim RetrieveDbPathsFromCloud As Boolean = False
        Dim i As Integer = 0
        ' The bound is re-read on every pass, so sets appended by getPathsFromRemoteDatabase are
        ' tried in later iterations.
        While validPath = False And i < t_AbsenceUpdatePath.Length
            AbsenceUpdatePath = t_AbsenceUpdatePath(i)
            AutoUpdatePath = t_AutoUpdatePath(i)
            AutoUpdateUpdatePath = t_AutoUpdateUpdatePath(i)
            AbsencePath = t_AbsencePath(i)
            Try
                sr = New StreamReader(p.OpenRead(AbsenceUpdatePath), System.Text.Encoding.Default)
                Dim VersionString As String = sr.ReadToEnd()
                sr.Close()
                If VersionString <> "" Then
                    Dim tmpstr() As String = Split(VersionString, "|")
                    If tmpstr.Length = 2 AndAlso tmpstr(0).Length < 20 Then
                        validPath = True
                    Else
                        validPath = False
                        i += 1
                    End If
                Else
                    i += 1
                End If
            Catch ex As Exception
                validPath = False
                i += 1
            End Try
            ' Once every known set has failed, the database is queried one time only, guarded by
            ' the flag. If it appends nothing, i already equals the length and the loop ends.
            If i = t_AbsencePath.Length And validPath = False And RetrieveDbPathsFromCloud = False Then
                'All known paths have been checked and no path was found
                'So, get new paths from db if exists (can be saved from usagestats)
                getPathsFromRemoteDatabase()
                RetrieveDbPathsFromCloud = True
            End If
        End While
        Return validPath
    End Function
    ''' <summary>
    ''' Ensures the UsageStatistics database and the tblUpdateSettings table exist, creating them
    ''' when the lookups return no rows. It then appends each table row whose four path columns are
    ''' all non-empty to the candidate arrays. Any exception is swallowed, so the arrays keep
    ''' whatever was appended before the failure.
    ''' </summary>
    Private Sub getPathsFromRemoteDatabase()
        Try
            Dim sqlCmd As String
            Dim dt As DataTable
            Dim myConnectionString As String = IC_Public_B
            Dim myUID As String = UID_Public
            Dim myPWD As String = PSW_Public
            ' The server is chosen by comparing this machine's public IP: an exact match with
            ' IP_Public selects DS_Local, and anything else selects DS_Public.
            Dim dbserver As String = GetPublicIP()
            Dim dbTarget As String = DS_Public
            If dbserver = IP_Public Then
                dbTarget = DS_Local
            End If

            Dim myDbName As String = "N'UsageStatistics'"
            ' Matches the database name either bare or wrapped in square brackets.
            sqlCmd = "SELECT name FROM master.dbo.sysdatabases WHERE ('[' + name + ']' = " & myDbName & " OR name = " & myDbName & ")"
            dt = RunSqlOnRemoteServer(sqlCmd, dbTarget, myConnectionString, myUID, myPWD, 0)

            If dt.Rows.Count = 0 Then
                'Create UsageStatistics Database
                sqlCmd = "CREATE DATABASE UsageStatistics;"
                RunSqlOnRemoteServer(sqlCmd, dbTarget, myConnectionString, myUID, myPWD, 0)
            End If

            ' The table-level steps below use a different connection string from the
            ' database-level steps above.
            myConnectionString = IC_Public_A
            'Check if Table tblUpdateSettings Exists
            sqlCmd = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[tblUpdateSettings]') AND TYPE IN (N'U')"
            dt = RunSqlOnRemoteServer(sqlCmd, dbTarget, myConnectionString, myUID, myPWD, 0)
            If dt.Rows.Count = 0 Then
                'Create tblUpdateSettings Table
                sqlCmd = "CREATE TABLE tblUpdateSettings (tblUpdateSettingsID int IDENTITY (1,1) NOT NULL PRIMARY KEY, AutoUpdatePath varchar(MAX), AutoUpdateUpdatePath varchar(MAX), AbsencePath varchar(MAX), AbsenceUpdatePath varchar(MAX), sMessage varchar(MAX))"
                RunSqlOnRemoteServer(sqlCmd, dbTarget, myConnectionString, myUID, myPWD, 0)
            End If

            sqlCmd = "SELECT * FROM tblUpdateSettings"

            dt = RunSqlOnRemoteServer(sqlCmd, dbTarget, myConnectionString, myUID, myPWD, 0)
            For Each row As DataRow In dt.Rows
                ' Only rows with all four columns filled are taken, so the four arrays grow
                ' together and stay index-aligned.
                If row.Item("AutoUpdatePath").ToString <> "" And row.Item("AutoUpdateUpdatePath").ToString <> "" And row.Item("AbsencePath").ToString <> "" And row.Item("AbsenceUpdatePath").ToString <> "" Then
                    ' ReDim Preserve with the current Length adds exactly one slot. For example, a
                    ' length of 2 becomes indices 0 to 2, and the row value goes into index 2.
                    ReDim Preserve t_AutoUpdatePath(t_AutoUpdatePath.Length)
                    t_AutoUpdatePath(t_AutoUpdatePath.Length - 1) = row.Item("AutoUpdatePath")
                    ReDim Preserve t_AutoUpdateUpdatePath(t_AutoUpdateUpdatePath.Length)
                    t_AutoUpdateUpdatePath(t_AutoUpdateUpdatePath.Length - 1) = row.Item("AutoUpdateUpdatePath")
                    ReDim Preserve t_AbsencePath(t_AbsencePath.Length)
                    t_AbsencePath(t_AbsencePath.Length - 1) = row.Item("AbsencePath")
                    ReDim Preserve t_AbsenceUpdatePath(t_AbsenceUpdatePath.Length)
                    t_AbsenceUpdatePath(t_AbsenceUpdatePath.Length - 1) = row.Item("AbsenceUpdatePath")
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the caller should stop: the updater was started or the error path ran.
    ''' Returns False when the program should continue. CommandLine receives the process command
    ''' line with the restart marker removed.
    ''' </summary>
    Public Function CheckForUpdate(ByRef CommandLine As String) As Boolean
        ' This marker is appended to the updater's arguments. Its presence in this process's
        ' command line is treated as a relaunch after an update.
        Dim RestartCommand As String = "&**#@!"
        'Check for Local Update
        Dim local_AbsenceUpdatePath = "update.dat"
        Dim local_AbsencePath = "Melvirel.exe"

        Dim dbName As String = Assembly.GetExecutingAssembly.GetName.Name
        Dim DatabasePath As String = Decrypt(My.Settings.DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER")
        Dim searchfolder As String = DatabasePath & dbName & "\"
        CommandLine = Replace(Command(), RestartCommand, "")
        'Remove Command for restart if exists
        If InStr(Command, RestartCommand) > 0 Then
            Try
                ' After a relaunch the downloaded updater is no longer needed; a failed delete is
                ' ignored, and no update check runs.
                File.Delete(Application.StartupPath() + "\autoupdate.exe")
            Catch ex As Exception

            End Try

            Return False
        End If
        'Check if valid databases path are selected
        If validPathSelected() Then

            Try
                Dim wclient As WebClient = New WebClient()
                Dim srAbsence As StreamReader = Nothing

                Dim local As Boolean = My.Settings.local

                ' Local mode first tries update.dat in the shared folder; if opening it throws,
                ' the code falls back to the remote source.
                If local Then
                    Try
                        srAbsence = New StreamReader(wclient.OpenRead(searchfolder & local_AbsenceUpdatePath), System.Text.Encoding.Default)
                    Catch ex As Exception
                        local = False
                    End Try
                End If
                ' In remote mode the two variables are reused: DatabasePath becomes the updater
                ' URL and searchfolder becomes the application URL, so the later steps serve both
                ' modes.
                If Not local Then
                    DatabasePath = AutoUpdatePath
                    searchfolder = AbsencePath
                End If

                If Not local Then
                    'Check for Remote Update
                    srAbsence = New StreamReader(wclient.OpenRead(AbsenceUpdatePath), System.Text.Encoding.Default)
                    ' Persists local = False, so later runs skip the shared-folder attempt until
                    ' the error handler sets it back to True.
                    My.Settings.local = local
                    My.Settings.Save()
                End If

                Dim strAbsence As String = srAbsence.ReadToEnd()
                srAbsence.Close()

                If strAbsence <> "" Then
                    Dim strAbsencetmp() As String = Split(strAbsence, "|")
                    If VersionCompare(strAbsencetmp(0), Application.ProductVersion) = 1 Then
                        ' Arguments, in order: this executable's path, the source folder or URL,
                        ' the file name taken from the version file, the restart marker, and the
                        ' original command line.
                        Dim FileToStart As String = Application.ExecutablePath & "|" & searchfolder & "|" & strAbsencetmp(1) & "|" & RestartCommand & "|" & Command()
                        If local Then
                            Dim h_local As Boolean = True
                            Try
                                ' The shared executable must load as an assembly. If it does not,
                                ' GoTo skips the launch, and the function falls off its end
                                ' returning False.
                                Dim AsmName As AssemblyName = AssemblyName.GetAssemblyName(searchfolder & local_AbsencePath)
                            Catch ex As System.IO.FileNotFoundException
                                h_local = False
                            Catch ex As System.BadImageFormatException
                                h_local = False
                            Catch ex As System.IO.FileLoadException
                                h_local = False
                            End Try
                            If h_local Then
                                ' In local mode DatabasePath is a folder and the updater name is
                                ' appended. In remote mode (below) it is already the updater's
                                ' full URL.
                                wclient.DownloadFile(DatabasePath & "autoupdate.exe", Application.StartupPath + "\autoupdate.exe")
                            Else
                                GoTo endProcess
                            End If

                        Else
                            wclient.DownloadFile(DatabasePath, Application.StartupPath + "\autoupdate.exe")


                        End If

                        'Execute 2ο πρόγραμμα Αυτόματης Ενημέρωσης
                        Dim newProcess As New Process
                        ' Starts the updater without a window and with its standard streams
                        ' redirected.
                        With newProcess.StartInfo
                            .FileName = Application.StartupPath + "\autoupdate.exe"
                            .Arguments = FileToStart
                            .UseShellExecute = False
                            .RedirectStandardError = True
                            .RedirectStandardInput = True
                            .RedirectStandardOutput = True
                            .WindowStyle = ProcessWindowStyle.Hidden
                            .CreateNoWindow = True
                        End With
                        newProcess.Start()
                        'End Execute 2ο πρόγραμμα Αυτόματης Ενημέρωσης
                        Return True
endProcess:
                    End If
                End If
            Catch ex As Exception
                ' Any failure while checking or downloading switches the next run to local mode
                ' and returns True after showing the error.
                If Not My.Settings.local Then
                    My.Settings.local = True
                    My.Settings.Save()
                End If
                CheckForUpdate = True
                MsgBox("Παρουσιάστηκε πρόβλημα με την αυτόματη ενημέρωση." & Chr(13) & "Παρακαλώ επικοινωνήστε με το διαχειριστή του συστήματος" & Chr(13) & ex.Message, MsgBoxStyle.Critical)
                Dim currentIdentity As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
                Dim securityPrincipal As New System.Security.Principal.WindowsPrincipal(currentIdentity)
                Dim is_Admin As Boolean = securityPrincipal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
                ' Holding Ctrl, Shift and Alt together opens the database selection form instead
                ' of only reporting the failure.
                If My.Computer.Keyboard.ShiftKeyDown And My.Computer.Keyboard.CtrlKeyDown And My.Computer.Keyboard.AltKeyDown Then
                    MessageBox.Show("Ο έλεγχος για ενημερώσεις δεν είναι δυνατός παρακαλώ διορθώστε τα στοιχεία.", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, False)
                    frmSelectDatabase.ShowDialog()
                    If frmSelectDatabase.is_Dirty = True Then
                        MessageBox.Show("Η εφαρμογή θα επανεκκινήσει για να εφαρμοστούν οι αλλαγές.", "Επανεκκίνηση", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, False)
                        ' When the selection changed, Melvirel.exe is started and End terminates
                        ' this process at once.
                        Process.Start(local_AbsencePath)
                        End
                    Else
                        MessageBox.Show("Δεν έχουν γίνει αλλαγές στη βάση δεδομένων. Η εφαρμογή δεν μπορεί να συνεχίσει χωρίς τον έλεγχο για ενημερώσεις και θα τερματιστεί.", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, False)
                    End If
                    frmMain.Close()
                Else
                    MessageBox.Show("Η εφαρμογή δεν μπορεί να συνεχίσει χωρίς τον έλεγχο για ενημερώσεις και θα τερματιστεί." & vbCrLf & Err.Description, "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, False)
                    ' The process ends only when the internet check succeeds. Without a
                    ' connection, execution continues and the method returns True.
                    If CheckForInternetConnection() Then
                        End
                    End If

                End If
            End Try
        Else
            ' No candidate source was reachable: the user is told the program will continue, and
            ' False lets it run.
            MsgBox("Παρουσιάστηκε πρόβλημα με την αυτόματη ενημέρωση." & Chr(13) & "Δοκιμάστε ξανά και αν το πρόβλημα συνεχιστεί για περισσότερες από 48 ώρες παρακαλώ επικοινωνήστε με τον διαχειριστή του συστήματος" & Chr(13) & "Το πρόγραμμα θα συνεχίσει κανονικά", MsgBoxStyle.Critical)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Splits both strings on "." and compares the parts left to right with Val, stopping at the
    ''' first difference. Returns 1 if Ver1 is newer, -1 if older, 0 if equal, and -2 if the part
    ''' counts differ. For example, "1.2.10" against "1.2.9" gives 1, because 10 &gt; 9 numerically,
    ''' while "1.2" against "1.2.0" gives -2. Parts that are not numeric evaluate to 0.
    ''' </summary>
    Private Function VersionCompare(ByVal Ver1 As String, ByVal Ver2 As String) As Integer
        Dim _localversion As Integer = 0
        Dim arrVer1() As String = Split(Ver1, ".")
        Dim arrVer2() As String = Split(Ver2, ".")
        If arrVer1.Length = arrVer2.Length Then
            Dim EndtLoop As Boolean = False
            Dim i As Integer = 0
            While EndtLoop = False And i < arrVer1.Length
                If Val(arrVer1(i)) > Val(arrVer2(i)) Then
                    _localversion = 1
                    EndtLoop = True
                ElseIf Val(arrVer1(i)) < Val(arrVer2(i)) Then
                    _localversion = -1
                    EndtLoop = True
                Else
                    i += 1
                End If
            End While
        Else
            _localversion = -2
        End If
        Return _localversion
    End Function

    ''' <summary>
    ''' Reads update.dat from the shared folder. When that version is older than the running one,
    ''' uploads the local Melvirel.exe and rewrites update.dat with the current version. A missing
    ''' or unreadable update.dat throws, and the exception is swallowed, so nothing is copied.
    ''' </summary>
    Public Sub CopyThisToLocalServer()
        'Copy this version to the shared folder if the shared one is older
        Dim local_AbsenceUpdatePath = "update.dat"
        Dim local_AbsencePath = "Melvirel.exe"

        Dim dbName As String = Assembly.GetEntryAssembly.GetName.Name
        Dim DatabasePath As String = Decrypt(My.Settings.DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER")
        Dim searchfolder As String = DatabasePath & dbName & "\"
        Try
            Using wclient As WebClient = New WebClient()
                Dim srAbsence As StreamReader = Nothing
                srAbsence = New StreamReader(wclient.OpenRead(searchfolder & local_AbsenceUpdatePath), System.Text.Encoding.Default)
                Dim strAbsence As String = srAbsence.ReadToEnd()
                srAbsence.Close()
                If strAbsence <> "" Then
                    Dim strAbsencetmp() As String = Split(strAbsence, "|")
                    ' Only a strictly older shared version triggers the copy; equal versions or a
                    ' different part count leave the folder unchanged.
                    If VersionCompare(strAbsencetmp(0), Application.ProductVersion) = -1 Then
                        wclient.UploadFile(searchfolder & "Melvirel.exe", Application.StartupPath & "\" & local_AbsencePath)
                        Using datastream As Stream = wclient.OpenWrite(searchfolder & local_AbsenceUpdatePath)
                            Dim bytes As Byte()
                            ' Writes the same "version|file" shape that CheckForUpdate splits on
                            ' "|".
                            bytes = System.Text.Encoding.Default.GetBytes(Application.ProductVersion & "|Melvirel.exe")
                            datastream.Write(bytes, 0, bytes.Length)
                            datastream.Close()
                        End Using
                        srAbsence.Close()
                    End If
                End If
            End Using
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Mirrors the remote source into the shared folder in two phases, first the application and
    ''' then the updater, using the path fields as last set by validPathSelected. Each phase
    ''' downloads to the temp folder, uploads only if the file loads as an assembly, then deletes
    ''' the temp copy. Every exception is swallowed.
    ''' </summary>
    Public Sub FetchFromRemoteServerToLocal()
        Dim DatabasePath As String = Decrypt(My.Settings.DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER")
        Dim wclient As WebClient = New WebClient()
        Dim searchfolder_Absence As String = AbsencePath
        Dim searchfolder_AbsenceProperties As String = AbsenceUpdatePath
        'Check for Application Update Remote to Local
        Try
            Dim srAbsence As StreamReader = Nothing
            srAbsence = New StreamReader(wclient.OpenRead(searchfolder_AbsenceProperties), System.Text.Encoding.Default)
            Dim strAbsence As String = srAbsence.ReadToEnd()
            srAbsence.Close()
            If strAbsence <> "" Then
                Dim strAbsencetmp() As String = Split(strAbsence, "|")

                Dim dbName As String = Assembly.GetEntryAssembly.GetName.Name
                Dim LocalDatabasePath As String = Decrypt(My.Settings.DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER")
                Dim LocalDirectoryPath As String = LocalDatabasePath & dbName & "\"

                Dim Local_AbsencePath = "Melvirel.exe"

                Dim hasError_visibility As Boolean = False

                Try
                    Dim AsmName As AssemblyName = AssemblyName.GetAssemblyName(LocalDirectoryPath & Local_AbsencePath)
                Catch ex As System.IO.FileNotFoundException
                    hasError_visibility = True
                Catch ex As System.BadImageFormatException
                    hasError_visibility = True
                Catch ex As System.IO.FileLoadException
                    hasError_visibility = True
                End Try

                ' Copies when the shared Melvirel.exe is missing or unloadable, or when the remote
                ' version is newer than the running application. The shared copy's own version is
                ' not compared.
                If hasError_visibility = True OrElse VersionCompare(strAbsencetmp(0), Application.ProductVersion) = 1 Then
                    Dim TdestinationPath As String
                    TdestinationPath = System.IO.Path.GetTempPath()
                    wclient.DownloadFile(searchfolder_Absence, TdestinationPath & "Melvirel.exe")

                    ' True here means the downloaded file could not be read as an assembly. In
                    ' that case neither the executable nor Update.dat is written, but the temp
                    ' file is still deleted.
                    Dim is_visible As Boolean = False
                    Try
                        Dim AsmName As AssemblyName = AssemblyName.GetAssemblyName(TdestinationPath & "Melvirel.exe")
                    Catch ex As System.IO.FileNotFoundException
                        is_visible = True
                    Catch ex As System.BadImageFormatException
                        is_visible = True
                    Catch ex As System.IO.FileLoadException
                        is_visible = True
                    End Try

                    If Not is_visible Then
                        'Upload the downloaded file to the server
                        ConnectToRemoteServer()
                        wclient.UploadFile(DatabasePath & "Melvirel\" & "Melvirel.exe", TdestinationPath & "Melvirel.exe")
                        EndConnectToRemoteServer()
                    End If

                    'Now Remove temp file
                    File.Delete(TdestinationPath & "Melvirel.exe")


                    If Not is_visible Then
                        Dim datastream As Stream = wclient.OpenWrite(DatabasePath & "Melvirel\" & "Update.dat")
                        Dim bytes As Byte()
                        ' Records the remote version, not the running one, so Update.dat matches
                        ' the file just uploaded.
                        bytes = System.Text.Encoding.Default.GetBytes(strAbsencetmp(0) & "|Melvirel.exe")
                        datastream.Write(bytes, 0, bytes.Length)
                        datastream.Close()
                    End If
                    srAbsence.Close()
                End If
            End If

            'Check for AutoUpdate Update Remote to Local
            searchfolder_Absence = AutoUpdatePath
            searchfolder_AbsenceProperties = AutoUpdateUpdatePath
            srAbsence = Nothing
            srAbsence = New StreamReader(wclient.OpenRead(searchfolder_AbsenceProperties), System.Text.Encoding.Default)
            strAbsence = srAbsence.ReadToEnd()
            srAbsence.Close()
            If strAbsence <> "" Then
                Dim path_suffix = "\AutoUpdate.exe"
                Dim hasError As Boolean = False
                Try
                    Dim AsmName As AssemblyName = AssemblyName.GetAssemblyName(DatabasePath & path_suffix)
                Catch ex As System.IO.FileNotFoundException
                    hasError = True
                Catch ex As System.BadImageFormatException
                    hasError = True
                Catch ex As System.IO.FileLoadException
                    hasError = True
                End Try
                Dim strAbsencetmp() As String = Split(strAbsence, "|")
                ' OrElse ensures the version of the shared AutoUpdate.exe is read only when its
                ' assembly check succeeded. This phase compares against the shared updater's
                ' ProductVersion rather than this application's.
                If hasError = True OrElse VersionCompare(strAbsencetmp(0), FileVersionInfo.GetVersionInfo(DatabasePath & "\AutoUpdate.exe").ProductVersion) = 1 Then
                    Dim TdestinationPath As String
                    TdestinationPath = System.IO.Path.GetTempPath()
                    wclient.DownloadFile(searchfolder_Absence, TdestinationPath & "AutoUpdate.exe")

                    Dim is_visible As Boolean = False
                    Try
                        Dim AsmName As AssemblyName = AssemblyName.GetAssemblyName(TdestinationPath & "AutoUpdate.exe")
                    Catch ex As System.IO.FileNotFoundException
                        is_visible = True
                    Catch ex As System.BadImageFormatException
                        is_visible = True
                    Catch ex As System.IO.FileLoadException
                        is_visible = True
                    End Try

                    If Not is_visible Then
                        'Upload the downloaded file to the server
                        ConnectToRemoteServer()
                        wclient.UploadFile(DatabasePath & "AutoUpdate.exe", TdestinationPath & "AutoUpdate.exe")
                        EndConnectToRemoteServer()
                    End If

                    'Now Remove temp file
                    File.Delete(TdestinationPath & "AutoUpdate.exe")
                    srAbsence.Close()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Deletes origName with ".ex_" appended, then uses the Shell.Application COM object to copy
    ''' the archive's items into the archive's own folder. Flag 4 suppresses the progress dialog.
    ''' For example, C:\x\app.zip gives the origName C:\x\app, so C:\x\app.ex_ is deleted.
    ''' </summary>
    Private Sub Decompress(ByVal fi As FileInfo)
        Dim curFile As String = fi.FullName
        Dim origName As String = curFile.Remove(curFile.Length - fi.Extension.Length)
        File.Delete(origName & ".ex_")
        Dim shApp As Object = Activator.CreateInstance(Type.GetTypeFromProgID("Shell.Application"))
        Dim Outfolder As Object = shApp.NameSpace(fi.DirectoryName)
        Dim InFile As Object = shApp.NameSpace(curFile)
        Outfolder.CopyHere(InFile.Items, 4)
    End Sub

    ''' <summary>
    ''' Returns True when InternetCheckUrl can be opened for reading, and False on any exception.
    ''' </summary>
    Public Function CheckForInternetConnection() As Boolean
        Try
            Using client = New WebClient()
                Using stream = client.OpenRead(My.Settings.InternetCheckUrl)
                    Return True
                End Using
            End Using
        Catch
            Return False
        End Try
    End Function
End Class
