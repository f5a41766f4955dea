Partial Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRegistration_RegisterStudent))
        Me.GroupBox17.Enabled = False
        Me.GroupBox17.Location = New System.Drawing.Point(21, 357)
        Me.GroupBox17.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox17.Size = New System.Drawing.Size(976, 203)
        Me.GroupBox17.TabIndex = 2
        Me.GroupBox17.TabStop = False
        '
        'txtParentreReceiptNo3
        '
        Me.txtParentreReceiptNo3.Location = New System.Drawing.Point(748, 58)
        Me.txtParentreReceiptNo3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtParentreReceiptNo3.Name = "txtParentreReceiptNo3"
        Me.txtParentreReceiptNo3.Size = New System.Drawing.Size(182, 26)
        Me.txtParentreReceiptNo3.TabIndex = 2
        Me.txtParentreReceiptNo3.Visible = False
        '
        'lblParentreReceiptNo3
        '
        Me.lblParentreReceiptNo3.AutoSize = True
        Me.lblParentreReceiptNo3.Location = New System.Drawing.Point(577, 61)
        Me.lblParentreReceiptNo3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblParentreReceiptNo3.Name = "lblParentreReceiptNo3"
        Me.lblParentreReceiptNo3.Size = New System.Drawing.Size(168, 20)
        Me.lblParentreReceiptNo3.TabIndex = 41
        Me.lblParentreReceiptNo3.Text = "Αρ. Απόδειξης (ΕΚΔ.):"
        Me.lblParentreReceiptNo3.Visible = False
        '
        'txtreReceiptNo3
        '
        Me.txtreReceiptNo3.Location = New System.Drawing.Point(748, 22)
        Me.txtreReceiptNo3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtreReceiptNo3.Name = "txtreReceiptNo3"
        Me.txtreReceiptNo3.Size = New System.Drawing.Size(182, 26)
        Me.txtreReceiptNo3.TabIndex = 1
        '
        'lblreReceiptNo3
        '
        Me.lblreReceiptNo3.AutoSize = True
        Me.lblreReceiptNo3.Location = New System.Drawing.Point(620, 25)
        Me.lblreReceiptNo3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblreReceiptNo3.Name = "lblreReceiptNo3"
        Me.lblreReceiptNo3.Size = New System.Drawing.Size(118, 20)
        Me.lblreReceiptNo3.TabIndex = 41
        Me.lblreReceiptNo3.Text = "Αρ. Απόδειξης:"
        '
        'lblreRegistrant3
        '
        Me.lblreRegistrant3.AutoSize = True
        Me.lblreRegistrant3.Location = New System.Drawing.Point(699, 135)
        Me.lblreRegistrant3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblreRegistrant3.Name = "lblreRegistrant3"
        Me.lblreRegistrant3.Size = New System.Drawing.Size(57, 20)
        Me.lblreRegistrant3.TabIndex = 36
        Me.lblreRegistrant3.Text = "Label3"
        '
        'dtereRegDate3
        '
        Me.dtereRegDate3.Checked = False
        Me.dtereRegDate3.Location = New System.Drawing.Point(309, 152)
        Me.dtereRegDate3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtereRegDate3.Name = "dtereRegDate3"
        Me.dtereRegDate3.Size = New System.Drawing.Size(298, 26)
        Me.dtereRegDate3.TabIndex = 5
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(698, 162)
        Me.Label57.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(209, 20)
        Me.Label57.TabIndex = 33
        Me.Label57.Text = ".................................................."
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(22, 162)
        Me.Label58.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(205, 20)
        Me.Label58.TabIndex = 32
        Me.Label58.Text = "................................................."
        '
        'cmbreSegment3
        '
        Me.cmbreSegment3.FormattingEnabled = True
        Me.cmbreSegment3.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15"})
        Me.cmbreSegment3.Location = New System.Drawing.Point(88, 55)
        Me.cmbreSegment3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbreSegment3.Name = "cmbreSegment3"
        Me.cmbreSegment3.Size = New System.Drawing.Size(72, 28)
        Me.cmbreSegment3.TabIndex = 3
        '
        'txtreSchoolYear3
        '
        Me.txtreSchoolYear3.Location = New System.Drawing.Point(454, 22)
        Me.txtreSchoolYear3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtreSchoolYear3.Name = "txtreSchoolYear3"
        Me.txtreSchoolYear3.Size = New System.Drawing.Size(148, 26)
        Me.txtreSchoolYear3.TabIndex = 0
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(674, 97)
        Me.Label59.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(232, 20)
        Me.Label59.TabIndex = 17
        Me.Label59.Text = "Υπογραφή υπεύθυνου εγγραφών"
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(261, 162)
        Me.Label60.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(51, 20)
        Me.Label60.TabIndex = 16
        Me.Label60.Text = "Ημερ."
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(22, 97)
        Me.Label61.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(210, 20)
        Me.Label61.TabIndex = 15
        Me.Label61.Text = "Υπογραφή γονιού / κηδεμόνα"
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(22, 60)
        Me.Label62.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(54, 20)
        Me.Label62.TabIndex = 14
        Me.Label62.Text = "Τμήμα"
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(22, 25)
        Me.Label63.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(424, 20)
        Me.Label63.TabIndex = 13
        Me.Label63.Text = "Επανεγγραφή Στάσιμου (του ιδίου σχολείου) Σχολικό έτος"
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.txtFinalGrade3)
        Me.GroupBox18.Controls.Add(Me.Label110)
        Me.GroupBox18.Controls.Add(Me.Label108)
        Me.GroupBox18.Controls.Add(Me.txtSchoolOfOrigin3)
        Me.GroupBox18.Controls.Add(Me.lblRegistrant3)
        Me.GroupBox18.Controls.Add(Me.rbPromoted_No3)
        Me.GroupBox18.Controls.Add(Me.rbKatetaxthi3)
        Me.GroupBox18.Controls.Add(Me.rbPromoted_Yes3)
        Me.GroupBox18.Controls.Add(Me.dtpRegDate3)
        Me.GroupBox18.Controls.Add(Me.Label65)
        Me.GroupBox18.Controls.Add(Me.Label66)
        Me.GroupBox18.Controls.Add(Me.txtComments3)
        Me.GroupBox18.Controls.Add(Me.txtParentReceiptNo3)
        Me.GroupBox18.Controls.Add(Me.txtReceiptNo3)
        Me.GroupBox18.Controls.Add(Me.txtTransferSubjects3)
        Me.GroupBox18.Controls.Add(Me.txtRegistrationNumber3)
        Me.GroupBox18.Controls.Add(Me.txtSchoolYear3)
        Me.GroupBox18.Controls.Add(Me.cmbSegment3)
        Me.GroupBox18.Controls.Add(Me.cmbClass3)
        Me.GroupBox18.Controls.Add(Me.Label67)
        Me.GroupBox18.Controls.Add(Me.Label68)
        Me.GroupBox18.Controls.Add(Me.Label69)
        Me.GroupBox18.Controls.Add(Me.Label70)
        Me.GroupBox18.Controls.Add(Me.lblParentReceiptNo3)
        Me.GroupBox18.Controls.Add(Me.Label71)
        Me.GroupBox18.Controls.Add(Me.lblReceiptNo3)
        Me.GroupBox18.Controls.Add(Me.lblComments3)
        Me.GroupBox18.Controls.Add(Me.Label74)
        Me.GroupBox18.Controls.Add(Me.lblRegistrationNumber3)
        Me.GroupBox18.Controls.Add(Me.lblSchoolYear3)
        Me.GroupBox18.Controls.Add(Me.lblSegment3)
        Me.GroupBox18.Controls.Add(Me.lblClass3)
        Me.GroupBox18.Enabled = False
        Me.GroupBox18.Location = New System.Drawing.Point(20, 26)
        Me.GroupBox18.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox18.Size = New System.Drawing.Size(976, 329)
        Me.GroupBox18.TabIndex = 1
        Me.GroupBox18.TabStop = False
        '
        'txtFinalGrade3
        '
        Me.txtFinalGrade3.Location = New System.Drawing.Point(831, 113)
        Me.txtFinalGrade3.Name = "txtFinalGrade3"
        Me.txtFinalGrade3.Size = New System.Drawing.Size(100, 26)
        Me.txtFinalGrade3.TabIndex = 8
        '
        'Label110
        '
        Me.Label110.AutoSize = True
        Me.Label110.Location = New System.Drawing.Point(703, 116)
        Me.Label110.Name = "Label110"
        Me.Label110.Size = New System.Drawing.Size(120, 20)
        Me.Label110.TabIndex = 43
        Me.Label110.Text = "Βαθμός Έτους:"
        '
        'Label108
        '
        Me.Label108.AutoSize = True
        Me.Label108.Location = New System.Drawing.Point(23, 151)
        Me.Label108.Name = "Label108"
        Me.Label108.Size = New System.Drawing.Size(276, 20)
        Me.Label108.TabIndex = 42
        Me.Label108.Text = "Αν μεταφέρει μαθήματα διευκρινίστε:"
        '
        'txtSchoolOfOrigin3
        '
        Me.txtSchoolOfOrigin3.Location = New System.Drawing.Point(198, 74)
        Me.txtSchoolOfOrigin3.Name = "txtSchoolOfOrigin3"
        Me.txtSchoolOfOrigin3.Size = New System.Drawing.Size(733, 26)
        Me.txtSchoolOfOrigin3.TabIndex = 4
        '
        'lblRegistrant3
        '
        Me.lblRegistrant3.AutoSize = True
        Me.lblRegistrant3.Location = New System.Drawing.Point(693, 250)
        Me.lblRegistrant3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRegistrant3.Name = "lblRegistrant3"
        Me.lblRegistrant3.Size = New System.Drawing.Size(57, 20)
        Me.lblRegistrant3.TabIndex = 38
        Me.lblRegistrant3.Text = "Label3"
        '
        'rbPromoted_No3
        '
        Me.rbPromoted_No3.AutoSize = True
        Me.rbPromoted_No3.Location = New System.Drawing.Point(285, 113)
        Me.rbPromoted_No3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbPromoted_No3.Name = "rbPromoted_No3"
        Me.rbPromoted_No3.Size = New System.Drawing.Size(96, 24)
        Me.rbPromoted_No3.TabIndex = 7
        Me.rbPromoted_No3.Text = "Στάσιμος"
        Me.rbPromoted_No3.UseVisualStyleBackColor = True
        '
        'rbKatetaxthi3
        '
        Me.rbKatetaxthi3.AutoSize = True
        Me.rbKatetaxthi3.Location = New System.Drawing.Point(155, 113)
        Me.rbKatetaxthi3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbKatetaxthi3.Name = "rbKatetaxthi3"
        Me.rbKatetaxthi3.Size = New System.Drawing.Size(106, 24)
        Me.rbKatetaxthi3.TabIndex = 6
        Me.rbKatetaxthi3.Text = "Κατετάχθη"
        Me.rbKatetaxthi3.UseVisualStyleBackColor = True
        '
        'rbPromoted_Yes3
        '
        Me.rbPromoted_Yes3.AutoSize = True
        Me.rbPromoted_Yes3.Checked = True
        Me.rbPromoted_Yes3.Location = New System.Drawing.Point(26, 113)
        Me.rbPromoted_Yes3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbPromoted_Yes3.Name = "rbPromoted_Yes3"
        Me.rbPromoted_Yes3.Size = New System.Drawing.Size(91, 24)
        Me.rbPromoted_Yes3.TabIndex = 5
        Me.rbPromoted_Yes3.TabStop = True
        Me.rbPromoted_Yes3.Text = "Προήχθη"
        Me.rbPromoted_Yes3.UseVisualStyleBackColor = True
        '
        'dtpRegDate3
        '
        Me.dtpRegDate3.Location = New System.Drawing.Point(310, 272)
        Me.dtpRegDate3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpRegDate3.Name = "dtpRegDate3"
        Me.dtpRegDate3.Size = New System.Drawing.Size(298, 26)
        Me.dtpRegDate3.TabIndex = 14
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Location = New System.Drawing.Point(699, 281)
        Me.Label65.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(209, 20)
        Me.Label65.TabIndex = 29
        Me.Label65.Text = ".................................................."
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(23, 281)
        Me.Label66.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(205, 20)
        Me.Label66.TabIndex = 28
        Me.Label66.Text = "................................................."
        '
        'txtComments3
        '
        Me.txtComments3.Location = New System.Drawing.Point(196, 184)
        Me.txtComments3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtComments3.Name = "txtComments3"
        Me.txtComments3.Size = New System.Drawing.Size(359, 26)
        Me.txtComments3.TabIndex = 10
        '
        'txtParentReceiptNo3
        '
        Me.txtParentReceiptNo3.Location = New System.Drawing.Point(749, 184)
        Me.txtParentReceiptNo3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtParentReceiptNo3.Name = "txtParentReceiptNo3"
        Me.txtParentReceiptNo3.Size = New System.Drawing.Size(182, 26)
        Me.txtParentReceiptNo3.TabIndex = 12
        Me.txtParentReceiptNo3.Visible = False
        '
        'txtReceiptNo3
        '
        Me.txtReceiptNo3.Location = New System.Drawing.Point(749, 148)
        Me.txtReceiptNo3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtReceiptNo3.Name = "txtReceiptNo3"
        Me.txtReceiptNo3.Size = New System.Drawing.Size(182, 26)
        Me.txtReceiptNo3.TabIndex = 11
        '
        'txtTransferSubjects3
        '
        Me.txtTransferSubjects3.Location = New System.Drawing.Point(306, 148)
        Me.txtTransferSubjects3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtTransferSubjects3.Name = "txtTransferSubjects3"
        Me.txtTransferSubjects3.Size = New System.Drawing.Size(307, 26)
        Me.txtTransferSubjects3.TabIndex = 9
        '
        'txtRegistrationNumber3
        '
        Me.txtRegistrationNumber3.Enabled = False
        Me.txtRegistrationNumber3.Location = New System.Drawing.Point(871, 29)
        Me.txtRegistrationNumber3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtRegistrationNumber3.Name = "txtRegistrationNumber3"
        Me.txtRegistrationNumber3.Size = New System.Drawing.Size(60, 26)
        Me.txtRegistrationNumber3.TabIndex = 3
        '
        'txtSchoolYear3
        '
        Me.txtSchoolYear3.Location = New System.Drawing.Point(647, 29)
        Me.txtSchoolYear3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtSchoolYear3.Name = "txtSchoolYear3"
        Me.txtSchoolYear3.Size = New System.Drawing.Size(100, 26)
        Me.txtSchoolYear3.TabIndex = 2
        '
        'cmbSegment3
        '
        Me.cmbSegment3.FormattingEnabled = True
        Me.cmbSegment3.Items.AddRange(New Object() {"", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15"})
        Me.cmbSegment3.Location = New System.Drawing.Point(343, 29)
        Me.cmbSegment3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbSegment3.Name = "cmbSegment3"
        Me.cmbSegment3.Size = New System.Drawing.Size(180, 28)
        Me.cmbSegment3.TabIndex = 1
        '
        'cmbClass3
        '
        Me.cmbClass3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClass3.FormattingEnabled = True
        Me.cmbClass3.Items.AddRange(New Object() {"", "Α", "Β", "Γ"})
        Me.cmbClass3.Location = New System.Drawing.Point(81, 29)
        Me.cmbClass3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbClass3.Name = "cmbClass3"
        Me.cmbClass3.Size = New System.Drawing.Size(180, 28)
        Me.cmbClass3.TabIndex = 0
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(264, 116)
        Me.Label67.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(13, 20)
        Me.Label67.TabIndex = 19
        Me.Label67.Text = "/"
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Location = New System.Drawing.Point(128, 116)
        Me.Label68.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(13, 20)
        Me.Label68.TabIndex = 18
        Me.Label68.Text = "/"
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Location = New System.Drawing.Point(262, 281)
        Me.Label69.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(51, 20)
        Me.Label69.TabIndex = 12
        Me.Label69.Text = "Ημερ."
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Location = New System.Drawing.Point(675, 218)
        Me.Label70.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(232, 20)
        Me.Label70.TabIndex = 11
        Me.Label70.Text = "Υπογραφή υπεύθυνου εγγραφών"
        '
        'lblParentReceiptNo3
        '
        Me.lblParentReceiptNo3.AutoSize = True
        Me.lblParentReceiptNo3.Location = New System.Drawing.Point(578, 189)
        Me.lblParentReceiptNo3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblParentReceiptNo3.Name = "lblParentReceiptNo3"
        Me.lblParentReceiptNo3.Size = New System.Drawing.Size(168, 20)
        Me.lblParentReceiptNo3.TabIndex = 9
        Me.lblParentReceiptNo3.Text = "Αρ. Απόδειξης (ΕΚΔ.):"
        Me.lblParentReceiptNo3.Visible = False
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Location = New System.Drawing.Point(23, 218)
        Me.Label71.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(210, 20)
        Me.Label71.TabIndex = 10
        Me.Label71.Text = "Υπογραφή γονιού / κηδεμόνα"
        '
        'lblReceiptNo3
        '
        Me.lblReceiptNo3.AutoSize = True
        Me.lblReceiptNo3.Location = New System.Drawing.Point(621, 153)
        Me.lblReceiptNo3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblReceiptNo3.Name = "lblReceiptNo3"
        Me.lblReceiptNo3.Size = New System.Drawing.Size(118, 20)
        Me.lblReceiptNo3.TabIndex = 9
        Me.lblReceiptNo3.Text = "Αρ. Απόδειξης:"
        '
        'lblComments3
        '
        Me.lblComments3.AutoSize = True
        Me.lblComments3.Location = New System.Drawing.Point(23, 187)
        Me.lblComments3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblComments3.Name = "lblComments3"
        Me.lblComments3.Size = New System.Drawing.Size(165, 20)
        Me.lblComments3.TabIndex = 8
        Me.lblComments3.Text = "Άλλες παρατηρήσεις:"
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.Location = New System.Drawing.Point(22, 77)
        Me.Label74.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(162, 20)
        Me.Label74.TabIndex = 4
        Me.Label74.Text = "Σχολείο προέλευσης:"
        '
        'lblRegistrationNumber3
        '
        Me.lblRegistrationNumber3.AutoSize = True
        Me.lblRegistrationNumber3.Location = New System.Drawing.Point(755, 32)
        Me.lblRegistrationNumber3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRegistrationNumber3.Name = "lblRegistrationNumber3"
        Me.lblRegistrationNumber3.Size = New System.Drawing.Size(108, 20)
        Me.lblRegistrationNumber3.TabIndex = 3
        Me.lblRegistrationNumber3.Text = "Αρ. Μητρώου:"
        '
        'lblSchoolYear3
        '
        Me.lblSchoolYear3.AutoSize = True
        Me.lblSchoolYear3.Location = New System.Drawing.Point(531, 32)
        Me.lblSchoolYear3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSchoolYear3.Name = "lblSchoolYear3"
        Me.lblSchoolYear3.Size = New System.Drawing.Size(108, 20)
        Me.lblSchoolYear3.TabIndex = 2
        Me.lblSchoolYear3.Text = "Σχολικό Έτος"
        '
        'lblSegment3
        '
        Me.lblSegment3.AutoSize = True
        Me.lblSegment3.Location = New System.Drawing.Point(281, 32)
        Me.lblSegment3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSegment3.Name = "lblSegment3"
        Me.lblSegment3.Size = New System.Drawing.Size(54, 20)
        Me.lblSegment3.TabIndex = 1
        Me.lblSegment3.Text = "Τμήμα"
        '
        'lblClass3
        '
        Me.lblClass3.AutoSize = True
        Me.lblClass3.Location = New System.Drawing.Point(22, 32)
        Me.lblClass3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblClass3.Name = "lblClass3"
        Me.lblClass3.Size = New System.Drawing.Size(51, 20)
        Me.lblClass3.TabIndex = 0
        Me.lblClass3.Text = "ΤΑΞΗ"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuSettings})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1321, 29)
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNew, Me.mnuFile_Open, Me.mnuFile_Save, Me.mnuFile_Print_Default, Me.mnuFile_Delete, Me.mnuFile_PrintOnlyReg, Me.mnuFile_PrintAllReg})
        Me.mnuFile.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(70, 25)
        Me.mnuFile.Text = "Αρχείο"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Name = "mnuFileNew"
        Me.mnuFileNew.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuFileNew.Size = New System.Drawing.Size(398, 26)
        Me.mnuFileNew.Text = "Εγγραφή Νέου Μαθητή"
        '
        'mnuFile_Open
        '
        Me.mnuFile_Open.Name = "mnuFile_Open"
        Me.mnuFile_Open.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuFile_Open.Size = New System.Drawing.Size(398, 26)
        Me.mnuFile_Open.Text = "Άνοιγμα Μαθητή"
        '
        'mnuFile_Save
        '
        Me.mnuFile_Save.Name = "mnuFile_Save"
        Me.mnuFile_Save.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuFile_Save.Size = New System.Drawing.Size(398, 26)
        Me.mnuFile_Save.Text = "Αποθήκευση"
        '
        'mnuFile_Print_Default
        '
        Me.mnuFile_Print_Default.Name = "mnuFile_Print_Default"
        Me.mnuFile_Print_Default.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuFile_Print_Default.Size = New System.Drawing.Size(398, 26)
        Me.mnuFile_Print_Default.Text = "Εκτύπωση Προεπιλεγμένης Καρτέλας"
        '
        'mnuFile_Delete
        '
        Me.mnuFile_Delete.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile_Delete_Student, Me.mnuFile_Delete_Registration})
        Me.mnuFile_Delete.Name = "mnuFile_Delete"
        Me.mnuFile_Delete.Size = New System.Drawing.Size(398, 26)
        Me.mnuFile_Delete.Text = "Διαγραφή Μαθητή"
        '
        'mnuFile_Delete_Student
        '
        Me.mnuFile_Delete_Student.Name = "mnuFile_Delete_Student"
        Me.mnuFile_Delete_Student.Size = New System.Drawing.Size(366, 26)
        Me.mnuFile_Delete_Student.Text = "Διαγραφή Μαθητή"
        '
        'mnuFile_Delete_Registration
        '
        Me.mnuFile_Delete_Registration.Name = "mnuFile_Delete_Registration"
        Me.mnuFile_Delete_Registration.Size = New System.Drawing.Size(366, 26)
        Me.mnuFile_Delete_Registration.Text = "Διαγραφή Εγγραφής Τρέχουσας Χρονιάς"
        '
        'mnuFile_PrintOnlyReg
        '
        Me.mnuFile_PrintOnlyReg.Name = "mnuFile_PrintOnlyReg"
        Me.mnuFile_PrintOnlyReg.Size = New System.Drawing.Size(398, 26)
        Me.mnuFile_PrintOnlyReg.Text = "Εκτύπωση ΜΟΝΟ Σελίδας Εγγραφής"
        '
        'mnuFile_PrintAllReg
        '
        Me.mnuFile_PrintAllReg.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile_PrintAllReg_ClassA})
        Me.mnuFile_PrintAllReg.Name = "mnuFile_PrintAllReg"
        Me.mnuFile_PrintAllReg.Size = New System.Drawing.Size(398, 26)
        Me.mnuFile_PrintAllReg.Text = "Εκτύπωση ΌΛΩΝ των εγγραφών"
        '
        'mnuFile_PrintAllReg_ClassA
        '
        Me.mnuFile_PrintAllReg_ClassA.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile_PrintAllReg_ClassA_This, Me.mnuFile_PrintAllReg_ClassA_Prev})
        Me.mnuFile_PrintAllReg_ClassA.Name = "mnuFile_PrintAllReg_ClassA"
        Me.mnuFile_PrintAllReg_ClassA.Size = New System.Drawing.Size(128, 26)
        Me.mnuFile_PrintAllReg_ClassA.Text = "Α Τάξη"
        '
        'mnuFile_PrintAllReg_ClassA_This
        '
        Me.mnuFile_PrintAllReg_ClassA_This.Name = "mnuFile_PrintAllReg_ClassA_This"
        Me.mnuFile_PrintAllReg_ClassA_This.Size = New System.Drawing.Size(172, 26)
        Me.mnuFile_PrintAllReg_ClassA_This.Text = "Σχ. Χρονιά 0"
        '
        'mnuFile_PrintAllReg_ClassA_Prev
        '
        Me.mnuFile_PrintAllReg_ClassA_Prev.Name = "mnuFile_PrintAllReg_ClassA_Prev"
        Me.mnuFile_PrintAllReg_ClassA_Prev.Size = New System.Drawing.Size(172, 26)
        Me.mnuFile_PrintAllReg_ClassA_Prev.Text = "Σχ. Χρονιά -1"
        '
        'mnuSettings
        '
        Me.mnuSettings.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSettings_Exclude, Me.mnuSettings_Totals, Me.mnuSettings_LoadData, Me.mnuSettings_StartTesting, Me.mnuSettings_EndTesting, Me.mnuSettings_Options, Me.mnuSettings_Export, Me.mnuSettings_ExportAll, Me.mnuSettings_ExportAll_CSV, Me.mnuSettings_PrintChanges, Me.mnuSettings_Delete})
        Me.mnuSettings.Name = "mnuSettings"
        Me.mnuSettings.Size = New System.Drawing.Size(89, 25)
        Me.mnuSettings.Text = "Ρυθμίσεις"
        Me.mnuSettings.Visible = False
        '
        'mnuSettings_Exclude
        '
        Me.mnuSettings_Exclude.Name = "mnuSettings_Exclude"
        Me.mnuSettings_Exclude.Size = New System.Drawing.Size(398, 26)
        Me.mnuSettings_Exclude.Text = "Εξαιρέσεις Μαθητών"
        '
        'mnuSettings_Totals
        '
        Me.mnuSettings_Totals.Name = "mnuSettings_Totals"
        Me.mnuSettings_Totals.Size = New System.Drawing.Size(398, 26)
        Me.mnuSettings_Totals.Text = "Σύνολα"
        '
        'mnuSettings_LoadData
        '
        Me.mnuSettings_LoadData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSettings_LoadData_MySchool, Me.mnuSettings_LoadData_OtherSchool})
        Me.mnuSettings_LoadData.Name = "mnuSettings_LoadData"
        Me.mnuSettings_LoadData.Size = New System.Drawing.Size(398, 26)
        Me.mnuSettings_LoadData.Text = "Ανάγνωση Δεδομένων από γραμματείες"
        '
        'mnuSettings_LoadData_MySchool
        '
        Me.mnuSettings_LoadData_MySchool.Name = "mnuSettings_LoadData_MySchool"
        Me.mnuSettings_LoadData_MySchool.Size = New System.Drawing.Size(208, 26)
        Me.mnuSettings_LoadData_MySchool.Text = "Του Σχολείου μου"
        '
        'mnuSettings_LoadData_OtherSchool
        '
        Me.mnuSettings_LoadData_OtherSchool.Name = "mnuSettings_LoadData_OtherSchool"
        Me.mnuSettings_LoadData_OtherSchool.Size = New System.Drawing.Size(208, 26)
        Me.mnuSettings_LoadData_OtherSchool.Text = "Από άλλα Σχολεία"
        '
        'mnuSettings_StartTesting
        '
        Me.mnuSettings_StartTesting.Enabled = False
        Me.mnuSettings_StartTesting.Name = "mnuSettings_StartTesting"
        Me.mnuSettings_StartTesting.Size = New System.Drawing.Size(398, 26)
        Me.mnuSettings_StartTesting.Text = "Έναρξη Δοκιμαστικής Περιόδου"
        '
        'mnuSettings_EndTesting
        '
        Me.mnuSettings_EndTesting.Enabled = False
        Me.mnuSettings_EndTesting.Name = "mnuSettings_EndTesting"
        Me.mnuSettings_EndTesting.Size = New System.Drawing.Size(398, 26)
        Me.mnuSettings_EndTesting.Text = "Λήξη Δοκιμαστικής Περιόδου"
        '
        'mnuSettings_Options
        '
        Me.mnuSettings_Options.Name = "mnuSettings_Options"
        Me.mnuSettings_Options.Size = New System.Drawing.Size(398, 26)
        Me.mnuSettings_Options.Text = "Επιλογές Εγγραφών"
        '
        'mnuSettings_Export
        '
        Me.mnuSettings_Export.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSettings_Export_Normal, Me.mnuSettings_Export_AllCaps})
        Me.mnuSettings_Export.Name = "mnuSettings_Export"
        Me.mnuSettings_Export.Size = New System.Drawing.Size(398, 26)
        Me.mnuSettings_Export.Text = "Εξαγωγή Εγγραφών σε Excel για γραμματείες"
        '
        'mnuSettings_Export_Normal
        '
        Me.mnuSettings_Export_Normal.Name = "mnuSettings_Export_Normal"
        Me.mnuSettings_Export_Normal.Size = New System.Drawing.Size(222, 26)
        Me.mnuSettings_Export_Normal.Text = "Όπως έχουν γραφεί"
        '
        'mnuSettings_Export_AllCaps
        '
        Me.mnuSettings_Export_AllCaps.Name = "mnuSettings_Export_AllCaps"
        Me.mnuSettings_Export_AllCaps.Size = New System.Drawing.Size(222, 26)
        Me.mnuSettings_Export_AllCaps.Text = "Όλα κεφαλαία"
        '
        'mnuSettings_ExportAll
        '
        Me.mnuSettings_ExportAll.Name = "mnuSettings_ExportAll"
        Me.mnuSettings_ExportAll.Size = New System.Drawing.Size(398, 26)
        Me.mnuSettings_ExportAll.Text = "Εξαγωγή Όλων σε EXCEL"
        '
        'mnuSettings_ExportAll_CSV
        '
        Me.mnuSettings_ExportAll_CSV.Name = "mnuSettings_ExportAll_CSV"
        Me.mnuSettings_ExportAll_CSV.Size = New System.Drawing.Size(398, 26)
        Me.mnuSettings_ExportAll_CSV.Text = "Εξαγωγή Όλων σε CSV"
        '
        'mnuSettings_PrintChanges
        '
        Me.mnuSettings_PrintChanges.Name = "mnuSettings_PrintChanges"
        Me.mnuSettings_PrintChanges.Size = New System.Drawing.Size(398, 26)
        Me.mnuSettings_PrintChanges.Text = "Εξαγωγή Αλλαγών"
        '
        'mnuSettings_Delete
        '
        Me.mnuSettings_Delete.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSettings_Delete_NotRegistered})
        Me.mnuSettings_Delete.Name = "mnuSettings_Delete"
        Me.mnuSettings_Delete.Size = New System.Drawing.Size(398, 26)
        Me.mnuSettings_Delete.Text = "Διαγραφή"
        '
        'mnuSettings_Delete_NotRegistered
        '
        Me.mnuSettings_Delete_NotRegistered.Name = "mnuSettings_Delete_NotRegistered"
        Me.mnuSettings_Delete_NotRegistered.Size = New System.Drawing.Size(502, 26)
        Me.mnuSettings_Delete_NotRegistered.Text = "Μαθητών που δεν έχουν πραγματοποιήσει ακόμα εγγραφή"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripFile_New, Me.ToolStripFile_Open, Me.ToolStripFile_Print, Me.ToolStripFile_Save, Me.ToolStripFile_Delete})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 29)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1321, 25)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripFile_New
        '
        Me.ToolStripFile_New.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripFile_New.Image = CType(resources.GetObject("ToolStripFile_New.Image"), System.Drawing.Image)
        Me.ToolStripFile_New.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripFile_New.Name = "ToolStripFile_New"
        Me.ToolStripFile_New.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripFile_New.Text = "Νέα Εγγραφή"
        '
        'ToolStripFile_Open
        '
        Me.ToolStripFile_Open.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripFile_Open.Image = CType(resources.GetObject("ToolStripFile_Open.Image"), System.Drawing.Image)
        Me.ToolStripFile_Open.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripFile_Open.Name = "ToolStripFile_Open"
        Me.ToolStripFile_Open.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripFile_Open.Text = "Άνοιγμα Μαθητή"
        '
        'ToolStripFile_Print
        '
        Me.ToolStripFile_Print.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripFile_Print.Image = CType(resources.GetObject("ToolStripFile_Print.Image"), System.Drawing.Image)
        Me.ToolStripFile_Print.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripFile_Print.Name = "ToolStripFile_Print"
        Me.ToolStripFile_Print.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripFile_Print.Text = "Εκτύπωση"
        '
        'ToolStripFile_Save
        '
        Me.ToolStripFile_Save.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripFile_Save.Image = CType(resources.GetObject("ToolStripFile_Save.Image"), System.Drawing.Image)
        Me.ToolStripFile_Save.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripFile_Save.Name = "ToolStripFile_Save"
        Me.ToolStripFile_Save.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripFile_Save.Text = "Αποθήκευση"
        '
        'ToolStripFile_Delete
        '
        Me.ToolStripFile_Delete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripFile_Delete.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripFile_Delete_Student, Me.ToolStripFile_Delete_Registration})
        Me.ToolStripFile_Delete.Image = CType(resources.GetObject("ToolStripFile_Delete.Image"), System.Drawing.Image)
        Me.ToolStripFile_Delete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripFile_Delete.Name = "ToolStripFile_Delete"
        Me.ToolStripFile_Delete.Size = New System.Drawing.Size(32, 22)
        Me.ToolStripFile_Delete.Text = "Διαγραφή"
        Me.ToolStripFile_Delete.Visible = False
        '
        'ToolStripFile_Delete_Student
        '
        Me.ToolStripFile_Delete_Student.Image = CType(resources.GetObject("ToolStripFile_Delete_Student.Image"), System.Drawing.Image)
        Me.ToolStripFile_Delete_Student.Name = "ToolStripFile_Delete_Student"
        Me.ToolStripFile_Delete_Student.Size = New System.Drawing.Size(366, 26)
        Me.ToolStripFile_Delete_Student.Text = "Διαγραφή Μαθητή"
        '
        'ToolStripFile_Delete_Registration
        '
        Me.ToolStripFile_Delete_Registration.Image = CType(resources.GetObject("ToolStripFile_Delete_Registration.Image"), System.Drawing.Image)
        Me.ToolStripFile_Delete_Registration.Name = "ToolStripFile_Delete_Registration"
        Me.ToolStripFile_Delete_Registration.Size = New System.Drawing.Size(366, 26)
        Me.ToolStripFile_Delete_Registration.Text = "Διαγραφή Εγγραφής Τρέχουσας Χρονιάς"
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(4, 87)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(1267, 10)
        Me.ProgressBar2.TabIndex = 5
        Me.ProgressBar2.Visible = False
        '
        'frmRegistration_RegisterStudent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1321, 694)
        Me.Controls.Add(Me.ProgressBar2)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmRegistration_RegisterStudent"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Εγγραφή Μαθητή"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.dgvStudentNativeLanguage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.gbRefugee.ResumeLayout(False)
        Me.gbRefugee.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.dgvChildKeeper, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvGuardian, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvChildDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        CType(Me.dgvPrivateLessonsInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        CType(Me.dgvRoomMates, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        CType(Me.dgvEmergencyContact, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage9.ResumeLayout(False)
        Me.TabPage9.PerformLayout()
        Me.TabPage10.ResumeLayout(False)
        Me.TabPage10.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
