Partial Class frmReport
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReport))
        Me.dgvClasses = New System.Windows.Forms.DataGridView()
        Me.dgvStudents = New System.Windows.Forms.DataGridView()
        Me.dgvWeek = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblDelay = New System.Windows.Forms.Label()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblStudent = New System.Windows.Forms.Label()
        Me.lblNoData = New System.Windows.Forms.Label()
        Me.lblClass = New System.Windows.Forms.Label()
        Me.cmdPrev = New System.Windows.Forms.Button()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.dtpTotals = New System.Windows.Forms.DateTimePicker()
        Me.dgvTotals = New System.Windows.Forms.DataGridView()
        Me.rbAbsent = New System.Windows.Forms.RadioButton()
        Me.rbDelay = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblLoadingdgvTotals = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmbToPeriod = New System.Windows.Forms.ComboBox()
        Me.cmbFromPeriod = New System.Windows.Forms.ComboBox()
        Me.rbCountPerStudent = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.SMS = New System.Windows.Forms.Button()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cmdExport2Excel = New System.Windows.Forms.Button()
        Me.rbIntermediate = New System.Windows.Forms.RadioButton()
        Me.lblTotalsCount = New System.Windows.Forms.Label()
        Me.lblTotalsmsg = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cmdCurrentWeek = New System.Windows.Forms.Button()
        Me.gbWeek = New System.Windows.Forms.GroupBox()
        Me.rbWeekSubject = New System.Windows.Forms.RadioButton()
        Me.rbWeekSynd = New System.Windows.Forms.RadioButton()
        Me.rbWeekTeacher = New System.Windows.Forms.RadioButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.bwCopyTableAbsence = New System.ComponentModel.BackgroundWorker()
        Me.tmrLoadAbsenceAndTotals = New System.Windows.Forms.Timer(Me.components)
        Me.chkShowAll = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        CType(Me.dgvClasses, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvWeek, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvTotals, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gbWeek.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvClasses
        '
        Me.dgvClasses.AllowUserToAddRows = False
        Me.dgvClasses.AllowUserToDeleteRows = False
        Me.dgvClasses.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.dgvClasses.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvClasses.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvClasses.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvClasses.Location = New System.Drawing.Point(13, 15)
        Me.dgvClasses.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.dgvClasses.Name = "dgvClasses"
        Me.dgvClasses.RowHeadersVisible = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Bisque
        Me.dgvClasses.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvClasses.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvClasses.Size = New System.Drawing.Size(73, 650)
        Me.dgvClasses.TabIndex = 0
        '
        'dgvStudents
        '
        Me.dgvStudents.AllowUserToAddRows = False
        Me.dgvStudents.AllowUserToDeleteRows = False
        Me.dgvStudents.AllowUserToResizeRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Beige
        Me.dgvStudents.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvStudents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudents.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStudents.Location = New System.Drawing.Point(94, 15)
        Me.dgvStudents.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.dgvStudents.Name = "dgvStudents"
        Me.dgvStudents.RowHeadersVisible = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.Bisque
        Me.dgvStudents.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvStudents.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvStudents.Size = New System.Drawing.Size(360, 650)
        Me.dgvStudents.TabIndex = 1
        '
        'dgvWeek
        '
        Me.dgvWeek.AllowUserToAddRows = False
        Me.dgvWeek.AllowUserToDeleteRows = False
        Me.dgvWeek.AllowUserToResizeRows = False
        Me.dgvWeek.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvWeek.Cursor = System.Windows.Forms.Cursors.Default
        Me.dgvWeek.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvWeek.Location = New System.Drawing.Point(11, 138)
        Me.dgvWeek.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.dgvWeek.Name = "dgvWeek"
        Me.dgvWeek.RowHeadersVisible = False
        Me.dgvWeek.Size = New System.Drawing.Size(865, 235)
        Me.dgvWeek.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 45)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(138, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Σύνολο Απουσιών:"
        '
        'lblTotal
        '
        Me.lblTotal.AutoSize = True
        Me.lblTotal.Location = New System.Drawing.Point(166, 45)
        Me.lblTotal.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(18, 20)
        Me.lblTotal.TabIndex = 4
        Me.lblTotal.Text = "0"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(202, 45)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(233, 20)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Απο τις οποίες καθυστερήσεις:"
        '
        'lblDelay
        '
        Me.lblDelay.AutoSize = True
        Me.lblDelay.Location = New System.Drawing.Point(456, 45)
        Me.lblDelay.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDelay.Name = "lblDelay"
        Me.lblDelay.Size = New System.Drawing.Size(18, 20)
        Me.lblDelay.TabIndex = 6
        Me.lblDelay.Text = "0"
        '
        'dtpFrom
        '
        Me.dtpFrom.Location = New System.Drawing.Point(11, 100)
        Me.dtpFrom.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(283, 26)
        Me.dtpFrom.TabIndex = 7
        '
        'dtpTo
        '
        Me.dtpTo.Enabled = False
        Me.dtpTo.Location = New System.Drawing.Point(578, 103)
        Me.dtpTo.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(279, 26)
        Me.dtpTo.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 74)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 20)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Απο:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(578, 80)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 20)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Μέχρι:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label5.Location = New System.Drawing.Point(80, 379)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Καθυστέρηση"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label6.Location = New System.Drawing.Point(483, 379)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(49, 13)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Απουσία"
        '
        'lblStudent
        '
        Me.lblStudent.AutoSize = True
        Me.lblStudent.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblStudent.Location = New System.Drawing.Point(78, 18)
        Me.lblStudent.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblStudent.Name = "lblStudent"
        Me.lblStudent.Size = New System.Drawing.Size(63, 20)
        Me.lblStudent.TabIndex = 15
        Me.lblStudent.Text = "Label7"
        '
        'lblNoData
        '
        Me.lblNoData.AutoSize = True
        Me.lblNoData.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblNoData.Location = New System.Drawing.Point(212, 217)
        Me.lblNoData.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNoData.Name = "lblNoData"
        Me.lblNoData.Size = New System.Drawing.Size(489, 46)
        Me.lblNoData.TabIndex = 16
        Me.lblNoData.Text = "Δεν υπάρχουν δεδομένα..."
        '
        'lblClass
        '
        Me.lblClass.AutoSize = True
        Me.lblClass.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblClass.Location = New System.Drawing.Point(14, 18)
        Me.lblClass.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblClass.Name = "lblClass"
        Me.lblClass.Size = New System.Drawing.Size(41, 20)
        Me.lblClass.TabIndex = 18
        Me.lblClass.Text = "A00"
        '
        'cmdPrev
        '
        Me.cmdPrev.Location = New System.Drawing.Point(302, 95)
        Me.cmdPrev.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.cmdPrev.Name = "cmdPrev"
        Me.cmdPrev.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrev.TabIndex = 19
        Me.cmdPrev.Text = "<<"
        Me.cmdPrev.UseVisualStyleBackColor = True
        '
        'cmdNext
        '
        Me.cmdNext.Location = New System.Drawing.Point(530, 95)
        Me.cmdNext.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(40, 40)
        Me.cmdNext.TabIndex = 20
        Me.cmdNext.Text = ">>"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'dtpTotals
        '
        Me.dtpTotals.Location = New System.Drawing.Point(7, 57)
        Me.dtpTotals.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.dtpTotals.Name = "dtpTotals"
        Me.dtpTotals.Size = New System.Drawing.Size(299, 26)
        Me.dtpTotals.TabIndex = 22
        '
        'dgvTotals
        '
        Me.dgvTotals.AllowUserToAddRows = False
        Me.dgvTotals.AllowUserToDeleteRows = False
        Me.dgvTotals.AllowUserToResizeRows = False
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.Beige
        Me.dgvTotals.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvTotals.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTotals.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvTotals.Location = New System.Drawing.Point(4, 110)
        Me.dgvTotals.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.dgvTotals.Name = "dgvTotals"
        Me.dgvTotals.RowHeadersVisible = False
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.Bisque
        Me.dgvTotals.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.dgvTotals.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvTotals.Size = New System.Drawing.Size(842, 151)
        Me.dgvTotals.TabIndex = 23
        '
        'rbAbsent
        '
        Me.rbAbsent.AutoSize = True
        Me.rbAbsent.Checked = True
        Me.rbAbsent.Location = New System.Drawing.Point(7, 14)
        Me.rbAbsent.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.rbAbsent.Name = "rbAbsent"
        Me.rbAbsent.Size = New System.Drawing.Size(95, 24)
        Me.rbAbsent.TabIndex = 24
        Me.rbAbsent.TabStop = True
        Me.rbAbsent.Text = "Απουσίες"
        Me.rbAbsent.UseVisualStyleBackColor = True
        '
        'rbDelay
        '
        Me.rbDelay.AutoSize = True
        Me.rbDelay.Location = New System.Drawing.Point(280, 14)
        Me.rbDelay.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.rbDelay.Name = "rbDelay"
        Me.rbDelay.Size = New System.Drawing.Size(138, 24)
        Me.rbDelay.TabIndex = 25
        Me.rbDelay.Text = "Καθυστερήσεις"
        Me.rbDelay.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(164, 379)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(69, 13)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "ΟΝΟΜΑ ΚΑΘ."
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label8.Location = New System.Drawing.Point(241, 379)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(165, 13)
        Me.Label8.TabIndex = 27
        Me.Label8.Text = "Δεν έχουν περαστεί παρουσίες"
        '
        'lblLoadingdgvTotals
        '
        Me.lblLoadingdgvTotals.AutoSize = True
        Me.lblLoadingdgvTotals.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblLoadingdgvTotals.Location = New System.Drawing.Point(141, 170)
        Me.lblLoadingdgvTotals.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLoadingdgvTotals.Name = "lblLoadingdgvTotals"
        Me.lblLoadingdgvTotals.Size = New System.Drawing.Size(569, 31)
        Me.lblLoadingdgvTotals.TabIndex = 28
        Me.lblLoadingdgvTotals.Text = "Φορτώνει δεδομένα. Παρακαλώ περιμένετε..."
        Me.lblLoadingdgvTotals.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(255, 25)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(54, 20)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "Μέχρι:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(98, 25)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(42, 20)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Από:"
        '
        'cmbToPeriod
        '
        Me.cmbToPeriod.FormattingEnabled = True
        Me.cmbToPeriod.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8"})
        Me.cmbToPeriod.Location = New System.Drawing.Point(317, 22)
        Me.cmbToPeriod.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.cmbToPeriod.Name = "cmbToPeriod"
        Me.cmbToPeriod.Size = New System.Drawing.Size(51, 28)
        Me.cmbToPeriod.TabIndex = 1
        '
        'cmbFromPeriod
        '
        Me.cmbFromPeriod.FormattingEnabled = True
        Me.cmbFromPeriod.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8"})
        Me.cmbFromPeriod.Location = New System.Drawing.Point(148, 22)
        Me.cmbFromPeriod.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.cmbFromPeriod.Name = "cmbFromPeriod"
        Me.cmbFromPeriod.Size = New System.Drawing.Size(60, 28)
        Me.cmbFromPeriod.TabIndex = 0
        '
        'rbCountPerStudent
        '
        Me.rbCountPerStudent.AutoSize = True
        Me.rbCountPerStudent.Location = New System.Drawing.Point(426, 14)
        Me.rbCountPerStudent.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.rbCountPerStudent.Name = "rbCountPerStudent"
        Me.rbCountPerStudent.Size = New System.Drawing.Size(81, 24)
        Me.rbCountPerStudent.TabIndex = 30
        Me.rbCountPerStudent.TabStop = True
        Me.rbCountPerStudent.Text = "Σύνολο"
        Me.rbCountPerStudent.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.PictureBox6)
        Me.GroupBox2.Controls.Add(Me.PictureBox5)
        Me.GroupBox2.Controls.Add(Me.lblInstructions)
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Controls.Add(Me.cmdCurrentWeek)
        Me.GroupBox2.Controls.Add(Me.gbWeek)
        Me.GroupBox2.Controls.Add(Me.cmdNext)
        Me.GroupBox2.Controls.Add(Me.cmdPrev)
        Me.GroupBox2.Controls.Add(Me.lblClass)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.lblNoData)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.lblStudent)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.PictureBox4)
        Me.GroupBox2.Controls.Add(Me.PictureBox3)
        Me.GroupBox2.Controls.Add(Me.PictureBox2)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.dtpTo)
        Me.GroupBox2.Controls.Add(Me.dtpFrom)
        Me.GroupBox2.Controls.Add(Me.lblDelay)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.lblTotal)
        Me.GroupBox2.Controls.Add(Me.PictureBox1)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.dgvWeek)
        Me.GroupBox2.Location = New System.Drawing.Point(465, 1)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(7, 9, 7, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(7, 9, 7, 9)
        Me.GroupBox2.Size = New System.Drawing.Size(889, 685)
        Me.GroupBox2.TabIndex = 31
        Me.GroupBox2.TabStop = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label14.Location = New System.Drawing.Point(608, 398)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(78, 13)
        Me.Label14.TabIndex = 36
        Me.Label14.Text = "Παρατ./Στολή"
        '
        'PictureBox5
        '
        Me.PictureBox5.BackColor = System.Drawing.Color.Yellow
        Me.PictureBox5.Location = New System.Drawing.Point(540, 398)
        Me.PictureBox5.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(60, 13)
        Me.PictureBox5.TabIndex = 35
        Me.PictureBox5.TabStop = False
        '
        'lblInstructions
        '
        Me.lblInstructions.Location = New System.Drawing.Point(31, 45)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(826, 49)
        Me.lblInstructions.TabIndex = 34
        Me.lblInstructions.Text = "Πατήστε απλό ή διπλό κλικ στο τμήμα για να δείτε περισσότερες πληροφορίες που αφο" &
    "ρούν το τμήμα." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Πατήστε απλό ή διπλό κλίκ σε όνομα μαθητή για να δείτε περισσ" &
    "ότερες πληροφορίες που αφορούν το μαθητή."
        Me.lblInstructions.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.SMS)
        Me.GroupBox3.Controls.Add(Me.cmdPrint)
        Me.GroupBox3.Controls.Add(Me.cmdExport2Excel)
        Me.GroupBox3.Controls.Add(Me.rbIntermediate)
        Me.GroupBox3.Controls.Add(Me.lblTotalsCount)
        Me.GroupBox3.Controls.Add(Me.lblTotalsmsg)
        Me.GroupBox3.Controls.Add(Me.GroupBox1)
        Me.GroupBox3.Controls.Add(Me.rbCountPerStudent)
        Me.GroupBox3.Controls.Add(Me.lblLoadingdgvTotals)
        Me.GroupBox3.Controls.Add(Me.rbDelay)
        Me.GroupBox3.Controls.Add(Me.rbAbsent)
        Me.GroupBox3.Controls.Add(Me.dgvTotals)
        Me.GroupBox3.Controls.Add(Me.dtpTotals)
        Me.GroupBox3.Location = New System.Drawing.Point(11, 403)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(865, 280)
        Me.GroupBox3.TabIndex = 31
        Me.GroupBox3.TabStop = False
        '
        'SMS
        '
        Me.SMS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.SMS.Location = New System.Drawing.Point(792, 46)
        Me.SMS.Name = "SMS"
        Me.SMS.Size = New System.Drawing.Size(67, 23)
        Me.SMS.TabIndex = 39
        Me.SMS.Text = "SMS"
        Me.SMS.UseVisualStyleBackColor = True
        Me.SMS.Visible = False
        '
        'cmdPrint
        '
        Me.cmdPrint.Enabled = False
        Me.cmdPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cmdPrint.Location = New System.Drawing.Point(722, 73)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(137, 23)
        Me.cmdPrint.TabIndex = 38
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdExport2Excel
        '
        Me.cmdExport2Excel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cmdExport2Excel.Location = New System.Drawing.Point(722, 46)
        Me.cmdExport2Excel.Name = "cmdExport2Excel"
        Me.cmdExport2Excel.Size = New System.Drawing.Size(137, 23)
        Me.cmdExport2Excel.TabIndex = 37
        Me.cmdExport2Excel.Text = "Excel"
        Me.cmdExport2Excel.UseVisualStyleBackColor = True
        '
        'rbIntermediate
        '
        Me.rbIntermediate.AutoSize = True
        Me.rbIntermediate.Location = New System.Drawing.Point(109, 14)
        Me.rbIntermediate.Name = "rbIntermediate"
        Me.rbIntermediate.Size = New System.Drawing.Size(164, 24)
        Me.rbIntermediate.TabIndex = 36
        Me.rbIntermediate.TabStop = True
        Me.rbIntermediate.Text = "Ενδιάμεση απουσία"
        Me.rbIntermediate.UseVisualStyleBackColor = True
        '
        'lblTotalsCount
        '
        Me.lblTotalsCount.AutoSize = True
        Me.lblTotalsCount.Location = New System.Drawing.Point(803, 14)
        Me.lblTotalsCount.Name = "lblTotalsCount"
        Me.lblTotalsCount.Size = New System.Drawing.Size(36, 20)
        Me.lblTotalsCount.TabIndex = 34
        Me.lblTotalsCount.Text = "000"
        '
        'lblTotalsmsg
        '
        Me.lblTotalsmsg.Location = New System.Drawing.Point(514, 14)
        Me.lblTotalsmsg.Name = "lblTotalsmsg"
        Me.lblTotalsmsg.Size = New System.Drawing.Size(283, 20)
        Me.lblTotalsmsg.TabIndex = 33
        Me.lblTotalsmsg.Text = "Μήνυμα:"
        Me.lblTotalsmsg.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.cmbToPeriod)
        Me.GroupBox1.Controls.Add(Me.cmbFromPeriod)
        Me.GroupBox1.Location = New System.Drawing.Point(313, 37)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(408, 59)
        Me.GroupBox1.TabIndex = 32
        Me.GroupBox1.TabStop = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(9, 25)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(82, 20)
        Me.Label11.TabIndex = 31
        Me.Label11.Text = "Περίοδος:"
        '
        'cmdCurrentWeek
        '
        Me.cmdCurrentWeek.Location = New System.Drawing.Point(349, 98)
        Me.cmdCurrentWeek.Name = "cmdCurrentWeek"
        Me.cmdCurrentWeek.Size = New System.Drawing.Size(174, 34)
        Me.cmdCurrentWeek.TabIndex = 33
        Me.cmdCurrentWeek.Text = "Τρέχουσα Εβδομάδα"
        Me.cmdCurrentWeek.UseVisualStyleBackColor = True
        '
        'gbWeek
        '
        Me.gbWeek.Controls.Add(Me.rbWeekSubject)
        Me.gbWeek.Controls.Add(Me.rbWeekSynd)
        Me.gbWeek.Controls.Add(Me.rbWeekTeacher)
        Me.gbWeek.Location = New System.Drawing.Point(507, 15)
        Me.gbWeek.Name = "gbWeek"
        Me.gbWeek.Size = New System.Drawing.Size(350, 62)
        Me.gbWeek.TabIndex = 32
        Me.gbWeek.TabStop = False
        '
        'rbWeekSubject
        '
        Me.rbWeekSubject.AutoSize = True
        Me.rbWeekSubject.Location = New System.Drawing.Point(258, 23)
        Me.rbWeekSubject.Name = "rbWeekSubject"
        Me.rbWeekSubject.Size = New System.Drawing.Size(85, 24)
        Me.rbWeekSubject.TabIndex = 2
        Me.rbWeekSubject.Text = "Μάθημα"
        Me.rbWeekSubject.UseVisualStyleBackColor = True
        '
        'rbWeekSynd
        '
        Me.rbWeekSynd.AutoSize = True
        Me.rbWeekSynd.Location = New System.Drawing.Point(119, 23)
        Me.rbWeekSynd.Name = "rbWeekSynd"
        Me.rbWeekSynd.Size = New System.Drawing.Size(133, 24)
        Me.rbWeekSynd.TabIndex = 1
        Me.rbWeekSynd.Text = "Συνδιδασκαλία"
        Me.rbWeekSynd.UseVisualStyleBackColor = True
        '
        'rbWeekTeacher
        '
        Me.rbWeekTeacher.AutoSize = True
        Me.rbWeekTeacher.Checked = True
        Me.rbWeekTeacher.Location = New System.Drawing.Point(6, 23)
        Me.rbWeekTeacher.Name = "rbWeekTeacher"
        Me.rbWeekTeacher.Size = New System.Drawing.Size(107, 24)
        Me.rbWeekTeacher.TabIndex = 0
        Me.rbWeekTeacher.TabStop = True
        Me.rbWeekTeacher.Text = "Καθηγητής"
        Me.rbWeekTeacher.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label13.Location = New System.Drawing.Point(768, 379)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(61, 13)
        Me.Label13.TabIndex = 14
        Me.Label13.Text = "Αδ. Εξόδου"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label12.Location = New System.Drawing.Point(608, 379)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(86, 13)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "Δραστηριότητα"
        '
        'PictureBox4
        '
        Me.PictureBox4.BackColor = System.Drawing.Color.PaleVioletRed
        Me.PictureBox4.Location = New System.Drawing.Point(700, 379)
        Me.PictureBox4.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(60, 13)
        Me.PictureBox4.TabIndex = 12
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.DarkGoldenrod
        Me.PictureBox3.Location = New System.Drawing.Point(540, 379)
        Me.PictureBox3.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(60, 13)
        Me.PictureBox3.TabIndex = 12
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Red
        Me.PictureBox2.Location = New System.Drawing.Point(414, 379)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(60, 13)
        Me.PictureBox2.TabIndex = 12
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Green
        Me.PictureBox1.Location = New System.Drawing.Point(19, 379)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(60, 15)
        Me.PictureBox1.TabIndex = 11
        Me.PictureBox1.TabStop = False
        '
        'tmrLoadAbsenceAndTotals
        '
        Me.tmrLoadAbsenceAndTotals.Enabled = True
        Me.tmrLoadAbsenceAndTotals.Interval = 300000
        '
        'chkShowAll
        '
        Me.chkShowAll.AutoSize = True
        Me.chkShowAll.Location = New System.Drawing.Point(12, 674)
        Me.chkShowAll.Name = "chkShowAll"
        Me.chkShowAll.Size = New System.Drawing.Size(312, 24)
        Me.chkShowAll.TabIndex = 32
        Me.chkShowAll.Text = "Εμφάνιση όλων (Αλφ., Στηρ., Μον., Αλλ.)"
        Me.chkShowAll.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label15.Location = New System.Drawing.Point(768, 398)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(49, 13)
        Me.Label15.TabIndex = 34
        Me.Label15.Text = "Αποβολή"
        '
        'PictureBox6
        '
        Me.PictureBox6.BackColor = System.Drawing.Color.Brown
        Me.PictureBox6.Location = New System.Drawing.Point(700, 398)
        Me.PictureBox6.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(60, 13)
        Me.PictureBox6.TabIndex = 33
        Me.PictureBox6.TabStop = False
        '
        'frmReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1362, 704)
        Me.Controls.Add(Me.chkShowAll)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.dgvStudents)
        Me.Controls.Add(Me.dgvClasses)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.Name = "frmReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Αναφορά μαθητών"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvClasses, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvWeek, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvTotals, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gbWeek.ResumeLayout(False)
        Me.gbWeek.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
