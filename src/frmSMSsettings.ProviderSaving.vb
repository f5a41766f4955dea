' Saves the settings of the SMS provider chosen in the provider combo box into tblSMS, through one
' Click handler and two helpers that format values for SQL text. The handler picks a branch by
' matching the combo text against SMS_Providers, normalizes that provider's cost text and, for
' some providers, checks the sender length. It then either updates the row whose ID sits in that
' provider's ID label, or inserts a new row and puts the resulting ID into that label. When a
' branch's own default box is ticked, the branch clears the default flag on every other row. After
' the branch, the handler makes the current provider the default if no row is default. Passwords
' and secret keys go through Encrypt before being placed in the SQL, other typed text goes through
' SqlText, and costs go through SqlNumber.
Partial Public Class frmSMSsettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Doubles every single quote so the value can sit between the single quotes of a SQL string
    ''' literal; for example O'Neil becomes O''Neil, which the database reads back as O'Neil.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Val reads only the leading number, always treats a dot as the decimal point and gives 0 when
    ''' it finds no number. The invariant-culture ToString then writes a dot whatever the machine's
    ''' regional settings. For example "0.05" gives 0.05, "12abc" gives 12 and "" gives 0, while
    ''' "0,05" would give 0, which is why each branch turns commas into dots before calling this.
    ''' </summary>
    Private Shared Function SqlNumber(value As String) As String
        Return Val(value).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Only the provider whose name is selected in cbSMSPROVIDER is written; the other providers'
    ''' fields on the form are not saved by this click.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        ' The cursor is set back to the default at the end of the handler and before each early
        ' Exit Sub.
        Me.Cursor = Cursors.WaitCursor
        Dim sql As String
        ' iResult is handed to RunSqlAccessR on inserts, and its value afterwards is stored as the
        ' provider's ID; other calls pass -10 in its place and read nothing back.
        Dim iResult As Integer

        ' Branches are chosen by exact match of the combo text against SMS_Providers entries 0 to
        ' 5. Text that matches none of them skips every write but still reaches the default check
        ' and the success message below.
        Select Case cbSMSPROVIDER.Text
            ' Unlike the other branches, this one has no sender field: it stores a secret key plus
            ' a separate site user name and site password, and both secrets are passed through
            ' Encrypt.
            Case SMS_Providers(0)
                'Cyta
                'replace commas with dots
                txtCostPerSMS.Text = Replace(txtCostPerSMS.Text, ",", ".")
                ' Assigning 0 to Text stores "0", so an empty cost box is saved as zero and also
                ' shows 0 on the form afterwards.
                If txtCostPerSMS.Text = "" Then txtCostPerSMS.Text = 0

                ' The ID label is the only thing that records whether this provider already has a
                ' row: non-empty means update by that ID, empty means insert.
                If lblCytaProviderID.Text <> "" Then
                    'update existing record
                    sql = "UPDATE tblSMS SET smsUserName = '" & SqlText(txtCytaUserName.Text) & "', smsSecretKey = '" & Encrypt(txtCytaSecretKey.Text, "ENCRYPTION_KEY_PLACEHOLDER") & "', " & _
                    "smsProviderDefault = " & IIf(chkCytaSetAsDefault.Checked = True, 1, 0) & ", smsProviderEnabled = " & _
                    IIf(chkCytaActive.Checked = True, 1, 0) & ", siteUserName = '" & SqlText(txtCytaSiteUserName.Text) & "', sitePassword = '" & Encrypt(txtCytaSitePassword.Text, "ENCRYPTION_KEY_PLACEHOLDER") & "', " & _
                    "Cost = " & SqlNumber(txtCostPerSMS.Text) & " WHERE smsProviderID =" & lblCytaProviderID.Text & ";"
                    ' The WHERE clause places the label text unquoted as a numeric ID, so the
                    ' label must hold a plain number at this point.
                    RunSqlAccessR(sql, -10, 0)
                Else
                    'insert
                    sql = "INSERT INTO tblSMS (smsProviderName, smsUserName, smsSecretKey, smsProviderDefault, smsProviderEnabled, siteUserName, " & _
                    "sitePassword, Cost) VALUES ('" & SMS_Providers(0) & "', '" & SqlText(txtCytaUserName.Text) & "','" & Encrypt(txtCytaSecretKey.Text, "ENCRYPTION_KEY_PLACEHOLDER") & "', " & _
                     IIf(chkCytaSetAsDefault.Checked = True, 1, 0) & ", " & IIf(chkCytaActive.Checked = True, 1, 0) & _
                        ", '" & SqlText(txtCytaSiteUserName.Text) & "', '" & Encrypt(txtCytaSitePassword.Text, "ENCRYPTION_KEY_PLACEHOLDER") & "', " & SqlNumber(txtCostPerSMS.Text) & ");"
                    RunSqlAccessR(sql, iResult, 0)
                    ' Keeping the new ID in the label makes a second save from the same form
                    ' update this row instead of inserting another one.
                    lblCytaProviderID.Text = iResult
                End If
                ' This comes after the insert or update because a new row only has its ID in the
                ' label once the insert has run; the row itself keeps the default flag it was just
                ' saved with.
                If chkCytaSetAsDefault.Checked = True Then
                    'make sure no other provider is set as default
                    sql = "UPDATE tblSMS SET smsProviderDefault = 0 WHERE smsProviderID <>" & lblCytaProviderID.Text & ";"
                    RunSqlAccessR(sql, -10, 0)
                End If
            ' Same flow as the branch above, but the password is stored in smsPassword and a
            ' sender name in smsSender.
            Case SMS_Providers(1)
                'MicroSat
                'replace commas with dots
                txtCostPerSMSMicroSat.Text = Replace(txtCostPerSMSMicroSat.Text, ",", ".")
                If txtCostPerSMSMicroSat.Text = "" Then txtCostPerSMSMicroSat.Text = 0
                ' The sender name must be 3 to 11 characters long, so "AB" fails and "MYCOMPANY"
                ' passes. On failure two messages are shown and the handler leaves before any
                ' database write, although the cost box has already been rewritten.
                If txtMicroSMSsender.Text.Length < 3 Or txtMicroSMSsender.Text.Length > 11 Then
                    MsgBox("Το πεδίο Αποστολέας μηνύματος επιτρέπει 3-11 χαρακτήρες. Παρακαλώ διορθώστε.", MsgBoxStyle.Critical, "Σφάλμα")
                    MsgBox("Η αποθήκευση δεν πραματοποιήθηκε.", vbInformation, "Αποτυχία Αποθήκευσης")
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                If lblMicrosatProviderID.Text <> "" Then
                    'update existing record
                    sql = "UPDATE tblSMS SET smsUserName = '" & SqlText(txtMicroSatUserName.Text) & "', smsPassword = '" & Encrypt(txtMicroSatPassword.Text, "ENCRYPTION_KEY_PLACEHOLDER") & "', " & _
                    "smsProviderDefault = " & IIf(chkMicrosatSetAsDefault.Checked = True, 1, 0) & ", smsProviderEnabled = " & _
                    IIf(chkMicrosatActive.Checked = True, 1, 0) & ", smsSender = '" & SqlText(txtMicroSMSsender.Text) & "', cost= " & SqlNumber(txtCostPerSMSMicroSat.Text) & " WHERE smsProviderID =" & lblMicrosatProviderID.Text & ";"
                    RunSqlAccessR(sql, -10, 0)
                Else
                    'insert
                    sql = "INSERT INTO tblSMS (smsProviderName, smsUserName, smsPassword, smsProviderDefault, smsProviderEnabled, smsSender, cost) VALUES ('" & SMS_Providers(1) & "', '" & SqlText(txtMicroSatUserName.Text) & "','" & Encrypt(txtMicroSatPassword.Text, "ENCRYPTION_KEY_PLACEHOLDER") & "', " & _
                     IIf(chkMicrosatSetAsDefault.Checked = True, 1, 0) & ", " & IIf(chkMicrosatActive.Checked = True, 1, 0) & _
                        ", '" & SqlText(txtMicroSMSsender.Text) & "', " & SqlNumber(txtCostPerSMSMicroSat.Text) & ");"
                    RunSqlAccessR(sql, iResult, 0)
                    lblMicrosatProviderID.Text = iResult
                End If
                If chkMicrosatSetAsDefault.Checked = True Then
                    'make sure no other provider is set as default
                    sql = "UPDATE tblSMS SET smsProviderDefault = 0 WHERE smsProviderID <>" & lblMicrosatProviderID.Text & ";"
                    RunSqlAccessR(sql, -10, 0)
                End If
            ' This branch stores an email address as smsUserName and an originator as smsSender,
            ' and it checks no originator length, whereas the SMS_Providers(1), (3), (4) and (5)
            ' branches do.
            Case SMS_Providers(2)
                'EasySMS.CY
                'replace commas with dots
                txteasymsmcycostpersms.Text = Replace(txteasymsmcycostpersms.Text, ",", ".")
                If txteasymsmcycostpersms.Text = "" Then txteasymsmcycostpersms.Text = 0
                If lbleasysmscyProviderID.Text <> "" Then
                    'update existing record
                    sql = "UPDATE tblSMS SET smsUserName = '" & SqlText(txteasymsmcyEmail.Text) & "', smsPassword = '" & Encrypt(txteasymsmcyPassword.Text, "ENCRYPTION_KEY_PLACEHOLDER") & "', " & _
                    "smsProviderDefault = " & IIf(chkeasysmscySetAsDefault.Checked = True, 1, 0) & ", smsProviderEnabled = " & _
                    IIf(chkeasysmscyActive.Checked = True, 1, 0) & ", smsSender = '" & SqlText(txteasymsmcyOriginator.Text) & "', cost= " & SqlNumber(txteasymsmcycostpersms.Text) & " WHERE smsProviderID =" & lbleasysmscyProviderID.Text & ";"
                    RunSqlAccessR(sql, -10, 0)
                Else
                    'insert
                    sql = "INSERT INTO tblSMS (smsProviderName, smsUserName, smsPassword, smsProviderDefault, smsProviderEnabled, smsSender, cost) VALUES ('" & SMS_Providers(2) & "', '" & SqlText(txteasymsmcyEmail.Text) & "','" & Encrypt(txteasymsmcyPassword.Text, "ENCRYPTION_KEY_PLACEHOLDER") & "', " & _
                     IIf(chkeasysmscySetAsDefault.Checked = True, 1, 0) & ", " & IIf(chkeasysmscyActive.Checked = True, 1, 0) & _
                        ", '" & SqlText(txteasymsmcyOriginator.Text) & "', " & SqlNumber(txteasymsmcycostpersms.Text) & ");"
                    RunSqlAccessR(sql, iResult, 0)
                    lbleasysmscyProviderID.Text = iResult
                End If
                If chkeasysmscySetAsDefault.Checked = True Then
                    'make sure no other provider is set as default
                    sql = "UPDATE tblSMS SET smsProviderDefault = 0 WHERE smsProviderID <>" & lbleasysmscyProviderID.Text & ";"
                    RunSqlAccessR(sql, -10, 0)
                End If

            ' Same shape as the SMS_Providers(1) branch, including the 3 to 11 character sender
            ' check, with email, password and originator fields.
            Case SMS_Providers(3)
                'gtdigital
                'replace commas with dots
                txtgtdigitalcostpersms.Text = Replace(txtgtdigitalcostpersms.Text, ",", ".")
                If txtgtdigitalcostpersms.Text = "" Then txtgtdigitalcostpersms.Text = 0
                If txtgtdigitalOriginator.Text.Length < 3 Or txtgtdigitalOriginator.Text.Length > 11 Then
                    MsgBox("Το πεδίο Αποστολέας μηνύματος επιτρέπει 3-11 χαρακτήρες. Παρακαλώ διορθώστε.", MsgBoxStyle.Critical, "Σφάλμα")
                    MsgBox("Η αποθήκευση δεν πραματοποιήθηκε.", vbInformation, "Αποτυχία Αποθήκευσης")
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                If lblgtdigitalProviderID.Text <> "" Then
                    'update existing record
                    sql = "UPDATE tblSMS SET smsUserName = '" & SqlText(txtgtdigitalEmail.Text) & "', smsPassword = '" & Encrypt(txtgtdigitalPassword.Text, "ENCRYPTION_KEY_PLACEHOLDER") & "', " & _
                    "smsProviderDefault = " & IIf(chkgtdigitalSetAsDefault.Checked = True, 1, 0) & ", smsProviderEnabled = " & _
                    IIf(chkgtdigitalActive.Checked = True, 1, 0) & ", smsSender = '" & SqlText(txtgtdigitalOriginator.Text) & "', cost= " & SqlNumber(txtgtdigitalcostpersms.Text) & " WHERE smsProviderID =" & lblgtdigitalProviderID.Text & ";"
                    RunSqlAccessR(sql, -10, 0)
                Else
                    'insert
                    sql = "INSERT INTO tblSMS (smsProviderName, smsUserName, smsPassword, smsProviderDefault, smsProviderEnabled, smsSender, cost) VALUES ('" & SMS_Providers(3) & "', '" & SqlText(txtgtdigitalEmail.Text) & "','" & Encrypt(txtgtdigitalPassword.Text, "ENCRYPTION_KEY_PLACEHOLDER") & "', " & _
                     IIf(chkgtdigitalSetAsDefault.Checked = True, 1, 0) & ", " & IIf(chkgtdigitalActive.Checked = True, 1, 0) & _
                        ", '" & SqlText(txtgtdigitalOriginator.Text) & "', " & SqlNumber(txtgtdigitalcostpersms.Text) & ");"
                    RunSqlAccessR(sql, iResult, 0)
                    lblgtdigitalProviderID.Text = iResult
                End If
                If chkgtdigitalSetAsDefault.Checked = True Then
                    'make sure no other provider is set as default
                    sql = "UPDATE tblSMS SET smsProviderDefault = 0 WHERE smsProviderID <>" & lblgtdigitalProviderID.Text & ";"
                    RunSqlAccessR(sql, -10, 0)
                End If
            ' Same shape again, for SMS_Providers(4), with its own ID label and default box.
            Case SMS_Providers(4)
                'WebSMS
                'replace commas with dots
                txtWebSMScostpersms.Text = Replace(txtWebSMScostpersms.Text, ",", ".")
                If txtWebSMScostpersms.Text = "" Then txtWebSMScostpersms.Text = 0
                If txtWebSMSOriginator.Text.Length < 3 Or txtWebSMSOriginator.Text.Length > 11 Then
                    MsgBox("Το πεδίο Αποστολέας μηνύματος επιτρέπει 3-11 χαρακτήρες. Παρακαλώ διορθώστε.", MsgBoxStyle.Critical, "Σφάλμα")
                    MsgBox("Η αποθήκευση δεν πραματοποιήθηκε.", vbInformation, "Αποτυχία Αποθήκευσης")
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                If lblWebSMSProviderID.Text <> "" Then
                    'update existing record
                    sql = "UPDATE tblSMS SET smsUserName = '" & SqlText(txtWebSMSEmail.Text) & "', smsPassword = '" & Encrypt(txtWebSMSPassword.Text, "ENCRYPTION_KEY_PLACEHOLDER") & "', " & _
                    "smsProviderDefault = " & IIf(chkWebSMSSetAsDefault.Checked = True, 1, 0) & ", smsProviderEnabled = " & _
                    IIf(chkWebSMSActive.Checked = True, 1, 0) & ", smsSender = '" & SqlText(txtWebSMSOriginator.Text) & "', cost= " & SqlNumber(txtWebSMScostpersms.Text) & " WHERE smsProviderID =" & lblWebSMSProviderID.Text & ";"
                    RunSqlAccessR(sql, -10, 0)
                Else
                    'insert
                    sql = "INSERT INTO tblSMS (smsProviderName, smsUserName, smsPassword, smsProviderDefault, smsProviderEnabled, smsSender, cost) VALUES ('" & SMS_Providers(4) & "', '" & SqlText(txtWebSMSEmail.Text) & "','" & Encrypt(txtWebSMSPassword.Text, "ENCRYPTION_KEY_PLACEHOLDER") & "', " & _
                     IIf(chkWebSMSSetAsDefault.Checked = True, 1, 0) & ", " & IIf(chkWebSMSActive.Checked = True, 1, 0) & _
                        ", '" & SqlText(txtWebSMSOriginator.Text) & "', " & SqlNumber(txtWebSMScostpersms.Text) & ");"
                    RunSqlAccessR(sql, iResult, 0)
                    lblWebSMSProviderID.Text = iResult
                End If
                If chkWebSMSSetAsDefault.Checked = True Then
                    'make sure no other provider is set as default
                    sql = "UPDATE tblSMS SET smsProviderDefault = 0 WHERE smsProviderID <>" & lblWebSMSProviderID.Text & ";"
                    RunSqlAccessR(sql, -10, 0)
                End If
            ' Same shape for SMS_Providers(5), using a user name rather than an email.
            Case SMS_Providers(5)
                'Send Messages
                'replace commas with dots
                txtCostPerSMSsendmesms.Text = Replace(txtCostPerSMSsendmesms.Text, ",", ".")
                If txtCostPerSMSsendmesms.Text = "" Then txtCostPerSMSsendmesms.Text = 0
                If txtsendmesmssender.Text.Length < 3 Or txtsendmesmssender.Text.Length > 11 Then
                    MsgBox("Το πεδίο Αποστολέας μηνύματος επιτρέπει 3-11 χαρακτήρες. Παρακαλώ διορθώστε.", MsgBoxStyle.Critical, "Σφάλμα")
                    MsgBox("Η αποθήκευση δεν πραματοποιήθηκε.", vbInformation, "Αποτυχία Αποθήκευσης")
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                If lblsendmesmsProviderID.Text <> "" Then
                    'update existing record
                    sql = "UPDATE tblSMS SET smsUserName = '" & SqlText(txtsendmesmsUserName.Text) & "', smsPassword = '" & Encrypt(txtsendmesmsPassword.Text, "ENCRYPTION_KEY_PLACEHOLDER") & "', " & _
                    "smsProviderDefault = " & IIf(chksendmesmsSetAsDefault.Checked = True, 1, 0) & ", smsProviderEnabled = " & _
                    IIf(chksendmesmsActive.Checked = True, 1, 0) & ", smsSender = '" & SqlText(txtsendmesmssender.Text) & "', cost= " & SqlNumber(txtCostPerSMSsendmesms.Text) & " WHERE smsProviderID =" & lblsendmesmsProviderID.Text & ";"
                    RunSqlAccessR(sql, -10, 0)
                Else
                    'insert
                    sql = "INSERT INTO tblSMS (smsProviderName, smsUserName, smsPassword, smsProviderDefault, smsProviderEnabled, smsSender, cost) VALUES ('" & SMS_Providers(5) & "', '" & SqlText(txtsendmesmsUserName.Text) & "','" & Encrypt(txtsendmesmsPassword.Text, "ENCRYPTION_KEY_PLACEHOLDER") & "', " & _
                     IIf(chksendmesmsSetAsDefault.Checked = True, 1, 0) & ", " & IIf(chksendmesmsActive.Checked = True, 1, 0) & _
                        ", '" & SqlText(txtsendmesmssender.Text) & "', " & SqlNumber(txtCostPerSMSsendmesms.Text) & ");"
                    RunSqlAccessR(sql, iResult, 0)
                    lblsendmesmsProviderID.Text = iResult
                End If
                If chksendmesmsSetAsDefault.Checked = True Then
                    'make sure no other provider is set as default
                    sql = "UPDATE tblSMS SET smsProviderDefault = 0 WHERE smsProviderID <>" & lblsendmesmsProviderID.Text & ";"
                    RunSqlAccessR(sql, -10, 0)
                End If
        End Select
        ' This runs whichever branch was taken, so a default is restored even when the saved
        ' provider's default box was unticked and no other row held the flag. For example, if the
        ' provider that was the only default is saved with its box cleared, the update above sets
        ' its flag to 0, the count here is 0, and that provider is marked as the default again.
        sql = "SELECT count(*) AS NoOfDefaults FROM tblSMS WHERE smsProviderDefault=1"
        Dim df As DataTable = RunSqlAccessR(sql, -10, 0)

        If df.Rows.Count > 0 Then
            ' Item returns Object, so the comparison with 0 is a late-bound numeric check on the
            ' count.
            If df.Rows(0).Item("NoOfDefaults") = 0 Then

                MsgBox("Δεν έχετε ορίσει προεπιλεγμένο παροχέα. Θα οριστεί ο παροχέας " & cbSMSPROVIDER.Text & " ως ο προεπιλεγμένος παροχέας.", MsgBoxStyle.Information, "")
                ' The row is matched by provider name rather than by ID, so every row with that
                ' name gets the flag. The combo text matches the stored name because both the
                ' branch selection and the inserted smsProviderName come from SMS_Providers.
                sql = "UPDATE tblSMS SET smsProviderDefault = 1 WHERE smsProviderName ='" & SqlText(cbSMSPROVIDER.Text) & "';"
                RunSqlAccessR(sql, -10, 0)
            End If
        End If
        MsgBox("Οι αλλαγές αποθηκεύτηκαν με επιτυχία", vbInformation, "Αποθήκευση")
        ' Disabling Save and re-enabling the provider combo leaves the form ready for another
        ' provider to be picked.
        cmdSave.Enabled = False
        cbSMSPROVIDER.Enabled = True
        ' The combo's selection handler is called directly, with Nothing for both arguments, so it
        ' runs again after the save as if the selection had changed; it must therefore cope with a
        ' null sender and null event arguments.
        cbSMSPROVIDER_SelectedIndexChanged(Nothing, Nothing)
        Me.Cursor = Cursors.Default
    End Sub


End Class
