Imports Xunit

''' <summary>
''' What the program sends out or fetches, on stand-ins at 127.0.0.1 reached through its settings:
''' the usage statistics and the error log on the central server's catalog (the SQL Server stand-in
''' with its login), and the update check against Update.dat in a folder served on 127.0.0.1.
''' </summary>
Public Class MainOutwardTests
    Private Const Key As String = "ENCRYPTION_KEY_PLACEHOLDER"
    Private Const SyncKey As String = "YOUR_ENCRYPTION_KEY"

    ''' <summary>
    ''' bwSendUsageStatistics: on the first start (no Sync row) the school's counts go into the
    ''' central usgStats at once and Sync holds the day and the 2–7 days to the next send; before
    ''' those days have passed nothing more is sent.
    ''' </summary>
    <Fact>
    Public Sub UsageStatisticsReachTheCentralCatalog()
        Using TestHost.OwnCatalog()
            MainFixture.LogIn("mw_stats", "Διαχεριστής", "Συστήματος", "00000", 0)
            MainFixture.CentralOnStandIn()
            Dim school = "Γυμνάσιο Στατιστικών " & DateTime.Now.ToString("HHmmssfff")
            Dim old = MainFixture.SetSettings("SchoolName", school, "SchoolYear", "2026-2027", "SchoolType", 2)
            Dim main As New Melvirel.frmMain
            Try
                TestHost.Sql("DELETE FROM Sync")
                Dim counts = TestHost.Sql("SELECT (SELECT COUNT(*) FROM tblUsers) AS u, (SELECT COUNT(*) FROM Students) AS s, (SELECT COUNT(*) FROM Absence) AS a, (SELECT COUNT(*) FROM tblExtraDuties) AS d").Rows(0)
                main.bwSendUsageStatistics.RunWorkerAsync()
                Assert.True(WaitFor(Function() Not main.bwSendUsageStatistics.IsBusy))
                Dim sent = MainFixture.Central("SELECT * FROM usgStats WHERE SchoolName=@p0", values:={school})
                Assert.Equal(1, sent.Rows.Count)
                Dim row = sent.Rows(0)
                Assert.Equal("2026-2027", CStr(row("SchoolYear")))
                Assert.Equal(2, CInt(row("SchoolType")))
                Assert.Equal(CInt(counts("u")), CInt(row("NumberOfUsers")))
                Assert.Equal(CInt(counts("s")), CInt(row("NumberOfStudents")))
                Assert.Equal(CInt(counts("a")), CInt(row("NumberOfAbsences")))
                Assert.Equal(CInt(counts("d")), CInt(row("NumberOfExtraDuties")))
                Dim today As Date = Melvirel.MyModule.GetDateTimeFromSQLServer().Date
                Assert.Equal(today, CDate(row("usDate")))
                Dim sync = TestHost.Sql("SELECT Field1, Field2 FROM Sync")
                Assert.Equal(1, sync.Rows.Count)
                Assert.Equal(today.ToString("yyyy/MM/dd"), Melvirel.MyModule.Decrypt(CStr(sync.Rows(0)("Field1")), SyncKey))
                Assert.InRange(CInt(Melvirel.MyModule.Decrypt(CStr(sync.Rows(0)("Field2")), SyncKey)), 2, 7)

                main.bwSendUsageStatistics.RunWorkerAsync()
                Assert.True(WaitFor(Function() Not main.bwSendUsageStatistics.IsBusy))
                Assert.Equal(1, MainFixture.Central("SELECT * FROM usgStats WHERE SchoolName=@p0", values:={school}).Rows.Count)
            Finally
                MainFixture.RestoreSettings(old)
                main.Dispose()
                TestHost.Prepare()
            End Try
        End Using
    End Sub

    ''' <summary>An unhandled exception is written to the central tblErrorLog (made if missing) and then shown.</summary>
    <Fact>
    Public Sub UnhandledExceptionGoesToTheErrorLog()
        MainFixture.LogIn("mw_errors", "Γιώργος", "Σάββα", "MW7101", 5)
        MainFixture.LoadTables()
        MainFixture.CentralOnStandIn()
        Dim text = "Error log test " & DateTime.Now.ToString("HHmmssfff")
        Dim thrown As Exception = Nothing
        Try
            Throw New InvalidOperationException(text)
        Catch ex As Exception
            thrown = ex
        End Try
        Try
            Dim args As New Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs(True, thrown)
            CallPrivate(Melvirel.My.MyProject.Application, "MyApplication_UnhandledException", Melvirel.My.MyProject.Application, args)
            Dim logged = MainFixture.Central("SELECT * FROM tblErrorLog WHERE Message LIKE @p0", values:={text & " At line number:%"})
            Assert.Equal(1, logged.Rows.Count)
            Assert.Equal(Melvirel.MyModule.TeacherName, CStr(logged.Rows(0)("erTeacherName")))
            Assert.Equal(CStr(Melvirel.mdCopyTablesToPublicVar.Settings_.Rows(0)("SchoolName")), CStr(logged.Rows(0)("SchoolName")))
            Assert.Equal("UnhandledExceptionGoesToTheErrorLog", CStr(logged.Rows(0)("TargetSiteName")))
            Assert.Contains("Error: " & text, TestHost.Messages)
        Finally
            TestHost.Prepare()
        End Try
    End Sub

    ''' <summary>
    ''' AutoUpdate.CheckForUpdate: an Update.dat that names a newer version makes it download the updater
    ''' beside the program, start it with the update's details and answer True (the caller ends);
    ''' the same version answers False and starts nothing.
    ''' </summary>
    <Fact>
    Public Sub UpdateCheckFindsANewerVersion()
        TestHost.Prepare()
        Dim site = NewFolder("updates")
        IO.Directory.CreateDirectory(IO.Path.Combine(site, "absence"))
        IO.Directory.CreateDirectory(IO.Path.Combine(site, "autoupdate"))
        IO.File.Copy(MainFixture.UpdaterStandIn(), IO.Path.Combine(site, "autoupdate", "AutoUpdate.exe"))
        Dim current = Application.ProductVersion.Split("."c)
        Dim newer = String.Join(".", {CStr(CInt(current(0)) + 1)}.Concat(current.Skip(1)))
        Dim updater = IO.Path.Combine(Application.StartupPath, "autoupdate.exe")
        Dim log = updater & ".log"
        If IO.File.Exists(log) Then IO.File.Delete(log)
        Using web As New LocalWeb(site)
            Melvirel.My.MySettings.Default.UpdateUrl = web.Url
            Melvirel.My.MySettings.Default.UpdateMirrorUrl = web.Url & "mirror/"
            Melvirel.My.MySettings.Default.local = False
            Try
                ' The same version: no update.
                IO.File.WriteAllText(IO.Path.Combine(site, "absence", "Update.dat"), Application.ProductVersion & "|Melvirel.exe")
                Dim commandLine As String = ""
                Dim sw = Stopwatch.StartNew()
                Assert.False(New Melvirel.AutoUpdate().CheckForUpdate(commandLine))
                Assert.False(IO.File.Exists(updater))
                Assert.Contains("absence/Update.dat", web.Requests)

                ' A newer one: the updater comes from the update site and is started.
                IO.File.WriteAllText(IO.Path.Combine(site, "absence", "Update.dat"), newer & "|Melvirel.exe")
                Assert.True(New Melvirel.AutoUpdate().CheckForUpdate(commandLine))
                Dim t1 = sw.Elapsed.TotalSeconds
                Assert.True(IO.File.Exists(updater), "not downloaded to " & updater & "; messages: " & String.Join(" | ", TestHost.Messages))
                Assert.Equal(IO.File.ReadAllBytes(MainFixture.UpdaterStandIn()), IO.File.ReadAllBytes(updater))
                ' The updater, once started, writes its request as one line of its log.
                Dim seen = WaitFor(Function() IO.File.Exists(log) AndAlso IO.File.ReadAllText(log).EndsWith(vbLf), 40)
                Assert.True(seen, $"no {log} after {sw.Elapsed.TotalSeconds:0.0}s (CheckForUpdate {t1:0.0}s); messages: " & String.Join(" | ", TestHost.Messages))
                Dim lines = IO.File.ReadAllLines(log)
                Assert.True(lines.Length = 1, String.Join(" /// ", lines))
                Dim request = lines(0)
                Dim parts = request.Split("|"c)
                Assert.True(parts.Length >= 5, request)
                Assert.Equal({Application.ExecutablePath, web.Url & "absence/Absence.exe", "Melvirel.exe", "&**#@!"}, parts.Take(4).ToArray())
            Finally
                Melvirel.My.MySettings.Default.local = True
                If IO.File.Exists(updater) Then IO.File.Delete(updater)
                If IO.File.Exists(log) Then IO.File.Delete(log)
                TestHost.Prepare()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' An update that cannot be fetched (Update.dat names a newer version, the updater is missing
    ''' from the site) stops the program: CheckForUpdate says why, answers True so that the caller ends (with
    ''' no internet connection it does not end by itself) and goes back to the local server.
    ''' </summary>
    <Fact>
    Public Sub UpdateThatCannotBeFetchedStopsTheProgram()
        TestHost.Prepare()
        Dim site = NewFolder("brokenupdate")
        IO.Directory.CreateDirectory(IO.Path.Combine(site, "absence"))
        Dim current = Application.ProductVersion.Split("."c)
        IO.File.WriteAllText(IO.Path.Combine(site, "absence", "Update.dat"), String.Join(".", {CStr(CInt(current(0)) + 1)}.Concat(current.Skip(1))) & "|Melvirel.exe")
        Dim updater = IO.Path.Combine(Application.StartupPath, "autoupdate.exe")
        Using web As New LocalWeb(site)
            Melvirel.My.MySettings.Default.UpdateUrl = web.Url
            Melvirel.My.MySettings.Default.UpdateMirrorUrl = web.Url & "mirror/"
            Melvirel.My.MySettings.Default.local = False
            Try
                Assert.True(New Melvirel.AutoUpdate().CheckForUpdate(""))
                Assert.Contains("autoupdate/AutoUpdate.exe", web.Requests)
                Assert.Contains(TestHost.Messages, Function(m) m.Contains("Παρουσιάστηκε πρόβλημα με την αυτόματη ενημέρωση"))
                Assert.Contains(TestHost.Messages, Function(m) m.Contains("Η εφαρμογή δεν μπορεί να συνεχίσει χωρίς τον έλεγχο για ενημερώσεις"))
                Assert.True(Melvirel.My.MySettings.Default.local)
                Assert.False(IO.File.Exists(updater & ".log"))
            Finally
                Melvirel.My.MySettings.Default.local = True
                If IO.File.Exists(updater) Then IO.File.Delete(updater)
                TestHost.Prepare()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' With only the mirror answering, the update found there is fetched from there too: the updater
    ''' comes from the mirror and is started with the mirror's program.
    ''' </summary>
    <Fact>
    Public Sub UpdateFoundOnTheMirrorIsFetchedFromTheMirror()
        TestHost.Prepare()
        Dim mirror = IO.Path.Combine(NewFolder("mirrorupdate"), "mirror")
        IO.Directory.CreateDirectory(mirror)
        IO.File.Copy(MainFixture.UpdaterStandIn(), IO.Path.Combine(mirror, "AutoUpdate.exe"))
        Dim current = Application.ProductVersion.Split("."c)
        IO.File.WriteAllText(IO.Path.Combine(mirror, "Update.dat"), String.Join(".", {CStr(CInt(current(0)) + 1)}.Concat(current.Skip(1))) & "|Melvirel.exe")
        Dim updater = IO.Path.Combine(Application.StartupPath, "autoupdate.exe")
        Dim log = updater & ".log"
        If IO.File.Exists(log) Then IO.File.Delete(log)
        Using web As New LocalWeb(IO.Path.GetDirectoryName(mirror))
            Melvirel.My.MySettings.Default.UpdateUrl = web.Url & "down/"
            Melvirel.My.MySettings.Default.UpdateMirrorUrl = web.Url & "mirror/"
            Melvirel.My.MySettings.Default.local = False
            Try
                Assert.True(New Melvirel.AutoUpdate().CheckForUpdate(""))
                Assert.DoesNotContain(TestHost.Messages, Function(m) m.Contains("Παρουσιάστηκε πρόβλημα με την αυτόματη ενημέρωση"))
                Assert.DoesNotContain("down/autoupdate/AutoUpdate.exe", web.Requests)
                Assert.True(WaitFor(Function() IO.File.Exists(log) AndAlso IO.File.ReadAllText(log).EndsWith(vbLf), 40))
                Assert.Equal(web.Url & "mirror/Absence.exe?dl=1", IO.File.ReadAllLines(log)(0).Split("|"c)(1))
            Finally
                Melvirel.My.MySettings.Default.local = True
                If IO.File.Exists(updater) Then IO.File.Delete(updater)
                If IO.File.Exists(log) Then IO.File.Delete(log)
                TestHost.Prepare()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' bwChangeBackToLocal, once the web answers: the local server's SQL port decides local or
    ''' remote (here nothing listens on 1433, so remote), the update check runs, and a school that
    ''' still has the same public IP gets its server folder and account refreshed from the central
    ''' tblSchoolSettings; backup and restore are then offered only on the local server.
    ''' </summary>
    <Fact>
    Public Sub SwitchBackToLocalRefreshesTheRemoteSettings()
        MainFixture.LogIn("mw_switch", "Διαχεριστής", "Συστήματος", "00000", 0)
        MainFixture.CentralOnStandIn()
        Const Ip As String = "203.0.113.77"
        Dim remote = Ip & ",1433\SQLEXPRESS"
        Dim newPath = "\\srv-" & DateTime.Now.ToString("HHmmssfff") & "\Melvirel\"
        MainFixture.Central("DELETE FROM tblSchoolSettings WHERE SchoolPublicIP=@p0", values:={Ip})
        MainFixture.Central("INSERT INTO tblSchoolSettings (SchoolPublicIP, SchoolName, ServerUserName, DatabasePath, ServerPassword, DataSource, InitialCatalog, UserID, Password, RemoteDataSource) " &
                            "VALUES (@p0, N'Λύκειο Επιστροφής', N'melvirel', @p1, N'Share-Pass2', N'127.0.0.1\SQLEXPRESS', N'Absence', N'sqllogin', N'x', @p2)", values:={Ip, newPath, remote})
        Dim site = NewFolder("web")
        IO.File.WriteAllText(IO.Path.Combine(site, "index.html"), "<html></html>")
        IO.File.WriteAllText(IO.Path.Combine(site, "ip"), "<html><head><title>Current IP Check</title></head><body>Current IP Address: " & Ip & "</body></html>")
        Dim main As New Melvirel.frmMain
        Using web As New LocalWeb(site)
            Try
                With Melvirel.My.MySettings.Default
                    .InternetCheckUrl = web.Url & "index.html"
                    .PublicIPUrl = web.Url & "ip"
                    .local = True
                    .RemoteDataSource = Melvirel.MyModule.Encrypt(remote, Key)
                    .DatabasePath = Melvirel.MyModule.Encrypt("\\old-server\Melvirel\", Key)
                End With
                Melvirel.MyModule.PublicIP = Nothing
                main.msMainMenu_Admin_AdminSettings_BackUp.Enabled = True
                main.msMainMenu_Admin_AdminSettings_Restore.Enabled = True
                main.bwChangeBackToLocal.RunWorkerAsync()
                Assert.True(WaitFor(Function() Not main.bwChangeBackToLocal.IsBusy AndAlso main.msMainMenu_Admin_AdminSettings_Restore.Enabled = False, 120))
                With Melvirel.My.MySettings.Default
                    Assert.False(.local)
                    Assert.Equal(newPath, Melvirel.MyModule.Decrypt(.DatabasePath, Key))
                    Assert.Equal("melvirel", Melvirel.MyModule.Decrypt(.ServerUserName, Key))
                    Assert.Equal("Share-Pass2", Melvirel.MyModule.Decrypt(.ServerPassword, Key))
                    Assert.Equal(remote, Melvirel.MyModule.Decrypt(.RemoteDataSource, Key))
                End With
                Assert.Contains("index.html", web.Requests)
                Assert.Contains("ip", web.Requests)
                Assert.False(main.msMainMenu_Admin_AdminSettings_BackUp.Enabled)
            Finally
                Melvirel.My.MySettings.Default.local = True
                Melvirel.MyModule.PublicIP = Nothing
                main.Dispose()
                TestHost.Prepare()
            End Try
        End Using
    End Sub

    ''' <summary>With no Update.dat to be found the check says so and lets the program go on.</summary>
    <Fact>
    Public Sub UpdateCheckWithoutUpdateSiteGoesOn()
        TestHost.Prepare()
        ' The central catalog may name other update sites (tblUpdateSettings, made if missing).
        MainFixture.CentralOnStandIn()
        Using web As New LocalWeb(NewFolder("noupdates"))
            Melvirel.My.MySettings.Default.UpdateUrl = web.Url
            Melvirel.My.MySettings.Default.UpdateMirrorUrl = web.Url & "mirror/"
            Try
                Dim commandLine As String = ""
                Assert.False(New Melvirel.AutoUpdate().CheckForUpdate(commandLine))
                Assert.Contains(TestHost.Messages, Function(m) m.Contains("Το πρόγραμμα θα συνεχίσει κανονικά"))
                Assert.Contains("absence/Update.dat", web.Requests)
                Assert.Contains("mirror/Update.dat", web.Requests)
            Finally
                TestHost.Prepare()
            End Try
        End Using
    End Sub
End Class
