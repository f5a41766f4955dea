' Handles the main form's menu and button clicks and runs the background job that sends automatic
' SMS. Most click handlers show a dialog modally, dispose it and restore the cursor. Some admin
' items open only when UserPrivilages() returns 0, and holding Shift switches the backup and
' restore items to their exam versions. BwAutoSMS_DoWork reads the first Settings_ row. For each
' of the three SMS kinds enabled there, it checks a one-hour time window, claims the day with a
' row in tblAutoSMS, calls the matching frmReport_SMS send method and marks the claim successful.
' Claim rows are keyed by date and SMSID 1, 2 or 3, and each run looks for other runs' rows so
' that it can back off.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ShowDialog blocks until the dialog closes, so Dispose and the cursor reset run only after
    ''' the user is done; the other dialog handlers below follow the same pattern.
    ''' </summary>
    Private Sub BtnClubs_Click(sender As Object, e As EventArgs) Handles btnClubs.Click
        Me.Cursor = Cursors.WaitCursor
        Dim F As New frmClubs
        F.ShowDialog()
        F.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MsMainMenu_YT_Delay_Click(sender As Object, e As EventArgs) Handles msMainMenu_YT_Delay.Click
        Me.Cursor = Cursors.WaitCursor
        Dim F As New FrmAbsence_Delay
        F.ShowDialog()
        F.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs on the BackgroundWorker thread. Each of the three blocks takes the same steps: skip
    ''' weekends, check the window, look for a claim for the day and SMSID, claim if there is none,
    ''' check for a rival claim, send, then mark success. When a stale claim is removed or a rival
    ''' is found, the method calls itself with the same arguments and exits. The whole check then
    ''' starts over from the settings read, and the remaining blocks run inside that call.
    ''' </summary>
    Private Sub BwAutoSMS_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BwAutoSMS.DoWork
        Dim sqlSt As String
        Dim dt As DataTable
        Dim RunTwice As Boolean
        Dim lastSMS As String
        Dim now As Date
        Dim whenToSend As Date

        ' Every Settings_ row is projected, but only the first is used, so the table must hold at
        ' least one row for myResults(0) to succeed.
        Dim myResults = Settings_.AsEnumerable.Select(Function(s) New With {.SchoolYear = s("SchoolYear"), .SchoolName = s("SchoolName"), .AutoSMS_Absence1 = s("AutoSMS_Absence1"), .AutoSMS_Absence1_time = s("AutoSMS_Absence1_time"), .AutoSMS_Delay1 = s("AutoSMS_Delay1"), .AutoSMS_Delay1_time = s("AutoSMS_Delay1_time"), .AutoSMS_AbsenceDay = s("AutoSMS_AbsenceDay"), .AutoSMS_AbsenceDay_time = s("AutoSMS_AbsenceDay_time")})

        Dim myRes = myResults(0)

        Dim SchoolYear As String
        SchoolYear = ""
        ' With no school year set, the server year is used, e.g. "2024". Otherwise only the
        ' part before the dash is kept, e.g. "2024-2025" gives
        ' "2024".
        If IsDBNull(myRes.SchoolYear) Then
            Dim Year1, Year2 As String
            Year1 = GetDateTimeFromSQLServer.ToString("yyyy")
            Year2 = Year1 + 1
            SchoolYear = Year1
        Else
            SchoolYear = Split(myRes.SchoolYear, "-")(0)
        End If

        'απουσίες
        If Not IsDBNull(myRes.AutoSMS_Absence1) AndAlso myRes.AutoSMS_Absence1 Then
            ' GetDayNameByDate may give Greek or English names, so both are compared. Return
            ' leaves the whole handler, so on a weekend the delay and per-day blocks are skipped
            ' too; they would stop on the same test.
            If GetDayNameByDate(GetDateTimeFromSQLServer) = "Σάββατο" Or GetDayNameByDate(GetDateTimeFromSQLServer) = "Saturday" Or GetDayNameByDate(GetDateTimeFromSQLServer) = "Κυριακή" Or GetDayNameByDate(GetDateTimeFromSQLServer) = "Sunday" Then
                Return
            End If

            Dim st As Date
            Dim sst As Date
            ' Both values are pinned to 1 September of the school year so that only hour and
            ' minute take part. For example, with a setting of 08:15 and a server time of 08:40,
            ' 08:40 > 08:15 and 08:40 < 09:15, so the block runs. At exactly 08:15 or 09:15 it
            ' does not, because both comparisons are strict.
            st = SchoolYear & "/" & 9 & "/" & "1" & " " & GetDateTimeFromSQLServer.ToString("HH:mm")
            sst = SchoolYear & "/" & 9 & "/" & "1" & " " & CDate(myRes.AutoSMS_Absence1_time).ToString("HH:mm")

            If st > sst And st < sst.AddHours(1) Then
                ' RunTwice starts True and becomes False only when no claim exists for the day, so
                ' any claim row that is not removed stops this run from sending.
                RunTwice = True
                ' Claims match on the date part alone: CONVERT style 111 yields yyyy/mm/dd, the
                ' same shape as lastSMS.
                lastSMS = GetDateTimeFromSQLServer.ToString("yyyy/MM/dd")

                sqlSt = "SELECT tblAutoSMSID, DateSent, Succesful, SMSID, PCSenderID FROM tblAutoSMS WHERE CONVERT(VARCHAR(10),[DateSent],111)='" & lastSMS & "' AND SMSID = 1"
                dt = RunSqlAccessR(sqlSt)


                ' Only the first matching row is looked at, even if the day holds more than one.
                If dt.Rows.Count > 0 Then
                    ' An existing row still marked 0 means an earlier send did not finish. Once
                    ' the time is more than 3 minutes past that row's DateSent time, that row is removed and
                    ' the handler runs again so the day can be claimed anew. A row marked 1, or
                    ' one found within those 3 minutes, leaves RunTwice True and nothing is sent.
                    If dt.Rows(0)("Succesful") = 0 Then
                        ' The same pinning to 1 September drops the stored date, so only time of
                        ' day counts. A claim made at 08:20 is cleared from 08:24 on; at 08:23 the
                        ' times are equal and the strict test fails.
                        now = SchoolYear & "/" & 9 & "/" & "1" & " " & GetDateTimeFromSQLServer.ToString("HH:mm")
                        whenToSend = SchoolYear & "/" & 9 & "/" & "1" & " " & CDate(dt.Rows(0)("DateSent")).ToString("HH:mm")

                        If now > whenToSend.AddMinutes(3) Then
                            sqlSt = "DELETE FROM tblAutoSMS WHERE tblAutoSMSID =" & dt.Rows(0)("tblAutoSMSID")
                            RunSqlAccessR(sqlSt)
                            BwAutoSMS_DoWork(sender, e)
                            Exit Sub
                        End If
                    End If
                Else
                    RunTwice = False
                End If

                If RunTwice = False Then
                    ' -6 is only a starting value. After the insert, the code uses lastID as the
                    ' id of the row it just added, for the rival check, the withdrawal and the
                    ' success update.
                    Dim lastID As Integer = -6
                    Dim lcWho As String
                    lcWho = "2468"
                    ' The claim is written with Succesful 0 before anything is sent. A run that
                    ' stops part way through therefore leaves a row that the 3-minute rule above
                    ' can later clear. PCSenderID gets the fixed text held in lcWho.
                    sqlSt = "INSERT INTO tblAutoSMS (DateSent, Succesful, SMSID, PCSenderID) VALUES ('" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd HH:mm") & "', 0, 1, '" & lcWho & "')"
                    RunSqlAccessR(sqlSt, lastID)

                    ' Another row for the same day and SMSID means a second run also claimed it.
                    ' This run withdraws its own row and runs the handler again instead of
                    ' sending.
                    sqlSt = "SELECT tblAutoSMSID, DateSent, Succesful, SMSID, PCSenderID FROM tblAutoSMS WHERE CONVERT(VARCHAR(10),[DateSent],111)='" & lastSMS & "' AND SMSID = 1 AND tblAutoSMSID<>" & lastID
                    dt = RunSqlAccessR(sqlSt)
                    If dt.Rows.Count > 0 Then
                        sqlSt = "DELETE FROM tblAutoSMS WHERE tblAutoSMSID =" & lastID
                        RunSqlAccessR(sqlSt)
                        BwAutoSMS_DoWork(sender, e)
                        Exit Sub
                    End If


                    Dim SendInProgress As Boolean = False
                    ' SendInProgress goes in False. If the send method leaves it False, the claim
                    ' is set to 1 and no later run that day sends this kind again. If it comes
                    ' back True, the row stays 0, and a later run inside the window that finds it
                    ' more than 3 minutes old deletes it and tries again.
                    frmReport_SMS.SendSMSAbsenceFirstPeriod(GetDateTimeFromSQLServer, SendInProgress)
                    If SendInProgress = False Then
                        sqlSt = "UPDATE tblAutoSMS SET Succesful = 1 WHERE tblAutoSMSID =" & lastID
                        RunSqlAccessR(sqlSt)
                    End If
                End If
            End If
        End If


        'καθυστερήσεις
        If Not IsDBNull(myRes.AutoSMS_Delay1) AndAlso myRes.AutoSMS_Delay1 Then
            ' Delay SMS use SMSID 2, with AutoSMS_Delay1 and its time, and otherwise repeat the
            ' absence steps above. This block is reached only if the absence block neither
            ' returned nor handed over to a new call.
            If GetDayNameByDate(GetDateTimeFromSQLServer) = "Σάββατο" Or GetDayNameByDate(GetDateTimeFromSQLServer) = "Saturday" Or GetDayNameByDate(GetDateTimeFromSQLServer) = "Κυριακή" Or GetDayNameByDate(GetDateTimeFromSQLServer) = "Sunday" Then
                Return
            End If

            Dim st As Date
            Dim sst As Date
            st = SchoolYear & "/" & 9 & "/" & "1" & " " & GetDateTimeFromSQLServer.ToString("HH:mm")
            sst = SchoolYear & "/" & 9 & "/" & "1" & " " & CDate(myRes.AutoSMS_Delay1_time).ToString("HH:mm")

            ' The window is the hour after AutoSMS_Delay1_time, with both ends excluded, as in the
            ' absence block.
            If st > sst And st < sst.AddHours(1) Then
                RunTwice = True
                lastSMS = GetDateTimeFromSQLServer.ToString("yyyy/MM/dd")

                sqlSt = "SELECT tblAutoSMSID, DateSent, Succesful, SMSID, PCSenderID FROM tblAutoSMS WHERE CONVERT(VARCHAR(10),[DateSent],111)='" & lastSMS & "' AND SMSID = 2"
                dt = RunSqlAccessR(sqlSt)
                If dt.Rows.Count > 0 Then
                    If dt.Rows(0)("Succesful") = 0 Then
                        now = SchoolYear & "/" & 9 & "/" & "1" & " " & GetDateTimeFromSQLServer.ToString("HH:mm")
                        whenToSend = SchoolYear & "/" & 9 & "/" & "1" & " " & CDate(dt.Rows(0)("DateSent")).ToString("HH:mm")

                        If now > whenToSend.AddMinutes(3) Then
                            sqlSt = "DELETE FROM tblAutoSMS WHERE tblAutoSMSID =" & dt.Rows(0)("tblAutoSMSID")
                            RunSqlAccessR(sqlSt)
                            BwAutoSMS_DoWork(sender, e)
                            Exit Sub
                        End If
                    End If
                Else
                    RunTwice = False
                End If

                If RunTwice = False Then
                    Dim lastID As Integer = -6
                    Dim lcWho As String
                    lcWho = "2468"
                    sqlSt = "INSERT INTO tblAutoSMS (DateSent, Succesful, SMSID, PCSenderID) VALUES ('" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd HH:mm") & "', 0, 2, '" & lcWho & "')"
                    RunSqlAccessR(sqlSt, lastID)

                    ' A row for SMSID 2 on the same day with another id means a second run claimed
                    ' it too; this run deletes its own row and starts over.
                    sqlSt = "SELECT tblAutoSMSID, DateSent, Succesful, SMSID, PCSenderID FROM tblAutoSMS WHERE CONVERT(VARCHAR(10),[DateSent],111)='" & lastSMS & "' AND SMSID = 2 AND tblAutoSMSID<>" & lastID
                    dt = RunSqlAccessR(sqlSt)

                    If dt.Rows.Count > 0 Then
                        sqlSt = "DELETE FROM tblAutoSMS WHERE tblAutoSMSID =" & lastID
                        RunSqlAccessR(sqlSt)
                        BwAutoSMS_DoWork(sender, e)
                        Exit Sub
                    End If

                    Dim SendInProgress As Boolean = False
                    ' Like the absence send, the delay send is given the current server time, and
                    ' success is recorded only if SendInProgress stays False.
                    frmReport_SMS.SendSMSDelayFirstPeriod(GetDateTimeFromSQLServer, SendInProgress)
                    If SendInProgress = False Then
                        sqlSt = "UPDATE tblAutoSMS SET Succesful = 1 WHERE tblAutoSMSID =" & lastID
                        RunSqlAccessR(sqlSt)
                    End If
                End If
            End If
        End If


        'απουσίες ανα ημέρα
        If Not IsDBNull(myRes.AutoSMS_AbsenceDay) AndAlso myRes.AutoSMS_AbsenceDay Then
            ' The per-day absence block uses SMSID 3. The day name is read once into d and reused
            ' for the weekend test.
            Dim d As String
            d = GetDayNameByDate(GetDateTimeFromSQLServer)
            If d = "Σάββατο" Or d = "Saturday" Or d = "Κυριακή" Or d = "Sunday" Then
                Return
            End If

            Dim st As Date
            Dim sst As Date
            st = SchoolYear & "/" & 9 & "/" & "1" & " " & GetDateTimeFromSQLServer.ToString("HH:mm")
            sst = SchoolYear & "/" & 9 & "/" & "1" & " " & CDate(myRes.AutoSMS_AbsenceDay_time).ToString("HH:mm")

            If st > sst And st < sst.AddHours(1) Then
                RunTwice = True

                ' giorti steps back one day at a time, at most three times, until it is not a
                ' weekend day. From Monday it goes to Sunday, Saturday, then Friday. From Tuesday
                ' to Friday, one step gives the previous day.
                Dim giorti As Date
                Dim i As Integer
                giorti = GetDateTimeFromSQLServer()
                For i = 1 To 3
                    giorti = giorti.AddDays(-1)
                    d = GetDayNameByDate(giorti)
                    If Not (d = "Σάββατο" Or d = "Saturday" Or d = "Κυριακή" Or d = "Sunday") Then
                        Exit For
                    End If
                Next
                d = GetDayNameByDate(giorti)
                If d = "Σάββατο" Or d = "Saturday" Or d = "Κυριακή" Or d = "Sunday" Then
                    Return
                End If
                ' Here the claim is keyed by the reported day, not today, so Monday's run claims
                ' Friday's date.
                lastSMS = giorti.ToString("yyyy/MM/dd")

                sqlSt = "SELECT tblAutoSMSID, DateSent, Succesful, SMSID, PCSenderID FROM tblAutoSMS WHERE CONVERT(VARCHAR(10),[DateSent],111)='" & lastSMS & "' AND SMSID = 3"
                dt = RunSqlAccessR(sqlSt)
                If dt.Rows.Count > 0 Then
                    ' A stale claim is found under the reported day's date, and its age is judged
                    ' by the time of day stored in it.
                    If dt.Rows(0)("Succesful") = 0 Then
                        now = SchoolYear & "/" & 9 & "/" & "1" & " " & GetDateTimeFromSQLServer.ToString("HH:mm")
                        whenToSend = SchoolYear & "/" & 9 & "/" & "1" & " " & CDate(dt.Rows(0)("DateSent")).ToString("HH:mm")

                        If now > whenToSend.AddMinutes(3) Then
                            sqlSt = "DELETE FROM tblAutoSMS WHERE tblAutoSMSID =" & dt.Rows(0)("tblAutoSMSID")
                            RunSqlAccessR(sqlSt)
                            BwAutoSMS_DoWork(sender, e)
                            Exit Sub
                        End If
                    End If
                Else
                    RunTwice = False
                End If

                If RunTwice = False Then
                    Dim lastID As Integer = -6
                    Dim lcWho As String
                    lcWho = "2468"
                    ' DateSent is giorti, which keeps today's time of day because only days were
                    ' subtracted. The 3-minute check on this row therefore still measures from
                    ' when the claim was made.
                    sqlSt = "INSERT INTO tblAutoSMS (DateSent, Succesful, SMSID, PCSenderID) VALUES ('" & giorti.ToString("yyyy/MM/dd HH:mm") & "', 0, 3, '" & lcWho & "')"
                    RunSqlAccessR(sqlSt, lastID)

                    ' The rival check also uses the reported day's date, matching the key used for
                    ' the claim.
                    sqlSt = "SELECT tblAutoSMSID, DateSent, Succesful, SMSID, PCSenderID FROM tblAutoSMS WHERE CONVERT(VARCHAR(10),[DateSent],111)='" & lastSMS & "' AND SMSID = 3 AND tblAutoSMSID<>" & lastID
                    dt = RunSqlAccessR(sqlSt)

                    If dt.Rows.Count > 0 Then
                        sqlSt = "DELETE FROM tblAutoSMS WHERE tblAutoSMSID =" & lastID
                        RunSqlAccessR(sqlSt)
                        BwAutoSMS_DoWork(sender, e)
                        Exit Sub
                    End If

                    Dim SendInProgress As Boolean = False
                    ' The reported day is passed to the send, not the current time.
                    frmReport_SMS.SendSMSDayAbsence(giorti, SendInProgress)
                    If SendInProgress = False Then
                        sqlSt = "UPDATE tblAutoSMS SET Succesful = 1 WHERE tblAutoSMSID =" & lastID
                        RunSqlAccessR(sqlSt)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub MsMainMenu_Admin_TeachersVisits_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_TeachersVisits.Click
        Me.Cursor = Cursors.WaitCursor
        ' F is set to Nothing after Dispose; that drops only this local reference.
        Dim F As New FrmTeacherVisitHours
        F.ShowDialog()
        F.Dispose()
        F = Nothing
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MsMainMenu_Admin_AdminSettings_IncompleteTimeTable_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_AdminSettings_IncompleteTimeTable.Click
        ' frmIncompleteTimeTable is the VB default form instance. After Dispose, the next use of
        ' that name creates a fresh instance.
        With frmIncompleteTimeTable
            .ShowDialog()
            .Dispose()
        End With
    End Sub
    Private Sub msMainMenu_Help_Facebook_Click(sender As Object, e As EventArgs) Handles msMainMenu_Help_Facebook.Click
        Dim url As String
        url = "https://www.facebook.com/example.page"
        ' Process.Start hands the address to the shell, which opens it in the default handler for
        ' web links.
        System.Diagnostics.Process.Start(url)
    End Sub

    Private Sub msMainMenu_YT_OffenceAssign_Click(sender As Object, e As EventArgs) Handles msMainMenu_YT_OffenceAssign.Click
        Me.Cursor = Cursors.WaitCursor
        ' The first two arguments are fixed at 0 and -1. The third is True when UserPrivilages()
        ' returns 3 or less.
        Dim F As New frmOffence_Assign(0, -1, UserPrivilages() <= 3)
        F.ShowDialog()
        F.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub msMainMenu_Admin_CustomImport_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_CustomImport.Click
        Cursor = Cursors.WaitCursor
        ' Only privilege level 0 may open the import. Others get an information box instead, and
        ' the cursor is reset on both paths.
        If UserPrivilages() = 0 Then
            Dim F As New frmCustomDataImport
            F.ShowDialog()
            F.Dispose()
            F = Nothing
        Else
            MsgBox("Η επιλογή δίνεται μόνο στο διαχειριστή.", MsgBoxStyle.Information, "Δεν δικαιούστε")
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub msMainMenu_Help_UserGuide_Click(sender As Object, e As EventArgs) Handles msMainMenu_Help_UserGuide.Click
        Dim url As String
        ' The guide files are opened through the shell like the web page above; nothing is
        ' downloaded by this code itself.
        url = "https://files.example/guides/user-guide.pdf"
        System.Diagnostics.Process.Start(url)

    End Sub

    Private Sub msMainMenu_Help_AdminGuide_Click(sender As Object, e As EventArgs) Handles msMainMenu_Help_AdminGuide.Click
        Dim url As String
        url = "https://files.example/guides/admin-guide.pdf"
        System.Diagnostics.Process.Start(url)
    End Sub

    Private Sub msMainMenu_Help_Templates_Click(sender As Object, e As EventArgs) Handles msMainMenu_Help_Templates.Click
        Dim url As String
        url = "https://files.example/guides/templates.zip"
        System.Diagnostics.Process.Start(url)

    End Sub

    Private Sub MsMainMenu_Print_DailyAbsenceReport_Click(sender As Object, e As EventArgs) Handles msMainMenu_Print_DailyAbsenceReport.Click
        ' This uses the default form instance, as in the incomplete-timetable item, so the next
        ' use of the name creates a new form.
        With frmDailyAbsenceReport
            .ShowDialog()
            .Dispose()
        End With
    End Sub

    Private Sub MsMainMenu_Print_TmSyndCatalog_Click(sender As Object, e As EventArgs) Handles MsMainMenu_Print_TmSyndCatalog.Click
        ' The report form is built with the argument 1, unlike the default-instance forms above.
        Dim F As New frmPrintClassPhotoCatalog(1)
        F.ShowDialog()
        F.Dispose()
    End Sub

    ''' <summary>
    ''' There is no Handles clause, so this runs only if it is attached with AddHandler. sender.Text
    ''' is late bound and is passed to Process.Start as a file or address.
    ''' </summary>
    Private Sub ToolStripStatusLabel1_Click(sender As Object, e As EventArgs)
        Process.Start(sender.Text)
    End Sub


    Private Sub msMainMenu_Admin_AdminSettings_RestoreFromLocalServer_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_AdminSettings_RestoreFromLocalServer.Click
        ' Holding Shift while clicking switches the action to restoring exam data instead of the
        ' database restore.
        If My.Computer.Keyboard.ShiftKeyDown = True Then
            FrmExams.RestoreExams()
            MessageBox.Show("Η εφαρμογή θα επανεκκινήσει για να εφαρμοστούν οι αλλαγές.", "Επανεκκίνηση", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, False)
            ' The application starts a new copy of its executable by file name, and End then stops
            ' this process at once so that the new copy picks up the restored data.
            Process.Start("Melvirel.exe")
            End
        Else
            RestoreFromLocalServer()
        End If
    End Sub

    Private Sub msMainMenu_Admin_AdminSettings_BackUpToLocalServer_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_AdminSettings_BackUpToLocalServer.Click
        ' With Shift held, the backup covers exam data only, with 0 as the argument.
        If My.Computer.Keyboard.ShiftKeyDown = True Then
            FrmExams.BackupExams(0)
        Else
            Dim ReturnMsg As String = ""
            ' -1 is passed as the first argument. ReturnMsg must come back non-empty to count as
            ' success; its text is shown as the copy's name, and an empty value means failure.
            BackUpDatabaseOnLocalServer(-1, ReturnMsg)
            If ReturnMsg <> "" Then
                MessageBox.Show("Το αντίγραφο " & ReturnMsg & " δημιουργήθηκε με επιτυχία.", "Δημιουργία αντιγράφου", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, False)
            Else
                MessageBox.Show("Η δημιουργία αντιγράφου απέτυχε.", "Δημιουργία αντιγράφου", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, False)
            End If
        End If
    End Sub

    Private Sub msMainMenu_Search_StudentTeacher_Click(sender As Object, e As EventArgs) Handles msMainMenu_Search_StudentTeacher.Click
        ' The search dialogs are built fresh on each click and disposed when they close.
        Dim F As New frmSearchTeacher
        F.ShowDialog()
        F.Dispose()
        F = Nothing
    End Sub

    Private Sub msMainMenu_Search_StudentContacts_Click(sender As Object, e As EventArgs) Handles msMainMenu_Search_StudentContacts.Click
        Dim F As New frmSearchStudentContacts
        F.ShowDialog()
        F.Dispose()
        F = Nothing
    End Sub

    Private Sub msMainMenu_Search_TeacherContacts_Click(sender As Object, e As EventArgs) Handles msMainMenu_Search_TeacherContacts.Click
        Dim F As New frmSearchTeacherContacts
        F.ShowDialog()
        F.Dispose()
        F = Nothing
    End Sub

    Private Sub msMainMenu_Print_RoomTimeTable_Click(sender As Object, e As EventArgs) Handles msMainMenu_Print_RoomTimeTable.Click
        With frmPrintRoomTimeTable
            .ShowDialog()
            .Dispose()
        End With
    End Sub

    Private Sub msMainMenu_COVID_ManageTests_Click(sender As Object, e As EventArgs) Handles msMainMenu_COVID_ManageTests.Click
        Me.Cursor = Cursors.WaitCursor
        ' As with the other dialog buttons, the wait cursor stays up until the modal form closes.
        Dim F As New frmCovid_Test
        F.ShowDialog()
        F.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub msMainMenu_COVID_CheckTests_Click(sender As Object, e As EventArgs) Handles msMainMenu_COVID_CheckTests.Click
        Me.Cursor = Cursors.WaitCursor
        Dim F As New frmCovid_Test_Investigate
        F.ShowDialog()
        F.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub msMainMenu_COVID_KrousmataEpafes_Click(sender As Object, e As EventArgs) Handles msMainMenu_COVID_KrousmataEpafes.Click
        Me.Cursor = Cursors.WaitCursor
        Dim F As New frmKrousmaEpafi
        F.ShowDialog()
        F.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnStudentSmallLeave_Click(sender As Object, e As EventArgs) Handles btnStudentSmallLeave.Click
        ' Each click builds a new frmStudentSmallLeave, so no state is kept between openings.
        Me.Cursor = Cursors.WaitCursor
        Dim F As New frmStudentSmallLeave
        F.ShowDialog()
        F.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnSpecialNeeds_Click(sender As Object, e As EventArgs) Handles btnSpecialNeeds.Click
        Me.Cursor = Cursors.WaitCursor
        Dim F As New frmStudentSpecialNeeds
        F.ShowDialog()
        F.Dispose()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub msMainMenu_Admin_Xronodiagramma_Click(sender As Object, e As EventArgs) Handles msMainMenu_Admin_Xronodiagramma.Click
        Me.Cursor = Cursors.WaitCursor
        ' The same level-0 check as the custom import guards the timeline form, and the cursor is
        ' restored whichever branch runs.
        If UserPrivilages() = 0 Then
            Dim F As New frmXronodiagramma
            F.ShowDialog()
            F = Nothing
        Else
            MsgBox("Η επιλογή δίνεται μόνο στο διαχειριστή.", MsgBoxStyle.Information, "Δεν δικαιούστε")
        End If
        Me.Cursor = Cursors.Default
    End Sub
End Class
