Partial Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRegistration_RegisterStudent))
        Me.Label84.TabIndex = 55
        Me.Label84.Text = "Τ.Κ."
        Me.Label83.AutoSize = True
        Me.Label83.Location = New System.Drawing.Point(105, 285)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(223, 20)
        Me.Label83.TabIndex = 23
        Me.Label83.Text = "Διεύθυνση Μόνιμης Διαμονής:"
        '
        'Label82
        '
        Me.Label82.AutoSize = True
        Me.Label82.Location = New System.Drawing.Point(213, 456)
        Me.Label82.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(115, 20)
        Me.Label82.TabIndex = 22
        Me.Label82.Text = "Τηλ. Εργασίας:"
        '
        'Label81
        '
        Me.Label81.AutoSize = True
        Me.Label81.Location = New System.Drawing.Point(169, 422)
        Me.Label81.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(159, 20)
        Me.Label81.TabIndex = 21
        Me.Label81.Text = "Διεύθυνση Εργασίας:"
        '
        'Label80
        '
        Me.Label80.AutoSize = True
        Me.Label80.Location = New System.Drawing.Point(237, 251)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(91, 20)
        Me.Label80.TabIndex = 20
        Me.Label80.Text = "Επάγγελμα:"
        '
        'Label79
        '
        Me.Label79.Location = New System.Drawing.Point(50, 207)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(285, 40)
        Me.Label79.TabIndex = 20
        Me.Label79.Text = "Εκτοπισμένος (ΝΑΙ/ΟΧΙ) - Κοινότητα Πόλη - Προσφυγική Ταυτότητα:"
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Location = New System.Drawing.Point(87, 181)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(241, 20)
        Me.Label78.TabIndex = 19
        Me.Label78.Text = "Γλώσσα επικοινωνίας με το παιδί:"
        '
        'Label116
        '
        Me.Label116.AutoSize = True
        Me.Label116.Location = New System.Drawing.Point(115, 150)
        Me.Label116.Name = "Label116"
        Me.Label116.Size = New System.Drawing.Size(213, 20)
        Me.Label116.TabIndex = 18
        Me.Label116.Text = "Κοινότητα/Πόλη Καταγωγής:"
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(195, 113)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(133, 20)
        Me.Label55.TabIndex = 18
        Me.Label55.Text = "Χώρα Καταγωγής:"
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(268, 82)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(60, 20)
        Me.Label54.TabIndex = 17
        Me.Label54.Text = "Όνομα:"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(252, 48)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(76, 20)
        Me.Label53.TabIndex = 16
        Me.Label53.Text = "Επώνυμο:"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.txtMotherRefugee_ID)
        Me.GroupBox8.Controls.Add(Me.txtM_Origin_Town)
        Me.GroupBox8.Controls.Add(Me.chkEmailMother)
        Me.GroupBox8.Controls.Add(Me.txtMotherRefugee_From)
        Me.GroupBox8.Controls.Add(Me.cbMother)
        Me.GroupBox8.Controls.Add(Me.cbM_Education)
        Me.GroupBox8.Controls.Add(Me.txtM_MobPhone)
        Me.GroupBox8.Controls.Add(Me.txtMotherHomePhone)
        Me.GroupBox8.Controls.Add(Me.txtM_Email)
        Me.GroupBox8.Controls.Add(Me.txtMotherTownVillage)
        Me.GroupBox8.Controls.Add(Me.txtMotherPostalCode)
        Me.GroupBox8.Controls.Add(Me.txtMotherHomeAddress)
        Me.GroupBox8.Controls.Add(Me.txtM_WorkPhone)
        Me.GroupBox8.Controls.Add(Me.txtM_WorkAddress)
        Me.GroupBox8.Controls.Add(Me.txtM_Profession)
        Me.GroupBox8.Controls.Add(Me.cbMotherRefugee)
        Me.GroupBox8.Controls.Add(Me.txtMotherCommunicationLanguage)
        Me.GroupBox8.Controls.Add(Me.txtM_Origin)
        Me.GroupBox8.Controls.Add(Me.txtMotherLastName)
        Me.GroupBox8.Controls.Add(Me.txtMotherName)
        Me.GroupBox8.Location = New System.Drawing.Point(740, 20)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(400, 571)
        Me.GroupBox8.TabIndex = 2
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Μητέρα/Κηδεμόνας"
        '
        'txtMotherRefugee_ID
        '
        Me.txtMotherRefugee_ID.Location = New System.Drawing.Point(243, 193)
        Me.txtMotherRefugee_ID.Name = "txtMotherRefugee_ID"
        Me.txtMotherRefugee_ID.Size = New System.Drawing.Size(150, 26)
        Me.txtMotherRefugee_ID.TabIndex = 7
        '
        'txtM_Origin_Town
        '
        Me.txtM_Origin_Town.Location = New System.Drawing.Point(6, 126)
        Me.txtM_Origin_Town.Name = "txtM_Origin_Town"
        Me.txtM_Origin_Town.Size = New System.Drawing.Size(253, 26)
        Me.txtM_Origin_Town.TabIndex = 3
        '
        'chkEmailMother
        '
        Me.chkEmailMother.AutoSize = True
        Me.chkEmailMother.Location = New System.Drawing.Point(266, 367)
        Me.chkEmailMother.Name = "chkEmailMother"
        Me.chkEmailMother.Size = New System.Drawing.Size(67, 24)
        Me.chkEmailMother.TabIndex = 13
        Me.chkEmailMother.Text = "Email"
        Me.chkEmailMother.UseVisualStyleBackColor = True
        '
        'txtMotherRefugee_From
        '
        Me.txtMotherRefugee_From.Location = New System.Drawing.Point(90, 192)
        Me.txtMotherRefugee_From.Name = "txtMotherRefugee_From"
        Me.txtMotherRefugee_From.Size = New System.Drawing.Size(147, 26)
        Me.txtMotherRefugee_From.TabIndex = 6
        '
        'cbMother
        '
        Me.cbMother.AutoSize = True
        Me.cbMother.Location = New System.Drawing.Point(265, 503)
        Me.cbMother.Name = "cbMother"
        Me.cbMother.Size = New System.Drawing.Size(73, 24)
        Me.cbMother.TabIndex = 18
        Me.cbMother.Text = "(SMS)"
        Me.cbMother.UseVisualStyleBackColor = True
        '
        'cbM_Education
        '
        Me.cbM_Education.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbM_Education.FormattingEnabled = True
        Me.cbM_Education.Items.AddRange(New Object() {"", "Δημοτική Εκπαίδευση", "Μέση Εκπαίδευση", "Ανώτερη Εκπαίδευση", "Ανώτατη Εκπαίδευση"})
        Me.cbM_Education.Location = New System.Drawing.Point(6, 535)
        Me.cbM_Education.Name = "cbM_Education"
        Me.cbM_Education.Size = New System.Drawing.Size(253, 28)
        Me.cbM_Education.TabIndex = 19
        '
        'txtM_MobPhone
        '
        Me.txtM_MobPhone.Location = New System.Drawing.Point(6, 501)
        Me.txtM_MobPhone.Name = "txtM_MobPhone"
        Me.txtM_MobPhone.Size = New System.Drawing.Size(253, 26)
        Me.txtM_MobPhone.TabIndex = 17
        '
        'txtMotherHomePhone
        '
        Me.txtMotherHomePhone.Location = New System.Drawing.Point(6, 467)
        Me.txtMotherHomePhone.Name = "txtMotherHomePhone"
        Me.txtMotherHomePhone.Size = New System.Drawing.Size(253, 26)
        Me.txtMotherHomePhone.TabIndex = 16
        '
        'txtM_Email
        '
        Me.txtM_Email.Location = New System.Drawing.Point(6, 365)
        Me.txtM_Email.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtM_Email.Name = "txtM_Email"
        Me.txtM_Email.Size = New System.Drawing.Size(253, 26)
        Me.txtM_Email.TabIndex = 12
        '
        'txtMotherTownVillage
        '
        Me.txtMotherTownVillage.Location = New System.Drawing.Point(6, 331)
        Me.txtMotherTownVillage.Name = "txtMotherTownVillage"
        Me.txtMotherTownVillage.Size = New System.Drawing.Size(253, 26)
        Me.txtMotherTownVillage.TabIndex = 11
        '
        'txtMotherPostalCode
        '
        Me.txtMotherPostalCode.Location = New System.Drawing.Point(6, 297)
        Me.txtMotherPostalCode.Name = "txtMotherPostalCode"
        Me.txtMotherPostalCode.Size = New System.Drawing.Size(253, 26)
        Me.txtMotherPostalCode.TabIndex = 10
        '
        'txtMotherHomeAddress
        '
        Me.txtMotherHomeAddress.Location = New System.Drawing.Point(6, 263)
        Me.txtMotherHomeAddress.Name = "txtMotherHomeAddress"
        Me.txtMotherHomeAddress.Size = New System.Drawing.Size(253, 26)
        Me.txtMotherHomeAddress.TabIndex = 9
        '
        'txtM_WorkPhone
        '
        Me.txtM_WorkPhone.Location = New System.Drawing.Point(6, 433)
        Me.txtM_WorkPhone.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtM_WorkPhone.Name = "txtM_WorkPhone"
        Me.txtM_WorkPhone.Size = New System.Drawing.Size(253, 26)
        Me.txtM_WorkPhone.TabIndex = 15
        '
        'txtM_WorkAddress
        '
        Me.txtM_WorkAddress.Location = New System.Drawing.Point(6, 399)
        Me.txtM_WorkAddress.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtM_WorkAddress.Name = "txtM_WorkAddress"
        Me.txtM_WorkAddress.Size = New System.Drawing.Size(253, 26)
        Me.txtM_WorkAddress.TabIndex = 14
        '
        'txtM_Profession
        '
        Me.txtM_Profession.Location = New System.Drawing.Point(6, 228)
        Me.txtM_Profession.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtM_Profession.Name = "txtM_Profession"
        Me.txtM_Profession.Size = New System.Drawing.Size(253, 26)
        Me.txtM_Profession.TabIndex = 8
        '
        'cbMotherRefugee
        '
        Me.cbMotherRefugee.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMotherRefugee.FormattingEnabled = True
        Me.cbMotherRefugee.Items.AddRange(New Object() {"", "ΝΑΙ", "ΟΧΙ"})
        Me.cbMotherRefugee.Location = New System.Drawing.Point(6, 192)
        Me.cbMotherRefugee.Name = "cbMotherRefugee"
        Me.cbMotherRefugee.Size = New System.Drawing.Size(78, 28)
        Me.cbMotherRefugee.TabIndex = 5
        '
        'txtMotherCommunicationLanguage
        '
        Me.txtMotherCommunicationLanguage.Location = New System.Drawing.Point(6, 158)
        Me.txtMotherCommunicationLanguage.Name = "txtMotherCommunicationLanguage"
        Me.txtMotherCommunicationLanguage.Size = New System.Drawing.Size(253, 26)
        Me.txtMotherCommunicationLanguage.TabIndex = 4
        '
        'txtM_Origin
        '
        Me.txtM_Origin.Location = New System.Drawing.Point(6, 93)
        Me.txtM_Origin.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtM_Origin.Name = "txtM_Origin"
        Me.txtM_Origin.Size = New System.Drawing.Size(253, 26)
        Me.txtM_Origin.TabIndex = 2
        '
        'txtMotherLastName
        '
        Me.txtMotherLastName.Location = New System.Drawing.Point(6, 25)
        Me.txtMotherLastName.Name = "txtMotherLastName"
        Me.txtMotherLastName.Size = New System.Drawing.Size(253, 26)
        Me.txtMotherLastName.TabIndex = 0
        '
        'txtMotherName
        '
        Me.txtMotherName.Location = New System.Drawing.Point(6, 59)
        Me.txtMotherName.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtMotherName.Name = "txtMotherName"
        Me.txtMotherName.Size = New System.Drawing.Size(253, 26)
        Me.txtMotherName.TabIndex = 1
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.txtFatherRefugee_ID)
        Me.GroupBox7.Controls.Add(Me.txtF_Origin_Town)
        Me.GroupBox7.Controls.Add(Me.chkEmailFather)
        Me.GroupBox7.Controls.Add(Me.txtFatherRefugee_From)
        Me.GroupBox7.Controls.Add(Me.cbFather)
        Me.GroupBox7.Controls.Add(Me.cbF_Education)
        Me.GroupBox7.Controls.Add(Me.txtF_MobPhone)
        Me.GroupBox7.Controls.Add(Me.txtFatherHomePhone)
        Me.GroupBox7.Controls.Add(Me.txtF_Email)
        Me.GroupBox7.Controls.Add(Me.txtFatherpostalCode)
        Me.GroupBox7.Controls.Add(Me.txtFatherTownVillage)
        Me.GroupBox7.Controls.Add(Me.txtFatherHomeAddress)
        Me.GroupBox7.Controls.Add(Me.txtF_WorkPhone)
        Me.GroupBox7.Controls.Add(Me.txtF_WorkAddress)
        Me.GroupBox7.Controls.Add(Me.txtF_Profession)
        Me.GroupBox7.Controls.Add(Me.cbFatherRefugee)
        Me.GroupBox7.Controls.Add(Me.txtFatherCommunicationLanguage)
        Me.GroupBox7.Controls.Add(Me.txtF_Origin)
        Me.GroupBox7.Controls.Add(Me.txtFatherLastName)
        Me.GroupBox7.Controls.Add(Me.txtFatherName)
        Me.GroupBox7.Location = New System.Drawing.Point(334, 20)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(400, 571)
        Me.GroupBox7.TabIndex = 1
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Πατέρας/Κηδεμόνας"
        '
        'txtFatherRefugee_ID
        '
        Me.txtFatherRefugee_ID.Location = New System.Drawing.Point(244, 193)
        Me.txtFatherRefugee_ID.Name = "txtFatherRefugee_ID"
        Me.txtFatherRefugee_ID.Size = New System.Drawing.Size(150, 26)
        Me.txtFatherRefugee_ID.TabIndex = 7
        '
        'txtF_Origin_Town
        '
        Me.txtF_Origin_Town.Location = New System.Drawing.Point(7, 127)
        Me.txtF_Origin_Town.Name = "txtF_Origin_Town"
        Me.txtF_Origin_Town.Size = New System.Drawing.Size(251, 26)
        Me.txtF_Origin_Town.TabIndex = 3
        '
        'chkEmailFather
        '
        Me.chkEmailFather.AutoSize = True
        Me.chkEmailFather.Location = New System.Drawing.Point(265, 367)
        Me.chkEmailFather.Name = "chkEmailFather"
        Me.chkEmailFather.Size = New System.Drawing.Size(67, 24)
        Me.chkEmailFather.TabIndex = 13
        Me.chkEmailFather.Text = "Email"
        Me.chkEmailFather.UseVisualStyleBackColor = True
        '
        'txtFatherRefugee_From
        '
        Me.txtFatherRefugee_From.Location = New System.Drawing.Point(91, 193)
        Me.txtFatherRefugee_From.Name = "txtFatherRefugee_From"
        Me.txtFatherRefugee_From.Size = New System.Drawing.Size(147, 26)
        Me.txtFatherRefugee_From.TabIndex = 6
        '
        'cbFather
        '
        Me.cbFather.AutoSize = True
        Me.cbFather.Location = New System.Drawing.Point(264, 503)
        Me.cbFather.Name = "cbFather"
        Me.cbFather.Size = New System.Drawing.Size(73, 24)
        Me.cbFather.TabIndex = 18
        Me.cbFather.Text = "(SMS)"
        Me.cbFather.UseVisualStyleBackColor = True
        '
        'cbF_Education
        '
        Me.cbF_Education.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbF_Education.FormattingEnabled = True
        Me.cbF_Education.Items.AddRange(New Object() {"", "Δημοτική Εκπαίδευση", "Μέση Εκπαίδευση", "Ανώτερη Εκπαίδευση", "Ανώτατη Εκπαίδευση"})
        Me.cbF_Education.Location = New System.Drawing.Point(7, 535)
        Me.cbF_Education.Name = "cbF_Education"
        Me.cbF_Education.Size = New System.Drawing.Size(251, 28)
        Me.cbF_Education.TabIndex = 19
        '
        'txtF_MobPhone
        '
        Me.txtF_MobPhone.Location = New System.Drawing.Point(7, 501)
        Me.txtF_MobPhone.Name = "txtF_MobPhone"
        Me.txtF_MobPhone.Size = New System.Drawing.Size(251, 26)
        Me.txtF_MobPhone.TabIndex = 17
        '
        'txtFatherHomePhone
        '
        Me.txtFatherHomePhone.Location = New System.Drawing.Point(7, 467)
        Me.txtFatherHomePhone.Name = "txtFatherHomePhone"
        Me.txtFatherHomePhone.Size = New System.Drawing.Size(251, 26)
        Me.txtFatherHomePhone.TabIndex = 16
        '
        'txtF_Email
        '
        Me.txtF_Email.Location = New System.Drawing.Point(7, 365)
        Me.txtF_Email.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtF_Email.Name = "txtF_Email"
        Me.txtF_Email.Size = New System.Drawing.Size(251, 26)
        Me.txtF_Email.TabIndex = 12
        '
        'txtFatherpostalCode
        '
        Me.txtFatherpostalCode.Location = New System.Drawing.Point(7, 297)
        Me.txtFatherpostalCode.Name = "txtFatherpostalCode"
        Me.txtFatherpostalCode.Size = New System.Drawing.Size(251, 26)
        Me.txtFatherpostalCode.TabIndex = 10
        '
        'txtFatherTownVillage
        '
        Me.txtFatherTownVillage.Location = New System.Drawing.Point(7, 331)
        Me.txtFatherTownVillage.Name = "txtFatherTownVillage"
        Me.txtFatherTownVillage.Size = New System.Drawing.Size(251, 26)
        Me.txtFatherTownVillage.TabIndex = 11
        '
        'txtFatherHomeAddress
        '
        Me.txtFatherHomeAddress.Location = New System.Drawing.Point(7, 263)
        Me.txtFatherHomeAddress.Name = "txtFatherHomeAddress"
        Me.txtFatherHomeAddress.Size = New System.Drawing.Size(251, 26)
        Me.txtFatherHomeAddress.TabIndex = 9
        '
        'txtF_WorkPhone
        '
        Me.txtF_WorkPhone.Location = New System.Drawing.Point(7, 433)
        Me.txtF_WorkPhone.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtF_WorkPhone.Name = "txtF_WorkPhone"
        Me.txtF_WorkPhone.Size = New System.Drawing.Size(251, 26)
        Me.txtF_WorkPhone.TabIndex = 15
        '
        'txtF_WorkAddress
        '
        Me.txtF_WorkAddress.Location = New System.Drawing.Point(7, 399)
        Me.txtF_WorkAddress.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtF_WorkAddress.Name = "txtF_WorkAddress"
        Me.txtF_WorkAddress.Size = New System.Drawing.Size(251, 26)
        Me.txtF_WorkAddress.TabIndex = 14
        '
        'txtF_Profession
        '
        Me.txtF_Profession.Location = New System.Drawing.Point(7, 229)
        Me.txtF_Profession.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtF_Profession.Name = "txtF_Profession"
        Me.txtF_Profession.Size = New System.Drawing.Size(251, 26)
        Me.txtF_Profession.TabIndex = 8
        '
        'cbFatherRefugee
        '
        Me.cbFatherRefugee.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFatherRefugee.FormattingEnabled = True
        Me.cbFatherRefugee.Items.AddRange(New Object() {"", "ΝΑΙ", "ΟΧΙ"})
        Me.cbFatherRefugee.Location = New System.Drawing.Point(7, 193)
        Me.cbFatherRefugee.Name = "cbFatherRefugee"
        Me.cbFatherRefugee.Size = New System.Drawing.Size(78, 28)
        Me.cbFatherRefugee.TabIndex = 5
        '
        'txtFatherCommunicationLanguage
        '
        Me.txtFatherCommunicationLanguage.Location = New System.Drawing.Point(7, 159)
        Me.txtFatherCommunicationLanguage.Name = "txtFatherCommunicationLanguage"
        Me.txtFatherCommunicationLanguage.Size = New System.Drawing.Size(251, 26)
        Me.txtFatherCommunicationLanguage.TabIndex = 4
        '
        'txtF_Origin
        '
        Me.txtF_Origin.Location = New System.Drawing.Point(7, 93)
        Me.txtF_Origin.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtF_Origin.Name = "txtF_Origin"
        Me.txtF_Origin.Size = New System.Drawing.Size(251, 26)
        Me.txtF_Origin.TabIndex = 2
        '
        'txtFatherLastName
        '
        Me.txtFatherLastName.Location = New System.Drawing.Point(7, 25)
        Me.txtFatherLastName.Name = "txtFatherLastName"
        Me.txtFatherLastName.Size = New System.Drawing.Size(251, 26)
        Me.txtFatherLastName.TabIndex = 0
        '
        'txtFatherName
        '
        Me.txtFatherName.Location = New System.Drawing.Point(7, 59)
        Me.txtFatherName.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtFatherName.Name = "txtFatherName"
        Me.txtFatherName.Size = New System.Drawing.Size(251, 26)
        Me.txtFatherName.TabIndex = 1
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label115)
        Me.TabPage2.Controls.Add(Me.Label96)
        Me.TabPage2.Controls.Add(Me.txtGuardianLastname)
        Me.TabPage2.Controls.Add(Me.txtGuardianProperty)
        Me.TabPage2.Controls.Add(Me.txtGuardianPhoneNumber)
        Me.TabPage2.Controls.Add(Me.txtGuardianName)
        Me.TabPage2.Controls.Add(Me.Label93)
        Me.TabPage2.Controls.Add(Me.Label95)
        Me.TabPage2.Controls.Add(Me.Label94)
        Me.TabPage2.Controls.Add(Me.Label92)
        Me.TabPage2.Controls.Add(Me.Label91)
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.dgvChildKeeper)
        Me.TabPage2.Controls.Add(Me.Label90)
        Me.TabPage2.Controls.Add(Me.dgvGuardian)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.cbMotherLivingStatus)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.cbFatherLivingStatus)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.chkLargeFamily)
        Me.TabPage2.Controls.Add(Me.dgvChildDetails)
        Me.TabPage2.Controls.Add(Me.Label21)
        Me.TabPage2.Controls.Add(Me.cmbNoOfMarriedChildren)
        Me.TabPage2.Controls.Add(Me.cmbNoOfChildren)
        Me.TabPage2.Controls.Add(Me.Label27)
        Me.TabPage2.Controls.Add(Me.Label26)
        Me.TabPage2.Location = New System.Drawing.Point(4, 29)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage2.Size = New System.Drawing.Size(1235, 594)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Οικογενειακή Κατάσταση"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label115
        '
        Me.Label115.AutoSize = True
        Me.Label115.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label115.Location = New System.Drawing.Point(18, 453)
        Me.Label115.Name = "Label115"
        Me.Label115.Size = New System.Drawing.Size(512, 20)
        Me.Label115.TabIndex = 50
        Me.Label115.Text = "(Να επισυναφθεί εκχωρητήριο διάταγμα αρμόδιου δικαστηρίου)"
        '
        'Label96
        '
        Me.Label96.AutoSize = True
        Me.Label96.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label96.Location = New System.Drawing.Point(17, 569)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(296, 20)
        Me.Label96.TabIndex = 49
        Me.Label96.Text = "(Να επισυναφθεί έγγραφο ανάθεσης)"
        '
        'txtGuardianLastname
        '
        Me.txtGuardianLastname.Location = New System.Drawing.Point(327, 504)
        Me.txtGuardianLastname.Name = "txtGuardianLastname"
        Me.txtGuardianLastname.Size = New System.Drawing.Size(147, 26)
        Me.txtGuardianLastname.TabIndex = 8
        '
        'txtGuardianProperty
        '
        Me.txtGuardianProperty.Location = New System.Drawing.Point(937, 504)
        Me.txtGuardianProperty.Name = "txtGuardianProperty"
        Me.txtGuardianProperty.Size = New System.Drawing.Size(146, 26)
        Me.txtGuardianProperty.TabIndex = 9
        '
        'txtGuardianPhoneNumber
        '
        Me.txtGuardianPhoneNumber.Location = New System.Drawing.Point(199, 540)
        Me.txtGuardianPhoneNumber.Name = "txtGuardianPhoneNumber"
        Me.txtGuardianPhoneNumber.Size = New System.Drawing.Size(146, 26)
        Me.txtGuardianPhoneNumber.TabIndex = 10
        '
        'txtGuardianName
        '
        Me.txtGuardianName.Location = New System.Drawing.Point(82, 504)
        Me.txtGuardianName.Name = "txtGuardianName"
        Me.txtGuardianName.Size = New System.Drawing.Size(146, 26)
        Me.txtGuardianName.TabIndex = 7
        '
        'Label93
        '
        Me.Label93.AutoSize = True
        Me.Label93.Location = New System.Drawing.Point(245, 507)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(76, 20)
        Me.Label93.TabIndex = 46
        Me.Label93.Text = "Επώνυμο:"
        '
        'Label95
        '
        Me.Label95.AutoSize = True
        Me.Label95.Location = New System.Drawing.Point(17, 543)
        Me.Label95.Name = "Label95"
        Me.Label95.Size = New System.Drawing.Size(176, 20)
        Me.Label95.TabIndex = 46
        Me.Label95.Text = "Τηλέφωνο Επικοινωνίας:"
        '
        'Label94
        '
        Me.Label94.AutoSize = True
        Me.Label94.Location = New System.Drawing.Point(480, 507)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(447, 20)
        Me.Label94.TabIndex = 46
        Me.Label94.Text = "Ιδιότητα (π.χ. Κοινωνικός Λειτουργός, Ανάδοχος γονιός κ.λπ.):"
        '
        'Label92
        '
        Me.Label92.AutoSize = True
        Me.Label92.Location = New System.Drawing.Point(17, 507)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(59, 20)
        Me.Label92.TabIndex = 46
        Me.Label92.Text = "Ονομα:"
        '
        'Label91
        '
        Me.Label91.AutoSize = True
        Me.Label91.Location = New System.Drawing.Point(17, 481)
        Me.Label91.Name = "Label91"
        Me.Label91.Size = New System.Drawing.Size(626, 20)
        Me.Label91.TabIndex = 44
        Me.Label91.Text = "Σε περίπτωση όπου ο κηδεμόνας είναι άλλος από τους γονείς παρακαλώ συμπληρώστε:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label14.Location = New System.Drawing.Point(17, 329)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(512, 20)
        Me.Label14.TabIndex = 43
        Me.Label14.Text = "(Να επισυναφθεί εκχωρητήριο διάταγμα αρμόδιου δικαστηρίου)"
        '
        'dgvChildKeeper
        '
        Me.dgvChildKeeper.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvChildKeeper.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ChildKeeper})
        Me.dgvChildKeeper.Location = New System.Drawing.Point(21, 262)
        Me.dgvChildKeeper.Name = "dgvChildKeeper"
        Me.dgvChildKeeper.RowHeadersVisible = False
        Me.dgvChildKeeper.Size = New System.Drawing.Size(1098, 64)
        Me.dgvChildKeeper.TabIndex = 5
        '
        'ChildKeeper
        '
        Me.ChildKeeper.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ChildKeeper.HeaderText = "Όνομα Γονέα"
        Me.ChildKeeper.Name = "ChildKeeper"
        '
        'Label90
        '
        Me.Label90.Location = New System.Drawing.Point(17, 359)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(1105, 24)
        Me.Label90.TabIndex = 41
        Me.Label90.Text = "Στην περίπτωση που η γονική μέριμνα του παιδιού ασκείται αποκλειστικά από τον ένα " & _
    "εκ των δύο γονέων, παρακαλούμε όπως δηλώσετε το όνομά του/της:"
        '
        'dgvGuardian
        '
        Me.dgvGuardian.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvGuardian.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Guardian})
        Me.dgvGuardian.Location = New System.Drawing.Point(21, 386)
        Me.dgvGuardian.Name = "dgvGuardian"
        Me.dgvGuardian.RowHeadersVisible = False
        Me.dgvGuardian.Size = New System.Drawing.Size(1098, 64)
        Me.dgvGuardian.TabIndex = 6
        '
        'Guardian
        '
        Me.Guardian.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Guardian.HeaderText = "Όνομα ατόμου που ασκεί τη γονική μέριμνα"
        Me.Guardian.Name = "Guardian"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(17, 211)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(1105, 48)
        Me.Label11.TabIndex = 41
        Me.Label11.Text = "Στην περίπτωση εν διαστάσει ή διαζευγμένων γονέων, δηλώστε το όνομα του γονέα που" & _
    " είναι υπεύθυνος/η για την καθημερινή φύλαξη, φροντίδα και επιμέλεια του παιδιού:"
        '
        'cbMotherLivingStatus
        '
        Me.cbMotherLivingStatus.FormattingEnabled = True
        Me.cbMotherLivingStatus.Items.AddRange(New Object() {"", "Μένει με την οικογένεια", "Δεν Μένει με την οικογένεια", "Απεβίωσε"})
        Me.cbMotherLivingStatus.Location = New System.Drawing.Point(619, 12)
        Me.cbMotherLivingStatus.Name = "cbMotherLivingStatus"
        Me.cbMotherLivingStatus.Size = New System.Drawing.Size(345, 28)
        Me.cbMotherLivingStatus.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(543, 15)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(70, 20)
        Me.Label10.TabIndex = 39
        Me.Label10.Text = "Μητέρα:"
        '
        'cbFatherLivingStatus
        '
        Me.cbFatherLivingStatus.FormattingEnabled = True
        Me.cbFatherLivingStatus.Items.AddRange(New Object() {"", "Μένει με την οικογένεια", "Δεν Μένει με την οικογένεια", "Απεβίωσε"})
        Me.cbFatherLivingStatus.Location = New System.Drawing.Point(102, 12)
        Me.cbFatherLivingStatus.Name = "cbFatherLivingStatus"
        Me.cbFatherLivingStatus.Size = New System.Drawing.Size(345, 28)
        Me.cbFatherLivingStatus.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(18, 15)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(78, 20)
        Me.Label9.TabIndex = 39
        Me.Label9.Text = "Πατέρας:"
        '
        'chkLargeFamily
        '
        Me.chkLargeFamily.AutoSize = True
        Me.chkLargeFamily.Location = New System.Drawing.Point(935, 54)
        Me.chkLargeFamily.Name = "chkLargeFamily"
        Me.chkLargeFamily.Size = New System.Drawing.Size(188, 24)
        Me.chkLargeFamily.TabIndex = 5
        Me.chkLargeFamily.Text = "Πολύτεκνη Οικογένεια"
        Me.chkLargeFamily.UseVisualStyleBackColor = True
        '
        'dgvChildDetails
        '
        Me.dgvChildDetails.AllowUserToAddRows = False
        Me.dgvChildDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvChildDetails.Location = New System.Drawing.Point(21, 110)
        Me.dgvChildDetails.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvChildDetails.Name = "dgvChildDetails"
        Me.dgvChildDetails.RowTemplate.Height = 25
        Me.dgvChildDetails.Size = New System.Drawing.Size(1099, 96)
        Me.dgvChildDetails.TabIndex = 4
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(18, 85)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(580, 20)
        Me.Label21.TabIndex = 32
        Me.Label21.Text = "Στοιχεία παιδιών της οικογένειας που ζουν στο ίδιο σπίτι με τον/τη μαθητή/τρια:"
        '
        'cmbNoOfMarriedChildren
        '
        Me.cmbNoOfMarriedChildren.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNoOfMarriedChildren.Enabled = False
        Me.cmbNoOfMarriedChildren.FormattingEnabled = True
        Me.cmbNoOfMarriedChildren.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.cmbNoOfMarriedChildren.Location = New System.Drawing.Point(852, 52)
        Me.cmbNoOfMarriedChildren.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbNoOfMarriedChildren.Name = "cmbNoOfMarriedChildren"
        Me.cmbNoOfMarriedChildren.Size = New System.Drawing.Size(72, 28)
        Me.cmbNoOfMarriedChildren.TabIndex = 3
        '
        'cmbNoOfChildren
        '
        Me.cmbNoOfChildren.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNoOfChildren.FormattingEnabled = True
        Me.cmbNoOfChildren.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.cmbNoOfChildren.Location = New System.Drawing.Point(535, 52)
        Me.cmbNoOfChildren.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbNoOfChildren.Name = "cmbNoOfChildren"
        Me.cmbNoOfChildren.Size = New System.Drawing.Size(72, 28)
        Me.cmbNoOfChildren.TabIndex = 2
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(615, 55)
        Me.Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(229, 20)
        Me.Label27.TabIndex = 13
        Me.Label27.Text = "Αριθμός Παντρεμένων Παιδιών:"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(18, 55)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(509, 20)
        Me.Label26.TabIndex = 12
        Me.Label26.Text = "Αριθμός Παιδιών στην οικογένεια (συμπεριλαμβανομένου του μαθητή):"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox11)
        Me.TabPage3.Controls.Add(Me.GroupBox10)
        Me.TabPage3.Controls.Add(Me.GroupBox9)
        Me.TabPage3.Location = New System.Drawing.Point(4, 29)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage3.Size = New System.Drawing.Size(1235, 594)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Διάφορες πληροφορίες για το μαθητή:"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.dgvPrivateLessonsInfo)
        Me.GroupBox11.Controls.Add(Me.Label31)
        Me.GroupBox11.Controls.Add(Me.rbPrivateLessonsInfo_No)
        Me.GroupBox11.Controls.Add(Me.rbPrivateLessonsInfo_Yes)
        Me.GroupBox11.Location = New System.Drawing.Point(9, 179)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox11.Size = New System.Drawing.Size(730, 162)
        Me.GroupBox11.TabIndex = 1
        Me.GroupBox11.TabStop = False
        '
        'dgvPrivateLessonsInfo
        '
        Me.dgvPrivateLessonsInfo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPrivateLessonsInfo.Enabled = False
        Me.dgvPrivateLessonsInfo.Location = New System.Drawing.Point(14, 49)
        Me.dgvPrivateLessonsInfo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvPrivateLessonsInfo.Name = "dgvPrivateLessonsInfo"
        Me.dgvPrivateLessonsInfo.Size = New System.Drawing.Size(690, 100)
        Me.dgvPrivateLessonsInfo.TabIndex = 2
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(9, 25)
        Me.Label31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(575, 20)
        Me.Label31.TabIndex = 1
        Me.Label31.Text = "Παρακολουθεί ιδιαίτερα μαθήματα; (εάν ναι, ποια μαθήματα και για ποιο σκοπό):"
        '
        'rbPrivateLessonsInfo_No
        '
        Me.rbPrivateLessonsInfo_No.AutoSize = True
        Me.rbPrivateLessonsInfo_No.Checked = True
        Me.rbPrivateLessonsInfo_No.Location = New System.Drawing.Point(651, 22)
        Me.rbPrivateLessonsInfo_No.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbPrivateLessonsInfo_No.Name = "rbPrivateLessonsInfo_No"
        Me.rbPrivateLessonsInfo_No.Size = New System.Drawing.Size(51, 24)
        Me.rbPrivateLessonsInfo_No.TabIndex = 1
        Me.rbPrivateLessonsInfo_No.TabStop = True
        Me.rbPrivateLessonsInfo_No.Text = "Όχι"
        Me.rbPrivateLessonsInfo_No.UseVisualStyleBackColor = True
        '
        'rbPrivateLessonsInfo_Yes
        '
        Me.rbPrivateLessonsInfo_Yes.AutoSize = True
        Me.rbPrivateLessonsInfo_Yes.Location = New System.Drawing.Point(592, 22)
        Me.rbPrivateLessonsInfo_Yes.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbPrivateLessonsInfo_Yes.Name = "rbPrivateLessonsInfo_Yes"
        Me.rbPrivateLessonsInfo_Yes.Size = New System.Drawing.Size(51, 24)
        Me.rbPrivateLessonsInfo_Yes.TabIndex = 0
        Me.rbPrivateLessonsInfo_Yes.TabStop = True
        Me.rbPrivateLessonsInfo_Yes.Text = "Ναι"
        Me.rbPrivateLessonsInfo_Yes.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.dgvRoomMates)
        Me.GroupBox10.Controls.Add(Me.Label32)
        Me.GroupBox10.Controls.Add(Me.rbRoomMates_No)
        Me.GroupBox10.Controls.Add(Me.rbRoomMates_Yes)
        Me.GroupBox10.Location = New System.Drawing.Point(9, 351)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox10.Size = New System.Drawing.Size(730, 161)
        Me.GroupBox10.TabIndex = 2
        Me.GroupBox10.TabStop = False
        '
        'dgvRoomMates
        '
        Me.dgvRoomMates.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRoomMates.Enabled = False
        Me.dgvRoomMates.Location = New System.Drawing.Point(14, 49)
        Me.dgvRoomMates.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvRoomMates.Name = "dgvRoomMates"
        Me.dgvRoomMates.Size = New System.Drawing.Size(690, 100)
        Me.dgvRoomMates.TabIndex = 2
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(9, 25)
        Me.Label32.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(401, 20)
        Me.Label32.TabIndex = 0
        Me.Label32.Text = "Έχει δικό του δωμάτιο; (Εάν όχι με ποιούς συγκατοικεί):"
        '
        'rbRoomMates_No
        '
        Me.rbRoomMates_No.AutoSize = True
        Me.rbRoomMates_No.Location = New System.Drawing.Point(651, 21)
        Me.rbRoomMates_No.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbRoomMates_No.Name = "rbRoomMates_No"
        Me.rbRoomMates_No.Size = New System.Drawing.Size(51, 24)
        Me.rbRoomMates_No.TabIndex = 1
        Me.rbRoomMates_No.TabStop = True
        Me.rbRoomMates_No.Text = "Όχι"
        Me.rbRoomMates_No.UseVisualStyleBackColor = True
        '
        'rbRoomMates_Yes
        '
        Me.rbRoomMates_Yes.AutoSize = True
        Me.rbRoomMates_Yes.Checked = True
        Me.rbRoomMates_Yes.Location = New System.Drawing.Point(592, 21)
        Me.rbRoomMates_Yes.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbRoomMates_Yes.Name = "rbRoomMates_Yes"
        Me.rbRoomMates_Yes.Size = New System.Drawing.Size(51, 24)
        Me.rbRoomMates_Yes.TabIndex = 0
        Me.rbRoomMates_Yes.TabStop = True
        Me.rbRoomMates_Yes.Text = "Ναι"
        Me.rbRoomMates_Yes.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.txtStudentWorks)
        Me.GroupBox9.Controls.Add(Me.Label25)
        Me.GroupBox9.Controls.Add(Me.rbStudentWorks_No)
        Me.GroupBox9.Controls.Add(Me.rbStudentWorks_Yes)
        Me.GroupBox9.Location = New System.Drawing.Point(9, 9)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox9.Size = New System.Drawing.Size(730, 160)
        Me.GroupBox9.TabIndex = 0
        Me.GroupBox9.TabStop = False
        '
        'txtStudentWorks
        '
        Me.txtStudentWorks.Enabled = False
        Me.txtStudentWorks.Location = New System.Drawing.Point(14, 49)
        Me.txtStudentWorks.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtStudentWorks.Multiline = True
        Me.txtStudentWorks.Name = "txtStudentWorks"
        Me.txtStudentWorks.Size = New System.Drawing.Size(690, 100)
        Me.txtStudentWorks.TabIndex = 2
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(9, 25)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(188, 20)
        Me.Label25.TabIndex = 2
        Me.Label25.Text = "Εργάζεται; (Εάν ναί πού):"
        '
        'rbStudentWorks_No
        '
        Me.rbStudentWorks_No.AutoSize = True
        Me.rbStudentWorks_No.Checked = True
        Me.rbStudentWorks_No.Location = New System.Drawing.Point(651, 21)
        Me.rbStudentWorks_No.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbStudentWorks_No.Name = "rbStudentWorks_No"
        Me.rbStudentWorks_No.Size = New System.Drawing.Size(51, 24)
        Me.rbStudentWorks_No.TabIndex = 1
        Me.rbStudentWorks_No.TabStop = True
        Me.rbStudentWorks_No.Text = "Όχι"
        Me.rbStudentWorks_No.UseVisualStyleBackColor = True
        '
        'rbStudentWorks_Yes
        '
        Me.rbStudentWorks_Yes.AutoSize = True
        Me.rbStudentWorks_Yes.Location = New System.Drawing.Point(592, 21)
        Me.rbStudentWorks_Yes.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbStudentWorks_Yes.Name = "rbStudentWorks_Yes"
        Me.rbStudentWorks_Yes.Size = New System.Drawing.Size(51, 24)
        Me.rbStudentWorks_Yes.TabIndex = 0
        Me.rbStudentWorks_Yes.Text = "Ναι"
        Me.rbStudentWorks_Yes.UseVisualStyleBackColor = True
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.chklblOutOfSchoolActivities_No)
        Me.TabPage8.Controls.Add(Me.chklblOutOfSchoolActivities_Yes)
        Me.TabPage8.Controls.Add(Me.lblOutOfSchoolActivities)
        Me.TabPage8.Controls.Add(Me.chkPublishPhotos_No)
        Me.TabPage8.Controls.Add(Me.chkPublishPhotos_Yes)
        Me.TabPage8.Controls.Add(Me.lblPublishPhotos)
        Me.TabPage8.Controls.Add(Me.chkLeaveAfter6_No)
        Me.TabPage8.Controls.Add(Me.chkLeaveAfter6_Yes)
        Me.TabPage8.Controls.Add(Me.lblLeaveAfter6)
        Me.TabPage8.Controls.Add(Me.dgvEmergencyContact)
        Me.TabPage8.Controls.Add(Me.Label97)
        Me.TabPage8.Location = New System.Drawing.Point(4, 29)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(1235, 594)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "Άμεση Επικοινωνία:"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'chklblOutOfSchoolActivities_No
        '
        Me.chklblOutOfSchoolActivities_No.AutoSize = True
        Me.chklblOutOfSchoolActivities_No.Checked = True
        Me.chklblOutOfSchoolActivities_No.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chklblOutOfSchoolActivities_No.Location = New System.Drawing.Point(1072, 477)
        Me.chklblOutOfSchoolActivities_No.Name = "chklblOutOfSchoolActivities_No"
        Me.chklblOutOfSchoolActivities_No.Size = New System.Drawing.Size(56, 24)
        Me.chklblOutOfSchoolActivities_No.TabIndex = 6
        Me.chklblOutOfSchoolActivities_No.Text = "ΟΧΙ"
        Me.chklblOutOfSchoolActivities_No.UseVisualStyleBackColor = True
        Me.chklblOutOfSchoolActivities_No.Visible = False
        '
        'chklblOutOfSchoolActivities_Yes
        '
        Me.chklblOutOfSchoolActivities_Yes.AutoSize = True
        Me.chklblOutOfSchoolActivities_Yes.Location = New System.Drawing.Point(1011, 478)
        Me.chklblOutOfSchoolActivities_Yes.Name = "chklblOutOfSchoolActivities_Yes"
        Me.chklblOutOfSchoolActivities_Yes.Size = New System.Drawing.Size(55, 24)
        Me.chklblOutOfSchoolActivities_Yes.TabIndex = 5
        Me.chklblOutOfSchoolActivities_Yes.Text = "ΝΑΙ"
        Me.chklblOutOfSchoolActivities_Yes.UseVisualStyleBackColor = True
        Me.chklblOutOfSchoolActivities_Yes.Visible = False
        '
        'lblOutOfSchoolActivities
        '
        Me.lblOutOfSchoolActivities.Location = New System.Drawing.Point(8, 478)
        Me.lblOutOfSchoolActivities.Name = "lblOutOfSchoolActivities"
        Me.lblOutOfSchoolActivities.Size = New System.Drawing.Size(986, 47)
        Me.lblOutOfSchoolActivities.TabIndex = 8
        Me.lblOutOfSchoolActivities.Text = resources.GetString("lblOutOfSchoolActivities.Text")
        Me.lblOutOfSchoolActivities.Visible = False
        '
        'chkPublishPhotos_No
        '
        Me.chkPublishPhotos_No.AutoSize = True
        Me.chkPublishPhotos_No.Checked = True
        Me.chkPublishPhotos_No.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPublishPhotos_No.Location = New System.Drawing.Point(1072, 415)
        Me.chkPublishPhotos_No.Name = "chkPublishPhotos_No"
        Me.chkPublishPhotos_No.Size = New System.Drawing.Size(56, 24)
        Me.chkPublishPhotos_No.TabIndex = 4
        Me.chkPublishPhotos_No.Text = "ΟΧΙ"
        Me.chkPublishPhotos_No.UseVisualStyleBackColor = True
        Me.chkPublishPhotos_No.Visible = False
        '
        'chkPublishPhotos_Yes
        '
        Me.chkPublishPhotos_Yes.AutoSize = True
        Me.chkPublishPhotos_Yes.Location = New System.Drawing.Point(1011, 415)
        Me.chkPublishPhotos_Yes.Name = "chkPublishPhotos_Yes"
        Me.chkPublishPhotos_Yes.Size = New System.Drawing.Size(55, 24)
        Me.chkPublishPhotos_Yes.TabIndex = 3
        Me.chkPublishPhotos_Yes.Text = "ΝΑΙ"
        Me.chkPublishPhotos_Yes.UseVisualStyleBackColor = True
        Me.chkPublishPhotos_Yes.Visible = False
        '
        'lblPublishPhotos
        '
        Me.lblPublishPhotos.Location = New System.Drawing.Point(8, 416)
        Me.lblPublishPhotos.Name = "lblPublishPhotos"
        Me.lblPublishPhotos.Size = New System.Drawing.Size(986, 47)
        Me.lblPublishPhotos.TabIndex = 5
        Me.lblPublishPhotos.Text = "Αποδέχομαι τη δημοσιοποίηση φωτογραφικού υλικού ή και βίντεο του παιδιού μου, από" & _
    " δράσεις στο Σχολείο σε έντυπα ή και την ιστοσελίδα του Σχολείου."
        Me.lblPublishPhotos.Visible = False
        '
        'chkLeaveAfter6_No
        '
        Me.chkLeaveAfter6_No.AutoSize = True
        Me.chkLeaveAfter6_No.Checked = True
        Me.chkLeaveAfter6_No.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLeaveAfter6_No.Location = New System.Drawing.Point(1072, 343)
        Me.chkLeaveAfter6_No.Name = "chkLeaveAfter6_No"
        Me.chkLeaveAfter6_No.Size = New System.Drawing.Size(56, 24)
        Me.chkLeaveAfter6_No.TabIndex = 2
        Me.chkLeaveAfter6_No.Text = "ΟΧΙ"
        Me.chkLeaveAfter6_No.UseVisualStyleBackColor = True
        Me.chkLeaveAfter6_No.Visible = False
        '
        'chkLeaveAfter6_Yes
        '
        Me.chkLeaveAfter6_Yes.AutoSize = True
        Me.chkLeaveAfter6_Yes.Location = New System.Drawing.Point(1011, 343)
        Me.chkLeaveAfter6_Yes.Name = "chkLeaveAfter6_Yes"
        Me.chkLeaveAfter6_Yes.Size = New System.Drawing.Size(55, 24)
        Me.chkLeaveAfter6_Yes.TabIndex = 1
        Me.chkLeaveAfter6_Yes.Text = "ΝΑΙ"
        Me.chkLeaveAfter6_Yes.UseVisualStyleBackColor = True
        Me.chkLeaveAfter6_Yes.Visible = False
        '
        'lblLeaveAfter6
        '
        Me.lblLeaveAfter6.Location = New System.Drawing.Point(8, 343)
        Me.lblLeaveAfter6.Name = "lblLeaveAfter6"
        Me.lblLeaveAfter6.Size = New System.Drawing.Size(986, 47)
        Me.lblLeaveAfter6.TabIndex = 2
        Me.lblLeaveAfter6.Text = "Στην περίπτωση που απουσιάζει καθηγητής με τον οποίο το παιδί μου έχει μάθημα την" & _
    " τελευταία περίοδο, αποδέχομαι να του επιτραπεί να αποχωρήσει από το Σχολείο στη" & _
    "ν αρχή της περιόδου."
        Me.lblLeaveAfter6.Visible = False
        '
        'dgvEmergencyContact
        '
        Me.dgvEmergencyContact.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEmergencyContact.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ContactPerson, Me.ContactNumber, Me.ContactRelationship})
        Me.dgvEmergencyContact.Location = New System.Drawing.Point(12, 71)
        Me.dgvEmergencyContact.Name = "dgvEmergencyContact"
        Me.dgvEmergencyContact.Size = New System.Drawing.Size(1116, 218)
        Me.dgvEmergencyContact.TabIndex = 0
        '
        'ContactPerson
        '
        Me.ContactPerson.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ContactPerson.HeaderText = "Όνομα"
        Me.ContactPerson.Name = "ContactPerson"
        '
        'ContactNumber
        '
        Me.ContactNumber.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ContactNumber.HeaderText = "Τηλέφωνο"
        Me.ContactNumber.Name = "ContactNumber"
        '
        'ContactRelationship
        '
        Me.ContactRelationship.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ContactRelationship.HeaderText = "Σχέση/συγγένεια με μαθητή/τρια"
        Me.ContactRelationship.Name = "ContactRelationship"
        '
        'Label97
        '
        Me.Label97.Location = New System.Drawing.Point(8, 15)
        Me.Label97.Name = "Label97"
        Me.Label97.Size = New System.Drawing.Size(1135, 53)
        Me.Label97.TabIndex = 0
        Me.Label97.Text = "Δώστε τα στοιχεία ατόμου/ατόμων για άμεση επικοινωνία σε περίπτωση που παραστεί έ" & _
    "κτακτη ανάγκη και δεν είναι εφικτή η επικοινωνία με κανέναν από τους γονείς /κηδ" & _
    "εμόνες."
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.chkHelp_SocialServices_No)
        Me.TabPage9.Controls.Add(Me.chkHelp_SocialServices_Yes)
        Me.TabPage9.Controls.Add(Me.Label114)
        Me.TabPage9.Controls.Add(Me.txtPsycho)
        Me.TabPage9.Controls.Add(Me.Label113)
        Me.TabPage9.Controls.Add(Me.txtOtherProblems)
        Me.TabPage9.Controls.Add(Me.chkOtherProblems_No)
        Me.TabPage9.Controls.Add(Me.chkOtherProblems_Yes)
        Me.TabPage9.Controls.Add(Me.Label104)
        Me.TabPage9.Controls.Add(Me.txtFacilities)
        Me.TabPage9.Controls.Add(Me.chkFacilities_No)
        Me.TabPage9.Controls.Add(Me.chkFacilities_Yes)
        Me.TabPage9.Controls.Add(Me.Label103)
        Me.TabPage9.Controls.Add(Me.Label101)
        Me.TabPage9.Controls.Add(Me.chkPublicHelp_EEE_No)
        Me.TabPage9.Controls.Add(Me.chkPublicHelp_EEE_Yes)
        Me.TabPage9.Controls.Add(Me.Label102)
        Me.TabPage9.Controls.Add(Me.Label100)
        Me.TabPage9.Controls.Add(Me.txtPublicHelp_Any)
        Me.TabPage9.Controls.Add(Me.chkPublicHelp_Any_No)
        Me.TabPage9.Controls.Add(Me.chkPublicHelp_Any_Yes)
        Me.TabPage9.Controls.Add(Me.Label99)
        Me.TabPage9.Controls.Add(Me.txtStudentHealthProblems_Contact)
        Me.TabPage9.Controls.Add(Me.chkStudentHealthProblems_Contact_No)
        Me.TabPage9.Controls.Add(Me.chkStudentHealthProblems_Contact_Yes)
        Me.TabPage9.Controls.Add(Me.Label98)
        Me.TabPage9.Controls.Add(Me.txtStudentHealthProblems)
        Me.TabPage9.Controls.Add(Me.chkStudentHealthProblems_No)
        Me.TabPage9.Controls.Add(Me.chkStudentHealthProblems_Yes)
        Me.TabPage9.Controls.Add(Me.Label51)
        Me.TabPage9.Location = New System.Drawing.Point(4, 29)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Size = New System.Drawing.Size(1235, 594)
        Me.TabPage9.TabIndex = 8
        Me.TabPage9.Text = "Γενικές Ερωτήσεις"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'chkHelp_SocialServices_No
        '
        Me.chkHelp_SocialServices_No.AutoSize = True
        Me.chkHelp_SocialServices_No.Checked = True
        Me.chkHelp_SocialServices_No.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHelp_SocialServices_No.Location = New System.Drawing.Point(1068, 395)
        Me.chkHelp_SocialServices_No.Name = "chkHelp_SocialServices_No"
        Me.chkHelp_SocialServices_No.Size = New System.Drawing.Size(56, 24)
        Me.chkHelp_SocialServices_No.TabIndex = 13
        Me.chkHelp_SocialServices_No.Text = "ΟΧΙ"
        Me.chkHelp_SocialServices_No.UseVisualStyleBackColor = True
        '
        'chkHelp_SocialServices_Yes
        '
        Me.chkHelp_SocialServices_Yes.AutoSize = True
        Me.chkHelp_SocialServices_Yes.Location = New System.Drawing.Point(1007, 396)
        Me.chkHelp_SocialServices_Yes.Name = "chkHelp_SocialServices_Yes"
        Me.chkHelp_SocialServices_Yes.Size = New System.Drawing.Size(55, 24)
        Me.chkHelp_SocialServices_Yes.TabIndex = 12
        Me.chkHelp_SocialServices_Yes.Text = "ΝΑΙ"
        Me.chkHelp_SocialServices_Yes.UseVisualStyleBackColor = True
        '
        'Label114
        '
        Me.Label114.AutoSize = True
        Me.Label114.Location = New System.Drawing.Point(8, 396)
        Me.Label114.Name = "Label114"
        Me.Label114.Size = New System.Drawing.Size(663, 20)
        Me.Label114.TabIndex = 38
        Me.Label114.Text = "Η οικογένεια είναι λήπτης Δημοσίου Βοηθήματος από τις Υπηρεσίες Κοινωνικής Ευημερ" & _
    "ίας;"
        '
        'txtPsycho
        '
        Me.txtPsycho.Location = New System.Drawing.Point(12, 201)
        Me.txtPsycho.Multiline = True
        Me.txtPsycho.Name = "txtPsycho"
        Me.txtPsycho.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtPsycho.Size = New System.Drawing.Size(988, 26)
        Me.txtPsycho.TabIndex = 6
        '
        'Label113
        '
        Me.Label113.Location = New System.Drawing.Point(8, 146)
        Me.Label113.Name = "Label113"
        Me.Label113.Size = New System.Drawing.Size(997, 52)
        Me.Label113.TabIndex = 36
        Me.Label113.Text = "Ο/Η μαθητής/τρια παρακολουθείται από άλλες υποστηρικτικές υπηρεσίες για θέματα υγε" & _
    "ίας (συμπεριλαμβανομένης και ψυχικής); Αν ναι, να αναφέρετε από ποιες:"
        '
        'txtOtherProblems
        '
        Me.txtOtherProblems.Enabled = False
        Me.txtOtherProblems.Location = New System.Drawing.Point(8, 539)
        Me.txtOtherProblems.Multiline = True
        Me.txtOtherProblems.Name = "txtOtherProblems"
        Me.txtOtherProblems.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOtherProblems.Size = New System.Drawing.Size(993, 52)
        Me.txtOtherProblems.TabIndex = 19
        '
        'chkOtherProblems_No
        '
        Me.chkOtherProblems_No.AutoSize = True
        Me.chkOtherProblems_No.Checked = True
        Me.chkOtherProblems_No.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOtherProblems_No.Location = New System.Drawing.Point(1068, 539)
        Me.chkOtherProblems_No.Name = "chkOtherProblems_No"
        Me.chkOtherProblems_No.Size = New System.Drawing.Size(56, 24)
        Me.chkOtherProblems_No.TabIndex = 18
        Me.chkOtherProblems_No.Text = "ΟΧΙ"
        Me.chkOtherProblems_No.UseVisualStyleBackColor = True
        '
        'chkOtherProblems_Yes
        '
        Me.chkOtherProblems_Yes.AutoSize = True
        Me.chkOtherProblems_Yes.Location = New System.Drawing.Point(1007, 539)
        Me.chkOtherProblems_Yes.Name = "chkOtherProblems_Yes"
        Me.chkOtherProblems_Yes.Size = New System.Drawing.Size(55, 24)
        Me.chkOtherProblems_Yes.TabIndex = 17
        Me.chkOtherProblems_Yes.Text = "ΝΑΙ"
        Me.chkOtherProblems_Yes.UseVisualStyleBackColor = True
        '
        'Label104
        '
        Me.Label104.Location = New System.Drawing.Point(4, 511)
        Me.Label104.Name = "Label104"
        Me.Label104.Size = New System.Drawing.Size(997, 25)
        Me.Label104.TabIndex = 32
        Me.Label104.Text = "Αντιμετωπίζει η οικογένεια άλλου είδους δυσκολίες ή προβλήματα; Αν επιθυμείτε μπορ" & _
    "είτε να αναφερθείτε εδώ συνοπτικά:"
        '
        'txtFacilities
        '
        Me.txtFacilities.Enabled = False
        Me.txtFacilities.Location = New System.Drawing.Point(8, 483)
        Me.txtFacilities.Multiline = True
        Me.txtFacilities.Name = "txtFacilities"
        Me.txtFacilities.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtFacilities.Size = New System.Drawing.Size(993, 25)
        Me.txtFacilities.TabIndex = 16
        '
        'chkFacilities_No
        '
        Me.chkFacilities_No.AutoSize = True
        Me.chkFacilities_No.Checked = True
        Me.chkFacilities_No.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFacilities_No.Location = New System.Drawing.Point(1068, 456)
        Me.chkFacilities_No.Name = "chkFacilities_No"
        Me.chkFacilities_No.Size = New System.Drawing.Size(56, 24)
        Me.chkFacilities_No.TabIndex = 15
        Me.chkFacilities_No.Text = "ΟΧΙ"
        Me.chkFacilities_No.UseVisualStyleBackColor = True
        '
        'chkFacilities_Yes
        '
        Me.chkFacilities_Yes.AutoSize = True
        Me.chkFacilities_Yes.Location = New System.Drawing.Point(1007, 456)
        Me.chkFacilities_Yes.Name = "chkFacilities_Yes"
        Me.chkFacilities_Yes.Size = New System.Drawing.Size(55, 24)
        Me.chkFacilities_Yes.TabIndex = 14
        Me.chkFacilities_Yes.Text = "ΝΑΙ"
        Me.chkFacilities_Yes.UseVisualStyleBackColor = True
        '
        'Label103
        '
        Me.Label103.Location = New System.Drawing.Point(3, 433)
        Me.Label103.Name = "Label103"
        Me.Label103.Size = New System.Drawing.Size(997, 47)
        Me.Label103.TabIndex = 28
        Me.Label103.Text = "Ο/Η μαθητής/τρια έχει εγκριθεί από την Επαρχιακή Επιτροπή Ειδικής Αγωγής και Εκπαί" & _
    "δευσης για διευκολύνσεις /απαλλαγές ή/και στήριξη;"
        '
        'Label101
        '
        Me.Label101.AutoSize = True
        Me.Label101.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label101.Location = New System.Drawing.Point(4, 376)
        Me.Label101.Name = "Label101"
        Me.Label101.Size = New System.Drawing.Size(289, 20)
        Me.Label101.TabIndex = 27
        Me.Label101.Text = "(Να επισυναφθεί σχετική βεβαίωση)"
        '
        'chkPublicHelp_EEE_No
        '
        Me.chkPublicHelp_EEE_No.AutoSize = True
        Me.chkPublicHelp_EEE_No.Checked = True
        Me.chkPublicHelp_EEE_No.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPublicHelp_EEE_No.Location = New System.Drawing.Point(1068, 352)
        Me.chkPublicHelp_EEE_No.Name = "chkPublicHelp_EEE_No"
        Me.chkPublicHelp_EEE_No.Size = New System.Drawing.Size(56, 24)
        Me.chkPublicHelp_EEE_No.TabIndex = 11
        Me.chkPublicHelp_EEE_No.Text = "ΟΧΙ"
        Me.chkPublicHelp_EEE_No.UseVisualStyleBackColor = True
        '
        'chkPublicHelp_EEE_Yes
        '
        Me.chkPublicHelp_EEE_Yes.AutoSize = True
        Me.chkPublicHelp_EEE_Yes.Location = New System.Drawing.Point(1007, 352)
        Me.chkPublicHelp_EEE_Yes.Name = "chkPublicHelp_EEE_Yes"
        Me.chkPublicHelp_EEE_Yes.Size = New System.Drawing.Size(55, 24)
        Me.chkPublicHelp_EEE_Yes.TabIndex = 10
        Me.chkPublicHelp_EEE_Yes.Text = "ΝΑΙ"
        Me.chkPublicHelp_EEE_Yes.UseVisualStyleBackColor = True
        '
        'Label102
        '
        Me.Label102.Location = New System.Drawing.Point(4, 353)
        Me.Label102.Name = "Label102"
        Me.Label102.Size = New System.Drawing.Size(997, 25)
        Me.Label102.TabIndex = 23
        Me.Label102.Text = "Η οικογένεια είναι λήπτης του Ελάχιστου Εγγυημένου Εισοδήματος;"
        '
        'Label100
        '
        Me.Label100.AutoSize = True
        Me.Label100.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label100.Location = New System.Drawing.Point(8, 333)
        Me.Label100.Name = "Label100"
        Me.Label100.Size = New System.Drawing.Size(289, 20)
        Me.Label100.TabIndex = 22
        Me.Label100.Text = "(Να επισυναφθεί σχετική βεβαίωση)"
        '
        'txtPublicHelp_Any
        '
        Me.txtPublicHelp_Any.Enabled = False
        Me.txtPublicHelp_Any.Location = New System.Drawing.Point(12, 296)
        Me.txtPublicHelp_Any.Multiline = True
        Me.txtPublicHelp_Any.Name = "txtPublicHelp_Any"
        Me.txtPublicHelp_Any.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtPublicHelp_Any.Size = New System.Drawing.Size(993, 34)
        Me.txtPublicHelp_Any.TabIndex = 9
        '
        'chkPublicHelp_Any_No
        '
        Me.chkPublicHelp_Any_No.AutoSize = True
        Me.chkPublicHelp_Any_No.Checked = True
        Me.chkPublicHelp_Any_No.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPublicHelp_Any_No.Location = New System.Drawing.Point(1072, 249)
        Me.chkPublicHelp_Any_No.Name = "chkPublicHelp_Any_No"
        Me.chkPublicHelp_Any_No.Size = New System.Drawing.Size(56, 24)
        Me.chkPublicHelp_Any_No.TabIndex = 8
        Me.chkPublicHelp_Any_No.Text = "ΟΧΙ"
        Me.chkPublicHelp_Any_No.UseVisualStyleBackColor = True
        '
        'chkPublicHelp_Any_Yes
        '
        Me.chkPublicHelp_Any_Yes.AutoSize = True
        Me.chkPublicHelp_Any_Yes.Location = New System.Drawing.Point(1011, 249)
        Me.chkPublicHelp_Any_Yes.Name = "chkPublicHelp_Any_Yes"
        Me.chkPublicHelp_Any_Yes.Size = New System.Drawing.Size(55, 24)
        Me.chkPublicHelp_Any_Yes.TabIndex = 7
        Me.chkPublicHelp_Any_Yes.Text = "ΝΑΙ"
        Me.chkPublicHelp_Any_Yes.UseVisualStyleBackColor = True
        '
        'Label99
        '
        Me.Label99.Location = New System.Drawing.Point(8, 250)
    End Sub

End Class
