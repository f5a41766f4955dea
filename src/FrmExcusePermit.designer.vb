Partial Class FrmExcusePermit
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmExcusePermit))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.rtbContactDetails = New System.Windows.Forms.RichTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dtpReturnDateTime = New System.Windows.Forms.DateTimePicker()
        Me.dtpLeaveDateTime_Time = New System.Windows.Forms.DateTimePicker()
        Me.dtpLeaveDateTime_Date = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtReason = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dgvStudents = New System.Windows.Forms.DataGridView()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LastName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FirstName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.stClass = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblSelectedStudents = New System.Windows.Forms.Label()
        Me.tvStudents = New System.Windows.Forms.TreeView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.cbJustify_In = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtContacted = New System.Windows.Forms.TextBox()
        Me.rtbContactDetails_In = New System.Windows.Forms.RichTextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.dtpLeaveDateTime_Time_In = New System.Windows.Forms.DateTimePicker()
        Me.dtpLeaveDateTime_Date_In = New System.Windows.Forms.DateTimePicker()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtReason_In = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.dgvStudents_In = New System.Windows.Forms.DataGridView()
        Me.ID_In = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AM_In = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LastName_In = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FirstName_In = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.stClass_In = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tvStudents_In = New System.Windows.Forms.TreeView()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Save = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Print = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Open = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_New = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbSave = New System.Windows.Forms.ToolStripButton()
        Me.tsbPrint = New System.Windows.Forms.ToolStripButton()
        Me.tsbOpen = New System.Windows.Forms.ToolStripButton()
        Me.tsbNew = New System.Windows.Forms.ToolStripButton()
        Me.tsbDelete = New System.Windows.Forms.ToolStripButton()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.dgvStudents_In, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 57)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(951, 382)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.rtbContactDetails)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.dtpReturnDateTime)
        Me.TabPage1.Controls.Add(Me.dtpLeaveDateTime_Time)
        Me.TabPage1.Controls.Add(Me.dtpLeaveDateTime_Date)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.txtReason)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.dgvStudents)
        Me.TabPage1.Controls.Add(Me.lblSelectedStudents)
        Me.TabPage1.Controls.Add(Me.tvStudents)
        Me.TabPage1.Location = New System.Drawing.Point(4, 29)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(943, 349)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Άδεια Εξόδου"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'rtbContactDetails
        '
        Me.rtbContactDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbContactDetails.Location = New System.Drawing.Point(426, 320)
        Me.rtbContactDetails.Name = "rtbContactDetails"
        Me.rtbContactDetails.ReadOnly = True
        Me.rtbContactDetails.Size = New System.Drawing.Size(511, 1)
        Me.rtbContactDetails.TabIndex = 47
        Me.rtbContactDetails.Text = ""
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(422, 297)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(168, 20)
        Me.Label4.TabIndex = 46
        Me.Label4.Text = "Στοιχεία Επικοινωνίας:"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(802, 236)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(135, 20)
        Me.Label3.TabIndex = 45
        Me.Label3.Text = "Ώρα Επιστροφής:"
        '
        'dtpReturnDateTime
        '
        Me.dtpReturnDateTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpReturnDateTime.CustomFormat = "HH:mm"
        Me.dtpReturnDateTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpReturnDateTime.Location = New System.Drawing.Point(806, 259)
        Me.dtpReturnDateTime.Name = "dtpReturnDateTime"
        Me.dtpReturnDateTime.ShowUpDown = True
        Me.dtpReturnDateTime.Size = New System.Drawing.Size(131, 26)
        Me.dtpReturnDateTime.TabIndex = 44
        '
        'dtpLeaveDateTime_Time
        '
        Me.dtpLeaveDateTime_Time.CustomFormat = "HH:mm"
        Me.dtpLeaveDateTime_Time.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpLeaveDateTime_Time.Location = New System.Drawing.Point(733, 259)
        Me.dtpLeaveDateTime_Time.Name = "dtpLeaveDateTime_Time"
        Me.dtpLeaveDateTime_Time.ShowUpDown = True
        Me.dtpLeaveDateTime_Time.Size = New System.Drawing.Size(74, 26)
        Me.dtpLeaveDateTime_Time.TabIndex = 43
        '
        'dtpLeaveDateTime_Date
        '
        Me.dtpLeaveDateTime_Date.Location = New System.Drawing.Point(418, 259)
        Me.dtpLeaveDateTime_Date.Name = "dtpLeaveDateTime_Date"
        Me.dtpLeaveDateTime_Date.Size = New System.Drawing.Size(309, 26)
        Me.dtpLeaveDateTime_Date.TabIndex = 42
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(418, 236)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(294, 20)
        Me.Label2.TabIndex = 41
        Me.Label2.Text = "Ημέρα - Ημερομηνία - Ώρα Αναχώρησης:"
        '
        'txtReason
        '
        Me.txtReason.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReason.Location = New System.Drawing.Point(418, 149)
        Me.txtReason.Multiline = True
        Me.txtReason.Name = "txtReason"
        Me.txtReason.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtReason.Size = New System.Drawing.Size(519, 84)
        Me.txtReason.TabIndex = 40
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(418, 126)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 20)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "Λόγος Αποχώρησης:"
        '
        'dgvStudents
        '
        Me.dgvStudents.AllowUserToAddRows = False
        Me.dgvStudents.AllowUserToDeleteRows = False
        Me.dgvStudents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvStudents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudents.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.AM, Me.LastName, Me.FirstName, Me.stClass})
        Me.dgvStudents.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStudents.Location = New System.Drawing.Point(418, 8)
        Me.dgvStudents.Name = "dgvStudents"
        Me.dgvStudents.RowHeadersVisible = False
        Me.dgvStudents.Size = New System.Drawing.Size(519, 115)
        Me.dgvStudents.TabIndex = 38
        '
        'ID
        '
        Me.ID.HeaderText = "ID"
        Me.ID.Name = "ID"
        Me.ID.ReadOnly = True
        Me.ID.Visible = False
        '
        'AM
        '
        Me.AM.HeaderText = "ΑΜ"
        Me.AM.Name = "AM"
        Me.AM.ReadOnly = True
        '
        'LastName
        '
        Me.LastName.HeaderText = "Επώνυμο"
        Me.LastName.Name = "LastName"
        Me.LastName.ReadOnly = True
        '
        'FirstName
        '
        Me.FirstName.HeaderText = "Όνομα"
        Me.FirstName.Name = "FirstName"
        Me.FirstName.ReadOnly = True
        '
        'stClass
        '
        Me.stClass.HeaderText = "Τμήμα"
        Me.stClass.Name = "stClass"
        Me.stClass.ReadOnly = True
        '
        'lblSelectedStudents
        '
        Me.lblSelectedStudents.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSelectedStudents.AutoSize = True
        Me.lblSelectedStudents.Location = New System.Drawing.Point(6, 326)
        Me.lblSelectedStudents.Name = "lblSelectedStudents"
        Me.lblSelectedStudents.Size = New System.Drawing.Size(252, 20)
        Me.lblSelectedStudents.TabIndex = 37
        Me.lblSelectedStudents.Text = "Δεν έχετε επιλέξει κανένα μαθητή"
        '
        'tvStudents
        '
        Me.tvStudents.AllowDrop = True
        Me.tvStudents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvStudents.CheckBoxes = True
        Me.tvStudents.Location = New System.Drawing.Point(7, 8)
        Me.tvStudents.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tvStudents.Name = "tvStudents"
        Me.tvStudents.Size = New System.Drawing.Size(404, 313)
        Me.tvStudents.TabIndex = 36
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.cbJustify_In)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.txtContacted)
        Me.TabPage2.Controls.Add(Me.rtbContactDetails_In)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.dtpLeaveDateTime_Time_In)
        Me.TabPage2.Controls.Add(Me.dtpLeaveDateTime_Date_In)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.txtReason_In)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.dgvStudents_In)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.tvStudents_In)
        Me.TabPage2.Location = New System.Drawing.Point(4, 29)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(943, 349)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Άδεια Εισόδου"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'cbJustify_In
        '
        Me.cbJustify_In.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbJustify_In.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbJustify_In.FormattingEnabled = True
        Me.cbJustify_In.Location = New System.Drawing.Point(750, 123)
        Me.cbJustify_In.Name = "cbJustify_In"
        Me.cbJustify_In.Size = New System.Drawing.Size(187, 28)
        Me.cbJustify_In.TabIndex = 63
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(618, 126)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(126, 20)
        Me.Label10.TabIndex = 62
        Me.Label10.Text = "Χαρακτηρισμός:"
        '
        'txtContacted
        '
        Me.txtContacted.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtContacted.Location = New System.Drawing.Point(813, 259)
        Me.txtContacted.Name = "txtContacted"
        Me.txtContacted.Size = New System.Drawing.Size(124, 26)
        Me.txtContacted.TabIndex = 61
        '
        'rtbContactDetails_In
        '
        Me.rtbContactDetails_In.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbContactDetails_In.Location = New System.Drawing.Point(426, 320)
        Me.rtbContactDetails_In.Name = "rtbContactDetails_In"
        Me.rtbContactDetails_In.ReadOnly = True
        Me.rtbContactDetails_In.Size = New System.Drawing.Size(511, 1)
        Me.rtbContactDetails_In.TabIndex = 59
        Me.rtbContactDetails_In.Text = ""
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(422, 297)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(168, 20)
        Me.Label5.TabIndex = 58
        Me.Label5.Text = "Στοιχεία Επικοινωνίας:"
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(809, 236)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(94, 20)
        Me.Label6.TabIndex = 57
        Me.Label6.Text = "Επικοινωνία:"
        '
        'dtpLeaveDateTime_Time_In
        '
        Me.dtpLeaveDateTime_Time_In.CustomFormat = "HH:mm"
        Me.dtpLeaveDateTime_Time_In.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpLeaveDateTime_Time_In.Location = New System.Drawing.Point(733, 259)
        Me.dtpLeaveDateTime_Time_In.Name = "dtpLeaveDateTime_Time_In"
        Me.dtpLeaveDateTime_Time_In.ShowUpDown = True
        Me.dtpLeaveDateTime_Time_In.Size = New System.Drawing.Size(74, 26)
        Me.dtpLeaveDateTime_Time_In.TabIndex = 55
        '
        'dtpLeaveDateTime_Date_In
        '
        Me.dtpLeaveDateTime_Date_In.Location = New System.Drawing.Point(418, 259)
        Me.dtpLeaveDateTime_Date_In.Name = "dtpLeaveDateTime_Date_In"
        Me.dtpLeaveDateTime_Date_In.Size = New System.Drawing.Size(309, 26)
        Me.dtpLeaveDateTime_Date_In.TabIndex = 54
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(418, 236)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(266, 20)
        Me.Label7.TabIndex = 53
        Me.Label7.Text = "Ημέρα - Ημερομηνία - Ώρα Εισόδου:"
        '
        'txtReason_In
        '
        Me.txtReason_In.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReason_In.Location = New System.Drawing.Point(418, 149)
        Me.txtReason_In.Multiline = True
        Me.txtReason_In.Name = "txtReason_In"
        Me.txtReason_In.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtReason_In.Size = New System.Drawing.Size(519, 84)
        Me.txtReason_In.TabIndex = 52
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(418, 126)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(170, 20)
        Me.Label8.TabIndex = 51
        Me.Label8.Text = "Λόγος Καθυστέρησης:"
        '
        'dgvStudents_In
        '
        Me.dgvStudents_In.AllowUserToAddRows = False
        Me.dgvStudents_In.AllowUserToDeleteRows = False
        Me.dgvStudents_In.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvStudents_In.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudents_In.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID_In, Me.AM_In, Me.LastName_In, Me.FirstName_In, Me.stClass_In})
        Me.dgvStudents_In.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStudents_In.Location = New System.Drawing.Point(418, 8)
        Me.dgvStudents_In.Name = "dgvStudents_In"
        Me.dgvStudents_In.RowHeadersVisible = False
        Me.dgvStudents_In.Size = New System.Drawing.Size(519, 115)
        Me.dgvStudents_In.TabIndex = 50
        '
        'ID_In
        '
        Me.ID_In.HeaderText = "ID"
        Me.ID_In.Name = "ID_In"
        Me.ID_In.ReadOnly = True
        Me.ID_In.Visible = False
        '
        'AM_In
        '
        Me.AM_In.HeaderText = "ΑΜ"
        Me.AM_In.Name = "AM_In"
        Me.AM_In.ReadOnly = True
        '
        'LastName_In
        '
        Me.LastName_In.HeaderText = "Επώνυμο"
        Me.LastName_In.Name = "LastName_In"
        Me.LastName_In.ReadOnly = True
        '
        'FirstName_In
        '
        Me.FirstName_In.HeaderText = "Όνομα"
        Me.FirstName_In.Name = "FirstName_In"
        Me.FirstName_In.ReadOnly = True
        '
        'stClass_In
        '
        Me.stClass_In.HeaderText = "Τμήμα"
        Me.stClass_In.Name = "stClass_In"
        Me.stClass_In.ReadOnly = True
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 326)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(252, 20)
        Me.Label9.TabIndex = 49
        Me.Label9.Text = "Δεν έχετε επιλέξει κανένα μαθητή"
        '
        'tvStudents_In
        '
        Me.tvStudents_In.AllowDrop = True
        Me.tvStudents_In.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvStudents_In.CheckBoxes = True
        Me.tvStudents_In.Location = New System.Drawing.Point(7, 8)
        Me.tvStudents_In.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tvStudents_In.Name = "tvStudents_In"
        Me.tvStudents_In.Size = New System.Drawing.Size(404, 313)
        Me.tvStudents_In.TabIndex = 48
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(997, 29)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile_Save, Me.mnuFile_Print, Me.mnuFile_Open, Me.mnuFile_New, Me.mnuFile_Delete})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(70, 25)
        Me.mnuFile.Text = "Αρχείο"
        '
        'mnuFile_Save
        '
        Me.mnuFile_Save.Name = "mnuFile_Save"
        Me.mnuFile_Save.Size = New System.Drawing.Size(169, 26)
        Me.mnuFile_Save.Text = "Αποθήκευση"
        '
        'mnuFile_Print
        '
        Me.mnuFile_Print.Name = "mnuFile_Print"
        Me.mnuFile_Print.Size = New System.Drawing.Size(169, 26)
        Me.mnuFile_Print.Text = "Εκτύπωση"
        '
        'mnuFile_Open
        '
        Me.mnuFile_Open.Name = "mnuFile_Open"
        Me.mnuFile_Open.Size = New System.Drawing.Size(169, 26)
        Me.mnuFile_Open.Text = "Άνοιγμα"
        '
        'mnuFile_New
        '
        Me.mnuFile_New.Name = "mnuFile_New"
        Me.mnuFile_New.Size = New System.Drawing.Size(169, 26)
        Me.mnuFile_New.Text = "Νέα Άδεια"
        '
        'mnuFile_Delete
        '
        Me.mnuFile_Delete.Name = "mnuFile_Delete"
        Me.mnuFile_Delete.Size = New System.Drawing.Size(169, 26)
        Me.mnuFile_Delete.Text = "Διαγραφή"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSave, Me.tsbPrint, Me.tsbOpen, Me.tsbNew, Me.tsbDelete})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 29)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(997, 25)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbSave
        '
        Me.tsbSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSave.Image = CType(resources.GetObject("tsbSave.Image"), System.Drawing.Image)
        Me.tsbSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSave.Name = "tsbSave"
        Me.tsbSave.Size = New System.Drawing.Size(23, 22)
        Me.tsbSave.Text = "Αποθήκευση"
        '
        'tsbPrint
        '
        Me.tsbPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbPrint.Image = CType(resources.GetObject("tsbPrint.Image"), System.Drawing.Image)
        Me.tsbPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPrint.Name = "tsbPrint"
        Me.tsbPrint.Size = New System.Drawing.Size(23, 22)
        Me.tsbPrint.Text = "Εκτύπωση"
        '
        'tsbOpen
        '
        Me.tsbOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOpen.Image = CType(resources.GetObject("tsbOpen.Image"), System.Drawing.Image)
        Me.tsbOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOpen.Name = "tsbOpen"
        Me.tsbOpen.Size = New System.Drawing.Size(23, 22)
        Me.tsbOpen.Text = "Άνοιγμα"
        '
        'tsbNew
        '
        Me.tsbNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNew.Image = CType(resources.GetObject("tsbNew.Image"), System.Drawing.Image)
        Me.tsbNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNew.Name = "tsbNew"
        Me.tsbNew.Size = New System.Drawing.Size(23, 22)
        Me.tsbNew.Text = "Νέα Άδεια"
        '
        'tsbDelete
        '
        Me.tsbDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDelete.Image = CType(resources.GetObject("tsbDelete.Image"), System.Drawing.Image)
        Me.tsbDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDelete.Name = "tsbDelete"
        Me.tsbDelete.Size = New System.Drawing.Size(23, 22)
        Me.tsbDelete.Text = "ToolStripButton1"
        '
        'FrmExcusePermit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(997, 451)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FrmExcusePermit"
        Me.Text = "Άδεια Εισόδου/Εξόδου"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.dgvStudents_In, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents tvStudents As TreeView
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents lblSelectedStudents As Label
    Friend WithEvents dgvStudents As DataGridView
End Class
