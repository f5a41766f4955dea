' Manages the SMS provider part of the settings form: unlocking one provider's inputs for editing,
' deleting a provider's rows and promoting a remaining provider to default, and driving a
' WebBrowser that logs in to the Cyta web-SMS page, copies its account settings into the form and
' posts edits back. The provider is chosen by comparing cbSMSPROVIDER.Text with
' SendSMS.SMS_Providers entries 0 to 5. The Cyta flow runs on browser events: the retrieve button
' creates a fresh browser and navigates, and each DocumentCompleted tries the login once (guarded
' by cytaLoginTried) and then reads the settings inputs. The save and check buttons act on
' whatever page is loaded at that moment. The enabled state of gbCytaSettings decides cmdSave for
' Cyta, so the local save becomes usable only once the web settings group is locked.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Melvirel.MyModule

Partial Public Class frmSMSsettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to False whenever a new browser is created and to True once the login button is clicked,
    ''' so later page loads skip refilling the credentials and only read the settings.
    ''' </summary>
    Private cytaLoginTried As Boolean

    Private Sub cmdEditProvider_Click(sender As Object, e As EventArgs) Handles cmdEditProvider.Click
        ' Locking the combo keeps the selection fixed while its inputs are editable, because the
        ' other handlers here pick the provider by cbSMSPROVIDER.Text.
        cbSMSPROVIDER.Enabled = False

        Select Case cbSMSPROVIDER.Text
            Case SendSMS.SMS_Providers(0) 'Cyta
                txtCytaUserName.Enabled = True
                txtCytaSiteUserName.Enabled = True
                txtCytaSecretKey.Enabled = True
                txtCytaSitePassword.Enabled = True
                chkCytaSetAsDefault.Enabled = True
                chkCytaActive.Enabled = True
                cmdRetreiveCytaSettings.Enabled = True
                txtCostPerSMS.Enabled = True
                ' For Cyta, cmdSave starts off; gbCytaSettings_EnabledChanged turns it on only
                ' when the Cyta settings group becomes disabled.
                cmdSave.Enabled = False
            Case SendSMS.SMS_Providers(1) 'MicroSat
                txtMicroSatUserName.Enabled = True
                txtMicroSatPassword.Enabled = True
                chkMicrosatSetAsDefault.Enabled = True
                chkMicrosatActive.Enabled = True
                txtMicroSMSsender.Enabled = True
                txtCostPerSMSMicroSat.Enabled = True
                cmdSave.Enabled = True

            Case SendSMS.SMS_Providers(2) 'easy-sms.com.cy
                txteasymsmcyEmail.Enabled = True
                txteasymsmcyPassword.Enabled = True
                chkeasysmscySetAsDefault.Enabled = True
                chkeasysmscyActive.Enabled = True
                txteasymsmcyOriginator.Enabled = True
                txteasymsmcycostpersms.Enabled = True
                cmdSave.Enabled = True
            Case SendSMS.SMS_Providers(3) 'gt-digital
                txtgtdigitalEmail.Enabled = True
                txtgtdigitalPassword.Enabled = True
                chkgtdigitalSetAsDefault.Enabled = True
                chkgtdigitalActive.Enabled = True
                txtgtdigitalOriginator.Enabled = True
                txtgtdigitalcostpersms.Enabled = True
                cmdSave.Enabled = True
            Case SendSMS.SMS_Providers(4) 'WebSMS
                txtWebSMSEmail.Enabled = True
                txtWebSMSPassword.Enabled = True
                chkWebSMSSetAsDefault.Enabled = True
                chkWebSMSActive.Enabled = True
                txtWebSMSOriginator.Enabled = True
                txtWebSMScostpersms.Enabled = True
                cmdSave.Enabled = True
            Case SendSMS.SMS_Providers(5) 'Sendmesms
                txtsendmesmsUserName.Enabled = True
                txtsendmesmsPassword.Enabled = True
                chksendmesmsSetAsDefault.Enabled = True
                chksendmesmsActive.Enabled = True
                txtsendmesmssender.Enabled = True
                txtCostPerSMSsendmesms.Enabled = True
                cmdSave.Enabled = True
        End Select
    End Sub

    Private Sub cmdDeleteProvider_Click(sender As Object, e As EventArgs) Handles cmdDeleteProvider.Click
        ' With no selection there is nothing to delete.
        If cbSMSPROVIDER.SelectedIndex = -1 Then Exit Sub

        ' Asks in Greek whether to delete the named provider; answering No only shows a
        ' cancellation message.
        If MsgBox("Σίγουρα θέλετε να διαγράψετε τον παροχέα:" & cbSMSPROVIDER.Text & ";", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Διαγραφή Παροχέα") = MsgBoxResult.Yes Then
            Dim strSQL As String
            Select Case cbSMSPROVIDER.Text
                Case SendSMS.SMS_Providers(0) 'Cyta
                    'Delete from tblSMS

                    strSQL = "DELETE FROM tblSMS WHERE smsProviderID=" & Val(lblCytaProviderID.Text)
                    ' Val turns the provider ID label into a number, so a blank or non-numeric
                    ' label yields 0 and the DELETE targets smsProviderID=0.
                    RunSqlAccessR(strSQL, -10, 0)
                Case SendSMS.SMS_Providers(1) 'MicroSat

                    'Delete from tblSMS
                    strSQL = "DELETE FROM tblSMS WHERE smsProviderID=" & Val(lblMicrosatProviderID.Text)
                    RunSqlAccessR(strSQL, -10, 0)
                Case SendSMS.SMS_Providers(2) 'easy-sms.com.cy

                    'Delete from tblSMS
                    strSQL = "DELETE FROM tblSMS WHERE smsProviderID=" & Val(lbleasysmscyProviderID.Text)
                    RunSqlAccessR(strSQL, -10, 0)
                Case SendSMS.SMS_Providers(3) 'gt-digital

                    'Delete from tblSMS
                    strSQL = "DELETE FROM tblSMS WHERE smsProviderID=" & Val(lblgtdigitalProviderID.Text)
                    RunSqlAccessR(strSQL, -10, 0)
                Case SendSMS.SMS_Providers(4) 'WebSMS
                    'Delete from tblSMS
                    strSQL = "DELETE FROM tblSMS WHERE smsProviderID=" & Val(lblWebSMSProviderID.Text)
                    RunSqlAccessR(strSQL, -10, 0)
                Case SendSMS.SMS_Providers(5) 'sendmesms
                    'Delete from tblSMS
                    strSQL = "DELETE FROM tblSMS WHERE smsProviderID=" & Val(lblsendmesmsProviderID.Text)
                    RunSqlAccessR(strSQL, -10, 0)
            End Select

            'remove entry from combobox
            cbSMSPROVIDER.Items.RemoveAt(cbSMSPROVIDER.SelectedIndex)
            'if there are any other items
            If cbSMSPROVIDER.Items.Count > 0 Then
                ' The first remaining provider becomes selected, and that is the one promoted
                ' below if no default is left.
                cbSMSPROVIDER.SelectedIndex = 0
                ' run a query to check if any provider is set as default
                strSQL = "SELECT count(*) AS NoOfDefaults FROM tblSMS WHERE smsProviderDefault=1"
                ' A COUNT query returns one row, so the Rows.Count check guards only against an
                ' empty result.
                Dim dtHasDefault As DataTable = RunSqlAccessR(strSQL, -10, 0)

                If dtHasDefault.Rows.Count > 0 Then
                    ' The count is 0 when the deleted provider was the only default; the user is
                    ' then told in Greek that the selected provider becomes the default.
                    If dtHasDefault.Rows(0).Item("NoOfDefaults") = 0 Then
                        'if no default exists
                        MsgBox("Δεν έχετε ορίσει προεπιλεγμένο παροχέα. Θα οριστεί ο παροχέας " & cbSMSPROVIDER.Text & " ως ο προεπιλεγμένος παροχέας.", MsgBoxStyle.Information, "")
                        'make it default
                        strSQL = "UPDATE tblSMS SET smsProviderDefault = 1 WHERE smsProviderName ='" & cbSMSPROVIDER.Text.Replace("'", "''") & "';"
                        ' Quotes in the name are doubled so the SQL literal stays intact, e.g. a'b
                        ' is sent as 'a''b'.
                        RunSqlAccessR(strSQL, -10, 0)
                    End If
                End If
            End If
            'delete was succesfull
            MsgBox("Η διαγραφή ολοκληρώθηκε με επιτυχία.", MsgBoxStyle.Information, "Διαγραφή Παροχέα")
        Else
            'cancel was chosen
            MsgBox("Η διαγραφή ακυρώθηκε.", MsgBoxStyle.Information, "Διαγραφή Παροχέα")
        End If
    End Sub

    Private Sub cmdRetreiveCytaSettings_Click(sender As Object, e As EventArgs) Handles cmdRetreiveCytaSettings.Click
        Cursor = Cursors.WaitCursor
        cmdRetreiveCytaSettings.Enabled = False

        ' Disposing and recreating gives each retrieval a fresh page and session; since
        ' WebBrowser1 has Handles clauses it is WithEvents, so the handlers attach to the new
        ' instance on assignment.
        If WebBrowser1 IsNot Nothing Then WebBrowser1.Dispose()
        WebBrowser1 = New WebBrowser
        ' Reset before Navigate so the first completed document of this browser performs the
        ' login.
        cytaLoginTried = False
        WebBrowser1.Navigate("https://www.cyta.com.cy/web-sms-api/en")

        ' Navigate returns before the page loads, so the cursor is restored at once;
        ' DocumentCompleted sets its own wait cursor.
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs for every completed document. GetElementById returns Nothing for an absent element, so
    ''' on a page without the login or settings inputs the exception ends that block silently and
    ''' the next load tries again.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        Cursor = Cursors.WaitCursor

        'Login
        Try
            ' If the login inputs are absent, the exception skips the flag assignment, so the
            ' login is retried on the next completed document.
            If Not cytaLoginTried Then
                WebBrowser1.Document.GetElementById("ctl00$cphContent$CytaMPUsername1$txtUserName").SetAttribute("value", txtCytaSiteUserName.Text)
                WebBrowser1.Document.GetElementById("ctl00$cphContent$CytaMPPassword1$txtPassword").SetAttribute("value", txtCytaSitePassword.Text)

                ' The click posts the form; the resulting DocumentCompleted finds the flag True
                ' and only reads settings.
                WebBrowser1.Document.GetElementById("ctl00$cphContent$btnLogin").InvokeMember("click")
                cytaLoginTried = True
            End If
        Catch ex As Exception
        End Try

        Try
            'Get Cyta account settings
            'Sms Sender
            txtSmsSender.Text = WebBrowser1.Document.GetElementById("ctl00$cphContent$txtSmsSender").GetAttribute("value")
            'Max Sms/Month
            txtMaxSms.Text = WebBrowser1.Document.GetElementById("ctl00$cphContent$txtMaxSms").GetAttribute("value")
            'Status
            rblStatus_0.Checked = (WebBrowser1.Document.GetElementById("ctl00_cphContent_rblStatus_0").GetAttribute("checked") = "True")
            ' A radio counts as checked only when the attribute text is exactly "True"; any other
            ' text, including empty, leaves it unchecked.
            rblStatus_1.Checked = (WebBrowser1.Document.GetElementById("ctl00_cphContent_rblStatus_1").GetAttribute("checked") = "True")

            'Secret Key
            txtCytaSecretKey.Text = WebBrowser1.Document.GetElementById("ctl00$cphContent$txtSecretKey").GetAttribute("value")
            'Do you agree with terms
            chkTerms.Checked = (WebBrowser1.Document.GetElementById("ctl00$cphContent$chkTerms").GetAttribute("checked") = "True")

            'Get Username fromDocText
            Dim docString As String = WebBrowser1.DocumentText
            Dim SearchedText As String
            ' StartPos holds the text that follows a marker, not a position; EndPos is the 1-based
            ' Mid start and is always 1.
            Dim StartPos As String
            Dim EndPos As Integer


            'METHOD 1) Strings between <username> </username>

            SearchedText = "&lt;username&gt;"
            ' IndexOf is 0-based and Mid is 1-based, hence +1. With
            ' "x&lt;username&gt;abc&lt;/username&gt;" the marker starts at index 1, so Mid starts
            ' at 1+16+1=18 and StartPos holds the rest of the text, from "abc" onward.
            StartPos = Mid(docString, docString.IndexOf(SearchedText) + Len(SearchedText) + 1)
            EndPos = 1
            ' length is the offset of the closing marker within that remainder, which equals the
            ' username's length; with remainder "abc&lt;/username&gt;..." it is 3, so
            ' Mid(StartPos, 1, 3) gives "abc". If the opening marker is absent, IndexOf gives -1
            ' and Mid starts at character 16 of the whole page.
            Dim length As Integer = Mid(docString, docString.IndexOf(SearchedText) + Len(SearchedText) + 1).IndexOf("&lt;/username&gt;")
            If length <> -1 Then txtCytaUserName.Text = Mid(StartPos, EndPos, length)


            If txtCytaUserName.Text = "" Then
                'METHOD 2) Retrieve from "ctl00_MPPRHeader_lblMyCytaInfoLine1"
                SearchedText = "ctl00_MPPRHeader_lblMyCytaInfoLine1"
                ' The +3 skips the marker plus two characters, e.g. the closing quote and ">" of
                ' id="...">, so the text up to the next "<" is the label's content.
                StartPos = Mid(docString, docString.IndexOf(SearchedText) + Len(SearchedText) + 3)
                EndPos = 1
                length = Mid(docString, docString.IndexOf(SearchedText) + Len(SearchedText) + 3).IndexOf("<")
                If length <> -1 Then txtCytaUserName.Text = Mid(StartPos, EndPos, length)
            End If

            'Method 3
            '<input name="ctl00$cphContent$txtSmsSender" id="ctl00_cphContent_txtSmsSender" tabindex="14" class="large" type="text" value="sms allies" maxlength="11" style="width:446px;" />
            SearchedText = "ctl00$cphContent$txtSmsSender"
            ' Tried only when no username was found above. In the sample tag the text between
            ' value= and maxlength is the quoted sender plus a space, so the quotes are removed and
            ' it is trimmed.
            StartPos = Mid(docString, docString.IndexOf(SearchedText) + Len(SearchedText) + 1)
            ' docString is narrowed to the text after the sender input's name, so the next
            ' "value=" search finds that input's value rather than an earlier one.
            docString = StartPos
            SearchedText = "value="
            StartPos = Mid(docString, docString.IndexOf(SearchedText) + Len(SearchedText) + 1)
            EndPos = 1
            length = Mid(docString, docString.IndexOf(SearchedText) + Len(SearchedText) + 1).IndexOf("maxlength")
            ' The value is assigned only when the first two methods left the username empty.
            If length <> -1 AndAlso txtCytaUserName.Text = "" Then txtCytaUserName.Text = Mid(StartPos, EndPos, length).Replace("""", "").Trim()

            ' Each toggle of the group raises EnabledChanged, which sets cmdSave to the opposite
            ' of the group's state.
            gbCytaSettings.Enabled = True
            ' When the Cyta save button is off (before any retrieval, or after a save click), it
            ' is turned back on and the group is locked. Otherwise the group stays enabled and
            ' cmdSave ends disabled.
            If cmdCytaSaveCYTASettings.Enabled = False Then
                cmdCytaSaveCYTASettings.Enabled = True
                gbCytaSettings.Enabled = False
            End If
        Catch ex As Exception

        End Try

        ' Re-enabled after every completed document, undoing Navigated, which disables it while
        ' each page loads.
        cmdRetreiveCytaSettings.Enabled = True
        Cursor = Cursors.Default

    End Sub

    Private Sub lnkTerms_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkTerms.LinkClicked
        ' Opens the Cyta terms document with the program the system registers for the link.
        Process.Start("https://www.cyta.com.cy/mobile/misms/docs/TermsSMS_API_el.pdf")
    End Sub

    Private Sub cmdCheckSmsSender_Click(sender As Object, e As EventArgs) Handles cmdCheckSmsSender.Click
        ' Needs a page from the retrieval flow loaded in WebBrowser1; the site's check button
        ' posts back, and the following DocumentCompleted re-reads the fields.
        WebBrowser1.Document.GetElementById("ctl00$cphContent$lbtnCheckSmsSender").InvokeMember("click")
    End Sub

    Private Sub WebBrowser1_Navigated(sender As Object, e As WebBrowserNavigatedEventArgs) Handles WebBrowser1.Navigated
        ' Keeps a new retrieval from starting while a page is still loading.
        cmdRetreiveCytaSettings.Enabled = False
    End Sub

    Private Sub cmdCytaSaveCYTASettings_Click(sender As Object, e As EventArgs) Handles cmdCytaSaveCYTASettings.Click
        Try
            ' On success the button stays off, so the next DocumentCompleted turns it back on and
            ' locks the group; on failure the Catch re-enables it.
            cmdCytaSaveCYTASettings.Enabled = False

            WebBrowser1.Document.GetElementById("ctl00$cphContent$txtSmsSender").SetAttribute("value", txtSmsSender.Text)
            WebBrowser1.Document.GetElementById("ctl00$cphContent$txtMaxSms").SetAttribute("value", txtMaxSms.Text)

            ' Only the checked radio is written; the unchecked one is left as the page had it.
            If rblStatus_0.Checked = True Then WebBrowser1.Document.GetElementById("ctl00_cphContent_rblStatus_0").SetAttribute("checked", rblStatus_0.Checked)
            If rblStatus_1.Checked = True Then WebBrowser1.Document.GetElementById("ctl00_cphContent_rblStatus_1").SetAttribute("checked", rblStatus_1.Checked)

            WebBrowser1.Document.GetElementById("ctl00$cphContent$chkTerms").SetAttribute("checked", chkTerms.Checked)
            ' Posting the site's save leads to a DocumentCompleted that reads back the stored
            ' values.
            WebBrowser1.Document.GetElementById("ctl00$cphContent$lbtnSave").InvokeMember("click")
            ' Disabling the group raises EnabledChanged, which enables cmdSave when Cyta is
            ' selected.
            gbCytaSettings.Enabled = False
        Catch ex As Exception
            cmdCytaSaveCYTASettings.Enabled = True
        End Try
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        ' Dispose closes the form and releases it, so this instance cannot be shown again.
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Only Cyta has an action here; for every other provider cmdSave is left as it was.
    ''' </summary>
    Private Sub gbCytaSettings_EnabledChanged(sender As Object, e As EventArgs) Handles gbCytaSettings.EnabledChanged
        Select Case cbSMSPROVIDER.Text
            Case SendSMS.SMS_Providers(0) 'Cyta
                cmdSave.Enabled = Not gbCytaSettings.Enabled
            Case SendSMS.SMS_Providers(1) 'MicroSat

            Case SendSMS.SMS_Providers(2) 'easy-sms.com.cy

        End Select
    End Sub

    Private Sub ValidateSender_KeyPress(sender As Object, e As KeyPressEventArgs) _
     Handles txtSmsSender.KeyPress, txtMicroSMSsender.KeyPress, txtsendmesmssender.KeyPress
        ' Character code 8 is Backspace, which is always let through.
        If Asc(e.KeyChar) = 8 Then
            ' Allow Backspace
        Else
            ' Validate other characters
            Dim allowedChars As String = "abcdefghijklmnopqrstuvwxyz_1234567890"
            ' Lower-casing lets upper-case letters pass too, so letters, digits and underscore are
            ' accepted; e.g. "A" becomes "a" and passes, while "-" or a space is refused.
            If allowedChars.Contains(e.KeyChar.ToString().ToLower()) Then
            Else
                e.KeyChar = ChrW(0)
                ' Handled = True stops the TextBox from inserting the key; KeyChar is also
                ' blanked.
                e.Handled = True
                MsgBox("Έχετε πληκτρολογήσει ένα μή επιτρεπτό χαρακτήρα. Επιτρέπονται μόνο οι χαρακτήρες: " & vbCrLf & "A-Z a-z _", MsgBoxStyle.Critical, "Μή επιτρεπτός χαρακτήρας")
            End If
        End If
    End Sub
End Class
