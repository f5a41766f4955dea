' Decides from an encrypted last-send date and wait interval in the local Sync table whether usage
' statistics are due. When they are, it counts rows in several local tables and writes one row of
' those counts, with the school's settings, to a remote UsageStatistics database, creating the
' database and table if they are missing. It then stores today's date and a new random interval in
' Sync. On every call it also checks, for a fixed list of school names on local installs, whether
' the public IP has changed, and rewrites the stored remote data source both remotely and locally.
' Any exception ends the routine silently.
Imports System.Data.SqlClient
Imports System.Security.AccessControl
Imports System.Security.Principal


Module UsageStatistics
    Public Sub SendUsageStatistics()
        Try
            ' Set only when Sync has no row, and it forces a send whatever the dates say.
            Dim noPrevious As Boolean = False
            Dim Sql_Text As String
            Dim Dt As DataTable
            Sql_Text = "SELECT Field1, Field2 FROM Sync"
            Dt = RunSqlAccessR(Sql_Text, -10, 0)
            Dim I_Date As Date
            Dim I_Interval As Integer
            Dim DateNow As Date
            If Dt.Rows.Count > 0 Then
                ' Field1 holds the last send date and Field2 the days to wait, both encrypted. The
                ' decrypted strings convert implicitly to Date and Integer.
                I_Date = Decrypt(Dt.Rows(0).Item("Field1"), "YOUR_ENCRYPTION_KEY")
                I_Interval = Decrypt(Dt.Rows(0).Item("Field2"), "YOUR_ENCRYPTION_KEY")
                Dim MaxDays As Integer = 7
                ' An interval outside 0..7 becomes 0, so the send is due as soon as I_Date is
                ' reached.
                If I_Interval > MaxDays Or I_Interval < 0 Then I_Interval = 0
                Dim DaysPassed As Integer = DateDiff(DateInterval.Day, I_Date, GetDateTimeFromSQLServer)
                ' A stored date more than seven days old, or in the future, is replaced by server
                ' time minus seven days. For example, a date stored 20 days ago with interval 3
                ' gives a due date 4 days ago, so the send runs now.
                If DaysPassed > MaxDays Or DaysPassed < 0 Then
                    DateNow = GetDateTimeFromSQLServer()
                    DateNow = DateNow.AddDays(-7)
                    ' Assigning the yyyy/MM/dd text back to a Date drops the time of day.
                    I_Date = DateNow.ToString("yyyy/MM/dd")
                End If
            Else
                ' On a first run a Sync row is seeded with today and interval 0. If the remote
                ' send below fails, the next call therefore finds it due at once.
                noPrevious = True
                I_Date = GetDateTimeFromSQLServer()
                I_Interval = 0
                Sql_Text = "INSERT INTO Sync (Field1, Field2) VALUES ('" & Encrypt(I_Date.ToString("yyyy/MM/dd"), "YOUR_ENCRYPTION_KEY") & "', '" & Encrypt(I_Interval, "YOUR_ENCRYPTION_KEY") & "');"
                RunSqlAccessR(Sql_Text, -10, 0)
            End If
            ' Due when the server's current time is at or after the last date plus the interval.
            If noPrevious Or GetDateTimeFromSQLServer() >= I_Date.AddDays(I_Interval) Then
                Dim SchoolName As String = ""
                Dim SchoolYear As String = ""
                Dim SchoolType As Integer = 0
                Dim NumberOfUsers As Integer = 0
                Dim NumberOfAbsences As Integer = 0
                Dim NumberOfTests As Integer = 0
                Dim NumberOfStudents As Integer = 0
                Dim NumberOfAbsentTeachers As Integer = 0
                Dim NumberOfSubstitutes As Integer = 0
                Dim NumberOfTaughtMaterial As Integer = 0
                Dim NumberOfExtraDuties As Integer = 0
                Dim NumberOfOffences As Integer = 0

                Dim DateNow1 As Date = GetDateTimeFromSQLServer()
                Dim DateToday As Date = DateNow1.ToString("yyyy/MM/dd")

                ' If Settings has no row, an empty name and type 0 are still sent.
                Sql_Text = "SELECT SchoolName, SchoolYear, SchoolType FROM Settings"
                Dt = RunSqlAccessR(Sql_Text, -10, 0)
                If Dt.Rows.Count > 0 Then
                    SchoolName = Dt.Rows(0).Item("SchoolName")
                    SchoolYear = Dt.Rows(0).Item("SchoolYear")
                    SchoolType = Dt.Rows(0).Item("SchoolType")
                End If

                ' Each count stays 0 when its query returns no row.
                Sql_Text = "SELECT COUNT(UsersID) AS NumberOfUsers FROM tblUsers"
                Dt = RunSqlAccessR(Sql_Text, -10, 0)
                If Dt.Rows.Count > 0 Then NumberOfUsers = Dt.Rows(0).Item("NumberOfUsers")

                Sql_Text = "SELECT COUNT(AbsenceID) AS NumberOfAbsences FROM Absence"
                Dt = RunSqlAccessR(Sql_Text, -10, 0)
                If Dt.Rows.Count > 0 Then NumberOfAbsences = Dt.Rows(0).Item("NumberOfAbsences")

                Sql_Text = "SELECT COUNT(DeclareTestID) AS NumberOfTests FROM tblDeclareTest"
                Dt = RunSqlAccessR(Sql_Text, -10, 0)
                If Dt.Rows.Count > 0 Then NumberOfTests = Dt.Rows(0).Item("NumberOfTests")

                Sql_Text = "SELECT COUNT(StudentID) AS NumberOfStudents FROM Students"
                Dt = RunSqlAccessR(Sql_Text, -10, 0)
                If Dt.Rows.Count > 0 Then NumberOfStudents = Dt.Rows(0).Item("NumberOfStudents")

                Sql_Text = "SELECT COUNT(ID) AS NumberOfAbsentTeachers FROM AbscentTeachers"
                Dt = RunSqlAccessR(Sql_Text, -10, 0)
                If Dt.Rows.Count > 0 Then NumberOfAbsentTeachers = Dt.Rows(0).Item("NumberOfAbsentTeachers")

                Sql_Text = "SELECT COUNT(SubstituteID) AS NumberOfSubstitutes FROM Substitutes"
                Dt = RunSqlAccessR(Sql_Text, -10, 0)
                If Dt.Rows.Count > 0 Then NumberOfSubstitutes = Dt.Rows(0).Item("NumberOfSubstitutes")

                Sql_Text = "SELECT COUNT(ID) AS NumberOfTaughtMaterial FROM TaughtMaterial"
                Dt = RunSqlAccessR(Sql_Text, -10, 0)
                If Dt.Rows.Count > 0 Then NumberOfTaughtMaterial = Dt.Rows(0).Item("NumberOfTaughtMaterial")

                Sql_Text = "SELECT COUNT(DutyId) AS NumberOfExtraDuties FROM tblExtraDuties"
                Dt = RunSqlAccessR(Sql_Text, -10, 0)
                If Dt.Rows.Count > 0 Then NumberOfExtraDuties = Dt.Rows(0).Item("NumberOfExtraDuties")

                Sql_Text = "SELECT COUNT(OffenceID) AS NumberOfOffences FROM tblOffences"
                Dt = RunSqlAccessR(Sql_Text, -10, 0)
                If Dt.Rows.Count > 0 Then NumberOfOffences = Dt.Rows(0).Item("NumberOfOffences")

                ' The local data source replaces the public one when this machine's public IP
                ' equals IP_Public.
                Dim DS As String = DS_Public
                If GetPublicIP() = IP_Public Then DS = DS_Local
                Dim IC As String = IC_Public_B
                Dim UID As String = UID_Public
                Dim PSW As String = PSW_Public

                ' The database lookup and CREATE DATABASE run with IC_Public_B. The statement
                ' matches the name with or without brackets.
                Sql_Text = "SELECT name FROM master.dbo.sysdatabases WHERE ('[' + name + ']' = N'UsageStatistics' OR name = N'UsageStatistics')"
                Dt = RunSqlOnRemoteServer(Sql_Text, DS, IC, UID, PSW, 0)
                If Dt.Rows.Count = 0 Then
                    Sql_Text = "CREATE DATABASE UsageStatistics;"
                    RunSqlOnRemoteServer(Sql_Text, DS, IC, UID, PSW, 0)
                End If

                ' The table check, CREATE TABLE and insert all use IC_Public_A instead.
                IC = IC_Public_A
                Sql_Text = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[usgStats]') AND TYPE IN (N'U')"
                Dt = RunSqlOnRemoteServer(Sql_Text, DS, IC, UID, PSW, 0)
                If Dt.Rows.Count = 0 Then
                    Sql_Text = "CREATE TABLE usgStats (usgStatsID int IDENTITY (1,1) NOT NULL PRIMARY KEY, SchoolName varchar(255), SchoolYear varchar(255), SchoolType int, NumberOfUsers int, NumberOfAbsences int, NumberOfTests int, NumberOfStudents int, NumberOfAbsentTeachers int, NumberOfSubstitutes int, NumberOfTaughtMaterial int, NumberOfExtraDuties int, NumberOfOffences int, usDate datetime)"
                    RunSqlOnRemoteServer(Sql_Text, DS, IC, UID, PSW, 0)
                End If

                ' The text values have their single quotes doubled, the numbers are concatenated
                ' directly, and usDate is the server date without its time.
                Sql_Text = "INSERT INTO usgStats (SchoolName, SchoolYear, SchoolType, NumberOfUsers, NumberOfAbsences, NumberOfTests, NumberOfStudents, NumberOfAbsentTeachers, NumberOfSubstitutes, NumberOfTaughtMaterial, NumberOfExtraDuties, NumberOfOffences, usDate) VALUES ('" & Replace(SchoolName, "'", "''") & "', '" & Replace(SchoolYear, "'", "''") & "', " & SchoolType & ", " & NumberOfUsers & ", " & NumberOfAbsences & ", " & NumberOfTests & ", " & NumberOfStudents & ", " & NumberOfAbsentTeachers & ", " & NumberOfSubstitutes & ", " & NumberOfTaughtMaterial & ", " & NumberOfExtraDuties & ", " & NumberOfOffences & ", '" & GetDateTimeFromSQLServer().ToString("yyyy/MM/dd") & "');"
                Dt = RunSqlOnRemoteServer(Sql_Text, DS, IC, UID, PSW, 0)

                ' Rnd() returns a value in [0,1), so the ceiling is 0 to 5 and the interval is 2
                ' to 7 days. For example, 0.41 * 5 = 2.05, which rounds up to 3, giving an
                ' interval of 5.
                I_Interval = CInt(Math.Ceiling(Rnd() * 5)) + 2
                ' This has no WHERE, so every Sync row gets the new date and interval. The update
                ' is reached only after the remote insert succeeds; an earlier failure jumps to
                ' Catch, and the send is retried on the next call.
                Sql_Text = "UPDATE Sync SET Field1 = '" & Encrypt(GetDateTimeFromSQLServer().ToString("yyyy/MM/dd"), "YOUR_ENCRYPTION_KEY") & "', Field2 = '" & Encrypt(I_Interval, "YOUR_ENCRYPTION_KEY") & "';"
                RunSqlAccessR(Sql_Text, -10, 0)
            End If

            ' This part runs on every call, whether or not statistics were sent above.
            Dim PreviousNames() As String = {"NORTHFIELD ACADEMY", "Κολλέγιο Ελιάς", "Γυμνάσιο Παραλίας"}
            Dim SchoolName1 As String = ""
            Sql_Text = "SELECT SchoolName, SchoolYear, SchoolType FROM Settings"
            Dt = RunSqlAccessR(Sql_Text, -10, 0)
            If Dt.Rows.Count > 0 Then
                SchoolName1 = Dt.Rows(0).Item("SchoolName")
            End If

            ' The IP update applies only to the listed school names, and only when the local
            ' setting is on.
            If PreviousNames.Contains(SchoolName1) Then
                If My.Settings.local Then
                    Dim RDS As String = Decrypt(My.Settings.RemoteDataSource, "ENCRYPTION_KEY_PLACEHOLDER")
                    ' oldIP is the text before the first comma of the decrypted data source.
                    ' Without a comma, InStr gives 0, so Mid gets a length of -1 and throws,
                    ' ending in the Catch.
                    Dim oldIP As String = Mid(RDS, 1, InStr(RDS, ",") - 1)
                    Dim newIP As String = GetPublicIP()
                    Dim DS As String = DS_Public
                    If newIP = IP_Public Then DS = DS_Local
                    Dim IC As String = IC_Public_A
                    Dim UID As String = UID_Public
                    Dim PSW As String = PSW_Public
                    If newIP <> oldIP Then
                        ' Replace swaps every occurrence of the old IP within RDS, not only the
                        ' leading one.
                        RDS = Replace(RDS, oldIP, newIP)
                        Dim sql As String = "UPDATE tblSchoolSettings " & _
                         " SET SchoolPublicIP = '" & newIP & "' ,RemoteDataSource = '" & Replace(RDS, "'", "''") & "' WHERE SchoolName='" & Replace(SchoolName1, "'", "''") & "'"
                        ' The remote tblSchoolSettings row matched by school name is updated
                        ' before the local Settings table.
                        Dt = RunSqlOnRemoteServer(sql, DS, IC, UID, PSW, 0)

                        ' This has no WHERE, so every local Settings row receives the rewritten
                        ' RDS text as built above.
                        sql = "UPDATE Settings SET RemoteDataSource = '" & Replace(RDS, "'", "''") & "'"
                        RunSqlAccessR(sql, -10, 0)
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
End Module
