' Finds the machine's public IP address and runs SQL Server backups and restores. GetPublicIP
' tries three lookups in turn: nslookup through cmd.exe, then two web pages. All three share the
' module-level PublicIP field, where "ERROR" marks failure, and each lookup runs only while that
' state holds. AutoBackUpDatabase reads the Settings table and tblAutoBackUp to decide whether a
' backup is due and records an attempt row. It then either backs up to a network folder and gzips
' and copies the file there, or uses BackUpDatabaseOnLocalServer in the instance's default backup
' directory. RestoreFromLocalServer lists the timestamped files from that directory and restores
' the one the user picks.
Imports System.Data.OleDb
Imports System.IO
Imports System.Net

Imports System.IO.Compression
Imports System.Data.SqlClient
Imports Microsoft.Win32

Partial Module MyModule

#Region "IP"

    ''' <summary>
    ''' Each helper returns the shared PublicIP and skips its lookup when the field already holds an
    ''' address, so once one lookup succeeds, later calls return that cached value without any
    ''' network work.
    ''' </summary>
    Public Function GetPublicIP() As String
        '==NOTE: Do not duplicate the value of the IPAddress variable to other variables/tables.
        '==When required it can always be captured and returned by calling this function.
        PublicIP = GetIPAddressMethod3()
        ' Fallback order is nslookup, then the PublicIPUrl page, then PublicIPUrl2; the caller
        ' gets the literal "ERROR" only when all three fail.
        If PublicIP = "ERROR" Then PublicIP = GetIPAddressMethod1()
        If PublicIP = "ERROR" Then PublicIP = GetIPAddressMethod2()
        Return PublicIP
    End Function

    ''' <summary>
    ''' Downloads the page at PublicIPUrl through the system proxy with the default network
    ''' credentials, strips known wrapper text, and keeps the rest only if it parses as an IP
    ''' address.
    ''' </summary>
    Private Function GetIPAddressMethod1()
        If IsNothing(PublicIP) OrElse PublicIP = "ERROR" Then
            ' Setting the sentinel first means every exit path below that does not reach a
            ' successful parse leaves "ERROR" for GetPublicIP to test.
            PublicIP = "ERROR"
            Try
                Dim objWebClient As New WebClient()
                objWebClient.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR1.0.3705;)")
                Dim ipPageAddress As String = My.Settings.PublicIPUrl
                '--the next two lines adds on substantial time to the data
                '--download time even though they are supposed to limit it
                Dim proxy As IWebProxy = WebRequest.GetSystemWebProxy()
                proxy.Credentials = CredentialCache.DefaultNetworkCredentials
                objWebClient.Proxy = proxy
                Dim ipStream As Stream = Nothing

                Try
                    ipStream = objWebClient.OpenRead(ipPageAddress)
                Catch ex As Exception
                    ' When OpenRead fails, ipStream stays Nothing, so the StreamReader constructor
                    ' throws and the outer Catch returns "ERROR".
                    Exit Try
                End Try

                Dim sr As New StreamReader(ipStream)
                Dim strData As String = sr.ReadToEnd()
                ipStream.Close()
                sr.Close()
                '--we'll likely have an HTML string so clean it up so only IP remains
                strData = strData.Replace("<html><head><title>Current IP Check</title></head><body>", "").Replace("</body></html>", "").ToString
                strData = strData.Replace("Current IP Address: ", "").Replace(vbCrLf, "")
                Dim parsedAddress As IPAddress = Nothing
                ' Any leftover markup or whitespace other than CRLF makes TryParse fail, and
                ' PublicIP keeps "ERROR".
                Dim valid As Boolean = Net.IPAddress.TryParse(strData, parsedAddress)
                If valid = True Then PublicIP = strData

            Catch ex As Exception
                Exit Try
            End Try
        End If

        Return PublicIP
    End Function

    ''' <summary>
    ''' Downloads the raw bytes from PublicIPUrl2, decodes them as UTF-7 text, and disposes the
    ''' client through Using.
    ''' </summary>
    Private Function GetIPAddressMethod2()
        If IsNothing(PublicIP) OrElse PublicIP = "ERROR" Then
            PublicIP = "ERROR"
            Try
                Using wClient As New WebClient
                    Dim strData As String = System.Text.Encoding.UTF7.GetString(wClient.DownloadData(My.Settings.PublicIPUrl2))
                    ' InStr is 1-based and returns p; keeping Length - L - p + 1 characters from
                    ' the right keeps exactly the text after the marker of length L. When the
                    ' marker is absent (p = 0), only the first L - 1 characters are dropped.
                    strData = Right(strData, strData.Length - "ï»¿".Length - InStr(strData, "ï»¿") + 1)
                    Dim parsedAddress As IPAddress = Nothing
                    If Net.IPAddress.TryParse(strData, parsedAddress) Then PublicIP = strData
                End Using
            Catch ex As Exception
                Exit Try
            End Try
        End If

        Return PublicIP
    End Function

    ''' <summary>
    ''' Starts a hidden cmd.exe with redirected input and output, and asks nslookup to resolve a
    ''' fixed host name against the resolver named in PublicIPResolver.
    ''' </summary>
    Private Function GetIPAddressMethod3()
        If IsNothing(PublicIP) OrElse PublicIP = "ERROR" Then
            PublicIP = "ERROR"
            Try
                Dim psi As New ProcessStartInfo("cmd.exe")
                psi.RedirectStandardInput = True
                psi.RedirectStandardOutput = True
                psi.UseShellExecute = False
                psi.CreateNoWindow = True
                Dim proc = Process.Start(psi)
                proc.StandardInput.WriteLine("nslookup myip.opendns.com. " & My.Settings.PublicIPResolver)
                ' Sending exit ends the shell; without it stdout never closes and the ReadToEnd
                ' below would block.
                proc.StandardInput.WriteLine("exit")

                Dim strData As String = proc.StandardOutput.ReadToEnd()
                ' nslookup prints "Address:" first for the resolver and then for the answer. This
                ' step keeps the text after the "A" of the first label, so the next InStr finds
                ' the second one.
                strData = Right(strData, strData.Length - InStr(strData, "Address:"))
                strData = Right(strData, strData.Length - InStr(strData, "Address:") - 9)

                Dim arrIP As String()
                arrIP = strData.Split(".")
                ' Rebuilds a dotted quad from the first four pieces and cuts the fourth at the
                ' carriage return. Output with fewer than four dots throws IndexOutOfRange, which
                ' the Catch turns into "ERROR".
                strData = arrIP(0) & "." & arrIP(1) & "." & arrIP(2) & "." & arrIP(3).Split(vbCr)(0)

                Dim parsedAddress As IPAddress = Nothing
                Dim valid As Boolean = Net.IPAddress.TryParse(strData, parsedAddress)
                If valid = True Then PublicIP = strData

            Catch ex As Exception
                Exit Try
            End Try
        End If
        Return PublicIP
    End Function

