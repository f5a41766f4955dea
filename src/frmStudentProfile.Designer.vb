Partial Class frmStudentProfile
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblStudentAM = New System.Windows.Forms.Label()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.gbAbsence = New System.Windows.Forms.GroupBox()
        Me.pbStudentImage = New System.Windows.Forms.PictureBox()
        Me.rtbContactDetails = New System.Windows.Forms.RichTextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblNo5xMessage = New System.Windows.Forms.Label()
        Me.dgvAbsence5x = New System.Windows.Forms.DataGridView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblNotClassified = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblExpelled = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblJustifyParent = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblJustifyDoctor = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblJustified = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblUnjustified = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblUnc = New System.Windows.Forms.Label()
        Me.lblTotDel = New System.Windows.Forms.Label()
        Me.lbltotAbs = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.gbPunishments = New System.Windows.Forms.GroupBox()
        Me.lblTotalSuspensionPeriodsAnastolh = New System.Windows.Forms.Label()
        Me.lblTotalSuspensionAnastolh = New System.Windows.Forms.Label()
        Me.lblTotalSuspensionPeriods = New System.Windows.Forms.Label()
        Me.lblTotalSuspension = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dgvPunishments = New System.Windows.Forms.DataGridView()
        Me.gbGrade = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.lblOldEntries = New System.Windows.Forms.Label()
        Me.dgvOverview = New System.Windows.Forms.DataGridView()
        Me.gbActivities = New System.Windows.Forms.GroupBox()
        Me.rtxtActivities = New System.Windows.Forms.RichTextBox()
        Me.llblNextStudent = New System.Windows.Forms.LinkLabel()
        Me.llblPrevStudent = New System.Windows.Forms.LinkLabel()
        Me.gbAbsence.SuspendLayout()
        CType(Me.pbStudentImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvAbsence5x, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPunishments.SuspendLayout()
        CType(Me.dgvPunishments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbGrade.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.dgvOverview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbActivities.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblStudentAM
        '
        Me.lblStudentAM.AutoSize = True
        Me.lblStudentAM.Location = New System.Drawing.Point(133, 40)
        Me.lblStudentAM.Name = "lblStudentAM"
        Me.lblStudentAM.Size = New System.Drawing.Size(45, 20)
        Me.lblStudentAM.TabIndex = 1
        Me.lblStudentAM.Text = "0000"
        '
        'lblLastName
        '
        Me.lblLastName.AutoSize = True
        Me.lblLastName.Location = New System.Drawing.Point(184, 40)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(27, 20)
        Me.lblLastName.TabIndex = 1
        Me.lblLastName.Text = "00"
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.Location = New System.Drawing.Point(217, 40)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(27, 20)
        Me.lblFirstName.TabIndex = 1
        Me.lblFirstName.Text = "00"
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(13, 9)
        Me.lblTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(631, 31)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Προφίλ Μαθητή"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(115, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Μαθητής/τρια:"
        '
        'gbAbsence
        '
        Me.gbAbsence.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbAbsence.Controls.Add(Me.pbStudentImage)
        Me.gbAbsence.Controls.Add(Me.rtbContactDetails)
        Me.gbAbsence.Controls.Add(Me.Label7)
        Me.gbAbsence.Controls.Add(Me.lblNo5xMessage)
        Me.gbAbsence.Controls.Add(Me.dgvAbsence5x)
        Me.gbAbsence.Controls.Add(Me.Label2)
        Me.gbAbsence.Controls.Add(Me.lblNotClassified)
        Me.gbAbsence.Controls.Add(Me.Label16)
        Me.gbAbsence.Controls.Add(Me.Label17)
        Me.gbAbsence.Controls.Add(Me.lblExpelled)
        Me.gbAbsence.Controls.Add(Me.Label14)
        Me.gbAbsence.Controls.Add(Me.lblJustifyParent)
        Me.gbAbsence.Controls.Add(Me.Label15)
        Me.gbAbsence.Controls.Add(Me.lblJustifyDoctor)
        Me.gbAbsence.Controls.Add(Me.Label13)
        Me.gbAbsence.Controls.Add(Me.lblJustified)
        Me.gbAbsence.Controls.Add(Me.Label11)
        Me.gbAbsence.Controls.Add(Me.lblUnjustified)
        Me.gbAbsence.Controls.Add(Me.Label10)
        Me.gbAbsence.Controls.Add(Me.lblUnc)
        Me.gbAbsence.Controls.Add(Me.lblTotDel)
        Me.gbAbsence.Controls.Add(Me.lbltotAbs)
        Me.gbAbsence.Controls.Add(Me.Label4)
        Me.gbAbsence.Controls.Add(Me.Label5)
        Me.gbAbsence.Controls.Add(Me.Label6)
        Me.gbAbsence.Location = New System.Drawing.Point(16, 63)
        Me.gbAbsence.Name = "gbAbsence"
        Me.gbAbsence.Size = New System.Drawing.Size(815, 543)
        Me.gbAbsence.TabIndex = 3
        Me.gbAbsence.TabStop = False
        Me.gbAbsence.Text = "Απουσίες"
        '
        'pbStudentImage
        '
        Me.pbStudentImage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbStudentImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.pbStudentImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbStudentImage.Location = New System.Drawing.Point(634, 25)
        Me.pbStudentImage.Name = "pbStudentImage"
        Me.pbStudentImage.Size = New System.Drawing.Size(160, 213)
        Me.pbStudentImage.TabIndex = 5
        Me.pbStudentImage.TabStop = False
        Me.pbStudentImage.Visible = False
        '
        'rtbContactDetails
        '
        Me.rtbContactDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbContactDetails.Location = New System.Drawing.Point(10, 244)
        Me.rtbContactDetails.Name = "rtbContactDetails"
        Me.rtbContactDetails.ReadOnly = True
        Me.rtbContactDetails.Size = New System.Drawing.Size(791, 127)
        Me.rtbContactDetails.TabIndex = 91
        Me.rtbContactDetails.Text = ""
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 218)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(168, 20)
        Me.Label7.TabIndex = 90
        Me.Label7.Text = "Στοιχεία Επικοινωνίας:"
        '
        'lblNo5xMessage
        '
        Me.lblNo5xMessage.AutoSize = True
        Me.lblNo5xMessage.Location = New System.Drawing.Point(36, 419)
        Me.lblNo5xMessage.Name = "lblNo5xMessage"
        Me.lblNo5xMessage.Size = New System.Drawing.Size(514, 20)
        Me.lblNo5xMessage.TabIndex = 89
        Me.lblNo5xMessage.Text = "Δεν έχει συμπληρώσει περισσότερο από 5χ απουσιών σε κανένα μάθημα."
        Me.lblNo5xMessage.Visible = False
        '
        'dgvAbsence5x
        '
        Me.dgvAbsence5x.AllowUserToAddRows = False
        Me.dgvAbsence5x.AllowUserToDeleteRows = False
        Me.dgvAbsence5x.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvAbsence5x.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAbsence5x.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvAbsence5x.Location = New System.Drawing.Point(7, 414)
        Me.dgvAbsence5x.Name = "dgvAbsence5x"
        Me.dgvAbsence5x.RowHeadersVisible = False
        Me.dgvAbsence5x.Size = New System.Drawing.Size(801, 123)
        Me.dgvAbsence5x.TabIndex = 88
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 386)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(508, 20)
        Me.Label2.TabIndex = 85
        Me.Label2.Text = "Μαθήματα στα οποία έχει συμπληρώσει περισσότερο από 5χ απουσιών:"
        '
        'lblNotClassified
        '
        Me.lblNotClassified.AutoSize = True
        Me.lblNotClassified.Location = New System.Drawing.Point(145, 163)
        Me.lblNotClassified.Name = "lblNotClassified"
        Me.lblNotClassified.Size = New System.Drawing.Size(36, 20)
        Me.lblNotClassified.TabIndex = 84
        Me.lblNotClassified.Text = "999"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 163)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(132, 20)
        Me.Label16.TabIndex = 83
        Me.Label16.Text = "Αχαρακτήριστες:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(631, 143)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(14, 20)
        Me.Label17.TabIndex = 82
        Me.Label17.Text = ")"
        '
        'lblExpelled
        '
        Me.lblExpelled.AutoSize = True
        Me.lblExpelled.Location = New System.Drawing.Point(589, 143)
        Me.lblExpelled.Name = "lblExpelled"
        Me.lblExpelled.Size = New System.Drawing.Size(36, 20)
        Me.lblExpelled.TabIndex = 81
        Me.lblExpelled.Text = "999"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(489, 143)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(94, 20)
        Me.Label14.TabIndex = 80
        Me.Label14.Text = ", Αποβολές:"
        '
        'lblJustifyParent
        '
        Me.lblJustifyParent.AutoSize = True
        Me.lblJustifyParent.Location = New System.Drawing.Point(447, 143)
        Me.lblJustifyParent.Name = "lblJustifyParent"
        Me.lblJustifyParent.Size = New System.Drawing.Size(36, 20)
        Me.lblJustifyParent.TabIndex = 79
        Me.lblJustifyParent.Text = "999"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(303, 143)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(138, 20)
        Me.Label15.TabIndex = 78
        Me.Label15.Text = ", Γονέα/Κηδεμόνα:"
        '
        'lblJustifyDoctor
        '
        Me.lblJustifyDoctor.AutoSize = True
        Me.lblJustifyDoctor.Location = New System.Drawing.Point(261, 143)
        Me.lblJustifyDoctor.Name = "lblJustifyDoctor"
        Me.lblJustifyDoctor.Size = New System.Drawing.Size(36, 20)
        Me.lblJustifyDoctor.TabIndex = 77
        Me.lblJustifyDoctor.Text = "999"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(187, 143)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(68, 20)
        Me.Label13.TabIndex = 76
        Me.Label13.Text = "(Ιατρού:"
        '
        'lblJustified
        '
        Me.lblJustified.AutoSize = True
        Me.lblJustified.Location = New System.Drawing.Point(145, 143)
        Me.lblJustified.Name = "lblJustified"
        Me.lblJustified.Size = New System.Drawing.Size(36, 20)
        Me.lblJustified.TabIndex = 75
        Me.lblJustified.Text = "999"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 143)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(133, 20)
        Me.Label11.TabIndex = 74
        Me.Label11.Text = "Δικαιολογημένες:"
        '
        'lblUnjustified
        '
        Me.lblUnjustified.AutoSize = True
        Me.lblUnjustified.Location = New System.Drawing.Point(145, 123)
        Me.lblUnjustified.Name = "lblUnjustified"
        Me.lblUnjustified.Size = New System.Drawing.Size(36, 20)
        Me.lblUnjustified.TabIndex = 73
        Me.lblUnjustified.Text = "999"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 123)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(127, 20)
        Me.Label10.TabIndex = 72
        Me.Label10.Text = "Αδικαιολόγητες:"
        '
        'lblUnc
        '
        Me.lblUnc.AutoSize = True
        Me.lblUnc.Location = New System.Drawing.Point(377, 72)
        Me.lblUnc.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUnc.Name = "lblUnc"
        Me.lblUnc.Size = New System.Drawing.Size(36, 20)
        Me.lblUnc.TabIndex = 67
        Me.lblUnc.Text = "999"
        '
        'lblTotDel
        '
        Me.lblTotDel.AutoSize = True
        Me.lblTotDel.Location = New System.Drawing.Point(377, 52)
        Me.lblTotDel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTotDel.Name = "lblTotDel"
        Me.lblTotDel.Size = New System.Drawing.Size(36, 20)
        Me.lblTotDel.TabIndex = 66
        Me.lblTotDel.Text = "999"
        '
        'lbltotAbs
        '
        Me.lbltotAbs.AutoSize = True
        Me.lbltotAbs.Location = New System.Drawing.Point(377, 30)
        Me.lbltotAbs.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbltotAbs.Name = "lbltotAbs"
        Me.lbltotAbs.Size = New System.Drawing.Size(36, 20)
        Me.lbltotAbs.TabIndex = 65
        Me.lbltotAbs.Text = "999"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 72)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(342, 20)
        Me.Label4.TabIndex = 64
        Me.Label4.Text = "Περίοδοι για τις οποίες δεν υπάρχουν στοιχεία:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(224, 52)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(124, 20)
        Me.Label5.TabIndex = 63
        Me.Label5.Text = "Καθυστερήσεις:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(210, 30)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(138, 20)
        Me.Label6.TabIndex = 62
        Me.Label6.Text = "Σύνολο Απουσιών:"
        '
        'gbPunishments
        '
        Me.gbPunishments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbPunishments.Controls.Add(Me.lblTotalSuspensionPeriodsAnastolh)
        Me.gbPunishments.Controls.Add(Me.lblTotalSuspensionAnastolh)
        Me.gbPunishments.Controls.Add(Me.lblTotalSuspensionPeriods)
        Me.gbPunishments.Controls.Add(Me.lblTotalSuspension)
        Me.gbPunishments.Controls.Add(Me.Label3)
        Me.gbPunishments.Controls.Add(Me.dgvPunishments)
        Me.gbPunishments.Location = New System.Drawing.Point(17, 612)
        Me.gbPunishments.Name = "gbPunishments"
        Me.gbPunishments.Size = New System.Drawing.Size(814, 275)
        Me.gbPunishments.TabIndex = 3
        Me.gbPunishments.TabStop = False
        Me.gbPunishments.Text = "Καταγγελίες"
        '
        'lblTotalSuspensionPeriodsAnastolh
        '
        Me.lblTotalSuspensionPeriodsAnastolh.AutoSize = True
        Me.lblTotalSuspensionPeriodsAnastolh.Location = New System.Drawing.Point(260, 22)
        Me.lblTotalSuspensionPeriodsAnastolh.Name = "lblTotalSuspensionPeriodsAnastolh"
        Me.lblTotalSuspensionPeriodsAnastolh.Size = New System.Drawing.Size(57, 20)
        Me.lblTotalSuspensionPeriodsAnastolh.TabIndex = 5
        Me.lblTotalSuspensionPeriodsAnastolh.Text = "Label7"
        '
        'lblTotalSuspensionAnastolh
        '
        Me.lblTotalSuspensionAnastolh.AutoSize = True
        Me.lblTotalSuspensionAnastolh.Location = New System.Drawing.Point(197, 22)
        Me.lblTotalSuspensionAnastolh.Name = "lblTotalSuspensionAnastolh"
        Me.lblTotalSuspensionAnastolh.Size = New System.Drawing.Size(57, 20)
        Me.lblTotalSuspensionAnastolh.TabIndex = 5
        Me.lblTotalSuspensionAnastolh.Text = "Label7"
        '
        'lblTotalSuspensionPeriods
        '
        Me.lblTotalSuspensionPeriods.AutoSize = True
        Me.lblTotalSuspensionPeriods.Location = New System.Drawing.Point(142, 22)
        Me.lblTotalSuspensionPeriods.Name = "lblTotalSuspensionPeriods"
        Me.lblTotalSuspensionPeriods.Size = New System.Drawing.Size(57, 20)
        Me.lblTotalSuspensionPeriods.TabIndex = 5
        Me.lblTotalSuspensionPeriods.Text = "Label7"
        '
        'lblTotalSuspension
        '
        Me.lblTotalSuspension.AutoSize = True
        Me.lblTotalSuspension.Location = New System.Drawing.Point(79, 22)
        Me.lblTotalSuspension.Name = "lblTotalSuspension"
        Me.lblTotalSuspension.Size = New System.Drawing.Size(57, 20)
        Me.lblTotalSuspension.TabIndex = 5
        Me.lblTotalSuspension.Text = "Label7"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 20)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Σύνολα:"
        '
        'dgvPunishments
        '
        Me.dgvPunishments.AllowUserToAddRows = False
        Me.dgvPunishments.AllowUserToDeleteRows = False
        Me.dgvPunishments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvPunishments.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPunishments.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvPunishments.Location = New System.Drawing.Point(9, 47)
        Me.dgvPunishments.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvPunishments.Name = "dgvPunishments"
        Me.dgvPunishments.RowHeadersVisible = False
        Me.dgvPunishments.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvPunishments.Size = New System.Drawing.Size(797, 220)
        Me.dgvPunishments.TabIndex = 3
        '
        'gbGrade
        '
        Me.gbGrade.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbGrade.Controls.Add(Me.Panel2)
        Me.gbGrade.Controls.Add(Me.Panel1)
        Me.gbGrade.Controls.Add(Me.lblOldEntries)
        Me.gbGrade.Controls.Add(Me.dgvOverview)
        Me.gbGrade.Location = New System.Drawing.Point(17, 893)
        Me.gbGrade.Name = "gbGrade"
        Me.gbGrade.Size = New System.Drawing.Size(814, 628)
        Me.gbGrade.TabIndex = 3
        Me.gbGrade.TabStop = False
        Me.gbGrade.Text = "Επίδοση"
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.AutoScroll = True
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.Label33)
        Me.Panel2.Controls.Add(Me.Label26)
        Me.Panel2.Controls.Add(Me.Label21)
        Me.Panel2.Controls.Add(Me.Label32)
        Me.Panel2.Controls.Add(Me.Label25)
        Me.Panel2.Controls.Add(Me.Label20)
        Me.Panel2.Controls.Add(Me.Label31)
        Me.Panel2.Controls.Add(Me.Label24)
        Me.Panel2.Controls.Add(Me.Label28)
        Me.Panel2.Controls.Add(Me.Label19)
        Me.Panel2.Controls.Add(Me.Label30)
        Me.Panel2.Controls.Add(Me.Label23)
        Me.Panel2.Controls.Add(Me.Label27)
        Me.Panel2.Controls.Add(Me.Label18)
        Me.Panel2.Controls.Add(Me.Label29)
        Me.Panel2.Controls.Add(Me.Label22)
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Location = New System.Drawing.Point(9, 529)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(791, 93)
        Me.Panel2.TabIndex = 10
        '
        'Label33
        '
        Me.Label33.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label33.Location = New System.Drawing.Point(366, 182)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(367, 43)
        Me.Label33.TabIndex = 1
        Me.Label33.Text = "ΔΕ ΦΕΡΝΕΙ ΣΤΟΛΗ ΓΥΜΝΑΣΤΙΚΗΣ, ΑΠΑΡΑΙΤΗΤΑ ΟΡΓΑΝΑ Κ.Τ.Λ."
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(330, 182)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(43, 20)
        Me.Label26.TabIndex = 1
        Me.Label26.Text = "Π10:"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(4, 142)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(300, 20)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "Π05: ΔΕΙΧΝΕΙ ΚΑΜΨΗ ΣΤΗΝ ΕΠΙΔΟΣΗ"
        '
        'Label32
        '
        Me.Label32.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label32.Location = New System.Drawing.Point(366, 162)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(367, 20)
        Me.Label32.TabIndex = 1
        Me.Label32.Text = "ΧΡΕΙΑΖΕΤΑΙ ΒΕΛΤΙΩΣΗ ΣΤΗ ΣΥΜΠΕΡΙΦΟΡΑ"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(330, 162)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(43, 20)
        Me.Label25.TabIndex = 1
        Me.Label25.Text = "Π09:"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(4, 122)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(323, 20)
        Me.Label20.TabIndex = 1
        Me.Label20.Text = "Π04: ΔΕΙΧΝΕΙ ΒΕΛΤΙΩΣΗ ΣΤΗΝ ΕΠΙΔΟΣΗ"
        '
        'Label31
        '
        Me.Label31.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label31.Location = New System.Drawing.Point(366, 102)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(367, 60)
        Me.Label31.TabIndex = 1
        Me.Label31.Text = "ΣΕ ΣΥΓΚΡΙΣΗ ΜΕ ΤΗΝ ΠΡΟΦΟΡΙΚΗ Η ΕΠΙΔΟΣΗ ΤΟΥ ΣΤΗ ΓΡΑΠΤΗ ΕΞΕΤΑΣΗ ΣΥΝΗΘΩΣ ΕΙΝΑΙ ΜΕΙΩΜΕ" & _
            "ΝΗ"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(330, 102)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(43, 20)
        Me.Label24.TabIndex = 1
        Me.Label24.Text = "Π08:"
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(44, 82)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(280, 40)
        Me.Label28.TabIndex = 1
        Me.Label28.Text = "ΧΡΕΙΑΖΕΤΑΙ ΜΕΓΑΛΥΤΕΡΗ ΠΡΟΣΠΑΘΕΙΑ"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(4, 82)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(43, 20)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "Π03:"
        '
        'Label30
        '
        Me.Label30.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label30.Location = New System.Drawing.Point(366, 62)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(367, 40)
        Me.Label30.TabIndex = 1
        Me.Label30.Text = "ΑΠΑΙΤΕΙΤΑΙ ΚΑΛΥΤΕΡΗ ΠΡΟΕΤΟΙΜΑΣΙΑ ΣΤΟ ΣΠΙΤΙ"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(330, 62)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(43, 20)
        Me.Label23.TabIndex = 1
        Me.Label23.Text = "Π07:"
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(44, 42)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(280, 40)
        Me.Label27.TabIndex = 1
        Me.Label27.Text = "ΚΑΤΑΒΑΛΛΕΙ ΙΚΑΝΟΠΟΙΗΤΙΚΗ ΠΡΟΣΠΑΘΕΙΑ"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(4, 42)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(43, 20)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "Π02:"
        '
        'Label29
        '
        Me.Label29.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label29.Location = New System.Drawing.Point(366, 20)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(367, 42)
        Me.Label29.TabIndex = 1
        Me.Label29.Text = "ΧΡΕΙΑΖΕΤΑΙ ΜΕΓΑΛΥΤΕΡΟ ΕΝΔΙΑΦΕΡΟΝ ΚΑΙ ΣΥΜΜΕΤΟΧΗ ΣΤΟ ΜΑΘΗΜΑ"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(330, 20)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(43, 20)
        Me.Label22.TabIndex = 1
        Me.Label22.Text = "Π06:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 20)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(321, 20)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Π01: ΚΑΤΑΒΑΛΛΕΙ ΠΟΛΛΗ ΠΡΟΣΠΑΘΕΙΑ"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(293, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(134, 20)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "ΠΑΡΑΤΗΡΗΣΕΙΣ"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = True
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.Label34)
        Me.Panel1.Controls.Add(Me.Label35)
        Me.Panel1.Controls.Add(Me.Label36)
        Me.Panel1.Controls.Add(Me.Label37)
        Me.Panel1.Controls.Add(Me.Label38)
        Me.Panel1.Controls.Add(Me.Label39)
        Me.Panel1.Controls.Add(Me.Label40)
        Me.Panel1.Controls.Add(Me.Label41)
        Me.Panel1.Controls.Add(Me.Label42)
        Me.Panel1.Controls.Add(Me.Label43)
        Me.Panel1.Controls.Add(Me.Label44)
        Me.Panel1.Controls.Add(Me.Label45)
        Me.Panel1.Location = New System.Drawing.Point(9, 430)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(271, 93)
        Me.Panel1.TabIndex = 9
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(189, 177)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(58, 20)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "01 - 09"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(3, 177)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(119, 20)
        Me.Label34.TabIndex = 1
        Me.Label34.Text = "Ε6: ΑΠΟΤΥΧΙΑ"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(188, 148)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(58, 20)
        Me.Label35.TabIndex = 2
        Me.Label35.Text = "10 - 13"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(3, 148)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(179, 20)
        Me.Label36.TabIndex = 1
        Me.Label36.Text = "Ε5: ΣΧΕΔΟΝ ΚΑΛΟΣ/Η"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(188, 119)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(58, 20)
        Me.Label37.TabIndex = 2
        Me.Label37.Text = "13 - 15"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(3, 119)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(108, 20)
        Me.Label38.TabIndex = 1
        Me.Label38.Text = "Ε4: ΚΑΛΟΣ/Η"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(189, 90)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(58, 20)
        Me.Label39.TabIndex = 2
        Me.Label39.Text = "15 - 17"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(4, 90)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(123, 20)
        Me.Label40.TabIndex = 1
        Me.Label40.Text = "Ε3: ΜΕΤΡΙΟΣ/Α"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(189, 61)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(58, 20)
        Me.Label41.TabIndex = 2
        Me.Label41.Text = "17 - 19"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(3, 61)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(158, 20)
        Me.Label42.TabIndex = 1
        Me.Label42.Text = "Ε2: ΠΟΛΥ ΚΑΛΟΣ/Η"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(189, 32)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(58, 20)
        Me.Label43.TabIndex = 2
        Me.Label43.Text = "19 - 20"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(3, 32)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(122, 20)
        Me.Label44.TabIndex = 1
        Me.Label44.Text = "Ε1: ΑΡΙΣΤΟΣ/Η"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(99, 0)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(83, 20)
        Me.Label45.TabIndex = 0
        Me.Label45.Text = "ΕΠΙΔΟΣΗ"
        '
        'lblOldEntries
        '
        Me.lblOldEntries.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOldEntries.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblOldEntries.ForeColor = System.Drawing.Color.Red
        Me.lblOldEntries.Location = New System.Drawing.Point(9, 385)
        Me.lblOldEntries.Name = "lblOldEntries"
        Me.lblOldEntries.Size = New System.Drawing.Size(799, 47)
        Me.lblOldEntries.TabIndex = 7
        Me.lblOldEntries.Text = "Υπάρχουν άκυρες εγγραφές λόγω παλαιότητας. Έγκυρες θεωρούνται οι εγγραφές που έγ" & _
            "ιναν τους τελευταίους δύο μήνες."
        Me.lblOldEntries.Visible = False
        '
        'dgvOverview
        '
        Me.dgvOverview.AllowUserToAddRows = False
        Me.dgvOverview.AllowUserToDeleteRows = False
        Me.dgvOverview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvOverview.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvOverview.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvOverview.Location = New System.Drawing.Point(10, 75)
        Me.dgvOverview.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvOverview.Name = "dgvOverview"
        Me.dgvOverview.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvOverview.Size = New System.Drawing.Size(796, 309)
        Me.dgvOverview.TabIndex = 1
        '
        'gbActivities
        '
        Me.gbActivities.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbActivities.Controls.Add(Me.rtxtActivities)
        Me.gbActivities.Location = New System.Drawing.Point(17, 1527)
        Me.gbActivities.Name = "gbActivities"
        Me.gbActivities.Size = New System.Drawing.Size(814, 237)
        Me.gbActivities.TabIndex = 3
        Me.gbActivities.TabStop = False
        Me.gbActivities.Text = "Συμμετοχή σε Δραστηριότητες"
        '
        'rtxtActivities
        '
        Me.rtxtActivities.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtxtActivities.Location = New System.Drawing.Point(6, 25)
        Me.rtxtActivities.Name = "rtxtActivities"
        Me.rtxtActivities.ReadOnly = True
        Me.rtxtActivities.Size = New System.Drawing.Size(794, 200)
        Me.rtxtActivities.TabIndex = 38
        Me.rtxtActivities.Text = ""
        '
        'llblNextStudent
        '
        Me.llblNextStudent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.llblNextStudent.AutoSize = True
        Me.llblNextStudent.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.llblNextStudent.Location = New System.Drawing.Point(517, 20)
        Me.llblNextStudent.Name = "llblNextStudent"
        Me.llblNextStudent.Size = New System.Drawing.Size(127, 13)
        Me.llblNextStudent.TabIndex = 4
        Me.llblNextStudent.TabStop = True
        Me.llblNextStudent.Text = ">>Επόμενος Μαθητής>>"
        '
        'llblPrevStudent
        '
        Me.llblPrevStudent.AutoSize = True
        Me.llblPrevStudent.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.llblPrevStudent.Location = New System.Drawing.Point(13, 20)
        Me.llblPrevStudent.Name = "llblPrevStudent"
        Me.llblPrevStudent.Size = New System.Drawing.Size(152, 13)
        Me.llblPrevStudent.TabIndex = 5
        Me.llblPrevStudent.TabStop = True
        Me.llblPrevStudent.Text = "<<Προηγούμενος Μαθητής<<"
        '
        'frmStudentProfile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(894, 316)
        Me.Controls.Add(Me.llblPrevStudent)
        Me.Controls.Add(Me.llblNextStudent)
        Me.Controls.Add(Me.gbActivities)
        Me.Controls.Add(Me.gbGrade)
        Me.Controls.Add(Me.gbPunishments)
        Me.Controls.Add(Me.gbAbsence)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblFirstName)
        Me.Controls.Add(Me.lblLastName)
        Me.Controls.Add(Me.lblStudentAM)
        Me.Controls.Add(Me.lblTitle)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimumSize = New System.Drawing.Size(560, 200)
        Me.Name = "frmStudentProfile"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Προφίλ Μαθητή"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.gbAbsence.ResumeLayout(False)
        Me.gbAbsence.PerformLayout()
        CType(Me.pbStudentImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvAbsence5x, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPunishments.ResumeLayout(False)
        Me.gbPunishments.PerformLayout()
        CType(Me.dgvPunishments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbGrade.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.dgvOverview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbActivities.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gbAbsence As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents gbPunishments As System.Windows.Forms.GroupBox
    Friend WithEvents gbGrade As System.Windows.Forms.GroupBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents gbActivities As System.Windows.Forms.GroupBox
    Friend WithEvents llblNextStudent As System.Windows.Forms.LinkLabel
    Friend WithEvents llblPrevStudent As System.Windows.Forms.LinkLabel
End Class
