' Runs the login dialog, then sets up the session for the main form. On load, DecideOrario fills
' the shared orario period table. LoadUserNames then calls PredictCurrentUser, which hashes this
' machine's hardware into an ID and reads its room and teacher counters in tblComputerUsers to
' pre-fill the user name. CmdEnter_Click checks the credentials through stored procedures and
' stores a fresh xGUID in settings. It then sets frmMain's menus from userPrivilages and approved
' extra-duty types, updates the counters and shows pending notices. FormClosed reads xGUID: Load
' clears it and only a successful login sets it.
Imports System.Management
Imports System.Security.Cryptography
Imports System.Text
Public Class FrmLogin
    Inherits Form
    ''' <summary>
    ''' Period table filled by DecideOrario. Each row is one period, with column 0 holding the start
    ''' time and column 1 the end time, both as strings. It has 7 rows (14 elements) or 8 rows (16
    ''' elements), and CalcPeriod tells the two layouts apart by Length.
    ''' </summary>
    Public orario(,) As String
    Public CommandLine As String
    <System.Runtime.InteropServices.DllImport("user32", EntryPoint:="FindWindowA", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)>
    Private Shared Function FindWindow(ByVal lpClassName As Object, ByVal lpWindowName As Object) As Long
    End Function
    <System.Runtime.InteropServices.DllImport("user32", EntryPoint:="BringWindowToTop", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)>
    Private Shared Function BringWindowToTop(ByVal hwnd As Long) As Long
    End Function
    ''' <summary>
    ''' Reads one row from the DecideOrario procedure. per7 and per8 hold "start-end" pairs
    ''' separated by semicolons, and days8 lists the day names that use the 8-period table. For
    ''' example, "08:00-08:40;08:45-09:25" gives row 0 = 08:00/08:40 and row 1 = 08:45/09:25. per7
    ''' may hold at most 7 pairs and per8 at most 8, and each pair needs a hyphen, or the indexing
    ''' fails. With no row returned, orario keeps its previous value.
    ''' </summary>
    Public Sub DecideOrario(dt As Date)
        'καθορίζει αν το σχολείο δουλεύει με το κανονικό πρόγραμμα ή με το σαββατιανό και γεμίζει τον πίνακα orario
        Dim strSqlStr As String
        strSqlStr = "EXEC DecideOrario"
        Dim dt1 As DataTable = RunSqlAccessR(strSqlStr, -10, 0)
        If dt1.Rows.Count > 0 Then
            'set default value of timeTable array to normal timetable
            Dim timeTable(6, 1) As String
            Dim i As Integer = 0
            'code for normal timetable
            Dim str() As String = Split(dt1.Rows(0)("per7"), ";")
            For Each tp As String In str
                Dim s() As String = Split(tp, "-")
                timeTable(i, 0) = s(0)
                timeTable(i, 1) = s(1)
                i += 1
            Next
            'code for saturday timetable
            Dim timeTable1(7, 1) As String
            i = 0
            str = Split(dt1.Rows(0)("per8"), ";")
            For Each tp As String In str
                Dim s() As String = Split(tp, "-")
                timeTable1(i, 0) = s(0)
                timeTable1(i, 1) = s(1)
                i += 1
            Next
            ' The day name from GetDayNameByDate must equal one of the tokens exactly, with no
            ' trimming. Otherwise the 7-period table is chosen.
            Dim strDays() As String = Split(dt1.Rows(0)("days8"), ";")
            If strDays.Contains(GetDayNameByDate(dt)) Then
                orario = timeTable1
            Else
                orario = timeTable
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the 1-based number of the period whose start–end range contains the current server
    ''' time, or 0 outside all periods. Select Case with To is inclusive at both ends and the first
    ''' matching case wins. So with periods 08:00-08:40 and 08:40-09:20, a time of 08:40 yields 1.
    ''' The result is read by PredictCurrentUser and by the room-counter update after login.
    ''' </summary>
    Public Function CalcPeriod()
        Dim currentPeriod As Integer
        ' Reduces the server time to the culture's short time text and converts it back. The date
        ' part is dropped, so it compares on the same default date as the time-only CDate values
        ' below.
        Dim currenttime As DateTime = GetDateTimeFromSQLServer.ToShortTimeString

        ' Rebuilds orario for the current server day, so the 7- or 8-period choice matches today
        ' even if the day changed after load.
        DecideOrario(GetDateTimeFromSQLServer)
        ' 14 elements means the 7-row normal table. Anything else is treated as the 8-row table,
        ' which reads orario(7, …).
        If orario.Length = 14 Then
            Select Case currenttime
                Case CDate(orario(0, 0)) To CDate(orario(0, 1))
                    currentPeriod = 1
                Case CDate(orario(1, 0)) To CDate(orario(1, 1))
                    currentPeriod = 2
                Case CDate(orario(2, 0)) To CDate(orario(2, 1))
                    currentPeriod = 3
                Case CDate(orario(3, 0)) To CDate(orario(3, 1))
                    currentPeriod = 4
                Case CDate(orario(4, 0)) To CDate(orario(4, 1))
                    currentPeriod = 5
                Case CDate(orario(5, 0)) To CDate(orario(5, 1))
                    currentPeriod = 6
                Case CDate(orario(6, 0)) To CDate(orario(6, 1))
                    currentPeriod = 7
                Case Else
                    currentPeriod = 0 'if its not between official times of school
            End Select
        Else
            Select Case currenttime
                Case CDate(orario(0, 0)) To CDate(orario(0, 1))
                    currentPeriod = 1
                Case CDate(orario(1, 0)) To CDate(orario(1, 1))
                    currentPeriod = 2
                Case CDate(orario(2, 0)) To CDate(orario(2, 1))
                    currentPeriod = 3
                Case CDate(orario(3, 0)) To CDate(orario(3, 1))
                    currentPeriod = 4
                Case CDate(orario(4, 0)) To CDate(orario(4, 1))
                    currentPeriod = 5
                Case CDate(orario(5, 0)) To CDate(orario(5, 1))
                    currentPeriod = 6
                Case CDate(orario(6, 0)) To CDate(orario(6, 1))
                    currentPeriod = 7
                Case CDate(orario(7, 0)) To CDate(orario(7, 1))
                    currentPeriod = 8
                Case Else
                    currentPeriod = 0 'if its not between official times of school
            End Select
        End If
        CalcPeriod = currentPeriod
    End Function

    ''' <summary>
    ''' Signs in the chosen user and prepares the whole session. The later steps read FoundRows(0)
    ''' and TeacherName, so they depend on the GUID update and user lookup near the start.
    ''' </summary>
    Private Sub CmdEnter_Click(sender As Object, e As EventArgs) Handles cmdEnter.Click
        Me.Cursor = Cursors.WaitCursor
        ' Keeps the plain-text password in a global, separate from the encrypted form used for
        ' lookups.
        UserPassword = txtPassword.Text ' do global variable με τον κωδικό χρήστη. (αυτός που βλέπει ο χρήστης όταν δηλώνει "Εμφάνιση Κωδικού Χρήστη")
        Dim encPassword As String
        ' The password is encrypted with itself as the key. The stored userPassword must have been
        ' produced the same way for the procedure below to match it.
        encPassword = Encrypt(txtPassword.Text, txtPassword.Text)
        Dim strQuery As String
        Dim dt, dt1 As DataTable
        ' SqlText doubles single quotes so names with apostrophes still form valid literals.
        strQuery = "EXEC SelectApprovedUserByUserName_Password N'" & SqlText(cbUserName.Text) & "', N'" & SqlText(encPassword) & "'"
        dt = RunSqlAccessR(strQuery, -10, 0)
        ' No row means wrong credentials or an account not yet approved. The form stays open so
        ' the user can retry.
        If dt.Rows.Count = 0 Then
            MsgBox("Το όνομα χρήστη ή ο κωδικός πρόσβασης που έχετε καταχωρήσει είναι λανθασμένος ή ο χρήστης δεν έχει ακόμα γίνει αποδεκτός. Παρακαλώ δοκιμάστε ξανά. Αν δεν έχετε κωδικό πρόσβασης παρακαλώ δημιουργήστε.", vbCritical, "Λάθος όνομα χρήστη ή κωδικός πρόσβασης")
            Me.Cursor = Cursors.Default
        Else
            'ελέγχω το users ID και βάζω τον κωδικό στο global variable CurrentUserID
            CurrentUserID = dt.Rows(0)("UsersID")   'όνομα χρήστη με κωδικό πρόσβασης έχουν βρεθεί συνεπώς δεν μένει να βρούμε τα στοιχεία σύνδεσης SQL
            'επιλέγω τα SQL credentials 
            strQuery = "EXEC GetSqlCredentialsByUserName_Password N'" & SqlText(cbUserName.Text) & "', N'" & SqlText(encPassword) & "'"
            ' A missing credentials row ends the whole application through End, not just the
            ' dialog.
            dt = RunSqlAccessR(strQuery, -10, 0)
            If dt.Rows.Count = 0 Then
                MsgBox("Παρουσιάστηκε σφάλμα ταυτοποίησης. Η εφαρμογή δεν μπορεί να συνεχίσει και θα τερματιστεί.", vbCritical, "Λάθος όνομα χρήστη ή κωδικός πρόσβασης")
                End
            End If
            ' The SQL login and password are decrypted with the enc_key stored in the same row.
            ' The UserID and Password globals set here are encrypted again into tblCredentials at
            ' the end of this method.
            UserID = Decrypt(dt.Rows(0)("sqllogin"), dt.Rows(0)("enc_key"))
            Password = Decrypt(dt.Rows(0)("sqlpassword"), dt.Rows(0)("enc_key"))
            strQuery = "SELECT [enc_key],[sqllogin],[sqlpassword],[ServerPath],[ServerUsername],[ServerPassword],[RemoteServerSqlLogin],[RemoteServerSqlPassword] FROM [tblCredentials]"
            ' At least one tblCredentials row is expected, since row 0 is read with no count
            ' check.
            dt = RunSqlAccessR(strQuery, -10, 0)

            Dim ServerPath As String = Decrypt(dt.Rows(0)("ServerPath"), dt.Rows(0)("enc_key"))
            Dim ServerPass As String = Decrypt(dt.Rows(0)("ServerPassword"), dt.Rows(0)("enc_key"))
            Dim ServerUser As String = Decrypt(dt.Rows(0)("ServerUsername"), dt.Rows(0)("enc_key"))
            Dim RemoteServerSQLLogin As String = Decrypt(dt.Rows(0)("RemoteServerSqlLogin"), dt.Rows(0)("enc_key"))
            Dim RemoteServerSqlPassword As String = Decrypt(dt.Rows(0)("RemoteServerSqlPassword"), dt.Rows(0)("enc_key"))
            ' The raw key is kept so the same key can be used to re-encrypt all credential fields
            ' at the end.
            Dim Enc_Key As String = dt.Rows(0)("enc_key")

            'δημιουργώ το νέο GUID για τον υπολογιστή και ελέγχω ότι δεν το έχει χρησιμοποιήσει κάποιος άλλος. Αν το έχει χρησιμοποιήσει επαναλαμβένω μέχρι να βρώ ένα που μπορώ να χρησιμοποιήσω.
            My.MySettings.Default.xGUID = System.Guid.NewGuid().ToString
            ' Generates new GUIDs until one is not already present in tblUsers.xGUID. A collision
            ' with a random GUID is extremely unlikely, so the loop body normally runs zero times.
            strQuery = "SELECT * FROM tblUsers WHERE xGUID='" & My.MySettings.Default.xGUID & "';"
            dt1 = RunSqlAccessR(strQuery, -10, 0)
            Do While dt1.Rows.Count > 0
                My.MySettings.Default.xGUID = System.Guid.NewGuid().ToString
                strQuery = "SELECT * FROM tblUsers WHERE xGUID='" & My.MySettings.Default.xGUID & "';"
                dt1 = RunSqlAccessR(strQuery, -10, 0)
            Loop
            'Αποθηκευω το GUID αποκλειστικα στους πίνακα του χρήστη που από το username και εμφανίστηκε ως επιλεγμένος, αλλά αυτό εξαρτάται και από το αν ο χρήστης που εμφανίστηκε ως επιλεγμένος είναι ο ίδιος που πληκτρολόγησε τον κωδικό του οποίο bypassing την πρόβλεψη χρήστη
            'αλλά και χωρίς την πρόβλεψη χρήστη μπορεί βέβαια να είχε εισαγάγει σωστό κωδικό που αντιστοιχούσε σε άλλο χρήστη! 
            strQuery = "UPDATE tblUsers SET xGUID = '" & My.MySettings.Default.xGUID & "' WHERE ((UserName='" & SqlText(cbUserName.Text) & "') AND (userPassword='" & SqlText(encPassword) & "'));"
            ' Only a row matching both the typed user name and the encrypted password receives the
            ' new GUID. FoundRows below depends on this row existing.
            dt1 = RunSqlAccessR(strQuery, -10, 0)
            ' Schema update and procedure re-creation run on every successful login, before the
            ' tables below are read.
            AlterDatabase.UpdateSchema()
            CreateStoredProcedures.DropStoredProcedure()
            CreateStoredProcedures.CreateStoredProcedure()

            strQuery = "SELECT * FROM tblUsers;"
            ' tblUsers_ and Settings_ are cached into globals for use elsewhere and by the steps
            ' below.
            tblUsers_ = RunSqlAccessR(strQuery, -10, 0)

            strQuery = "SELECT * FROM Settings;"
            Settings_ = RunSqlAccessR(strQuery, -10, 0)
            'ακούμπα τα δικαιώματα του χρήστη.
            Dim ExpressionD As String = "xGUID = '" & My.MySettings.Default.xGUID & "'"
            ' Finds the logged-in user by the GUID just written. FoundRows(0) throws if the UPDATE
            ' matched no row.
            Dim FoundRows() As DataRow = tblUsers_.Select(ExpressionD)
            For Each drow As DataRow In FoundRows
                drow("xGUID") = My.MySettings.Default.xGUID
            Next
            ' Privilege 0 is the administrator. LlblCreateUser_LinkClicked offers codes 0, 2, 3, 4
            ' and 5 as positions.
            Dim Admin As Boolean = (FoundRows(0)("userPrivilages") = 0)
            'end.
            strQuery = "SELECT * FROM Settings"
            dt = RunSqlAccessR(strQuery, -10, 0)
            'δείξε κανονικά στην αρχική οθόνη το όνομα του σχολείου.
            frmMain.lblSchoolName.Text = If(dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)("SchoolName")), dt.Rows(0)("SchoolName"), "Όνομα Σχολείου")
            ' Centres the label horizontally on frmMain by using half the leftover width.
            frmMain.lblSchoolName.Left = (frmMain.Width - frmMain.lblSchoolName.Width) / 2
            'προειδοποίηση αν η ημερομηνία υπολογιστή δε συμφωνεί με την ημερομηνία του σερβερ
            If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt(0)("SchoolYear")) Then
                ' School-year check. Spaces are removed so that "Y - Y+1" and "Y-Y+1" compare
                ' equal.
                Dim strSchoolYear As String = CType(dt(0)("SchoolYear"), String)
                strSchoolYear = Replace(strSchoolYear, " ", "")
                Dim tn As New Date
                tn = GetDateTimeFromSQLServer()
                Dim ty As Integer = tn.Year
                ' The school year is taken to start in August. A server date in month 3 of year Y
                ' gives ty = Y-1 and s = "(Y-1)-Y". Month 9 of year Y gives s = "Y-(Y+1)". Month
                ' is never above 12, so only the first test matters.
                If tn.Month < 8 Or tn.Month > 12 Then
                    ty -= 1
                End If
                Dim s As String = CStr(ty) & "-" & CStr(ty + 1)
                If strSchoolYear <> s Then
                    ' On a mismatch, an administrator only gets a warning so the setting can be
                    ' corrected. Every other user gets a message and the application ends.
                    If FoundRows(0)("userPrivilages") = 0 Then
                        MsgBox("Η Σχολική Χρονιά στις ρυθμίσεις φαίνεται να αφορά άλλη σχολική χρονιά. Παρακαλώ διορθώστε.", vbOKOnly & vbCritical, "Λάθος Σχολική Χρονιά")
                    Else
                        MsgBox("Η ημερομηνία του υπολογιστή φαίνεται να αναφέρεται σε διαφορετική χρονιά από αυτή που δείχνουν οι ρυθμίσεις του λογισμικού. Παρακαλώ διορθώστε την ημερομηνία του υπολογιστή ή επικοινωνήστε με τον διαχειριστή του προγράμματος." & vbNewLine &
                           "Η λειτουργία του προγράμματος θα τερματιστεί.", vbOKOnly & vbCritical, "Λάθος Ημερομηνία")
                        End
                    End If
                End If
            End If
            ' Compares the server and local calendar dates in the same fixed format. On a
            ' mismatch, both are shown and non-administrators are ended.
            If GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") <> Now.ToString("yyyy/MM/dd") Then
                MsgBox("Ο υπολογιστής σας έχει ημερομηνία: " & Now.ToString("dddd, dd MMM yyyy") & "." & vbNewLine &
                       "Ο Server έχει ημερομηνία: " & GetDateTimeFromSQLServer.ToString("dddd, dd MMM yyyy") &
                       "." & vbNewLine & "Κάποια από τις δυο είναι λάθος. Αν είναι λάθος η ημερομηνία του υπολογιστή σας παρακαλώ διορθώστε, " &
                       "διαφορετικά επικοινωνήστε με τον διαχειρηστή του προγράμματος.", vbOKOnly & vbCritical, "Λάθος Ημερομηνία")
                If FoundRows(0)("userPrivilages") <> 0 Then End
            End If
            'fix menus
            If Admin Then
                ' Administrators see every listed menu and button. They are then offered the
                ' approval screens when users or extra duties are waiting.
                frmMain.msMainMenu_Substitutes.Visible = True
                frmMain.msMainMenu_Substitutes_Create.Visible = True
                frmMain.msMainMenu_Offense_History.Visible = True
                frmMain.msMainMenu_SMS.Visible = True
                frmMain.msMainMenu_YT.Visible = True
                For Each what As ToolStripItem In frmMain.msMainMenu_YT.DropDownItems
                    what.Visible = True
                Next
                frmMain.msMainMenu_SMS_Settings.Visible = True
                frmMain.cmdExams.Visible = True
                frmMain.cmdRegistration.Visible = True
                frmMain.cmdExcusePermit.Visible = True
                frmMain.btnClubs.Visible = True
                frmMain.msMainMenu_Print_DailyAbsenceReport.Visible = True
                frmMain.btnSpecialNeeds.Visible = True
                ' userApproved = 0 marks accounts waiting for an administrator decision.
                strQuery = "SELECT * FROM tblUsers WHERE userApproved=0;"
                dt = RunSqlAccessR(strQuery, -10, 0)
                If dt.Rows.Count > 0 Then
                    If MsgBox("Υπάρχουν χρήστες που περιμένουν έγκριση." & vbNewLine &
                              "Θέλετε να μεταφερθείτε στην οθόνη για έγκριση ή απόρριψη τώρα;", vbInformation + vbYesNo, "Χρήστες περιμένουν έγκριση") = MsgBoxResult.Yes Then
                        Dim frm As New frmSettings
                        frm.ShowDialog()
                        frm = Nothing
                    End If
                End If
                frmMain.msMainMenu_Admin.Visible = True
                ' dtApproved = 0 marks extra duties waiting for approval.
                strQuery = "SELECT * FROM tblExtraDuties WHERE dtApproved=0;"
                dt = RunSqlAccessR(strQuery, -10, 0)
                If dt.Rows.Count > 0 Then
                    If MsgBox("Υπάρχουν πρόσθετα καθήκοντα χρηστών που περιμένουν έγκριση." & vbNewLine &
                              "Θέλετε να μεταφερθείτε στην οθόνη για έγκριση ή απόρριψη τώρα;", vbInformation + vbYesNo, "Πρόσθετα καθήκοντα περιμένουν έγκριση") = MsgBoxResult.Yes Then
                        Dim frm As New frmApproveOrNotSpecialDuties
                        frm.ShowDialog()
                        frm = Nothing
                    End If
                End If
            ElseIf Not (FoundRows(0)("userPrivilages") >= 2 And FoundRows(0)("userPrivilages") <= 4) Then
                frmMain.msMainMenu_Print.Visible = True
                For Each what As ToolStripDropDownItem In frmMain.msMainMenu_Print.DropDownItems
                    what.Visible = True
                Next
                frmMain.msMainMenu_Print_Print5x.Visible = False
                frmMain.msMainMenu_Print_DailyAbsenceReport.Visible = False
            End If
            ' Privileges 2, 3 and 4, plus administrators, get timetable printing, excuse permits
            ' and the daily absence report. This group does not overlap with the group in the
            ' branch above.
            If (FoundRows(0)("userPrivilages") >= 2 And FoundRows(0)("userPrivilages") <= 4) Or Admin Then
                frmMain.msMainMenu_Print_StudentTimeTable.Visible = True
                frmMain.msMainMenu_Print_TeacherTimeTable.Visible = True
                frmMain.cmdExcusePermit.Visible = True
                frmMain.msMainMenu_Print_DailyAbsenceReport.Visible = True
            End If
            ' Users outside 2..4 who are not administrators lose contact search. Extra-duty type
            ' 15 can show it again further down.
            If Not ((FoundRows(0)("userPrivilages") >= 2 And FoundRows(0)("userPrivilages") <= 4) Or Admin) Then
                frmMain.msMainMenu_Search_StudentContacts.Visible = False
                frmMain.msMainMenu_Search_TeacherContacts.Visible = False
            End If
            ' Privileges 2 and 3 see offence history even when they are not administrators.
            If FoundRows(0)("userPrivilages") >= 2 And FoundRows(0)("userPrivilages") <= 3 Then
                frmMain.msMainMenu_Offense_History.Visible = True
            End If
            Me.TopMost = False
            ' TeacherName is needed before the background copies and before every teacher-specific
            ' query below.
            TeacherName = GetTeacherName()
            frmMain.bwCopyTableTaughtMaterial_.RunWorkerAsync()

            ' The two absence copies start only when the local setting is False. The
            ' taught-material copy above always starts.
            If My.MySettings.Default.local = False Then
                frmMain.bwCopyTableAbsence_.RunWorkerAsync()
                frmMain.bwCopyTableAbsentsForAllTeachers.RunWorkerAsync()
            End If
            Try
                'Διαγραφή ΗΥ που δεν έχουν τρέξει πρόγραμμα πάνω από 6 μήνες
                strQuery = "DELETE FROM [tblComputerUsers] WHERE LastAccessDate<='" & GetDateTimeFromSQLServer.AddMonths(-6).ToString("yyyy/MM/dd") & "'"
                RunSqlAccessR(strQuery, -10, 0)
                'φτιάχνει πρόβλεψη αίθουσας
                Dim soft As String = Application.ProductVersion
                ' The current period and day are used to find the room where this teacher is
                ' timetabled right now.
                Dim currentPeriod As Integer = CalcPeriod()
                Dim uniqueHardwareID As String = GetUniqueHardwareID()
                Dim currentDay As String = GetDayNameByDate(GetDateTimeFromSQLServer)
                strQuery = "SELECT Room FROM TimeTable Where Day='" & currentDay & "' And TeacherName='" & SqlText(TeacherName) & "' AND Period=" & currentPeriod & " AND Room<>''"
                dt = RunSqlAccessR(strQuery, -10, 0)
                'τρέχουσα αίθουσα ΗΥ και τρέχον εκπαιδευτικός που εκμεταλλεύεται ΗΥ από το computerUsers table
                Dim dtbCU As DataTable
                ' Reads the counter row for this machine, keyed by the hashed hardware ID.
                strQuery = "EXEC SelectComputerUsers N'" & uniqueHardwareID & "'"
                dtbCU = RunSqlAccessR(strQuery, -10, 0)
                ' A timetable room means the teacher is teaching now, so only the room counter
                ' changes. The same room adds 1 and a different room subtracts 1. For example,
                ' stored B12 with count 3 becomes 4 if the teacher is in B12, or 2 if in C5.
                ' Reaching 0 clears the room, and the count is capped at 15. PredictCurrentUser
                ' trusts the room only above 10.
                If dt.Rows.Count > 0 Then 'απο το TimeTable table
                    'ο εκπαιδευτικός διδάσκει αυτή τη στιγμή και έχει δήλωση αίθουσας
                    Dim currentRoom As String = dt.Rows(0)("Room")
                    Dim lastAccessedRoom As String = ""
                    Dim lastAccessedRoomCount As Integer = 0
                    If dtbCU.Rows.Count > 0 Then
                        lastAccessedRoom = dtbCU.Rows(0)("CurrentRoom")
                        lastAccessedRoomCount = dtbCU.Rows(0)("CurrentRoomCount")
                    End If
                    If lastAccessedRoom = "" Then
                        lastAccessedRoom = currentRoom
                        lastAccessedRoomCount = 1
                    Else
                        If lastAccessedRoom = currentRoom Then
                            lastAccessedRoomCount += 1
                        Else
                            lastAccessedRoomCount -= 1
                        End If
                    End If
                    If lastAccessedRoomCount <= 0 Then
                        lastAccessedRoom = ""
                        lastAccessedRoomCount = 0
                    Else
                        If lastAccessedRoomCount > 15 Then lastAccessedRoomCount = 15
                    End If
                    ' An existing row is updated. Otherwise a new row is inserted with empty
                    ' teacher fields and a teacher count of 0.
                    If dtbCU.Rows.Count > 0 Then
                        strQuery = "UPDATE tblComputerUsers SET CurrentRoom = '" & SqlText(lastAccessedRoom) & "', CurrentRoomCount =" & lastAccessedRoomCount & ", LastAccessDate ='" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd HH:mm:ss") & "', LastTeacherName ='" & SqlText(TeacherName) & "', SoftVer = '" & soft & "' WHERE PID ='" & uniqueHardwareID & "'"
                    Else
                        strQuery = "INSERT INTO tblComputerUsers (PID, CurrentRoom, CurrentRoomCount, CurrentTeacher, CurrentTeacherCount, LastAccessDate, LastTeacherName, SoftVer) SELECT '" & uniqueHardwareID & "', '" & SqlText(lastAccessedRoom) & "', " & lastAccessedRoomCount & ", '" & "', " & 0 & ", '" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd HH:mm:ss") & "', '" & SqlText(TeacherName) & "', '" & soft & "';"
                    End If
                    RunSqlAccessR(strQuery, -10, 0)
                Else 'απο το TimeTable table, που σημαίνει ότι ο καθηγητής δε διδάσκει εκείνη την ώρα.
                    ' Outside a timetabled period, only the teacher counter changes. The same
                    ' teacher adds 1 and any other teacher subtracts 5, capped at 30. Starting
                    ' from 27, which is above the prediction threshold of 25, one login by someone
                    ' else drops it to 22. Six such logins drive it below 0, which clears it.
                    Dim lastAccessedTeacher As String = ""
                    Dim lastAccessedTeacherCount As Integer = 0
                    If dtbCU.Rows.Count > 0 Then
                        lastAccessedTeacher = dtbCU.Rows(0)("CurrentTeacher")
                        lastAccessedTeacherCount = dtbCU.Rows(0)("CurrentTeacherCount")
                    End If
                    If lastAccessedTeacher = "" Then
                        lastAccessedTeacher = TeacherName
                        lastAccessedTeacherCount = 1
                    Else
                        If lastAccessedTeacher = TeacherName Then
                            lastAccessedTeacherCount += 1
                        Else
                            lastAccessedTeacherCount -= 5
                        End If
                    End If

                    If lastAccessedTeacherCount <= 0 Then
                        lastAccessedTeacher = ""
                        lastAccessedTeacherCount = 0
                    Else
                        If lastAccessedTeacherCount > 30 Then lastAccessedTeacherCount = 30
                    End If
                    ' The UPDATE is built first and is replaced by an INSERT with an empty room
                    ' when this machine has no row yet.
                    strQuery = "UPDATE tblComputerUsers SET CurrentTeacher = '" & SqlText(lastAccessedTeacher) & "', CurrentTeacherCount =" & lastAccessedTeacherCount & ", LastAccessDate ='" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd HH:mm:ss") & "', LastTeacherName ='" & SqlText(TeacherName) & "', SoftVer = '" & soft & "' WHERE PID ='" & uniqueHardwareID & "'"
                    If dtbCU.Rows.Count = 0 Then 'η τελευταία γραμμή αφορά τον ΗΥ και όχι τον εκάστοτε εκπαιδευτικό που χρησιμοποιεί τον ΗΥ.
                        strQuery = "INSERT INTO tblComputerUsers (PID, CurrentRoom, CurrentRoomCount, CurrentTeacher, CurrentTeacherCount, LastAccessDate, LastTeacherName, SoftVer) SELECT '" & uniqueHardwareID & "', '" & "', " & 0 & ", '" & SqlText(lastAccessedTeacher) & "', " & lastAccessedTeacherCount & ", '" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd HH:mm:ss") & "', '" & SqlText(TeacherName) & "', '" & soft & "';"
                    End If
                    RunSqlAccessR(strQuery, -10, 0)
                End If
            Catch ex As Exception
                ' Any failure in the prediction update only shows a message. Login continues.
                MsgBox("Σφάλμα στην προσπάθεια πρόβλεψης αίθουσας", MsgBoxStyle.Critical, "Σφάλμα. Η εφαρμογή μπορεί να συνεχίσει")
            End Try
            'ενημερώνω τους πίνακες με τις ρυθμίσεις του ΚΥΡΙΟΥ σερβερ.
            Dim varLocalSettings = From Settings In Settings_
                                   Select Settings("RemoteDataSource")
            ' Settings_ must have at least one row. The saved RemoteDataSource changes only when
            ' the server value is non-empty and differs from the decrypted local value, which
            ' avoids a needless Save.
            If Not IsDBNull(varLocalSettings(0)) Then
                If varLocalSettings(0) <> "" And varLocalSettings(0) <> Decrypt(My.Settings.RemoteDataSource, "ENCRYPTION_KEY_PLACEHOLDER") Then
                    My.Settings.RemoteDataSource = Encrypt(varLocalSettings(0), "ENCRYPTION_KEY_PLACEHOLDER")
                    My.Settings.Save()
                End If
            End If
            ' Each distinct approved extra-duty type of this teacher adds menu items on top of the
            ' privilege-based ones. Items are only ever made visible here, never hidden.
            strQuery = "SELECT * FROM tblExtraDuties WHERE dtApproved = 1 And dtTeacherName='" & SqlText(TeacherName) & "';"
            dt1 = RunSqlAccessR(strQuery, -10, 0)
            If dt1.Rows.Count > 0 Then
                Dim varc = (From row As DataRow In dt1
                           Select row("dtType")).Distinct
                For Each grp As Integer In varc
                    If grp = 1 Then
                        ' Type 1 opens the Admin menu for a non-administrator, but hides every
                        ' item except the special-duties viewer. If the menu is already visible,
                        ' as for administrators, nothing changes.
                        If frmMain.msMainMenu_Admin.Visible = False Then
                            frmMain.msMainMenu_Admin.Visible = True
                            For Each what As ToolStripDropDownItem In frmMain.msMainMenu_Admin.DropDownItems
                                what.Visible = False
                            Next
                            frmMain.msMainMenu_Admin_ViewEditSpecialDuties.Visible = True
                        End If
                    End If
                    If grp = 4 Or grp = 1 Then
                        frmMain.msMainMenu_Substitutes_Create.Visible = True
                    End If
                    If grp = 7 Or grp = 1 Then
                        frmMain.msMainMenu_SMS.Visible = True
                    End If
                    ' Types 1 and 3 show every YT item. Types 2 and 5 show only class absence,
                    ' absence justification and student profile.
                    If grp = 1 Or grp = 2 Or grp = 3 Or grp = 5 Then
                        frmMain.msMainMenu_YT.Visible = True
                        Select Case grp
                            Case 1
                                For Each what As ToolStripItem In frmMain.msMainMenu_YT.DropDownItems
                                    what.Visible = True
                                Next
                            Case 2
                                frmMain.msMainMenu_YT_ClassAbsence.Visible = True
                                frmMain.msMainMenu_YT_JustifyAbsence.Visible = True
                                frmMain.msMainMenu_YT_StudentProfile.Visible = True
                            Case 3
                                For Each what As ToolStripItem In frmMain.msMainMenu_YT.DropDownItems
                                    what.Visible = True
                                Next
                            Case 5
                                frmMain.msMainMenu_YT_ClassAbsence.Visible = True
                                frmMain.msMainMenu_YT_JustifyAbsence.Visible = True
                                frmMain.msMainMenu_YT_StudentProfile.Visible = True
                        End Select
                    End If
                    If grp = 9 Or grp = 12 Then
                        frmMain.cmdExams.Visible = True
                    End If
                    If grp = 10 Or grp = 11 Then
                        frmMain.cmdRegistration.Visible = True
                    End If
                    If grp = 14 Or grp = 1 Then
                        frmMain.msMainMenu_Print_DailyAbsenceReport.Visible = True
                    End If
                    If grp = 15 Then
                        frmMain.msMainMenu_Search_StudentContacts.Visible = True
                        frmMain.msMainMenu_Search_TeacherContacts.Visible = True
                    End If
                    If grp = 18 Or grp = 1 Or grp = 16 Then
                        frmMain.btnClubs.Visible = True
                    End If
                    If grp = 17 Then
                        frmMain.btnSpecialNeeds.Visible = True
                    End If
                Next
            End If
            ' Types 2, 3 and 5 are tied to classes. Holding any such class also shows offence
            ' history.
            strQuery = "Select DISTINCT([dtClass]) AS Τμήμα FROM tblExtraDuties WHERE dtApproved=1 and dtTeacherName='" & SqlText(TeacherName) & "' and (dtType=2 or dtType=3 or dtType=5) ORDER BY dtClass"
            dt = RunSqlAccessR(strQuery, -10, 0)
            If dt.Rows.Count > 0 Then
                frmMain.msMainMenu_Offense_History.Visible = True
            End If
            'ΜΕΡΟΣ ΚΩΔΙΚΑ ΓΙΑ ΤΙΣ ΓΡΑΜΜΕΣ ΑΠΟΣΤΟΛΗΣ
            strQuery = "SELECT * FROM tblLicense;"
            ' License check for the SMS feature. SecurityKey must equal the licensee encrypted
            ' with the licensee, code and ValiUntil date as the key. On a mismatch the SMS menu is
            ' hidden. With no license row, its visibility stays as set above.
            dt = RunSqlAccessR(strQuery, -10, 0)
            If dt.Rows.Count > 0 Then
                Dim licensee As String = dt.Rows(0)("Licensee")
                Dim securityKey As String = dt.Rows(0)("SecurityKey")
                Dim licenseCode As String = dt.Rows(0)("LicenseCode")
                Dim validUntil As Date = dt.Rows(0)("ValiUntil")
                Dim Enc As String = Encrypt(licensee, licensee & licenseCode & validUntil.ToString("yyyy/MM/dd"))
                If Enc = securityKey Then
                Else
                    frmMain.msMainMenu_SMS.Visible = False
                End If
            End If
            'ΤΕΛΟΣ ΜΕΡΟΥΣ ΚΩΔΙΚΑ ΓΙΑ ΤΙΣ ΓΡΑΜΜΕΣ ΑΠΟΣΤΟΛΗΣ

            strQuery = "SELECT OffenceID, [ofStudentID], dtTeacherName, dtType FROM [tblOffences_Students] INNER JOIN [tblOffences] ON [tblOffences_Students].of_st_OffenceID = [tblOffences].[OffenceID]  INNER JOIN [Students] ON [Students].StudentID = [tblOffences_Students].ofStudentID INNER JOIN [tblExtraDuties] ON [tblExtraDuties].dtClass = [Students].Class WHERE dtApproved =1 And [tblOffences].[ofSavedTemp] = 0 AND dtTeacherName='" & SqlText(TeacherName) & "' AND ((dtType=3 and ofViewedByBD=0) or (dtType=5 and ofViewedBySEA=0) or (dtType=2 and ofViewedByTec=0))"
            dt = RunSqlAccessR(strQuery, -10, 0)
            If dt.Rows.Count > 0 Then
                If MsgBox("Υπάρχει τουλάχιστον μια καταγγελία που αφορά τμήμα για το οποίο έχετε υπευθυνότητα." & vbNewLine & _
                   "Θέλετε να δείτε την καταγγελία τώρα;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Καταγγελία") = MsgBoxResult.Yes Then
                    Dim id As Integer
                    id = dt.Rows(0)("OffenceID")
                    Dim frm As New frmViewEditOffences(id)
                    frm.ShowDialog()
                    frm.Dispose()
                End If
            End If
            ' Both dates pass through the date-only format so that times of day do not affect the
            ' comparison.
            Dim TodayDate As Date = CDate(GetDateTimeFromSQLServer.ToString("yyyy/MM/dd"))
            Dim MaxDateToView As Date = CDate(GetDateTimeFromSQLServer.ToString("yyyy/MM/dd"))
            Dim sql As String = "SELECT maxDateToViewSubstitutes FROM Settings"
            Dim dtm As DataTable = RunSqlAccessR(sql, -10, 0)
            If dtm.Rows.Count > 0 Then
                If Not IsDBNull(dtm.Rows(0)("maxDateToViewSubstitutes")) Then
                    MaxDateToView = CDate(dtm.Rows(0)("maxDateToViewSubstitutes"))
                    MaxDateToView = CDate(MaxDateToView.ToString("yyyy/MM/dd"))
                End If
            End If
            Dim flagNewSubstitutes As Boolean = True
            ' With no setting, MaxDateToView stays today and the check runs. A setting dated
            ' yesterday skips the substitute notice. Today or later allows it.
            If MaxDateToView < TodayDate Then
                flagNewSubstitutes = False
            End If
            If flagNewSubstitutes Then
                ' Matches today's unviewed substitutions where FullName either equals the teacher
                ' name or begins with it before the " Αντί" marker. The join on TimeTable limits
                ' it to periods of today's day name.
                strQuery = "SELECT Substitutes.Period, TmSynd, FullName FROM [Substitutes] JOIN TimeTable on (TmSynd=SubToWho OR TeacherName=SubToWho) AND TimeTable.Period=Substitutes.Period WHERE (left(FullName,CHARINDEX(' Αντί',FullName))='" & SqlText(TeacherName) & "' OR FullName='" & SqlText(TeacherName) & "') AND dte='" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") & "' AND Day='" & GetDayNameByDate(GetDateTimeFromSQLServer) & "'  AND Viewedbyteacher=0"
                dt = RunSqlAccessR(strQuery, -10, 0)
                If dt.Rows.Count > 0 Then
                    If MsgBox("Υπάρχει αλλαγή στο ωρολόγιο πρόγραμμα της ημέρας που σας επηρεάζει." & vbNewLine &
                           "Θέλετε να δείτε την αλλαγή τώρα;", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Αλλαγή στο πρόγραμμα") = MsgBoxResult.Yes Then
                        ' Refreshes absent teachers and substitutes before opening the form, so it
                        ' shows current rows.
                        Me.Cursor = Cursors.WaitCursor
                        'AbscentsTeachers updates
                        CopyTableAbscentTeachers_()
                        'substitutes updates
                        CopyTableSubstitutes_()
                        Dim frm As New FrmSubstitutes
                        ' Turns FrmSubstitutes into a view-only screen. Every control is hidden,
                        ' then only the grid (disabled), export, print and menu are shown. The
                        ' grid is stretched below the export button and anchored to resize.
                        For Each ctl As Control In frm.Controls
                            ctl.Visible = False
                        Next
                        frm.DateTimePicker1.Visible = True
                        frm.dgvAbscent.Visible = True
                        frm.dgvAbscent.Enabled = False
                        frm.cmdExportToExcel.Visible = True
                        frm.cmdPrint.Visible = True
                        frm.cmdPrint2.Visible = True
                        frm.MenuStrip1.Visible = True
                        frm.dgvAbscent.Left = 0
                        frm.dgvAbscent.Width = frm.Width
                        frm.dgvAbscent.Top = frm.cmdExportToExcel.Top + frm.cmdExportToExcel.Height + 30
                        frm.dgvAbscent.Height = frm.Height - frm.dgvAbscent.Top
                        frm.dgvAbscent.Anchor = AnchorStyles.Top + AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right
                        frm.ShowDialog()
                        frm = Nothing
                        Me.Cursor = Cursors.Default
                    End If
                End If
            End If
            'εαν υπάρχει υπευθυνότητα για πρόσθετα καθήκοντα εγκρίνονται έλεγχος για βλάβες στις αίθουσες.
            strQuery = "SELECT DISTINCT([dtTeacherName]) FROM [tblExtraDuties] Where dtType=8 and dtApproved=1 AND dtTeacherName='" & SqlText(TeacherName) & "'"
            Dim dt99 As DataTable = RunSqlAccessR(strQuery, -10, 0)
            If dt99.Rows.Count > 0 Then
                strQuery = "SELECT COUNT(*) CountProblems From tblPCProblems WHERE SeenByTeacher = 0 And (ResponsibleTeacherName ='" & SqlText(TeacherName) & "' OR ResponsibleTeacherName NOT IN (SELECT DISTINCT([dtTeacherName]) From [tblExtraDuties] WHERE dtType = 8 And dtApproved = 1))"
                dt99 = RunSqlAccessR(strQuery, -10, 0)
                If dt99.Rows.Count > 0 AndAlso dt99.Rows(0)("CountProblems") > 0 Then
                    Dim msg1 As String = ""
                    ' Uses the singular wording for exactly one fault and the count in the plural
                    ' wording otherwise.
                    If dt99.Rows(0)("CountProblems") = 1 Then
                        msg1 &= ("Υπάρχει αναφορά βλάβης που αφορά αίθουσα για την οποία έχετε την υπευθυνότητα ή για αίθουσα για την οποία δεν έχει οριστεί υπευθυνότητα." & vbNewLine & "Θέλετε να δείτε την αναφορά τώρα;")
                    Else
                        msg1 += ("Υπάρχουν " & dt99.Rows(0)("CountProblems") & " αναφορές βλάβης που αφορούν αίθουσα/ες για τις οποίες έχετε την υπευθυνότητα ή για αίθουσα/ες για τις οποίες δεν έχει οριστεί υπευθυνότητα." & vbNewLine & "Θέλετε να δείτε τις αναφορές τώρα;")
                    End If
                    If MsgBox(msg1, MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Αναφορά Βλάβης") = MsgBoxResult.Yes Then
                        With frmFaultReport_OpenPrint
                            .ShowDialog()
                            .Dispose()
                        End With
                    End If
                End If
            End If
            ' Rewrites every tblCredentials row with values encrypted again under the same
            ' enc_key. That includes InitialCatalog, which the SELECT above does not read. A
            ' failure only shows a message.
            Try
                strQuery = "UPDATE tblCredentials SET enc_key = '" & Enc_Key & "', sqllogin= '" & Encrypt(UserID, Enc_Key) & "', sqlpassword ='" & _
                           Encrypt(Password, Enc_Key) & "', ServerPath ='" & Encrypt(ServerPath, Enc_Key) & "', ServerUsername ='" & _
                           Encrypt(ServerUser, Enc_Key) & "', ServerPassword ='" & Encrypt(ServerPass, Enc_Key) & "', RemoteServerSqlLogin ='" & _
                           Encrypt("RemoteLogin", Enc_Key) & "', RemoteServerSqlPassword ='" & Encrypt("RemotePassword", Enc_Key) & "', txtInitialCatalog = '" & Encrypt(InitialCatalog, Enc_Key) & "'"
                RunSqlAccessR(strQuery, -10, 0)
            Catch ex As Exception
                MsgBox("Σφάλμα. Δεν μπορεί να εντοπιστεί ο πίνακας 3. Αν το πρόβλημα εμφανιστεί ξανά επικοινωνήστε με το διαχειριστή του προγράμματος." & vbNewLine &
                       "Η εφαρμογή θα συνεχίσει κανονικά.", MsgBoxStyle.Information, "Σφάλμα")
            End Try
            Me.Cursor = Cursors.Default
            MyBase.Dispose()
            ' DialogResult OK tells the caller that login succeeded.
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Cancel also closes frmMain, which ends the program.
    ''' </summary>
    Private Sub CmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        frmMain.Close() 'Ο ΚΑΘΗΓΗΤΗΣ ΠΑΤΗΣΕ ΕΞΟΔΟ ΚΑΙ ΚΛΕΙΝΕΙ ΤΟΝ frmMain ΕΤΣΙ ΩΣΤΕ ΝΑ ΚΛΕΙΣΕΙ ΚΑΙ ΤΟ ΠΡΟΓΡΑΜΜΑ

    End Sub
    ''' <summary>
    ''' An empty xGUID means no successful login happened since Load cleared it. So closing the
    ''' window any other way also closes frmMain.
    ''' </summary>
    Private Sub FrmLogin_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If My.Settings.xGUID = "" Then
            Me.DialogResult = DialogResult.Cancel
            frmMain.Close()
        End If
    End Sub
    ''' <summary>
    ''' Loads the form while minimized, behind the splash screen, and shows it only after the user
    ''' list and prediction are ready.
    ''' </summary>
    Private Sub FrmLogin_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Cursor = Cursors.WaitCursor
        Me.WindowState = FormWindowState.Minimized
        CType(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Ανάγνωση ρυθμίσεων...")
        Dim sqlQuery As String = "EXEC SelectSchoolNameAndYearSettings"
        Dim dt As DataTable = RunSqlAccessR(sqlQuery, -10, 0)
        lblSchoolName.Text = If(dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)("SchoolName")), dt.Rows(0)("SchoolName"), "Όνομα Σχολείου")
        ' Switching school is offered only when the local setting is False.
        If My.Settings.local = False Then
            lblChangeSchool.Visible = True
        End If

        SetKeyboardLanguageToEnglish()
        ' Fills orario early. CalcPeriod refreshes it again when PredictCurrentUser runs.
        DecideOrario(GetDateTimeFromSQLServer)
        CType(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Ανάγνωση χρηστών...")
        LoadUserNames()
        CType(My.Application.SplashScreen, frmSplash).CloseForm()
        ' Cleared on every load so that FrmLogin_FormClosed can tell whether CmdEnter_Click
        ' completed.
        My.Settings.xGUID = ""
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        ' A non-empty name here comes from PredictCurrentUser, so focus goes straight to the
        ' password.
        If cbUserName.Text <> "" Then       'ο χρήστης παραμαίνει
            txtPassword.Focus()
        Else
            cbUserName.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Builds the position list for the new-user dialog from code/title pairs, where 0 is the
    ''' administrator and 5 the teacher. It then reloads the user list so the new account appears.
    ''' </summary>
    Private Sub LlblCreateUser_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblCreateUser.LinkClicked
        Me.Cursor = Cursors.WaitCursor
        With frmPersonalSettings
            Dim ds As New DataTable
            ds.Columns.Add("Θέση", Type.GetType("System.String"))
            ds.Columns.Add("Κωδικός", Type.GetType("System.Int32"))
            Dim myDic As New Dictionary(Of Integer, String)
            myDic.Add(5, "Καθηγητής")
            myDic.Add(4, "Βοηθός Διευθυντής")
            myDic.Add(3, "Βοηθός Διευθυντής Α")
            myDic.Add(2, "Διευθυντής")
            myDic.Add(0, "Διαχειριστής")
            For Each kvp As KeyValuePair(Of Integer, String) In myDic
                Dim dr = ds.NewRow
                dr("Θέση") = kvp.Value
                dr("Κωδικός") = kvp.Key
                ds.Rows.Add(dr)
            Next
            frmPersonalSettings.cmbPosition.DataSource = ds
            frmPersonalSettings.cmbPosition.DisplayMember = "Θέση"
            frmPersonalSettings.cmbPosition.ValueMember = "Κωδικός"
            ' No position is preselected, so the user must choose one.
            frmPersonalSettings.cmbPosition.SelectedIndex = -1
            .ShowDialog()
            .Dispose()
        End With
        LoadUserNames()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Fills the user list only when local is True or the school name is the trial label. In every
    ''' other case the name must be typed or predicted.
    ''' </summary>
    Private Sub LoadUserNames()
        Me.Cursor = Cursors.WaitCursor
        If My.Settings.local = True Or lblSchoolName.Text = "Όνομα Σχολείου Δοκιμαστικής Έκδοσης" Then
            Dim sqlQuery As String = "EXEC SelectAllUsers"
            Dim dt As DataTable = RunSqlAccessR(sqlQuery, -10, 0)
            dt.DefaultView.Sort = "UserName ASC"
            ' Clearing DataSource first forces the combo box to rebind to the new table.
            cbUserName.DataSource = Nothing
            cbUserName.DataSource = dt
            cbUserName.DisplayMember = "UserName"
            cbUserName.ValueMember = "UserName"
            ' Leaves no selection, so the box stays empty unless PredictCurrentUser sets a name.
            cbUserName.SelectedIndex = -1
        End If
        CType(My.Application.SplashScreen, frmSplash).UpdateStatusLabel("Πρόβλεψη Χρήστη...")
        PredictCurrentUser()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Predicts the user from this machine's counters. A teacher count above 25 wins first and
    ''' exits. Otherwise a room count above 10 during a school period looks up who is timetabled in
    ''' that room now. For example, room count 12 in period 3 queries day, period 3 and that room. A
    ''' count of 10 or less, or period 0, predicts nothing.
    ''' </summary>
    Private Sub PredictCurrentUser()
        'ΠΡΟΒΛΕΨΗ ΑΙΘΟΥΣΑΣ ΚΑΙ ΕΚΠΑΙΔΕΥΤΙΚΟΥ.
        Dim uniqueHardwareID As String = GetUniqueHardwareID()
        Dim strQuery As String = "EXEC SelectComputerUsers N'" & uniqueHardwareID & "'"
        Dim dt As DataTable

        'τρέχουσα αίθουσα και τρέχον εκπαιδευτικός που εκμεταλλεύεται ΗΥ από το computerUsers table
        Dim dtbCU As DataTable
        Dim currentRoom As String = ""
        Dim currentRommCount As Integer = 0
        Dim currentTeacher As String = ""
        Dim currentTeacherCount As Integer = 0
        dtbCU = RunSqlAccessR(strQuery, -10, 0)
        If dtbCU.Rows.Count > 0 Then
            currentRoom = dtbCU.Rows(0)("CurrentRoom")
            currentRommCount = dtbCU.Rows(0)("CurrentRoomCount")
            currentTeacher = dtbCU.Rows(0)("CurrentTeacher")
            currentTeacherCount = dtbCU.Rows(0)("CurrentTeacherCount")
        End If
        'if it's not empty then check the count for threshold to decide if we can predict a teacher
        If currentTeacher <> "" Then
            If currentTeacherCount > 25 Then
                Dim lastTeacherName As String = currentTeacher
                strQuery = "EXEC SelectUserNameByTeacherName N'" & SqlText(lastTeacherName) & "'"
                dt = RunSqlAccessR(strQuery, -10, 0)
                If dt.Rows.Count > 0 Then
                    Dim userName As String = dt.Rows(0)("UserName")
                    cbUserName.Text = userName
                    txtPassword.Focus()
                    Exit Sub
                End If
            End If
        End If
        If currentRoom <> "" Then
            If currentRommCount > 10 Then
                Dim lastAccessedRoom As String = currentRoom
                Dim currentPeriod As Integer = CalcPeriod()
                If currentPeriod > 0 Then  'if school working hours
                    Dim currentDay As String = GetDayNameByDate(GetDateTimeFromSQLServer)
                    ' The period number is passed as an N'' string literal.
                    strQuery = "EXEC SelectUserNameByDay_Period_Room N'" & currentDay & "',  N'" & currentPeriod & "', N'" & SqlText(lastAccessedRoom) & "'"
                    dt = RunSqlAccessR(strQuery, -10, 0)
                    If dt.Rows.Count > 0 Then
                        Dim userName As String = dt.Rows(0)("UserName")
                        cbUserName.Text = userName
                        txtPassword.Focus()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The on-screen keyboard opens only when no physical keyboard is detected on Windows 8 or
    ''' later, and it closes again on Leave.
    ''' </summary>
    Private Sub CbUserName_Click(sender As Object, e As EventArgs) Handles cbUserName.Click
        If Not IsKeyboardAttached() And IsWin8_orhigher() Then OpenVK()
    End Sub
    Private Sub CbUserName_Leave(sender As Object, e As EventArgs) Handles cbUserName.Leave
        If Not IsKeyboardAttached() And IsWin8_orhigher() Then CloseVK()
    End Sub
    Private Sub CbUserName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbUserName.SelectedIndexChanged
        ' Changing the user clears any password already typed.
        txtPassword.Text = ""
    End Sub
    Private Sub FrmLogin_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.Activate()
    End Sub
    ''' <summary>
    ''' Queries every processor instance and returns the ID of the last one enumerated, or an empty
    ''' string when there are none.
    ''' </summary>
    Friend Function GetProcessorId() As String
        GetProcessorId = String.Empty
        Dim query As New SelectQuery("Win32_processor")
        Dim searcher As New ManagementObjectSearcher(query)
        For Each mo As ManagementObject In searcher.Get()
            GetProcessorId = mo("processorId").ToString()
        Next
    End Function
    '
    '
    Friend Function GetMACAddress1() As String
        'Initialize MAC address to String.Empty
        GetMACAddress1 = String.Empty
        ' Returns the MAC of the first IP-enabled adapter, without colons, or an empty string when
        ' none is found or WMI fails.
        GetMACAddress1 = ""
        Try
            Dim mc As New System.Management.ManagementClass("Win32_NetworkAdapterConfiguration")
            Dim moc As System.Management.ManagementObjectCollection = mc.GetInstances()
            For Each mo As System.Management.ManagementObject In moc
                ' Once a MAC is found, the check skips every later adapter.
                If GetMACAddress1.Equals(String.Empty) Then
                    If CBool(mo("IPEnabled")) Then GetMACAddress1 = mo("MacAddress").ToString()
                    mo.Dispose()
                End If
                GetMACAddress1 = GetMACAddress1.Replace(":", String.Empty)
            Next
        Catch ex As Exception
            'do Nothing
        End Try
    End Function
    '
    '
    Public Function GetUniqueHardwareID() As String
        ' The hardware ID is the board serial and processor ID joined by a hyphen, then SHA-256
        ' hashed into 64 hex characters. If both reads fail, the input is just "-", so every such
        ' machine gets the same ID.
        Dim motherboardID As String = GetWMIValue("Win32_BaseBoard", "SerialNumber")
        Dim processorID As String = GetWMIValue("Win32_Processor", "ProcessorId") ' Πήρα το ProcessorID αντί για την processor architecture
        Dim combinedString As String = motherboardID & "-" & processorID

        ' Hash το συνδυασμένο string χρησιμοποιώντας έναν αλγόριθμο όπως SHA256
        Return ComputeSHA256(combinedString)
    End Function

    ''' <summary>
    ''' Returns the trimmed value from the first WMI instance whose property is not Nothing. Any
    ''' exception or a missing value gives an empty string.
    ''' </summary>
    Private Function GetWMIValue(className As String, propertyName As String) As String
        Try
            Dim searcher As New ManagementObjectSearcher("SELECT " & propertyName & " FROM " & className)
            For Each obj As ManagementObject In searcher.Get()
                Dim value = obj(propertyName)
                If value IsNot Nothing Then
                    Return value.ToString().Trim()
                End If
            Next
        Catch
            ' Επιστρέφει κενό string αν δεν μπορεί να ανακτήσει την τιμή
        End Try
        Return ""
    End Function

    Private Function ComputeSHA256(input As String) As String
        Using sha256 As SHA256 = SHA256.Create()
            Dim bytes As Byte() = sha256.ComputeHash(Encoding.UTF8.GetBytes(input))
            ' BitConverter gives pairs such as "AB-CD". Removing the hyphens leaves a 64-character
            ' uppercase hex string for the 32-byte hash.
            Return BitConverter.ToString(bytes).Replace("-", "") ' Μετατρέπει τα bytes σε δεκαεξαδικό string
        End Using
    End Function
    '
    '
    Private Sub TxtPassword_Click(sender As Object, e As EventArgs) Handles txtPassword.Click
        If Not IsKeyboardAttached() And IsWin8_orhigher() Then OpenVK()
    End Sub

    Private Sub TxtPassword_Leave(sender As Object, e As EventArgs) Handles txtPassword.Leave
        If Not IsKeyboardAttached() And IsWin8_orhigher() Then CloseVK()
    End Sub
    ''' <summary>
    ''' Shared by both boxes. Backspace (code 8) always passes. The single quote (ChrW 39) is
    ''' rejected with a message, and Handled stops it from being inserted.
    ''' </summary>
    Private Sub CbUserName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPassword.KeyPress, cbUserName.KeyPress
        If Asc(e.KeyChar) = 8 Then
        Else
            Dim str As String = ChrW(39)
            If str.Contains(e.KeyChar.ToString.ToLower) Then
                MsgBox("Ο χαρακτήρας " & e.KeyChar & " δεν επιτρέπεται να χρησιμοποιηθεί", MsgBoxStyle.Critical, "Μή επιτρεπτός χαρακτήρας")
                e.KeyChar = Chr(0)
                e.Handled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Lets the user pick a school and reads its settings row from the remote server. DS_Local is
    ''' used when this machine's public IP equals IP_Public, and DS_Public otherwise. The values are
    ''' stored encrypted in user settings, local is set to False, and the program restarts its
    ''' executable so the new connection is used.
    ''' </summary>
    Private Sub LblChangeSchool_Click(sender As Object, e As EventArgs) Handles lblChangeSchool.Click
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New frmSelectSchool
        Dim schoolID As Integer = -1
        frm.ShowDialog()
        If frm.DialogResult = DialogResult.OK Then
            schoolID = frm.cbSchoolName.SelectedValue
        End If
        frm = Nothing
        If schoolID <> -1 Then
            'CHANGE SCHOOL & RELOAD PROGRAM
            Me.Cursor = Cursors.WaitCursor
            Dim sqlQuery1 As String
            Dim ds As String = DS_Public
            ' Chooses which data source reaches the remote settings table, based on the public IP
            ' comparison.
            If GetPublicIP() = IP_Public Then
                ds = DS_Local
            End If
            Dim ic As String = IC_Public_A
            Dim uid As String = UID_Public
            Dim psw As String = PSW_Public
            sqlQuery1 = "SELECT SchoolSettingsID, SchoolPublicIP, SchoolName, ServerUserName, DatabasePath, ServerPassword, DataSource, InitialCatalog, UserID, Password, RemoteDataSource " &
            "FROM tblSchoolSettings WHERE SchoolSettingsID=" & schoolID & ""
            Dim dbn As DataTable = RunSqlOnRemoteServer(sqlQuery1, ds, ic, uid, psw, 0)
            If dbn.Rows.Count > 0 Then
                'get settings from settings table of remote SERVER------- 
                DataSource = dbn.Rows(0)("DataSource")
                InitialCatalog = dbn.Rows(0)("InitialCatalog")
                UserID = dbn.Rows(0)("UserID")
                Password = dbn.Rows(0)("Password")
                My.Settings.DataSource = Encrypt(DataSource, "ENCRYPTION_KEY_PLACEHOLDER")
                My.Settings.InitialCatalog = Encrypt(InitialCatalog, "ENCRYPTION_KEY_PLACEHOLDER")
                My.Settings.UserID = Encrypt(UserID, "ENCRYPTION_KEY_PLACEHOLDER")
                My.Settings.Password = Encrypt(Password, "ENCRYPTION_KEY_PLACEHOLDER")
                ' RemoteDataSource is also saved here. CmdEnter_Click later refreshes it from the
                ' school's Settings table if it differs.
                My.Settings.RemoteDataSource = Encrypt(dbn.Rows(0)("RemoteDataSource"), "ENCRYPTION_KEY_PLACEHOLDER")

                Dim DatabasePath As String = dbn.Rows(0)("DatabasePath")
                Dim ServerPassword As String = dbn.Rows(0)("ServerPassword")
                Dim ServerUserName As String = dbn.Rows(0)("ServerUserName")

                My.Settings.ServerUserName = Encrypt(ServerUserName, "ENCRYPTION_KEY_PLACEHOLDER")
                My.Settings.DatabasePath = Encrypt(DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER")
                My.Settings.ServerPassword = Encrypt(ServerPassword, "ENCRYPTION_KEY_PLACEHOLDER")
                My.Settings.local = False
                My.Settings.Save()
                System.Windows.Forms.MessageBox.Show("Η εφαρμογή θα επανεκκινήσει για να εφαρμοστούν οι αλλαγές.", "Επανεκκίνηση", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, False)
                Process.Start("Melvirel.exe")
                End
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Does the same school switch as LblChangeSchool_Click, but is reached by moving the mouse
    ''' over the school name while Shift, Ctrl and Alt are all held. It works even when
    ''' lblChangeSchool is hidden.
    ''' </summary>
    Private Sub LblSchoolName_MouseMove(sender As Object, e As MouseEventArgs) Handles lblSchoolName.MouseMove
        'Subject: :Επιλογή σχολείο απο συνδυασμό Shift-Ctrl-Alt
        If My.Computer.Keyboard.ShiftKeyDown And My.Computer.Keyboard.CtrlKeyDown And My.Computer.Keyboard.AltKeyDown Then
            Me.Cursor = Cursors.WaitCursor
            Dim frm As New frmSelectSchool
            Dim schoolID As Integer = -1
            frm.ShowDialog()
            If frm.DialogResult = DialogResult.OK Then
                schoolID = frm.cbSchoolName.SelectedValue
            End If
            frm = Nothing
            If schoolID <> -1 Then
                'CHANGE SCHOOL & RELOAD PROGRAM
                Me.Cursor = Cursors.WaitCursor
                Dim sqlQuery1 As String
                Dim ds As String = DS_Public
                If GetPublicIP() = IP_Public Then
                    ds = DS_Local
                End If
                Dim ic As String = IC_Public_A
                Dim uid As String = UID_Public
                Dim psw As String = PSW_Public
                sqlQuery1 = "SELECT SchoolSettingsID, SchoolPublicIP, SchoolName, ServerUserName, DatabasePath, ServerPassword, DataSource, InitialCatalog, UserID, Password, RemoteDataSource " &
                "FROM tblSchoolSettings WHERE SchoolSettingsID=" & schoolID & ""
                Dim dbn As DataTable = RunSqlOnRemoteServer(sqlQuery1, ds, ic, uid, psw, 0)
                If dbn.Rows.Count > 0 Then
                    'get settings from settings table of remote SERVER------- 
                    DataSource = dbn.Rows(0)("DataSource")
                    InitialCatalog = dbn.Rows(0)("InitialCatalog")
                    UserID = dbn.Rows(0)("UserID")
                    Password = dbn.Rows(0)("Password")
                    My.Settings.DataSource = Encrypt(DataSource, "ENCRYPTION_KEY_PLACEHOLDER")
                    My.Settings.InitialCatalog = Encrypt(InitialCatalog, "ENCRYPTION_KEY_PLACEHOLDER")
                    My.Settings.UserID = Encrypt(UserID, "ENCRYPTION_KEY_PLACEHOLDER")
                    My.Settings.Password = Encrypt(Password, "ENCRYPTION_KEY_PLACEHOLDER")
                    My.Settings.RemoteDataSource = Encrypt(dbn.Rows(0)("RemoteDataSource"), "ENCRYPTION_KEY_PLACEHOLDER")

                    Dim DatabasePath As String = dbn.Rows(0)("DatabasePath")
                    Dim ServerPassword As String = dbn.Rows(0)("ServerPassword")
                    Dim ServerUserName As String = dbn.Rows(0)("ServerUserName")

                    My.Settings.ServerUserName = Encrypt(ServerUserName, "ENCRYPTION_KEY_PLACEHOLDER")
                    My.Settings.DatabasePath = Encrypt(DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER")
                    My.Settings.ServerPassword = Encrypt(ServerPassword, "ENCRYPTION_KEY_PLACEHOLDER")
                    My.Settings.local = False
                    My.Settings.Save()
                    System.Windows.Forms.MessageBox.Show("Η εφαρμογή θα επανεκκινήσει για να εφαρμοστούν οι αλλαγές.", "Επανεκκίνηση", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, False)
                    Process.Start("Melvirel.exe")
                    End
                End If
            End If
            Me.Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Doubles each single quote for use inside a quoted SQL literal, so O'Neil becomes O''Neil.
    ''' </summary>
    Private Function SqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function
End Class
