Partial Class FrmSubstitutes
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
        Me.cmdTotals = New System.Windows.Forms.Button()
        Me.dgvTeachers = New System.Windows.Forms.DataGridView()
        Me.dgvAbscent = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.dgvP_R = New System.Windows.Forms.DataGridView()
        Me.dgvDayProg = New System.Windows.Forms.DataGridView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblTS = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblStCount = New System.Windows.Forms.Label()
        Me.dgvCoChanges = New System.Windows.Forms.DataGridView()
        Me.cmdAutoCreate = New System.Windows.Forms.Button()
        Me.cmdClearRep = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblSumAbscent = New System.Windows.Forms.Label()
        Me.cmdExportToExcel = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.dudMaxOut = New System.Windows.Forms.DomainUpDown()
        Me.cmdEditTeachers = New System.Windows.Forms.Button()
        Me.dgvPrint = New System.Windows.Forms.DataGridView()
        Me.lblTeacherName = New System.Windows.Forms.Label()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.mnuCell = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.rbTeachers = New System.Windows.Forms.RadioButton()
        Me.rbClasses = New System.Windows.Forms.RadioButton()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrint_StudentCatalogue = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrint_StudentCatalogue_AllPeriods = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrint_StudentCatalogue_Only7period = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrint_StudentCatalogue_NoSubstitute = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdPrint2 = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnAbsLastPeriod = New System.Windows.Forms.Button()
        Me.btnAbsenceReasons = New System.Windows.Forms.Button()
        Me.dtmaxDateToViewSubstitutes = New System.Windows.Forms.DateTimePicker()
        Me.Label9 = New System.Windows.Forms.Label()
        CType(Me.dgvTeachers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvAbscent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvP_R, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvDayProg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvCoChanges, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdTotals
        '
        Me.cmdTotals.Location = New System.Drawing.Point(152, 27)
        Me.cmdTotals.Name = "cmdTotals"
        Me.cmdTotals.Size = New System.Drawing.Size(100, 43)
        Me.cmdTotals.TabIndex = 0
        Me.cmdTotals.Text = "Σύνολα Αναπληρώσεων"
        Me.cmdTotals.UseVisualStyleBackColor = True
        '
        'dgvTeachers
        '
        Me.dgvTeachers.AllowUserToAddRows = False
        Me.dgvTeachers.AllowUserToDeleteRows = False
        Me.dgvTeachers.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.dgvTeachers.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvTeachers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvTeachers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTeachers.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvTeachers.Location = New System.Drawing.Point(12, 113)
        Me.dgvTeachers.Name = "dgvTeachers"
        Me.dgvTeachers.RowHeadersVisible = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Bisque
        Me.dgvTeachers.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvTeachers.Size = New System.Drawing.Size(240, 466)
        Me.dgvTeachers.TabIndex = 1
        '
        'dgvAbscent
        '
        Me.dgvAbscent.AllowUserToAddRows = False
        Me.dgvAbscent.AllowUserToDeleteRows = False
        Me.dgvAbscent.AllowUserToResizeColumns = False
        Me.dgvAbscent.AllowUserToResizeRows = False
        Me.dgvAbscent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvAbscent.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAbscent.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvAbscent.Location = New System.Drawing.Point(258, 102)
        Me.dgvAbscent.Name = "dgvAbscent"
        Me.dgvAbscent.RowHeadersVisible = False
        Me.dgvAbscent.Size = New System.Drawing.Size(969, 250)
        Me.dgvAbscent.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 73)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(209, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Επιλογή Απόντων Καθηγητών/Τμημάτων"
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(258, 30)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(200, 20)
        Me.DateTimePicker1.TabIndex = 4
        '
        'dgvP_R
        '
        Me.dgvP_R.AllowUserToAddRows = False
        Me.dgvP_R.AllowUserToDeleteRows = False
        Me.dgvP_R.AllowUserToResizeRows = False
        Me.dgvP_R.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvP_R.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvP_R.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvP_R.Location = New System.Drawing.Point(258, 358)
        Me.dgvP_R.Name = "dgvP_R"
        Me.dgvP_R.RowHeadersVisible = False
        Me.dgvP_R.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvP_R.Size = New System.Drawing.Size(328, 179)
        Me.dgvP_R.TabIndex = 5
        '
        'dgvDayProg
        '
        Me.dgvDayProg.AllowUserToAddRows = False
        Me.dgvDayProg.AllowUserToDeleteRows = False
        Me.dgvDayProg.AllowUserToResizeRows = False
        Me.dgvDayProg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvDayProg.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDayProg.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvDayProg.Location = New System.Drawing.Point(592, 382)
        Me.dgvDayProg.Name = "dgvDayProg"
        Me.dgvDayProg.RowHeadersVisible = False
        Me.dgvDayProg.Size = New System.Drawing.Size(164, 197)
        Me.dgvDayProg.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(762, 358)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(121, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Τμήμα/Συνδιδασκαλία:"
        '
        'lblTS
        '
        Me.lblTS.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTS.AutoSize = True
        Me.lblTS.Location = New System.Drawing.Point(886, 358)
        Me.lblTS.Name = "lblTS"
        Me.lblTS.Size = New System.Drawing.Size(0, 13)
        Me.lblTS.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(762, 382)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Αριθμός Μαθητών:"
        '
        'lblStCount
        '
        Me.lblStCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStCount.AutoSize = True
        Me.lblStCount.Location = New System.Drawing.Point(868, 382)
        Me.lblStCount.Name = "lblStCount"
        Me.lblStCount.Size = New System.Drawing.Size(0, 13)
        Me.lblStCount.TabIndex = 10
        '
        'dgvCoChanges
        '
        Me.dgvCoChanges.AllowUserToAddRows = False
        Me.dgvCoChanges.AllowUserToDeleteRows = False
        Me.dgvCoChanges.AllowUserToResizeRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Beige
        Me.dgvCoChanges.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvCoChanges.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvCoChanges.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCoChanges.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvCoChanges.Location = New System.Drawing.Point(765, 410)
        Me.dgvCoChanges.Name = "dgvCoChanges"
        Me.dgvCoChanges.RowHeadersVisible = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.Bisque
        Me.dgvCoChanges.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvCoChanges.Size = New System.Drawing.Size(462, 169)
        Me.dgvCoChanges.TabIndex = 11
        '
        'cmdAutoCreate
        '
        Me.cmdAutoCreate.Location = New System.Drawing.Point(808, 27)
        Me.cmdAutoCreate.Name = "cmdAutoCreate"
        Me.cmdAutoCreate.Size = New System.Drawing.Size(126, 43)
        Me.cmdAutoCreate.TabIndex = 12
        Me.cmdAutoCreate.Text = "Αυτόματη Δημιουργία Αναπληρώσεων"
        Me.cmdAutoCreate.UseVisualStyleBackColor = True
        '
        'cmdClearRep
        '
        Me.cmdClearRep.Location = New System.Drawing.Point(940, 27)
        Me.cmdClearRep.Name = "cmdClearRep"
        Me.cmdClearRep.Size = New System.Drawing.Size(110, 43)
        Me.cmdClearRep.TabIndex = 13
        Me.cmdClearRep.Text = "Διαγραφή Αναπληρώσεων"
        Me.cmdClearRep.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(255, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(94, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Σύνολο Απόντων:"
        '
        'lblSumAbscent
        '
        Me.lblSumAbscent.AutoSize = True
        Me.lblSumAbscent.Location = New System.Drawing.Point(355, 70)
        Me.lblSumAbscent.Name = "lblSumAbscent"
        Me.lblSumAbscent.Size = New System.Drawing.Size(0, 13)
        Me.lblSumAbscent.TabIndex = 15
        '
        'cmdExportToExcel
        '
        Me.cmdExportToExcel.Location = New System.Drawing.Point(1056, 27)
        Me.cmdExportToExcel.Name = "cmdExportToExcel"
        Me.cmdExportToExcel.Size = New System.Drawing.Size(63, 43)
        Me.cmdExportToExcel.TabIndex = 16
        Me.cmdExportToExcel.Text = "Εξαγωγή σε Excel"
        Me.cmdExportToExcel.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(464, 34)
        Me.Label5.MaximumSize = New System.Drawing.Size(300, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(270, 26)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Προσθήκη αντικαταστάτη μόνο αν οι μαθητές είναι περισσότεροι απο:"
        '
        'dudMaxOut
        '
        Me.dudMaxOut.Items.Add("25")
        Me.dudMaxOut.Items.Add("24")
        Me.dudMaxOut.Items.Add("23")
        Me.dudMaxOut.Items.Add("22")
        Me.dudMaxOut.Items.Add("21")
        Me.dudMaxOut.Items.Add("20")
        Me.dudMaxOut.Items.Add("19")
        Me.dudMaxOut.Items.Add("18")
        Me.dudMaxOut.Items.Add("17")
        Me.dudMaxOut.Items.Add("16")
        Me.dudMaxOut.Items.Add("15")
        Me.dudMaxOut.Items.Add("14")
        Me.dudMaxOut.Items.Add("13")
        Me.dudMaxOut.Items.Add("12")
        Me.dudMaxOut.Items.Add("11")
        Me.dudMaxOut.Items.Add("10")
        Me.dudMaxOut.Items.Add("9")
        Me.dudMaxOut.Items.Add("8")
        Me.dudMaxOut.Items.Add("7")
        Me.dudMaxOut.Items.Add("6")
        Me.dudMaxOut.Items.Add("5")
        Me.dudMaxOut.Items.Add("4")
        Me.dudMaxOut.Items.Add("3")
        Me.dudMaxOut.Items.Add("2")
        Me.dudMaxOut.Items.Add("1")
        Me.dudMaxOut.Location = New System.Drawing.Point(740, 34)
        Me.dudMaxOut.Name = "dudMaxOut"
        Me.dudMaxOut.Size = New System.Drawing.Size(35, 20)
        Me.dudMaxOut.TabIndex = 19
        '
        'cmdEditTeachers
        '
        Me.cmdEditTeachers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cmdEditTeachers.Location = New System.Drawing.Point(12, 27)
        Me.cmdEditTeachers.Name = "cmdEditTeachers"
        Me.cmdEditTeachers.Size = New System.Drawing.Size(134, 42)
        Me.cmdEditTeachers.TabIndex = 20
        Me.cmdEditTeachers.Text = "Επεξεργασία Καθηγητών"
        Me.cmdEditTeachers.UseVisualStyleBackColor = True
        '
        'dgvPrint
        '
        Me.dgvPrint.AllowUserToDeleteRows = False
        Me.dgvPrint.AllowUserToResizeRows = False
        Me.dgvPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvPrint.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPrint.Location = New System.Drawing.Point(976, 358)
        Me.dgvPrint.Name = "dgvPrint"
        Me.dgvPrint.RowHeadersVisible = False
        Me.dgvPrint.Size = New System.Drawing.Size(63, 37)
        Me.dgvPrint.TabIndex = 21
        Me.dgvPrint.Visible = False
        '
        'lblTeacherName
        '
        Me.lblTeacherName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTeacherName.AutoSize = True
        Me.lblTeacherName.Location = New System.Drawing.Point(592, 358)
        Me.lblTeacherName.Name = "lblTeacherName"
        Me.lblTeacherName.Size = New System.Drawing.Size(0, 13)
        Me.lblTeacherName.TabIndex = 23
        '
        'cmdPrint
        '
        Me.cmdPrint.Location = New System.Drawing.Point(1125, 29)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(102, 20)
        Me.cmdPrint.TabIndex = 24
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'mnuCell
        '
        Me.mnuCell.Name = "mnuCell"
        Me.mnuCell.Size = New System.Drawing.Size(61, 4)
        '
        'rbTeachers
        '
        Me.rbTeachers.AutoSize = True
        Me.rbTeachers.Location = New System.Drawing.Point(15, 90)
        Me.rbTeachers.Name = "rbTeachers"
        Me.rbTeachers.Size = New System.Drawing.Size(80, 17)
        Me.rbTeachers.TabIndex = 25
        Me.rbTeachers.Text = "Καθηγητές"
        Me.rbTeachers.UseVisualStyleBackColor = True
        '
        'rbClasses
        '
        Me.rbClasses.AutoSize = True
        Me.rbClasses.Location = New System.Drawing.Point(183, 90)
        Me.rbClasses.Name = "rbClasses"
        Me.rbClasses.Size = New System.Drawing.Size(69, 17)
        Me.rbClasses.TabIndex = 26
        Me.rbClasses.TabStop = True
        Me.rbClasses.Text = "Τμήματα"
        Me.rbClasses.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrint})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1239, 24)
        Me.MenuStrip1.TabIndex = 28
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuPrint
        '
        Me.mnuPrint.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrint_StudentCatalogue})
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.Size = New System.Drawing.Size(77, 20)
        Me.mnuPrint.Text = "Εκτύπωση"
        '
        'mnuPrint_StudentCatalogue
        '
        Me.mnuPrint_StudentCatalogue.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrint_StudentCatalogue_AllPeriods, Me.mnuPrint_StudentCatalogue_Only7period, Me.mnuPrint_StudentCatalogue_NoSubstitute})
        Me.mnuPrint_StudentCatalogue.Name = "mnuPrint_StudentCatalogue"
        Me.mnuPrint_StudentCatalogue.Size = New System.Drawing.Size(195, 22)
        Me.mnuPrint_StudentCatalogue.Text = "Καταλόγων Μαθητών"
        '
        'mnuPrint_StudentCatalogue_AllPeriods
        '
        Me.mnuPrint_StudentCatalogue_AllPeriods.Name = "mnuPrint_StudentCatalogue_AllPeriods"
        Me.mnuPrint_StudentCatalogue_AllPeriods.Size = New System.Drawing.Size(237, 22)
        Me.mnuPrint_StudentCatalogue_AllPeriods.Text = "Ολες οι Περίοδοι"
        '
        'mnuPrint_StudentCatalogue_Only7period
        '
        Me.mnuPrint_StudentCatalogue_Only7period.Name = "mnuPrint_StudentCatalogue_Only7period"
        Me.mnuPrint_StudentCatalogue_Only7period.Size = New System.Drawing.Size(237, 22)
        Me.mnuPrint_StudentCatalogue_Only7period.Text = "Μόνο 7η ή 8η Περίοδος"
        '
        'mnuPrint_StudentCatalogue_NoSubstitute
        '
        Me.mnuPrint_StudentCatalogue_NoSubstitute.Name = "mnuPrint_StudentCatalogue_NoSubstitute"
        Me.mnuPrint_StudentCatalogue_NoSubstitute.Size = New System.Drawing.Size(237, 22)
        Me.mnuPrint_StudentCatalogue_NoSubstitute.Text = "Δεν έχει οριστεί αναπληρωτής"
        '
        'cmdPrint2
        '
        Me.cmdPrint2.Location = New System.Drawing.Point(1125, 50)
        Me.cmdPrint2.Name = "cmdPrint2"
        Me.cmdPrint2.Size = New System.Drawing.Size(102, 20)
        Me.cmdPrint2.TabIndex = 29
        Me.cmdPrint2.Text = "Εκτύπωση 2"
        Me.cmdPrint2.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(258, 553)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(239, 13)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "ΠΔΑ: Περίοδοι που Δόθηκαν για Αναπληρώσεις"
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(258, 566)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(232, 13)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "ΑΤΕ: Αναπληρώσεις την Τρέχουσα Εβδομάδα"
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(258, 540)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(186, 13)
        Me.Label8.TabIndex = 30
        Me.Label8.Text = "ΑΠΑ: Αναπληρώσεις που Απομένουν"
        '
        'btnAbsLastPeriod
        '
        Me.btnAbsLastPeriod.Location = New System.Drawing.Point(627, 63)
        Me.btnAbsLastPeriod.Name = "btnAbsLastPeriod"
        Me.btnAbsLastPeriod.Size = New System.Drawing.Size(175, 23)
        Me.btnAbsLastPeriod.TabIndex = 32
        Me.btnAbsLastPeriod.Text = "Παρουσίες τελ. περίοδο"
        Me.btnAbsLastPeriod.UseVisualStyleBackColor = True
        '
        'btnAbsenceReasons
        '
        Me.btnAbsenceReasons.Location = New System.Drawing.Point(467, 63)
        Me.btnAbsenceReasons.Name = "btnAbsenceReasons"
        Me.btnAbsenceReasons.Size = New System.Drawing.Size(154, 23)
        Me.btnAbsenceReasons.TabIndex = 33
        Me.btnAbsenceReasons.Text = "Αιτιολόγηση Απουσιών"
        Me.btnAbsenceReasons.UseVisualStyleBackColor = True
        '
        'dtmaxDateToViewSubstitutes
        '
        Me.dtmaxDateToViewSubstitutes.Location = New System.Drawing.Point(1027, 76)
        Me.dtmaxDateToViewSubstitutes.Name = "dtmaxDateToViewSubstitutes"
        Me.dtmaxDateToViewSubstitutes.Size = New System.Drawing.Size(200, 20)
        Me.dtmaxDateToViewSubstitutes.TabIndex = 34
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(682, 82)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(339, 13)
        Me.Label9.TabIndex = 35
        Me.Label9.Text = "Να εμφανίζονται στους χρήστες οι αναπληρώσεις μέχρι και τη(ν):"
        '
        'FrmSubstitutes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1239, 586)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.dtmaxDateToViewSubstitutes)
        Me.Controls.Add(Me.btnAbsenceReasons)
        Me.Controls.Add(Me.btnAbsLastPeriod)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmdPrint2)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.rbClasses)
        Me.Controls.Add(Me.rbTeachers)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.lblTeacherName)
        Me.Controls.Add(Me.dgvPrint)
        Me.Controls.Add(Me.cmdEditTeachers)
        Me.Controls.Add(Me.dudMaxOut)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmdExportToExcel)
        Me.Controls.Add(Me.lblSumAbscent)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdClearRep)
        Me.Controls.Add(Me.cmdAutoCreate)
        Me.Controls.Add(Me.dgvCoChanges)
        Me.Controls.Add(Me.lblStCount)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblTS)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dgvDayProg)
        Me.Controls.Add(Me.dgvP_R)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgvAbscent)
        Me.Controls.Add(Me.dgvTeachers)
        Me.Controls.Add(Me.cmdTotals)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FrmSubstitutes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Αναπληρώσεις"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvTeachers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvAbscent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvP_R, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvDayProg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvCoChanges, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdTotals As System.Windows.Forms.Button
    Friend WithEvents dgvTeachers As System.Windows.Forms.DataGridView
    Friend WithEvents dgvAbscent As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
