' Lets a user create or edit their own account record, with an empty My.Settings.xGUID meaning a
' new account and a non-empty one meaning edit mode. On load the form lists any special duties and
' wires every text box and combo box so that an edit sets is_Dirty. Focus and hover handlers put
' guidance text into lblInfo, and while the PMP box has focus a click on that label generates a
' fresh unique PMP. cmdOk_Click acts only when is_Dirty is set: it checks required fields,
' username uniqueness, password confirmation, the emails and the PMP, then builds one RegUser or
' UPDATE command, mirrors the change into tblUsers_ and runs the command through RunSqlAccessR.
' Password strength is re-rated into Label12 on every change.
Imports System.Text
Public Class frmPersonalSettings
    ''' <summary>
    ''' Set by SetIsDirty once any wired control changes. While it is False, cmdOk_Click skips all
    ''' validation and saving and just disposes the form.
    ''' </summary>
    Dim is_Dirty As Boolean = False
    ''' <summary>
    ''' Holds the full tblExtraDuties query result, refilled by LoadLabelWithSpDuties each time the
    ''' duty summary is rebuilt.
    ''' </summary>
    Dim tblExtraDuties_ As DataTable
    Private Sub llblSpecialDuties_MouseLeave(sender As Object, e As EventArgs) Handles llblSpecialDuties.MouseLeave
        ' Clears the hint set by the MouseMove handler so it does not stay after the pointer
        ' leaves the link.
        lblInfo.Text = ""
    End Sub

    Private Sub llblSpecialDuties_MouseMove(sender As Object, e As MouseEventArgs) Handles llblSpecialDuties.MouseMove
        ' Runs on every mouse movement over the link and rewrites the same hint each time, so the
        ' visible text does not change.
        lblInfo.Text = "Επιλέξτε καθήκοντα που σας έχου ανατεθεί από το σχολείο, όπως 'Υπεύθυνος Τμήματος', 'Υπεύθυνος Αναπληρώσεων'."
    End Sub

    Private Sub txtUserPMP_GotFocus(sender As Object, e As EventArgs) Handles txtUserPMP.GotFocus
        ' Attaches lblInfo_Click only while the PMP box has focus, so the hint's offer to generate
        ' a PMP works only then; txt_LostFocus detaches it again.
        AddHandler lblInfo.Click, AddressOf lblInfo_Click
        lblInfo.Text = "Πληκτρολογήστε το ΠΜΠ σας. Αν δεν έχετε ακόμα ΠΜΠ πατήστε εδώ για να δημιουργηθεί ένα για σας."
    End Sub

    Private Sub txtUserFirstName_GotFocus(sender As Object, e As EventArgs) Handles txtUserFirstName.GotFocus
        lblInfo.Text = "Πληκτρολογήστε το όνομα σας. Χρησιμοποιήστε τον πρώτο κεφαλαίο και τους υπόλοιπους μικρούς χαρακτήρες. Έτσι θα εμφανίζεται στο τυπωμένο melvirel."
    End Sub

    Private Sub txtUserLastName_GotFocus(sender As Object, e As EventArgs) Handles txtUserLastName.GotFocus
        lblInfo.Text = "Πληκτρολογήστε το επίθετο σας. Χρησιμοποιήστε τον πρώτο κεφαλαίο και τους υπόλοιπους μικρούς χαρακτήρες. Έτσι θα εμφανίζεται στο τυπωμένο melvirel."
    End Sub

    Private Sub txtUserName_GotFocus(sender As Object, e As EventArgs) Handles txtUserName.GotFocus
        lblInfo.Text = "Πληκτρολογήστε το όνομα χρήστη. Χρησιμοποιήστε μόνο αγγλικούς χαρακτήρες."
    End Sub

    Private Sub txtPassword_GotFocus(sender As Object, e As EventArgs) Handles txtPassword.GotFocus
        lblInfo.Text = "Πληκτρολογήστε τον κωδικό πρόσβασης." & vbNewLine &
                       "Ο κωδικός πρέπει να αποτελείται από τουλάχιστον 8 λατινικούς χαρακτήρες από τους οποίους τουλάχιστον 1 κεφαλαίος χαρακτήρας, 1 μικρός χαρακτήρας, 1 ειδικός χαρακτήρας και 1 αριθμός."
    End Sub

    Private Sub txtRePassword_GotFocus(sender As Object, e As EventArgs) Handles txtRePassword.GotFocus
        lblInfo.Text = "Πληκτρολογήστε ξανά τον κωδικό πρόσβασης για επιβεβαίωση."
    End Sub

    Private Sub txtTeMobile_GotFocus(sender As Object, e As EventArgs) Handles txtTeMobile.GotFocus
        lblInfo.Text = "Πληκτρολογήστε τον Αριθμό του κινητού σας τηλεφώνου. Στην περίπτωση που δεν έχετε ή δεν θέλετε να λαμβάνετε μηνύματα από το Σχολείο αφήστε το πεδίο κενό."
    End Sub

    Private Sub txtUserPassword_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPassword.KeyPress, txtUserName.KeyPress
        ' Backspace (code 8) is always let through so the user can still delete characters.
        If Not Asc(e.KeyChar) = 8 Then
            Dim NotAllowedTyping As String = "αβγδεζηθικλμνξοπρστυφχψωςάέήίόύώ'"""
            ' Lower-casing the key lets the single lower-case list also catch upper-case Greek
            ' letters. The list also bars both quote characters.
            If NotAllowedTyping.Contains(e.KeyChar.ToString.ToLower) Then
                'user is trying to enter Greek or ', handle as needed
                MsgBox("Έχετε πληκτρολογήσει τον μή επιτρεπτό χαρακτήρα: " & e.KeyChar & vbNewLine & "Παρακαλώ πληκτρολογήστε κάτι διαφορετικό.", vbCritical, "Μή επιτρεπτός χαρακτήρας")
                ' Replacing the character with ChrW(0) and marking the event handled stops the key
                ' from reaching the text box.
                e.KeyChar = ChrW(0)
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txt_LostFocus(sender As Object, e As EventArgs) Handles txtPassword.LostFocus, txtUserName.LostFocus, txtUserFirstName.LostFocus, txtUserLastName.LostFocus, txtUserPMP.LostFocus, txtRePassword.LostFocus
        ' Shared by several boxes. Removing a handler that was never added does nothing, so
        ' leaving a box other than the PMP box has no effect beyond clearing the hint.
        RemoveHandler lblInfo.Click, AddressOf lblInfo_Click
        lblInfo.Text = ""
    End Sub

    Private Function SqlEsc(ByVal value As String) As String
        ' Doubles single quotes so a value can sit inside a quoted SQL or DataTable.Select
        ' literal. For example, ab'c becomes ab''c.
        Return Replace(value, "'", "''")
    End Function

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' With no change recorded, the form just closes in the Else branch at the bottom and
        ' nothing is written.
        If is_Dirty Then
            Dim SqlCmdStr As String 'Sql Command string
            'check that all user form fields have been filled-in
            For Each ctrl As Control In Me.Controls
                If TypeOf ctrl Is TextBox Then
                    Dim ctrltxt As TextBox = DirectCast(ctrl, TextBox)
                    If ctrltxt.Text = "" And Not (ctrltxt.Name = "txtTeMobile" Or ctrltxt.Name = "txtuserEmail" Or ctrltxt.Name = "txtYPPANemail") Then
                        MsgBox("Όλα τα πεδία είναι υποχρεωτικά. Παρακαλώ συμπληρώστε όλα τα πεδία.", MsgBoxStyle.Critical + vbOKOnly, "Λείπουν δεδομένα")
                        ctrltxt.Focus()
                        Exit Sub
                    End If
                End If
                If TypeOf ctrl Is GroupBox Then
                    Dim grpbox As GroupBox = DirectCast(ctrl, GroupBox)
                    For Each groupCtrl As Control In grpbox.Controls
                        If TypeOf groupCtrl Is TextBox Then
                            Dim ctrltxt As TextBox = DirectCast(groupCtrl, TextBox)
                            If ctrltxt.Text = "" And Not (ctrltxt.Name = "txtTeMobile" Or ctrltxt.Name = "txtuserEmail" Or ctrltxt.Name = "txtYPPANemail") Then
                                MsgBox("Όλα τα πεδία είναι υποχρεωτικά. Παρακαλώ συμπληρώστε όλα τα πεδία.", MsgBoxStyle.Critical + vbOKOnly, "Λείπουν δεδομένα")
                                ctrltxt.Focus()
                                Exit Sub
                            End If
                        End If
                        If TypeOf groupCtrl Is ComboBox Then
                            Dim ctrlcmb As ComboBox = DirectCast(groupCtrl, ComboBox)
                            If ctrlcmb.Text = "" Then
                                MsgBox("Όλα τα πεδία είναι υποχρεωτικά. Παρακαλώ συμπληρώστε όλα τα πεδία.", MsgBoxStyle.Critical + vbOKOnly, "Λείπουν δεδομένα")
                                ctrlcmb.Focus()
                                Exit Sub
                            End If
                        End If
                    Next
                End If
            Next


            'Get User privilages from control
            Dim userPrivilages As Integer = CInt(cmbPosition.SelectedValue)

            'check if new username is in use by another user
            If My.Settings.xGUID = "" Then
                ' With no stored xGUID the account is new, so every user is fetched and the
                ' in-memory filter below finds any name clash. Otherwise the query already
                ' excludes the current user's own row.
                SqlCmdStr = "EXECUTE SelectAllUsers;"
            Else
                SqlCmdStr = "SELECT * FROM tblUsers WHERE (((UserName)='" & SqlEsc(txtUserName.Text) & "') AND ((xGUID)<>'" & My.Settings.xGUID & "'));"
            End If
            Dim tblExistingUsers As DataTable
            tblExistingUsers = RunSqlAccessR(SqlCmdStr)
            Dim NewUsers As DataTable = Nothing
            Dim eRow1() As DataRow
            Try
                ' CopyToDataTable throws when the match array is empty, and the empty Catch then
                ' leaves NewUsers as Nothing. So Nothing means the name is free, and a table means
                ' it is taken.
                eRow1 = tblExistingUsers.Select("UserName='" & SqlEsc(txtUserName.Text) & "'")
                NewUsers = eRow1.CopyToDataTable
            Catch ss As Exception
            End Try

            If Not IsNothing(NewUsers) Then
                MsgBox("Το όνομα χρήστη που έχετε επιλέξει χρησιμοποιείται ήδη. Παρακαλώ επιλέξτε κάτι διαφορετικό.", vbOKOnly + vbCritical, "Λάθος όνομα χρήστη")
                Exit Sub
            End If
            'check if new username is in use by a student user

            If My.Settings.xGUID = "" Then
                ' Both branches yield a StudentUserName column, so the same in-memory filter
                ' checks the name against student accounts.
                SqlCmdStr = "EXECUTE SelectAllStudentUsers;"
            Else
                SqlCmdStr = "Select StudentUserName FROM tblStudentUsers;"
            End If
            tblExistingUsers = RunSqlAccessR(SqlCmdStr)
            ' Reset so that a result left over from the staff check cannot be read as a student
            ' match.
            eRow1 = Nothing
            NewUsers = Nothing
            Try
                eRow1 = tblExistingUsers.Select("StudentUserName='" & SqlEsc(txtUserName.Text) & "'")
                NewUsers = eRow1.CopyToDataTable
            Catch ss As Exception
            End Try

            If Not IsNothing(NewUsers) Then
                MsgBox("Το όνομα χρήστη που έχετε επιλέξει χρησιμοποιείται ήδη. Παρακαλώ επιλέξτε κάτι διαφορετικό.", vbOKOnly + vbCritical, "Λάθος όνομα χρήστη")
                Exit Sub
            End If

            'check that the password and reType password fields are the same
            If Not txtPassword.Text = txtRePassword.Text Then
                MsgBox("Ο κωδικός πρόσβασης που έχετε πληκρολογήσει δεν συμφωνεί με την επιβεβαίωση. Παρακαλώ διορθώστε.", vbOKOnly + vbCritical, "Λάθος Κωδικός Πρόσβασης")
                Exit Sub
            End If

            ' Emails are trimmed and stripped of both quote kinds before validation. The cleaned
            ' text is written back into the boxes and is what gets saved, so the saved values
            ' carry no quotes even though they enter the SQL without SqlEsc.
            txtuserEmail.Text = txtuserEmail.Text.Trim()
            txtuserEmail.Text = txtuserEmail.Text.Replace("'", "")
            txtuserEmail.Text = txtuserEmail.Text.Replace("""", "")
            ' An empty email is allowed; only a non-empty one has to pass IsValidEmail.
            If txtuserEmail.Text <> "" Then
                Dim isValidUserEmail As Boolean = IsValidEmail(txtuserEmail.Text)
                If Not isValidUserEmail Then
                    MsgBox("Το email που πληκτρολογήσατε φαίνεται να μην είναι σωστό. Παρακαλώ διορθώστε.", vbOKOnly + vbCritical, "Λάθος email")
                    Exit Sub
                End If
            End If

            txtYPPANemail.Text = txtYPPANemail.Text.Trim()
            txtYPPANemail.Text = txtYPPANemail.Text.Replace("'", "")
            txtYPPANemail.Text = txtYPPANemail.Text.Replace("""", "")
            If txtYPPANemail.Text <> "" Then
                Dim isValidYpanEmail As Boolean = IsValidEmail(txtYPPANemail.Text)
                If Not isValidYpanEmail Then
                    MsgBox("Το email που πληκτρολογήσατε φαίνεται να μην είναι σωστό. Παρακαλώ διορθώστε.", vbOKOnly + vbCritical, "Λάθος email")
                    Exit Sub
                End If
            End If

            ' Stays empty for a new account. In edit mode it receives the PMP currently stored for
            ' this user, which is the one value allowed to stay unchanged.
            Dim existingUserUserPMP As String = ""
            If My.Settings.xGUID = "" Then
                SqlCmdStr = "EXECUTE SelectAllUsers;"
            Else
                ' The first row is taken as this user's record, so a row for the stored xGUID must
                ' exist.
                SqlCmdStr = "SELECT userPMP FROM tblUsers WHERE xGUID='" & My.Settings.xGUID & "';"
                tblExistingUsers = RunSqlAccessR(SqlCmdStr)
                existingUserUserPMP = CStr(tblExistingUsers.Rows(0)("userPMP"))
                ' The Teachers lookup excludes the user's current PMP, so keeping one's own PMP
                ' never counts as a clash.
                SqlCmdStr = "SELECT * FROM Teachers WHERE ((PMP='" & SqlEsc(txtUserPMP.Text) & "')  AND (PMP<>'" & SqlEsc(existingUserUserPMP) & "'));"
            End If

            tblExistingUsers = RunSqlAccessR(SqlCmdStr)

            Dim NewUserUserPMP As New DataTable
            NewUserUserPMP = Nothing

            Try
                ' As above, an empty match, or any exception raised by the filter, leaves
                ' NewUserUserPMP as Nothing.
                Dim eRow As DataRow() = tblExistingUsers.Select("userPMP='" & txtUserPMP.Text & "'")
                NewUserUserPMP = eRow.CopyToDataTable
            Catch ss As Exception
            End Try


            ' Three cases. No matching row plus a changed PMP opens frmSelectTeacher to settle the
            ' PMP. A matching row plus a changed PMP is rejected as taken. An unchanged PMP passes
            ' straight through. For a new account existingUserUserPMP is empty and the
            ' required-field check has made txtUserPMP non-empty, so only the first two cases can
            ' occur.
            If IsNothing(NewUserUserPMP) And Not txtUserPMP.Text = existingUserUserPMP Then 'check that PMP number is unique, if not then generate an unique one


                ' The dialog is seeded with the typed PMP, and its edited PMP is copied back into
                ' this form before the dialog is disposed.
                Dim NewPMP As frmSelectTeacher = My.Forms.frmSelectTeacher
                With NewPMP
                    .LoadcmbSelectTeacher()
                    .txtUserPMP.Text = txtUserPMP.Text
                    .ShowDialog()
                    txtUserPMP.Text = .txtUserPMP.Text
                    Dim iscancel As Boolean = False
                    ' The dialog's cancel button Tag is read as a Boolean; True abandons the save
                    ' with nothing written.
                    iscancel = CBool(.cmdCancel.Tag)
                    .Dispose()
                    If iscancel Then Exit Sub
                End With


            ElseIf Not txtUserPMP.Text = existingUserUserPMP Then
                MsgBox("Το ΠΜΠ που έχετε πληκτρολογήσει χρησιμοποιείται από άλλο καθηγητή. Πληκτρολογήστε διαφορετικό ΠΜΠ ή επικοινωνήστε με το διαχειριστή του προγράμματος", vbOKOnly + vbCritical, "Λάθος ΠΜΠ")
                Exit Sub
            End If


            If My.Settings.xGUID <> "" Then
                ' In edit mode the UPDATE leaves userPrivilages untouched, so cmbPosition's value
                ' is not used here. Ver is set to 2 in both branches. The password goes through
                ' Encrypt with itself as the second argument.
                SqlCmdStr = "UPDATE tblUsers SET UserName = '" & SqlEsc(txtUserName.Text) & "', userFirstName = '" & SqlEsc(txtUserFirstName.Text) & "', userLastName = '" & SqlEsc(txtUserLastName.Text) & "', userPMP = '" & SqlEsc(txtUserPMP.Text) & "', UserSpecialty = '" & SqlEsc(Me.cmbUserSpecialty.Text) & "', userPassword = '" & SqlEsc(Encrypt(txtPassword.Text, txtPassword.Text)) & "', Ver = 2, TeMobile = '" & SqlEsc(txtTeMobile.Text) & "', userEmail = '" & txtuserEmail.Text & "', YPPANemail = '" & txtYPPANemail.Text & "'  WHERE (((xGUID)='" & My.Settings.xGUID & "'));"


                ' Mirrors the same values into the in-memory tblUsers_ rows that carry this xGUID,
                ' so the cached table matches what the UPDATE writes.
                Dim drx As String = "xGUID='" & My.Settings.xGUID & "'"
                For Each dr1 As DataRow In tblUsers_.Select(drx)
                    dr1("UserName") = txtUserName.Text
                    dr1("userFirstName") = txtUserFirstName.Text
                    dr1("userLastName") = txtUserLastName.Text
                    dr1("userPMP") = txtUserPMP.Text
                    dr1("UserSpecialty") = cmbUserSpecialty.Text
                    dr1("userPassword") = Encrypt(txtPassword.Text, txtPassword.Text)
                    dr1("Ver") = 2
                    dr1("TeMobile") = txtTeMobile.Text
                    dr1("userEmail") = txtuserEmail.Text
                    dr1("YPPANemail") = txtYPPANemail.Text
                Next

            Else
                ' New account: RegUser receives the values as N'' Unicode literals in a fixed
                ' order, which must match the procedure's parameter list. Privileges come from
                ' cmbPosition.
                SqlCmdStr = "EXECUTE RegUser N'" & SqlEsc(txtUserName.Text) & "', N'" & SqlEsc(txtUserFirstName.Text) & "', N'" & SqlEsc(txtUserLastName.Text) & "', N'" & SqlEsc(txtUserPMP.Text) & "', N'" & SqlEsc(cmbUserSpecialty.Text) & "', N'" & SqlEsc(Encrypt(txtPassword.Text, txtPassword.Text)) & "', N'" & userPrivilages & "', N'2', N'" & SqlEsc(txtTeMobile.Text) & "', N'" & txtuserEmail.Text & "', N'" & txtYPPANemail.Text & "'"


                ' tblUsers_ may not be loaded. When it is, the new cached row is added with
                ' userApproved 0, and no xGUID is set on it here.
                If Not IsNothing(tblUsers_) Then
                        Dim row1 As DataRow = tblUsers_.NewRow()

                        row1("UserName") = txtUserName.Text
                        row1("userFirstName") = Me.txtUserFirstName.Text
                        row1("userLastName") = Me.txtUserLastName.Text
                        row1("userPMP") = Me.txtUserPMP.Text
                        row1("UserSpecialty") = Me.cmbUserSpecialty.Text
                        row1("userPassword") = Encrypt(txtPassword.Text, txtPassword.Text)
                        row1("userPrivilages") = userPrivilages
                        row1("userApproved") = 0
                        row1("Ver") = 2
                        row1("TeMobile") = txtTeMobile.Text
                        row1("userEmail") = txtuserEmail.Text
                        row1("YPPANemail") = txtYPPANemail.Text
                        tblUsers_.Rows.Add(row1)
                End If
            End If

            ' Runs the UPDATE or RegUser command last, after the cached table has already been
            ' changed; the success message follows directly.
            RunSqlAccessR(SqlCmdStr)
            MsgBox("Οι αλλαγές έχουν αποθηκευτεί με επιτυχία.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Αποθήκευση επιτυχής")
            ' Disposing closes the form, and every completed save ends here.
            Me.Dispose()


        Else
            Me.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Returns True only if pwd meets every minimum, with each character class counted by regex
    ''' matches. With the defaults, abc123 fails because it has 0 capitals against numUpper 1, while
    ''' Abc123 passes. Special characters are optional unless numSpecial is raised.
    ''' </summary>
    Function ValidatePassword(ByVal pwd As String,
         Optional ByVal minLength As Integer = 6,
         Optional ByVal numUpper As Integer = 1,
         Optional ByVal numLower As Integer = 1,
         Optional ByVal numNumbers As Integer = 1,
         Optional ByVal numSpecial As Integer = 0) As Boolean

        Dim upper As New RegularExpressions.Regex("[A-Z]")
        Dim lower As New RegularExpressions.Regex("[a-z]")
        Dim number As New RegularExpressions.Regex("[0-9]")
        ' Anything outside ASCII letters and digits counts as special, including Greek letters and
        ' spaces.
        Dim special As New RegularExpressions.Regex("[^a-zA-Z0-9]")

        ' Check min length.
        If Len(pwd) < minLength Then Return False
        ' check upper
        If upper.Matches(pwd).Count < numUpper Then Return False
        ' check lower
        If lower.Matches(pwd).Count < numLower Then Return False
        ' check numbers
        If number.Matches(pwd).Count < numNumbers Then Return False
        ' check special
        If special.Matches(pwd).Count < numSpecial Then Return False

        ' Passed all tests.
        Return True
    End Function

    Private Sub frmPersonalSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FilltblUserSpecialty()

        If My.Settings.xGUID <> "" Then
            Dim SqlCmdStr As String
            ' The duties link is enabled only when the stored user's PMP matches a non-empty PMP
            ' in Teachers. Otherwise its Enabled state is not changed here.
            SqlCmdStr = "SELECT * FROM Teachers WHERE PMP IN (SELECT userPMP FROM tblUsers WHERE xGUID='" & My.Settings.xGUID & "') AND PMP<>''"
            Dim tblExistingPMP As DataTable
            tblExistingPMP = RunSqlAccessR(SqlCmdStr)
            If tblExistingPMP.Rows.Count > 0 Then
                Me.llblSpecialDuties.Enabled = True
            End If
            ' Duties are listed in edit mode even when the link stays disabled.
            LoadLabelWithSpDuties()
        Else
            ' A new account cannot declare duties, so the box shows an explanatory note and is
            ' disabled.
            Me.llblSpecialDuties.Enabled = False
            Me.txtSpecialDuties.Text = "Για να να ορίσετε καθήκοντα πρέπει πρώτα να εγκριθείτε ως" & vbNewLine &
                "χρήστης του προγράμματος από το διαχειριστή." & vbNewLine &
                "Ορίστε τα καθήκοντα που σας έχουν ανατεθεί αργότερα."
            Me.txtSpecialDuties.Enabled = False
        End If

        ' Dirty tracking is wired last, so text written during Load, such as the duties summary,
        ' does not mark the form dirty. Later rebuilds after the duties dialog do mark it.
        AddDirtyEvent(Me)
    End Sub

    Private Sub FilltblUserSpecialty()
        Dim SqlCmdStr As String
        SqlCmdStr = "EXECUTE FilltblUserSpecialty"
        Dim tblFilltblUserSpecialty As DataTable
        tblFilltblUserSpecialty = RunSqlAccessR(SqlCmdStr)
    End Sub

    Private Sub LoadLabelWithSpDuties()
        Dim SqlCmdStr As String
        SqlCmdStr = "SELECT * FROM tblExtraDuties;"
        tblExtraDuties_ = RunSqlAccessR(SqlCmdStr)

        ' Keeps only the duties whose dtTeacherName equals the shared TeacherName value, and
        ' projects the type, class and approval columns.
        Dim DutiesForTeacher = From Duties In tblExtraDuties_
                               Where Duties("dtTeacherName") = TeacherName
                               Select dtType = Duties("dtType"), dtClass = Duties("dtClass"), dtApproved = Duties("dtApproved")

        If DutiesForTeacher.Count > 0 Then
            ' Starts True and is ANDed with each duty's dtApproved. A DBNull approval counts as
            ' not approved, so one pending duty flags the whole list.
            Dim Approved As Boolean = True
            Me.txtSpecialDuties.Text = ""
            For Each Duty In DutiesForTeacher
                With Me.txtSpecialDuties
                    ' Each duty is appended as its SpDt text, a space, the class, and a trailing
                    ' comma and space.
                    .Text += SpDt(Duty.dtType) & " " & Duty.dtClass & ", "
                    If Not IsDBNull(Duty.dtApproved) Then
                        Approved = Approved And Duty.dtApproved
                    Else
                        Approved = False
                    End If
                End With
            Next
            ' Drops the final comma and space, so "A 1, B 2, " becomes "A 1, B 2". The Count check
            ' above guarantees at least one entry, so the text is at least two characters long.
            Me.txtSpecialDuties.Text = Strings.Left(txtSpecialDuties.Text, Me.txtSpecialDuties.Text.Length - 2)
            If Not Approved Then
                Me.txtSpecialDuties.Text += vbNewLine & "*Δεν έχουν εγκριθεί ένα ή περισσότερα από τα καθήκοντα" & vbNewLine & "που έχετε δηλώσει."
            End If
        End If
    End Sub

    Private Sub AddDirtyEvent(ctrl As Control)
        ' Recurses into every child container, so boxes inside group boxes and panels at any depth
        ' get wired.
        For Each c As Control In ctrl.Controls
            If TypeOf c Is TextBox Then
                Dim cbox1 As TextBox = DirectCast(c, TextBox)
                AddHandler cbox1.TextChanged, AddressOf SetIsDirty
            End If

            If TypeOf c Is ComboBox Then
                Dim cbox1 As ComboBox = DirectCast(c, ComboBox)
                ' Combo boxes mark the form dirty on a selection change; text typed into a combo
                ' box alone does not.
                AddHandler cbox1.SelectedIndexChanged, AddressOf SetIsDirty
            End If

            If c.Controls.Count > 0 Then
                AddDirtyEvent(c)
            End If
        Next c
    End Sub

    Private Sub SetIsDirty(sender As Object, e As EventArgs)
        is_Dirty = True
        ' Adds the (*) marker to the title once. Later changes find it already present and leave
        ' the title alone.
        If Strings.Right(Me.Text, 3) <> "(*)" Then
            Me.Text += "(*)"
        End If
    End Sub

    Private Sub lblInfo_Click(sender As Object, e As EventArgs)

        Dim isDone As Boolean = False


        ' Keeps generating a new GUID as the PMP until no teacher row uses it. Each attempt writes
        ' the candidate into txtUserPMP, which also raises TextChanged and marks the form dirty.
        Do Until isDone

            txtUserPMP.Text = Guid.NewGuid.ToString()

            Dim SqlCmdStr As String
            Dim existingUserPMP As String = ""
            If My.Settings.xGUID = "" Then
                SqlCmdStr = "SELECT * FROM Teachers WHERE PMP='" & txtUserPMP.Text & "';"
            Else
                ' In edit mode the user's current PMP is excluded from the lookup, as in
                ' cmdOk_Click.
                SqlCmdStr = "SELECT userPMP FROM tblUsers WHERE xGUID='" & My.Settings.xGUID & "';"
                Dim tblExistingUsers As DataTable
                tblExistingUsers = RunSqlAccessR(SqlCmdStr)
                existingUserPMP = CStr(tblExistingUsers.Rows(0)("userPMP"))
                SqlCmdStr = "SELECT * FROM Teachers WHERE ((PMP='" & txtUserPMP.Text & "')  AND (PMP<>'" & SqlEsc(existingUserPMP) & "'));"
            End If

            Dim tblExistingPMP As DataTable
            tblExistingPMP = RunSqlAccessR(SqlCmdStr)
            ' A candidate equal to the user's existing PMP is also rejected, so the loop only ends
            ' on a PMP different from the current one.
            If tblExistingPMP.Rows.Count = 0 And Not txtUserPMP.Text = existingUserPMP Then
                isDone = True
            End If
        Loop

    End Sub

    Private Sub llblSpecialDuties_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblSpecialDuties.LinkClicked
        ' Duties are opened for the shared TeacherName. After the modal dialog closes, the summary
        ' is rebuilt from a fresh query, so added or removed duties show at once.
        Dim frm As New frmAddSpecialDuties(TeacherName)
        frm.ShowDialog()
        frm = Nothing
        LoadLabelWithSpDuties()
    End Sub

    Private Sub txtuserEmail_LostFocus(sender As Object, e As EventArgs) Handles txtuserEmail.LostFocus
        If txtUserName.Text = "" And txtuserEmail.Text.IndexOf("@") <> -1 Then
            txtUserName.Text = Mid(txtuserEmail.Text, 1, txtuserEmail.Text.IndexOf("@"))
        End If

    End Sub

    Private Sub txtPassword_TextChanged(sender As Object, e As EventArgs) Handles txtPassword.TextChanged
        ' Re-rated on every password change. Edits to the name, username or PMP boxes do not
        ' re-rate until the password changes again.
        Dim passwordLevel As String = CheckPasswordStrength(txtPassword.Text, txtUserFirstName.Text, txtUserLastName.Text, txtUserName.Text, txtUserPMP.Text)
        Label12.Text = passwordLevel
    End Sub


    Function CheckPasswordStrength(password As String, UserFirstName As String, UserLastName As String, UserName As String, UserPMP As String) As String
        ' initial strength value
        Dim strength As Integer = 0
        ' One point each for a length of at least 8, a lower-case letter, a capital, a digit and a
        ' special character, for a maximum of 5.
        If password.Length >= 8 Then strength += 1 ' min 8 characters
        If RegularExpressions.Regex.IsMatch(password, "[a-z]") Then strength += 1 ' lower case
        If RegularExpressions.Regex.IsMatch(password, "[A-Z]") Then strength += 1 ' upper case
        If RegularExpressions.Regex.IsMatch(password, "\d") Then strength += 1 ' numeric
        If RegularExpressions.Regex.IsMatch(password, "[^a-zA-Z0-9]") Then strength += 1 ' special characters
        ' If the password contains the first name, last name, username or PMP (case-sensitive),
        ' the score resets to 0 whatever else it has. Empty fields are skipped because every
        ' string contains the empty string.
        If (UserFirstName <> "" AndAlso password.Contains(UserFirstName)) OrElse
            (UserLastName <> "" AndAlso password.Contains(UserLastName)) OrElse
            (UserName <> "" AndAlso password.Contains(UserName)) OrElse
            (UserPMP <> "" AndAlso password.Contains(UserPMP)) Then _
            strength = 0

        ' set strength level
        If strength = 5 Then
            ' Besides returning the label text, the function colours Label12 directly. Example:
            ' Abcdefg1! has 9 characters plus lower, upper, digit and special, so it scores 5 and
            ' turns green. abcdefgh scores 2 (length and lower) and turns orange.
            Label12.BackColor = Drawing.Color.Green
            Return "Πολύ δυνατός"
        ElseIf strength = 4 Then
            Label12.BackColor = Drawing.Color.Blue
            Return "Δυνατός"
        ElseIf strength = 3 Then
            Label12.BackColor = Drawing.Color.Yellow
            Return "Μέτρια δύναμη"
        ElseIf strength = 2 Then
            Label12.BackColor = Drawing.Color.Orange
            Return "Αδύναμος"
        End If
        ' Scores 0 and 1 fall through to red.
        Label12.BackColor = Drawing.Color.Red
        Return "Πολύ αδύναμος"
    End Function

End Class
