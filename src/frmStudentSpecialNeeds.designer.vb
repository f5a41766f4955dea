Partial Class frmStudentSpecialNeeds
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.dgvSpecialNeedsStudents = New System.Windows.Forms.DataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lblPrintingMessage = New System.Windows.Forms.Label()
        Me.pbSelectedTeachersToPrint = New System.Windows.Forms.ProgressBar()
        Me.pbSelectedStudentsToPrint = New System.Windows.Forms.ProgressBar()
        Me.lblTeacherName = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dgvSpecialNeedsStudents_perTeacher = New System.Windows.Forms.DataGridView()
        Me.dgvTeachers = New System.Windows.Forms.DataGridView()
        Me.tpOmadiki = New System.Windows.Forms.TabPage()
        Me.dgvOmadiki = New System.Windows.Forms.DataGridView()
        Me.tpAtomiki = New System.Windows.Forms.TabPage()
        Me.dgvAtomiki = New System.Windows.Forms.DataGridView()
        Me.tpAkohs = New System.Windows.Forms.TabPage()
        Me.dgvAkohs = New System.Windows.Forms.DataGridView()
        Me.tpOrasis = New System.Windows.Forms.TabPage()
        Me.dgvOrasis = New System.Windows.Forms.DataGridView()
        Me.tpMetagrafeis = New System.Windows.Forms.TabPage()
        Me.dgvMetagrafeis = New System.Windows.Forms.DataGridView()
        Me.tpMonoApallagesDieykplinseis = New System.Windows.Forms.TabPage()
        Me.dgvMonoApallagesDiefkolinseis = New System.Windows.Forms.DataGridView()
        Me.tpKatoikon = New System.Windows.Forms.TabPage()
        Me.dgvKatoikon = New System.Windows.Forms.DataGridView()
        Me.tpMyStudents = New System.Windows.Forms.TabPage()
        Me.lblMyClassesCount = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblMyStudentsTotal = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.dgvMyStudents = New System.Windows.Forms.DataGridView()
        Me.lblMyStudentsTeacherName = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrint_All = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrint_Axiologisi_stirixis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrint_AxiologisiMathiti_Mh_Exetazomena = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings_GeneralSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddHomeTeachers = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.tpOtherCategory = New System.Windows.Forms.TabPage()
        Me.dgvOtherCategory = New System.Windows.Forms.DataGridView()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.dgvSpecialNeedsStudents, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.dgvSpecialNeedsStudents_perTeacher, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvTeachers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpOmadiki.SuspendLayout()
        CType(Me.dgvOmadiki, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpAtomiki.SuspendLayout()
        CType(Me.dgvAtomiki, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpAkohs.SuspendLayout()
        CType(Me.dgvAkohs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpOrasis.SuspendLayout()
        CType(Me.dgvOrasis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpMetagrafeis.SuspendLayout()
        CType(Me.dgvMetagrafeis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpMonoApallagesDieykplinseis.SuspendLayout()
        CType(Me.dgvMonoApallagesDiefkolinseis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpKatoikon.SuspendLayout()
        CType(Me.dgvKatoikon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpMyStudents.SuspendLayout()
        CType(Me.dgvMyStudents, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.tpOtherCategory.SuspendLayout()
        CType(Me.dgvOtherCategory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.tpOmadiki)
        Me.TabControl1.Controls.Add(Me.tpAtomiki)
        Me.TabControl1.Controls.Add(Me.tpAkohs)
        Me.TabControl1.Controls.Add(Me.tpOrasis)
        Me.TabControl1.Controls.Add(Me.tpMetagrafeis)
        Me.TabControl1.Controls.Add(Me.tpMonoApallagesDieykplinseis)
        Me.TabControl1.Controls.Add(Me.tpKatoikon)
        Me.TabControl1.Controls.Add(Me.tpOtherCategory)
        Me.TabControl1.Controls.Add(Me.tpMyStudents)
        Me.TabControl1.Location = New System.Drawing.Point(12, 27)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1130, 484)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.dgvSpecialNeedsStudents)
        Me.TabPage1.Location = New System.Drawing.Point(4, 29)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1122, 451)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Μαθητές Ειδικής Αγωγής"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'dgvSpecialNeedsStudents
        '
        Me.dgvSpecialNeedsStudents.AllowUserToAddRows = False
        Me.dgvSpecialNeedsStudents.AllowUserToDeleteRows = False
        Me.dgvSpecialNeedsStudents.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSpecialNeedsStudents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSpecialNeedsStudents.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvSpecialNeedsStudents.Location = New System.Drawing.Point(6, 6)
        Me.dgvSpecialNeedsStudents.Name = "dgvSpecialNeedsStudents"
        Me.dgvSpecialNeedsStudents.Size = New System.Drawing.Size(1110, 439)
        Me.dgvSpecialNeedsStudents.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lblPrintingMessage)
        Me.TabPage2.Controls.Add(Me.pbSelectedTeachersToPrint)
        Me.TabPage2.Controls.Add(Me.pbSelectedStudentsToPrint)
        Me.TabPage2.Controls.Add(Me.lblTeacherName)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.dgvSpecialNeedsStudents_perTeacher)
        Me.TabPage2.Controls.Add(Me.dgvTeachers)
        Me.TabPage2.Location = New System.Drawing.Point(4, 29)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(1122, 451)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Ανά Καθηγητή"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lblPrintingMessage
        '
        Me.lblPrintingMessage.AutoSize = True
        Me.lblPrintingMessage.Location = New System.Drawing.Point(301, 26)
        Me.lblPrintingMessage.Name = "lblPrintingMessage"
        Me.lblPrintingMessage.Size = New System.Drawing.Size(57, 20)
        Me.lblPrintingMessage.TabIndex = 5
        Me.lblPrintingMessage.Text = "Label3"
        Me.lblPrintingMessage.Visible = False
        '
        'pbSelectedTeachersToPrint
        '
        Me.pbSelectedTeachersToPrint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbSelectedTeachersToPrint.Location = New System.Drawing.Point(301, 49)
        Me.pbSelectedTeachersToPrint.Name = "pbSelectedTeachersToPrint"
        Me.pbSelectedTeachersToPrint.Size = New System.Drawing.Size(809, 10)
        Me.pbSelectedTeachersToPrint.TabIndex = 4
        Me.pbSelectedTeachersToPrint.Visible = False
        '
        'pbSelectedStudentsToPrint
        '
        Me.pbSelectedStudentsToPrint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbSelectedStudentsToPrint.Location = New System.Drawing.Point(301, 65)
        Me.pbSelectedStudentsToPrint.Name = "pbSelectedStudentsToPrint"
        Me.pbSelectedStudentsToPrint.Size = New System.Drawing.Size(809, 10)
        Me.pbSelectedStudentsToPrint.TabIndex = 4
        Me.pbSelectedStudentsToPrint.Visible = False
        '
        'lblTeacherName
        '
        Me.lblTeacherName.AutoSize = True
        Me.lblTeacherName.Location = New System.Drawing.Point(435, 6)
        Me.lblTeacherName.Name = "lblTeacherName"
        Me.lblTeacherName.Size = New System.Drawing.Size(0, 20)
        Me.lblTeacherName.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(301, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Καθηγητής/τρια:"
        '
        'dgvSpecialNeedsStudents_perTeacher
        '
        Me.dgvSpecialNeedsStudents_perTeacher.AllowUserToAddRows = False
        Me.dgvSpecialNeedsStudents_perTeacher.AllowUserToDeleteRows = False
        Me.dgvSpecialNeedsStudents_perTeacher.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSpecialNeedsStudents_perTeacher.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSpecialNeedsStudents_perTeacher.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvSpecialNeedsStudents_perTeacher.Location = New System.Drawing.Point(301, 81)
        Me.dgvSpecialNeedsStudents_perTeacher.Name = "dgvSpecialNeedsStudents_perTeacher"
        Me.dgvSpecialNeedsStudents_perTeacher.Size = New System.Drawing.Size(815, 364)
        Me.dgvSpecialNeedsStudents_perTeacher.TabIndex = 1
        '
        'dgvTeachers
        '
        Me.dgvTeachers.AllowUserToAddRows = False
        Me.dgvTeachers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvTeachers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTeachers.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvTeachers.Location = New System.Drawing.Point(6, 6)
        Me.dgvTeachers.Name = "dgvTeachers"
        Me.dgvTeachers.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvTeachers.Size = New System.Drawing.Size(289, 439)
        Me.dgvTeachers.TabIndex = 0
        '
        'tpOmadiki
        '
        Me.tpOmadiki.Controls.Add(Me.dgvOmadiki)
        Me.tpOmadiki.Location = New System.Drawing.Point(4, 29)
        Me.tpOmadiki.Name = "tpOmadiki"
        Me.tpOmadiki.Size = New System.Drawing.Size(1122, 451)
        Me.tpOmadiki.TabIndex = 2
        Me.tpOmadiki.Text = "Ομαδική"
        Me.tpOmadiki.UseVisualStyleBackColor = True
        '
        'dgvOmadiki
        '
        Me.dgvOmadiki.AllowUserToAddRows = False
        Me.dgvOmadiki.AllowUserToDeleteRows = False
        Me.dgvOmadiki.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvOmadiki.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvOmadiki.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvOmadiki.Location = New System.Drawing.Point(6, 6)
        Me.dgvOmadiki.Name = "dgvOmadiki"
        Me.dgvOmadiki.Size = New System.Drawing.Size(1110, 439)
        Me.dgvOmadiki.TabIndex = 1
        '
        'tpAtomiki
        '
        Me.tpAtomiki.Controls.Add(Me.dgvAtomiki)
        Me.tpAtomiki.Location = New System.Drawing.Point(4, 29)
        Me.tpAtomiki.Name = "tpAtomiki"
        Me.tpAtomiki.Size = New System.Drawing.Size(1122, 451)
        Me.tpAtomiki.TabIndex = 3
        Me.tpAtomiki.Text = "Ατομική"
        Me.tpAtomiki.UseVisualStyleBackColor = True
        '
        'dgvAtomiki
        '
        Me.dgvAtomiki.AllowUserToAddRows = False
        Me.dgvAtomiki.AllowUserToDeleteRows = False
        Me.dgvAtomiki.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvAtomiki.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAtomiki.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvAtomiki.Location = New System.Drawing.Point(6, 6)
        Me.dgvAtomiki.Name = "dgvAtomiki"
        Me.dgvAtomiki.Size = New System.Drawing.Size(1110, 439)
        Me.dgvAtomiki.TabIndex = 1
        '
        'tpAkohs
        '
        Me.tpAkohs.Controls.Add(Me.dgvAkohs)
        Me.tpAkohs.Location = New System.Drawing.Point(4, 29)
        Me.tpAkohs.Name = "tpAkohs"
        Me.tpAkohs.Size = New System.Drawing.Size(1122, 451)
        Me.tpAkohs.TabIndex = 4
        Me.tpAkohs.Text = "Ακοής"
        Me.tpAkohs.UseVisualStyleBackColor = True
        '
        'dgvAkohs
        '
        Me.dgvAkohs.AllowUserToAddRows = False
        Me.dgvAkohs.AllowUserToDeleteRows = False
        Me.dgvAkohs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvAkohs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAkohs.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvAkohs.Location = New System.Drawing.Point(6, 6)
        Me.dgvAkohs.Name = "dgvAkohs"
        Me.dgvAkohs.Size = New System.Drawing.Size(1110, 439)
        Me.dgvAkohs.TabIndex = 1
        '
        'tpOrasis
        '
        Me.tpOrasis.Controls.Add(Me.dgvOrasis)
        Me.tpOrasis.Location = New System.Drawing.Point(4, 29)
        Me.tpOrasis.Name = "tpOrasis"
        Me.tpOrasis.Size = New System.Drawing.Size(1122, 451)
        Me.tpOrasis.TabIndex = 5
        Me.tpOrasis.Text = "Όρασης"
        Me.tpOrasis.UseVisualStyleBackColor = True
        '
        'dgvOrasis
        '
        Me.dgvOrasis.AllowUserToAddRows = False
        Me.dgvOrasis.AllowUserToDeleteRows = False
        Me.dgvOrasis.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvOrasis.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvOrasis.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvOrasis.Location = New System.Drawing.Point(6, 6)
        Me.dgvOrasis.Name = "dgvOrasis"
        Me.dgvOrasis.Size = New System.Drawing.Size(1110, 439)
        Me.dgvOrasis.TabIndex = 1
        '
        'tpMetagrafeis
        '
        Me.tpMetagrafeis.Controls.Add(Me.dgvMetagrafeis)
        Me.tpMetagrafeis.Location = New System.Drawing.Point(4, 29)
        Me.tpMetagrafeis.Name = "tpMetagrafeis"
        Me.tpMetagrafeis.Size = New System.Drawing.Size(1122, 451)
        Me.tpMetagrafeis.TabIndex = 6
        Me.tpMetagrafeis.Text = "Μεταγραφείς"
        Me.tpMetagrafeis.UseVisualStyleBackColor = True
        '
        'dgvMetagrafeis
        '
        Me.dgvMetagrafeis.AllowUserToAddRows = False
        Me.dgvMetagrafeis.AllowUserToDeleteRows = False
        Me.dgvMetagrafeis.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvMetagrafeis.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMetagrafeis.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvMetagrafeis.Location = New System.Drawing.Point(6, 6)
        Me.dgvMetagrafeis.Name = "dgvMetagrafeis"
        Me.dgvMetagrafeis.Size = New System.Drawing.Size(1110, 439)
        Me.dgvMetagrafeis.TabIndex = 1
        '
        'tpMonoApallagesDieykplinseis
        '
        Me.tpMonoApallagesDieykplinseis.Controls.Add(Me.dgvMonoApallagesDiefkolinseis)
        Me.tpMonoApallagesDieykplinseis.Location = New System.Drawing.Point(4, 29)
        Me.tpMonoApallagesDieykplinseis.Name = "tpMonoApallagesDieykplinseis"
        Me.tpMonoApallagesDieykplinseis.Size = New System.Drawing.Size(1122, 451)
        Me.tpMonoApallagesDieykplinseis.TabIndex = 7
        Me.tpMonoApallagesDieykplinseis.Text = "Μόνο Απαλλαγές - Διευκολύνσεις"
        Me.tpMonoApallagesDieykplinseis.UseVisualStyleBackColor = True
        '
        'dgvMonoApallagesDiefkolinseis
        '
        Me.dgvMonoApallagesDiefkolinseis.AllowUserToAddRows = False
        Me.dgvMonoApallagesDiefkolinseis.AllowUserToDeleteRows = False
        Me.dgvMonoApallagesDiefkolinseis.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvMonoApallagesDiefkolinseis.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMonoApallagesDiefkolinseis.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvMonoApallagesDiefkolinseis.Location = New System.Drawing.Point(6, 6)
        Me.dgvMonoApallagesDiefkolinseis.Name = "dgvMonoApallagesDiefkolinseis"
        Me.dgvMonoApallagesDiefkolinseis.Size = New System.Drawing.Size(1110, 439)
        Me.dgvMonoApallagesDiefkolinseis.TabIndex = 1
        '
        'tpKatoikon
        '
        Me.tpKatoikon.Controls.Add(Me.dgvKatoikon)
        Me.tpKatoikon.Location = New System.Drawing.Point(4, 29)
        Me.tpKatoikon.Name = "tpKatoikon"
        Me.tpKatoikon.Size = New System.Drawing.Size(1122, 451)
        Me.tpKatoikon.TabIndex = 8
        Me.tpKatoikon.Text = "Κατ' Οίκον"
        Me.tpKatoikon.UseVisualStyleBackColor = True
        '
        'dgvKatoikon
        '
        Me.dgvKatoikon.AllowUserToAddRows = False
        Me.dgvKatoikon.AllowUserToDeleteRows = False
        Me.dgvKatoikon.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvKatoikon.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvKatoikon.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvKatoikon.Location = New System.Drawing.Point(6, 6)
        Me.dgvKatoikon.Name = "dgvKatoikon"
        Me.dgvKatoikon.Size = New System.Drawing.Size(1110, 439)
        Me.dgvKatoikon.TabIndex = 1
        '
        'tpMyStudents
        '
        Me.tpMyStudents.Controls.Add(Me.lblMyClassesCount)
        Me.tpMyStudents.Controls.Add(Me.Label5)
        Me.tpMyStudents.Controls.Add(Me.lblMyStudentsTotal)
        Me.tpMyStudents.Controls.Add(Me.Label4)
        Me.tpMyStudents.Controls.Add(Me.dgvMyStudents)
        Me.tpMyStudents.Controls.Add(Me.lblMyStudentsTeacherName)
        Me.tpMyStudents.Controls.Add(Me.Label3)
        Me.tpMyStudents.Location = New System.Drawing.Point(4, 29)
        Me.tpMyStudents.Name = "tpMyStudents"
        Me.tpMyStudents.Size = New System.Drawing.Size(1122, 451)
        Me.tpMyStudents.TabIndex = 9
        Me.tpMyStudents.Text = "Οι μαθητές μου"
        Me.tpMyStudents.UseVisualStyleBackColor = True
        '
        'lblMyClassesCount
        '
        Me.lblMyClassesCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblMyClassesCount.AutoSize = True
        Me.lblMyClassesCount.Location = New System.Drawing.Point(509, 418)
        Me.lblMyClassesCount.Name = "lblMyClassesCount"
        Me.lblMyClassesCount.Size = New System.Drawing.Size(57, 20)
        Me.lblMyClassesCount.TabIndex = 6
        Me.lblMyClassesCount.Text = "Label6"
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(265, 418)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(238, 20)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Μαθητές σε τμήματα στήριξης:"
        '
        'lblMyStudentsTotal
        '
        Me.lblMyStudentsTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblMyStudentsTotal.AutoSize = True
        Me.lblMyStudentsTotal.Location = New System.Drawing.Point(157, 418)
        Me.lblMyStudentsTotal.Name = "lblMyStudentsTotal"
        Me.lblMyStudentsTotal.Size = New System.Drawing.Size(57, 20)
        Me.lblMyStudentsTotal.TabIndex = 4
        Me.lblMyStudentsTotal.Text = "Label5"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 418)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 20)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Σύνολο Μαθητών:"
        '
        'dgvMyStudents
        '
        Me.dgvMyStudents.AllowUserToAddRows = False
        Me.dgvMyStudents.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvMyStudents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMyStudents.Location = New System.Drawing.Point(19, 43)
        Me.dgvMyStudents.Name = "dgvMyStudents"
        Me.dgvMyStudents.Size = New System.Drawing.Size(1085, 351)
        Me.dgvMyStudents.TabIndex = 2
        '
        'lblMyStudentsTeacherName
        '
        Me.lblMyStudentsTeacherName.AutoSize = True
        Me.lblMyStudentsTeacherName.Location = New System.Drawing.Point(265, 11)
        Me.lblMyStudentsTeacherName.Name = "lblMyStudentsTeacherName"
        Me.lblMyStudentsTeacherName.Size = New System.Drawing.Size(57, 20)
        Me.lblMyStudentsTeacherName.TabIndex = 1
        Me.lblMyStudentsTeacherName.Text = "Label4"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(247, 20)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Ονοματεπώνυμο Καθηγητή/τριας:"
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.Location = New System.Drawing.Point(941, 517)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(201, 30)
        Me.cmdAdd.TabIndex = 1
        Me.cmdAdd.Text = "Προσθήκη"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEdit.Location = New System.Drawing.Point(800, 517)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(135, 30)
        Me.btnEdit.TabIndex = 2
        Me.btnEdit.Text = "Επεξεργασία"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(22, 517)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(114, 30)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "Διαγραφή"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrint, Me.mnuSettings, Me.mnuAdd})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1154, 24)
        Me.MenuStrip1.TabIndex = 4
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuPrint
        '
        Me.mnuPrint.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrint_All, Me.mnuPrint_Axiologisi_stirixis, Me.mnuPrint_AxiologisiMathiti_Mh_Exetazomena})
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.Size = New System.Drawing.Size(67, 20)
        Me.mnuPrint.Text = "Εξαγωγή"
        '
        'mnuPrint_All
        '
        Me.mnuPrint_All.Name = "mnuPrint_All"
        Me.mnuPrint_All.Size = New System.Drawing.Size(333, 22)
        Me.mnuPrint_All.Text = "Καταλόγου"
        '
        'mnuPrint_Axiologisi_stirixis
        '
        Me.mnuPrint_Axiologisi_stirixis.Name = "mnuPrint_Axiologisi_stirixis"
        Me.mnuPrint_Axiologisi_stirixis.Size = New System.Drawing.Size(333, 22)
        Me.mnuPrint_Axiologisi_stirixis.Text = "Ατομικό Έντυπο Αξιολόγησης Μαθητή Στήριξης"
        Me.mnuPrint_Axiologisi_stirixis.Visible = False
        '
        'mnuPrint_AxiologisiMathiti_Mh_Exetazomena
        '
        Me.mnuPrint_AxiologisiMathiti_Mh_Exetazomena.Name = "mnuPrint_AxiologisiMathiti_Mh_Exetazomena"
        Me.mnuPrint_AxiologisiMathiti_Mh_Exetazomena.Size = New System.Drawing.Size(333, 22)
        Me.mnuPrint_AxiologisiMathiti_Mh_Exetazomena.Text = "Έντυπο Αξιολόγησης Μαθητή (Μη Εξεταζόμενα)"
        '
        'mnuSettings
        '
        Me.mnuSettings.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSettings_GeneralSettings})
        Me.mnuSettings.Name = "mnuSettings"
        Me.mnuSettings.Size = New System.Drawing.Size(71, 20)
        Me.mnuSettings.Text = "Ρυθμίσεις"
        '
        'mnuSettings_GeneralSettings
        '
        Me.mnuSettings_GeneralSettings.Name = "mnuSettings_GeneralSettings"
        Me.mnuSettings_GeneralSettings.Size = New System.Drawing.Size(214, 22)
        Me.mnuSettings_GeneralSettings.Text = "Ρυθμίσεις Ειδικής Αγωγής"
        '
        'mnuAdd
        '
        Me.mnuAdd.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddHomeTeachers})
        Me.mnuAdd.Name = "mnuAdd"
        Me.mnuAdd.Size = New System.Drawing.Size(76, 20)
        Me.mnuAdd.Text = "Προσθήκη"
        '
        'mnuAddHomeTeachers
        '
        Me.mnuAddHomeTeachers.Name = "mnuAddHomeTeachers"
        Me.mnuAddHomeTeachers.Size = New System.Drawing.Size(195, 22)
        Me.mnuAddHomeTeachers.Text = "Καθηγητών κατ' οίκον"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(142, 522)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(217, 20)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Συνολικός Αριθμός μαθητών:"
        '
        'lblTotal
        '
        Me.lblTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTotal.AutoSize = True
        Me.lblTotal.Location = New System.Drawing.Point(365, 522)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(27, 20)
        Me.lblTotal.TabIndex = 6
        Me.lblTotal.Text = "<>"
        '
        'tpOtherCategory
        '
        Me.tpOtherCategory.Controls.Add(Me.dgvOtherCategory)
        Me.tpOtherCategory.Location = New System.Drawing.Point(4, 29)
        Me.tpOtherCategory.Name = "tpOtherCategory"
        Me.tpOtherCategory.Size = New System.Drawing.Size(1122, 451)
        Me.tpOtherCategory.TabIndex = 10
        Me.tpOtherCategory.Text = "Άλλη Κατηγορία"
        Me.tpOtherCategory.UseVisualStyleBackColor = True
        '
        'dgvOtherCategory
        '
        Me.dgvOtherCategory.AllowUserToAddRows = False
        Me.dgvOtherCategory.AllowUserToDeleteRows = False
        Me.dgvOtherCategory.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvOtherCategory.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvOtherCategory.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvOtherCategory.Location = New System.Drawing.Point(6, 3)
        Me.dgvOtherCategory.Name = "dgvOtherCategory"
        Me.dgvOtherCategory.Size = New System.Drawing.Size(1113, 445)
        Me.dgvOtherCategory.TabIndex = 0
        '
        'frmStudentSpecialNeeds
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1154, 560)
        Me.Controls.Add(Me.lblTotal)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmStudentSpecialNeeds"
        Me.Text = "Ειδική Αγωγή"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.dgvSpecialNeedsStudents, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.dgvSpecialNeedsStudents_perTeacher, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvTeachers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpOmadiki.ResumeLayout(False)
        CType(Me.dgvOmadiki, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpAtomiki.ResumeLayout(False)
        CType(Me.dgvAtomiki, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpAkohs.ResumeLayout(False)
        CType(Me.dgvAkohs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpOrasis.ResumeLayout(False)
        CType(Me.dgvOrasis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpMetagrafeis.ResumeLayout(False)
        CType(Me.dgvMetagrafeis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpMonoApallagesDieykplinseis.ResumeLayout(False)
        CType(Me.dgvMonoApallagesDiefkolinseis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpKatoikon.ResumeLayout(False)
        CType(Me.dgvKatoikon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpMyStudents.ResumeLayout(False)
        Me.tpMyStudents.PerformLayout()
        CType(Me.dgvMyStudents, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.tpOtherCategory.ResumeLayout(False)
        CType(Me.dgvOtherCategory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
