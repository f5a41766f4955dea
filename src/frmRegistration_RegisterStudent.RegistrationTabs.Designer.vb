Partial Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        '
        'Label99
        '
        Me.Label99.Name = "Label99"
        Me.Label99.Size = New System.Drawing.Size(997, 43)
        Me.Label99.TabIndex = 18
        Me.Label99.Text = "Η οικογένεια είναι λήπτης επιδόματος/επιδομάτων από Κρατικές Υπηρεσίες; Αν ν" & _
    "αι, κατονομάστε το είδος του επιδόματος(π.χ. επίδομα τέκνου, αναπηρί" & _
    "ας κτλ.)"
        '
        'txtStudentHealthProblems_Contact
        '
        Me.txtStudentHealthProblems_Contact.Enabled = False
        Me.txtStudentHealthProblems_Contact.Location = New System.Drawing.Point(12, 117)
        Me.txtStudentHealthProblems_Contact.Multiline = True
        Me.txtStudentHealthProblems_Contact.Name = "txtStudentHealthProblems_Contact"
        Me.txtStudentHealthProblems_Contact.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtStudentHealthProblems_Contact.Size = New System.Drawing.Size(993, 26)
        Me.txtStudentHealthProblems_Contact.TabIndex = 5
        '
        'chkStudentHealthProblems_Contact_No
        '
        Me.chkStudentHealthProblems_Contact_No.AutoSize = True
        Me.chkStudentHealthProblems_Contact_No.Checked = True
        Me.chkStudentHealthProblems_Contact_No.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStudentHealthProblems_Contact_No.Location = New System.Drawing.Point(1072, 112)
        Me.chkStudentHealthProblems_Contact_No.Name = "chkStudentHealthProblems_Contact_No"
        Me.chkStudentHealthProblems_Contact_No.Size = New System.Drawing.Size(56, 24)
        Me.chkStudentHealthProblems_Contact_No.TabIndex = 4
        Me.chkStudentHealthProblems_Contact_No.Text = "ΟΧΙ"
        Me.chkStudentHealthProblems_Contact_No.UseVisualStyleBackColor = True
        '
        'chkStudentHealthProblems_Contact_Yes
        '
        Me.chkStudentHealthProblems_Contact_Yes.AutoSize = True
        Me.chkStudentHealthProblems_Contact_Yes.Location = New System.Drawing.Point(1011, 112)
        Me.chkStudentHealthProblems_Contact_Yes.Name = "chkStudentHealthProblems_Contact_Yes"
        Me.chkStudentHealthProblems_Contact_Yes.Size = New System.Drawing.Size(55, 24)
        Me.chkStudentHealthProblems_Contact_Yes.TabIndex = 3
        Me.chkStudentHealthProblems_Contact_Yes.Text = "ΝΑΙ"
        Me.chkStudentHealthProblems_Contact_Yes.UseVisualStyleBackColor = True
        '
        'Label98
        '
        Me.Label98.Location = New System.Drawing.Point(8, 89)
        Me.Label98.Name = "Label98"
        Me.Label98.Size = New System.Drawing.Size(997, 25)
        Me.Label98.TabIndex = 14
        Me.Label98.Text = "Περαιτέρω ενέργειες που πρέπει να γίνουν σε περίπτωση προβλήματος:"
        '
        'txtStudentHealthProblems
        '
        Me.txtStudentHealthProblems.Enabled = False
        Me.txtStudentHealthProblems.Location = New System.Drawing.Point(12, 60)
        Me.txtStudentHealthProblems.Multiline = True
        Me.txtStudentHealthProblems.Name = "txtStudentHealthProblems"
        Me.txtStudentHealthProblems.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtStudentHealthProblems.Size = New System.Drawing.Size(993, 26)
        Me.txtStudentHealthProblems.TabIndex = 2
        '
        'chkStudentHealthProblems_No
        '
        Me.chkStudentHealthProblems_No.AutoSize = True
        Me.chkStudentHealthProblems_No.Checked = True
        Me.chkStudentHealthProblems_No.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStudentHealthProblems_No.Location = New System.Drawing.Point(1072, 60)
        Me.chkStudentHealthProblems_No.Name = "chkStudentHealthProblems_No"
        Me.chkStudentHealthProblems_No.Size = New System.Drawing.Size(56, 24)
        Me.chkStudentHealthProblems_No.TabIndex = 1
        Me.chkStudentHealthProblems_No.Text = "ΟΧΙ"
        Me.chkStudentHealthProblems_No.UseVisualStyleBackColor = True
        '
        'chkStudentHealthProblems_Yes
        '
        Me.chkStudentHealthProblems_Yes.AutoSize = True
        Me.chkStudentHealthProblems_Yes.Location = New System.Drawing.Point(1011, 60)
        Me.chkStudentHealthProblems_Yes.Name = "chkStudentHealthProblems_Yes"
        Me.chkStudentHealthProblems_Yes.Size = New System.Drawing.Size(55, 24)
        Me.chkStudentHealthProblems_Yes.TabIndex = 0
        Me.chkStudentHealthProblems_Yes.Text = "ΝΑΙ"
        Me.chkStudentHealthProblems_Yes.UseVisualStyleBackColor = True
        '
        'Label51
        '
        Me.Label51.Location = New System.Drawing.Point(8, 10)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(997, 47)
        Me.Label51.TabIndex = 10
        Me.Label51.Text = "Αντιμετωπίζει ο/η μαθητής/τρια κάποιο πρόβλημα υγείας (εγχειρήσεις, αλλεργίες, λή" & _
    "ψη φαρμάκων, σοβαρές/χρόνιες ασθένειες ή οποιαδήποτε μορφή αναπηρίας); Αν ναι, π" & _
    "αρακαλούμε διευκρινίστε:"
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.chkCustomField5_No)
        Me.TabPage10.Controls.Add(Me.chkCustomField5_Yes)
        Me.TabPage10.Controls.Add(Me.lblCustomField5)
        Me.TabPage10.Controls.Add(Me.chkCustomField4_No)
        Me.TabPage10.Controls.Add(Me.chkCustomField4_Yes)
        Me.TabPage10.Controls.Add(Me.lblCustomField4)
        Me.TabPage10.Controls.Add(Me.chkCustomField3_No)
        Me.TabPage10.Controls.Add(Me.chkCustomField3_Yes)
        Me.TabPage10.Controls.Add(Me.lblCustomField3)
        Me.TabPage10.Controls.Add(Me.chkCustomField2_No)
        Me.TabPage10.Controls.Add(Me.chkCustomField2_Yes)
        Me.TabPage10.Controls.Add(Me.lblCustomField2)
        Me.TabPage10.Controls.Add(Me.chkCustomField1_No)
        Me.TabPage10.Controls.Add(Me.chkCustomField1_Yes)
        Me.TabPage10.Controls.Add(Me.lblCustomField1)
        Me.TabPage10.Location = New System.Drawing.Point(4, 29)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Size = New System.Drawing.Size(1235, 594)
        Me.TabPage10.TabIndex = 9
        Me.TabPage10.Text = "Προσαρμοσμένα Πεδία"
        Me.TabPage10.UseVisualStyleBackColor = True
        '
        'chkCustomField5_No
        '
        Me.chkCustomField5_No.AutoSize = True
        Me.chkCustomField5_No.Checked = True
        Me.chkCustomField5_No.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCustomField5_No.Location = New System.Drawing.Point(1075, 488)
        Me.chkCustomField5_No.Name = "chkCustomField5_No"
        Me.chkCustomField5_No.Size = New System.Drawing.Size(56, 24)
        Me.chkCustomField5_No.TabIndex = 9
        Me.chkCustomField5_No.Text = "ΟΧΙ"
        Me.chkCustomField5_No.UseVisualStyleBackColor = True
        '
        'chkCustomField5_Yes
        '
        Me.chkCustomField5_Yes.AutoSize = True
        Me.chkCustomField5_Yes.Location = New System.Drawing.Point(1014, 488)
        Me.chkCustomField5_Yes.Name = "chkCustomField5_Yes"
        Me.chkCustomField5_Yes.Size = New System.Drawing.Size(55, 24)
        Me.chkCustomField5_Yes.TabIndex = 8
        Me.chkCustomField5_Yes.Text = "ΝΑΙ"
        Me.chkCustomField5_Yes.UseVisualStyleBackColor = True
        '
        'lblCustomField5
        '
        Me.lblCustomField5.Location = New System.Drawing.Point(11, 447)
        Me.lblCustomField5.Name = "lblCustomField5"
        Me.lblCustomField5.Size = New System.Drawing.Size(997, 105)
        Me.lblCustomField5.TabIndex = 48
        Me.lblCustomField5.Text = "Αντιμετωπίζει ο/η μαθητής/τρια κάποιο πρόβλημα υγείας (εγχειρήσεις, αλλεργίες, πρ" & _
    "όσληψη φαρμάκων, σοβαρές/χρόνιες ασθένειες ή οποιαδήποτε μορφής αναπηρίας); Αν " & _
    "ναι παρακαλούμε διευκρινίστε:"
        Me.lblCustomField5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkCustomField4_No
        '
        Me.chkCustomField4_No.AutoSize = True
        Me.chkCustomField4_No.Checked = True
        Me.chkCustomField4_No.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCustomField4_No.Location = New System.Drawing.Point(1075, 383)
        Me.chkCustomField4_No.Name = "chkCustomField4_No"
        Me.chkCustomField4_No.Size = New System.Drawing.Size(56, 24)
        Me.chkCustomField4_No.TabIndex = 7
        Me.chkCustomField4_No.Text = "ΟΧΙ"
        Me.chkCustomField4_No.UseVisualStyleBackColor = True
        '
        'chkCustomField4_Yes
        '
        Me.chkCustomField4_Yes.AutoSize = True
        Me.chkCustomField4_Yes.Location = New System.Drawing.Point(1014, 383)
        Me.chkCustomField4_Yes.Name = "chkCustomField4_Yes"
        Me.chkCustomField4_Yes.Size = New System.Drawing.Size(55, 24)
        Me.chkCustomField4_Yes.TabIndex = 6
        Me.chkCustomField4_Yes.Text = "ΝΑΙ"
        Me.chkCustomField4_Yes.UseVisualStyleBackColor = True
        '
        'lblCustomField4
        '
        Me.lblCustomField4.Location = New System.Drawing.Point(11, 342)
        Me.lblCustomField4.Name = "lblCustomField4"
        Me.lblCustomField4.Size = New System.Drawing.Size(997, 105)
        Me.lblCustomField4.TabIndex = 45
        Me.lblCustomField4.Text = "Αντιμετωπίζει ο/η μαθητής/τρια κάποιο πρόβλημα υγείας (εγχειρήσεις, αλλεργίες, πρ" & _
    "όσληψη φαρμάκων, σοβαρές/χρόνιες ασθένειες ή οποιαδήποτε μορφής αναπηρίας); Αν " & _
    "ναι παρακαλούμε διευκρινίστε:"
        Me.lblCustomField4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkCustomField3_No
        '
        Me.chkCustomField3_No.AutoSize = True
        Me.chkCustomField3_No.Checked = True
        Me.chkCustomField3_No.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCustomField3_No.Location = New System.Drawing.Point(1075, 278)
        Me.chkCustomField3_No.Name = "chkCustomField3_No"
        Me.chkCustomField3_No.Size = New System.Drawing.Size(56, 24)
        Me.chkCustomField3_No.TabIndex = 5
        Me.chkCustomField3_No.Text = "ΟΧΙ"
        Me.chkCustomField3_No.UseVisualStyleBackColor = True
        '
        'chkCustomField3_Yes
        '
        Me.chkCustomField3_Yes.AutoSize = True
        Me.chkCustomField3_Yes.Location = New System.Drawing.Point(1014, 278)
        Me.chkCustomField3_Yes.Name = "chkCustomField3_Yes"
        Me.chkCustomField3_Yes.Size = New System.Drawing.Size(55, 24)
        Me.chkCustomField3_Yes.TabIndex = 4
        Me.chkCustomField3_Yes.Text = "ΝΑΙ"
        Me.chkCustomField3_Yes.UseVisualStyleBackColor = True
        '
        'lblCustomField3
        '
        Me.lblCustomField3.Location = New System.Drawing.Point(11, 237)
        Me.lblCustomField3.Name = "lblCustomField3"
        Me.lblCustomField3.Size = New System.Drawing.Size(997, 105)
        Me.lblCustomField3.TabIndex = 42
        Me.lblCustomField3.Text = "Αντιμετωπίζει ο/η μαθητής/τρια κάποιο πρόβλημα υγείας (εγχειρήσεις, αλλεργίες, πρ" & _
    "όσληψη φαρμάκων, σοβαρές/χρόνιες ασθένειες ή οποιαδήποτε μορφής αναπηρίας); Αν " & _
    "ναι παρακαλούμε διευκρινίστε:"
        Me.lblCustomField3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkCustomField2_No
        '
        Me.chkCustomField2_No.AutoSize = True
        Me.chkCustomField2_No.Checked = True
        Me.chkCustomField2_No.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCustomField2_No.Location = New System.Drawing.Point(1075, 173)
        Me.chkCustomField2_No.Name = "chkCustomField2_No"
        Me.chkCustomField2_No.Size = New System.Drawing.Size(56, 24)
        Me.chkCustomField2_No.TabIndex = 3
        Me.chkCustomField2_No.Text = "ΟΧΙ"
        Me.chkCustomField2_No.UseVisualStyleBackColor = True
        '
        'chkCustomField2_Yes
        '
        Me.chkCustomField2_Yes.AutoSize = True
        Me.chkCustomField2_Yes.Location = New System.Drawing.Point(1014, 173)
        Me.chkCustomField2_Yes.Name = "chkCustomField2_Yes"
        Me.chkCustomField2_Yes.Size = New System.Drawing.Size(55, 24)
        Me.chkCustomField2_Yes.TabIndex = 2
        Me.chkCustomField2_Yes.Text = "ΝΑΙ"
        Me.chkCustomField2_Yes.UseVisualStyleBackColor = True
        '
        'lblCustomField2
        '
        Me.lblCustomField2.Location = New System.Drawing.Point(11, 132)
        Me.lblCustomField2.Name = "lblCustomField2"
        Me.lblCustomField2.Size = New System.Drawing.Size(997, 105)
        Me.lblCustomField2.TabIndex = 39
        Me.lblCustomField2.Text = "Αντιμετωπίζει ο/η μαθητής/τρια κάποιο πρόβλημα υγείας (εγχειρήσεις, αλλεργίες, πρ" & _
    "όσληψη φαρμάκων, σοβαρές/χρόνιες ασθένειες ή οποιαδήποτε μορφής αναπηρίας); Αν " & _
    "ναι παρακαλούμε διευκρινίστε:"
        Me.lblCustomField2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkCustomField1_No
        '
        Me.chkCustomField1_No.AutoSize = True
        Me.chkCustomField1_No.Checked = True
        Me.chkCustomField1_No.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCustomField1_No.Location = New System.Drawing.Point(1075, 68)
        Me.chkCustomField1_No.Name = "chkCustomField1_No"
        Me.chkCustomField1_No.Size = New System.Drawing.Size(56, 24)
        Me.chkCustomField1_No.TabIndex = 1
        Me.chkCustomField1_No.Text = "ΟΧΙ"
        Me.chkCustomField1_No.UseVisualStyleBackColor = True
        '
        'chkCustomField1_Yes
        '
        Me.chkCustomField1_Yes.AutoSize = True
        Me.chkCustomField1_Yes.Location = New System.Drawing.Point(1014, 68)
        Me.chkCustomField1_Yes.Name = "chkCustomField1_Yes"
        Me.chkCustomField1_Yes.Size = New System.Drawing.Size(55, 24)
        Me.chkCustomField1_Yes.TabIndex = 0
        Me.chkCustomField1_Yes.Text = "ΝΑΙ"
        Me.chkCustomField1_Yes.UseVisualStyleBackColor = True
        '
        'lblCustomField1
        '
        Me.lblCustomField1.Location = New System.Drawing.Point(11, 27)
        Me.lblCustomField1.Name = "lblCustomField1"
        Me.lblCustomField1.Size = New System.Drawing.Size(997, 105)
        Me.lblCustomField1.TabIndex = 36
        Me.lblCustomField1.Text = "Αντιμετωπίζει ο/η μαθητής/τρια κάποιο πρόβλημα υγείας (εγχειρήσεις, αλλεργίες, πρ" & _
    "όσληψη φαρμάκων, σοβαρές/χρόνιες ασθένειες ή οποιαδήποτε μορφής αναπηρίας); Αν " & _
    "ναι παρακαλούμε διευκρινίστε:"
        Me.lblCustomField1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox13)
        Me.TabPage4.Controls.Add(Me.GroupBox12)
        Me.TabPage4.Location = New System.Drawing.Point(4, 29)
        Me.TabPage4.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(1235, 594)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Πρώτη Εγγραφή:"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.txtParentreReceiptNo)
        Me.GroupBox13.Controls.Add(Me.lblParentreReceiptNo)
        Me.GroupBox13.Controls.Add(Me.txtreReceiptNo)
        Me.GroupBox13.Controls.Add(Me.lblreReceiptNo)
        Me.GroupBox13.Controls.Add(Me.lblreRegistrant)
        Me.GroupBox13.Controls.Add(Me.dtereRegDate)
        Me.GroupBox13.Controls.Add(Me.Label37)
        Me.GroupBox13.Controls.Add(Me.Label36)
        Me.GroupBox13.Controls.Add(Me.cmbreSegment)
        Me.GroupBox13.Controls.Add(Me.txtreSchoolYear)
        Me.GroupBox13.Controls.Add(Me.Label29)
        Me.GroupBox13.Controls.Add(Me.Label28)
        Me.GroupBox13.Controls.Add(Me.Label24)
        Me.GroupBox13.Controls.Add(Me.lblreSegment)
        Me.GroupBox13.Controls.Add(Me.lblreSchoolYear)
        Me.GroupBox13.Enabled = False
        Me.GroupBox13.Location = New System.Drawing.Point(21, 357)
        Me.GroupBox13.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox13.Size = New System.Drawing.Size(976, 203)
        Me.GroupBox13.TabIndex = 2
        Me.GroupBox13.TabStop = False
        '
        'txtParentreReceiptNo
        '
        Me.txtParentreReceiptNo.Location = New System.Drawing.Point(748, 58)
        Me.txtParentreReceiptNo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtParentreReceiptNo.Name = "txtParentreReceiptNo"
        Me.txtParentreReceiptNo.Size = New System.Drawing.Size(182, 26)
        Me.txtParentreReceiptNo.TabIndex = 2
        Me.txtParentreReceiptNo.Visible = False
        '
        'lblParentreReceiptNo
        '
        Me.lblParentreReceiptNo.AutoSize = True
        Me.lblParentreReceiptNo.Location = New System.Drawing.Point(577, 63)
        Me.lblParentreReceiptNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblParentreReceiptNo.Name = "lblParentreReceiptNo"
        Me.lblParentreReceiptNo.Size = New System.Drawing.Size(168, 20)
        Me.lblParentreReceiptNo.TabIndex = 42
        Me.lblParentreReceiptNo.Text = "Αρ. Απόδειξης (ΕΚΔ.):"
        Me.lblParentreReceiptNo.Visible = False
        '
        'txtreReceiptNo
        '
        Me.txtreReceiptNo.Location = New System.Drawing.Point(748, 22)
        Me.txtreReceiptNo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtreReceiptNo.Name = "txtreReceiptNo"
        Me.txtreReceiptNo.Size = New System.Drawing.Size(182, 26)
        Me.txtreReceiptNo.TabIndex = 1
        '
        'lblreReceiptNo
        '
        Me.lblreReceiptNo.AutoSize = True
        Me.lblreReceiptNo.Location = New System.Drawing.Point(620, 25)
        Me.lblreReceiptNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblreReceiptNo.Name = "lblreReceiptNo"
        Me.lblreReceiptNo.Size = New System.Drawing.Size(118, 20)
        Me.lblreReceiptNo.TabIndex = 37
        Me.lblreReceiptNo.Text = "Αρ. Απόδειξης:"
        '
        'lblreRegistrant
        '
        Me.lblreRegistrant.AutoSize = True
        Me.lblreRegistrant.Location = New System.Drawing.Point(699, 135)
        Me.lblreRegistrant.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblreRegistrant.Name = "lblreRegistrant"
        Me.lblreRegistrant.Size = New System.Drawing.Size(57, 20)
        Me.lblreRegistrant.TabIndex = 36
        Me.lblreRegistrant.Text = "Label3"
        '
        'dtereRegDate
        '
        Me.dtereRegDate.Checked = False
        Me.dtereRegDate.Location = New System.Drawing.Point(309, 152)
        Me.dtereRegDate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtereRegDate.Name = "dtereRegDate"
        Me.dtereRegDate.Size = New System.Drawing.Size(298, 26)
        Me.dtereRegDate.TabIndex = 5
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(698, 162)
        Me.Label37.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(209, 20)
        Me.Label37.TabIndex = 33
        Me.Label37.Text = ".................................................."
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(22, 162)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(205, 20)
        Me.Label36.TabIndex = 32
        Me.Label36.Text = "................................................."
        '
        'cmbreSegment
        '
        Me.cmbreSegment.FormattingEnabled = True
        Me.cmbreSegment.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15"})
        Me.cmbreSegment.Location = New System.Drawing.Point(88, 55)
        Me.cmbreSegment.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbreSegment.Name = "cmbreSegment"
        Me.cmbreSegment.Size = New System.Drawing.Size(72, 28)
        Me.cmbreSegment.TabIndex = 3
        '
        'txtreSchoolYear
        '
        Me.txtreSchoolYear.Location = New System.Drawing.Point(454, 22)
        Me.txtreSchoolYear.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtreSchoolYear.Name = "txtreSchoolYear"
        Me.txtreSchoolYear.Size = New System.Drawing.Size(148, 26)
        Me.txtreSchoolYear.TabIndex = 0
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(674, 97)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(232, 20)
        Me.Label29.TabIndex = 17
        Me.Label29.Text = "Υπογραφή υπεύθυνου εγγραφών"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(261, 162)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(51, 20)
        Me.Label28.TabIndex = 16
        Me.Label28.Text = "Ημερ."
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(22, 97)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(210, 20)
        Me.Label24.TabIndex = 15
        Me.Label24.Text = "Υπογραφή γονιού / κηδεμόνα"
        '
        'lblreSegment
        '
        Me.lblreSegment.AutoSize = True
        Me.lblreSegment.Location = New System.Drawing.Point(22, 60)
        Me.lblreSegment.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblreSegment.Name = "lblreSegment"
        Me.lblreSegment.Size = New System.Drawing.Size(54, 20)
        Me.lblreSegment.TabIndex = 14
        Me.lblreSegment.Text = "Τμήμα"
        '
        'lblreSchoolYear
        '
        Me.lblreSchoolYear.AutoSize = True
        Me.lblreSchoolYear.Location = New System.Drawing.Point(22, 25)
        Me.lblreSchoolYear.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblreSchoolYear.Name = "lblreSchoolYear"
        Me.lblreSchoolYear.Size = New System.Drawing.Size(424, 20)
        Me.lblreSchoolYear.TabIndex = 13
        Me.lblreSchoolYear.Text = "Επανεγγραφή Στάσιμου (του ιδίου σχολείου) Σχολικό έτος"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.Label106)
        Me.GroupBox12.Controls.Add(Me.txtFinalGrade)
        Me.GroupBox12.Controls.Add(Me.Label105)
        Me.GroupBox12.Controls.Add(Me.txtSchoolOfOrigin)
        Me.GroupBox12.Controls.Add(Me.lblRegistrant)
        Me.GroupBox12.Controls.Add(Me.rbPromoted_No)
        Me.GroupBox12.Controls.Add(Me.rbKatetaxthi)
        Me.GroupBox12.Controls.Add(Me.rbPromoted_Yes)
        Me.GroupBox12.Controls.Add(Me.dtpRegDate)
        Me.GroupBox12.Controls.Add(Me.Label35)
        Me.GroupBox12.Controls.Add(Me.Label34)
        Me.GroupBox12.Controls.Add(Me.txtComments)
        Me.GroupBox12.Controls.Add(Me.txtParentReceiptNo)
        Me.GroupBox12.Controls.Add(Me.txtReceiptNo)
        Me.GroupBox12.Controls.Add(Me.txtTransferSubjects)
        Me.GroupBox12.Controls.Add(Me.txtRegistrationNumber)
        Me.GroupBox12.Controls.Add(Me.txtSchoolYear)
        Me.GroupBox12.Controls.Add(Me.cmbSegment)
        Me.GroupBox12.Controls.Add(Me.cmbClass)
        Me.GroupBox12.Controls.Add(Me.Label33)
        Me.GroupBox12.Controls.Add(Me.Label30)
        Me.GroupBox12.Controls.Add(Me.Label20)
        Me.GroupBox12.Controls.Add(Me.Label19)
        Me.GroupBox12.Controls.Add(Me.lblParentReceiptNo)
        Me.GroupBox12.Controls.Add(Me.Label18)
        Me.GroupBox12.Controls.Add(Me.lblReceiptNo)
        Me.GroupBox12.Controls.Add(Me.lblComments)
        Me.GroupBox12.Controls.Add(Me.lblSchoolOfOrigin)
        Me.GroupBox12.Controls.Add(Me.lblRegistrationNumber)
        Me.GroupBox12.Controls.Add(Me.lblSchoolYear)
        Me.GroupBox12.Controls.Add(Me.lblSegment)
        Me.GroupBox12.Controls.Add(Me.lblClass)
        Me.GroupBox12.Enabled = False
        Me.GroupBox12.Location = New System.Drawing.Point(20, 26)
        Me.GroupBox12.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox12.Size = New System.Drawing.Size(976, 329)
        Me.GroupBox12.TabIndex = 1
        Me.GroupBox12.TabStop = False
        '
        'Label106
        '
        Me.Label106.AutoSize = True
        Me.Label106.Location = New System.Drawing.Point(23, 151)
        Me.Label106.Name = "Label106"
        Me.Label106.Size = New System.Drawing.Size(276, 20)
        Me.Label106.TabIndex = 41
        Me.Label106.Text = "Αν μεταφέρει μαθήματα διευκρινίστε:"
        '
        'txtFinalGrade
        '
        Me.txtFinalGrade.Location = New System.Drawing.Point(831, 113)
        Me.txtFinalGrade.Name = "txtFinalGrade"
        Me.txtFinalGrade.Size = New System.Drawing.Size(100, 26)
        Me.txtFinalGrade.TabIndex = 8
        '
        'Label105
        '
        Me.Label105.AutoSize = True
        Me.Label105.Location = New System.Drawing.Point(703, 116)
        Me.Label105.Name = "Label105"
        Me.Label105.Size = New System.Drawing.Size(120, 20)
        Me.Label105.TabIndex = 39
        Me.Label105.Text = "Βαθμός Έτους:"
        '
        'txtSchoolOfOrigin
        '
        Me.txtSchoolOfOrigin.Location = New System.Drawing.Point(198, 74)
        Me.txtSchoolOfOrigin.Name = "txtSchoolOfOrigin"
        Me.txtSchoolOfOrigin.Size = New System.Drawing.Size(733, 26)
        Me.txtSchoolOfOrigin.TabIndex = 4
        '
        'lblRegistrant
        '
        Me.lblRegistrant.AutoSize = True
        Me.lblRegistrant.Location = New System.Drawing.Point(693, 250)
        Me.lblRegistrant.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRegistrant.Name = "lblRegistrant"
        Me.lblRegistrant.Size = New System.Drawing.Size(57, 20)
        Me.lblRegistrant.TabIndex = 38
        Me.lblRegistrant.Text = "Label3"
        '
        'rbPromoted_No
        '
        Me.rbPromoted_No.AutoSize = True
        Me.rbPromoted_No.Location = New System.Drawing.Point(285, 113)
        Me.rbPromoted_No.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbPromoted_No.Name = "rbPromoted_No"
        Me.rbPromoted_No.Size = New System.Drawing.Size(96, 24)
        Me.rbPromoted_No.TabIndex = 7
        Me.rbPromoted_No.Text = "Στάσιμος"
        Me.rbPromoted_No.UseVisualStyleBackColor = True
        '
        'rbKatetaxthi
        '
        Me.rbKatetaxthi.AutoSize = True
        Me.rbKatetaxthi.Location = New System.Drawing.Point(155, 113)
        Me.rbKatetaxthi.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbKatetaxthi.Name = "rbKatetaxthi"
        Me.rbKatetaxthi.Size = New System.Drawing.Size(106, 24)
        Me.rbKatetaxthi.TabIndex = 6
        Me.rbKatetaxthi.Text = "Κατετάχθη"
        Me.rbKatetaxthi.UseVisualStyleBackColor = True
        '
        'rbPromoted_Yes
        '
        Me.rbPromoted_Yes.AutoSize = True
        Me.rbPromoted_Yes.Checked = True
        Me.rbPromoted_Yes.Location = New System.Drawing.Point(26, 113)
        Me.rbPromoted_Yes.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbPromoted_Yes.Name = "rbPromoted_Yes"
        Me.rbPromoted_Yes.Size = New System.Drawing.Size(91, 24)
        Me.rbPromoted_Yes.TabIndex = 5
        Me.rbPromoted_Yes.TabStop = True
        Me.rbPromoted_Yes.Text = "Προήχθη"
        Me.rbPromoted_Yes.UseVisualStyleBackColor = True
        '
        'dtpRegDate
        '
        Me.dtpRegDate.Location = New System.Drawing.Point(310, 272)
        Me.dtpRegDate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpRegDate.Name = "dtpRegDate"
        Me.dtpRegDate.Size = New System.Drawing.Size(298, 26)
        Me.dtpRegDate.TabIndex = 14
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(699, 281)
        Me.Label35.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(209, 20)
        Me.Label35.TabIndex = 29
        Me.Label35.Text = ".................................................."
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(23, 281)
        Me.Label34.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(205, 20)
        Me.Label34.TabIndex = 28
        Me.Label34.Text = "................................................."
        '
        'txtComments
        '
        Me.txtComments.Location = New System.Drawing.Point(196, 184)
        Me.txtComments.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtComments.Name = "txtComments"
        Me.txtComments.Size = New System.Drawing.Size(359, 26)
        Me.txtComments.TabIndex = 10
        '
        'txtParentReceiptNo
        '
        Me.txtParentReceiptNo.Location = New System.Drawing.Point(749, 184)
        Me.txtParentReceiptNo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtParentReceiptNo.Name = "txtParentReceiptNo"
        Me.txtParentReceiptNo.Size = New System.Drawing.Size(182, 26)
        Me.txtParentReceiptNo.TabIndex = 12
        Me.txtParentReceiptNo.Visible = False
        '
        'txtReceiptNo
        '
        Me.txtReceiptNo.Location = New System.Drawing.Point(749, 148)
        Me.txtReceiptNo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtReceiptNo.Name = "txtReceiptNo"
        Me.txtReceiptNo.Size = New System.Drawing.Size(182, 26)
        Me.txtReceiptNo.TabIndex = 11
        '
        'txtTransferSubjects
        '
        Me.txtTransferSubjects.Location = New System.Drawing.Point(306, 148)
        Me.txtTransferSubjects.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtTransferSubjects.Name = "txtTransferSubjects"
        Me.txtTransferSubjects.Size = New System.Drawing.Size(307, 26)
        Me.txtTransferSubjects.TabIndex = 9
        '
        'txtRegistrationNumber
        '
        Me.txtRegistrationNumber.Enabled = False
        Me.txtRegistrationNumber.Location = New System.Drawing.Point(871, 29)
        Me.txtRegistrationNumber.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtRegistrationNumber.Name = "txtRegistrationNumber"
        Me.txtRegistrationNumber.Size = New System.Drawing.Size(60, 26)
        Me.txtRegistrationNumber.TabIndex = 3
        '
        'txtSchoolYear
        '
        Me.txtSchoolYear.Location = New System.Drawing.Point(647, 29)
        Me.txtSchoolYear.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtSchoolYear.Name = "txtSchoolYear"
        Me.txtSchoolYear.Size = New System.Drawing.Size(100, 26)
        Me.txtSchoolYear.TabIndex = 2
        '
        'cmbSegment
        '
        Me.cmbSegment.FormattingEnabled = True
        Me.cmbSegment.Location = New System.Drawing.Point(343, 29)
        Me.cmbSegment.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbSegment.Name = "cmbSegment"
        Me.cmbSegment.Size = New System.Drawing.Size(180, 28)
        Me.cmbSegment.TabIndex = 1
        '
        'cmbClass
        '
        Me.cmbClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClass.FormattingEnabled = True
        Me.cmbClass.Location = New System.Drawing.Point(81, 29)
        Me.cmbClass.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbClass.Name = "cmbClass"
        Me.cmbClass.Size = New System.Drawing.Size(180, 28)
        Me.cmbClass.TabIndex = 0
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(264, 116)
        Me.Label33.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(13, 20)
        Me.Label33.TabIndex = 19
        Me.Label33.Text = "/"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(128, 116)
        Me.Label30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(13, 20)
        Me.Label30.TabIndex = 18
        Me.Label30.Text = "/"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(262, 281)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(51, 20)
        Me.Label20.TabIndex = 12
        Me.Label20.Text = "Ημερ."
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(675, 218)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(232, 20)
        Me.Label19.TabIndex = 11
        Me.Label19.Text = "Υπογραφή υπεύθυνου εγγραφών"
        '
        'lblParentReceiptNo
        '
        Me.lblParentReceiptNo.AutoSize = True
        Me.lblParentReceiptNo.Location = New System.Drawing.Point(578, 189)
        Me.lblParentReceiptNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblParentReceiptNo.Name = "lblParentReceiptNo"
        Me.lblParentReceiptNo.Size = New System.Drawing.Size(168, 20)
        Me.lblParentReceiptNo.TabIndex = 9
        Me.lblParentReceiptNo.Text = "Αρ. Απόδειξης (ΕΚΔ.):"
        Me.lblParentReceiptNo.Visible = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(23, 218)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(210, 20)
        Me.Label18.TabIndex = 10
        Me.Label18.Text = "Υπογραφή γονιού / κηδεμόνα"
        '
        'lblReceiptNo
        '
        Me.lblReceiptNo.AutoSize = True
        Me.lblReceiptNo.Location = New System.Drawing.Point(621, 153)
        Me.lblReceiptNo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblReceiptNo.Name = "lblReceiptNo"
        Me.lblReceiptNo.Size = New System.Drawing.Size(118, 20)
        Me.lblReceiptNo.TabIndex = 9
        Me.lblReceiptNo.Text = "Αρ. Απόδειξης:"
        '
        'lblComments
        '
        Me.lblComments.AutoSize = True
        Me.lblComments.Location = New System.Drawing.Point(23, 187)
        Me.lblComments.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.Size = New System.Drawing.Size(165, 20)
        Me.lblComments.TabIndex = 8
        Me.lblComments.Text = "Άλλες παρατηρήσεις:"
        '
        'lblSchoolOfOrigin
        '
        Me.lblSchoolOfOrigin.AutoSize = True
        Me.lblSchoolOfOrigin.Location = New System.Drawing.Point(22, 77)
        Me.lblSchoolOfOrigin.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSchoolOfOrigin.Name = "lblSchoolOfOrigin"
        Me.lblSchoolOfOrigin.Size = New System.Drawing.Size(162, 20)
        Me.lblSchoolOfOrigin.TabIndex = 4
        Me.lblSchoolOfOrigin.Text = "Σχολείο προέλευσης:"
        '
        'lblRegistrationNumber
        '
        Me.lblRegistrationNumber.AutoSize = True
        Me.lblRegistrationNumber.Location = New System.Drawing.Point(755, 32)
        Me.lblRegistrationNumber.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRegistrationNumber.Name = "lblRegistrationNumber"
        Me.lblRegistrationNumber.Size = New System.Drawing.Size(108, 20)
        Me.lblRegistrationNumber.TabIndex = 3
        Me.lblRegistrationNumber.Text = "Αρ. Μητρώου:"
        '
        'lblSchoolYear
        '
        Me.lblSchoolYear.AutoSize = True
        Me.lblSchoolYear.Location = New System.Drawing.Point(531, 32)
        Me.lblSchoolYear.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSchoolYear.Name = "lblSchoolYear"
        Me.lblSchoolYear.Size = New System.Drawing.Size(108, 20)
        Me.lblSchoolYear.TabIndex = 2
        Me.lblSchoolYear.Text = "Σχολικό Έτος"
        '
        'lblSegment
        '
        Me.lblSegment.AutoSize = True
        Me.lblSegment.Location = New System.Drawing.Point(281, 32)
        Me.lblSegment.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSegment.Name = "lblSegment"
        Me.lblSegment.Size = New System.Drawing.Size(54, 20)
        Me.lblSegment.TabIndex = 1
        Me.lblSegment.Text = "Τμήμα"
        '
        'lblClass
        '
        Me.lblClass.AutoSize = True
        Me.lblClass.Location = New System.Drawing.Point(22, 32)
        Me.lblClass.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblClass.Name = "lblClass"
        Me.lblClass.Size = New System.Drawing.Size(51, 20)
        Me.lblClass.TabIndex = 0
        Me.lblClass.Text = "ΤΑΞΗ"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.GroupBox15)
        Me.TabPage5.Controls.Add(Me.GroupBox16)
        Me.TabPage5.Location = New System.Drawing.Point(4, 29)
        Me.TabPage5.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(1235, 594)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Δεύτερη Εγγραφή:"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.txtParentreReceiptNo2)
        Me.GroupBox15.Controls.Add(Me.lblParentreReceiptNo2)
        Me.GroupBox15.Controls.Add(Me.txtreReceiptNo2)
        Me.GroupBox15.Controls.Add(Me.lblreReceiptNo2)
        Me.GroupBox15.Controls.Add(Me.lblreRegistrant2)
        Me.GroupBox15.Controls.Add(Me.dtereRegDate2)
        Me.GroupBox15.Controls.Add(Me.Label16)
        Me.GroupBox15.Controls.Add(Me.Label17)
        Me.GroupBox15.Controls.Add(Me.cmbreSegment2)
        Me.GroupBox15.Controls.Add(Me.txtreSchoolYear2)
        Me.GroupBox15.Controls.Add(Me.Label22)
        Me.GroupBox15.Controls.Add(Me.Label23)
        Me.GroupBox15.Controls.Add(Me.Label38)
        Me.GroupBox15.Controls.Add(Me.Label39)
        Me.GroupBox15.Controls.Add(Me.Label40)
        Me.GroupBox15.Enabled = False
        Me.GroupBox15.Location = New System.Drawing.Point(21, 357)
        Me.GroupBox15.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox15.Size = New System.Drawing.Size(976, 203)
        Me.GroupBox15.TabIndex = 2
        Me.GroupBox15.TabStop = False
        '
        'txtParentreReceiptNo2
        '
        Me.txtParentreReceiptNo2.Location = New System.Drawing.Point(748, 58)
        Me.txtParentreReceiptNo2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtParentreReceiptNo2.Name = "txtParentreReceiptNo2"
        Me.txtParentreReceiptNo2.Size = New System.Drawing.Size(182, 26)
        Me.txtParentreReceiptNo2.TabIndex = 2
        Me.txtParentreReceiptNo2.Visible = False
        '
        'lblParentreReceiptNo2
        '
        Me.lblParentreReceiptNo2.AutoSize = True
        Me.lblParentreReceiptNo2.Location = New System.Drawing.Point(577, 61)
        Me.lblParentreReceiptNo2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblParentreReceiptNo2.Name = "lblParentreReceiptNo2"
        Me.lblParentreReceiptNo2.Size = New System.Drawing.Size(168, 20)
        Me.lblParentreReceiptNo2.TabIndex = 39
        Me.lblParentreReceiptNo2.Text = "Αρ. Απόδειξης (ΕΚΔ.):"
        Me.lblParentreReceiptNo2.Visible = False
        '
        'txtreReceiptNo2
        '
        Me.txtreReceiptNo2.Location = New System.Drawing.Point(748, 22)
        Me.txtreReceiptNo2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtreReceiptNo2.Name = "txtreReceiptNo2"
        Me.txtreReceiptNo2.Size = New System.Drawing.Size(182, 26)
        Me.txtreReceiptNo2.TabIndex = 1
        '
        'lblreReceiptNo2
        '
        Me.lblreReceiptNo2.AutoSize = True
        Me.lblreReceiptNo2.Location = New System.Drawing.Point(620, 25)
        Me.lblreReceiptNo2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblreReceiptNo2.Name = "lblreReceiptNo2"
        Me.lblreReceiptNo2.Size = New System.Drawing.Size(118, 20)
        Me.lblreReceiptNo2.TabIndex = 39
        Me.lblreReceiptNo2.Text = "Αρ. Απόδειξης:"
        '
        'lblreRegistrant2
        '
        Me.lblreRegistrant2.AutoSize = True
        Me.lblreRegistrant2.Location = New System.Drawing.Point(699, 135)
        Me.lblreRegistrant2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblreRegistrant2.Name = "lblreRegistrant2"
        Me.lblreRegistrant2.Size = New System.Drawing.Size(57, 20)
        Me.lblreRegistrant2.TabIndex = 36
        Me.lblreRegistrant2.Text = "Label3"
        '
        'dtereRegDate2
        '
        Me.dtereRegDate2.Checked = False
        Me.dtereRegDate2.Location = New System.Drawing.Point(309, 152)
        Me.dtereRegDate2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtereRegDate2.Name = "dtereRegDate2"
        Me.dtereRegDate2.Size = New System.Drawing.Size(298, 26)
        Me.dtereRegDate2.TabIndex = 5
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(698, 162)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(209, 20)
        Me.Label16.TabIndex = 33
        Me.Label16.Text = ".................................................."
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(22, 162)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(205, 20)
        Me.Label17.TabIndex = 32
        Me.Label17.Text = "................................................."
        '
        'cmbreSegment2
        '
        Me.cmbreSegment2.FormattingEnabled = True
        Me.cmbreSegment2.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15"})
        Me.cmbreSegment2.Location = New System.Drawing.Point(88, 55)
        Me.cmbreSegment2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbreSegment2.Name = "cmbreSegment2"
        Me.cmbreSegment2.Size = New System.Drawing.Size(72, 28)
        Me.cmbreSegment2.TabIndex = 3
        '
        'txtreSchoolYear2
        '
        Me.txtreSchoolYear2.Location = New System.Drawing.Point(454, 22)
        Me.txtreSchoolYear2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtreSchoolYear2.Name = "txtreSchoolYear2"
        Me.txtreSchoolYear2.Size = New System.Drawing.Size(148, 26)
        Me.txtreSchoolYear2.TabIndex = 0
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(674, 97)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(232, 20)
        Me.Label22.TabIndex = 17
        Me.Label22.Text = "Υπογραφή υπεύθυνου εγγραφών"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(261, 162)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(51, 20)
        Me.Label23.TabIndex = 16
        Me.Label23.Text = "Ημερ."
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(22, 97)
        Me.Label38.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(210, 20)
        Me.Label38.TabIndex = 15
        Me.Label38.Text = "Υπογραφή γονιού / κηδεμόνα"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(22, 60)
        Me.Label39.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(54, 20)
        Me.Label39.TabIndex = 14
        Me.Label39.Text = "Τμήμα"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(22, 25)
        Me.Label40.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(424, 20)
        Me.Label40.TabIndex = 13
        Me.Label40.Text = "Επανεγγραφή Στάσιμου (του ιδίου σχολείου) Σχολικό έτος"
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.txtFinalGrade2)
        Me.GroupBox16.Controls.Add(Me.Label109)
        Me.GroupBox16.Controls.Add(Me.Label107)
        Me.GroupBox16.Controls.Add(Me.txtSchoolOfOrigin2)
        Me.GroupBox16.Controls.Add(Me.lblRegistrant2)
        Me.GroupBox16.Controls.Add(Me.rbPromoted_No2)
        Me.GroupBox16.Controls.Add(Me.rbKatetaxthi2)
        Me.GroupBox16.Controls.Add(Me.rbPromoted_Yes2)
        Me.GroupBox16.Controls.Add(Me.dtpRegDate2)
        Me.GroupBox16.Controls.Add(Me.Label42)
        Me.GroupBox16.Controls.Add(Me.Label43)
        Me.GroupBox16.Controls.Add(Me.txtComments2)
        Me.GroupBox16.Controls.Add(Me.txtParentReceiptNo2)
        Me.GroupBox16.Controls.Add(Me.txtReceiptNo2)
        Me.GroupBox16.Controls.Add(Me.txtTransferSubjects2)
        Me.GroupBox16.Controls.Add(Me.txtRegistrationNumber2)
        Me.GroupBox16.Controls.Add(Me.txtSchoolYear2)
        Me.GroupBox16.Controls.Add(Me.cmbSegment2)
        Me.GroupBox16.Controls.Add(Me.cmbClass2)
        Me.GroupBox16.Controls.Add(Me.Label44)
        Me.GroupBox16.Controls.Add(Me.Label45)
        Me.GroupBox16.Controls.Add(Me.Label46)
        Me.GroupBox16.Controls.Add(Me.Label47)
        Me.GroupBox16.Controls.Add(Me.lblParentReceiptNo2)
        Me.GroupBox16.Controls.Add(Me.Label48)
        Me.GroupBox16.Controls.Add(Me.lblReceiptNo2)
        Me.GroupBox16.Controls.Add(Me.lblComments2)
        Me.GroupBox16.Controls.Add(Me.lblSchoolOfOrigin2)
        Me.GroupBox16.Controls.Add(Me.lblRegistrationNumber2)
        Me.GroupBox16.Controls.Add(Me.lblSchoolYear2)
        Me.GroupBox16.Controls.Add(Me.lblSegment2)
        Me.GroupBox16.Controls.Add(Me.lblClass2)
        Me.GroupBox16.Enabled = False
        Me.GroupBox16.Location = New System.Drawing.Point(20, 26)
        Me.GroupBox16.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox16.Size = New System.Drawing.Size(976, 329)
        Me.GroupBox16.TabIndex = 1
        Me.GroupBox16.TabStop = False
        '
        'txtFinalGrade2
        '
        Me.txtFinalGrade2.Location = New System.Drawing.Point(831, 113)
        Me.txtFinalGrade2.Name = "txtFinalGrade2"
        Me.txtFinalGrade2.Size = New System.Drawing.Size(100, 26)
        Me.txtFinalGrade2.TabIndex = 8
        '
        'Label109
        '
        Me.Label109.AutoSize = True
        Me.Label109.Location = New System.Drawing.Point(703, 116)
        Me.Label109.Name = "Label109"
        Me.Label109.Size = New System.Drawing.Size(120, 20)
        Me.Label109.TabIndex = 43
        Me.Label109.Text = "Βαθμός Έτους:"
        '
        'Label107
        '
        Me.Label107.AutoSize = True
        Me.Label107.Location = New System.Drawing.Point(23, 151)
        Me.Label107.Name = "Label107"
        Me.Label107.Size = New System.Drawing.Size(276, 20)
        Me.Label107.TabIndex = 42
        Me.Label107.Text = "Αν μεταφέρει μαθήματα διευκρινίστε:"
        '
        'txtSchoolOfOrigin2
        '
        Me.txtSchoolOfOrigin2.Location = New System.Drawing.Point(198, 74)
        Me.txtSchoolOfOrigin2.Name = "txtSchoolOfOrigin2"
        Me.txtSchoolOfOrigin2.Size = New System.Drawing.Size(733, 26)
        Me.txtSchoolOfOrigin2.TabIndex = 4
        '
        'lblRegistrant2
        '
        Me.lblRegistrant2.AutoSize = True
        Me.lblRegistrant2.Location = New System.Drawing.Point(693, 250)
        Me.lblRegistrant2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRegistrant2.Name = "lblRegistrant2"
        Me.lblRegistrant2.Size = New System.Drawing.Size(57, 20)
        Me.lblRegistrant2.TabIndex = 38
        Me.lblRegistrant2.Text = "Label3"
        '
        'rbPromoted_No2
        '
        Me.rbPromoted_No2.AutoSize = True
        Me.rbPromoted_No2.Location = New System.Drawing.Point(285, 113)
        Me.rbPromoted_No2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbPromoted_No2.Name = "rbPromoted_No2"
        Me.rbPromoted_No2.Size = New System.Drawing.Size(96, 24)
        Me.rbPromoted_No2.TabIndex = 7
        Me.rbPromoted_No2.Text = "Στάσιμος"
        Me.rbPromoted_No2.UseVisualStyleBackColor = True
        '
        'rbKatetaxthi2
        '
        Me.rbKatetaxthi2.AutoSize = True
        Me.rbKatetaxthi2.Location = New System.Drawing.Point(155, 113)
        Me.rbKatetaxthi2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbKatetaxthi2.Name = "rbKatetaxthi2"
        Me.rbKatetaxthi2.Size = New System.Drawing.Size(106, 24)
        Me.rbKatetaxthi2.TabIndex = 6
        Me.rbKatetaxthi2.Text = "Κατετάχθη"
        Me.rbKatetaxthi2.UseVisualStyleBackColor = True
        '
        'rbPromoted_Yes2
        '
        Me.rbPromoted_Yes2.AutoSize = True
        Me.rbPromoted_Yes2.Checked = True
        Me.rbPromoted_Yes2.Location = New System.Drawing.Point(26, 113)
        Me.rbPromoted_Yes2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbPromoted_Yes2.Name = "rbPromoted_Yes2"
        Me.rbPromoted_Yes2.Size = New System.Drawing.Size(91, 24)
        Me.rbPromoted_Yes2.TabIndex = 5
        Me.rbPromoted_Yes2.TabStop = True
        Me.rbPromoted_Yes2.Text = "Προήχθη"
        Me.rbPromoted_Yes2.UseVisualStyleBackColor = True
        '
        'dtpRegDate2
        '
        Me.dtpRegDate2.Location = New System.Drawing.Point(310, 272)
        Me.dtpRegDate2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpRegDate2.Name = "dtpRegDate2"
        Me.dtpRegDate2.Size = New System.Drawing.Size(298, 26)
        Me.dtpRegDate2.TabIndex = 14
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(699, 281)
        Me.Label42.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(209, 20)
        Me.Label42.TabIndex = 29
        Me.Label42.Text = ".................................................."
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(23, 281)
        Me.Label43.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(205, 20)
        Me.Label43.TabIndex = 28
        Me.Label43.Text = "................................................."
        '
        'txtComments2
        '
        Me.txtComments2.Location = New System.Drawing.Point(196, 184)
        Me.txtComments2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtComments2.Name = "txtComments2"
        Me.txtComments2.Size = New System.Drawing.Size(359, 26)
        Me.txtComments2.TabIndex = 10
        '
        'txtParentReceiptNo2
        '
        Me.txtParentReceiptNo2.Location = New System.Drawing.Point(749, 184)
        Me.txtParentReceiptNo2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtParentReceiptNo2.Name = "txtParentReceiptNo2"
        Me.txtParentReceiptNo2.Size = New System.Drawing.Size(182, 26)
        Me.txtParentReceiptNo2.TabIndex = 12
        Me.txtParentReceiptNo2.Visible = False
        '
        'txtReceiptNo2
        '
        Me.txtReceiptNo2.Location = New System.Drawing.Point(749, 148)
        Me.txtReceiptNo2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtReceiptNo2.Name = "txtReceiptNo2"
        Me.txtReceiptNo2.Size = New System.Drawing.Size(182, 26)
        Me.txtReceiptNo2.TabIndex = 11
        '
        'txtTransferSubjects2
        '
        Me.txtTransferSubjects2.Location = New System.Drawing.Point(306, 148)
        Me.txtTransferSubjects2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtTransferSubjects2.Name = "txtTransferSubjects2"
        Me.txtTransferSubjects2.Size = New System.Drawing.Size(307, 26)
        Me.txtTransferSubjects2.TabIndex = 9
        '
        'txtRegistrationNumber2
        '
        Me.txtRegistrationNumber2.Enabled = False
        Me.txtRegistrationNumber2.Location = New System.Drawing.Point(871, 29)
        Me.txtRegistrationNumber2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtRegistrationNumber2.Name = "txtRegistrationNumber2"
        Me.txtRegistrationNumber2.Size = New System.Drawing.Size(60, 26)
        Me.txtRegistrationNumber2.TabIndex = 3
        '
        'txtSchoolYear2
        '
        Me.txtSchoolYear2.Location = New System.Drawing.Point(647, 29)
        Me.txtSchoolYear2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtSchoolYear2.Name = "txtSchoolYear2"
        Me.txtSchoolYear2.Size = New System.Drawing.Size(100, 26)
        Me.txtSchoolYear2.TabIndex = 2
        '
        'cmbSegment2
        '
        Me.cmbSegment2.FormattingEnabled = True
        Me.cmbSegment2.Items.AddRange(New Object() {"", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15"})
        Me.cmbSegment2.Location = New System.Drawing.Point(343, 29)
        Me.cmbSegment2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbSegment2.Name = "cmbSegment2"
        Me.cmbSegment2.Size = New System.Drawing.Size(180, 28)
        Me.cmbSegment2.TabIndex = 1
        '
        'cmbClass2
        '
        Me.cmbClass2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClass2.FormattingEnabled = True
        Me.cmbClass2.Items.AddRange(New Object() {"", "Α", "Β", "Γ"})
        Me.cmbClass2.Location = New System.Drawing.Point(81, 29)
        Me.cmbClass2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbClass2.Name = "cmbClass2"
        Me.cmbClass2.Size = New System.Drawing.Size(180, 28)
        Me.cmbClass2.TabIndex = 0
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(264, 116)
        Me.Label44.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(13, 20)
        Me.Label44.TabIndex = 19
        Me.Label44.Text = "/"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(128, 116)
        Me.Label45.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(13, 20)
        Me.Label45.TabIndex = 18
        Me.Label45.Text = "/"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(262, 281)
        Me.Label46.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(51, 20)
        Me.Label46.TabIndex = 12
        Me.Label46.Text = "Ημερ."
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(675, 218)
        Me.Label47.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(232, 20)
        Me.Label47.TabIndex = 11
        Me.Label47.Text = "Υπογραφή υπεύθυνου εγγραφών"
        '
        'lblParentReceiptNo2
        '
        Me.lblParentReceiptNo2.AutoSize = True
        Me.lblParentReceiptNo2.Location = New System.Drawing.Point(578, 189)
        Me.lblParentReceiptNo2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblParentReceiptNo2.Name = "lblParentReceiptNo2"
        Me.lblParentReceiptNo2.Size = New System.Drawing.Size(168, 20)
        Me.lblParentReceiptNo2.TabIndex = 9
        Me.lblParentReceiptNo2.Text = "Αρ. Απόδειξης (ΕΚΔ.):"
        Me.lblParentReceiptNo2.Visible = False
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(23, 218)
        Me.Label48.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(210, 20)
        Me.Label48.TabIndex = 10
        Me.Label48.Text = "Υπογραφή γονιού / κηδεμόνα"
        '
        'lblReceiptNo2
        '
        Me.lblReceiptNo2.AutoSize = True
        Me.lblReceiptNo2.Location = New System.Drawing.Point(621, 153)
        Me.lblReceiptNo2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblReceiptNo2.Name = "lblReceiptNo2"
        Me.lblReceiptNo2.Size = New System.Drawing.Size(118, 20)
        Me.lblReceiptNo2.TabIndex = 9
        Me.lblReceiptNo2.Text = "Αρ. Απόδειξης:"
        '
        'lblComments2
        '
        Me.lblComments2.AutoSize = True
        Me.lblComments2.Location = New System.Drawing.Point(23, 187)
        Me.lblComments2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblComments2.Name = "lblComments2"
        Me.lblComments2.Size = New System.Drawing.Size(165, 20)
        Me.lblComments2.TabIndex = 8
        Me.lblComments2.Text = "Άλλες παρατηρήσεις:"
        '
        'lblSchoolOfOrigin2
        '
        Me.lblSchoolOfOrigin2.AutoSize = True
        Me.lblSchoolOfOrigin2.Location = New System.Drawing.Point(22, 77)
        Me.lblSchoolOfOrigin2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSchoolOfOrigin2.Name = "lblSchoolOfOrigin2"
        Me.lblSchoolOfOrigin2.Size = New System.Drawing.Size(162, 20)
        Me.lblSchoolOfOrigin2.TabIndex = 4
        Me.lblSchoolOfOrigin2.Text = "Σχολείο προέλευσης:"
        '
        'lblRegistrationNumber2
        '
        Me.lblRegistrationNumber2.AutoSize = True
        Me.lblRegistrationNumber2.Location = New System.Drawing.Point(755, 32)
        Me.lblRegistrationNumber2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRegistrationNumber2.Name = "lblRegistrationNumber2"
        Me.lblRegistrationNumber2.Size = New System.Drawing.Size(108, 20)
        Me.lblRegistrationNumber2.TabIndex = 3
        Me.lblRegistrationNumber2.Text = "Αρ. Μητρώου:"
        '
        'lblSchoolYear2
        '
        Me.lblSchoolYear2.AutoSize = True
        Me.lblSchoolYear2.Location = New System.Drawing.Point(531, 32)
        Me.lblSchoolYear2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSchoolYear2.Name = "lblSchoolYear2"
        Me.lblSchoolYear2.Size = New System.Drawing.Size(108, 20)
        Me.lblSchoolYear2.TabIndex = 2
        Me.lblSchoolYear2.Text = "Σχολικό Έτος"
        '
        'lblSegment2
        '
        Me.lblSegment2.AutoSize = True
        Me.lblSegment2.Location = New System.Drawing.Point(281, 32)
        Me.lblSegment2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSegment2.Name = "lblSegment2"
        Me.lblSegment2.Size = New System.Drawing.Size(54, 20)
        Me.lblSegment2.TabIndex = 1
        Me.lblSegment2.Text = "Τμήμα"
        '
        'lblClass2
        '
        Me.lblClass2.AutoSize = True
        Me.lblClass2.Location = New System.Drawing.Point(22, 32)
        Me.lblClass2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblClass2.Name = "lblClass2"
        Me.lblClass2.Size = New System.Drawing.Size(51, 20)
        Me.lblClass2.TabIndex = 0
        Me.lblClass2.Text = "ΤΑΞΗ"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.GroupBox17)
        Me.TabPage6.Controls.Add(Me.GroupBox18)
        Me.TabPage6.Location = New System.Drawing.Point(4, 29)
        Me.TabPage6.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(1235, 594)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Τρίτη Εγγραφή:"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.txtParentreReceiptNo3)
        Me.GroupBox17.Controls.Add(Me.lblParentreReceiptNo3)
        Me.GroupBox17.Controls.Add(Me.txtreReceiptNo3)
        Me.GroupBox17.Controls.Add(Me.lblreReceiptNo3)
        Me.GroupBox17.Controls.Add(Me.lblreRegistrant3)
        Me.GroupBox17.Controls.Add(Me.dtereRegDate3)
        Me.GroupBox17.Controls.Add(Me.Label57)
        Me.GroupBox17.Controls.Add(Me.Label58)
        Me.GroupBox17.Controls.Add(Me.cmbreSegment3)
        Me.GroupBox17.Controls.Add(Me.txtreSchoolYear3)
        Me.GroupBox17.Controls.Add(Me.Label59)
        Me.GroupBox17.Controls.Add(Me.Label60)
        Me.GroupBox17.Controls.Add(Me.Label61)
        Me.GroupBox17.Controls.Add(Me.Label62)
        Me.GroupBox17.Controls.Add(Me.Label63)
    End Sub

End Class
