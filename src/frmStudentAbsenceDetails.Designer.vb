Partial Class frmStudentAbsenceDetails
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStudentAbsenceDetails))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblAM = New System.Windows.Forms.Label()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblClass = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblTeacherName = New System.Windows.Forms.Label()
        Me.lblID = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdExportToExcel = New System.Windows.Forms.Button()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.chkCurrentTeacherOnly = New System.Windows.Forms.CheckBox()
        Me.lblNoData = New System.Windows.Forms.Label()
        Me.chkShowTotalAbsents = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lbltotAbs = New System.Windows.Forms.Label()
        Me.lblTotDel = New System.Windows.Forms.Label()
        Me.lblUnc = New System.Windows.Forms.Label()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cbSubject = New System.Windows.Forms.ComboBox()
        Me.cmdCurr = New System.Windows.Forms.Button()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.cmdPrev = New System.Windows.Forms.Button()
        Me.rbDates = New System.Windows.Forms.RadioButton()
        Me.rbWeek = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.cmdSendSMS = New System.Windows.Forms.Button()
        Me.pbStudentImage = New System.Windows.Forms.PictureBox()
        Me.lblDelay2CountTitle = New System.Windows.Forms.Label()
        Me.lblDelay2Count = New System.Windows.Forms.Label()
        Me.lblUnjustified = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblJustified = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblNotClassified = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblJustifyDoctor = New System.Windows.Forms.Label()
        Me.lblJustifyParent = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblExpelled = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbStudentImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(47, 17)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(297, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Λεπτομέρειες Απουσιών για το μαθητή:"
        '
        'lblAM
        '
        Me.lblAM.AutoSize = True
        Me.lblAM.Location = New System.Drawing.Point(359, 17)
        Me.lblAM.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAM.Name = "lblAM"
        Me.lblAM.Size = New System.Drawing.Size(0, 20)
        Me.lblAM.TabIndex = 2
        '
        'lblLastName
        '
        Me.lblLastName.AutoSize = True
        Me.lblLastName.Location = New System.Drawing.Point(411, 17)
        Me.lblLastName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(0, 20)
        Me.lblLastName.TabIndex = 3
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.Location = New System.Drawing.Point(585, 17)
        Me.lblFirstName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(0, 20)
        Me.lblFirstName.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(290, 52)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 20)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Τμήμα:"
        '
        'lblClass
        '
        Me.lblClass.AutoSize = True
        Me.lblClass.Location = New System.Drawing.Point(359, 52)
        Me.lblClass.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblClass.Name = "lblClass"
        Me.lblClass.Size = New System.Drawing.Size(0, 20)
        Me.lblClass.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(251, 94)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(93, 20)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Καθηγητής:"
        '
        'lblTeacherName
        '
        Me.lblTeacherName.AutoSize = True
        Me.lblTeacherName.Location = New System.Drawing.Point(359, 94)
        Me.lblTeacherName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTeacherName.Name = "lblTeacherName"
        Me.lblTeacherName.Size = New System.Drawing.Size(0, 20)
        Me.lblTeacherName.TabIndex = 8
        '
        'lblID
        '
        Me.lblID.AutoSize = True
        Me.lblID.Location = New System.Drawing.Point(18, 91)
        Me.lblID.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblID.Name = "lblID"
        Me.lblID.Size = New System.Drawing.Size(0, 20)
        Me.lblID.TabIndex = 9
        Me.lblID.Visible = False
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(785, 697)
        Me.cmdClose.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(112, 35)
        Me.cmdClose.TabIndex = 10
        Me.cmdClose.Text = "Επιστροφή"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdExportToExcel
        '
        Me.cmdExportToExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExportToExcel.Location = New System.Drawing.Point(603, 697)
        Me.cmdExportToExcel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdExportToExcel.Name = "cmdExportToExcel"
        Me.cmdExportToExcel.Size = New System.Drawing.Size(174, 35)
        Me.cmdExportToExcel.TabIndex = 11
        Me.cmdExportToExcel.Text = "Εξαγωγή σε Excel"
        Me.cmdExportToExcel.UseVisualStyleBackColor = True
        '
        'DataGridView2
        '
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.AllowUserToDeleteRows = False
        Me.DataGridView2.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.DataGridView2.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView2.Location = New System.Drawing.Point(22, 232)
        Me.DataGridView2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.RowHeadersVisible = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Bisque
        Me.DataGridView2.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView2.Size = New System.Drawing.Size(875, 457)
        Me.DataGridView2.TabIndex = 12
        '
        'chkCurrentTeacherOnly
        '
        Me.chkCurrentTeacherOnly.AutoSize = True
        Me.chkCurrentTeacherOnly.Checked = True
        Me.chkCurrentTeacherOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCurrentTeacherOnly.Location = New System.Drawing.Point(51, 52)
        Me.chkCurrentTeacherOnly.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkCurrentTeacherOnly.Name = "chkCurrentTeacherOnly"
        Me.chkCurrentTeacherOnly.Size = New System.Drawing.Size(178, 24)
        Me.chkCurrentTeacherOnly.TabIndex = 13
        Me.chkCurrentTeacherOnly.Text = "Current Teacher Only"
        Me.chkCurrentTeacherOnly.UseVisualStyleBackColor = True
        Me.chkCurrentTeacherOnly.Visible = False
        '
        'lblNoData
        '
        Me.lblNoData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNoData.AutoSize = True
        Me.lblNoData.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblNoData.Location = New System.Drawing.Point(221, 366)
        Me.lblNoData.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNoData.Name = "lblNoData"
        Me.lblNoData.Size = New System.Drawing.Size(489, 46)
        Me.lblNoData.TabIndex = 17
        Me.lblNoData.Text = "Δεν υπάρχουν δεδομένα..."
        Me.lblNoData.Visible = False
        '
        'chkShowTotalAbsents
        '
        Me.chkShowTotalAbsents.AutoSize = True
        Me.chkShowTotalAbsents.Location = New System.Drawing.Point(51, 88)
        Me.chkShowTotalAbsents.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkShowTotalAbsents.Name = "chkShowTotalAbsents"
        Me.chkShowTotalAbsents.Size = New System.Drawing.Size(170, 24)
        Me.chkShowTotalAbsents.TabIndex = 18
        Me.chkShowTotalAbsents.Text = "Show Total Absents"
        Me.chkShowTotalAbsents.UseVisualStyleBackColor = True
        Me.chkShowTotalAbsents.Visible = False
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(703, 52)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(138, 20)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Σύνολο Απουσιών:"
        Me.Label4.Visible = False
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(696, 99)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(124, 20)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "Καθυστερήσεις:"
        Me.Label5.Visible = False
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(478, 119)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(342, 20)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "Περίοδοι για τις οποίες δεν υπάρχουν στοιχεία:"
        Me.Label6.Visible = False
        '
        'lbltotAbs
        '
        Me.lbltotAbs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbltotAbs.AutoSize = True
        Me.lbltotAbs.Location = New System.Drawing.Point(849, 52)
        Me.lbltotAbs.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbltotAbs.Name = "lbltotAbs"
        Me.lbltotAbs.Size = New System.Drawing.Size(36, 20)
        Me.lbltotAbs.TabIndex = 22
        Me.lbltotAbs.Text = "999"
        Me.lbltotAbs.Visible = False
        '
        'lblTotDel
        '
        Me.lblTotDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotDel.AutoSize = True
        Me.lblTotDel.Location = New System.Drawing.Point(849, 99)
        Me.lblTotDel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTotDel.Name = "lblTotDel"
        Me.lblTotDel.Size = New System.Drawing.Size(36, 20)
        Me.lblTotDel.TabIndex = 23
        Me.lblTotDel.Text = "999"
        Me.lblTotDel.Visible = False
        '
        'lblUnc
        '
        Me.lblUnc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUnc.AutoSize = True
        Me.lblUnc.Location = New System.Drawing.Point(849, 119)
        Me.lblUnc.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUnc.Name = "lblUnc"
        Me.lblUnc.Size = New System.Drawing.Size(36, 20)
        Me.lblUnc.TabIndex = 24
        Me.lblUnc.Text = "999"
        Me.lblUnc.Visible = False
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.Location = New System.Drawing.Point(497, 697)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(99, 35)
        Me.cmdPrint.TabIndex = 39
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cbSubject
        '
        Me.cbSubject.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbSubject.FormattingEnabled = True
        Me.cbSubject.Location = New System.Drawing.Point(646, 9)
        Me.cbSubject.Name = "cbSubject"
        Me.cbSubject.Size = New System.Drawing.Size(208, 28)
        Me.cbSubject.TabIndex = 40
        '
        'cmdCurr
        '
        Me.cmdCurr.Location = New System.Drawing.Point(294, 165)
        Me.cmdCurr.Name = "cmdCurr"
        Me.cmdCurr.Size = New System.Drawing.Size(200, 27)
        Me.cmdCurr.TabIndex = 49
        Me.cmdCurr.Text = "Τρέχουσα Εβδομάδα"
        Me.cmdCurr.UseVisualStyleBackColor = True
        '
        'cmdNext
        '
        Me.cmdNext.Location = New System.Drawing.Point(500, 165)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(36, 27)
        Me.cmdNext.TabIndex = 48
        Me.cmdNext.Text = ">>"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'cmdPrev
        '
        Me.cmdPrev.Location = New System.Drawing.Point(252, 165)
        Me.cmdPrev.Name = "cmdPrev"
        Me.cmdPrev.Size = New System.Drawing.Size(36, 27)
        Me.cmdPrev.TabIndex = 47
        Me.cmdPrev.Text = "<<"
        Me.cmdPrev.UseVisualStyleBackColor = True
        '
        'rbDates
        '
        Me.rbDates.AutoSize = True
        Me.rbDates.Location = New System.Drawing.Point(72, 200)
        Me.rbDates.Name = "rbDates"
        Me.rbDates.Size = New System.Drawing.Size(120, 24)
        Me.rbDates.TabIndex = 46
        Me.rbDates.Text = "Ημερομηνίες"
        Me.rbDates.UseVisualStyleBackColor = True
        '
        'rbWeek
        '
        Me.rbWeek.AutoSize = True
        Me.rbWeek.Checked = True
        Me.rbWeek.Location = New System.Drawing.Point(72, 168)
        Me.rbWeek.Name = "rbWeek"
        Me.rbWeek.Size = New System.Drawing.Size(101, 24)
        Me.rbWeek.TabIndex = 45
        Me.rbWeek.TabStop = True
        Me.rbWeek.Text = "Εβδομάδα"
        Me.rbWeek.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(563, 168)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(54, 20)
        Me.Label7.TabIndex = 44
        Me.Label7.Text = "Μέχρι:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(204, 168)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(42, 20)
        Me.Label8.TabIndex = 43
        Me.Label8.Text = "Από:"
        '
        'dtpTo
        '
        Me.dtpTo.Location = New System.Drawing.Point(567, 197)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(330, 26)
        Me.dtpTo.TabIndex = 42
        '
        'dtpFrom
        '
        Me.dtpFrom.Location = New System.Drawing.Point(208, 197)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(330, 26)
        Me.dtpFrom.TabIndex = 41
        '
        'cmdSendSMS
        '
        Me.cmdSendSMS.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSendSMS.Location = New System.Drawing.Point(22, 697)
        Me.cmdSendSMS.Name = "cmdSendSMS"
        Me.cmdSendSMS.Size = New System.Drawing.Size(170, 37)
        Me.cmdSendSMS.TabIndex = 50
        Me.cmdSendSMS.Text = "Προεπισκόπηση SMS"
        Me.cmdSendSMS.UseVisualStyleBackColor = True
        Me.cmdSendSMS.Visible = False
        '
        'pbStudentImage
        '
        Me.pbStudentImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.pbStudentImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbStudentImage.Location = New System.Drawing.Point(51, 39)
        Me.pbStudentImage.Name = "pbStudentImage"
        Me.pbStudentImage.Size = New System.Drawing.Size(60, 80)
        Me.pbStudentImage.TabIndex = 51
        Me.pbStudentImage.TabStop = False
        Me.pbStudentImage.Visible = False
        '
        'lblDelay2CountTitle
        '
        Me.lblDelay2CountTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDelay2CountTitle.AutoSize = True
        Me.lblDelay2CountTitle.Location = New System.Drawing.Point(493, 141)
        Me.lblDelay2CountTitle.Name = "lblDelay2CountTitle"
        Me.lblDelay2CountTitle.Size = New System.Drawing.Size(327, 20)
        Me.lblDelay2CountTitle.TabIndex = 52
        Me.lblDelay2CountTitle.Text = "Καθυστερήσεις < ορίου (δεν συμπ. πιο πάνω):"
        Me.lblDelay2CountTitle.Visible = False
        '
        'lblDelay2Count
        '
        Me.lblDelay2Count.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDelay2Count.AutoSize = True
        Me.lblDelay2Count.Location = New System.Drawing.Point(849, 141)
        Me.lblDelay2Count.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDelay2Count.Name = "lblDelay2Count"
        Me.lblDelay2Count.Size = New System.Drawing.Size(36, 20)
        Me.lblDelay2Count.TabIndex = 24
        Me.lblDelay2Count.Text = "999"
        Me.lblDelay2Count.Visible = False
        '
        'lblUnjustified
        '
        Me.lblUnjustified.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUnjustified.AutoSize = True
        Me.lblUnjustified.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblUnjustified.Location = New System.Drawing.Point(482, 72)
        Me.lblUnjustified.Name = "lblUnjustified"
        Me.lblUnjustified.Size = New System.Drawing.Size(32, 17)
        Me.lblUnjustified.TabIndex = 54
        Me.lblUnjustified.Text = "999"
        Me.lblUnjustified.Visible = False
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label10.Location = New System.Drawing.Point(453, 72)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(29, 17)
        Me.Label10.TabIndex = 53
        Me.Label10.Text = "Αδ:"
        Me.Label10.Visible = False
        '
        'lblJustified
        '
        Me.lblJustified.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblJustified.AutoSize = True
        Me.lblJustified.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblJustified.Location = New System.Drawing.Point(544, 72)
        Me.lblJustified.Name = "lblJustified"
        Me.lblJustified.Size = New System.Drawing.Size(32, 17)
        Me.lblJustified.TabIndex = 56
        Me.lblJustified.Text = "999"
        Me.lblJustified.Visible = False
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label11.Location = New System.Drawing.Point(520, 72)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(24, 17)
        Me.Label11.TabIndex = 55
        Me.Label11.Text = "Δι:"
        Me.Label11.Visible = False
        '
        'lblNotClassified
        '
        Me.lblNotClassified.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNotClassified.AutoSize = True
        Me.lblNotClassified.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblNotClassified.Location = New System.Drawing.Point(809, 72)
        Me.lblNotClassified.Name = "lblNotClassified"
        Me.lblNotClassified.Size = New System.Drawing.Size(32, 17)
        Me.lblNotClassified.TabIndex = 63
        Me.lblNotClassified.Text = "999"
        Me.lblNotClassified.Visible = False
        '
        'Label16
        '
        Me.Label16.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label16.Location = New System.Drawing.Point(782, 72)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(27, 17)
        Me.Label16.TabIndex = 62
        Me.Label16.Text = "Αχ:"
        Me.Label16.Visible = False
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label13.Location = New System.Drawing.Point(573, 72)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 17)
        Me.Label13.TabIndex = 64
        Me.Label13.Text = "(ΔΙ:"
        Me.Label13.Visible = False
        '
        'lblJustifyDoctor
        '
        Me.lblJustifyDoctor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblJustifyDoctor.AutoSize = True
        Me.lblJustifyDoctor.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblJustifyDoctor.Location = New System.Drawing.Point(602, 72)
        Me.lblJustifyDoctor.Name = "lblJustifyDoctor"
        Me.lblJustifyDoctor.Size = New System.Drawing.Size(32, 17)
        Me.lblJustifyDoctor.TabIndex = 65
        Me.lblJustifyDoctor.Text = "999"
        Me.lblJustifyDoctor.Visible = False
        '
        'lblJustifyParent
        '
        Me.lblJustifyParent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblJustifyParent.AutoSize = True
        Me.lblJustifyParent.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblJustifyParent.Location = New System.Drawing.Point(669, 72)
        Me.lblJustifyParent.Name = "lblJustifyParent"
        Me.lblJustifyParent.Size = New System.Drawing.Size(32, 17)
        Me.lblJustifyParent.TabIndex = 67
        Me.lblJustifyParent.Text = "999"
        Me.lblJustifyParent.Visible = False
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label15.Location = New System.Drawing.Point(631, 72)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(37, 17)
        Me.Label15.TabIndex = 66
        Me.Label15.Text = ", ΔΓ:"
        Me.Label15.Visible = False
        '
        'Label17
        '
        Me.Label17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label17.Location = New System.Drawing.Point(764, 72)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(13, 17)
        Me.Label17.TabIndex = 70
        Me.Label17.Text = ")"
        Me.Label17.Visible = False
        '
        'lblExpelled
        '
        Me.lblExpelled.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblExpelled.AutoSize = True
        Me.lblExpelled.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblExpelled.Location = New System.Drawing.Point(735, 72)
        Me.lblExpelled.Name = "lblExpelled"
        Me.lblExpelled.Size = New System.Drawing.Size(32, 17)
        Me.lblExpelled.TabIndex = 69
        Me.lblExpelled.Text = "999"
        Me.lblExpelled.Visible = False
        '
        'Label14
        '
        Me.Label14.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label14.Location = New System.Drawing.Point(698, 72)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(37, 17)
        Me.Label14.TabIndex = 68
        Me.Label14.Text = ", Απ:"
        Me.Label14.Visible = False
        '
        'frmStudentAbsenceDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(918, 741)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.lblExpelled)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.lblJustifyParent)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.lblJustifyDoctor)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.lblNotClassified)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.lblJustified)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.lblUnjustified)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.lblDelay2CountTitle)
        Me.Controls.Add(Me.pbStudentImage)
        Me.Controls.Add(Me.cmdSendSMS)
        Me.Controls.Add(Me.cmdCurr)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdPrev)
        Me.Controls.Add(Me.rbDates)
        Me.Controls.Add(Me.rbWeek)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.dtpTo)
        Me.Controls.Add(Me.dtpFrom)
        Me.Controls.Add(Me.cbSubject)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.lblDelay2Count)
        Me.Controls.Add(Me.lblUnc)
        Me.Controls.Add(Me.lblTotDel)
        Me.Controls.Add(Me.lbltotAbs)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.chkShowTotalAbsents)
        Me.Controls.Add(Me.lblNoData)
        Me.Controls.Add(Me.chkCurrentTeacherOnly)
        Me.Controls.Add(Me.DataGridView2)
        Me.Controls.Add(Me.cmdExportToExcel)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblID)
        Me.Controls.Add(Me.lblTeacherName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblClass)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblFirstName)
        Me.Controls.Add(Me.lblLastName)
        Me.Controls.Add(Me.lblAM)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmStudentAbsenceDetails"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Λεπτομέρειες μαθητή"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbStudentImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