#End Region



    Public Function RunSqlOnRemoteServer(strSql As String, DS As String, IC As String, UID As String, PSW As String, Optional ByRef LastRecID As Integer = 0)
        Dim dataTable As New DataTable
        Dim oleDbConnection1 As SqlConnection = Nothing
        Try
            oleDbConnection1 = New SqlConnection("Data Source=" & DS & ";Initial Catalog=" & IC & ";User ID=" & UID & ";Password=" & PSW & ";")
            oleDbConnection1.Open()
            Dim oleDbCommand1 As New SqlCommand(strSql, oleDbConnection1) With {.CommandType = CommandType.Text}
            Dim oleDbDataAdapter1 As New SqlDataAdapter(oleDbCommand1)
            oleDbDataAdapter1.Fill(dataTable)
            oleDbCommand1.CommandText = "SELECT @@IDENTITY AS TEMPVALUE"
            ' A DBNull identity (no insert on this connection) becomes 0; otherwise ExecuteScalar
            ' runs a second time on the same connection for the value.
            LastRecID = If(IsDBNull(oleDbCommand1.ExecuteScalar), 0, oleDbCommand1.ExecuteScalar)
            oleDbConnection1.Close()
        Catch ex As Exception
            Return dataTable
        Finally
            If oleDbConnection1 IsNot Nothing Then oleDbConnection1.Close()
        End Try
        Return dataTable
    End Function

    ''' <summary>
    ''' Runs the GetDateTime procedure and returns CurrentDateTime from its first row, so backup
    ''' scheduling follows the server's clock. An empty result throws to the caller.
    ''' </summary>
    Public Function GetDateTimeFromSQLServer() As DateTime
        GetDateTimeFromSQLServer = Nothing
        Dim strSql As String
        strSql = "EXEC GetDateTime"
        Dim dt As DataTable = RunSqlAccessR(strSql)
        GetDateTimeFromSQLServer = dt.Rows(0).Item("CurrentDateTime")
    End Function

    ''' <summary>
    ''' Decides whether today's backup is due, inserts an attempt row, and performs a remote-folder
    ''' backup when auto backup is enabled, or a local-server backup when it is not.
    ''' </summary>
    Public Sub AutoBackUpDatabase()
        Dim CurrDate As DateTime = GetDateTimeFromSQLServer()

        Dim strSql As String
        strSql = "SELECT EnableAutoBackUp, AutoBackUpFolder, AutoBackUpUserName, AutoBackUpPassword FROM Settings"
        Dim dt As DataTable = RunSqlAccessR(strSql)

        Dim EnableAutoBackUp As Boolean = False
        ' A DBNull or false flag leaves auto backup disabled, which routes a due backup to the
        ' local-server branch at the end.
        If Not IsDBNull(dt.Rows(0).Item("EnableAutoBackUp")) Then
            If CBool(dt.Rows(0).Item("EnableAutoBackUp")) = True Then EnableAutoBackUp = True
        End If

        Dim PerformBackUp As Boolean = False
        ' Looks for attempt rows dated after the start of the server's current day; only the first
        ' returned row is examined below.
        strSql = "SELECT AutoBackUpID, FORMAT(BackUpDt,'yyyy/MM/dd HH:mm:ss') AS BackUpDt, OnNow, Succesfull FROM tblAutoBackUp Where BackUpDt>'" & CurrDate.ToString("yyyy/MM/dd") & "'"
        Dim ds As DataTable = RunSqlAccessR(strSql)
        ' No row today means a backup is due. A row that is not successful and is older than ten
        ' minutes is deleted and retried. A successful row, or a failed row younger than ten
        ' minutes, skips the backup.
        If ds.Rows.Count = 0 Then
            PerformBackUp = True
        Else
            If Not ds.Rows(0).Item("Succesfull") Then
                ' The ten-minute window leaves a recent attempt, possibly still running elsewhere,
                ' alone, so two callers do not back up at once.
                If CDate(ds.Rows(0).Item("BackUpDt")) < CDate(CurrDate.AddMinutes(-10)) Then
                    strSql = "DELETE FROM tblAutoBackUp WHERE AutoBackUpID =" & ds.Rows(0).Item("AutoBackUpID")
                    RunSqlAccessR(strSql)
                    PerformBackUp = True
                End If

            End If
        End If

        If EnableAutoBackUp = True And PerformBackUp = True Then

            ' The row is written with Succesfull = 0 before any work, so other callers see the
            ' attempt. The id passed ByRef is later used as the AutoBackUpID when marking success.
            strSql = "INSERT INTO tblAutoBackUp (BackUpDt, OnNow, Succesfull) VALUES (GETDATE(), " & 1 & ", " & 0 & ")"
            Dim id As Integer = 0
            RunSqlAccessR(strSql, id)

            Try
                Dim strDatabaseFileName As String = "Absence.bak"
                Dim BackUpFolder As String = dt.Rows(0).Item("AutoBackUpFolder")

                ConnectToRemoteServer()
                ' The backup share credentials come from the Settings row; the stored password is
                ' decrypted before connecting.
                ConnectToBuckUpServer(BackUpFolder, dt.Rows(0).Item("AutoBackUpUserName"), Decrypt(dt.Rows(0).Item("AutoBackUpPassword"), "YOUR_DECRYPTION_KEY"))

                Dim di As DirectoryInfo
                di = New DirectoryInfo(BackUpFolder)

                'Διαγραφή φακέλων παλαιότερων από 20 μέρες και πάνω από 20 εγγραφές στο BackUp Folder
                For Each d As DirectoryInfo In di.GetDirectories
                    ' Subfolder names are converted to dates implicitly; a name that is not a date
                    ' throws out of this loop into the outer Catch.
                    Dim dirDate As Date = d.Name
                    ' A folder is deleted only if it is older than 20 days and there are more than
                    ' 20 subfolders. The count is re-read each iteration, so pruning stops once 20
                    ' remain.
                    If dirDate < CDate(CurrDate.AddDays(-20)) And di.GetDirectories.Count > 20 Then
                        Try
                            For Each f As FileInfo In d.GetFiles()
                                File.Delete(f.FullName)
                            Next
                            Directory.Delete(d.FullName, True)
                        Catch
                        End Try
                    End If
                Next

                ' One subfolder per server day, named yyyy-MM-dd; CreateDirectory does nothing if
                ' it already exists.
                Dim newFolder As String = BackUpFolder & "\" & CurrDate.ToString("yyyy-MM-dd")
                Directory.CreateDirectory(newFolder)

                BackUpFolder = BackUpFolder & "\" & CurrDate.ToString("yyyy-MM-dd")
                Dim client1 As New WebClient

                Dim strBas As String = Decrypt(My.Settings.DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER")
                Dim strDestinationFolder As String = BackUpFolder & "\" & strDatabaseFileName

                'Έλεγχος για το αν ο SQL SERVER έχει δικαιώματα εκτέλεσης στο Backup Folder
                strSql = "SELECT  DSS.service_account FROM    sys.dm_server_services AS DSS WHERE DSS.servicename='SQL Server (" & Replace(Split(Split(DataSource, "\")(1), ",")(0), "'", "''") & ")';"
                Dim SQLServerName As Object = RunSqlAccessR(strSql).Rows(0).Item(0)
                ' Grants the SQL Server service account full control on the database path so the
                ' server can write the backup file there.
                AddFileSecurity(strBas, SQLServerName, "FullControl")

                Dim strEndBas As String = strBas
                ' A relative path is resolved against the startup folder, and a UNC path (leading
                ' \\) is used as is. The result is used as a folder prefix, so it must end with a
                ' separator.
                If Left(strBas, 2) <> "\\" Then strEndBas = Application.StartupPath & "\" & strBas

                ' COPY_ONLY keeps this backup out of the regular backup sequence, and INIT
                ' overwrites any existing Absence.bak in that location.
                strSql = "BACKUP DATABASE [" & Replace(InitialCatalog, "]", "]]") & "] TO  DISK = N'" & strEndBas & "Absence.bak' WITH COPY_ONLY, NOFORMAT, INIT,  NAME = N'Absence-Full Database Backup', SKIP, NOREWIND, NOUNLOAD,  STATS = 10"

                RunSqlAccessR(strSql)

                Dim NewSearchDirectory As String = strEndBas
                Dim di1 As New DirectoryInfo(NewSearchDirectory)

                Dim FindFile As Boolean = False
                Dim sw As New Stopwatch
                sw.Start()
                ' Polls for up to two minutes, with no pause between scans, until the .bak
                ' appears. It then gzips the file to Absence.bak.gz beside it and deletes the
                ' original.
                While FindFile = False And sw.Elapsed.TotalMinutes < 2
                    For Each f As FileInfo In di1.GetFiles()
                        If f.Name = strDatabaseFileName Then
                            Compress(f)
                            File.Delete(f.FullName)
                            FindFile = True
                        End If
                    Next
                End While
                sw.Stop()
                ' On timeout the connections are closed and the attempt row stays unsuccessful, so
                ' a call more than ten minutes later retries.
                If FindFile = False Then
                    EndConnectToRemoteServer()
                    EndConnectToBuckUpServer()
                    Exit Sub
                End If

                ' Given a file path, WebClient.DownloadFile copies the compressed backup into
                ' today's subfolder on the share.
                client1.DownloadFile(strEndBas & strDatabaseFileName & ".gz", strDestinationFolder & ".gz")

                ' Removes the .gz from the source folder once it has been copied.
                For Each f As FileInfo In di1.GetFiles("*.gz")
                    If f.Name = strDatabaseFileName + ".gz" Then
                        File.Delete(f.FullName)
                    End If
                Next

                EndConnectToRemoteServer()
                EndConnectToBuckUpServer()

                ' Success is recorded only after every step above has completed.
                strSql = "UPDATE tblAutoBackUp SET Succesfull=1 WHERE AutoBackUpID=" & id
                RunSqlAccessR(strSql)
            Catch ex As Exception
                ' Each disconnect has its own guard, so a failure closing one connection does not
                ' skip the other.
                Try
                    EndConnectToRemoteServer()
                Catch
                End Try
                Try
                    EndConnectToBuckUpServer()
                Catch
                End Try

                Try
                    'Αν είναι Παρασκευή στις 12:00 το μεσημέρι δημιουργεί backup στον τοπικό server
                    Dim dtnow As Date = Date.Now
                    ' After a failure, from noon on Fridays by the local clock, falls back to a
                    ' local-server backup under the same attempt id, which can still mark it
                    ' successful.
                    If dtnow.Hour >= 12 And dtnow.DayOfWeek = DayOfWeek.Friday Then BackUpDatabaseOnLocalServer(id)
                Catch
                End Try

            End Try

        End If

        'Backup on Loacl server
        If EnableAutoBackUp = False And PerformBackUp = True Then
            ' With auto backup disabled, every due run records an attempt and goes straight to the
            ' local-server backup.
            strSql = "INSERT INTO tblAutoBackUp (BackUpDt, OnNow, Succesfull) VALUES (GETDATE(), " & 1 & ", " & 0 & ")"
            Dim id As Integer = 0
            RunSqlAccessR(strSql, id)
            BackUpDatabaseOnLocalServer(id)
        End If

    End Sub

    ''' <summary>
    ''' Reads the instance's default backup directory from its registry with xp_instance_regread and
    ''' writes a full backup named yyyyMMddHHmmss_catalog.bak there. It then marks the attempt row
    ''' successful and prunes old files. The SuppError flag gates each step, and every exception is
    ''' swallowed.
    ''' </summary>
    Public Sub BackUpDatabaseOnLocalServer(LastRecId As Integer, Optional ByRef FileCreated As String = "")
        Try
            Dim dt As DataTable
            Dim strSql As String

            Dim SuppError As Boolean = False
            Dim FileName As String = Date.Now.ToString("yyyyMMddHHmmss") & "_" & InitialCatalog

            strSql = "declare @rc int, @dir nvarchar(4000) exec @rc = master.dbo.xp_instance_regread N'HKEY_LOCAL_MACHINE', N'Software\Microsoft\MSSQLServer\MSSQLServer', N'BackupDirectory', @dir output, 'no_output' select @dir AS BackupDirectory"
            dt = RunSqlAccessR_SuppressErrors(strSql, SuppError)

            If dt.Rows.Count > 0 And SuppError = False Then
                Dim BakDir As String = dt.Rows(0).Item("BackupDirectory") + "\"
                ' Backslashes are doubled before the path goes into T-SQL strings, so "D:\Backup\"
                ' becomes "D:\\Backup\\".
                BakDir = Replace(BakDir, "\", "\\")

                ' NOINIT appends when the file exists, but the timestamped name normally makes
                ' each file new.
                strSql = "BACKUP DATABASE [" & InitialCatalog & "] TO  DISK = N'" & BakDir & FileName & ".bak' WITH NOFORMAT, NOINIT,  NAME = N'" & InitialCatalog & "-Full Database Backup', SKIP, NOREWIND, NOUNLOAD,  STATS = 10"
                RunSqlAccessR_SuppressErrors(strSql, SuppError)

                If SuppError = False Then
                    strSql = "UPDATE tblAutoBackUp SET Succesfull=1 WHERE AutoBackUpID=" & LastRecId
                    RunSqlAccessR_SuppressErrors(strSql, SuppError)
                    ' FileCreated gets the base name only when both the backup and the status
                    ' update succeeded.
                    If SuppError = False Then FileCreated = FileName
                End If

                'Διαγραφή παλαιότερων από 20 ημέρες
                SuppError = False
                ' xp_DirTree with depth 1 and file listing on returns one row per entry, with the
                ' name in the subdirectory column.
                strSql = "EXEC Master.dbo.xp_DirTree '" & BakDir & "',1,1"
                dt = RunSqlAccessR_SuppressErrors(strSql, SuppError)
                ' Pruning runs only past 20 entries. Unlike the remote pruning, the count is not
                ' re-checked, so every entry older than 20 days is then deleted.
                If dt.Rows.Count > 20 And SuppError = False Then
                    For Each row As DataRow In dt.Rows
                        Dim FileName1 As String = row("subdirectory")
                        Try
                            ' Drops the last four characters (".bak"), then reads 4 characters of
                            ' year, 2 of month and 2 of day from the front. A name that does not
                            ' form a valid date throws, and the Catch skips it.
                            Dim dirDate As String = Left(FileName1, FileName1.Length - 4)
                            If dirDate.Length >= 8 Then
                                Dim Year1 As String = Left(dirDate, 4)
                                dirDate = Right(dirDate, dirDate.Length - 4)
                                Dim Month1 As String = Left(dirDate, 2)
                                dirDate = Right(dirDate, dirDate.Length - 2)
                                Dim Day1 As String = Left(dirDate, 2)
                                Dim FileDate As Date = CDate(Year1 & "/" & Month1 & "/" & Day1)

                                If FileDate < Date.Now.AddDays(-20) Then
                                    Dim FileToDelete As String = BakDir & FileName1
                                    ' xp_delete_file with type 0 deletes a backup file at the
                                    ' given path.
                                    strSql = "EXECUTE master.dbo.xp_delete_file 0,'" & FileToDelete & "'"
                                    RunSqlAccessR_SuppressErrors(strSql, SuppError)
                                End If

                            End If
                        Catch
                        End Try
                    Next
                End If

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Lists the timestamped backups in the instance's default backup directory and asks the user
    ''' for a number. After confirmation it puts the database in single-user mode, restores the
    ''' chosen file, closes the main form and starts the executable again.
    ''' </summary>
    Public Sub RestoreFromLocalServer()
        Try
            Dim dt As DataTable
            Dim strSql As String
            Dim SuppError As Boolean = False
            Dim FileName As String = Date.Now.ToString("yyyyMMddHHmmss") & "_" & InitialCatalog

            strSql = "declare @rc int, @dir nvarchar(4000) exec @rc = master.dbo.xp_instance_regread N'HKEY_LOCAL_MACHINE', N'Software\Microsoft\MSSQLServer\MSSQLServer', N'BackupDirectory', @dir output, 'no_output' select @dir AS BackupDirectory"
            dt = RunSqlAccessR_SuppressErrors(strSql, SuppError)

            If dt.Rows.Count > 0 And SuppError = False Then
                Dim BakDir As String = dt.Rows(0).Item("BackupDirectory") + "\"
                BakDir = Replace(BakDir, "\", "\\")

                'Παρουσίαση των διαθέσιμων αντιγράφων ασφαλείας
                SuppError = False
                strSql = "EXEC Master.dbo.xp_DirTree '" & BakDir & "',1,1"
                dt = RunSqlAccessR_SuppressErrors(strSql, SuppError)

                Dim i As Integer = 0
                Dim cfiles As New Dictionary(Of Integer, String)
                Dim FileToRestore As String = ""
                Dim sfiles As String = ""
                For Each row As DataRow In dt.Rows
                    Dim FileName1 As String = row("subdirectory")
                    Try
                        Dim dirDate As String = Left(FileName1, FileName1.Length - 4)
                        ' Fourteen characters are needed for the yyyyMMddHHmmss prefix that
                        ' BackUpDatabaseOnLocalServer writes.
                        If dirDate.Length >= 14 Then
                            Dim Year1 As String = Left(dirDate, 4)
                            dirDate = Right(dirDate, dirDate.Length - 4)
                            Dim Month1 As String = Left(dirDate, 2)
                            dirDate = Right(dirDate, dirDate.Length - 2)
                            Dim Day1 As String = Left(dirDate, 2)
                            dirDate = Right(dirDate, dirDate.Length - 2)
                            Dim Hour1 As String = Left(dirDate, 2)
                            dirDate = Right(dirDate, dirDate.Length - 2)
                            Dim Minute1 As String = Left(dirDate, 2)
                            dirDate = Right(dirDate, dirDate.Length - 2)
                            Dim Second1 As String = Left(dirDate, 2)
                            dirDate = Right(dirDate, dirDate.Length - 2)

                            ' CDate throws on a prefix that is not a valid date, so the Catch
                            ' skips that entry before it gets a number.
                            Dim FileDate As Date = CDate(Year1 & "/" & Month1 & "/" & Day1)
                            Dim fdat As String = BakDir & FileName1
                            ' Entries are numbered from 1 in directory order; that number is both
                            ' the cfiles key and the label shown as day/month/year - hh:mm:ss.
                            Dim fdatet As String = Day1 & "/" & Month1 & "/" & Year1 & " - " & Hour1 & ":" & Minute1 & ":" & Second1
                            i = i + 1
                            cfiles.Add(i, fdat)
                            sfiles = sfiles & i & ". " & fdatet & vbNewLine

                        End If
                    Catch
                    End Try
                Next

                ' The form is built in code, and its only button is the CancelButton, so clicking
                ' it or pressing Esc closes the dialog and the text box is read afterwards.
                Dim frmSelect As New Form With {
                    .Width = 420,
                    .Height = 390,
                    .Text = "Ανάκτηση από εσωτερικό αντίγραφο"
                }

                Dim txtFiles As New RichTextBox With {
                    .Name = "rtbFiles",
                    .Top = 10,
                    .Left = 10,
                    .Width = 380,
                    .Height = 240,
                    .Text = sfiles,
                    .ReadOnly = True
                }

                Dim setLabelDirections As New Label With {
                 .Name = "lblDirections",
                 .Left = 10,
                 .Top = 260,
                 .Width = 380,
                 .Height = 40,
                 .Text = "Πληκτρολογήστε τον αριθμό που αντιστοιχεί στο αντίγραφο που θέλετε να επαναφέρετε ή το 0 για ακύρωση της διαδικασίας."
             }

                Dim setTextBox As New TextBox With {
                 .Name = "txtSelection",
                 .Left = 10,
                 .Top = 290,
                 .Width = 380
             }

                Dim setButton As New Button With {
                 .Name = "btnCancel",
                 .Text = "Επιλογή",
                 .Left = 300,
                 .Top = 320,
                 .Width = 80
             }

                frmSelect.CancelButton = setButton
                frmSelect.Controls.Add(setButton)
                frmSelect.Controls.Add(txtFiles)
                frmSelect.Controls.Add(setTextBox)
                frmSelect.Controls.Add(setLabelDirections)
                frmSelect.ShowDialog()

                Dim ReturnedValue As String = setTextBox.Text

                If IsNumeric(ReturnedValue) Then
                    Dim SelectedNumber As Integer = Val(ReturnedValue)
                    ' With three backups listed, "2" selects cfiles(2); "0", "4" or any non-number
                    ' leaves FileToRestore empty, which ends the procedure without restoring.
                    If SelectedNumber > 0 And ReturnedValue <= cfiles.Count Then
                        FileToRestore = cfiles.Item(SelectedNumber)
                    End If
                End If

                If FileToRestore <> "" Then
                    ' Takes the file name after the last backslash to show in the confirmation
                    ' message.
                    Dim Position1 As Integer = InStrRev(FileToRestore, "\")
                    Dim Dateval As String = Right(FileToRestore, FileToRestore.Length - Position1)
                    Dim result As DialogResult = MessageBox.Show("Η βάση δεδομένων θα επανέλθει στο προγενέστερο στάδιο που έχετε επιλέξει." & vbNewLine &
                         "Σίγουρα θέλετε να προχωρήσετε με την επαναφορά του αρχείου:" & vbNewLine & Dateval, "Επαναφορά αντιγράφου",
                         MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2, MessageBoxOptions.ServiceNotification, False)
                    If result = DialogResult.Yes Then
                        ' ROLLBACK IMMEDIATE disconnects other sessions so the RESTORE that
                        ' follows can take exclusive access to the database.
                        strSql = "ALTER DATABASE " & InitialCatalog & " SET SINGLE_USER WITH ROLLBACK IMMEDIATE"
                        RunSqlAccessR(strSql)

                        ' USE [master] moves this connection off the target database before it is
                        ' restored.
                        strSql = "USE [master] RESTORE DATABASE [" & InitialCatalog & "] FROM  DISK = N'" & FileToRestore & "' WITH  FILE = 1,  NOUNLOAD,  STATS = 5"
                        RunSqlAccessR(strSql)

                        MsgBox("Η εφαρμογή θα επανεκκινήσει για να εφαρμοστούν οι αλλαγές.", MsgBoxStyle.Information, "Αλλαγές στη βάση δεδομένων")
                        ' Closes the main form, then starts the executable by its relative name so
                        ' the application reopens on the restored data.
                        frmMain.Close()

                        System.Diagnostics.Process.Start("Melvirel.exe")

                    Else
                        MessageBox.Show("Η διαδικασία ακυρώθηκε.", "Επαναφορά αντιγράφου", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, False)
                    End If

                End If

            End If

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Writes fi.FullName plus ".gz" beside the source file; hidden files and files already ending
    ''' in .gz are skipped and produce no output.
    ''' </summary>
    Private Sub Compress(fi As FileInfo)
        ' Get the stream of the source file.
        Using inFile As FileStream = fi.OpenRead()
            ' Prevent compressing hidden and already compressed files.
            If (File.GetAttributes(fi.FullName) And FileAttributes.Hidden) <> FileAttributes.Hidden _
             And fi.Extension <> ".gz" Then
                ' Create the compressed file.
                Using outFile As FileStream = File.Create(fi.FullName & ".gz")
                    ' Disposing the GZipStream at End Using writes the gzip trailer and also
                    ' closes outFile.
                    Using compressionStream As New GZipStream(outFile, CompressionMode.Compress)
                        ' Copy the source file into the compression stream.
                        inFile.CopyTo(compressionStream)

                        Console.WriteLine("Compressed {0} from {1} to {2} bytes.", _
                            fi.Name, fi.Length.ToString(), outFile.Length.ToString())
                    End Using
                End Using
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Removes only the last extension, so "report.doc.gz" becomes "report.doc", and File.Create
    ''' overwrites any existing file of that name.
    ''' </summary>
    Private Sub Decompress(fi As FileInfo)
        ' Get the stream of the source file.
        Using inFile As FileStream = fi.OpenRead()
            ' Get original file extension, for example
            ' "doc" from report.doc.gz.
            Dim curFile As String = fi.FullName
            Dim origName As String = curFile.Remove( _
                    curFile.Length - fi.Extension.Length)

            ' Create the decompressed file.
            Using outFile As FileStream = File.Create(origName)
                Using decompressionStream As New GZipStream(inFile, CompressionMode.Decompress)
                    ' Copy the decompression stream into the output file.
                    decompressionStream.CopyTo(outFile)

                    Console.WriteLine("Decompressed: {0}", fi.Name)

                End Using
            End Using
        End Using
    End Sub

End Module
