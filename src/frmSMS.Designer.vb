Partial Class frmSMS
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItem_Settings = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_ProviderSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Settings_EditPhoneNumbers = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Settings_EditGroups = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdSend = New System.Windows.Forms.Button()
        Me.cbSMSPROVIDER = New System.Windows.Forms.ComboBox()
        Me.gbMicroSat = New System.Windows.Forms.GroupBox()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.lblMicroSatCreditsLogsForMessage = New System.Windows.Forms.Label()
        Me.lblMicroSatCreditsLogsForBatch = New System.Windows.Forms.Label()
        Me.lblMicroSatCredits = New System.Windows.Forms.Label()
        Me.lblMicroSMSCost = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tvContacts = New System.Windows.Forms.TreeView()
        Me.rbDefault = New System.Windows.Forms.RadioButton()
        Me.rbStudent = New System.Windows.Forms.RadioButton()
        Me.rbFather = New System.Windows.Forms.RadioButton()
        Me.rbMother = New System.Windows.Forms.RadioButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblTotalRecepients = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblSingleRecepients = New System.Windows.Forms.Label()
        Me.txtSMS = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblChars = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblCharsLeft = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblSMSperMessage = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblTotalSMS = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblCost = New System.Windows.Forms.Label()
        Me.gbCyta = New System.Windows.Forms.GroupBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.lblCytaRemainingBalance = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.lblCytaCost = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtExtraNumbers = New System.Windows.Forms.TextBox()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.bwRefreshMicrosatCredits = New System.ComponentModel.BackgroundWorker()
        Me.gbeasysmscy = New System.Windows.Forms.GroupBox()
        Me.ProgressBar3 = New System.Windows.Forms.ProgressBar()
        Me.lbleasysmsbalance = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.lbleasysmscostpersms = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.bwRefresheasysmscyCBalance = New System.ComponentModel.BackgroundWorker()
        Me.gbgtdigital = New System.Windows.Forms.GroupBox()
        Me.ProgressBar4 = New System.Windows.Forms.ProgressBar()
        Me.lblgtdigitalCredits = New System.Windows.Forms.Label()
        Me.lblgtdigitalCost = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.gbWebSMS = New System.Windows.Forms.GroupBox()
        Me.ProgressBar5 = New System.Windows.Forms.ProgressBar()
        Me.lblWebSMSCredits = New System.Windows.Forms.Label()
        Me.lblWebSMSCost = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.gbsendmesms = New System.Windows.Forms.GroupBox()
        Me.ProgressBar6 = New System.Windows.Forms.ProgressBar()
        Me.lblsendmesmsCreditsLogsForMessage = New System.Windows.Forms.Label()
        Me.lblsendmesmsCreditsLogsForBatch = New System.Windows.Forms.Label()
        Me.lblsendmesmsCredits = New System.Windows.Forms.Label()
        Me.lblsendmesmsCost = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.bwRefreshsendmesmsCredits = New System.ComponentModel.BackgroundWorker()
        Me.txtAMs = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblEnableSentSMSBYAM = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.gbMicroSat.SuspendLayout()
        Me.gbCyta.SuspendLayout()
        Me.gbeasysmscy.SuspendLayout()
        Me.gbgtdigital.SuspendLayout()
        Me.gbWebSMS.SuspendLayout()
        Me.gbsendmesms.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_Settings})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(9, 3, 0, 3)
        Me.MenuStrip1.Size = New System.Drawing.Size(994, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItem_Settings
        '
        Me.ToolStripMenuItem_Settings.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_ProviderSettings, Me.ToolStripMenuItem_Settings_EditPhoneNumbers, Me.ToolStripMenuItem_Settings_EditGroups})
        Me.ToolStripMenuItem_Settings.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.ToolStripMenuItem_Settings.Name = "ToolStripMenuItem_Settings"
        Me.ToolStripMenuItem_Settings.Size = New System.Drawing.Size(89, 25)
        Me.ToolStripMenuItem_Settings.Text = "Ρυθμίσεις"
        Me.ToolStripMenuItem_Settings.Visible = False
        '
        'ToolStripMenuItem_ProviderSettings
        '
        Me.ToolStripMenuItem_ProviderSettings.Name = "ToolStripMenuItem_ProviderSettings"
        Me.ToolStripMenuItem_ProviderSettings.Size = New System.Drawing.Size(263, 26)
        Me.ToolStripMenuItem_ProviderSettings.Text = "Ρυθμίσεις Παροχέων SMS"
        '
        'ToolStripMenuItem_Settings_EditPhoneNumbers
        '
        Me.ToolStripMenuItem_Settings_EditPhoneNumbers.Name = "ToolStripMenuItem_Settings_EditPhoneNumbers"
        Me.ToolStripMenuItem_Settings_EditPhoneNumbers.Size = New System.Drawing.Size(263, 26)
        Me.ToolStripMenuItem_Settings_EditPhoneNumbers.Text = "Επεξεργασία Τηλεφώνων"
        '
        'ToolStripMenuItem_Settings_EditGroups
        '
        Me.ToolStripMenuItem_Settings_EditGroups.Name = "ToolStripMenuItem_Settings_EditGroups"
        Me.ToolStripMenuItem_Settings_EditGroups.Size = New System.Drawing.Size(263, 26)
        Me.ToolStripMenuItem_Settings_EditGroups.Text = "Επεξεργασία Ομάδων"
        '
        'cmdSend
        '
        Me.cmdSend.Location = New System.Drawing.Point(836, 532)
        Me.cmdSend.Name = "cmdSend"
        Me.cmdSend.Size = New System.Drawing.Size(139, 34)
        Me.cmdSend.TabIndex = 1
        Me.cmdSend.Text = "Αποστολή"
        Me.cmdSend.UseVisualStyleBackColor = True
        '
        'cbSMSPROVIDER
        '
        Me.cbSMSPROVIDER.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSMSPROVIDER.FormattingEnabled = True
        Me.cbSMSPROVIDER.Location = New System.Drawing.Point(167, 47)
        Me.cbSMSPROVIDER.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbSMSPROVIDER.Name = "cbSMSPROVIDER"
        Me.cbSMSPROVIDER.Size = New System.Drawing.Size(180, 28)
        Me.cbSMSPROVIDER.TabIndex = 2
        '
        'gbMicroSat
        '
        Me.gbMicroSat.Controls.Add(Me.ProgressBar2)
        Me.gbMicroSat.Controls.Add(Me.lblMicroSatCreditsLogsForMessage)
        Me.gbMicroSat.Controls.Add(Me.lblMicroSatCreditsLogsForBatch)
        Me.gbMicroSat.Controls.Add(Me.lblMicroSatCredits)
        Me.gbMicroSat.Controls.Add(Me.lblMicroSMSCost)
        Me.gbMicroSat.Controls.Add(Me.Label7)
        Me.gbMicroSat.Controls.Add(Me.Label20)
        Me.gbMicroSat.Controls.Add(Me.Label4)
        Me.gbMicroSat.Controls.Add(Me.Label2)
        Me.gbMicroSat.Controls.Add(Me.Label6)
        Me.gbMicroSat.Controls.Add(Me.Label3)
        Me.gbMicroSat.Controls.Add(Me.Label1)
        Me.gbMicroSat.Location = New System.Drawing.Point(17, 83)
        Me.gbMicroSat.Name = "gbMicroSat"
        Me.gbMicroSat.Size = New System.Drawing.Size(441, 167)
        Me.gbMicroSat.TabIndex = 4
        Me.gbMicroSat.TabStop = False
        Me.gbMicroSat.Text = "MicroSat"
        Me.gbMicroSat.Visible = False
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(220, 25)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(179, 19)
        Me.ProgressBar2.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar2.TabIndex = 33
        '
        'lblMicroSatCreditsLogsForMessage
        '
        Me.lblMicroSatCreditsLogsForMessage.AutoSize = True
        Me.lblMicroSatCreditsLogsForMessage.Location = New System.Drawing.Point(216, 89)
        Me.lblMicroSatCreditsLogsForMessage.Name = "lblMicroSatCreditsLogsForMessage"
        Me.lblMicroSatCreditsLogsForMessage.Size = New System.Drawing.Size(183, 20)
        Me.lblMicroSatCreditsLogsForMessage.TabIndex = 6
        Me.lblMicroSatCreditsLogsForMessage.Text = "Δεν μπορεί να ανακτηθεί"
        Me.lblMicroSatCreditsLogsForMessage.Visible = False
        '
        'lblMicroSatCreditsLogsForBatch
        '
        Me.lblMicroSatCreditsLogsForBatch.AutoSize = True
        Me.lblMicroSatCreditsLogsForBatch.Location = New System.Drawing.Point(216, 69)
        Me.lblMicroSatCreditsLogsForBatch.Name = "lblMicroSatCreditsLogsForBatch"
        Me.lblMicroSatCreditsLogsForBatch.Size = New System.Drawing.Size(183, 20)
        Me.lblMicroSatCreditsLogsForBatch.TabIndex = 6
        Me.lblMicroSatCreditsLogsForBatch.Text = "Δεν μπορεί να ανακτηθεί"
        Me.lblMicroSatCreditsLogsForBatch.Visible = False
        '
        'lblMicroSatCredits
        '
        Me.lblMicroSatCredits.AutoSize = True
        Me.lblMicroSatCredits.Location = New System.Drawing.Point(216, 22)
        Me.lblMicroSatCredits.Name = "lblMicroSatCredits"
        Me.lblMicroSatCredits.Size = New System.Drawing.Size(183, 20)
        Me.lblMicroSatCredits.TabIndex = 6
        Me.lblMicroSatCredits.Text = "Δεν μπορεί να ανακτηθεί"
        '
        'lblMicroSMSCost
        '
        Me.lblMicroSMSCost.AutoSize = True
        Me.lblMicroSMSCost.Location = New System.Drawing.Point(189, 49)
        Me.lblMicroSMSCost.Name = "lblMicroSMSCost"
        Me.lblMicroSMSCost.Size = New System.Drawing.Size(18, 20)
        Me.lblMicroSMSCost.TabIndex = 1
        Me.lblMicroSMSCost.Text = "0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(192, 89)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(18, 20)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "€"
        Me.Label7.Visible = False
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(27, 49)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(159, 20)
        Me.Label20.TabIndex = 0
        Me.Label20.Text = "Κόστος/SMS (Ευρώ):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(192, 69)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(18, 20)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "€"
        Me.Label4.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(192, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(18, 20)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "€"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 89)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(188, 20)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Credits logs for Message:"
        Me.Label6.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 69)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(163, 20)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Credits logs for batch:"
        Me.Label3.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(180, 20)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Υπόλοιπο Λογαριασμού:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(13, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(147, 20)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Επιλέξτε Παροχέα:"
        '
        'tvContacts
        '
        Me.tvContacts.AllowDrop = True
        Me.tvContacts.CheckBoxes = True
        Me.tvContacts.Location = New System.Drawing.Point(465, 83)
        Me.tvContacts.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tvContacts.Name = "tvContacts"
        Me.tvContacts.Size = New System.Drawing.Size(511, 167)
        Me.tvContacts.TabIndex = 8
        '
        'rbDefault
        '
        Me.rbDefault.AutoSize = True
        Me.rbDefault.Checked = True
        Me.rbDefault.Location = New System.Drawing.Point(465, 258)
        Me.rbDefault.Name = "rbDefault"
        Me.rbDefault.Size = New System.Drawing.Size(135, 24)
        Me.rbDefault.TabIndex = 9
        Me.rbDefault.TabStop = True
        Me.rbDefault.Tag = "0"
        Me.rbDefault.Text = "Προεπιλεγμένο"
        Me.rbDefault.UseVisualStyleBackColor = True
        '
        'rbStudent
        '
        Me.rbStudent.AutoSize = True
        Me.rbStudent.Location = New System.Drawing.Point(638, 258)
        Me.rbStudent.Name = "rbStudent"
        Me.rbStudent.Size = New System.Drawing.Size(85, 24)
        Me.rbStudent.TabIndex = 9
        Me.rbStudent.Tag = "1"
        Me.rbStudent.Text = "Μαθητή"
        Me.rbStudent.UseVisualStyleBackColor = True
        '
        'rbFather
        '
        Me.rbFather.AutoSize = True
        Me.rbFather.Location = New System.Drawing.Point(761, 258)
        Me.rbFather.Name = "rbFather"
        Me.rbFather.Size = New System.Drawing.Size(83, 24)
        Me.rbFather.TabIndex = 9
        Me.rbFather.Tag = "2"
        Me.rbFather.Text = "Πατέρα"
        Me.rbFather.UseVisualStyleBackColor = True
        '
        'rbMother
        '
        Me.rbMother.AutoSize = True
        Me.rbMother.Location = New System.Drawing.Point(882, 254)
        Me.rbMother.Name = "rbMother"
        Me.rbMother.Size = New System.Drawing.Size(93, 24)
        Me.rbMother.TabIndex = 9
        Me.rbMother.Tag = "3"
        Me.rbMother.Text = "Μητέρας"
        Me.rbMother.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(461, 285)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(162, 20)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Σύνολο Παραληπτών:"
        '
        'lblTotalRecepients
        '
        Me.lblTotalRecepients.AutoSize = True
        Me.lblTotalRecepients.Location = New System.Drawing.Point(648, 285)
        Me.lblTotalRecepients.Name = "lblTotalRecepients"
        Me.lblTotalRecepients.Size = New System.Drawing.Size(57, 20)
        Me.lblTotalRecepients.TabIndex = 11
        Me.lblTotalRecepients.Text = "Label9"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(723, 285)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(181, 20)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "Μοναδικοί Παραλήπτες:"
        '
        'lblSingleRecepients
        '
        Me.lblSingleRecepients.AutoSize = True
        Me.lblSingleRecepients.Location = New System.Drawing.Point(910, 285)
        Me.lblSingleRecepients.Name = "lblSingleRecepients"
        Me.lblSingleRecepients.Size = New System.Drawing.Size(66, 20)
        Me.lblSingleRecepients.TabIndex = 13
        Me.lblSingleRecepients.Text = "Label10"
        '
        'txtSMS
        '
        Me.txtSMS.Location = New System.Drawing.Point(17, 405)
        Me.txtSMS.Multiline = True
        Me.txtSMS.Name = "txtSMS"
        Me.txtSMS.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSMS.Size = New System.Drawing.Size(958, 121)
        Me.txtSMS.TabIndex = 16
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(23, 382)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(65, 20)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "Μήνυμα"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(465, 56)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(176, 20)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "Επιλέξτε Παραλήπτες:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(13, 539)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(103, 20)
        Me.Label12.TabIndex = 18
        Me.Label12.Text = "Χαρακτήρες:"
        '
        'lblChars
        '
        Me.lblChars.AutoSize = True
        Me.lblChars.Location = New System.Drawing.Point(120, 539)
        Me.lblChars.Name = "lblChars"
        Me.lblChars.Size = New System.Drawing.Size(18, 20)
        Me.lblChars.TabIndex = 19
        Me.lblChars.Text = "0"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(163, 539)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(91, 20)
        Me.Label13.TabIndex = 20
        Me.Label13.Text = "Απομένουν:"
        '
        'lblCharsLeft
        '
        Me.lblCharsLeft.AutoSize = True
        Me.lblCharsLeft.Location = New System.Drawing.Point(260, 539)
        Me.lblCharsLeft.Name = "lblCharsLeft"
        Me.lblCharsLeft.Size = New System.Drawing.Size(18, 20)
        Me.lblCharsLeft.TabIndex = 21
        Me.lblCharsLeft.Text = "0"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(302, 539)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(108, 20)
        Me.Label14.TabIndex = 22
        Me.Label14.Text = "SMS/Μήνυμα:"
        '
        'lblSMSperMessage
        '
        Me.lblSMSperMessage.AutoSize = True
        Me.lblSMSperMessage.Location = New System.Drawing.Point(416, 539)
        Me.lblSMSperMessage.Name = "lblSMSperMessage"
        Me.lblSMSperMessage.Size = New System.Drawing.Size(18, 20)
        Me.lblSMSperMessage.TabIndex = 23
        Me.lblSMSperMessage.Text = "1"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(440, 539)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(152, 20)
        Me.Label15.TabIndex = 24
        Me.Label15.Text = "Σύνολο Μηνυμάτων:"
        '
        'lblTotalSMS
        '
        Me.lblTotalSMS.AutoSize = True
        Me.lblTotalSMS.Location = New System.Drawing.Point(598, 539)
        Me.lblTotalSMS.Name = "lblTotalSMS"
        Me.lblTotalSMS.Size = New System.Drawing.Size(18, 20)
        Me.lblTotalSMS.TabIndex = 25
        Me.lblTotalSMS.Text = "0"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(648, 539)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(120, 20)
        Me.Label16.TabIndex = 26
        Me.Label16.Text = "Κόστος (Ευρώ):"
        '
        'lblCost
        '
        Me.lblCost.AutoSize = True
        Me.lblCost.Location = New System.Drawing.Point(774, 539)
        Me.lblCost.Name = "lblCost"
        Me.lblCost.Size = New System.Drawing.Size(18, 20)
        Me.lblCost.TabIndex = 27
        Me.lblCost.Text = "0"
        '
        'gbCyta
        '
        Me.gbCyta.Controls.Add(Me.ProgressBar1)
        Me.gbCyta.Controls.Add(Me.lblCytaRemainingBalance)
        Me.gbCyta.Controls.Add(Me.Label19)
        Me.gbCyta.Controls.Add(Me.lblCytaCost)
        Me.gbCyta.Controls.Add(Me.Label17)
        Me.gbCyta.Location = New System.Drawing.Point(17, 83)
        Me.gbCyta.Name = "gbCyta"
        Me.gbCyta.Size = New System.Drawing.Size(441, 167)
        Me.gbCyta.TabIndex = 28
        Me.gbCyta.TabStop = False
        Me.gbCyta.Text = "CYTA"
        Me.gbCyta.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(98, 67)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(102, 19)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 32
        '
        'lblCytaRemainingBalance
        '
        Me.lblCytaRemainingBalance.AutoSize = True
        Me.lblCytaRemainingBalance.Location = New System.Drawing.Point(94, 66)
        Me.lblCytaRemainingBalance.Name = "lblCytaRemainingBalance"
        Me.lblCytaRemainingBalance.Size = New System.Drawing.Size(106, 20)
        Me.lblCytaRemainingBalance.TabIndex = 3
        Me.lblCytaRemainingBalance.Text = "Υπολογίζεται"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(6, 66)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(82, 20)
        Me.Label19.TabIndex = 2
        Me.Label19.Text = "Υπόλοιπο:"
        '
        'lblCytaCost
        '
        Me.lblCytaCost.AutoSize = True
        Me.lblCytaCost.Location = New System.Drawing.Point(168, 32)
        Me.lblCytaCost.Name = "lblCytaCost"
        Me.lblCytaCost.Size = New System.Drawing.Size(18, 20)
        Me.lblCytaCost.TabIndex = 1
        Me.lblCytaCost.Text = "0"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(6, 32)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(159, 20)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "Κόστος/SMS (Ευρώ):"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(17, 308)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(442, 46)
        Me.Label18.TabIndex = 29
        Me.Label18.Text = "Πληκτρολογήστε αριθμούς που δεν είναι στη βάση δεδομένων. Χωρίστε τους με ερωτημα" &
    "τικό "";"""
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtExtraNumbers
        '
        Me.txtExtraNumbers.Location = New System.Drawing.Point(465, 308)
        Me.txtExtraNumbers.Multiline = True
        Me.txtExtraNumbers.Name = "txtExtraNumbers"
        Me.txtExtraNumbers.Size = New System.Drawing.Size(510, 38)
        Me.txtExtraNumbers.TabIndex = 30
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(365, 47)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(51, 28)
        Me.WebBrowser1.TabIndex = 31
        Me.WebBrowser1.Visible = False
        '
        'bwRefreshMicrosatCredits
        '
        '
        'gbeasysmscy
        '
        Me.gbeasysmscy.Controls.Add(Me.ProgressBar3)
        Me.gbeasysmscy.Controls.Add(Me.lbleasysmsbalance)
        Me.gbeasysmscy.Controls.Add(Me.Label22)
        Me.gbeasysmscy.Controls.Add(Me.lbleasysmscostpersms)
        Me.gbeasysmscy.Controls.Add(Me.Label24)
        Me.gbeasysmscy.Location = New System.Drawing.Point(17, 83)
        Me.gbeasysmscy.Name = "gbeasysmscy"
        Me.gbeasysmscy.Size = New System.Drawing.Size(441, 167)
        Me.gbeasysmscy.TabIndex = 33
        Me.gbeasysmscy.TabStop = False
        Me.gbeasysmscy.Text = "easysmscy"
        Me.gbeasysmscy.Visible = False
        '
        'ProgressBar3
        '
        Me.ProgressBar3.Location = New System.Drawing.Point(94, 69)
        Me.ProgressBar3.Name = "ProgressBar3"
        Me.ProgressBar3.Size = New System.Drawing.Size(102, 19)
        Me.ProgressBar3.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar3.TabIndex = 32
        '
        'lbleasysmsbalance
        '
        Me.lbleasysmsbalance.AutoSize = True
        Me.lbleasysmsbalance.Location = New System.Drawing.Point(94, 66)
        Me.lbleasysmsbalance.Name = "lbleasysmsbalance"
        Me.lbleasysmsbalance.Size = New System.Drawing.Size(106, 20)
        Me.lbleasysmsbalance.TabIndex = 3
        Me.lbleasysmsbalance.Text = "Υπολογίζεται"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(6, 66)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(82, 20)
        Me.Label22.TabIndex = 2
        Me.Label22.Text = "Υπόλοιπο:"
        '
        'lbleasysmscostpersms
        '
        Me.lbleasysmscostpersms.AutoSize = True
        Me.lbleasysmscostpersms.Location = New System.Drawing.Point(168, 32)
        Me.lbleasysmscostpersms.Name = "lbleasysmscostpersms"
        Me.lbleasysmscostpersms.Size = New System.Drawing.Size(18, 20)
        Me.lbleasysmscostpersms.TabIndex = 1
        Me.lbleasysmscostpersms.Text = "0"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(6, 32)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(159, 20)
        Me.Label24.TabIndex = 0
        Me.Label24.Text = "Κόστος/SMS (Ευρώ):"
        '
        'gbgtdigital
        '
        Me.gbgtdigital.Controls.Add(Me.ProgressBar4)
        Me.gbgtdigital.Controls.Add(Me.lblgtdigitalCredits)
        Me.gbgtdigital.Controls.Add(Me.lblgtdigitalCost)
        Me.gbgtdigital.Controls.Add(Me.Label28)
        Me.gbgtdigital.Controls.Add(Me.Label30)
        Me.gbgtdigital.Controls.Add(Me.Label33)
        Me.gbgtdigital.Location = New System.Drawing.Point(17, 83)
        Me.gbgtdigital.Name = "gbgtdigital"
        Me.gbgtdigital.Size = New System.Drawing.Size(441, 167)
        Me.gbgtdigital.TabIndex = 34
        Me.gbgtdigital.TabStop = False
        Me.gbgtdigital.Text = "GTDIGITAL"
        Me.gbgtdigital.Visible = False
        '
        'ProgressBar4
        '
        Me.ProgressBar4.Location = New System.Drawing.Point(192, 25)
        Me.ProgressBar4.Name = "ProgressBar4"
        Me.ProgressBar4.Size = New System.Drawing.Size(179, 19)
        Me.ProgressBar4.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar4.TabIndex = 33
        '
        'lblgtdigitalCredits
        '
        Me.lblgtdigitalCredits.AutoSize = True
        Me.lblgtdigitalCredits.Location = New System.Drawing.Point(189, 22)
        Me.lblgtdigitalCredits.Name = "lblgtdigitalCredits"
        Me.lblgtdigitalCredits.Size = New System.Drawing.Size(183, 20)
        Me.lblgtdigitalCredits.TabIndex = 6
        Me.lblgtdigitalCredits.Text = "Δεν μπορεί να ανακτηθεί"
        '
        'lblgtdigitalCost
        '
        Me.lblgtdigitalCost.AutoSize = True
        Me.lblgtdigitalCost.Location = New System.Drawing.Point(189, 49)
        Me.lblgtdigitalCost.Name = "lblgtdigitalCost"
        Me.lblgtdigitalCost.Size = New System.Drawing.Size(18, 20)
        Me.lblgtdigitalCost.TabIndex = 1
        Me.lblgtdigitalCost.Text = "0"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(27, 49)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(159, 20)
        Me.Label28.TabIndex = 0
        Me.Label28.Text = "Κόστος/SMS (Ευρώ):"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(313, 22)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(44, 20)
        Me.Label30.TabIndex = 5
        Me.Label30.Text = "SMS"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(6, 22)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(180, 20)
        Me.Label33.TabIndex = 4
        Me.Label33.Text = "Υπόλοιπο Λογαριασμού:"
        '
        'gbWebSMS
        '
        Me.gbWebSMS.Controls.Add(Me.ProgressBar5)
        Me.gbWebSMS.Controls.Add(Me.lblWebSMSCredits)
        Me.gbWebSMS.Controls.Add(Me.lblWebSMSCost)
        Me.gbWebSMS.Controls.Add(Me.Label25)
        Me.gbWebSMS.Controls.Add(Me.Label26)
        Me.gbWebSMS.Controls.Add(Me.Label27)
        Me.gbWebSMS.Location = New System.Drawing.Point(17, 83)
        Me.gbWebSMS.Name = "gbWebSMS"
        Me.gbWebSMS.Size = New System.Drawing.Size(441, 167)
        Me.gbWebSMS.TabIndex = 35
        Me.gbWebSMS.TabStop = False
        Me.gbWebSMS.Text = "WebSMS"
        Me.gbWebSMS.Visible = False
        '
        'ProgressBar5
        '
        Me.ProgressBar5.Location = New System.Drawing.Point(192, 25)
        Me.ProgressBar5.Name = "ProgressBar5"
        Me.ProgressBar5.Size = New System.Drawing.Size(179, 19)
        Me.ProgressBar5.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar5.TabIndex = 33
        '
        'lblWebSMSCredits
        '
        Me.lblWebSMSCredits.AutoSize = True
        Me.lblWebSMSCredits.Location = New System.Drawing.Point(189, 22)
        Me.lblWebSMSCredits.Name = "lblWebSMSCredits"
        Me.lblWebSMSCredits.Size = New System.Drawing.Size(183, 20)
        Me.lblWebSMSCredits.TabIndex = 6
        Me.lblWebSMSCredits.Text = "Δεν μπορεί να ανακτηθεί"
        '
        'lblWebSMSCost
        '
        Me.lblWebSMSCost.AutoSize = True
        Me.lblWebSMSCost.Location = New System.Drawing.Point(189, 49)
        Me.lblWebSMSCost.Name = "lblWebSMSCost"
        Me.lblWebSMSCost.Size = New System.Drawing.Size(18, 20)
        Me.lblWebSMSCost.TabIndex = 1
        Me.lblWebSMSCost.Text = "0"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(27, 49)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(159, 20)
        Me.Label25.TabIndex = 0
        Me.Label25.Text = "Κόστος/SMS (Ευρώ):"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(313, 22)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(44, 20)
        Me.Label26.TabIndex = 5
        Me.Label26.Text = "SMS"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(6, 22)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(180, 20)
        Me.Label27.TabIndex = 4
        Me.Label27.Text = "Υπόλοιπο Λογαριασμού:"
        '
        'gbsendmesms
        '
        Me.gbsendmesms.Controls.Add(Me.ProgressBar6)
        Me.gbsendmesms.Controls.Add(Me.lblsendmesmsCreditsLogsForMessage)
        Me.gbsendmesms.Controls.Add(Me.lblsendmesmsCreditsLogsForBatch)
        Me.gbsendmesms.Controls.Add(Me.lblsendmesmsCredits)
        Me.gbsendmesms.Controls.Add(Me.lblsendmesmsCost)
        Me.gbsendmesms.Controls.Add(Me.Label32)
        Me.gbsendmesms.Controls.Add(Me.Label34)
        Me.gbsendmesms.Controls.Add(Me.Label35)
        Me.gbsendmesms.Controls.Add(Me.Label36)
        Me.gbsendmesms.Controls.Add(Me.Label37)
        Me.gbsendmesms.Controls.Add(Me.Label38)
        Me.gbsendmesms.Controls.Add(Me.Label39)
        Me.gbsendmesms.Location = New System.Drawing.Point(17, 83)
        Me.gbsendmesms.Name = "gbsendmesms"
        Me.gbsendmesms.Size = New System.Drawing.Size(441, 167)
        Me.gbsendmesms.TabIndex = 36
        Me.gbsendmesms.TabStop = False
        Me.gbsendmesms.Text = "sendmesms"
        Me.gbsendmesms.Visible = False
        '
        'ProgressBar6
        '
        Me.ProgressBar6.Location = New System.Drawing.Point(216, 23)
        Me.ProgressBar6.Name = "ProgressBar6"
        Me.ProgressBar6.Size = New System.Drawing.Size(179, 19)
        Me.ProgressBar6.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar6.TabIndex = 33
        '
        'lblsendmesmsCreditsLogsForMessage
        '
        Me.lblsendmesmsCreditsLogsForMessage.AutoSize = True
        Me.lblsendmesmsCreditsLogsForMessage.Location = New System.Drawing.Point(216, 89)
        Me.lblsendmesmsCreditsLogsForMessage.Name = "lblsendmesmsCreditsLogsForMessage"
        Me.lblsendmesmsCreditsLogsForMessage.Size = New System.Drawing.Size(183, 20)
        Me.lblsendmesmsCreditsLogsForMessage.TabIndex = 6
        Me.lblsendmesmsCreditsLogsForMessage.Text = "Δεν μπορεί να ανακτηθεί"
        Me.lblsendmesmsCreditsLogsForMessage.Visible = False
        '
        'lblsendmesmsCreditsLogsForBatch
        '
        Me.lblsendmesmsCreditsLogsForBatch.AutoSize = True
        Me.lblsendmesmsCreditsLogsForBatch.Location = New System.Drawing.Point(216, 69)
        Me.lblsendmesmsCreditsLogsForBatch.Name = "lblsendmesmsCreditsLogsForBatch"
        Me.lblsendmesmsCreditsLogsForBatch.Size = New System.Drawing.Size(183, 20)
        Me.lblsendmesmsCreditsLogsForBatch.TabIndex = 6
        Me.lblsendmesmsCreditsLogsForBatch.Text = "Δεν μπορεί να ανακτηθεί"
        Me.lblsendmesmsCreditsLogsForBatch.Visible = False
        '
        'lblsendmesmsCredits
        '
        Me.lblsendmesmsCredits.AutoSize = True
        Me.lblsendmesmsCredits.Location = New System.Drawing.Point(216, 22)
        Me.lblsendmesmsCredits.Name = "lblsendmesmsCredits"
        Me.lblsendmesmsCredits.Size = New System.Drawing.Size(183, 20)
        Me.lblsendmesmsCredits.TabIndex = 6
        Me.lblsendmesmsCredits.Text = "Δεν μπορεί να ανακτηθεί"
        '
        'lblsendmesmsCost
        '
        Me.lblsendmesmsCost.AutoSize = True
        Me.lblsendmesmsCost.Location = New System.Drawing.Point(189, 49)
        Me.lblsendmesmsCost.Name = "lblsendmesmsCost"
        Me.lblsendmesmsCost.Size = New System.Drawing.Size(18, 20)
        Me.lblsendmesmsCost.TabIndex = 1
        Me.lblsendmesmsCost.Text = "0"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(192, 89)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(18, 20)
        Me.Label32.TabIndex = 5
        Me.Label32.Text = "€"
        Me.Label32.Visible = False
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(27, 49)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(159, 20)
        Me.Label34.TabIndex = 0
        Me.Label34.Text = "Κόστος/SMS (Ευρώ):"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(192, 69)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(18, 20)
        Me.Label35.TabIndex = 5
        Me.Label35.Text = "€"
        Me.Label35.Visible = False
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(192, 22)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(18, 20)
        Me.Label36.TabIndex = 5
        Me.Label36.Text = "€"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(6, 89)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(188, 20)
        Me.Label37.TabIndex = 4
        Me.Label37.Text = "Credits logs for Message:"
        Me.Label37.Visible = False
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(6, 69)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(163, 20)
        Me.Label38.TabIndex = 4
        Me.Label38.Text = "Credits logs for batch:"
        Me.Label38.Visible = False
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(6, 22)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(180, 20)
        Me.Label39.TabIndex = 4
        Me.Label39.Text = "Υπόλοιπο Λογαριασμού:"
        '
        'bwRefreshsendmesmsCredits
        '
        '
        'txtAMs
        '
        Me.txtAMs.Enabled = False
        Me.txtAMs.Location = New System.Drawing.Point(465, 360)
        Me.txtAMs.Name = "txtAMs"
        Me.txtAMs.Size = New System.Drawing.Size(510, 26)
        Me.txtAMs.TabIndex = 37
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(136, 362)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(322, 20)
        Me.Label21.TabIndex = 38
        Me.Label21.Text = "Επιλέξτε μαθητές με τον Αριθμό Μητρώου:"
        '
        'lblEnableSentSMSBYAM
        '
        Me.lblEnableSentSMSBYAM.AutoSize = True
        Me.lblEnableSentSMSBYAM.Location = New System.Drawing.Point(469, 363)
        Me.lblEnableSentSMSBYAM.Name = "lblEnableSentSMSBYAM"
        Me.lblEnableSentSMSBYAM.Size = New System.Drawing.Size(236, 20)
        Me.lblEnableSentSMSBYAM.TabIndex = 39
        Me.lblEnableSentSMSBYAM.Text = "Διπλό κλικ για να ενεργοποιηθεί "
        '
        'frmSMS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(994, 578)
        Me.Controls.Add(Me.lblEnableSentSMSBYAM)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.txtAMs)
        Me.Controls.Add(Me.gbsendmesms)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.txtExtraNumbers)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.lblCost)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.lblTotalSMS)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.lblSMSperMessage)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.lblCharsLeft)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.lblChars)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtSMS)
        Me.Controls.Add(Me.lblSingleRecepients)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.lblTotalRecepients)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.rbMother)
        Me.Controls.Add(Me.rbFather)
        Me.Controls.Add(Me.rbStudent)
        Me.Controls.Add(Me.rbDefault)
        Me.Controls.Add(Me.tvContacts)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cbSMSPROVIDER)
        Me.Controls.Add(Me.cmdSend)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.gbMicroSat)
        Me.Controls.Add(Me.gbWebSMS)
        Me.Controls.Add(Me.gbgtdigital)
        Me.Controls.Add(Me.gbeasysmscy)
        Me.Controls.Add(Me.gbCyta)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmSMS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Αποστολή SMS"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.gbMicroSat.ResumeLayout(False)
        Me.gbMicroSat.PerformLayout()
        Me.gbCyta.ResumeLayout(False)
        Me.gbCyta.PerformLayout()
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
