' Decides whether the offence identified by OffenceID may be reopened for editing, and if so
' clears its saved state. A user whose tblUsers row has privilege 0 and whose UserPrivilages() is
' at most 3 only confirms a prompt. Everyone else must enter the password of each involved teacher
' that the Settings flags do not exempt. Each result is folded into the single log flag, so one
' failed or missing account blocks the change. If log stays True, the sender decides between
' reopening the whole offence and reopening the punishment rows of the selected students. In both
' cases the user must agree before any existing Absence_Delay assignment is deleted, and the form
' closes when the change succeeds.
Imports System.Net.Mail
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.Win32

Partial Public Class Frmoffense
    ''' <summary>
    ''' sender is read only for its name. Any sender other than cmdPun_EnableEditing reopens the
    ''' whole offence, while cmdPun_EnableEditing reopens only the punishment part.
    ''' </summary>
    Private Sub EnableEditing(sender As Object)
        ' log starts True and is only ever narrowed with And or set False, so it ends True only
        ' when every check that ran passed.
        Dim log As Boolean = True

        ' Single quotes in the GUID are doubled so the value can sit inside the quoted literal.
        ' Rows(0) is read without a count check, so the GUID must match a user row.
        Dim strSQL As String = "SELECT userPrivilages FROM tblUsers WHERE xGUID='" & Replace(My.Settings.xGUID, "'", "''") & "'"
        Dim dt As DataTable = RunSqlAccessR(strSQL)
        Dim frmView As New frmViewEditOffences(-1)

        ' The password-free path needs both conditions: a stored privilege of 0 for this
        ' installation's user and a current UserPrivilages() value of 3 or less.
        If dt.Rows(0).Item("userPrivilages") = 0 And UserPrivilages() <= 3 Then
            If MsgBox("Ως διαχειριστής μπορείτε να ενεργοποιήσετε την επεξεργασία της καταγγελίας χωρίς να χρειάζεται ο κωδικός του κάθε εμπλεκόμενου (Υπεύθυνοι Β.Δ., Υπεύθυνοι Καθηγητές, Υπεύθυνοι Σ.Ε.Α.)" & vbCrLf & "Σίγουρα θέλετε να προχωρήσετε με την ενεργοποίηση της επεξεργασίας;", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Ενεργοποίηση Επεξεργασίας") = MsgBoxResult.Yes Then
                log = True
            Else
                MsgBox("Η ενεργοποίηση της επεξεργασίας έχει ακυρωθεί.", MsgBoxStyle.Information, "Ακύρωση Ενεργοποίησης Επεξεργασίας")
                log = False
            End If
        Else
            If MsgBox("Για να ενεργοποιηθεί η επεξεργασία χρειάζονται ο κωδικός των εμπλεκομένων ανάλογα με τις ρυθμίσεις του σχολείου σας (Υπεύθυνοι Β.Δ., Υπεύθυνοι Καθηγητές, Υπεύθυνοι Σ.Ε.Α.)" & vbCrLf & "Σίγουρα θέλετε να προχωρήσετε με την ενεργοποίηση της επεξεργασίας;", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Ενεργοποίηση Επεξεργασίας") = MsgBoxResult.Yes Then
                'Check is there at least 1 student
                strSQL = "SELECT ofStudentID FROM tblOffences_Students WHERE of_st_OffenceID=" & OffenceID & ";"
                ' The student IDs of the offence are collected first. With no rows, studentIds
                ' stays Nothing, the whole verification block is skipped and log keeps its True
                ' value.
                dt = RunSqlAccessR(strSQL)
                Dim studentIds() As String = Nothing
                Dim i As Integer = 0
                For Each student As DataRow In dt.Rows
                    ' The array grows by one slot per row, so three student rows fill indexes 0 to
                    ' 2.
                    ReDim Preserve studentIds(i)
                    studentIds(i) = student("ofStudentID")
                    i += 1
                Next
                If studentIds IsNot Nothing AndAlso studentIds.Length > 0 Then 'There is at least 1 student
                    'Visible Class Loop
                    Dim classes = (From Students In Students_ Where studentIds.Contains(Students.Item("StudentID")) Select Students.Item("Class")).Distinct().ToList()
                    ' Replaces the shared tblExtraDuties_ with a fresh copy that holds only
                    ' approved duties, which other code on the form also reads.
                    strSQL = "SELECT * FROM tblExtraDuties WHERE dtApproved=1;"
                    tblExtraDuties_ = RunSqlAccessR(strSQL)
                    ' Keeps only the duties whose dtClass is one of the classes of this offence's
                    ' students.
                    Dim im = From ExtraDuty In tblExtraDuties_ Where classes.Contains(ExtraDuty.Field(Of String)("dtClass")) Select dtClass = ExtraDuty.Item("dtClass"), dtTeacherName = ExtraDuty.Item("dtTeacherName"), dtType = ExtraDuty.Item("dtType")
                    ' The join keeps distinct teacher-and-type pairs. A teacher with the same duty
                    ' type in two of the classes appears once, but a teacher with two duty types
                    ' appears twice and may be asked twice.
                    Dim UniqueDuty = (From Students In Students_ Join Duty In im On Students.Item("Class") Equals Duty.dtClass Where studentIds.Contains(Students.Item("StudentID")) Order By Students.Item("Class"), Students.Item("LastName"), Students.Item("FirstName") Select Duty.dtTeacherName, Duty.dtType).Distinct

                    'Check Settings for teacher verification if needed
                    Dim ktSQL As String = "SELECT Off_KA_NN, Off_YT_NN, Off_YSEA_NN, Off_YBD_NN FROM Settings"
                    ' Reads the four exemption flags from the first Settings row. A null counts as
                    ' False, so the matching password is still required.
                    Dim ktDT As DataTable = RunSqlAccessR(ktSQL)
                    Dim OKA As Boolean = False
                    Dim OTE As Boolean = False
                    Dim OSEA As Boolean = False
                    Dim OBD As Boolean = False

                    If IsDBNull(ktDT.Rows(0).Item("Off_KA_NN")) = False Then
                        If ktDT.Rows(0).Item("Off_KA_NN") = True Then
                            OKA = True
                        End If
                    End If
                    If IsDBNull(ktDT.Rows(0).Item("Off_YT_NN")) = False Then
                        If ktDT.Rows(0).Item("Off_YT_NN") = True Then
                            OTE = True
                        End If
                    End If
                    If IsDBNull(ktDT.Rows(0).Item("Off_YSEA_NN")) = False Then
                        If ktDT.Rows(0).Item("Off_YSEA_NN") = True Then
                            OSEA = True
                        End If
                    End If
                    If IsDBNull(ktDT.Rows(0).Item("Off_YBD_NN")) = False Then
                        If ktDT.Rows(0).Item("Off_YBD_NN") = True Then
                            OBD = True
                        End If
                    End If
                    ' ENC holds the encrypted password typed for the current check, which is
                    ' compared directly with tblUsers.userPassword.
                    Dim ENC As String = True
                    ' With Off_KA_NN False or null, the teacher who filed the offence must confirm
                    ' with a password, unless that teacher is the current user.
                    If OKA = False Then
                        'Leader needs to verify
                        strSQL = "SELECT ofTeacherName FROM tblOffences WHERE OffenceID=" & OffenceID & ";"
                        dt = RunSqlAccessR(strSQL)
                        If dt.Rows(0).Item("ofTeacherName") <> TeacherName Then
                            'Not current user - Ask user
                            Dim uLogin As New frmConfirmUser(dt.Rows(0).Item("ofTeacherName"))
                            uLogin.lblTitle.Text = "Πληκτρολογήστε τον κωδικό του καθηγητή:"
                            ' Any result other than Yes sets ENC to an empty string before the
                            ' comparison.
                            If uLogin.ShowDialog() = Windows.Forms.DialogResult.Yes Then
                                ' Encrypt receives the typed password as both of its arguments,
                                ' and its result is what gets compared with userPassword.
                                ENC = Encrypt(uLogin.txtPassword.Text, uLogin.txtPassword.Text)
                            Else
                                ENC = ""
                            End If
                            uLogin = Nothing

                            ' The stored password is found in two steps: the teacher's FullName
                            ' gives a PMP in Teachers, and that PMP gives the approved tblUsers
                            ' row. If no approved row exists, log is set False.
                            strSQL = "SELECT PMP FROM Teachers WHERE FullName='" & Replace(dt.Rows(0).Item("ofTeacherName") & "", "'", "''") & "'"
                            dt = RunSqlAccessR(strSQL)
                            strSQL = "SELECT userPassword FROM tblUsers WHERE userPMP = '" & Replace(dt.Rows(0).Item("PMP") & "", "'", "''") & "' AND userApproved =" & 1
                            dt = RunSqlAccessR(strSQL)
                            If dt.Rows.Count > 0 Then
                                ' Using log And keeps any earlier failure, so a later correct
                                ' password cannot undo it.
                                log = log And dt.Rows(0).Item("userPassword") = ENC
                            Else
                                log = False
                            End If

                        End If

                    End If

                    ' SBOT collects every name in UniqueDuty, including the current user, so that
                    ' the special-teacher loop below does not ask these people again.
                    Dim SBOT(UniqueDuty.Count - 1) As String
                    i = 0
                    For Each Duty In UniqueDuty
                        SBOT(i) = Duty.dtTeacherName
                        i += 1
                        ' Duty holders other than the current user are asked for a password only
                        ' for types 2, 3 and 5, and each only when its Settings flag is off. Other
                        ' types pass without a password.
                        If Duty.dtTeacherName <> TeacherName Then
                            If ((Duty.dtType = 2 And OTE = False) Or (Duty.dtType = 3 And OBD = False) Or (Duty.dtType = 5 And OSEA = False)) Then 'Ask user
                                Dim uLogin As New frmConfirmUser(Duty.dtTeacherName)
                                uLogin.lblTitle.Text = "Πληκτρολογήστε τον κωδικό για το καθήκον: " & SpDt(Duty.dtType) & ":"
                                If uLogin.ShowDialog() = Windows.Forms.DialogResult.Yes Then
                                    ENC = Encrypt(uLogin.txtPassword.Text, uLogin.txtPassword.Text)
                                Else
                                    ENC = ""
                                End If
                                uLogin = Nothing

                                strSQL = "SELECT PMP FROM Teachers WHERE FullName='" & Replace(Duty.dtTeacherName & "", "'", "''") & "'"
                                dt = RunSqlAccessR(strSQL)
                                strSQL = "SELECT userPassword FROM tblUsers WHERE userPMP = '" & Replace(dt.Rows(0).Item("PMP") & "", "'", "''") & "' AND userApproved =" & 1
                                dt = RunSqlAccessR(strSQL)
                                If dt.Rows.Count > 0 Then
                                    log = log And dt.Rows(0).Item("userPassword") = ENC
                                Else
                                    log = False
                                End If
                            End If
                        End If

                    Next
                    'SPECIAL TEACHERS VERIFICATION:
                    strSQL = "SELECT ofPun_TeacherBD FROM tblOffences_Students WHERE of_st_OffenceID=" & OffenceID & ";"
                    ' Each student row may name a further teacher in ofPun_TeacherBD. The same
                    ' name on two student rows is asked twice, because SBOT is not extended here.
                    dt = RunSqlAccessR(strSQL)
                    Dim spTable As DataTable
                    For Each item In dt.Rows
                        If item.Item("ofPun_TeacherBD") <> "" Then 'There is a special teacher
                            If SBOT.Contains(item.Item("ofPun_TeacherBD")) = False And TeacherName <> item.Item("ofPun_TeacherBD") Then 'Ask user
                                ' Here the password comes from a plain InputBox, and a Cancel
                                ' still goes through Encrypt and the comparison.
                                ENC = InputBox("Πληκτρολογήστε τον κωδικό του καθηγητή: " & item.Item("ofPun_TeacherBD") & ":", "Εισαγωγή κωδικού")
                                ENC = Encrypt(ENC, ENC)
                                strSQL = "SELECT PMP FROM Teachers WHERE FullName='" & Replace(item.Item("ofPun_TeacherBD") & "", "'", "''") & "'"
                                spTable = RunSqlAccessR(strSQL)
                                strSQL = "SELECT userPassword FROM tblUsers WHERE userPMP = '" & Replace(spTable.Rows(0).Item("PMP") & "", "'", "''") & "' AND userApproved =" & 1
                                spTable = RunSqlAccessR(strSQL)
                                If spTable.Rows.Count > 0 Then
                                    log = log And spTable.Rows(0).Item("userPassword") = ENC
                                Else
                                    log = False
                                End If
                            End If
                        End If
                    Next
                    ' Only a message is shown on failure; with log False the editing block below
                    ' is skipped and the form stays open.
                    If log = False Then
                        MsgBox("Ένας ή περισσότεροι καθηγητές δεν έχουν ταυτοποιηθεί. Παρακαλώ δοκιμάστε ξανά. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με το διαχειριστή.", MsgBoxStyle.Critical, "Ακύρωση Ενεργοποίησης Επεξεργασίας")
                    End If
                End If
            Else
                MsgBox("Η ενεργοποίηση της επεξεργασίας έχει ακυρωθεί.", MsgBoxStyle.Information, "Ακύρωση Ενεργοποίησης Επεξεργασίας")
                log = False
            End If
        End If

        If log = True Then
            ' Any button other than cmdPun_EnableEditing reopens the whole offence.
            If sender.name <> cmdPun_EnableEditing.Name Then
                'Check if extra duty was assigned
                strSQL = "SELECT * FROM [Absence_Delay] WHERE [tblOffences_StudentsID] IN (SELECT [tblOffences_StudentsID] FROM [tblOffences_Students] WHERE of_st_OffenceID=" & OffenceID & ")"
                dt = RunSqlAccessR(strSQL)
                If dt.Rows.Count > 0 Then
                    If MessageBox.Show("Έχει ήδη εκχωρηθεί η αποβολή για τη συγκεκριμένη καταγγελία. Ενεργοποιώντας την επεξεργασία θα διαγραφεί η εκχώρηση." & vbCrLf & "Σίγουρα θέλετε να ενεργοποιήσετε την επεξεργασία;", _
                                       "Διαγραφή εκχώρησης αποβολής", MessageBoxButtons.YesNo,
                                        MessageBoxIcon.Information, MessageBoxDefaultButton.Button2,
                                        MessageBoxOptions.ServiceNotification, False) = Windows.Forms.DialogResult.No Then
                        MessageBox.Show("Η ενεργοποίηση της καταγγελίας ακυρώθηκε.", "Ακύρωση ενεργοποίησης επεξεργασίας", MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                        MessageBoxDefaultButton.Button2, MessageBoxOptions.ServiceNotification, False)
                        Me.Cursor = Cursors.Default
                        ' Leaving here keeps the offence unchanged and the form open.
                        Exit Sub
                    End If
                End If

                'Whole offence edit
                strSQL = "UPDATE tblOffences SET ofSavedTemp = " & 1 & " WHERE OffenceID = " & OffenceID & ";"
                RunSqlAccessR(strSQL)
                ' Every student row of the offence has its three viewed flags set back to 0 and
                ' ofPun_SavedTemp set to 1.
                strSQL = "UPDATE tblOffences_Students SET ofViewedByBD = " & 0 & ", ofViewedByTec = " & 0 & ", ofViewedBySEA = " & 0 & ", ofPun_SavedTemp =" & 1 & " WHERE of_st_OffenceID=" & OffenceID & ";"
                RunSqlAccessR(strSQL)

                'Delay delete
                strSQL = "DELETE FROM [Absence_Delay] WHERE [tblOffences_StudentsID] IN (SELECT [tblOffences_StudentsID] FROM [tblOffences_Students] WHERE of_st_OffenceID=" & OffenceID & ")"
                ' The delete uses the same subquery as the check above, so it removes exactly the
                ' rows the user was warned about.
                RunSqlAccessR(strSQL)

                MsgBox("Έχει ενεργοποιηθεί η επεξεργασία της καταγγελίας. Δικαίωμα επεξεργασίας έχει μόνο ο καθηγητής που έχει καταχωρήσει την καταγγελία.", MsgBoxStyle.Information, "Ενεργοποίηση Επεξεργασίας")
            Else
                '##Student comprehension
                Dim SelectedStudents As New List(Of Integer)
                ' Index 0 of cbPun_Students means all students, so every item in the list adds its
                ' StudentID.
                If cbPun_Students.SelectedIndex = 0 Then 'Select all
                    For Each obj As DataRowView In cbPun_Students.Items
                        SelectedStudents.Add(CInt(obj.Row("StudentID")))
                    Next
                Else
                    SelectedStudents.Add(cbPun_Students.SelectedValue)
                End If
                ' The IDs are joined into a comma list for the SQL IN clauses; for example, 12 and
                ' 15 give "12,15".
                Dim StudentIN As String = String.Join(",", SelectedStudents.ToArray())

                'Check if extra duty was assigned
                strSQL = "SELECT * FROM [Absence_Delay] WHERE [tblOffences_StudentsID] IN (SELECT [tblOffences_StudentsID] FROM [tblOffences_Students] WHERE of_st_OffenceID=" & OffenceID & ") AND StudentID IN (" & StudentIN & ")"
                ' This is the same check as above, narrowed by Absence_Delay.StudentID to the
                ' chosen students.
                dt = RunSqlAccessR(strSQL)
                If dt.Rows.Count > 0 Then
                    If MessageBox.Show("Έχει ήδη εκχωρηθεί η αποβολή για τη συγκεκριμένη καταγγελία. Ενεργοποιώντας την επεξεργασία θα διαγραφεί η εκχώρηση." & vbCrLf & "Σίγουρα θέλετε να ενεργοποιήσετε την επεξεργασία;", _
                                       "Διαγραφή εκχώρησης αποβολής", MessageBoxButtons.YesNo,
                                        MessageBoxIcon.Information, MessageBoxDefaultButton.Button2,
                                        MessageBoxOptions.ServiceNotification, False) = Windows.Forms.DialogResult.No Then
                        MessageBox.Show("Η ενεργοποίηση της καταγγελίας ακυρώθηκε.", "Ακύρωση ενεργοποίησης επεξεργασίας", MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                        MessageBoxDefaultButton.Button2, MessageBoxOptions.ServiceNotification, False)
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                End If

                ' Only ofPun_SavedTemp is set here. The viewed flags and the offence's ofSavedTemp
                ' stay as they were.
                strSQL = "UPDATE tblOffences_Students SET ofPun_SavedTemp =" & 1 & " WHERE of_st_OffenceID=" & OffenceID & " AND ofStudentID IN (" & StudentIN & ")"
                RunSqlAccessR(strSQL)

                'Delay delete
                strSQL = "DELETE FROM [Absence_Delay] WHERE [tblOffences_StudentsID] IN (SELECT [tblOffences_StudentsID] FROM [tblOffences_Students] WHERE of_st_OffenceID=" & OffenceID & ") AND StudentID IN (" & StudentIN & ")"
                RunSqlAccessR(strSQL)
                MsgBox("Έχει ενεργοποιηθεί η επεξεργασία της καταγγελίας. Δικαίωμα επεξεργασίας έχει μόνο ο υπεύθυνος Β.Δ.", MsgBoxStyle.Information, "Ενεργοποίηση Επεξεργασίας")
            End If

            ' The form closes only after the updates have been made, which happens only when log
            ' is still True.
            Me.Close() 'Close View offence
        End If

    End Sub
End Class
