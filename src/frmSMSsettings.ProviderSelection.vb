' Shows the settings panel for the provider picked in the combo box and fills it from the tblSMS
' row whose provider name matches the chosen text. The handler first hides every group box on the
' form, then picks a branch by comparing the combo text with the entries of SMS_Providers, so the
' order of that array decides which panel each index opens. When a row is found, its values are
' loaded into disabled fields, with stored secrets passed through Decrypt first. When no row is
' found, the fields stay editable and Save is enabled. Edit and Delete follow whether the panel's
' provider ID label holds text.
Partial Public Class frmSMSsettings
    Inherits System.Windows.Forms.Form

    Private Sub cbSMSPROVIDER_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSMSPROVIDER.SelectedIndexChanged
        ' Apostrophes in the chosen name are doubled so the name stays inside the quoted SQL
        ' literal. The query matches by name, and every branch reads only the first returned row.
        Dim str As String = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled, siteUserName, sitePassword, smsSender, Cost FROM tblSMS WHERE smsProviderName='" & Replace(cbSMSPROVIDER.Text, "'", "''") & "'" 'pernei to prwto provider
        ' The result table may be empty, so each branch checks Rows.Count before touching row 0.
        Dim db As DataTable = RunSqlAccessR(str, -10, 0)
        ' Only group boxes that sit directly on the form are hidden here, because Controls holds
        ' the form's top-level children. The matching branch below then makes exactly one panel
        ' visible again.
        For Each gb As Control In Controls 'kryvei ola ta group boxes
            If TypeOf gb Is GroupBox Then
                gb.Visible = False
            End If
        Next
        ' If the text matches none of the six array entries, every panel stays hidden and no
        ' button is changed.
        Select Case cbSMSPROVIDER.Text
            Case SMS_Providers(0) 'cyta
                gbCyta.Visible = True
                ' Both boxes start checked, so a provider with no stored row is offered as default
                ' and active. A found row overwrites both with its saved flags.
                chkCytaSetAsDefault.Checked = True
                chkCytaActive.Checked = True
                If db.Rows.Count > 0 Then
                    ' Column values are converted implicitly to the String or Boolean type of each
                    ' property they are assigned to.
                    txtCytaUserName.Text = db.Rows(0)("smsUserName")
                    txtCytaUserName.Enabled = False
                    ' This provider reads its credential from smsSecretKey rather than
                    ' smsPassword. It also has a separate site login, loaded from siteUserName and
                    ' sitePassword.
                    txtCytaSecretKey.Text = Decrypt(db.Rows(0)("smsSecretKey"), "ENCRYPTION_KEY_PLACEHOLDER")
                    txtCytaSecretKey.Enabled = False
                    chkCytaSetAsDefault.Checked = db.Rows(0)("smsProviderDefault")
                    chkCytaSetAsDefault.Enabled = False
                    chkCytaActive.Checked = db.Rows(0)("smsProviderEnabled")
                    chkCytaActive.Enabled = False
                    lblCytaProviderID.Text = db.Rows(0)("smsProviderID")
                    txtCytaSitePassword.Enabled = False
                    txtCytaSitePassword.Text = Decrypt(db.Rows(0)("sitePassword"), "ENCRYPTION_KEY_PLACEHOLDER")
                    txtCytaSiteUserName.Enabled = False
                    txtCytaSiteUserName.Text = db.Rows(0)("siteUserName")
                    ' The settings group and the retrieve button are disabled together with the
                    ' fields, so a loaded row is shown without any of its inputs open.
                    gbCytaSettings.Enabled = False
                    cmdRetreiveCytaSettings.Enabled = False
                    txtCostPerSMS.Text = db.Rows(0)("Cost")
                    txtCostPerSMS.Enabled = False
                Else 'den exei crete ftiaxnw
                    ' This handler only ever enables Save and never disables it, so Save keeps
                    ' whatever state an earlier selection left.
                    cmdSave.Enabled = True
                End If
                ' Edit and Delete are switched off first and turned back on only when the ID label
                ' holds text. The label is written only when a row was found, so otherwise it
                ' keeps whatever it held before.
                cmdEditProvider.Enabled = False
                cmdDeleteProvider.Enabled = False
                If lblCytaProviderID.Text = "" Then 'den exei crethei provider
                Else
                    cmdEditProvider.Enabled = True
                    cmdDeleteProvider.Enabled = True
                End If
            Case SMS_Providers(1) 'microSat
                ' Same pattern as the first branch, but with a username, password, sender name and
                ' cost, and no site login or secret key.
                gbMicroSat.Visible = True
                chkMicrosatSetAsDefault.Checked = True
                chkMicrosatActive.Checked = True
                If db.Rows.Count > 0 Then
                    txtMicroSatUserName.Text = db.Rows(0)("smsUserName")
                    txtMicroSatUserName.Enabled = False
                    txtMicroSatPassword.Text = Decrypt(db.Rows(0)("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")
                    txtMicroSatPassword.Enabled = False
                    chkMicrosatSetAsDefault.Checked = db.Rows(0)("smsProviderDefault")
                    chkMicrosatSetAsDefault.Enabled = False
                    chkMicrosatActive.Checked = db.Rows(0)("smsProviderEnabled")
                    chkMicrosatActive.Enabled = False
                    lblMicrosatProviderID.Text = db.Rows(0)("smsProviderID")
                    txtMicroSMSsender.Text = db.Rows(0)("smsSender")
                    txtMicroSMSsender.Enabled = False
                    ' DataRow lookup by column name ignores case when no two columns differ only
                    ' in case, so "cost" reads the Cost column selected above.
                    txtCostPerSMSMicroSat.Text = db.Rows(0)("cost")
                    txtCostPerSMSMicroSat.Enabled = False
                Else 'den exei crete ftiaxnw
                    cmdSave.Enabled = True
                End If
                cmdEditProvider.Enabled = False
                cmdDeleteProvider.Enabled = False
                If lblMicrosatProviderID.Text = "" Then 'den exei crethei provider
                Else
                    cmdEditProvider.Enabled = True
                    cmdDeleteProvider.Enabled = True
                End If
            Case SMS_Providers(2) 'easysms.com.cy
                ' Same pattern again: smsUserName fills an email field and smsSender fills the
                ' originator.
                gbeasysmscy.Visible = True
                chkeasysmscySetAsDefault.Checked = True
                chkeasysmscyActive.Checked = True
                ' The originator field is enabled before the row check, so it can be typed
                ' into when no row exists.
                txteasymsmcyOriginator.Enabled = True
                If db.Rows.Count > 0 Then
                    txteasymsmcyEmail.Text = db.Rows(0)("smsUserName")
                    txteasymsmcyEmail.Enabled = False
                    txteasymsmcyPassword.Text = Decrypt(db.Rows(0)("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")
                    txteasymsmcyPassword.Enabled = False
                    chkeasysmscySetAsDefault.Checked = db.Rows(0)("smsProviderDefault")
                    chkeasysmscySetAsDefault.Enabled = False
                    chkeasysmscyActive.Checked = db.Rows(0)("smsProviderEnabled")
                    chkeasysmscyActive.Enabled = False
                    lbleasysmscyProviderID.Text = db.Rows(0)("smsProviderID")
                    ' With a row present, the stored sender overwrites the originator and the
                    ' field is disabled again, cancelling the earlier enable.
                    txteasymsmcyOriginator.Text = db.Rows(0)("smsSender")
                    txteasymsmcyOriginator.Enabled = False
                    txteasymsmcycostpersms.Text = db.Rows(0)("cost")
                    txteasymsmcycostpersms.Enabled = False
                Else 'den exei crete ftiaxnw
                    cmdSave.Enabled = True
                End If
                cmdEditProvider.Enabled = False
                cmdDeleteProvider.Enabled = False
                If lbleasysmscyProviderID.Text = "" Then 'den exei crethei provider
                Else
                    cmdEditProvider.Enabled = True
                    cmdDeleteProvider.Enabled = True
                End If
            Case SMS_Providers(3) 'gtdigital.eu
                ' Same fields and order as the previous branch, using this provider's own controls
                ' and ID label.
                gbgtdigital.Visible = True
                chkgtdigitalSetAsDefault.Checked = True
                chkgtdigitalActive.Checked = True
                If db.Rows.Count > 0 Then
                    txtgtdigitalEmail.Text = db.Rows(0)("smsUserName")
                    txtgtdigitalEmail.Enabled = False
                    txtgtdigitalPassword.Text = Decrypt(db.Rows(0)("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")
                    txtgtdigitalPassword.Enabled = False
                    chkgtdigitalSetAsDefault.Checked = db.Rows(0)("smsProviderDefault")
                    chkgtdigitalSetAsDefault.Enabled = False
                    chkgtdigitalActive.Checked = db.Rows(0)("smsProviderEnabled")
                    chkgtdigitalActive.Enabled = False
                    lblgtdigitalProviderID.Text = db.Rows(0)("smsProviderID")
                    txtgtdigitalOriginator.Text = db.Rows(0)("smsSender")
                    txtgtdigitalOriginator.Enabled = False
                    ' The cost is shown as the column's text, with no formatting applied.
                    txtgtdigitalcostpersms.Text = db.Rows(0)("cost")
                    txtgtdigitalcostpersms.Enabled = False
                Else 'den exei crete ftiaxnw
                    cmdSave.Enabled = True
                End If
                cmdEditProvider.Enabled = False
                cmdDeleteProvider.Enabled = False
                If lblgtdigitalProviderID.Text = "" Then 'den exei crethei provider
                Else
                    cmdEditProvider.Enabled = True
                    cmdDeleteProvider.Enabled = True
                End If
            Case SMS_Providers(4) 'WebSMS.com.cy
                ' Identical layout to the previous two branches: email, password, default, active,
                ' ID, originator and cost.
                gbWebSMS.Visible = True
                chkWebSMSSetAsDefault.Checked = True
                chkWebSMSActive.Checked = True
                If db.Rows.Count > 0 Then
                    txtWebSMSEmail.Text = db.Rows(0)("smsUserName")
                    txtWebSMSEmail.Enabled = False
                    txtWebSMSPassword.Text = Decrypt(db.Rows(0)("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")
                    txtWebSMSPassword.Enabled = False
                    chkWebSMSSetAsDefault.Checked = db.Rows(0)("smsProviderDefault")
                    chkWebSMSSetAsDefault.Enabled = False
                    chkWebSMSActive.Checked = db.Rows(0)("smsProviderEnabled")
                    chkWebSMSActive.Enabled = False
                    lblWebSMSProviderID.Text = db.Rows(0)("smsProviderID")
                    txtWebSMSOriginator.Text = db.Rows(0)("smsSender")
                    txtWebSMSOriginator.Enabled = False
                    txtWebSMScostpersms.Text = db.Rows(0)("cost")
                    txtWebSMScostpersms.Enabled = False
                Else 'den exei crete ftiaxnw
                    cmdSave.Enabled = True
                End If
                cmdEditProvider.Enabled = False
                cmdDeleteProvider.Enabled = False
                ' As in the other branches, the buttons depend on the ID label rather than on
                ' Rows.Count directly.
                If lblWebSMSProviderID.Text = "" Then 'den exei crethei provider
                Else
                    cmdEditProvider.Enabled = True
                    cmdDeleteProvider.Enabled = True
                End If
            Case SMS_Providers(5) 'SendMeSms.com.cy
                ' Last entry of SMS_Providers. It uses a username field instead of an email and a
                ' sender field instead of an originator, but reads the same columns.
                gbsendmesms.Visible = True
                chksendmesmsSetAsDefault.Checked = True
                chksendmesmsActive.Checked = True
                If db.Rows.Count > 0 Then
                    txtsendmesmsUserName.Text = db.Rows(0)("smsUserName")
                    txtsendmesmsUserName.Enabled = False
                    txtsendmesmsPassword.Text = Decrypt(db.Rows(0)("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")
                    txtsendmesmsPassword.Enabled = False
                    chksendmesmsSetAsDefault.Checked = db.Rows(0)("smsProviderDefault")
                    chksendmesmsSetAsDefault.Enabled = False
                    chksendmesmsActive.Checked = db.Rows(0)("smsProviderEnabled")
                    chksendmesmsActive.Enabled = False
                    ' This ID label is the value tested below to decide whether Edit and Delete
                    ' are enabled.
                    lblsendmesmsProviderID.Text = db.Rows(0)("smsProviderID")
                    txtsendmesmssender.Text = db.Rows(0)("smsSender")
                    txtsendmesmssender.Enabled = False
                    txtCostPerSMSsendmesms.Text = db.Rows(0)("cost")
                    txtCostPerSMSsendmesms.Enabled = False
                Else 'den exei crete ftiaxnw
                    cmdSave.Enabled = True
                End If
                cmdEditProvider.Enabled = False
                cmdDeleteProvider.Enabled = False
                ' An empty label means no row has ever been loaded into this panel, so Edit and
                ' Delete stay disabled.
                If lblsendmesmsProviderID.Text = "" Then 'den exei crethei provider
                Else
                    cmdEditProvider.Enabled = True
                    cmdDeleteProvider.Enabled = True
                End If
        End Select
    End Sub

End Class
