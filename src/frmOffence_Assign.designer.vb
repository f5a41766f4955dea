Partial Class frmOffence_Assign
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not edit using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.dgvPunishments = New System.Windows.Forms.DataGridView()
        Me.dgvStudents = New System.Windows.Forms.DataGridView()
        Me.dgvClasses = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblStudentsName = New System.Windows.Forms.Label()
        Me.dgvWeek = New System.Windows.Forms.DataGridView()
        Me.cmdCurrentWeek = New System.Windows.Forms.Button()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.cmdPrev = New System.Windows.Forms.Button()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.rbWeekSubject = New System.Windows.Forms.RadioButton()
        Me.rbWeekSynd = New System.Windows.Forms.RadioButton()
        Me.rbWeekTeacher = New System.Windows.Forms.RadioButton()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.chkSuspended_home = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cmdSMSPreview = New System.Windows.Forms.Button()
        Me.cmdPrintSecretary = New System.Windows.Forms.Button()
        Me.msMainMenu = New System.Windows.Forms.MenuStrip()
        Me.ΕκτύπωσηToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ΕπιστολήςΜόνοΜεΤίτλοΠαραπτώματοςToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ΕπιστολήςΜεΕξέτασηΠαραπτώματοςToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkNonConsecutiveDays = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnSaveNonConsecutive = New System.Windows.Forms.Button()
        Me.pt2DtpTo = New System.Windows.Forms.DateTimePicker()
        Me.pt2DtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.pt2Cb = New System.Windows.Forms.CheckBox()
        Me.lblDaysLeft = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblTotalDays = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pt1DtpTo = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pt1DtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.pt1Cb = New System.Windows.Forms.CheckBox()
        Me.btnPrint_Offence = New System.Windows.Forms.Button()
        CType(Me.dgvPunishments, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvClasses, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvWeek, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.msMainMenu.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvPunishments
        '
        Me.dgvPunishments.AllowUserToAddRows = False
        Me.dgvPunishments.AllowUserToDeleteRows = False
        Me.dgvPunishments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvPunishments.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPunishments.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvPunishments.Location = New System.Drawing.Point(505, 29)
        Me.dgvPunishments.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvPunishments.Name = "dgvPunishments"
        Me.dgvPunishments.RowHeadersVisible = False
        Me.dgvPunishments.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvPunishments.Size = New System.Drawing.Size(476, 214)
        Me.dgvPunishments.TabIndex = 5
        '
        'dgvStudents
        '
        Me.dgvStudents.AllowUserToAddRows = False
        Me.dgvStudents.AllowUserToDeleteRows = False
        Me.dgvStudents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudents.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStudents.Location = New System.Drawing.Point(134, 29)
        Me.dgvStudents.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvStudents.Name = "dgvStudents"
        Me.dgvStudents.RowHeadersVisible = False
        Me.dgvStudents.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvStudents.Size = New System.Drawing.Size(363, 214)
        Me.dgvStudents.TabIndex = 4
        '
        'dgvClasses
        '
        Me.dgvClasses.AllowUserToAddRows = False
        Me.dgvClasses.AllowUserToDeleteRows = False
        Me.dgvClasses.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvClasses.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvClasses.Location = New System.Drawing.Point(13, 29)
        Me.dgvClasses.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvClasses.Name = "dgvClasses"
        Me.dgvClasses.RowHeadersVisible = False
        Me.dgvClasses.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvClasses.Size = New System.Drawing.Size(113, 214)
        Me.dgvClasses.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 276)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 20)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Στοιχεία Μαθητή:"
        '
        'lblStudentsName
        '
        Me.lblStudentsName.AutoSize = True
        Me.lblStudentsName.Location = New System.Drawing.Point(154, 276)
        Me.lblStudentsName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblStudentsName.Name = "lblStudentsName"
        Me.lblStudentsName.Size = New System.Drawing.Size(131, 20)
        Me.lblStudentsName.TabIndex = 6
        Me.lblStudentsName.Text = "lblStudentsName"
        '
        'dgvWeek
        '
        Me.dgvWeek.AllowUserToAddRows = False
        Me.dgvWeek.AllowUserToDeleteRows = False
        Me.dgvWeek.AllowUserToResizeRows = False
        Me.dgvWeek.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvWeek.Cursor = System.Windows.Forms.Cursors.Default
        Me.dgvWeek.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvWeek.Location = New System.Drawing.Point(10, 344)
        Me.dgvWeek.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.dgvWeek.Name = "dgvWeek"
        Me.dgvWeek.RowHeadersVisible = False
        Me.dgvWeek.Size = New System.Drawing.Size(865, 238)
        Me.dgvWeek.TabIndex = 8
        '
        'cmdCurrentWeek
        '
        Me.cmdCurrentWeek.Location = New System.Drawing.Point(348, 304)
        Me.cmdCurrentWeek.Name = "cmdCurrentWeek"
        Me.cmdCurrentWeek.Size = New System.Drawing.Size(174, 34)
        Me.cmdCurrentWeek.TabIndex = 38
        Me.cmdCurrentWeek.Text = "Τρέχουσα Εβδομάδα"
        Me.cmdCurrentWeek.UseVisualStyleBackColor = True
        '
        'cmdNext
        '
        Me.cmdNext.Location = New System.Drawing.Point(529, 301)
        Me.cmdNext.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(40, 40)
        Me.cmdNext.TabIndex = 37
        Me.cmdNext.Text = ">>"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'cmdPrev
        '
        Me.cmdPrev.Location = New System.Drawing.Point(301, 301)
        Me.cmdPrev.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.cmdPrev.Name = "cmdPrev"
        Me.cmdPrev.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrev.TabIndex = 36
        Me.cmdPrev.Text = "<<"
        Me.cmdPrev.UseVisualStyleBackColor = True
        '
        'dtpTo
        '
        Me.dtpTo.Location = New System.Drawing.Point(577, 309)
        Me.dtpTo.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(279, 26)
        Me.dtpTo.TabIndex = 35
        '
        'dtpFrom
        '
        Me.dtpFrom.Location = New System.Drawing.Point(10, 306)
        Me.dtpFrom.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(283, 26)
        Me.dtpFrom.TabIndex = 34
        '
        'rbWeekSubject
        '
        Me.rbWeekSubject.AutoSize = True
        Me.rbWeekSubject.Location = New System.Drawing.Point(792, 276)
        Me.rbWeekSubject.Name = "rbWeekSubject"
        Me.rbWeekSubject.Size = New System.Drawing.Size(85, 24)
        Me.rbWeekSubject.TabIndex = 41
        Me.rbWeekSubject.Text = "Μάθημα"
        Me.rbWeekSubject.UseVisualStyleBackColor = True
        '
        'rbWeekSynd
        '
        Me.rbWeekSynd.AutoSize = True
        Me.rbWeekSynd.Location = New System.Drawing.Point(653, 276)
        Me.rbWeekSynd.Name = "rbWeekSynd"
        Me.rbWeekSynd.Size = New System.Drawing.Size(133, 24)
        Me.rbWeekSynd.TabIndex = 40
        Me.rbWeekSynd.Text = "Συνδιδασκαλία"
        Me.rbWeekSynd.UseVisualStyleBackColor = True
        '
        'rbWeekTeacher
        '
        Me.rbWeekTeacher.AutoSize = True
        Me.rbWeekTeacher.Checked = True
        Me.rbWeekTeacher.Location = New System.Drawing.Point(540, 276)
        Me.rbWeekTeacher.Name = "rbWeekTeacher"
        Me.rbWeekTeacher.Size = New System.Drawing.Size(107, 24)
        Me.rbWeekTeacher.TabIndex = 39
        Me.rbWeekTeacher.TabStop = True
        Me.rbWeekTeacher.Text = "Καθηγητής"
        Me.rbWeekTeacher.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.Location = New System.Drawing.Point(10, 591)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(116, 53)
        Me.cmdDelete.TabIndex = 42
        Me.cmdDelete.Text = "Διαγραφή Εκχώρησης"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'chkSuspended_home
        '
        Me.chkSuspended_home.Location = New System.Drawing.Point(134, 591)
        Me.chkSuspended_home.Name = "chkSuspended_home"
        Me.chkSuspended_home.Size = New System.Drawing.Size(254, 53)
        Me.chkSuspended_home.TabIndex = 43
        Me.chkSuspended_home.Text = "Ο Μαθητής/τρια θα εκτίσει την αποβολή του/της στο σπίτι"
        Me.chkSuspended_home.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 248)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(910, 20)
        Me.Label2.TabIndex = 44
        Me.Label2.Text = "Επιλέξτε την καταγγελία και στη συνέχεια σύρετε το ποντίκι πάνω στο πρόγραμμα του " & _
    "μαθητή για να εκχωρήσετε την αποβολή"
        '
        'cmdPrint
        '
        Me.cmdPrint.Location = New System.Drawing.Point(606, 591)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(117, 53)
        Me.cmdPrint.TabIndex = 45
        Me.cmdPrint.Text = "Εκτύπωση Επιστολής"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdSMSPreview
        '
        Me.cmdSMSPreview.Location = New System.Drawing.Point(439, 590)
        Me.cmdSMSPreview.Name = "cmdSMSPreview"
        Me.cmdSMSPreview.Size = New System.Drawing.Size(161, 53)
        Me.cmdSMSPreview.TabIndex = 46
        Me.cmdSMSPreview.Text = "Προεπισκόπηση SMS"
        Me.cmdSMSPreview.UseVisualStyleBackColor = True
        '
        'cmdPrintSecretary
        '
        Me.cmdPrintSecretary.Location = New System.Drawing.Point(729, 591)
        Me.cmdPrintSecretary.Name = "cmdPrintSecretary"
        Me.cmdPrintSecretary.Size = New System.Drawing.Size(146, 52)
        Me.cmdPrintSecretary.TabIndex = 47
        Me.cmdPrintSecretary.Text = "Εκτύπωση Γραμματεία"
        Me.cmdPrintSecretary.UseVisualStyleBackColor = True
        '
        'msMainMenu
        '
        Me.msMainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ΕκτύπωσηToolStripMenuItem})
        Me.msMainMenu.Location = New System.Drawing.Point(0, 0)
        Me.msMainMenu.Name = "msMainMenu"
        Me.msMainMenu.Size = New System.Drawing.Size(919, 24)
        Me.msMainMenu.TabIndex = 48
        Me.msMainMenu.Text = "MenuStrip1"
        '
        'ΕκτύπωσηToolStripMenuItem
        '
        Me.ΕκτύπωσηToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ΕπιστολήςΜόνοΜεΤίτλοΠαραπτώματοςToolStripMenuItem, Me.ΕπιστολήςΜεΕξέτασηΠαραπτώματοςToolStripMenuItem})
        Me.ΕκτύπωσηToolStripMenuItem.Name = "ΕκτύπωσηToolStripMenuItem"
        Me.ΕκτύπωσηToolStripMenuItem.Size = New System.Drawing.Size(77, 20)
        Me.ΕκτύπωσηToolStripMenuItem.Text = "Εκτύπωση"
        '
        'ΕπιστολήςΜόνοΜεΤίτλοΠαραπτώματοςToolStripMenuItem
        '
        Me.ΕπιστολήςΜόνοΜεΤίτλοΠαραπτώματοςToolStripMenuItem.Name = "ΕπιστολήςΜόνοΜεΤίτλοΠαραπτώματοςToolStripMenuItem"
        Me.ΕπιστολήςΜόνοΜεΤίτλοΠαραπτώματοςToolStripMenuItem.Size = New System.Drawing.Size(309, 22)
        Me.ΕπιστολήςΜόνοΜεΤίτλοΠαραπτώματοςToolStripMenuItem.Text = "Επιστολής (Μόνο με τίτλο Παραπτώματος)"
        '
        'ΕπιστολήςΜεΕξέτασηΠαραπτώματοςToolStripMenuItem
        '
        Me.ΕπιστολήςΜεΕξέτασηΠαραπτώματοςToolStripMenuItem.Name = "ΕπιστολήςΜεΕξέτασηΠαραπτώματοςToolStripMenuItem"
        Me.ΕπιστολήςΜεΕξέτασηΠαραπτώματοςToolStripMenuItem.Size = New System.Drawing.Size(309, 22)
        Me.ΕπιστολήςΜεΕξέτασηΠαραπτώματοςToolStripMenuItem.Text = "Επιστολής (Με ""Εξέταση Παραπτώματος"")"
        '
        'chkNonConsecutiveDays
        '
        Me.chkNonConsecutiveDays.AutoSize = True
        Me.chkNonConsecutiveDays.Location = New System.Drawing.Point(12, 671)
        Me.chkNonConsecutiveDays.Name = "chkNonConsecutiveDays"
        Me.chkNonConsecutiveDays.Size = New System.Drawing.Size(380, 24)
        Me.chkNonConsecutiveDays.TabIndex = 49
        Me.chkNonConsecutiveDays.Text = "Η Αποβολή να οριστεί σε ΜΗ συνεχόμενες μέρες."
        Me.chkNonConsecutiveDays.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnSaveNonConsecutive)
        Me.GroupBox1.Controls.Add(Me.pt2DtpTo)
        Me.GroupBox1.Controls.Add(Me.pt2DtpFrom)
        Me.GroupBox1.Controls.Add(Me.pt2Cb)
        Me.GroupBox1.Controls.Add(Me.lblDaysLeft)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.lblTotalDays)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.pt1DtpTo)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.pt1DtpFrom)
        Me.GroupBox1.Controls.Add(Me.pt1Cb)
        Me.GroupBox1.Enabled = False
        Me.GroupBox1.Location = New System.Drawing.Point(10, 701)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(862, 222)
        Me.GroupBox1.TabIndex = 50
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Επιλέξτε τις μέρες της Αποβολής"
        '
        'btnSaveNonConsecutive
        '
        Me.btnSaveNonConsecutive.Location = New System.Drawing.Point(6, 185)
        Me.btnSaveNonConsecutive.Name = "btnSaveNonConsecutive"
        Me.btnSaveNonConsecutive.Size = New System.Drawing.Size(107, 31)
        Me.btnSaveNonConsecutive.TabIndex = 13
        Me.btnSaveNonConsecutive.Text = "Αποθήκευση"
        Me.btnSaveNonConsecutive.UseVisualStyleBackColor = True
        '
        'pt2DtpTo
        '
        Me.pt2DtpTo.Location = New System.Drawing.Point(503, 116)
        Me.pt2DtpTo.Name = "pt2DtpTo"
        Me.pt2DtpTo.Size = New System.Drawing.Size(285, 26)
        Me.pt2DtpTo.TabIndex = 9
        '
        'pt2DtpFrom
        '
        Me.pt2DtpFrom.Location = New System.Drawing.Point(111, 118)
        Me.pt2DtpFrom.Name = "pt2DtpFrom"
        Me.pt2DtpFrom.Size = New System.Drawing.Size(285, 26)
        Me.pt2DtpFrom.TabIndex = 10
        '
        'pt2Cb
        '
        Me.pt2Cb.AutoSize = True
        Me.pt2Cb.Location = New System.Drawing.Point(2, 118)
        Me.pt2Cb.Name = "pt2Cb"
        Me.pt2Cb.Size = New System.Drawing.Size(98, 24)
        Me.pt2Cb.TabIndex = 8
        Me.pt2Cb.Text = "2ο Μέρος"
        Me.pt2Cb.UseVisualStyleBackColor = True
        '
        'lblDaysLeft
        '
        Me.lblDaysLeft.AutoSize = True
        Me.lblDaysLeft.Location = New System.Drawing.Point(525, 22)
        Me.lblDaysLeft.Name = "lblDaysLeft"
        Me.lblDaysLeft.Size = New System.Drawing.Size(57, 20)
        Me.lblDaysLeft.TabIndex = 6
        Me.lblDaysLeft.Text = "Label7"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(331, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(171, 20)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Μέρες που απομένουν:"
        '
        'lblTotalDays
        '
        Me.lblTotalDays.AutoSize = True
        Me.lblTotalDays.Location = New System.Drawing.Point(252, 22)
        Me.lblTotalDays.Name = "lblTotalDays"
        Me.lblTotalDays.Size = New System.Drawing.Size(57, 20)
        Me.lblTotalDays.TabIndex = 4
        Me.lblTotalDays.Text = "Label5"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(613, 59)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(54, 20)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Μέχρι:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(24, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(205, 20)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Μέρες που έχουν αποδοθεί:"
        '
        'pt1DtpTo
        '
        Me.pt1DtpTo.Location = New System.Drawing.Point(503, 89)
        Me.pt1DtpTo.Name = "pt1DtpTo"
        Me.pt1DtpTo.Size = New System.Drawing.Size(285, 26)
        Me.pt1DtpTo.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(230, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 20)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Από:"
        '
        'pt1DtpFrom
        '
        Me.pt1DtpFrom.Location = New System.Drawing.Point(111, 91)
        Me.pt1DtpFrom.Name = "pt1DtpFrom"
        Me.pt1DtpFrom.Size = New System.Drawing.Size(285, 26)
        Me.pt1DtpFrom.TabIndex = 1
        '
        'pt1Cb
        '
        Me.pt1Cb.AutoSize = True
        Me.pt1Cb.Location = New System.Drawing.Point(2, 91)
        Me.pt1Cb.Name = "pt1Cb"
        Me.pt1Cb.Size = New System.Drawing.Size(98, 24)
        Me.pt1Cb.TabIndex = 0
        Me.pt1Cb.Text = "1ο Μέρος"
        Me.pt1Cb.UseVisualStyleBackColor = True
        '
        'btnPrint_Offence
        '
        Me.btnPrint_Offence.Location = New System.Drawing.Point(606, 650)
        Me.btnPrint_Offence.Name = "btnPrint_Offence"
        Me.btnPrint_Offence.Size = New System.Drawing.Size(117, 55)
        Me.btnPrint_Offence.TabIndex = 51
        Me.btnPrint_Offence.Text = "Εκτύπωση Καταγγελίας"
        Me.btnPrint_Offence.UseVisualStyleBackColor = True
        '
        'frmOffence_Assign
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(906, 932)
        Me.Controls.Add(Me.btnPrint_Offence)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkNonConsecutiveDays)
        Me.Controls.Add(Me.cmdPrintSecretary)
        Me.Controls.Add(Me.cmdSMSPreview)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkSuspended_home)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.rbWeekSubject)
        Me.Controls.Add(Me.rbWeekSynd)
        Me.Controls.Add(Me.rbWeekTeacher)
        Me.Controls.Add(Me.cmdCurrentWeek)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdPrev)
        Me.Controls.Add(Me.dtpTo)
        Me.Controls.Add(Me.dtpFrom)
        Me.Controls.Add(Me.dgvWeek)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblStudentsName)
        Me.Controls.Add(Me.dgvPunishments)
        Me.Controls.Add(Me.dgvStudents)
        Me.Controls.Add(Me.dgvClasses)
        Me.Controls.Add(Me.msMainMenu)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.MainMenuStrip = Me.msMainMenu
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmOffence_Assign"
        Me.Text = "Διαχείριση Ποινών"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvPunishments, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvClasses, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvWeek, System.ComponentModel.ISupportInitialize).EndInit()
        Me.msMainMenu.ResumeLayout(False)
        Me.msMainMenu.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvPunishments As DataGridView
    Friend WithEvents dgvStudents As DataGridView
    Friend WithEvents dgvClasses As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents lblStudentsName As Label
    Friend WithEvents dgvWeek As DataGridView
    Friend WithEvents cmdCurrentWeek As Button
    Friend WithEvents cmdNext As Button
    Friend WithEvents cmdPrev As Button
End Class
