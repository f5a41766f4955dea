' These xUnit tests drive the program's administration forms and menu items against a test SQL
' Server, then check the outcome in the database, on disk, in the program's settings and in the
' message texts gathered in TestHost.Messages. Before each action that asks a question, the tests
' queue the answer in TestHost.Answers, and they clear Messages before checking a later phase.
' Three helpers form a chain: AdminWithServerFolder prepares a logged-in main window and a marker
' Teachers row, MarkerCount counts that row, and AssertIsBackup proves a file is a real backup by
' restoring it into a throwaway catalog. Tests that replace or empty the catalog run inside
' TestHost.OwnCatalog. Most tests put back settings and dispose forms in Finally blocks, so a
' failing assertion does not leak state into the next test.
Imports System.Drawing
Imports Xunit

''' <summary>
''' The administration behind frmMain's Admin menu: backups of the school's database (a .bak file
''' through the school server's folder, the daily automatic one, the server's own backup folder) and
''' their restore; the school's settings and users (frmSettings), a user's own registration and
''' profile (frmPersonalSettings), the central school list (frmSelectSchool) and the database
''' connection (frmSelectDatabase).
''' </summary>
Public Class AdminTests
    ''' <summary>
    ''' Each connection or path value written into MySettings here is encrypted with this key.
    ''' SelectDatabaseStoresTheConnection decrypts with the same key to read back what
    ''' frmSelectDatabase stored, so the writing side and the reading side must use one key.
    ''' </summary>
    Private Const Key As String = "ENCRYPTION_KEY_PLACEHOLDER"
    ''' <summary>
    ''' This is the PMP of a single marker teacher row. The tests delete it after a backup and then
    ''' expect exactly one such row once the restore finishes. A count of 1 proves the restored data
    ''' came from the backup and was not left over.
    ''' </summary>
    Private Const MarkerPMP As String = "MWBAK01"

    ''' <summary>The administrator logged in, the school server's folder, and a row to see the restore bring back.</summary>
    Private Shared Function AdminWithServerFolder(ByRef share As String) As Melvirel.frmMain
        ' The user is logged in first and the in-memory tables are loaded after that. frmMain,
        ' which is created further down, reads both the user and the tables.
        MainFixture.LogIn("mw_backup", "Διαχεριστής", "Συστήματος", "00000", 0)
        MainFixture.LoadTables()
        ' A new empty folder comes back through the ByRef argument. Callers can then assert that
        ' backup and restore leave no intermediate .bak or .gz files behind in it.
        share = NewFolder("share")
        ' The share is stored the way MainFixture.ServerFolder presents it, encrypted with Key,
        ' next to the encrypted server name. These settings have to be in place before frmMain is
        ' constructed on the line below.
        Melvirel.My.MySettings.Default.DatabasePath = Melvirel.MyModule.Encrypt(MainFixture.ServerFolder(share), Key)
        Melvirel.My.MySettings.Default.DataSource = Melvirel.MyModule.Encrypt(TestHost.Server, Key)
        Melvirel.My.MySettings.Default.local = True
        ' Deleting before inserting keeps exactly one marker row, even when an earlier run failed
        ' and left one behind.
        TestHost.Sql("DELETE FROM Teachers WHERE PMP=@p0", MarkerPMP)
        TestHost.Sql("INSERT INTO Teachers (PMP, FullName) VALUES (@p0, N'Αντίγραφο Ασφαλείας')", MarkerPMP)
        Dim main As New Melvirel.frmMain
        ' Backup and restore are enabled once the check of the server ends with the local one.
        Assert.False(main.msMainMenu_Admin_AdminSettings_BackUp.Enabled)
        ' The private completion handler is invoked directly, with no result, no error and not
        ' cancelled, instead of running the worker. The Assert.False above and the Assert.True
        ' below show that this handler is what enables both the backup and the restore items.
        CallPrivate(main, "BwChangeBackToLocal_RunWorkerCompleted", main.bwChangeBackToLocal, New ComponentModel.RunWorkerCompletedEventArgs(Nothing, Nothing, False))
        Assert.True(main.msMainMenu_Admin_AdminSettings_BackUp.Enabled)
        Assert.True(main.msMainMenu_Admin_AdminSettings_Restore.Enabled)
        Return main
    End Function

    Private Shared Function MarkerCount(Optional catalog As String = Nothing) As Integer
        ' With no catalog given, the count runs on the test connection's own catalog through
        ' TestHost.Sql. With a catalog name, it runs through MainFixture.Central against that
        ' catalog, which is how AssertIsBackup inspects its throwaway restore.
        If catalog Is Nothing Then Return CInt(TestHost.Sql("SELECT COUNT(*) AS n FROM Teachers WHERE PMP=@p0", MarkerPMP).Rows(0)("n"))
        Return CInt(MainFixture.Central("SELECT COUNT(*) AS n FROM Teachers WHERE PMP=@p0", catalog, {MarkerPMP}).Rows(0)("n"))
    End Function

    ''' <summary>A backup file is the catalog as it was: RESTORE of it into a new catalog holds the marker row.</summary>
    Private Shared Sub AssertIsBackup(file As String)
        ' The time of day down to milliseconds makes the name unique between calls. For example,
        ' 14:05:09.123 gives MelvirelRestoreCheck140509123.
        Dim name = "MelvirelRestoreCheck" & DateTime.Now.ToString("HHmmssfff")
        ' Single quotes in the path are doubled so the N'...' literal stays valid; a path
        ' containing O'Brien becomes O''Brien. The statement runs in master because RESTORE
        ' creates the new database there.
        MainFixture.Central("RESTORE DATABASE [" & name & "] FROM DISK = N'" & file.Replace("'", "''") & "'", "master")
        Try
            Assert.Equal(1, MarkerCount(name))
        Finally
            ' The throwaway catalog is dropped in Finally, so a failed marker count does not leave
            ' it on the server.
            MainFixture.Central("DROP DATABASE [" & name & "]", "master")
        End Try
    End Sub

    ''' <summary>
    ''' "Αντίγραφο ασφαλείας": the server writes the .bak into the school server's folder, the
    ''' program gzips it there, copies it to the chosen file and unpacks it; "Ανάκτηση" restores a
    ''' chosen .bak over the catalog, rebuilds DatabaseLogin and the procedures and restarts.
    ''' </summary>
    <Fact>
    Public Sub BakFileBackUpAndRestore()
        ' The Using block ends whatever OwnCatalog set up when the test leaves, including on
        ' failure. This matters because the restore below overwrites the catalog.
        Using TestHost.OwnCatalog()
            Dim share As String = Nothing
            Dim main = AdminWithServerFolder(share)
            Dim target = IO.Path.Combine(NewFolder("bak"), "Σχολείο-αντίγραφο.bak")
            ' This Yes answers the confirmation that the backup asks before it starts. ChooseFile
            ' then answers the save dialog with the target path.
            TestHost.Answers.Enqueue(DialogResult.Yes)
            MainFixture.Opened(Sub() MainFixture.Click(main.msMainMenu_Admin_AdminSettings_BackUp), MainFixture.ChooseFile(target))
            Assert.Contains("Αντίγραφο ασφαλείας: Η διαδικασία δημιουργίας αντιγράφου ασφαλείας ολοκληρώθηκε.", TestHost.Messages)
            Assert.True(IO.File.Exists(target))
            ' The backup goes through a .gz on the way. Once it is unpacked, neither the .gz
            ' beside the target nor any file in the share may remain.
            Assert.False(IO.File.Exists(target & ".gz"))
            Assert.Empty(IO.Directory.GetFiles(share))
            AssertIsBackup(target)

            ' The marker row and the DatabaseLogin login are both removed, so the restore must
            ' bring back the row and rebuild the login. IF EXISTS lets the drop run even when the
            ' login is absent.
            TestHost.Sql("DELETE FROM Teachers WHERE PMP=@p0", MarkerPMP)
            TestHost.Sql("IF EXISTS (SELECT name FROM master.sys.server_principals WHERE name = 'DatabaseLogin') DROP LOGIN DatabaseLogin")
            TestHost.Messages.Clear()
            TestHost.Answers.Enqueue(DialogResult.Yes)
            ' Restarts records the program's restart attempts while the restore runs.
            ' Assert.Single below expects exactly one.
            Dim restarts = MainFixture.Restarts(Sub() MainFixture.Opened(Sub() MainFixture.Click(main.msMainMenu_Admin_AdminSettings_Restore), MainFixture.ChooseFile(target)))
            ' Every message has CRLF turned into LF before the compare, so the expected two-line
            ' text matches whichever line break the message uses.
            Assert.Contains("Ανάκτηση αντιγράφου ασφαλείας: Η διαδικασία Ανάκτησης ολοκληρώθηκε." & vbLf & "Η εφαρμογή θα επανεκκινήσει.", TestHost.Messages.Select(Function(m) m.Replace(vbCrLf, vbLf)))
            Assert.Equal(1, MarkerCount())
            Assert.Equal(1, CInt(TestHost.Sql("SELECT COUNT(*) AS n FROM master.sys.server_principals WHERE name = 'DatabaseLogin'").Rows(0)("n")))
            Assert.Empty(IO.Directory.GetFiles(share))
            ' The restart path closes the main window, so it must already be disposed here.
            Assert.True(main.IsDisposed)
            Assert.Single(restarts)
        End Using
    End Sub

    ''' <summary>The restore rebuilds DatabaseLogin with the password start-up gives it, so that login opens the catalog afterwards as before.</summary>
    <Fact>
    Public Sub RestoreRebuildsDatabaseLoginWithTheProgramsPassword()
        Using TestHost.OwnCatalog()
            Dim share As String = Nothing
            Dim main = AdminWithServerFolder(share)
            Dim bak = IO.Path.Combine(NewFolder("bak"), "login.bak")
            ' The backup is made directly by the server rather than through the program. That way
            ' this test depends only on the restore path.
            TestHost.Sql("BACKUP DATABASE [" & Melvirel.MyModule.InitialCatalog & "] TO DISK = N'" & bak.Replace("'", "''") & "'")
            TestHost.Answers.Enqueue(DialogResult.Yes)
            MainFixture.Restarts(Sub() MainFixture.Opened(Sub() MainFixture.Click(main.msMainMenu_Admin_AdminSettings_Restore), MainFixture.ChooseFile(bak)))
            Assert.Contains("Ανάκτηση αντιγράφου ασφαλείας: Η διαδικασία Ανάκτησης ολοκληρώθηκε." & vbLf & "Η εφαρμογή θα επανεκκινήσει.", TestHost.Messages.Select(Function(m) m.Replace(vbCrLf, vbLf)))
            ' Opening the connection is the assertion: Open throws, and fails the test, if the
            ' rebuilt login or its password does not match.
            Using cn As New Data.SqlClient.SqlConnection($"Data Source={TestHost.Server};Initial Catalog={Melvirel.MyModule.InitialCatalog};User ID=DatabaseLogin;Password=DATABASE_LOGIN_PASSWORD_PLACEHOLDER")
                cn.Open()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The daily automatic backup (bwAutoBackUp, on the local server): with a backup folder set, the
    ''' server's .bak goes gzipped into that folder's folder of the day and the day is marked done;
    ''' without one, the server keeps a copy in its own backup folder. Either way once a day.
    ''' </summary>
    <Fact>
    Public Sub AutomaticDailyBackup()
        Using TestHost.OwnCatalog()
            Dim share As String = Nothing
            Dim main = AdminWithServerFolder(share)
            Dim folder = NewFolder("autobackup")
            ' The date comes from the SQL Server clock, because the expected folder of the day is
            ' named after it in yyyy-MM-dd form.
            Dim today As Date = Melvirel.MyModule.GetDateTimeFromSQLServer()
            ' SetSettings returns the previous values, and RestoreSettings puts them back in
            ' Finally. The backup password is encrypted with a key of its own, not with Key.
            Dim old = MainFixture.SetSettings("EnableAutoBackUp", 1, "AutoBackUpFolder", folder, "AutoBackUpUserName", "backup",
                                              "AutoBackUpPassword", Melvirel.MyModule.Encrypt("Backup-Pass1", "YOUR_DECRYPTION_KEY"))
            Try
                ' Emptying tblAutoBackUp means today is not yet marked done, so the worker has to
                ' make a backup.
                TestHost.Sql("DELETE FROM tblAutoBackUp")
                main.bwAutoBackUp.RunWorkerAsync()
                ' WaitFor polls until the worker is idle. If the limit is reached it returns
                ' False, which fails the test instead of reading files that are still being
                ' written.
                Assert.True(WaitFor(Function() Not main.bwAutoBackUp.IsBusy, 150))
                Dim gz = IO.Path.Combine(folder, today.ToString("yyyy-MM-dd"), "Absence.bak.gz")
                Assert.True(IO.File.Exists(gz))
                ' Dropping the last three characters removes ".gz" and leaves the .bak path next
                ' to the archive.
                Dim bak = gz.Substring(0, gz.Length - 3)
                ' The archive is decompressed to a plain .bak because RESTORE DATABASE cannot read
                ' gzip.
                Using src = IO.File.OpenRead(gz), unzip As New IO.Compression.GZipStream(src, IO.Compression.CompressionMode.Decompress), dst = IO.File.Create(bak)
                    unzip.CopyTo(dst)
                End Using
                AssertIsBackup(bak)
                Assert.Empty(IO.Directory.GetFiles(share))
                ' A successful run writes one tblAutoBackUp row with Succesfull set to 1, and that
                ' row is what marks the day as done.
                Dim rows = TestHost.Sql("SELECT Succesfull FROM tblAutoBackUp")
                Assert.Equal(1, rows.Rows.Count)
                Assert.Equal(1, CInt(rows.Rows(0)("Succesfull")))

                ' Done for today: a second start makes no other backup.
                IO.File.Delete(gz)
                main.bwAutoBackUp.RunWorkerAsync()
                Assert.True(WaitFor(Function() Not main.bwAutoBackUp.IsBusy, 60))
                Assert.False(IO.File.Exists(gz))
                ' Still exactly one row: the second run neither backed up nor logged another
                ' attempt.
                Assert.Equal(1, TestHost.Sql("SELECT * FROM tblAutoBackUp").Rows.Count)

                ' Without the folder's backup the server keeps its own copy.
                MainFixture.SetSettings("EnableAutoBackUp", 0)
                TestHost.Sql("DELETE FROM tblAutoBackUp")
                Dim serverFolder = BackupDirectory()
                ' The files matching *_<catalog>.bak before the run are taken as a snapshot.
                ' Except then leaves only the copy this run made, even if older copies exist.
                Dim before = IO.Directory.GetFiles(serverFolder, "*_" & Melvirel.MyModule.InitialCatalog & ".bak")
                main.bwAutoBackUp.RunWorkerAsync()
                Assert.True(WaitFor(Function() Not main.bwAutoBackUp.IsBusy, 60))
                Dim made = IO.Directory.GetFiles(serverFolder, "*_" & Melvirel.MyModule.InitialCatalog & ".bak").Except(before).ToList()
                Assert.Single(made)
                AssertIsBackup(made(0))
                Assert.Equal(1, CInt(TestHost.Sql("SELECT Succesfull FROM tblAutoBackUp").Rows(0)("Succesfull")))
            Finally
                ' Settings are restored and the main window, which owns bwAutoBackUp, is disposed,
                ' whether or not an assertion failed.
                MainFixture.RestoreSettings(old)
                main.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>The SQL Server's own backup folder, as the program reads it from the server's registry.</summary>
    Private Shared Function BackupDirectory() As String
        ' xp_instance_regread reads the instance's BackupDirectory registry value into @dir. The
        ' final SELECT returns it as column d, so the result is a one-row table.
        Return CStr(TestHost.Sql("declare @dir nvarchar(4000) exec master.dbo.xp_instance_regread N'HKEY_LOCAL_MACHINE', N'Software\Microsoft\MSSQLServer\MSSQLServer', N'BackupDirectory', @dir output, 'no_output' select @dir AS d").Rows(0)("d"))
    End Function

    ''' <summary>
    ''' "Αντίγραφο στον τοπικό Server" keeps a timestamped copy in the server's backup folder;
    ''' "Επαναφορά από τον τοπικό Server" lists those copies, restores the one chosen by its number
    ''' and restarts the program.
    ''' </summary>
    <Fact>
    Public Sub LocalServerBackUpAndRestore()
        Using TestHost.OwnCatalog()
            Dim share As String = Nothing
            Dim main = AdminWithServerFolder(share)
            ' Copies older than 20 days are removed once the folder holds more than 20.
            Dim oldCopies = Enumerable.Range(0, 21).Select(Function(i) IO.Path.Combine(BackupDirectory(), "20200101000000_MWprune" & i.ToString("00") & ".bak")).ToList()
            ' One real backup is made, and the other twenty are byte copies of it. The overwrite
            ' flag lets a rerun replace files left by a failed run.
            TestHost.Sql("BACKUP DATABASE [" & Melvirel.MyModule.InitialCatalog & "] TO DISK = N'" & oldCopies(0) & "'")
            For Each c In oldCopies.Skip(1)
                IO.File.Copy(oldCopies(0), c, True)
            Next
            MainFixture.Click(main.msMainMenu_Admin_AdminSettings_BackUpToLocalServer)
            Dim done = TestHost.Messages.Single(Function(m) m.StartsWith("Δημιουργία αντιγράφου: Το αντίγραφο "))
            ' The copy's name is the fifth space-separated word of the completion message. The
            ' message is expected to carry it as timestamp_catalog, without ".bak".
            Dim name = done.Split(" "c)(4)
            Assert.EndsWith("_" & Melvirel.MyModule.InitialCatalog, name)
            Dim file = IO.Path.Combine(BackupDirectory(), name & ".bak")
            Assert.True(IO.File.Exists(file))
            AssertIsBackup(file)
            ' Every planted old copy must be gone after the new backup.
            Assert.DoesNotContain(oldCopies, Function(c) IO.File.Exists(c))

            ' The copies are listed numbered, by their time; the number of this one is typed in.
            Dim stamp = Date.ParseExact(name.Substring(0, 14), "yyyyMMddHHmmss", Nothing).ToString("dd/MM/yyyy - HH:mm:ss")
            Dim listed As String = Nothing
            ' The marker is deleted after the backup, so a count of 1 after the restore proves the
            ' copy was applied.
            TestHost.Sql("DELETE FROM Teachers WHERE PMP=@p0", MarkerPMP)
            TestHost.Messages.Clear()
            TestHost.Answers.Enqueue(DialogResult.Yes)
            Dim restarts = MainFixture.Restarts(
                Sub() MainFixture.Opened(Sub() MainFixture.Click(main.msMainMenu_Admin_AdminSettings_RestoreFromLocalServer),
                                         Sub(f) f.BeginInvoke(Sub()
                                                                  listed = f.Controls("rtbFiles").Text
                                                                  ' Splitting on both LF and CR with empty entries
                                                                  ' removed handles either line break. Last picks the
                                                                  ' latest line ending with the stamp, and the text
                                                                  ' before its first period is the number typed in; a
                                                                  ' line "3. <stamp>" gives "3".
                                                                  Dim line = listed.Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries).Last(Function(l) l.EndsWith(stamp))
                                                                  f.Controls("txtSelection").Text = line.Split("."c)(0)
                                                                  ' The form is closed with btnCancel. The assertions
                                                                  ' that follow show that the copy whose number was
                                                                  ' typed is still restored and the program restarts
                                                                  ' once.
                                                                  CType(f.Controls("btnCancel"), Button).PerformClick()
                                                              End Sub)))
            Assert.Contains(stamp, listed)
            ' The restore confirmation has to name this very copy, so its text is expected to end
            ' with the .bak file name.
            Assert.Contains(TestHost.Messages, Function(m) m.StartsWith("Επαναφορά αντιγράφου: Η βάση δεδομένων θα επανέλθει") AndAlso m.EndsWith(name & ".bak"))
            Assert.Contains("Αλλαγές στη βάση δεδομένων: Η εφαρμογή θα επανεκκινήσει για να εφαρμοστούν οι αλλαγές.", TestHost.Messages)
            Assert.Equal(1, MarkerCount())
            Assert.Single(restarts)
            main.Dispose()
        End Using
    End Sub
    ''' <summary>
    ''' frmSettings ("Αρχικές Ρυθμίσεις"), "Αποθήκευση": the school's name, year and district go into
    ''' Settings (and the new name into the central school list and the main window), a pending
    ''' user is approved with a position and a new password; each change of name or year restarts
    ''' the statistics' count (Sync, ConsiderCurrentYear). The school type link opens the period
    ''' times and shows the type.
    ''' </summary>
    <Fact>
    Public Sub SettingsSaveSchoolAndApproveUser()
        ' Saving checks every listed user, so the catalog holds only this test's users.
        Using TestHost.OwnCatalog()
            MainFixture.LogIn("mw_settings", "Διαχεριστής", "Συστήματος", "00000", 0)
            MainFixture.CentralOnStandIn()
            ' The timestamp makes both school names unique in the central list, which keeps its
            ' rows across runs.
            Dim stamp = DateTime.Now.ToString("HHmmssfff")
            Dim oldName = "Γυμνάσιο Παλιό " & stamp
            Dim newName = "Γυμνάσιο Νέο " & stamp
            Const Ip As String = "203.0.113.88"
            ' The central row holds the old name and this IP. After saving, the test looks for a
            ' row with the new name and the same IP, so saving must rename this row. The remote
            ' data source setting below matches the row's value.
            MainFixture.Central("INSERT INTO tblSchoolSettings (SchoolPublicIP, SchoolName, RemoteDataSource) VALUES (@p0, @p1, @p2)", values:={Ip, oldName, Ip & ",1433\SQLEXPRESS"})
            Melvirel.My.MySettings.Default.RemoteDataSource = Melvirel.MyModule.Encrypt(Ip & ",1433\SQLEXPRESS", Key)
            ' ConsiderCurrentYear starts at 1 so the test can see saving reset it to 0.
            Dim old = MainFixture.SetSettings("SchoolName", oldName, "SchoolYear", "2025-2026", "SchoolDistrict", "Λεμεσός", "SchoolType", 2, "ConsiderCurrentYear", 1)
            TestHost.Sql("DELETE FROM tblUsers WHERE UserName=N'mw_pending'")
            ' A pending user has userApproved 0. Passwords in tblUsers are encrypted with the
            ' password itself as the key, the same form the checks below compute.
            TestHost.Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved, Ver, TeMobile, userEmail, YPPANemail) " &
                         "VALUES (N'mw_pending', N'Σωτήρης', N'Ιακώβου', N'MW7301', N'Φιλόλογος', @p0, N'', 5, 0, 2, N'', N'', N'')", Melvirel.MyModule.Encrypt("Arxiko-1", "Arxiko-1"))
            TestHost.Sql("DELETE FROM Sync")
            ' Sync starts with a past date and a count of 5, so the reset after saving shows as
            ' today's date and "0".
            TestHost.Sql("INSERT INTO Sync (Field1, Field2) VALUES (@p0, @p1)", Melvirel.MyModule.Encrypt("2020/01/01", "YOUR_ENCRYPTION_KEY"), Melvirel.MyModule.Encrypt("5", "YOUR_ENCRYPTION_KEY"))
            MainFixture.LoadTables()
            Dim frm As New Melvirel.frmSettings
            Try
                frm.Show()
                Assert.Equal(oldName, frm.txtSchoolName.Text)
                Assert.Equal("Γυμνάσιο", frm.llblSchoolType.Text)
                frm.txtSchoolName.Text = newName
                frm.txtSchoolYear.Text = "2026-2027"
                frm.cbDistrict.Text = "Λάρνακα"
                Dim row = frm.dgvUsers.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("UserName").Value) = "mw_pending")
                ' Making a cell of the row current and then calling EndEdit and EndCurrentEdit
                ' commits the typed values to the bound data row. Without that, cmdOk would save
                ' the old values.
                frm.dgvUsers.CurrentCell = row.Cells("userApproved")
                row.Cells("userApproved").Value = True
                row.Cells("userPrivilages").Value = 4
                row.Cells("userPassword").Value = "Egkrisi-22"
                frm.dgvUsers.EndEdit()
                frm.BindingContext(frm.dgvUsers.DataSource).EndCurrentEdit()
                frm.cmdOk.PerformClick()

                Assert.Contains("Αποθήκευση: Οι αλλαγές αποθηκεύτηκαν με επιτυχία.", TestHost.Messages)
                Dim s = TestHost.Sql("SELECT SchoolName, SchoolYear, SchoolDistrict, ConsiderCurrentYear FROM Settings").Rows(0)
                Assert.Equal(newName, CStr(s("SchoolName")))
                Assert.Equal("2026-2027", CStr(s("SchoolYear")))
                Assert.Equal("Λάρνακα", CStr(s("SchoolDistrict")))
                ' Changing the name or the year clears ConsiderCurrentYear, alongside the Sync
                ' reset checked below.
                Assert.Equal(0, CInt(s("ConsiderCurrentYear")))
                Dim u = TestHost.Sql("SELECT userApproved, userPrivilages, userPassword FROM tblUsers WHERE UserName=N'mw_pending'").Rows(0)
                Assert.True(CBool(u("userApproved")))
                Assert.Equal(4, CInt(u("userPrivilages")))
                Assert.Equal(Melvirel.MyModule.Encrypt("Egkrisi-22", "Egkrisi-22"), CStr(u("userPassword")))
                Assert.Equal(1, MainFixture.Central("SELECT * FROM tblSchoolSettings WHERE SchoolName=@p0 AND SchoolPublicIP=@p1", values:={newName, Ip}).Rows.Count)
                ' The main window's label shows the new name. Finally clears the default frmMain
                ' instance this creates, so it does not carry into other tests.
                Assert.Equal(newName, Melvirel.My.MyProject.Forms.frmMain.lblSchoolName.Text)
                Dim today As Date = Melvirel.MyModule.GetDateTimeFromSQLServer()
                Dim sync = TestHost.Sql("SELECT Field1, Field2 FROM Sync").Rows(0)
                Assert.Equal(today.ToString("yyyy/MM/dd"), Melvirel.MyModule.Decrypt(CStr(sync("Field1")), "YOUR_ENCRYPTION_KEY"))
                Assert.Equal("0", Melvirel.MyModule.Decrypt(CStr(sync("Field2")), "YOUR_ENCRYPTION_KEY"))

                ' The link handler is called directly with empty event arguments. Opened collects
                ' the forms it shows.
                Dim opened = MainFixture.Opened(Sub() CallPrivate(frm, "llblSchoolType_LinkClicked", frm.llblSchoolType, New LinkLabelLinkClickedEventArgs(Nothing)))
                Assert.Contains(opened, Function(f) f.GetType().Name = "frmPeriodTimes")
                Assert.Equal("Γυμνάσιο", frm.llblSchoolType.Text)
            Finally
                frm.Dispose()
                Melvirel.My.MyProject.Forms.frmMain = Nothing
                MainFixture.RestoreSettings(old)
                ' Prepare resets the test host's state after this test changes the catalog, the
                ' central list and the settings.
                TestHost.Prepare()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' frmSettings' user list: "Αποσύνδεση" frees the teacher a user was linked to (Teachers.PMP),
    ''' keeping the user; "Διαγραφή" deletes the user and frees the teacher, in the database and in
    ''' the in-memory tables.
    ''' </summary>
    <Fact>
    Public Sub SettingsUnlinkAndDeleteUsers()
        MainFixture.LogIn("mw_users", "Διαχεριστής", "Συστήματος", "00000", 0)
        ' Each string packs user name, PMP, surname and first name, separated by '|'. The rows are
        ' deleted before they are inserted, so the test can run again without OwnCatalog.
        For Each u In {"mw_unlink|MW7401|Ανδρέου|Κώστας", "mw_delete|MW7402|Πετρίδου|Χρυσταλλένη"}
            Dim p = u.Split("|"c)
            TestHost.Sql("DELETE FROM tblUsers WHERE UserName=@p0", p(0))
            TestHost.Sql("DELETE FROM Teachers WHERE PMP=@p0", p(1))
            ' The parameters arrive as @p0 user, @p1 PMP, @p2 surname, @p3 first name. The
            ' teacher's FullName is surname, a space, then first name, which is the text the
            ' grid's ConnectedTeacher column shows.
            TestHost.Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved, Ver, TeMobile, userEmail, YPPANemail) " &
                         "VALUES (@p0, @p3, @p2, @p1, N'Φιλόλογος', N'x', N'', 5, 1, 2, N'', N'', N'')", p(0), p(1), p(2), p(3))
            TestHost.Sql("INSERT INTO Teachers (PMP, FullName) VALUES (@p0, @p1)", p(1), p(2) & " " & p(3))
        Next
        MainFixture.LoadTables()
        Dim frm As New Melvirel.frmSettings
        Try
            frm.Show()
            ' Single throws when the name matches no grid row or more than one. A duplicate or
            ' missing user therefore fails the test at once.
            Dim pick = Function(name As String) frm.dgvUsers.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("UserName").Value) = name)
            Assert.Equal("Ανδρέου Κώστας", CStr(pick("mw_unlink").Cells("ConnectedTeacher").Value))
            frm.dgvUsers.CurrentCell = pick("mw_unlink").Cells("UserName")
            TestHost.Answers.Enqueue(DialogResult.Yes)
            frm.cmdDisconnect.PerformClick()
            Assert.Contains("Αποσύνδεση: Η αποσύνδεση ολοκληρώθηκε με επιτυχία", TestHost.Messages)
            ' Unlinking sets the teacher's PMP to an empty string and keeps both the teacher and
            ' the user.
            Assert.Equal("", CStr(TestHost.Sql("SELECT PMP FROM Teachers WHERE FullName=N'Ανδρέου Κώστας'").Rows(0)("PMP")))
            Assert.Equal(1, TestHost.Sql("SELECT * FROM tblUsers WHERE UserName=N'mw_unlink'").Rows.Count)
            Assert.Equal("", CStr(pick("mw_unlink").Cells("ConnectedTeacher").Value))
            ' After unlinking, the user's name cell has a red background.
            Assert.Equal(Color.Red, pick("mw_unlink").Cells("UserName").Style.BackColor)

            ' The id is read before the delete, because the row disappears from the grid and the
            ' in-memory table has to be checked by id.
            Dim deletedId = CInt(pick("mw_delete").Cells("UsersID").Value)
            frm.dgvUsers.CurrentCell = pick("mw_delete").Cells("UserName")
            TestHost.Answers.Enqueue(DialogResult.Yes)
            frm.cmdDeleteUser.PerformClick()
            Assert.Equal(0, TestHost.Sql("SELECT * FROM tblUsers WHERE UserName=N'mw_delete'").Rows.Count)
            Assert.Equal("", CStr(TestHost.Sql("SELECT PMP FROM Teachers WHERE FullName=N'Πετρίδου Χρυσταλλένη'").Rows(0)("PMP")))
            Assert.DoesNotContain(frm.dgvUsers.Rows.Cast(Of DataGridViewRow), Function(r) CStr(r.Cells("UserName").Value) = "mw_delete")
            ' Both in-memory copies are updated as well: the user's row is gone, and no teacher
            ' keeps the freed PMP.
            Assert.Empty(Melvirel.mdCopyTablesToPublicVar.tblUsers_.Select("UsersID = " & deletedId))
            Assert.Empty(Melvirel.mdCopyTablesToPublicVar.Teachers_.Select("PMP = 'MW7402'"))
        Finally
            frm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' frmSettings, "Αποθήκευση": a school year of letters gets the format message; a user not yet
    ''' approved and with no position is saved with a new password.
    ''' </summary>
    <Fact>
    Public Sub SettingsSaveChecksTheYearAndAPendingUserWithoutPosition()
        Using TestHost.OwnCatalog()
            MainFixture.LogIn("mw_pending2", "Διαχεριστής", "Συστήματος", "00000", 0)
            MainFixture.SetSettings("SchoolName", "Γυμνάσιο Εκκρεμότητας", "SchoolYear", "2025-2026")
            ' userPrivilages is NULL, so the user has no position. The save has to accept this
            ' together with the new password.
            TestHost.Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved, Ver, TeMobile, userEmail, YPPANemail) " &
                         "VALUES (N'mw_nopos', N'Ελένη', N'Νικολάου', N'MW7501', N'Φιλόλογος', N'x', N'', NULL, 0, 2, N'', N'', N'')")
            MainFixture.LoadTables()
            Dim frm As New Melvirel.frmSettings
            Try
                frm.Show()
                ' A year made of letters is refused with a message starting with the
                ' wrong-school-year title. The form stays open, so the same form is corrected and
                ' saved again.
                frm.txtSchoolYear.Text = "ΕΕΕΕ-ΕΕΕΕ"
                frm.cmdOk.PerformClick()
                Assert.Contains(TestHost.Messages, Function(m) m.StartsWith("Λάθος Σχολική Χρονιά: "))
                frm.txtSchoolYear.Text = "2026-2027"
                Dim row = frm.dgvUsers.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("UserName").Value) = "mw_nopos")
                frm.dgvUsers.CurrentCell = row.Cells("userPassword")
                row.Cells("userPassword").Value = "Neos-Kodikos3"
                frm.dgvUsers.EndEdit()
                frm.BindingContext(frm.dgvUsers.DataSource).EndCurrentEdit()
                frm.cmdOk.PerformClick()
                Assert.Contains("Αποθήκευση: Οι αλλαγές αποθηκεύτηκαν με επιτυχία.", TestHost.Messages)
                Assert.Equal(Melvirel.MyModule.Encrypt("Neos-Kodikos3", "Neos-Kodikos3"), CStr(TestHost.Sql("SELECT userPassword FROM tblUsers WHERE UserName=N'mw_nopos'").Rows(0)(0)))
            Finally
                frm.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>The school's logo: chosen through the file dialog it is stored in Settings.SchoolLogo; "Διαγραφή" removes it.</summary>
    <Fact>
    Public Sub SettingsSchoolLogo()
        MainFixture.LogIn("mw_logo", "Διαχεριστής", "Συστήματος", "00000", 0)
        MainFixture.LoadTables()
        ' The logo is cleared first, so the form opens with no background image and the added one
        ' can be told apart.
        Dim old = MainFixture.SetSettings("SchoolLogo", Nothing)
        Dim png = IO.Path.Combine(NewFolder("logo"), "logo.png")
        ' The picture is 24×16 with one pixel set. The size is checked after the bytes round-trip
        ' through the database.
        Using bmp As New Bitmap(24, 16)
            bmp.SetPixel(3, 4, Color.Blue)
            bmp.Save(png, Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim frm As New Melvirel.frmSettings
        Try
            frm.Show()
            Assert.Null(frm.pbSchoolLogo.BackgroundImage)
            MainFixture.Opened(Sub() CallPrivate(frm, "llblAddLogo_LinkClicked", frm.llblAddLogo, New LinkLabelLinkClickedEventArgs(Nothing)), MainFixture.ChooseFile(png))
            Dim stored = TestHost.Sql("SELECT SchoolLogo FROM Settings").Rows(0)("SchoolLogo")
            Assert.False(IsDBNull(stored))
            ' The stored bytes are decoded back into an image. A size of 24×16 shows the chosen
            ' file was stored, not some other image.
            Using img = Image.FromStream(New IO.MemoryStream(CType(stored, Byte())))
                Assert.Equal(New Size(24, 16), img.Size)
            End Using
            Assert.NotNull(frm.pbSchoolLogo.BackgroundImage)

            ' This Yes answers the confirmation before the logo is deleted. Afterwards the column
            ' is NULL and the picture box is empty.
            TestHost.Answers.Enqueue(DialogResult.Yes)
            CallPrivate(frm, "llblDeleteLogo_LinkClicked", frm.llblDeleteLogo, New LinkLabelLinkClickedEventArgs(Nothing))
            Assert.True(IsDBNull(TestHost.Sql("SELECT SchoolLogo FROM Settings").Rows(0)("SchoolLogo")))
            Assert.Null(frm.pbSchoolLogo.BackgroundImage)
            Assert.Contains("Διαγραφή Λογότυπου: Το λογότυπο διαγράφηκε με επιτυχία.", TestHost.Messages)
        Finally
            frm.Dispose()
            MainFixture.RestoreSettings(old)
        End Try
    End Sub

    ''' <summary>
    ''' A new user of this PC ("Δημιουργία χρήστη" on the login form) fills frmPersonalSettings, gets
    ''' a unique ΠΜΠ generated, is linked to the teacher of the same name (frmSelectTeacher) and is
    ''' stored by RegUser, not yet approved.
    ''' </summary>
    <Fact>
    Public Sub PersonalSettingsRegisterNewUser()
        TestHost.Prepare()
        GreekCulture()
        ' An empty xGUID setting comes before the login form is created.
        Melvirel.My.MySettings.Default.xGUID = ""
        TestHost.Sql("DELETE FROM tblUsers WHERE UserName=N'mw_newuser'")
        TestHost.Sql("DELETE FROM Teachers WHERE FullName=N'Κωνσταντίνου Μαρία'")
        ' The teacher has an empty PMP and the same surname-then-first-name as the user being
        ' registered. frmSelectTeacher offers this teacher, and registration writes the generated
        ' PMP into it.
        TestHost.Sql("INSERT INTO Teachers (PMP, FullName) VALUES (N'', N'Κωνσταντίνου Μαρία')")
        MainFixture.LoadTables()
        Dim generated As String = Nothing
        Dim selected As String = Nothing
        Dim login As New Melvirel.FrmLogin
        ' The login form reports to the splash screen, as at start-up.
        Melvirel.My.MyProject.Application.SplashScreen = New Melvirel.frmSplash
        Try
            Dim opened = MainFixture.Opened(
                Sub() CallPrivate(login, "LlblCreateUser_LinkClicked", login.llblCreateUser, New LinkLabelLinkClickedEventArgs(Nothing)),
                MainFixture.OnDialog(Sub(f)
                                      If TypeOf f Is Melvirel.frmPersonalSettings Then
                                          Dim p = CType(f, Melvirel.frmPersonalSettings)
                                          p.txtUserName.Text = "mw_newuser"
                                          p.txtUserFirstName.Text = "Μαρία"
                                          p.txtUserLastName.Text = "Κωνσταντίνου"
                                          ' Clicking the info label fills txtUserPMP with the
                                          ' generated value. The test keeps that value to compare
                                          ' with both the user and the teacher.
                                          CallPrivate(p, "lblInfo_Click", p.lblInfo, EventArgs.Empty)
                                          generated = p.txtUserPMP.Text
                                          p.cmbUserSpecialty.Text = "Φιλολογικών"
                                          p.cmbPosition.SelectedValue = 5
                                          p.txtPassword.Text = "Neos-Xristis7"
                                          p.txtRePassword.Text = "Neos-Xristis7"
                                          p.txtTeMobile.Text = "99000111"
                                          p.txtuserEmail.Text = "maria@example.com"
                                          p.cmdOk.PerformClick()
                                      ElseIf TypeOf f Is Melvirel.frmSelectTeacher Then
                                          Dim t = CType(f, Melvirel.frmSelectTeacher)
                                          selected = t.cmbSelectTeacher.Text
                                          t.cmdSave.PerformClick()
                                      Else
                                          f.Close()
                                      End If
                                  End Sub))
            ' Exactly these two forms open, in this order. No other dialog is shown along the way.
            Assert.Equal({"frmPersonalSettings", "frmSelectTeacher"}, opened.Select(Function(f) f.GetType().Name).ToArray())
            Assert.Equal("Κωνσταντίνου Μαρία", selected)
            Assert.Contains("Αποθήκευση επιτυχής: Οι αλλαγές έχουν αποθηκευτεί με επιτυχία.", TestHost.Messages)
            ' Guid.Parse acts as an assertion: it throws, and fails the test, if the generated ΠΜΠ
            ' is not a GUID.
            Guid.Parse(generated)
            Dim u = TestHost.Sql("SELECT * FROM tblUsers WHERE UserName=N'mw_newuser'").Rows(0)
            Assert.Equal(generated, CStr(u("userPMP")))
            Assert.Equal("Μαρία", CStr(u("userFirstName")))
            Assert.Equal(Melvirel.MyModule.Encrypt("Neos-Xristis7", "Neos-Xristis7"), CStr(u("userPassword")))
            Assert.Equal(5, CInt(u("userPrivilages")))
            Assert.False(CBool(u("userApproved")))
            Assert.Equal("99000111", CStr(u("TeMobile")))
            Assert.Equal(generated, CStr(TestHost.Sql("SELECT PMP FROM Teachers WHERE FullName=N'Κωνσταντίνου Μαρία'").Rows(0)("PMP")))
        Finally
            login.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' "Ρυθμίσεις" on the main window: the user's own profile, prefilled; a taken user name or
    ''' unequal passwords are refused, otherwise the changes are stored (database and memory). The
    ''' declared duties show with their approval and the link opens frmAddSpecialDuties.
    ''' </summary>
    <Fact>
    Public Sub PersonalSettingsEditOwnProfile()
        ' The last argument is the user's current password. The form is expected to show it
        ' prefilled, as steps(0) checks.
        MainFixture.LogIn("mw_profile", "Λουκία", "Ευαγγέλου", "MW7501", 5, "Palios-Kod1")
        TestHost.Sql("DELETE FROM tblUsers WHERE UserName=N'mw_taken'")
        TestHost.Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved) VALUES (N'mw_taken', N'Α', N'Β', N'MW7502', N'Φιλόλογος', N'x', N'', 5, 1)")
        TestHost.Sql("DELETE FROM tblExtraDuties WHERE dtTeacherName=N'Ευαγγέλου Λουκία'")
        ' One declared duty that is not yet approved. The duties text names it and adds the
        ' not-approved note.
        TestHost.Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (N'Ευαγγέλου Λουκία', 3, N'Β93', 0)")
        MainFixture.LoadTables()
        Dim main As New Melvirel.frmMain
        Dim steps As New List(Of String)
        Try
            Dim opened = MainFixture.Opened(
                Sub() MainFixture.Click(main.cmdSettings),
                MainFixture.OnDialog(Sub(f)
                                      If Not TypeOf f Is Melvirel.frmPersonalSettings Then
                                          f.Close()
                                          Return
                                      End If
                                      Dim p = CType(f, Melvirel.frmPersonalSettings)
                                      ' The form's state is recorded in steps while the dialog is
                                      ' open, because the form is gone by the time the assertions
                                      ' run.
                                      steps.Add(p.txtUserName.Text & "|" & p.txtUserPMP.Text & "|" & p.txtPassword.Text)
                                      steps.Add(p.txtSpecialDuties.Text)
                                      steps.Add(p.llblSpecialDuties.Enabled.ToString())
                                      CallPrivate(p, "llblSpecialDuties_LinkClicked", p.llblSpecialDuties, New LinkLabelLinkClickedEventArgs(Nothing))
                                      ' A name taken by another user is refused, and the form
                                      ' stays open. Messages accumulate, so steps(3) holds every
                                      ' message so far.
                                      p.txtUserName.Text = "mw_taken"
                                      p.cmdOk.PerformClick()
                                      steps.Add(String.Join(" | ", TestHost.Messages))
                                      p.txtUserName.Text = "mw_profile"
                                      p.txtPassword.Text = "Neos-Kod22"
                                      ' Passwords that differ are refused next. Correcting the
                                      ' repeat lets the third save go through.
                                      p.txtRePassword.Text = "Allos-Kod22"
                                      p.cmdOk.PerformClick()
                                      steps.Add(String.Join(" | ", TestHost.Messages))
                                      p.txtRePassword.Text = "Neos-Kod22"
                                      p.txtTeMobile.Text = "99555666"
                                      p.txtuserEmail.Text = "loukia@example.com"
                                      p.cmdOk.PerformClick()
                                  End Sub))
            Assert.Equal("mw_profile|MW7501|Palios-Kod1", steps(0))
            Assert.StartsWith("Υπεύθυνος Β.Δ. Τμήματος Β93", steps(1))
            Assert.Contains("*Δεν έχουν εγκριθεί ένα ή περισσότερα από τα καθήκοντα", steps(1))
            Assert.Equal("True", steps(2))
            Assert.Equal({"frmPersonalSettings", "frmAddSpecialDuties"}, opened.Select(Function(f) f.GetType().Name).ToArray())
            Assert.Contains("Λάθος όνομα χρήστη: Το όνομα χρήστη που έχετε επιλέξει χρησιμοποιείται ήδη.", steps(3))
            Assert.Contains("Λάθος Κωδικός Πρόσβασης: Ο κωδικός πρόσβασης", steps(4))
            Assert.Contains("Αποθήκευση επιτυχής: Οι αλλαγές έχουν αποθηκευτεί με επιτυχία.", TestHost.Messages)
            Dim u = TestHost.Sql("SELECT * FROM tblUsers WHERE UserName=N'mw_profile'").Rows(0)
            Assert.Equal("99555666", CStr(u("TeMobile")))
            Assert.Equal("loukia@example.com", CStr(u("userEmail")))
            Assert.Equal(Melvirel.MyModule.Encrypt("Neos-Kod22", "Neos-Kod22"), CStr(u("userPassword")))
            ' The in-memory user row carries the new mobile number too, not just the database row.
            Dim mem = Melvirel.mdCopyTablesToPublicVar.tblUsers_.Select("UserName = 'mw_profile'").Single()
            Assert.Equal("99555666", CStr(mem("TeMobile")))
        Finally
            main.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' frmSelectSchool: the central list of schools seen in the statistics of the last six months
    ''' (and the special entries, first), narrowed as the search term is typed; "Επιλογή" answers OK
    ''' with the school's id.
    ''' </summary>
    <Fact>
    Public Sub SelectSchoolFromTheCentralList()
        TestHost.Prepare()
        MainFixture.CentralOnStandIn()
        Dim stamp = DateTime.Now.ToString("HHmmssfff")
        Dim recent = "Λύκειο Πρόσφατο " & stamp
        Dim stale = "Λύκειο Ξεχασμένο " & stamp
        ' IF NOT EXISTS inserts each special entry only once, because the central list keeps its
        ' rows between runs.
        For Each special In {"Επαναφορά Αρχικών Ρυθμίσεων", "Όνομα Σχολείου Δοκιμαστικής Έκδοσης"}
            MainFixture.Central("IF NOT EXISTS (SELECT * FROM tblSchoolSettings WHERE SchoolName=@p0) INSERT INTO tblSchoolSettings (SchoolPublicIP, SchoolName) VALUES (N'0.0.0.0', @p0)", values:={special})
        Next
        For Each school In {recent, stale}
            MainFixture.Central("INSERT INTO tblSchoolSettings (SchoolPublicIP, SchoolName) VALUES (N'203.0.113.90', @p0)", values:={school})
        Next
        Dim today As Date = Melvirel.MyModule.GetDateTimeFromSQLServer()
        ' The recent school has a statistics entry 20 days old, which is inside the six months.
        ' The stale school's entry is 9 months old, which is outside them.
        MainFixture.Central("INSERT INTO usgStats (SchoolName, usDate) VALUES (@p0, @p1)", values:={recent, today.AddDays(-20)})
        MainFixture.Central("INSERT INTO usgStats (SchoolName, usDate) VALUES (@p0, @p1)", values:={stale, today.AddMonths(-9)})
        Dim id = CInt(MainFixture.Central("SELECT SchoolSettingsID FROM tblSchoolSettings WHERE SchoolName=@p0", values:={recent}).Rows(0)(0))
        Dim frm As New Melvirel.frmSelectSchool
        Try
            frm.Show()
            ' names reads the combo box's current DataSource each time it is called, so it
            ' reflects the filter applied after the search text changes.
            Dim names = Function() CType(frm.cbSchoolName.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("SchoolName"))).ToList()
            Assert.Equal({"Επαναφορά Αρχικών Ρυθμίσεων", "Όνομα Σχολείου Δοκιμαστικής Έκδοσης"}, names().Take(2).ToArray())
            Assert.Contains(recent, names())
            Assert.DoesNotContain(stale, names())
            ' Including the timestamp in the term narrows the list to exactly the recent school.
            frm.txtSearchTerm.Text = "Πρόσφατο " & stamp
            Assert.Equal({recent}, names().ToArray())
            frm.cbSchoolName.SelectedIndex = 0
            frm.cmdSelect.PerformClick()
            Assert.Equal(DialogResult.OK, frm.DialogResult)
            ' SelectedValue carries the SchoolSettingsID of the chosen row.
            Assert.Equal(id, CInt(frm.cbSchoolName.SelectedValue))
        Finally
            frm.Dispose()
            TestHost.Prepare()
        End Try
    End Sub

    ''' <summary>
    ''' The database link of frmSettings opens frmSelectDatabase with the stored connection; saved
    ''' unchanged it changes nothing. A changed connection is stored encrypted as start-up reads it
    ''' and used from then on; a server without "\INSTANCE" is refused.
    ''' </summary>
    <Fact>
    Public Sub SelectDatabaseStoresTheConnection()
        MainFixture.LogIn("mw_database", "Διαχεριστής", "Συστήματος", "00000", 0)
        MainFixture.LoadTables()
        ' The stored connection is written encrypted, field by field, as start-up reads it. That
        ' lets the form show the plain values.
        With Melvirel.My.MySettings.Default
            .DataSource = Melvirel.MyModule.Encrypt(TestHost.Server, Key)
            .InitialCatalog = Melvirel.MyModule.Encrypt(Melvirel.MyModule.InitialCatalog, Key)
            .UserID = Melvirel.MyModule.Encrypt(Melvirel.MyModule.UserID, Key)
            .Password = Melvirel.MyModule.Encrypt(Melvirel.MyModule.Password, Key)
        End With
        Dim settings As New Melvirel.frmSettings
        Dim shown As String = Nothing
        Try
            settings.Show()
            ' Saving without changes shows an error message and stores nothing.
            MainFixture.Opened(Sub() CallPrivate(settings, "llblDatabasePath_LinkClicked", settings.llblDatabasePath, New LinkLabelLinkClickedEventArgs(Nothing)),
                               MainFixture.OnDialog(Sub(f)
                                                        Dim d = CType(f, Melvirel.frmSelectDatabase)
                                                        shown = d.txtDataSource.Text & "|" & d.txtInitialCatalog.Text & "|" & d.txtUserID.Text
                                                        d.cmdSave.PerformClick()
                                                    End Sub))
            Assert.Equal(TestHost.Server & "|" & Melvirel.MyModule.InitialCatalog & "|" & Melvirel.MyModule.UserID, shown)
            Assert.Contains("Σφάλμα: Δεν έχουν γίνει αλλαγές στη βάση δεδομένων.", TestHost.Messages)
        Finally
            settings.Dispose()
        End Try

        Dim frm As New Melvirel.frmSelectDatabase
        Try
            frm.Show()
            ' A server given without "\INSTANCE" is refused with a format message. is_Dirty stays
            ' False, so nothing was taken.
            frm.txtDataSource.Text = "127.0.0.1"
            frm.cmdSave.PerformClick()
            Assert.Contains(TestHost.Messages, Function(m) m.StartsWith("Διακομιστής: Ο διακομιστής πρέπει να δοθεί στη μορφή"))
            Assert.False(frm.is_Dirty)
            frm.txtDataSource.Text = TestHost.Server
            ' A valid server with a different catalog is accepted. The new catalog is used at once
            ' through MyModule.InitialCatalog and is stored encrypted in the settings.
            frm.txtInitialCatalog.Text = "AllhBash"
            frm.cmdSave.PerformClick()
            Assert.True(frm.is_Dirty)
            Assert.Equal(DialogResult.OK, frm.DialogResult)
            Assert.Equal("AllhBash", Melvirel.MyModule.InitialCatalog)
            Assert.Equal("AllhBash", Melvirel.MyModule.Decrypt(Melvirel.My.MySettings.Default.InitialCatalog, Key))
            Assert.Equal(TestHost.Server, Melvirel.MyModule.Decrypt(Melvirel.My.MySettings.Default.DataSource, Key))
        Finally
            frm.Dispose()
            ' Prepare resets the connection state that was changed to a catalog named AllhBash.
            TestHost.Prepare()
        End Try
    End Sub

    ''' <summary>
    ''' With Shift held, "Αντίγραφο στον τοπικό Server" writes the whole database as XML
    ''' (FrmExams.BackupExams(0)) to the chosen file, and "Επαναφορά από τον τοπικό Server" reads such
    ''' a file back into the tables (FrmExams.RestoreExams) and restarts the program.
    ''' </summary>
    <Fact>
    Public Sub ShiftHeldBacksUpAndRestoresTheDatabaseAsXml()
        ' The XML backup reads the catalog the program connected to first (MySqlModule), this class's.
        MainFixture.LogIn("mw_xmlbackup", "Διαχεριστής", "Συστήματος", "00000", 0)
        MainFixture.LoadTables()
        ' The marker is planted directly in the catalog, so the XML file must contain it.
        TestHost.Sql("DELETE FROM Teachers WHERE PMP=@p0", MarkerPMP)
        TestHost.Sql("INSERT INTO Teachers (PMP, FullName) VALUES (@p0, N'Αντίγραφο Ασφαλείας')", MarkerPMP)
        Dim file = IO.Path.Combine(NewFolder("xmlbackup"), "FullDBBackUp.xml")
        Dim main As New Melvirel.frmMain
        Try
            TestHost.Answers.Enqueue(DialogResult.Yes)
            ' WithKeysHeld makes Shift count as pressed during the click. That sends the menu item
            ' down the XML branch, with a save dialog, instead of the server-folder copy.
            MainFixture.WithKeysHeld(Keys.Shift, Sub() MainFixture.Opened(Sub() MainFixture.Click(main.msMainMenu_Admin_AdminSettings_BackUpToLocalServer), MainFixture.ChooseFile(file)))
            Assert.Contains("Επιβεβαίωση: Θέλετε να δημιουργήσετε αντίγραφο ασφαλείας της βάσης δεδομένων;", TestHost.Messages)
            Assert.Contains("Επιτυχία: Το αντίγραφο ασφαλείας δημιουργήθηκε με επιτυχία: " & file, TestHost.Messages)
            Dim ds As New DataSet
            ' ReadSchema rebuilds the tables from the schema inside the file. tblUsers, and the
            ' single marker in Teachers, show the file holds whole tables.
            ds.ReadXml(file, XmlReadMode.ReadSchema)
            Assert.Contains("tblUsers", ds.Tables.Cast(Of DataTable).Select(Function(t) t.TableName))
            Assert.Single(ds.Tables("Teachers").Select("PMP = '" & MarkerPMP & "'"))
            ' No copy in the server's backup folder: that is the path without Shift.
            Assert.DoesNotContain(TestHost.Messages, Function(m) m.StartsWith("Δημιουργία αντιγράφου"))

            ' The marker is removed before the restore, so a count of 1 afterwards proves the XML
            ' data was written back.
            TestHost.Sql("DELETE FROM Teachers WHERE PMP=@p0", MarkerPMP)
            TestHost.Messages.Clear()
            TestHost.Answers.Enqueue(DialogResult.Yes)
            Dim restarted As Boolean
            ' RestartTried reports whether the program tried to restart while the restore ran.
            MainFixture.WithKeysHeld(Keys.Shift, Sub() restarted = MainFixture.RestartTried(Sub() MainFixture.Opened(Sub() MainFixture.Click(main.msMainMenu_Admin_AdminSettings_RestoreFromLocalServer), MainFixture.ChooseFile(file))))
            Assert.True(restarted)
            Assert.Contains("Επιτυχία: Η επαναφορά ολοκληρώθηκε με επιτυχία από το αρχείο: " & file, TestHost.Messages)
            Assert.Contains("Επανεκκίνηση: Η εφαρμογή θα επανεκκινήσει για να εφαρμοστούν οι αλλαγές.", TestHost.Messages)
            Assert.Equal(1, MarkerCount())
            ' The logged-in user's row is present after the restore, because tblUsers is among the
            ' tables read back.
            Assert.Equal(1, TestHost.Sql("SELECT * FROM tblUsers WHERE UserName=N'mw_xmlbackup'").Rows.Count)
        Finally
            main.Dispose()
        End Try
    End Sub
End Class
