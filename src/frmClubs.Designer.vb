Partial Class frmClubs
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.lblSelectedClubName = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnNewClub = New System.Windows.Forms.Button()
        Me.btnEditClub = New System.Windows.Forms.Button()
        Me.cmbRooms = New System.Windows.Forms.ComboBox()
        Me.chkApproved = New System.Windows.Forms.CheckBox()
        Me.chkLocked = New System.Windows.Forms.CheckBox()
        Me.chkVisible = New System.Windows.Forms.CheckBox()
        Me.chkEnabled = New System.Windows.Forms.CheckBox()
        Me.txtMaxSt = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDescr = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdDeleteAll = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.dgvClubNames = New System.Windows.Forms.DataGridView()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.dgvStudentClubChoices = New System.Windows.Forms.DataGridView()
        Me.tvStudents = New System.Windows.Forms.TreeView()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.dgvTeachersClubChoices = New System.Windows.Forms.DataGridView()
        Me.cmsClubs = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmsTeacherClubs = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.msPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.msPrint_Clubs = New System.Windows.Forms.ToolStripMenuItem()
        Me.msPrint_Clubs_ClubDescription = New System.Windows.Forms.ToolStripMenuItem()
        Me.msPrint_Clubs_ClubCountTeachers = New System.Windows.Forms.ToolStripMenuItem()
        Me.msPrint_Clubs_All = New System.Windows.Forms.ToolStripMenuItem()
        Me.msPrint_Students = New System.Windows.Forms.ToolStripMenuItem()
        Me.msPrint_Students_Clubs = New System.Windows.Forms.ToolStripMenuItem()
        Me.msPrint_Students_Clubs_Presence = New System.Windows.Forms.ToolStripMenuItem()
        Me.msPrint_Students_Clubs_Presence_All = New System.Windows.Forms.ToolStripMenuItem()
        Me.msPrint_Students_Clubs_Telephones = New System.Windows.Forms.ToolStripMenuItem()
        Me.msPrint_Students_Clubs_Telephones_All = New System.Windows.Forms.ToolStripMenuItem()
        Me.msPrint_Students_Class = New System.Windows.Forms.ToolStripMenuItem()
        Me.msPrint_Students_Class_ChoseClub = New System.Windows.Forms.ToolStripMenuItem()
        Me.msPrint_Students_Class_ChoseClub_All = New System.Windows.Forms.ToolStripMenuItem()
        Me.msPrint_Students_Class_ChoseClub2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.msPrint_Students_Class_ChoseClub2_All = New System.Windows.Forms.ToolStripMenuItem()
        Me.msSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.msPrint_ClubSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.dgvClubNames, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.dgvStudentClubChoices, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        CType(Me.dgvTeachersClubChoices, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Location = New System.Drawing.Point(12, 27)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(794, 437)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TabControl2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 29)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(786, 404)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Διαχείριση Ομίλων"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabControl2
        '
        Me.TabControl2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl2.Controls.Add(Me.TabPage3)
        Me.TabControl2.Controls.Add(Me.TabPage4)
        Me.TabControl2.Controls.Add(Me.TabPage5)
        Me.TabControl2.Location = New System.Drawing.Point(6, 6)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(774, 392)
        Me.TabControl2.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.lblSelectedClubName)
        Me.TabPage3.Controls.Add(Me.Label3)
        Me.TabPage3.Controls.Add(Me.btnNewClub)
        Me.TabPage3.Controls.Add(Me.btnEditClub)
        Me.TabPage3.Controls.Add(Me.cmbRooms)
        Me.TabPage3.Controls.Add(Me.chkApproved)
        Me.TabPage3.Controls.Add(Me.chkLocked)
        Me.TabPage3.Controls.Add(Me.chkVisible)
        Me.TabPage3.Controls.Add(Me.chkEnabled)
        Me.TabPage3.Controls.Add(Me.txtMaxSt)
        Me.TabPage3.Controls.Add(Me.Label2)
        Me.TabPage3.Controls.Add(Me.txtDescr)
        Me.TabPage3.Controls.Add(Me.Label1)
        Me.TabPage3.Controls.Add(Me.cmdDeleteAll)
        Me.TabPage3.Controls.Add(Me.cmdDelete)
        Me.TabPage3.Controls.Add(Me.dgvClubNames)
        Me.TabPage3.Location = New System.Drawing.Point(4, 29)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(766, 359)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "Όμιλοι"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'lblSelectedClubName
        '
        Me.lblSelectedClubName.AutoSize = True
        Me.lblSelectedClubName.Location = New System.Drawing.Point(430, 6)
        Me.lblSelectedClubName.Name = "lblSelectedClubName"
        Me.lblSelectedClubName.Size = New System.Drawing.Size(57, 20)
        Me.lblSelectedClubName.TabIndex = 16
        Me.lblSelectedClubName.Text = "Label4"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(358, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 20)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Όμιλος:"
        '
        'btnNewClub
        '
        Me.btnNewClub.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNewClub.Location = New System.Drawing.Point(239, 321)
        Me.btnNewClub.Name = "btnNewClub"
        Me.btnNewClub.Size = New System.Drawing.Size(113, 27)
        Me.btnNewClub.TabIndex = 14
        Me.btnNewClub.Text = "Δημιουργία"
        Me.btnNewClub.UseVisualStyleBackColor = True
        '
        'btnEditClub
        '
        Me.btnEditClub.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEditClub.Location = New System.Drawing.Point(101, 321)
        Me.btnEditClub.Name = "btnEditClub"
        Me.btnEditClub.Size = New System.Drawing.Size(132, 27)
        Me.btnEditClub.TabIndex = 13
        Me.btnEditClub.Text = "Επεξεργασία"
        Me.btnEditClub.UseVisualStyleBackColor = True
        '
        'cmbRooms
        '
        Me.cmbRooms.FormattingEnabled = True
        Me.cmbRooms.Location = New System.Drawing.Point(590, 265)
        Me.cmbRooms.Name = "cmbRooms"
        Me.cmbRooms.Size = New System.Drawing.Size(121, 28)
        Me.cmbRooms.TabIndex = 12
        '
        'chkApproved
        '
        Me.chkApproved.AutoSize = True
        Me.chkApproved.Location = New System.Drawing.Point(483, 267)
        Me.chkApproved.Name = "chkApproved"
        Me.chkApproved.Size = New System.Drawing.Size(101, 24)
        Me.chkApproved.TabIndex = 11
        Me.chkApproved.Text = "Εγκρίθηκε"
        Me.chkApproved.UseVisualStyleBackColor = True
        '
        'chkLocked
        '
        Me.chkLocked.AutoSize = True
        Me.chkLocked.Location = New System.Drawing.Point(358, 267)
        Me.chkLocked.Name = "chkLocked"
        Me.chkLocked.Size = New System.Drawing.Size(119, 24)
        Me.chkLocked.TabIndex = 10
        Me.chkLocked.Text = "Κλειδωμένος"
        Me.chkLocked.UseVisualStyleBackColor = True
        '
        'chkVisible
        '
        Me.chkVisible.AutoSize = True
        Me.chkVisible.Location = New System.Drawing.Point(452, 237)
        Me.chkVisible.Name = "chkVisible"
        Me.chkVisible.Size = New System.Drawing.Size(239, 24)
        Me.chkVisible.TabIndex = 9
        Me.chkVisible.Text = "Να εμφανίζεται στις επιλογές"
        Me.chkVisible.UseVisualStyleBackColor = True
        '
        'chkEnabled
        '
        Me.chkEnabled.AutoSize = True
        Me.chkEnabled.Location = New System.Drawing.Point(358, 237)
        Me.chkEnabled.Name = "chkEnabled"
        Me.chkEnabled.Size = New System.Drawing.Size(88, 24)
        Me.chkEnabled.TabIndex = 8
        Me.chkEnabled.Text = "Ενεργός"
        Me.chkEnabled.UseVisualStyleBackColor = True
        '
        'txtMaxSt
        '
        Me.txtMaxSt.Location = New System.Drawing.Point(574, 210)
        Me.txtMaxSt.Name = "txtMaxSt"
        Me.txtMaxSt.Size = New System.Drawing.Size(52, 26)
        Me.txtMaxSt.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(354, 213)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(214, 20)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Μέγιστος Αριθμός Μαθητών:"
        '
        'txtDescr
        '
        Me.txtDescr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescr.Location = New System.Drawing.Point(358, 66)
        Me.txtDescr.Multiline = True
        Me.txtDescr.Name = "txtDescr"
        Me.txtDescr.Size = New System.Drawing.Size(398, 138)
        Me.txtDescr.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(354, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 20)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Περιγραφή:"
        '
        'cmdDeleteAll
        '
        Me.cmdDeleteAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteAll.Location = New System.Drawing.Point(6, 340)
        Me.cmdDeleteAll.Name = "cmdDeleteAll"
        Me.cmdDeleteAll.Size = New System.Drawing.Size(130, 27)
        Me.cmdDeleteAll.TabIndex = 3
        Me.cmdDeleteAll.Text = "Διαγραφή Όλων"
        Me.cmdDeleteAll.UseVisualStyleBackColor = True
        Me.cmdDeleteAll.Visible = False
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Location = New System.Drawing.Point(6, 321)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(89, 27)
        Me.cmdDelete.TabIndex = 2
        Me.cmdDelete.Text = "Διαγραφή"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'dgvClubNames
        '
        Me.dgvClubNames.AllowUserToAddRows = False
        Me.dgvClubNames.AllowUserToDeleteRows = False
        Me.dgvClubNames.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvClubNames.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvClubNames.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvClubNames.Location = New System.Drawing.Point(6, 6)
        Me.dgvClubNames.Name = "dgvClubNames"
        Me.dgvClubNames.ReadOnly = True
        Me.dgvClubNames.RowHeadersVisible = False
        Me.dgvClubNames.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvClubNames.Size = New System.Drawing.Size(346, 309)
        Me.dgvClubNames.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.Location = New System.Drawing.Point(4, 29)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(766, 359)
        Me.TabPage4.TabIndex = 1
        Me.TabPage4.Text = "Όλες οι Εισηγήσεις"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Location = New System.Drawing.Point(4, 29)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(766, 359)
        Me.TabPage5.TabIndex = 2
        Me.TabPage5.Text = "Οι Εισηγήσεις μου"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.dgvStudentClubChoices)
        Me.TabPage2.Controls.Add(Me.tvStudents)
        Me.TabPage2.Location = New System.Drawing.Point(4, 29)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(786, 404)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Μαθητές - Επιλογές"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'dgvStudentClubChoices
        '
        Me.dgvStudentClubChoices.AllowUserToAddRows = False
        Me.dgvStudentClubChoices.AllowUserToDeleteRows = False
        Me.dgvStudentClubChoices.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvStudentClubChoices.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudentClubChoices.Location = New System.Drawing.Point(282, 8)
        Me.dgvStudentClubChoices.Name = "dgvStudentClubChoices"
        Me.dgvStudentClubChoices.Size = New System.Drawing.Size(498, 227)
        Me.dgvStudentClubChoices.TabIndex = 38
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
        Me.tvStudents.Size = New System.Drawing.Size(268, 227)
        Me.tvStudents.TabIndex = 37
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.dgvTeachersClubChoices)
        Me.TabPage6.Location = New System.Drawing.Point(4, 29)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(786, 404)
        Me.TabPage6.TabIndex = 2
        Me.TabPage6.Text = "Καθηγητές - Όμιλοι"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'dgvTeachersClubChoices
        '
        Me.dgvTeachersClubChoices.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvTeachersClubChoices.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTeachersClubChoices.Location = New System.Drawing.Point(8, 8)
        Me.dgvTeachersClubChoices.Name = "dgvTeachersClubChoices"
        Me.dgvTeachersClubChoices.Size = New System.Drawing.Size(767, 241)
        Me.dgvTeachersClubChoices.TabIndex = 0
        '
        'cmsClubs
        '
        Me.cmsClubs.Name = "cmsClubs"
        Me.cmsClubs.Size = New System.Drawing.Size(61, 4)
        '
        'cmsTeacherClubs
        '
        Me.cmsTeacherClubs.Name = "cmsTeacherClubs"
        Me.cmsTeacherClubs.Size = New System.Drawing.Size(61, 4)
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msPrint, Me.msSettings})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(818, 24)
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'msPrint
        '
        Me.msPrint.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msPrint_Clubs, Me.msPrint_Students})
        Me.msPrint.Name = "msPrint"
        Me.msPrint.Size = New System.Drawing.Size(77, 20)
        Me.msPrint.Text = "Εκτύπωση"
        '
        'msPrint_Clubs
        '
        Me.msPrint_Clubs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msPrint_Clubs_ClubDescription, Me.msPrint_Clubs_ClubCountTeachers, Me.msPrint_Clubs_All})
        Me.msPrint_Clubs.Name = "msPrint_Clubs"
        Me.msPrint_Clubs.Size = New System.Drawing.Size(191, 22)
        Me.msPrint_Clubs.Text = "Όμιλοι"
        '
        'msPrint_Clubs_ClubDescription
        '
        Me.msPrint_Clubs_ClubDescription.Name = "msPrint_Clubs_ClubDescription"
        Me.msPrint_Clubs_ClubDescription.Size = New System.Drawing.Size(362, 22)
        Me.msPrint_Clubs_ClubDescription.Text = "Όμιλος - Περιγραφή"
        '
        'msPrint_Clubs_ClubCountTeachers
        '
        Me.msPrint_Clubs_ClubCountTeachers.Name = "msPrint_Clubs_ClubCountTeachers"
        Me.msPrint_Clubs_ClubCountTeachers.Size = New System.Drawing.Size(362, 22)
        Me.msPrint_Clubs_ClubCountTeachers.Text = "Όμιλος - Πλήθος - Αίθουσα - Υπεύθυνοι"
        '
        'msPrint_Clubs_All
        '
        Me.msPrint_Clubs_All.Name = "msPrint_Clubs_All"
        Me.msPrint_Clubs_All.Size = New System.Drawing.Size(362, 22)
        Me.msPrint_Clubs_All.Text = "Όμιλος - Περιγραφή - Πλήθος - Αίθουσα - Υπεύθυνοι"
        '
        'msPrint_Students
        '
        Me.msPrint_Students.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msPrint_Students_Clubs, Me.msPrint_Students_Class})
        Me.msPrint_Students.Name = "msPrint_Students"
        Me.msPrint_Students.Size = New System.Drawing.Size(191, 22)
        Me.msPrint_Students.Text = "Κατάλογος Μαθητών"
        '
        'msPrint_Students_Clubs
        '
        Me.msPrint_Students_Clubs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msPrint_Students_Clubs_Presence, Me.msPrint_Students_Clubs_Telephones})
        Me.msPrint_Students_Clubs.Name = "msPrint_Students_Clubs"
        Me.msPrint_Students_Clubs.Size = New System.Drawing.Size(180, 22)
        Me.msPrint_Students_Clubs.Text = "Ομίλου"
        '
        'msPrint_Students_Clubs_Presence
        '
        Me.msPrint_Students_Clubs_Presence.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msPrint_Students_Clubs_Presence_All})
        Me.msPrint_Students_Clubs_Presence.Name = "msPrint_Students_Clubs_Presence"
        Me.msPrint_Students_Clubs_Presence.Size = New System.Drawing.Size(180, 22)
        Me.msPrint_Students_Clubs_Presence.Text = "Για παρουσίες"
        '
        'msPrint_Students_Clubs_Presence_All
        '
        Me.msPrint_Students_Clubs_Presence_All.Name = "msPrint_Students_Clubs_Presence_All"
        Me.msPrint_Students_Clubs_Presence_All.Size = New System.Drawing.Size(100, 22)
        Me.msPrint_Students_Clubs_Presence_All.Text = "Όλοι"
        '
        'msPrint_Students_Clubs_Telephones
        '
        Me.msPrint_Students_Clubs_Telephones.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msPrint_Students_Clubs_Telephones_All})
        Me.msPrint_Students_Clubs_Telephones.Name = "msPrint_Students_Clubs_Telephones"
        Me.msPrint_Students_Clubs_Telephones.Size = New System.Drawing.Size(180, 22)
        Me.msPrint_Students_Clubs_Telephones.Text = "Με τηλέφωνα"
        '
        'msPrint_Students_Clubs_Telephones_All
        '
        Me.msPrint_Students_Clubs_Telephones_All.Name = "msPrint_Students_Clubs_Telephones_All"
        Me.msPrint_Students_Clubs_Telephones_All.Size = New System.Drawing.Size(100, 22)
        Me.msPrint_Students_Clubs_Telephones_All.Text = "Όλοι"
        '
        'msPrint_Students_Class
        '
        Me.msPrint_Students_Class.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msPrint_Students_Class_ChoseClub, Me.msPrint_Students_Class_ChoseClub2})
        Me.msPrint_Students_Class.Name = "msPrint_Students_Class"
        Me.msPrint_Students_Class.Size = New System.Drawing.Size(180, 22)
        Me.msPrint_Students_Class.Text = "Τμήματος"
        '
        'msPrint_Students_Class_ChoseClub
        '
        Me.msPrint_Students_Class_ChoseClub.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msPrint_Students_Class_ChoseClub_All})
        Me.msPrint_Students_Class_ChoseClub.Name = "msPrint_Students_Class_ChoseClub"
        Me.msPrint_Students_Class_ChoseClub.Size = New System.Drawing.Size(403, 22)
        Me.msPrint_Students_Class_ChoseClub.Text = "Για επιλογή - Έλεγχο Ομίλου (Μόνο Μαθητές)"
        '
        'msPrint_Students_Class_ChoseClub_All
        '
        Me.msPrint_Students_Class_ChoseClub_All.Name = "msPrint_Students_Class_ChoseClub_All"
        Me.msPrint_Students_Class_ChoseClub_All.Size = New System.Drawing.Size(180, 22)
        Me.msPrint_Students_Class_ChoseClub_All.Text = "Όλα"
        '
        'msPrint_Students_Class_ChoseClub2
        '
        Me.msPrint_Students_Class_ChoseClub2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msPrint_Students_Class_ChoseClub2_All})
        Me.msPrint_Students_Class_ChoseClub2.Name = "msPrint_Students_Class_ChoseClub2"
        Me.msPrint_Students_Class_ChoseClub2.Size = New System.Drawing.Size(403, 22)
        Me.msPrint_Students_Class_ChoseClub2.Text = "Για επιλογή - Έλεγχο Ομίλου (Μαθητές + Κατάλογος Ομίλων)"
        '
        'msPrint_Students_Class_ChoseClub2_All
        '
        Me.msPrint_Students_Class_ChoseClub2_All.Name = "msPrint_Students_Class_ChoseClub2_All"
        Me.msPrint_Students_Class_ChoseClub2_All.Size = New System.Drawing.Size(180, 22)
        Me.msPrint_Students_Class_ChoseClub2_All.Text = "Όλα"
        '
        'msSettings
        '
        Me.msSettings.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msPrint_ClubSettings})
        Me.msSettings.Name = "msSettings"
        Me.msSettings.Size = New System.Drawing.Size(71, 20)
        Me.msSettings.Text = "Ρυθμίσεις"
        '
        'msPrint_ClubSettings
        '
        Me.msPrint_ClubSettings.Name = "msPrint_ClubSettings"
        Me.msPrint_ClubSettings.Size = New System.Drawing.Size(171, 22)
        Me.msPrint_ClubSettings.Text = "Ρυθμίσεις Ομίλων"
        '
        'frmClubs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(818, 487)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmClubs"
        Me.Text = "Όμιλοι"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.dgvClubNames, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.dgvStudentClubChoices, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        CType(Me.dgvTeachersClubChoices, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents dgvClubNames As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents cmdDeleteAll As Button
End Class
