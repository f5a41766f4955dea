' Recomputes the SMS composer's character count, remaining characters, parts per message, SMS
' total and cost from the message text, the selected provider and the chosen recipients, and keeps
' recipient totals and provider balances current. CalculateSMSTotals writes lblChars,
' lblCharsLeft, lblSMSperMessage, lblTotalSMS and lblCost in that order, and each later value is
' read back from an earlier label's text, so the labels act as shared state. Recipient changes
' write lblSingleRecepients, which is then multiplied by the parts per message. Background workers
' fetch provider balances, and their completion handlers hide the progress bar and restore the
' cursor.
Imports System.Web
Imports System.Data.SqlClient

Partial Public Class frmSMS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Provider limits are matched by comparing cbSMSPROVIDER.Text with SMS_Providers entries 0 to
    ''' 5; if none matches, lblCharsLeft and the extra count keep their previous values.
    ''' </summary>
    Private Sub CalculateSMSTotals()
        ' Each carriage return splits off one more piece, so Length - 1 is the number of line
        ' breaks, which is subtracted below so that the CR of a CRLF pair is not counted.
        Dim txtSMSSubStrings As String() = Split(txtSMS.Text, vbCr)
        Dim substringCharactersCounter As Integer = 0

        ' Each occurrence adds one to the counter on top of its own character, so it counts twice
        ' in total.
        Dim specialCharactersFilter As String = "^{}\[~]|€" 'These symbols count as 2 characters in SMSs
        Dim arr As Char() = txtSMS.Text.ToCharArray
        For Each c As Char In arr
            If specialCharactersFilter.Contains(c) Then
                substringCharactersCounter = substringCharactersCounter + 1
            End If
        Next c

        ' For SMS_Providers(0), 55 is added to the count, which shows in lblChars and reduces the
        ' usable text from 612 to 557 characters.
        If cbSMSPROVIDER.Text = SMS_Providers(0) Then
            'ΓΤΡΙΝ
            substringCharactersCounter = substringCharactersCounter + 55
        ElseIf cbSMSPROVIDER.Text = SMS_Providers(1) Then
            ' MICROSMS
            substringCharactersCounter = substringCharactersCounter + 0
        ElseIf cbSMSPROVIDER.Text = SMS_Providers(2) Then
            ' easysmscy
            substringCharactersCounter = substringCharactersCounter + 0
        ElseIf cbSMSPROVIDER.Text = SMS_Providers(3) Then
            ' gtdigital
            substringCharactersCounter = substringCharactersCounter + 0
        ElseIf cbSMSPROVIDER.Text = SMS_Providers(4) Then
            ' WebSMS
            substringCharactersCounter = substringCharactersCounter + 0
        ElseIf cbSMSPROVIDER.Text = SMS_Providers(5) Then
            ' sendmesms
            substringCharactersCounter = substringCharactersCounter + 0
        End If

        ' Worked example: text "Hi€" CRLF "OK" has TextLength 7, one special character and two
        ' pieces, so 7 + 1 - 1 = 7, and each line break counts as one character.
        lblChars.Text = txtSMS.TextLength + substringCharactersCounter - (txtSMSSubStrings.Length - 1)

        ' The limit depends on the provider: 612 for entries 0, 2 and 3, 436 for entries 1 and 5,
        ' and 459 for entry 4; a negative result starts the trimming loop below.
        If cbSMSPROVIDER.Text = SMS_Providers(0) Then
            ' ΓΤΡΙΝ
            lblCharsLeft.Text = 612 - (txtSMS.TextLength + substringCharactersCounter - (txtSMSSubStrings.Length - 1))
        ElseIf cbSMSPROVIDER.Text = SMS_Providers(1) Then
            ' microsms
            lblCharsLeft.Text = 436 - (txtSMS.TextLength + substringCharactersCounter - (txtSMSSubStrings.Length - 1))
        ElseIf cbSMSPROVIDER.Text = SMS_Providers(2) Then
            ' easysmscy
            lblCharsLeft.Text = 612 - (txtSMS.TextLength + substringCharactersCounter - (txtSMSSubStrings.Length - 1))
        ElseIf cbSMSPROVIDER.Text = SMS_Providers(3) Then
            ' gtdigital
            lblCharsLeft.Text = 612 - (txtSMS.TextLength + substringCharactersCounter - (txtSMSSubStrings.Length - 1))
        ElseIf cbSMSPROVIDER.Text = SMS_Providers(4) Then
            ' WebSMS
            lblCharsLeft.Text = 459 - (txtSMS.TextLength + substringCharactersCounter - (txtSMSSubStrings.Length - 1))
        ElseIf cbSMSPROVIDER.Text = SMS_Providers(5) Then
            ' sendmesms
            lblCharsLeft.Text = 436 - (txtSMS.TextLength + substringCharactersCounter - (txtSMSSubStrings.Length - 1))
        End If

        'Με UTF-8 όταν μιλάμε για SMS είναι 70 χαρακτήρες το 1 το μήνυμα 67 το το κάθε κομμάτι
        'Με GSM πάνε από τους 160 έως 153 για το κάθε κομμάτι. Ή από τους 70 έως 67 με unicode μήνυμα.
        If cbSMSPROVIDER.Text = SMS_Providers(1) Then
            ' microsms ΕΛΕΓΜΕΝΟ
            Dim NoOfChars = Int(lblChars.Text)
            ' Entries 1 and 5 use part boundaries at 160, 290 and 450 characters. A count above
            ' 450 matches no branch and leaves the previous part count, but the 436 limit trims
            ' the text before that can happen.
            If NoOfChars <= 160 Then
                lblSMSperMessage.Text = 1
            ElseIf NoOfChars >= 161 AndAlso NoOfChars <= 290 Then
                lblSMSperMessage.Text = 2
            ElseIf NoOfChars >= 291 AndAlso NoOfChars <= 450 Then
                lblSMSperMessage.Text = 3
            End If
        ElseIf cbSMSPROVIDER.Text = SMS_Providers(5) Then
            ' sendmesms ΕΛΕΓΜΕΝΟ
            Dim NoOfChars = Int(lblChars.Text)
            If NoOfChars <= 160 Then
                lblSMSperMessage.Text = 1
            ElseIf NoOfChars >= 161 AndAlso NoOfChars <= 290 Then
                lblSMSperMessage.Text = 2
            ElseIf NoOfChars >= 291 AndAlso NoOfChars <= 450 Then
                lblSMSperMessage.Text = 3
            End If
        Else
            ' others
            Dim NoOfChars = Int(lblChars.Text)
            ' Other providers use 153 characters per part after the first 160: 160, 306, 459 and
            ' 612 mark the ends of parts 1 to 4, so 200 characters give 2 parts.
            If NoOfChars <= 160 Then
                lblSMSperMessage.Text = 1
            ElseIf NoOfChars >= 161 AndAlso NoOfChars <= 306 Then
                lblSMSperMessage.Text = 2
            ElseIf NoOfChars >= 307 AndAlso NoOfChars <= 459 Then
                lblSMSperMessage.Text = 3
            ElseIf NoOfChars >= 460 AndAlso NoOfChars <= 612 Then
                lblSMSperMessage.Text = 4
            End If
        End If

        ' Val turns a blank or non-numeric label into 0, so with no contact phones selected the
        ' SMS total is 0. Example: 3 single recipients times 2 parts gives 6.
        lblTotalSMS.Text = Val(lblSingleRecepients.Text) * Val(lblSMSperMessage.Text)
        'Calculate if over limit
        If Int(lblCharsLeft.Text) < 0 Then
            'Entered text is over limit?
            RemoveHandler txtSMS.TextChanged, AddressOf TxtSMS_TextChanged
            ' The handler is detached first because each assignment to txtSMS.Text would raise
            ' TextChanged and re-enter this method. The loop also stops when the text is empty, so
            ' it cannot trim past zero.
            While Int(lblCharsLeft.Text) < 0 And txtSMS.Text.Length > 0
                'Remove last char until equal or less than maximum
                txtSMS.Text = Strings.Left(txtSMS.Text, txtSMS.Text.Length - 1)
                ' The pieces and the special-character count are rebuilt from the trimmed text on
                ' every pass, because removing a break or a special character changes the count by
                ' more than one.
                txtSMSSubStrings = Split(txtSMS.Text, vbCr)

                'Let's recount the SMS characters again.
                substringCharactersCounter = 0
                For Each c As Char In txtSMS.Text.ToCharArray
                    If specialCharactersFilter.Contains(c) Then
                        substringCharactersCounter = substringCharactersCounter + 1
                    End If
                Next c
                ' Same per-provider adjustment as above; it must match the earlier block, or the
                ' trimmed length will differ from what the user saw before trimming.
                If cbSMSPROVIDER.Text = SMS_Providers(0) Then
                    ' ΓΤΡΙΝ
                    substringCharactersCounter = substringCharactersCounter + 55
                ElseIf cbSMSPROVIDER.Text = SMS_Providers(1) Then
                    ' microsms
                    substringCharactersCounter = substringCharactersCounter + 0
                ElseIf cbSMSPROVIDER.Text = SMS_Providers(2) Then
                    ' easysmscy
                    substringCharactersCounter = substringCharactersCounter + 0
                ElseIf cbSMSPROVIDER.Text = SMS_Providers(3) Then
                    ' gtdigital
                    substringCharactersCounter = substringCharactersCounter + 0
                ElseIf cbSMSPROVIDER.Text = SMS_Providers(4) Then
                    ' WebSMS
                    substringCharactersCounter = substringCharactersCounter + 0
                ElseIf cbSMSPROVIDER.Text = SMS_Providers(5) Then
                    ' sendmesms
                    substringCharactersCounter = substringCharactersCounter + 0
                End If

                lblChars.Text = txtSMS.TextLength + substringCharactersCounter - (txtSMSSubStrings.Length - 1)

                ' The remaining count is recomputed on every pass because it is the loop's exit
                ' condition.
                If cbSMSPROVIDER.Text = SMS_Providers(0) Then
                    'gtrin
                    lblCharsLeft.Text = 612 - (txtSMS.TextLength + substringCharactersCounter - (txtSMSSubStrings.Length - 1))
                ElseIf cbSMSPROVIDER.Text = SMS_Providers(1) Then
                    ' microsms
                    lblCharsLeft.Text = 436 - (txtSMS.TextLength + substringCharactersCounter - (txtSMSSubStrings.Length - 1))
                ElseIf cbSMSPROVIDER.Text = SMS_Providers(2) Then
                    'easysmscy
                    lblCharsLeft.Text = 612 - (txtSMS.TextLength + substringCharactersCounter - (txtSMSSubStrings.Length - 1))
                ElseIf cbSMSPROVIDER.Text = SMS_Providers(3) Then
                    ' gtdigital
                    lblCharsLeft.Text = 612 - (txtSMS.TextLength + substringCharactersCounter - (txtSMSSubStrings.Length - 1))
                ElseIf cbSMSPROVIDER.Text = SMS_Providers(4) Then
                    ' WebSMS
                    lblCharsLeft.Text = 459 - (txtSMS.TextLength + substringCharactersCounter - (txtSMSSubStrings.Length - 1))
                ElseIf cbSMSPROVIDER.Text = SMS_Providers(5) Then
                    ' sendmesms
                    lblCharsLeft.Text = 436 - (txtSMS.TextLength + substringCharactersCounter - (txtSMSSubStrings.Length - 1))
                End If

                'Let's recalculate the number of SMSs needed and total cost.
                'Με UTF-8 όταν μιλάμε για SMS είναι 70 χαρακτήρες το 1 το μήνυμα 67 το το κάθε κομμάτι
                'Με GSM πάνε από τους 160 έως 153 για το κάθε κομμάτι. Ή από τους 70 έως 67 με unicode μήνυμα.
                If cbSMSPROVIDER.Text = SMS_Providers(1) Then
                    ' microsms ΕΛΕΓΜΕΝΟ
                    Dim NoOfChars = Int(lblChars.Text)
                    ' The part counts are recomputed inside the loop so that lblTotalSMS matches
                    ' the trimmed text when the loop ends.
                    If NoOfChars <= 160 Then
                        lblSMSperMessage.Text = 1
                    ElseIf NoOfChars >= 161 AndAlso NoOfChars <= 290 Then
                        lblSMSperMessage.Text = 2
                    ElseIf NoOfChars >= 291 AndAlso NoOfChars <= 450 Then
                        lblSMSperMessage.Text = 3
                    End If
                ElseIf cbSMSPROVIDER.Text = SMS_Providers(5) Then
                    ' sendmesms ΕΛΕΓΜΕΝΟ
                    Dim NoOfChars = Int(lblChars.Text)
                    If NoOfChars <= 160 Then
                        lblSMSperMessage.Text = 1
                    ElseIf NoOfChars >= 161 AndAlso NoOfChars <= 290 Then
                        lblSMSperMessage.Text = 2
                    ElseIf NoOfChars >= 291 AndAlso NoOfChars <= 450 Then
                        lblSMSperMessage.Text = 3
                    End If
                Else
                    ' others
                    Dim NoOfChars = Int(lblChars.Text)
                    If NoOfChars <= 160 Then
                        lblSMSperMessage.Text = 1
                    ElseIf NoOfChars >= 161 AndAlso NoOfChars <= 306 Then
                        lblSMSperMessage.Text = 2
                    ElseIf NoOfChars >= 307 AndAlso NoOfChars <= 459 Then
                        lblSMSperMessage.Text = 3
                    ElseIf NoOfChars >= 460 AndAlso NoOfChars <= 612 Then
                        lblSMSperMessage.Text = 4
                    End If
                End If

                lblTotalSMS.Text = Val(lblSingleRecepients.Text) * Val(lblSMSperMessage.Text)

            End While
            ' The handler is reattached only after trimming is done, so later keystrokes
            ' recalculate again.
            AddHandler txtSMS.TextChanged, AddressOf TxtSMS_TextChanged
            'Place the cursor to the end of the edit field
            txtSMS.SelectionStart = txtSMS.Text.Length + 1
            ' The warning appears once per over-limit edit, after the text has already been cut
            ' back to fit.
            MsgBox("Έχετε φτάσει στο μέγιστο αριθμό χαρακτήρων. Δεν μπορείτε να πληκτρολογήσετε άλλους χαρακτήρες.", MsgBoxStyle.Information, "Μέγιστος Αριθμός Χαρακτήρων")
        End If

        ' The cost label text is multiplied by lblTotalSMS through implicit string-to-number
        ' conversion, so a non-numeric cost label throws at this point.
        If cbSMSPROVIDER.Text = SMS_Providers(0) Then
            ' gtrin
            lblCost.Text = lblCytaCost.Text * lblTotalSMS.Text
        ElseIf cbSMSPROVIDER.Text = SMS_Providers(1) Then
            ' microsms
            lblCost.Text = lblMicroSMSCost.Text * lblTotalSMS.Text
        ElseIf cbSMSPROVIDER.Text = SMS_Providers(2) Then
            ' easysmscy
            lblCost.Text = lbleasysmscostpersms.Text * lblTotalSMS.Text
        ElseIf cbSMSPROVIDER.Text = SMS_Providers(3) Then
            ' gtdigital
            lblCost.Text = lblgtdigitalCost.Text * lblTotalSMS.Text
        ElseIf cbSMSPROVIDER.Text = SMS_Providers(4) Then
            ' WebSMS
            lblCost.Text = lblWebSMSCost.Text * lblTotalSMS.Text
        ElseIf cbSMSPROVIDER.Text = SMS_Providers(5) Then
            ' sendmesms
            lblCost.Text = lblsendmesmsCost.Text * lblTotalSMS.Text
        End If

    End Sub

    Private Sub TxtExtraNumbers_TextChanged(sender As Object, e As EventArgs) Handles txtExtraNumbers.TextChanged
        ' Only the recipient labels are updated here; lblSingleRecepients counts only checked
        ' contacts' phones, so extra numbers do not change lblTotalSMS.
        CalculateTotalAndSingleRecepients()
    End Sub

    Private Sub CalculateTotalAndSingleRecepients()
        ' Worked example: "99123456;991" splits into 2 entries; the last one has 3 characters, so
        ' it is treated as unfinished and only 1 is added to the checked contacts.
        Dim MobilesGiven = Split(txtExtraNumbers.Text, ";")
        Dim IncorrectMobilesCount As Integer = 0
        ' Only the last entry is checked, because that is the one still being typed. An empty last
        ' entry, as after a trailing ";", is not subtracted and still counts as one entry.
        If MobilesGiven(MobilesGiven.Length - 1).Length < 8 And MobilesGiven(MobilesGiven.Length - 1).Length > 0 Then
            IncorrectMobilesCount = 1
        End If
        'Υπολογισμός Σύνολου Παραληπτών
        lblTotalRecepients.Text = GetCheckedChildNodes(tvContacts.Nodes).Count + If(txtExtraNumbers.Text <> "", Split(txtExtraNumbers.Text, ";").Length, 0) - IncorrectMobilesCount
        ' This counts the phone numbers under the checked contact nodes, not the nodes themselves,
        ' so a contact with two phones adds two.
        lblSingleRecepients.Text = GetCheckedChildNodesTelephones(GetCheckedChildNodes(tvContacts.Nodes)).Count
    End Sub

    Private Sub WebBrowser1_DocumentTitleChanged(sender As Object, e As EventArgs) Handles WebBrowser1.DocumentTitleChanged
        Me.Cursor = Cursors.WaitCursor

        ' For any other page, the handler is detached before navigating, so the title change
        ' caused by this navigation does not run it again; it redirects at most once.
        If WebBrowser1.Url.ToString <> "https://www.cyta.com.cy/id/c20?ReturnUrl=/mycyta" Then
            RemoveHandler WebBrowser1.DocumentTitleChanged, AddressOf WebBrowser1_DocumentTitleChanged
            WebBrowser1.Navigate("https://www.cyta.com.cy/mycyta")
        End If

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted

    End Sub

    Private Sub BwRefreshMicrosatCredits_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwRefreshMicrosatCredits.DoWork
        ' Runs on a worker thread; the fetched balance goes straight to the update method rather
        ' than through the worker's Result.
        UpdatelblMicroSatCredits(GetCreditsFromMicroSMS())
    End Sub

    Private Sub BwRefreshMicrosatCredits_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwRefreshMicrosatCredits.RunWorkerCompleted
        ' RunWorkerCompleted runs back on the UI thread, so the progress bar and cursor can be
        ' changed here directly.
        ProgressBar2.Visible = False
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub bwRefreshsendmesmsCredits_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwRefreshsendmesmsCredits.DoWork
        ' Same pattern as the other balance workers: fetch on the worker thread, then hand the
        ' value to its update method.
        UpdatelblsendmesmsCredits(GetCreditsFromsendmesms())
    End Sub

    Private Sub bwRefreshsendmesmsCredits_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwRefreshsendmesmsCredits.RunWorkerCompleted
        ' Hides this provider's own progress bar, which is separate from those of the other
        ' workers.
        ProgressBar6.Visible = False
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Gbeasysmscy_VisibleChanged(sender As Object, e As EventArgs) Handles gbeasysmscy.VisibleChanged
        ' Work is done only when the group box becomes visible, not when it is hidden.
        If gbeasysmscy.Visible = True Then
            ' A placeholder shows in the balance label until the refresh writes the real value.
            lbleasysmsbalance.Text = "Υπολογίζεται"
            RefresheasysmscyCredits()

            ' Single quotes in the provider name are doubled so that the name stays inside the SQL
            ' string literal.
            Dim sqlSMSInfoSelect As String = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled, siteUserName, sitePassword, smsSender, Cost FROM tblSMS WHERE smsProviderName='" & Replace(cbSMSPROVIDER.Text, "'", "''") & "'"
            Dim dtSMSInfo As DataTable
            dtSMSInfo = RunSqlAccessR(sqlSMSInfoSelect, -10, 0)
            ' The column is read as "cost" while the SELECT names it Cost; DataRow lookup by name
            ' ignores case, so it resolves. A null cost leaves the label unchanged.
            If dtSMSInfo.Rows.Count > 0 AndAlso Not IsDBNull(dtSMSInfo.Rows(0).Item("cost")) Then
                ' Setting this label raises Lbleasysmscostpersms_TextChanged, which recomputes the
                ' totals with the new price.
                lbleasysmscostpersms.Text = dtSMSInfo.Rows(0).Item("cost")
            End If
        End If
    End Sub

    Private Sub BwRefresheasysmscyCBalance_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwRefresheasysmscyCBalance.DoWork
        ' The balance is fetched on the worker thread and passed to the label update method.
        Updatelbleasysmsbalance(GetCreditsFromeasysmscySMS())
    End Sub

    Private Sub BwRefresheasysmscyCBalance_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwRefresheasysmscyCBalance.RunWorkerCompleted
        ' Ends the balance refresh by hiding its progress bar and restoring the cursor.
        ProgressBar3.Visible = False
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Lbleasysmscostpersms_TextChanged(sender As Object, e As EventArgs) Handles lbleasysmscostpersms.TextChanged
        ' Cost depends on this label, so a new per-SMS price must refresh every total.
        CalculateSMSTotals()
    End Sub

    Private Sub txtAMs_TextChanged(sender As Object, e As EventArgs) Handles txtAMs.TextChanged
        Dim Node As TreeNode
        For Each Node In tvContacts.Nodes
            ' Every top-level node except the one with this exact text is unchecked before
            ' matching, so earlier selections made through this box do not pile up.
            If Node.Text <> "Μόνιμοι Παραλήπτες" Then
                Node.Checked = False
            End If
        Next
        ' Matching runs only after all unchecking is done, so a node selected here cannot be
        ' cleared by the first loop.
        For Each Node In tvContacts.Nodes
            SelectNodesBasedOnAM(Node)
        Next
        ' The tree's click handler is called with Nothing for both arguments, so it must not use
        ' sender or e.
        Call TvContacts_Click(Nothing, Nothing)
    End Sub

End Class
