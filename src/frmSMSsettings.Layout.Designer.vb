Partial Class frmSMSsettings
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSMSsettings))
        Me.cbSMSPROVIDER = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdEditProvider = New System.Windows.Forms.Button
        Me.cmdAddProvider = New System.Windows.Forms.Button
        Me.gbCyta = New System.Windows.Forms.GroupBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtCostPerSMS = New System.Windows.Forms.TextBox
        Me.gbCytaSettings = New System.Windows.Forms.GroupBox
        Me.cmdCytaSaveCYTASettings = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.cmdCheckSmsSender = New System.Windows.Forms.Button
        Me.txtSmsSender = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        Me.Label12 = New System.Windows.Forms.Label
        Me.lnkTerms = New System.Windows.Forms.LinkLabel
        Me.txtMaxSms = New System.Windows.Forms.TextBox
        Me.chkTerms = New System.Windows.Forms.CheckBox
        Me.rblStatus_0 = New System.Windows.Forms.RadioButton
        Me.Label11 = New System.Windows.Forms.Label
        Me.rblStatus_1 = New System.Windows.Forms.RadioButton
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtCytaSitePassword = New System.Windows.Forms.TextBox
        Me.txtCytaSiteUserName = New System.Windows.Forms.TextBox
        Me.cmdRetreiveCytaSettings = New System.Windows.Forms.Button
        Me.lblCytaProviderID = New System.Windows.Forms.Label
        Me.chkCytaActive = New System.Windows.Forms.CheckBox
        Me.chkCytaSetAsDefault = New System.Windows.Forms.CheckBox
        Me.lnkCytaAPI = New System.Windows.Forms.LinkLabel
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtCytaUserName = New System.Windows.Forms.TextBox
        Me.txtCytaSecretKey = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.gbMicroSat = New System.Windows.Forms.GroupBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtCostPerSMSMicroSat = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtMicroSMSsender = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.lblMicrosatProviderID = New System.Windows.Forms.Label
        Me.chkMicrosatActive = New System.Windows.Forms.CheckBox
        Me.chkMicrosatSetAsDefault = New System.Windows.Forms.CheckBox
        Me.lnkMicroSat = New System.Windows.Forms.LinkLabel
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtMicroSatUserName = New System.Windows.Forms.TextBox
        Me.txtMicroSatPassword = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdDeleteProvider = New System.Windows.Forms.Button
        Me.gbeasysmscy = New System.Windows.Forms.GroupBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.txteasymsmcycostpersms = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.txteasymsmcyOriginator = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.lbleasysmscyProviderID = New System.Windows.Forms.Label
        Me.chkeasysmscyActive = New System.Windows.Forms.CheckBox
        Me.chkeasysmscySetAsDefault = New System.Windows.Forms.CheckBox
        Me.lnkeasysmscy = New System.Windows.Forms.LinkLabel
        Me.Label21 = New System.Windows.Forms.Label
        Me.txteasymsmcyEmail = New System.Windows.Forms.TextBox
        Me.txteasymsmcyPassword = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.gbgtdigital = New System.Windows.Forms.GroupBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.txtgtdigitalcostpersms = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.txtgtdigitalOriginator = New System.Windows.Forms.TextBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.lblgtdigitalProviderID = New System.Windows.Forms.Label
        Me.chkgtdigitalActive = New System.Windows.Forms.CheckBox
        Me.chkgtdigitalSetAsDefault = New System.Windows.Forms.CheckBox
        Me.lnkgtdigital = New System.Windows.Forms.LinkLabel
        Me.Label27 = New System.Windows.Forms.Label
        Me.txtgtdigitalEmail = New System.Windows.Forms.TextBox
        Me.txtgtdigitalPassword = New System.Windows.Forms.TextBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.gbWebSMS = New System.Windows.Forms.GroupBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.txtWebSMScostpersms = New System.Windows.Forms.TextBox
        Me.Label30 = New System.Windows.Forms.Label
        Me.txtWebSMSOriginator = New System.Windows.Forms.TextBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.lblWebSMSProviderID = New System.Windows.Forms.Label
        Me.chkWebSMSActive = New System.Windows.Forms.CheckBox
        Me.chkWebSMSSetAsDefault = New System.Windows.Forms.CheckBox
        Me.lnkWebSMS = New System.Windows.Forms.LinkLabel
        Me.Label33 = New System.Windows.Forms.Label
        Me.txtWebSMSEmail = New System.Windows.Forms.TextBox
        Me.txtWebSMSPassword = New System.Windows.Forms.TextBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.gbsendmesms = New System.Windows.Forms.GroupBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.txtCostPerSMSsendmesms = New System.Windows.Forms.TextBox
        Me.Label36 = New System.Windows.Forms.Label
        Me.txtsendmesmssender = New System.Windows.Forms.TextBox
        Me.Label37 = New System.Windows.Forms.Label
        Me.lblsendmesmsProviderID = New System.Windows.Forms.Label
        Me.chksendmesmsActive = New System.Windows.Forms.CheckBox
        Me.chksendmesmsSetAsDefault = New System.Windows.Forms.CheckBox
        Me.lnksendmesms = New System.Windows.Forms.LinkLabel
        Me.Label39 = New System.Windows.Forms.Label
        Me.txtsendmesmsUserName = New System.Windows.Forms.TextBox
        Me.txtsendmesmsPassword = New System.Windows.Forms.TextBox
        Me.Label40 = New System.Windows.Forms.Label
        Me.Label41 = New System.Windows.Forms.Label
        Me.gbCyta.SuspendLayout()
        Me.gbCytaSettings.SuspendLayout()
        Me.gbMicroSat.SuspendLayout()
        Me.gbeasysmscy.SuspendLayout()
        Me.gbgtdigital.SuspendLayout()
        Me.gbWebSMS.SuspendLayout()
        Me.gbsendmesms.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbSMSPROVIDER
        '
        Me.cbSMSPROVIDER.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSMSPROVIDER.FormattingEnabled = True
        Me.cbSMSPROVIDER.Location = New System.Drawing.Point(13, 34)
        Me.cbSMSPROVIDER.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbSMSPROVIDER.Name = "cbSMSPROVIDER"
        Me.cbSMSPROVIDER.Size = New System.Drawing.Size(180, 28)
        Me.cbSMSPROVIDER.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Παροχέας SMS"
        '
        'cmdEditProvider
        '
        Me.cmdEditProvider.Location = New System.Drawing.Point(663, 13)
        Me.cmdEditProvider.Name = "cmdEditProvider"
        Me.cmdEditProvider.Size = New System.Drawing.Size(223, 33)
        Me.cmdEditProvider.TabIndex = 2
        Me.cmdEditProvider.Text = "Επεξεργασία Παροχέα SMS"
        Me.cmdEditProvider.UseVisualStyleBackColor = True
        '
        'cmdAddProvider
        '
        Me.cmdAddProvider.Location = New System.Drawing.Point(663, 52)
        Me.cmdAddProvider.Name = "cmdAddProvider"
        Me.cmdAddProvider.Size = New System.Drawing.Size(223, 33)
        Me.cmdAddProvider.TabIndex = 2
        Me.cmdAddProvider.Text = "Προσθήκη Παροχέα SMS"
        Me.cmdAddProvider.UseVisualStyleBackColor = True
        '
        'gbCyta
        '
        Me.gbCyta.Controls.Add(Me.Label15)
        Me.gbCyta.Controls.Add(Me.txtCostPerSMS)
        Me.gbCyta.Controls.Add(Me.gbCytaSettings)
        Me.gbCyta.Controls.Add(Me.txtCytaSitePassword)
        Me.gbCyta.Controls.Add(Me.txtCytaSiteUserName)
        Me.gbCyta.Controls.Add(Me.cmdRetreiveCytaSettings)
        Me.gbCyta.Controls.Add(Me.lblCytaProviderID)
        Me.gbCyta.Controls.Add(Me.chkCytaActive)
        Me.gbCyta.Controls.Add(Me.chkCytaSetAsDefault)
        Me.gbCyta.Controls.Add(Me.lnkCytaAPI)
        Me.gbCyta.Controls.Add(Me.Label4)
        Me.gbCyta.Controls.Add(Me.txtCytaUserName)
        Me.gbCyta.Controls.Add(Me.txtCytaSecretKey)
        Me.gbCyta.Controls.Add(Me.Label3)
        Me.gbCyta.Controls.Add(Me.Label2)
        Me.gbCyta.Location = New System.Drawing.Point(13, 102)
        Me.gbCyta.Name = "gbCyta"
        Me.gbCyta.Size = New System.Drawing.Size(873, 447)
        Me.gbCyta.TabIndex = 3
        Me.gbCyta.TabStop = False
        Me.gbCyta.Text = "Cyta"
        Me.gbCyta.Visible = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(387, 180)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(180, 20)
        Me.Label15.TabIndex = 23
        Me.Label15.Text = "Κόστος/SMS (σε Ευρώ):"
        '
        'txtCostPerSMS
        '
        Me.txtCostPerSMS.Location = New System.Drawing.Point(573, 177)
        Me.txtCostPerSMS.Name = "txtCostPerSMS"
        Me.txtCostPerSMS.Size = New System.Drawing.Size(100, 26)
        Me.txtCostPerSMS.TabIndex = 22
        '
        'gbCytaSettings
        '
        Me.gbCytaSettings.Controls.Add(Me.cmdCytaSaveCYTASettings)
        Me.gbCytaSettings.Controls.Add(Me.Label8)
        Me.gbCytaSettings.Controls.Add(Me.cmdCheckSmsSender)
        Me.gbCytaSettings.Controls.Add(Me.txtSmsSender)
        Me.gbCytaSettings.Controls.Add(Me.Label9)
        Me.gbCytaSettings.Controls.Add(Me.WebBrowser1)
        Me.gbCytaSettings.Controls.Add(Me.Label12)
        Me.gbCytaSettings.Controls.Add(Me.lnkTerms)
        Me.gbCytaSettings.Controls.Add(Me.txtMaxSms)
        Me.gbCytaSettings.Controls.Add(Me.chkTerms)
        Me.gbCytaSettings.Controls.Add(Me.rblStatus_0)
        Me.gbCytaSettings.Controls.Add(Me.Label11)
        Me.gbCytaSettings.Controls.Add(Me.rblStatus_1)
        Me.gbCytaSettings.Controls.Add(Me.Label10)
        Me.gbCytaSettings.Enabled = False
        Me.gbCytaSettings.Location = New System.Drawing.Point(6, 215)
        Me.gbCytaSettings.Name = "gbCytaSettings"
        Me.gbCytaSettings.Size = New System.Drawing.Size(861, 209)
        Me.gbCytaSettings.TabIndex = 21
        Me.gbCytaSettings.TabStop = False
        Me.gbCytaSettings.Text = "Ρυθμίσεις CYTA"
        '
        'cmdCytaSaveCYTASettings
        '
        Me.cmdCytaSaveCYTASettings.Location = New System.Drawing.Point(6, 170)
        Me.cmdCytaSaveCYTASettings.Name = "cmdCytaSaveCYTASettings"
        Me.cmdCytaSaveCYTASettings.Size = New System.Drawing.Size(223, 33)
        Me.cmdCytaSaveCYTASettings.TabIndex = 21
        Me.cmdCytaSaveCYTASettings.Text = "Αποθήκευση Ρυθμίσεων"
        Me.cmdCytaSaveCYTASettings.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 29)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(191, 20)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Αποστολέας Μηνύματος:"
        '
        'cmdCheckSmsSender
        '
        Me.cmdCheckSmsSender.Location = New System.Drawing.Point(456, 23)
        Me.cmdCheckSmsSender.Name = "cmdCheckSmsSender"
        Me.cmdCheckSmsSender.Size = New System.Drawing.Size(188, 33)
        Me.cmdCheckSmsSender.TabIndex = 20
        Me.cmdCheckSmsSender.Text = "Έλεγχος Αποστολέα"
        Me.cmdCheckSmsSender.UseVisualStyleBackColor = True
        '
        'txtSmsSender
        '
        Me.txtSmsSender.Location = New System.Drawing.Point(203, 26)
        Me.txtSmsSender.Name = "txtSmsSender"
        Me.txtSmsSender.Size = New System.Drawing.Size(100, 26)
        Me.txtSmsSender.TabIndex = 14
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 61)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(263, 20)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Μέγιστος αριθμός μηνυμάτων/μέρα:"
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(752, 23)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(103, 25)
        Me.WebBrowser1.TabIndex = 12
        Me.WebBrowser1.Visible = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 95)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(176, 20)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "Κατάσταση Υπηρεσίας:"
        '
        'lnkTerms
        '
        Me.lnkTerms.AutoSize = True
        Me.lnkTerms.Location = New System.Drawing.Point(559, 124)
        Me.lnkTerms.Name = "lnkTerms"
        Me.lnkTerms.Size = New System.Drawing.Size(104, 20)
        Me.lnkTerms.TabIndex = 18
        Me.lnkTerms.TabStop = True
        Me.lnkTerms.Text = "Όροι Χρήσης"
        '
        'txtMaxSms
        '
        Me.txtMaxSms.Location = New System.Drawing.Point(275, 58)
        Me.txtMaxSms.Name = "txtMaxSms"
        Me.txtMaxSms.Size = New System.Drawing.Size(100, 26)
        Me.txtMaxSms.TabIndex = 14
        '
        'chkTerms
        '
        Me.chkTerms.AutoSize = True
        Me.chkTerms.Location = New System.Drawing.Point(10, 123)
        Me.chkTerms.Name = "chkTerms"
        Me.chkTerms.Size = New System.Drawing.Size(818, 24)
        Me.chkTerms.TabIndex = 17
        Me.chkTerms.Text = "Επιλέγοντας αυτό το κουτί, δηλώνω ότι καταλαβαίνω και αποδέχομαι τους Όροι Χρήσης " & _
            " αυτής της υπηρεσίας"
        Me.chkTerms.UseVisualStyleBackColor = True
        '
        'rblStatus_0
        '
        Me.rblStatus_0.AutoSize = True
        Me.rblStatus_0.Location = New System.Drawing.Point(188, 93)
        Me.rblStatus_0.Name = "rblStatus_0"
        Me.rblStatus_0.Size = New System.Drawing.Size(142, 24)
        Me.rblStatus_0.TabIndex = 15
        Me.rblStatus_0.TabStop = True
        Me.rblStatus_0.Text = "Ενεργοποιημένο"
        Me.rblStatus_0.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(381, 61)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(82, 20)
        Me.Label11.TabIndex = 16
        Me.Label11.Text = "(0 -10000)"
        '
        'rblStatus_1
        '
        Me.rblStatus_1.AutoSize = True
        Me.rblStatus_1.Location = New System.Drawing.Point(336, 93)
        Me.rblStatus_1.Name = "rblStatus_1"
        Me.rblStatus_1.Size = New System.Drawing.Size(159, 24)
        Me.rblStatus_1.TabIndex = 15
        Me.rblStatus_1.TabStop = True
        Me.rblStatus_1.Text = "Απενεργοποιημένο"
        Me.rblStatus_1.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(309, 29)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(141, 20)
        Me.Label10.TabIndex = 16
        Me.Label10.Text = "(3-11 χαρακτήρες)"
        '
        'txtCytaSitePassword
        '
        Me.txtCytaSitePassword.Location = New System.Drawing.Point(102, 97)
        Me.txtCytaSitePassword.Name = "txtCytaSitePassword"
        Me.txtCytaSitePassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtCytaSitePassword.Size = New System.Drawing.Size(259, 26)
        Me.txtCytaSitePassword.TabIndex = 19
        '
        'txtCytaSiteUserName
        '
        Me.txtCytaSiteUserName.Location = New System.Drawing.Point(102, 33)
        Me.txtCytaSiteUserName.Name = "txtCytaSiteUserName"
        Me.txtCytaSiteUserName.Size = New System.Drawing.Size(259, 26)
        Me.txtCytaSiteUserName.TabIndex = 19
        '
        'cmdRetreiveCytaSettings
        '
        Me.cmdRetreiveCytaSettings.Location = New System.Drawing.Point(144, 129)
        Me.cmdRetreiveCytaSettings.Name = "cmdRetreiveCytaSettings"
        Me.cmdRetreiveCytaSettings.Size = New System.Drawing.Size(217, 33)
        Me.cmdRetreiveCytaSettings.TabIndex = 11
        Me.cmdRetreiveCytaSettings.Text = "Ανάκτηση Ρυθμίσεων"
        Me.cmdRetreiveCytaSettings.UseVisualStyleBackColor = True
        '
        'lblCytaProviderID
        '
        Me.lblCytaProviderID.AutoSize = True
        Me.lblCytaProviderID.Location = New System.Drawing.Point(6, 215)
        Me.lblCytaProviderID.Name = "lblCytaProviderID"
        Me.lblCytaProviderID.Size = New System.Drawing.Size(0, 20)
        Me.lblCytaProviderID.TabIndex = 8
        Me.lblCytaProviderID.Visible = False
        '
        'chkCytaActive
        '
        Me.chkCytaActive.AutoSize = True
        Me.chkCytaActive.Location = New System.Drawing.Point(273, 179)
        Me.chkCytaActive.Name = "chkCytaActive"
        Me.chkCytaActive.Size = New System.Drawing.Size(88, 24)
        Me.chkCytaActive.TabIndex = 6
        Me.chkCytaActive.Text = "Ενεργός"
        Me.chkCytaActive.UseVisualStyleBackColor = True
        '
        'chkCytaSetAsDefault
        '
        Me.chkCytaSetAsDefault.AutoSize = True
        Me.chkCytaSetAsDefault.Location = New System.Drawing.Point(10, 179)
        Me.chkCytaSetAsDefault.Name = "chkCytaSetAsDefault"
        Me.chkCytaSetAsDefault.Size = New System.Drawing.Size(221, 24)
        Me.chkCytaSetAsDefault.TabIndex = 5
        Me.chkCytaSetAsDefault.Text = "Προεπιλεγμένος Παροχέας"
        Me.chkCytaSetAsDefault.UseVisualStyleBackColor = True
        '
        'lnkCytaAPI
        '
        Me.lnkCytaAPI.AutoSize = True
        Me.lnkCytaAPI.Location = New System.Drawing.Point(372, 142)
        Me.lnkCytaAPI.Name = "lnkCytaAPI"
        Me.lnkCytaAPI.Size = New System.Drawing.Size(291, 20)
        Me.lnkCytaAPI.TabIndex = 4
        Me.lnkCytaAPI.TabStop = True
        Me.lnkCytaAPI.Text = "https://www.cyta.com.cy/web-sms-api/en"
        Me.lnkCytaAPI.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(367, 33)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(500, 170)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Email: Το Email που χρησιμοποιείτε για να συνδεθείτε στο λογαριασμό σας στη CYTA." & _
            vbCrLf & vbCrLf & "Password: Το Password που χρησιμοποιείτε για να συνδεθείτε στο λογαρια" & _
            "σμό σας στη CYTA." & vbCrLf
        '
        'txtCytaUserName
        '
        Me.txtCytaUserName.Location = New System.Drawing.Point(102, 65)
        Me.txtCytaUserName.Name = "txtCytaUserName"
        Me.txtCytaUserName.Size = New System.Drawing.Size(114, 26)
        Me.txtCytaUserName.TabIndex = 2
        Me.txtCytaUserName.Visible = False
        '
        'txtCytaSecretKey
        '
        Me.txtCytaSecretKey.Location = New System.Drawing.Point(247, 65)
        Me.txtCytaSecretKey.Name = "txtCytaSecretKey"
        Me.txtCytaSecretKey.Size = New System.Drawing.Size(114, 26)
        Me.txtCytaSecretKey.TabIndex = 2
        Me.txtCytaSecretKey.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 20)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Email:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 100)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Password:"
        '
        'gbMicroSat
        '
        Me.gbMicroSat.Controls.Add(Me.Label16)
        Me.gbMicroSat.Controls.Add(Me.txtCostPerSMSMicroSat)
        Me.gbMicroSat.Controls.Add(Me.Label13)
        Me.gbMicroSat.Controls.Add(Me.txtMicroSMSsender)
        Me.gbMicroSat.Controls.Add(Me.Label14)
        Me.gbMicroSat.Controls.Add(Me.lblMicrosatProviderID)
        Me.gbMicroSat.Controls.Add(Me.chkMicrosatActive)
        Me.gbMicroSat.Controls.Add(Me.chkMicrosatSetAsDefault)
        Me.gbMicroSat.Controls.Add(Me.lnkMicroSat)
        Me.gbMicroSat.Controls.Add(Me.Label5)
        Me.gbMicroSat.Controls.Add(Me.txtMicroSatUserName)
        Me.gbMicroSat.Controls.Add(Me.txtMicroSatPassword)
        Me.gbMicroSat.Controls.Add(Me.Label6)
        Me.gbMicroSat.Controls.Add(Me.Label7)
        Me.gbMicroSat.Location = New System.Drawing.Point(13, 102)
        Me.gbMicroSat.Name = "gbMicroSat"
        Me.gbMicroSat.Size = New System.Drawing.Size(873, 244)
        Me.gbMicroSat.TabIndex = 6
        Me.gbMicroSat.TabStop = False
        Me.gbMicroSat.Text = "MicroSat"
        Me.gbMicroSat.Visible = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(8, 212)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(180, 20)
        Me.Label16.TabIndex = 25
        Me.Label16.Text = "Κόστος/SMS (σε Ευρώ):"
        '
        'txtCostPerSMSMicroSat
        '
        Me.txtCostPerSMSMicroSat.Location = New System.Drawing.Point(194, 209)
        Me.txtCostPerSMSMicroSat.Name = "txtCostPerSMSMicroSat"
        Me.txtCostPerSMSMicroSat.Size = New System.Drawing.Size(100, 26)
        Me.txtCostPerSMSMicroSat.TabIndex = 24
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 142)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(191, 20)
        Me.Label13.TabIndex = 17
        Me.Label13.Text = "Αποστολέας Μηνύματος:"
        '
        'txtMicroSMSsender
        '
        Me.txtMicroSMSsender.Location = New System.Drawing.Point(203, 139)
        Me.txtMicroSMSsender.Name = "txtMicroSMSsender"
        Me.txtMicroSMSsender.Size = New System.Drawing.Size(100, 26)
        Me.txtMicroSMSsender.TabIndex = 18
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(309, 142)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(141, 20)
        Me.Label14.TabIndex = 19
        Me.Label14.Text = "(3-11 χαρακτήρες)"
        '
        'lblMicrosatProviderID
        '
        Me.lblMicrosatProviderID.AutoSize = True
        Me.lblMicrosatProviderID.Location = New System.Drawing.Point(6, 215)
        Me.lblMicrosatProviderID.Name = "lblMicrosatProviderID"
        Me.lblMicrosatProviderID.Size = New System.Drawing.Size(0, 20)
        Me.lblMicrosatProviderID.TabIndex = 7
        Me.lblMicrosatProviderID.Visible = False
        '
        'chkMicrosatActive
        '
        Me.chkMicrosatActive.AutoSize = True
        Me.chkMicrosatActive.Location = New System.Drawing.Point(273, 179)
        Me.chkMicrosatActive.Name = "chkMicrosatActive"
        Me.chkMicrosatActive.Size = New System.Drawing.Size(88, 24)
        Me.chkMicrosatActive.TabIndex = 6
        Me.chkMicrosatActive.Text = "Ενεργός"
        Me.chkMicrosatActive.UseVisualStyleBackColor = True
        '
        'chkMicrosatSetAsDefault
        '
        Me.chkMicrosatSetAsDefault.AutoSize = True
        Me.chkMicrosatSetAsDefault.Location = New System.Drawing.Point(10, 179)
        Me.chkMicrosatSetAsDefault.Name = "chkMicrosatSetAsDefault"
        Me.chkMicrosatSetAsDefault.Size = New System.Drawing.Size(221, 24)
        Me.chkMicrosatSetAsDefault.TabIndex = 5
        Me.chkMicrosatSetAsDefault.Text = "Προεπιλεγμένος Παροχέας"
        Me.chkMicrosatSetAsDefault.UseVisualStyleBackColor = True
        '
        'lnkMicroSat
        '
        Me.lnkMicroSat.AutoSize = True
        Me.lnkMicroSat.Location = New System.Drawing.Point(367, 215)
        Me.lnkMicroSat.Name = "lnkMicroSat"
        Me.lnkMicroSat.Size = New System.Drawing.Size(206, 20)
        Me.lnkMicroSat.TabIndex = 4
        Me.lnkMicroSat.TabStop = True
        Me.lnkMicroSat.Text = "http://www.microsms.com.cy"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(367, 33)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(500, 182)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'txtMicroSatUserName
        '
        Me.txtMicroSatUserName.Location = New System.Drawing.Point(102, 33)
        Me.txtMicroSatUserName.Name = "txtMicroSatUserName"
        Me.txtMicroSatUserName.Size = New System.Drawing.Size(259, 26)
        Me.txtMicroSatUserName.TabIndex = 2
        '
        'txtMicroSatPassword
        '
        Me.txtMicroSatPassword.Location = New System.Drawing.Point(102, 97)
        Me.txtMicroSatPassword.Name = "txtMicroSatPassword"
        Me.txtMicroSatPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtMicroSatPassword.Size = New System.Drawing.Size(259, 26)
        Me.txtMicroSatPassword.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 36)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(52, 20)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Login:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 100)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(82, 20)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Password:"
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Enabled = False
        Me.cmdSave.Location = New System.Drawing.Point(663, 555)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(223, 33)
        Me.cmdSave.TabIndex = 4
        Me.cmdSave.Text = "Αποθήκευση"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(12, 555)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(217, 33)
        Me.cmdClose.TabIndex = 5
        Me.cmdClose.Text = "Επιστροφή"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdDeleteProvider
        '
        Me.cmdDeleteProvider.Location = New System.Drawing.Point(434, 13)
        Me.cmdDeleteProvider.Name = "cmdDeleteProvider"
        Me.cmdDeleteProvider.Size = New System.Drawing.Size(223, 33)
        Me.cmdDeleteProvider.TabIndex = 2
        Me.cmdDeleteProvider.Text = "Διαγραφή Παροχέα SMS"
        Me.cmdDeleteProvider.UseVisualStyleBackColor = True
        '
        'gbeasysmscy
        '
        Me.gbeasysmscy.Controls.Add(Me.Label17)
        Me.gbeasysmscy.Controls.Add(Me.txteasymsmcycostpersms)
        Me.gbeasysmscy.Controls.Add(Me.Label18)
        Me.gbeasysmscy.Controls.Add(Me.txteasymsmcyOriginator)
        Me.gbeasysmscy.Controls.Add(Me.Label19)
        Me.gbeasysmscy.Controls.Add(Me.lbleasysmscyProviderID)
        Me.gbeasysmscy.Controls.Add(Me.chkeasysmscyActive)
        Me.gbeasysmscy.Controls.Add(Me.chkeasysmscySetAsDefault)
        Me.gbeasysmscy.Controls.Add(Me.lnkeasysmscy)
        Me.gbeasysmscy.Controls.Add(Me.Label21)
        Me.gbeasysmscy.Controls.Add(Me.txteasymsmcyEmail)
        Me.gbeasysmscy.Controls.Add(Me.txteasymsmcyPassword)
        Me.gbeasysmscy.Controls.Add(Me.Label22)
        Me.gbeasysmscy.Controls.Add(Me.Label23)
        Me.gbeasysmscy.Location = New System.Drawing.Point(13, 102)
        Me.gbeasysmscy.Name = "gbeasysmscy"
        Me.gbeasysmscy.Size = New System.Drawing.Size(873, 244)
        Me.gbeasysmscy.TabIndex = 7
        Me.gbeasysmscy.TabStop = False
        Me.gbeasysmscy.Text = "easysmscy"
        Me.gbeasysmscy.Visible = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(8, 212)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(180, 20)
        Me.Label17.TabIndex = 25
        Me.Label17.Text = "Κόστος/SMS (σε Ευρώ):"
        '
        'txteasymsmcycostpersms
        '
        Me.txteasymsmcycostpersms.Location = New System.Drawing.Point(194, 209)
        Me.txteasymsmcycostpersms.Name = "txteasymsmcycostpersms"
        Me.txteasymsmcycostpersms.Size = New System.Drawing.Size(100, 26)
        Me.txteasymsmcycostpersms.TabIndex = 24
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(6, 142)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(191, 20)
        Me.Label18.TabIndex = 17
        Me.Label18.Text = "Αποστολέας Μηνύματος:"
        '
        'txteasymsmcyOriginator
        '
        Me.txteasymsmcyOriginator.Location = New System.Drawing.Point(203, 139)
        Me.txteasymsmcyOriginator.Name = "txteasymsmcyOriginator"
        Me.txteasymsmcyOriginator.Size = New System.Drawing.Size(100, 26)
        Me.txteasymsmcyOriginator.TabIndex = 18
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(309, 142)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(141, 20)
        Me.Label19.TabIndex = 19
        Me.Label19.Text = "(3-11 χαρακτήρες)"
        '
        'lbleasysmscyProviderID
        '
        Me.lbleasysmscyProviderID.AutoSize = True
        Me.lbleasysmscyProviderID.Location = New System.Drawing.Point(6, 215)
        Me.lbleasysmscyProviderID.Name = "lbleasysmscyProviderID"
        Me.lbleasysmscyProviderID.Size = New System.Drawing.Size(0, 20)
        Me.lbleasysmscyProviderID.TabIndex = 7
        Me.lbleasysmscyProviderID.Visible = False
        '
        'chkeasysmscyActive
        '
        Me.chkeasysmscyActive.AutoSize = True
        Me.chkeasysmscyActive.Location = New System.Drawing.Point(273, 179)
        Me.chkeasysmscyActive.Name = "chkeasysmscyActive"
        Me.chkeasysmscyActive.Size = New System.Drawing.Size(88, 24)
        Me.chkeasysmscyActive.TabIndex = 6
        Me.chkeasysmscyActive.Text = "Ενεργός"
        Me.chkeasysmscyActive.UseVisualStyleBackColor = True
        '
        'chkeasysmscySetAsDefault
        '
        Me.chkeasysmscySetAsDefault.AutoSize = True
        Me.chkeasysmscySetAsDefault.Location = New System.Drawing.Point(10, 179)
        Me.chkeasysmscySetAsDefault.Name = "chkeasysmscySetAsDefault"
        Me.chkeasysmscySetAsDefault.Size = New System.Drawing.Size(221, 24)
        Me.chkeasysmscySetAsDefault.TabIndex = 5
        Me.chkeasysmscySetAsDefault.Text = "Προεπιλεγμένος Παροχέας"
        Me.chkeasysmscySetAsDefault.UseVisualStyleBackColor = True
        '
        'lnkeasysmscy
        '
        Me.lnkeasysmscy.AutoSize = True
        Me.lnkeasysmscy.Location = New System.Drawing.Point(367, 215)
        Me.lnkeasysmscy.Name = "lnkeasysmscy"
        Me.lnkeasysmscy.Size = New System.Drawing.Size(201, 20)
        Me.lnkeasysmscy.TabIndex = 4
        Me.lnkeasysmscy.TabStop = True
        Me.lnkeasysmscy.Text = "http://www.easysmscy.com/"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(367, 33)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(500, 182)
        Me.Label21.TabIndex = 3
        Me.Label21.Text = resources.GetString("Label21.Text")
        '
        'txteasymsmcyEmail
        '
        Me.txteasymsmcyEmail.Location = New System.Drawing.Point(102, 33)
        Me.txteasymsmcyEmail.Name = "txteasymsmcyEmail"
        Me.txteasymsmcyEmail.Size = New System.Drawing.Size(259, 26)
        Me.txteasymsmcyEmail.TabIndex = 2
        '
        'txteasymsmcyPassword
        '
        Me.txteasymsmcyPassword.Location = New System.Drawing.Point(102, 97)
        Me.txteasymsmcyPassword.Name = "txteasymsmcyPassword"
        Me.txteasymsmcyPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txteasymsmcyPassword.Size = New System.Drawing.Size(259, 26)
        Me.txteasymsmcyPassword.TabIndex = 2
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(6, 36)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(57, 20)
        Me.Label22.TabIndex = 1
        Me.Label22.Text = "E-mail:"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(6, 100)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(71, 20)
        Me.Label23.TabIndex = 0
        Me.Label23.Text = "Κωδικός:"
        '
        'gbgtdigital
        '
        Me.gbgtdigital.Controls.Add(Me.Label20)
        Me.gbgtdigital.Controls.Add(Me.txtgtdigitalcostpersms)
        Me.gbgtdigital.Controls.Add(Me.Label24)
        Me.gbgtdigital.Controls.Add(Me.txtgtdigitalOriginator)
        Me.gbgtdigital.Controls.Add(Me.Label25)
        Me.gbgtdigital.Controls.Add(Me.lblgtdigitalProviderID)
        Me.gbgtdigital.Controls.Add(Me.chkgtdigitalActive)
        Me.gbgtdigital.Controls.Add(Me.chkgtdigitalSetAsDefault)
        Me.gbgtdigital.Controls.Add(Me.lnkgtdigital)
        Me.gbgtdigital.Controls.Add(Me.Label27)
        Me.gbgtdigital.Controls.Add(Me.txtgtdigitalEmail)
        Me.gbgtdigital.Controls.Add(Me.txtgtdigitalPassword)
        Me.gbgtdigital.Controls.Add(Me.Label28)
        Me.gbgtdigital.Controls.Add(Me.Label29)
        Me.gbgtdigital.Location = New System.Drawing.Point(13, 102)
        Me.gbgtdigital.Name = "gbgtdigital"
        Me.gbgtdigital.Size = New System.Drawing.Size(873, 244)
        Me.gbgtdigital.TabIndex = 8
        Me.gbgtdigital.TabStop = False
        Me.gbgtdigital.Text = "GTDIGITAL"
        Me.gbgtdigital.Visible = False
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(8, 212)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(180, 20)
        Me.Label20.TabIndex = 25
        Me.Label20.Text = "Κόστος/SMS (σε Ευρώ):"
        '
        'txtgtdigitalcostpersms
        '
        Me.txtgtdigitalcostpersms.Location = New System.Drawing.Point(194, 209)
        Me.txtgtdigitalcostpersms.Name = "txtgtdigitalcostpersms"
        Me.txtgtdigitalcostpersms.Size = New System.Drawing.Size(100, 26)
        Me.txtgtdigitalcostpersms.TabIndex = 24
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(6, 142)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(191, 20)
        Me.Label24.TabIndex = 17
        Me.Label24.Text = "Αποστολέας Μηνύματος:"
        '
        'txtgtdigitalOriginator
        '
        Me.txtgtdigitalOriginator.Location = New System.Drawing.Point(203, 139)
        Me.txtgtdigitalOriginator.Name = "txtgtdigitalOriginator"
        Me.txtgtdigitalOriginator.Size = New System.Drawing.Size(100, 26)
        Me.txtgtdigitalOriginator.TabIndex = 18
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(309, 142)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(141, 20)
        Me.Label25.TabIndex = 19
        Me.Label25.Text = "(3-11 χαρακτήρες)"
        '
        'lblgtdigitalProviderID
        '
        Me.lblgtdigitalProviderID.AutoSize = True
        Me.lblgtdigitalProviderID.Location = New System.Drawing.Point(6, 215)
        Me.lblgtdigitalProviderID.Name = "lblgtdigitalProviderID"
        Me.lblgtdigitalProviderID.Size = New System.Drawing.Size(0, 20)
        Me.lblgtdigitalProviderID.TabIndex = 7
        Me.lblgtdigitalProviderID.Visible = False
        '
        'chkgtdigitalActive
        '
        Me.chkgtdigitalActive.AutoSize = True
        Me.chkgtdigitalActive.Location = New System.Drawing.Point(273, 179)
        Me.chkgtdigitalActive.Name = "chkgtdigitalActive"
        Me.chkgtdigitalActive.Size = New System.Drawing.Size(88, 24)
        Me.chkgtdigitalActive.TabIndex = 6
        Me.chkgtdigitalActive.Text = "Ενεργός"
        Me.chkgtdigitalActive.UseVisualStyleBackColor = True
        '
        'chkgtdigitalSetAsDefault
        '
        Me.chkgtdigitalSetAsDefault.AutoSize = True
        Me.chkgtdigitalSetAsDefault.Location = New System.Drawing.Point(10, 179)
        Me.chkgtdigitalSetAsDefault.Name = "chkgtdigitalSetAsDefault"
        Me.chkgtdigitalSetAsDefault.Size = New System.Drawing.Size(221, 24)
        Me.chkgtdigitalSetAsDefault.TabIndex = 5
        Me.chkgtdigitalSetAsDefault.Text = "Προεπιλεγμένος Παροχέας"
        Me.chkgtdigitalSetAsDefault.UseVisualStyleBackColor = True
        '
        'lnkgtdigital
        '
        Me.lnkgtdigital.AutoSize = True
        Me.lnkgtdigital.Location = New System.Drawing.Point(367, 215)
        Me.lnkgtdigital.Name = "lnkgtdigital"
        Me.lnkgtdigital.Size = New System.Drawing.Size(329, 20)
        Me.lnkgtdigital.TabIndex = 4
        Me.lnkgtdigital.TabStop = True
        Me.lnkgtdigital.Text = "http://www.goldentelemedia.com/themmapps/"
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(367, 33)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(500, 182)
        Me.Label27.TabIndex = 3
        Me.Label27.Text = resources.GetString("Label27.Text")
        '
        'txtgtdigitalEmail
        '
        Me.txtgtdigitalEmail.Location = New System.Drawing.Point(102, 33)
        Me.txtgtdigitalEmail.Name = "txtgtdigitalEmail"
        Me.txtgtdigitalEmail.Size = New System.Drawing.Size(259, 26)
        Me.txtgtdigitalEmail.TabIndex = 2
        '
        'txtgtdigitalPassword
        '
        Me.txtgtdigitalPassword.Location = New System.Drawing.Point(102, 97)
        Me.txtgtdigitalPassword.Name = "txtgtdigitalPassword"
        Me.txtgtdigitalPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtgtdigitalPassword.Size = New System.Drawing.Size(259, 26)
        Me.txtgtdigitalPassword.TabIndex = 2
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(6, 36)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(89, 20)
        Me.Label28.TabIndex = 1
        Me.Label28.Text = "UserName:"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(6, 100)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(82, 20)
        Me.Label29.TabIndex = 0
        Me.Label29.Text = "Password:"
        '
        'gbWebSMS
        '
        Me.gbWebSMS.Controls.Add(Me.Label26)
        Me.gbWebSMS.Controls.Add(Me.txtWebSMScostpersms)
        Me.gbWebSMS.Controls.Add(Me.Label30)
        Me.gbWebSMS.Controls.Add(Me.txtWebSMSOriginator)
        Me.gbWebSMS.Controls.Add(Me.Label31)
        Me.gbWebSMS.Controls.Add(Me.lblWebSMSProviderID)
        Me.gbWebSMS.Controls.Add(Me.chkWebSMSActive)
        Me.gbWebSMS.Controls.Add(Me.chkWebSMSSetAsDefault)
        Me.gbWebSMS.Controls.Add(Me.lnkWebSMS)
        Me.gbWebSMS.Controls.Add(Me.Label33)
        Me.gbWebSMS.Controls.Add(Me.txtWebSMSEmail)
        Me.gbWebSMS.Controls.Add(Me.txtWebSMSPassword)
        Me.gbWebSMS.Controls.Add(Me.Label34)
        Me.gbWebSMS.Controls.Add(Me.Label35)
        Me.gbWebSMS.Location = New System.Drawing.Point(13, 102)
        Me.gbWebSMS.Name = "gbWebSMS"
        Me.gbWebSMS.Size = New System.Drawing.Size(873, 244)
        Me.gbWebSMS.TabIndex = 9
        Me.gbWebSMS.TabStop = False
        Me.gbWebSMS.Text = "WebSMS"
        Me.gbWebSMS.Visible = False
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(8, 212)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(180, 20)
        Me.Label26.TabIndex = 25
        Me.Label26.Text = "Κόστος/SMS (σε Ευρώ):"
        '
        'txtWebSMScostpersms
        '
        Me.txtWebSMScostpersms.Location = New System.Drawing.Point(194, 209)
        Me.txtWebSMScostpersms.Name = "txtWebSMScostpersms"
        Me.txtWebSMScostpersms.Size = New System.Drawing.Size(100, 26)
        Me.txtWebSMScostpersms.TabIndex = 24
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(6, 142)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(191, 20)
        Me.Label30.TabIndex = 17
        Me.Label30.Text = "Αποστολέας Μηνύματος:"
        '
        'txtWebSMSOriginator
        '
        Me.txtWebSMSOriginator.Location = New System.Drawing.Point(203, 139)
        Me.txtWebSMSOriginator.Name = "txtWebSMSOriginator"
        Me.txtWebSMSOriginator.Size = New System.Drawing.Size(100, 26)
        Me.txtWebSMSOriginator.TabIndex = 18
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(309, 142)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(141, 20)
        Me.Label31.TabIndex = 19
        Me.Label31.Text = "(3-11 χαρακτήρες)"
        '
        'lblWebSMSProviderID
        '
        Me.lblWebSMSProviderID.AutoSize = True
        Me.lblWebSMSProviderID.Location = New System.Drawing.Point(6, 215)
        Me.lblWebSMSProviderID.Name = "lblWebSMSProviderID"
        Me.lblWebSMSProviderID.Size = New System.Drawing.Size(0, 20)
        Me.lblWebSMSProviderID.TabIndex = 7
        Me.lblWebSMSProviderID.Visible = False
        '
        'chkWebSMSActive
        '
        Me.chkWebSMSActive.AutoSize = True
        Me.chkWebSMSActive.Location = New System.Drawing.Point(273, 179)
        Me.chkWebSMSActive.Name = "chkWebSMSActive"
        Me.chkWebSMSActive.Size = New System.Drawing.Size(88, 24)
        Me.chkWebSMSActive.TabIndex = 6
        Me.chkWebSMSActive.Text = "Ενεργός"
        Me.chkWebSMSActive.UseVisualStyleBackColor = True
        '
        'chkWebSMSSetAsDefault
        '
        Me.chkWebSMSSetAsDefault.AutoSize = True
        Me.chkWebSMSSetAsDefault.Location = New System.Drawing.Point(10, 179)
        Me.chkWebSMSSetAsDefault.Name = "chkWebSMSSetAsDefault"
        Me.chkWebSMSSetAsDefault.Size = New System.Drawing.Size(221, 24)
        Me.chkWebSMSSetAsDefault.TabIndex = 5
        Me.chkWebSMSSetAsDefault.Text = "Προεπιλεγμένος Παροχέας"
        Me.chkWebSMSSetAsDefault.UseVisualStyleBackColor = True
        '
        'lnkWebSMS
        '
        Me.lnkWebSMS.AutoSize = True
        Me.lnkWebSMS.Location = New System.Drawing.Point(367, 215)
        Me.lnkWebSMS.Name = "lnkWebSMS"
        Me.lnkWebSMS.Size = New System.Drawing.Size(209, 20)
        Me.lnkWebSMS.TabIndex = 4
        Me.lnkWebSMS.TabStop = True
        Me.lnkWebSMS.Text = "https://www.websms.com.cy/"
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(367, 33)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(500, 182)
        Me.Label33.TabIndex = 3
        Me.Label33.Text = resources.GetString("Label33.Text")
        '
        'txtWebSMSEmail
        '
        Me.txtWebSMSEmail.Location = New System.Drawing.Point(102, 33)
        Me.txtWebSMSEmail.Name = "txtWebSMSEmail"
        Me.txtWebSMSEmail.Size = New System.Drawing.Size(259, 26)
        Me.txtWebSMSEmail.TabIndex = 2
        '
        'txtWebSMSPassword
        '
        Me.txtWebSMSPassword.Location = New System.Drawing.Point(102, 97)
        Me.txtWebSMSPassword.Name = "txtWebSMSPassword"
        Me.txtWebSMSPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWebSMSPassword.Size = New System.Drawing.Size(259, 26)
        Me.txtWebSMSPassword.TabIndex = 2
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(6, 36)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(89, 20)
        Me.Label34.TabIndex = 1
        Me.Label34.Text = "UserName:"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(6, 100)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(82, 20)
        Me.Label35.TabIndex = 0
        Me.Label35.Text = "Password:"
        '
        'gbsendmesms
        '
        Me.gbsendmesms.Controls.Add(Me.Label32)
        Me.gbsendmesms.Controls.Add(Me.txtCostPerSMSsendmesms)
        Me.gbsendmesms.Controls.Add(Me.Label36)
        Me.gbsendmesms.Controls.Add(Me.txtsendmesmssender)
        Me.gbsendmesms.Controls.Add(Me.Label37)
        Me.gbsendmesms.Controls.Add(Me.lblsendmesmsProviderID)
        Me.gbsendmesms.Controls.Add(Me.chksendmesmsActive)
        Me.gbsendmesms.Controls.Add(Me.chksendmesmsSetAsDefault)
        Me.gbsendmesms.Controls.Add(Me.lnksendmesms)
        Me.gbsendmesms.Controls.Add(Me.Label39)
        Me.gbsendmesms.Controls.Add(Me.txtsendmesmsUserName)
        Me.gbsendmesms.Controls.Add(Me.txtsendmesmsPassword)
        Me.gbsendmesms.Controls.Add(Me.Label40)
        Me.gbsendmesms.Controls.Add(Me.Label41)
        Me.gbsendmesms.Location = New System.Drawing.Point(13, 102)
        Me.gbsendmesms.Name = "gbsendmesms"
        Me.gbsendmesms.Size = New System.Drawing.Size(873, 244)
        Me.gbsendmesms.TabIndex = 10
        Me.gbsendmesms.TabStop = False
        Me.gbsendmesms.Text = "sendmesms"
        Me.gbsendmesms.Visible = False
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(8, 212)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(180, 20)
        Me.Label32.TabIndex = 25
        Me.Label32.Text = "Κόστος/SMS (σε Ευρώ):"
        '
        'txtCostPerSMSsendmesms
        '
        Me.txtCostPerSMSsendmesms.Location = New System.Drawing.Point(194, 209)
        Me.txtCostPerSMSsendmesms.Name = "txtCostPerSMSsendmesms"
        Me.txtCostPerSMSsendmesms.Size = New System.Drawing.Size(100, 26)
        Me.txtCostPerSMSsendmesms.TabIndex = 24
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(6, 142)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(191, 20)
        Me.Label36.TabIndex = 17
        Me.Label36.Text = "Αποστολέας Μηνύματος:"
        '
        'txtsendmesmssender
        '
        Me.txtsendmesmssender.Location = New System.Drawing.Point(203, 139)
        Me.txtsendmesmssender.Name = "txtsendmesmssender"
        Me.txtsendmesmssender.Size = New System.Drawing.Size(100, 26)
        Me.txtsendmesmssender.TabIndex = 18
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(309, 142)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(141, 20)
        Me.Label37.TabIndex = 19
        Me.Label37.Text = "(3-11 χαρακτήρες)"
        '
        'lblsendmesmsProviderID
        '
        Me.lblsendmesmsProviderID.AutoSize = True
        Me.lblsendmesmsProviderID.Location = New System.Drawing.Point(6, 215)
        Me.lblsendmesmsProviderID.Name = "lblsendmesmsProviderID"
        Me.lblsendmesmsProviderID.Size = New System.Drawing.Size(0, 20)
        Me.lblsendmesmsProviderID.TabIndex = 7
        Me.lblsendmesmsProviderID.Visible = False
        '
        'chksendmesmsActive
        '
        Me.chksendmesmsActive.AutoSize = True
        Me.chksendmesmsActive.Location = New System.Drawing.Point(273, 179)
        Me.chksendmesmsActive.Name = "chksendmesmsActive"
        Me.chksendmesmsActive.Size = New System.Drawing.Size(88, 24)
        Me.chksendmesmsActive.TabIndex = 6
        Me.chksendmesmsActive.Text = "Ενεργός"
        Me.chksendmesmsActive.UseVisualStyleBackColor = True
        '
        'chksendmesmsSetAsDefault
        '
        Me.chksendmesmsSetAsDefault.AutoSize = True
        Me.chksendmesmsSetAsDefault.Location = New System.Drawing.Point(10, 179)
        Me.chksendmesmsSetAsDefault.Name = "chksendmesmsSetAsDefault"
        Me.chksendmesmsSetAsDefault.Size = New System.Drawing.Size(221, 24)
        Me.chksendmesmsSetAsDefault.TabIndex = 5
        Me.chksendmesmsSetAsDefault.Text = "Προεπιλεγμένος Παροχέας"
        Me.chksendmesmsSetAsDefault.UseVisualStyleBackColor = True
        '
        'lnksendmesms
        '
        Me.lnksendmesms.AutoSize = True
        Me.lnksendmesms.Location = New System.Drawing.Point(367, 215)
        Me.lnksendmesms.Name = "lnksendmesms"
        Me.lnksendmesms.Size = New System.Drawing.Size(161, 20)
        Me.lnksendmesms.TabIndex = 4
        Me.lnksendmesms.TabStop = True
        Me.lnksendmesms.Text = "http://sendmesms.eu/"
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(367, 33)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(500, 182)
        Me.Label39.TabIndex = 3
        Me.Label39.Text = resources.GetString("Label39.Text")
        '
        'txtsendmesmsUserName
        '
        Me.txtsendmesmsUserName.Location = New System.Drawing.Point(102, 33)
        Me.txtsendmesmsUserName.Name = "txtsendmesmsUserName"
        Me.txtsendmesmsUserName.Size = New System.Drawing.Size(259, 26)
        Me.txtsendmesmsUserName.TabIndex = 2
        '
        'txtsendmesmsPassword
        '
        Me.txtsendmesmsPassword.Location = New System.Drawing.Point(102, 97)
        Me.txtsendmesmsPassword.Name = "txtsendmesmsPassword"
        Me.txtsendmesmsPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtsendmesmsPassword.Size = New System.Drawing.Size(259, 26)
        Me.txtsendmesmsPassword.TabIndex = 2
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(6, 36)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(52, 20)
        Me.Label40.TabIndex = 1
        Me.Label40.Text = "Login:"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(6, 100)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(82, 20)
        Me.Label41.TabIndex = 0
        Me.Label41.Text = "Password:"
        '
        'frmSMSsettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(898, 600)
        Me.Controls.Add(Me.gbCyta)
        Me.Controls.Add(Me.gbsendmesms)
        Me.Controls.Add(Me.gbMicroSat)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdAddProvider)
        Me.Controls.Add(Me.cmdDeleteProvider)
        Me.Controls.Add(Me.cmdEditProvider)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbSMSPROVIDER)
        Me.Controls.Add(Me.gbWebSMS)
        Me.Controls.Add(Me.gbgtdigital)
        Me.Controls.Add(Me.gbeasysmscy)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmSMSsettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ρυθμίσεις SMS"
        Me.gbCyta.ResumeLayout(False)
        Me.gbCyta.PerformLayout()
        Me.gbCytaSettings.ResumeLayout(False)
        Me.gbCytaSettings.PerformLayout()
        Me.gbMicroSat.ResumeLayout(False)
        Me.gbMicroSat.PerformLayout()
        Me.gbeasysmscy.ResumeLayout(False)
        Me.gbeasysmscy.PerformLayout()
        Me.gbgtdigital.ResumeLayout(False)
        Me.gbgtdigital.PerformLayout()
        Me.gbWebSMS.ResumeLayout(False)
        Me.gbWebSMS.PerformLayout()
        Me.gbsendmesms.ResumeLayout(False)
        Me.gbsendmesms.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
