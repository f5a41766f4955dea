<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditStudentsSynd
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgvSynd = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dgvSyndStudents = New System.Windows.Forms.DataGridView()
        Me.rbSyndidaskalia = New System.Windows.Forms.RadioButton()
        Me.rbTmhma = New System.Windows.Forms.RadioButton()
        Me.dgvTmSynd = New System.Windows.Forms.DataGridView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dgvStudents = New System.Windows.Forms.DataGridView()
        Me.cmdAdd1 = New System.Windows.Forms.Button()
        Me.cmdRemove1 = New System.Windows.Forms.Button()
        Me.cmdAddAll = New System.Windows.Forms.Button()
        Me.cmdRemoveAll = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdClearAll = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lbldgvSyndStudentsCount = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lbldgvStudentsCount = New System.Windows.Forms.Label()
        Me.lblSelecteddgvSynd = New System.Windows.Forms.Label()
        Me.lblSelecteddgvTmSynd = New System.Windows.Forms.Label()
        Me.rbKanoniko = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbSpecialClasses = New System.Windows.Forms.RadioButton()
        Me.cbSpecialClasses = New System.Windows.Forms.ComboBox()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.dgvLessHours = New System.Windows.Forms.DataGridView()
        Me.dgvMoreHours = New System.Windows.Forms.DataGridView()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.dgvMoreHours_Details = New System.Windows.Forms.DataGridView()
        Me.dgvLessHours_Details = New System.Windows.Forms.DataGridView()
        CType(Me.dgvSynd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvSyndStudents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvTmSynd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvLessHours, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvMoreHours, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvMoreHours_Details, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvLessHours_Details, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvSynd
        '
        Me.dgvSynd.AllowUserToAddRows = False
        Me.dgvSynd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSynd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvSynd.Location = New System.Drawing.Point(12, 32)
        Me.dgvSynd.Name = "dgvSynd"
        Me.dgvSynd.RowHeadersVisible = False
        Me.dgvSynd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSynd.Size = New System.Drawing.Size(140, 382)
        Me.dgvSynd.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(123, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Συνδιδασκαλίες"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(154, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(194, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Μαθητές Συνδιδασκαλίας"
        '
        'dgvSyndStudents
        '
        Me.dgvSyndStudents.AllowUserToAddRows = False
        Me.dgvSyndStudents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSyndStudents.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvSyndStudents.Location = New System.Drawing.Point(158, 55)
        Me.dgvSyndStudents.Name = "dgvSyndStudents"
        Me.dgvSyndStudents.RowHeadersVisible = False
        Me.dgvSyndStudents.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSyndStudents.Size = New System.Drawing.Size(360, 361)
        Me.dgvSyndStudents.TabIndex = 3
        '
        'rbSyndidaskalia
        '
        Me.rbSyndidaskalia.AutoSize = True
        Me.rbSyndidaskalia.Location = New System.Drawing.Point(1007, 5)
        Me.rbSyndidaskalia.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbSyndidaskalia.Name = "rbSyndidaskalia"
        Me.rbSyndidaskalia.Size = New System.Drawing.Size(67, 24)
        Me.rbSyndidaskalia.TabIndex = 6
        Me.rbSyndidaskalia.TabStop = True
        Me.rbSyndidaskalia.Text = "Συνδ."
        Me.rbSyndidaskalia.UseVisualStyleBackColor = True
        Me.rbSyndidaskalia.Visible = False
        '
        'rbTmhma
        '
        Me.rbTmhma.AutoSize = True
        Me.rbTmhma.Checked = True
        Me.rbTmhma.Location = New System.Drawing.Point(934, 5)
        Me.rbTmhma.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbTmhma.Name = "rbTmhma"
        Me.rbTmhma.Size = New System.Drawing.Size(67, 24)
        Me.rbTmhma.TabIndex = 5
        Me.rbTmhma.TabStop = True
        Me.rbTmhma.Text = "Τμήμ."
        Me.rbTmhma.UseVisualStyleBackColor = True
        Me.rbTmhma.Visible = False
        '
        'dgvTmSynd
        '
        Me.dgvTmSynd.AllowUserToAddRows = False
        Me.dgvTmSynd.AllowUserToDeleteRows = False
        Me.dgvTmSynd.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.dgvTmSynd.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvTmSynd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTmSynd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvTmSynd.Location = New System.Drawing.Point(934, 32)
        Me.dgvTmSynd.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvTmSynd.Name = "dgvTmSynd"
        Me.dgvTmSynd.RowHeadersVisible = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Bisque
        Me.dgvTmSynd.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvTmSynd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvTmSynd.Size = New System.Drawing.Size(140, 382)
        Me.dgvTmSynd.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(563, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(236, 20)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Μαθητές επιλεγμένου Τμ./Συνδ."
        '
        'dgvStudents
        '
        Me.dgvStudents.AllowUserToAddRows = False
        Me.dgvStudents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudents.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStudents.Location = New System.Drawing.Point(567, 55)
        Me.dgvStudents.Name = "dgvStudents"
        Me.dgvStudents.RowHeadersVisible = False
        Me.dgvStudents.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvStudents.Size = New System.Drawing.Size(360, 359)
        Me.dgvStudents.TabIndex = 3
        '
        'cmdAdd1
        '
        Me.cmdAdd1.Location = New System.Drawing.Point(524, 32)
        Me.cmdAdd1.Name = "cmdAdd1"
        Me.cmdAdd1.Size = New System.Drawing.Size(37, 38)
        Me.cmdAdd1.TabIndex = 7
        Me.cmdAdd1.Text = "<"
        Me.cmdAdd1.UseVisualStyleBackColor = True
        '
        'cmdRemove1
        '
        Me.cmdRemove1.Location = New System.Drawing.Point(524, 76)
        Me.cmdRemove1.Name = "cmdRemove1"
        Me.cmdRemove1.Size = New System.Drawing.Size(37, 38)
        Me.cmdRemove1.TabIndex = 7
        Me.cmdRemove1.Text = ">"
        Me.cmdRemove1.UseVisualStyleBackColor = True
        '
        'cmdAddAll
        '
        Me.cmdAddAll.Location = New System.Drawing.Point(524, 332)
        Me.cmdAddAll.Name = "cmdAddAll"
        Me.cmdAddAll.Size = New System.Drawing.Size(37, 38)
        Me.cmdAddAll.TabIndex = 7
        Me.cmdAddAll.Text = "<<"
        Me.cmdAddAll.UseVisualStyleBackColor = True
        '
        'cmdRemoveAll
        '
        Me.cmdRemoveAll.Location = New System.Drawing.Point(524, 376)
        Me.cmdRemoveAll.Name = "cmdRemoveAll"
        Me.cmdRemoveAll.Size = New System.Drawing.Size(37, 38)
        Me.cmdRemoveAll.TabIndex = 7
        Me.cmdRemoveAll.Text = ">>"
        Me.cmdRemoveAll.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(934, 483)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(140, 36)
        Me.cmdSave.TabIndex = 8
        Me.cmdSave.Text = "Αποθήκευση"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdClearAll
        '
        Me.cmdClearAll.Location = New System.Drawing.Point(567, 481)
        Me.cmdClearAll.Name = "cmdClearAll"
        Me.cmdClearAll.Size = New System.Drawing.Size(232, 36)
        Me.cmdClearAll.TabIndex = 9
        Me.cmdClearAll.Text = "Διαγραφή Όλων των Αλλαγών"
        Me.cmdClearAll.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(154, 419)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 20)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Σύνολο Μαθητών:"
        '
        'lbldgvSyndStudentsCount
        '
        Me.lbldgvSyndStudentsCount.AutoSize = True
        Me.lbldgvSyndStudentsCount.Location = New System.Drawing.Point(296, 419)
        Me.lbldgvSyndStudentsCount.Name = "lbldgvSyndStudentsCount"
        Me.lbldgvSyndStudentsCount.Size = New System.Drawing.Size(18, 20)
        Me.lbldgvSyndStudentsCount.TabIndex = 11
        Me.lbldgvSyndStudentsCount.Text = "0"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(563, 419)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(136, 20)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Σύνολο Μαθητών:"
        '
        'lbldgvStudentsCount
        '
        Me.lbldgvStudentsCount.AutoSize = True
        Me.lbldgvStudentsCount.Location = New System.Drawing.Point(705, 419)
        Me.lbldgvStudentsCount.Name = "lbldgvStudentsCount"
        Me.lbldgvStudentsCount.Size = New System.Drawing.Size(18, 20)
        Me.lbldgvStudentsCount.TabIndex = 11
        Me.lbldgvStudentsCount.Text = "0"
        '
        'lblSelecteddgvSynd
        '
        Me.lblSelecteddgvSynd.AutoSize = True
        Me.lblSelecteddgvSynd.Location = New System.Drawing.Point(158, 32)
        Me.lblSelecteddgvSynd.Name = "lblSelecteddgvSynd"
        Me.lblSelecteddgvSynd.Size = New System.Drawing.Size(0, 20)
        Me.lblSelecteddgvSynd.TabIndex = 12
        '
        'lblSelecteddgvTmSynd
        '
        Me.lblSelecteddgvTmSynd.AutoSize = True
        Me.lblSelecteddgvTmSynd.Location = New System.Drawing.Point(567, 32)
        Me.lblSelecteddgvTmSynd.Name = "lblSelecteddgvTmSynd"
        Me.lblSelecteddgvTmSynd.Size = New System.Drawing.Size(0, 20)
        Me.lblSelecteddgvTmSynd.TabIndex = 12
        '
        'rbKanoniko
        '
        Me.rbKanoniko.AutoSize = True
        Me.rbKanoniko.Checked = True
        Me.rbKanoniko.Location = New System.Drawing.Point(6, 22)
        Me.rbKanoniko.Name = "rbKanoniko"
        Me.rbKanoniko.Size = New System.Drawing.Size(157, 24)
        Me.rbKanoniko.TabIndex = 13
        Me.rbKanoniko.TabStop = True
        Me.rbKanoniko.Text = "Κανονικά Τμήματα"
        Me.rbKanoniko.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbSpecialClasses)
        Me.GroupBox1.Controls.Add(Me.cbSpecialClasses)
        Me.GroupBox1.Controls.Add(Me.rbKanoniko)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 442)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(506, 81)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Συνδιδασκαλίες για:"
        '
        'rbSpecialClasses
        '
        Me.rbSpecialClasses.AutoSize = True
        Me.rbSpecialClasses.Location = New System.Drawing.Point(169, 22)
        Me.rbSpecialClasses.Name = "rbSpecialClasses"
        Me.rbSpecialClasses.Size = New System.Drawing.Size(139, 24)
        Me.rbSpecialClasses.TabIndex = 15
        Me.rbSpecialClasses.TabStop = True
        Me.rbSpecialClasses.Text = "Ειδικά Τμήματα"
        Me.rbSpecialClasses.UseVisualStyleBackColor = True
        '
        'cbSpecialClasses
        '
        Me.cbSpecialClasses.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSpecialClasses.Enabled = False
        Me.cbSpecialClasses.FormattingEnabled = True
        Me.cbSpecialClasses.Location = New System.Drawing.Point(314, 18)
        Me.cbSpecialClasses.Name = "cbSpecialClasses"
        Me.cbSpecialClasses.Size = New System.Drawing.Size(186, 28)
        Me.cbSpecialClasses.TabIndex = 14
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(567, 442)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(232, 33)
        Me.cmdClear.TabIndex = 15
        Me.cmdClear.Text = "Διαγραφή Αλλαγών Συνδ"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'dgvLessHours
        '
        Me.dgvLessHours.AllowUserToAddRows = False
        Me.dgvLessHours.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvLessHours.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLessHours.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvLessHours.Location = New System.Drawing.Point(12, 562)
        Me.dgvLessHours.Name = "dgvLessHours"
        Me.dgvLessHours.Size = New System.Drawing.Size(506, 34)
        Me.dgvLessHours.TabIndex = 16
        '
        'dgvMoreHours
        '
        Me.dgvMoreHours.AllowUserToAddRows = False
        Me.dgvMoreHours.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvMoreHours.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMoreHours.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvMoreHours.Location = New System.Drawing.Point(567, 562)
        Me.dgvMoreHours.Name = "dgvMoreHours"
        Me.dgvMoreHours.Size = New System.Drawing.Size(507, 34)
        Me.dgvMoreHours.TabIndex = 17
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 539)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(211, 20)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Μαθητές με λιγότερες ώρες"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(563, 539)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(239, 20)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Μαθητές με περισσότερες ώρες"
        '
        'dgvMoreHours_Details
        '
        Me.dgvMoreHours_Details.AllowUserToAddRows = False
        Me.dgvMoreHours_Details.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvMoreHours_Details.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMoreHours_Details.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvMoreHours_Details.Location = New System.Drawing.Point(567, 600)
        Me.dgvMoreHours_Details.Name = "dgvMoreHours_Details"
        Me.dgvMoreHours_Details.Size = New System.Drawing.Size(507, 172)
        Me.dgvMoreHours_Details.TabIndex = 17
        '
        'dgvLessHours_Details
        '
        Me.dgvLessHours_Details.AllowUserToAddRows = False
        Me.dgvLessHours_Details.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvLessHours_Details.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLessHours_Details.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvLessHours_Details.Location = New System.Drawing.Point(12, 602)
        Me.dgvLessHours_Details.Name = "dgvLessHours_Details"
        Me.dgvLessHours_Details.Size = New System.Drawing.Size(507, 172)
        Me.dgvLessHours_Details.TabIndex = 17
        '
        'frmEditStudentsSynd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1087, 786)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.dgvLessHours_Details)
        Me.Controls.Add(Me.dgvMoreHours_Details)
        Me.Controls.Add(Me.dgvMoreHours)
        Me.Controls.Add(Me.dgvLessHours)
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblSelecteddgvTmSynd)
        Me.Controls.Add(Me.lblSelecteddgvSynd)
        Me.Controls.Add(Me.lbldgvStudentsCount)
        Me.Controls.Add(Me.lbldgvSyndStudentsCount)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdClearAll)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdRemoveAll)
        Me.Controls.Add(Me.cmdAddAll)
        Me.Controls.Add(Me.cmdRemove1)
        Me.Controls.Add(Me.cmdAdd1)
        Me.Controls.Add(Me.rbSyndidaskalia)
        Me.Controls.Add(Me.rbTmhma)
        Me.Controls.Add(Me.dgvTmSynd)
        Me.Controls.Add(Me.dgvStudents)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.dgvSyndStudents)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgvSynd)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmEditStudentsSynd"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Επεξεργασία Συνδιδασκαλιών Μαθητών"
        CType(Me.dgvSynd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvSyndStudents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvTmSynd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.dgvLessHours, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvMoreHours, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvMoreHours_Details, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvLessHours_Details, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvSynd As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dgvSyndStudents As System.Windows.Forms.DataGridView
    Friend WithEvents rbSyndidaskalia As System.Windows.Forms.RadioButton
    Friend WithEvents rbTmhma As System.Windows.Forms.RadioButton
    Friend WithEvents dgvTmSynd As System.Windows.Forms.DataGridView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents dgvStudents As System.Windows.Forms.DataGridView
    Friend WithEvents cmdAdd1 As System.Windows.Forms.Button
    Friend WithEvents cmdRemove1 As System.Windows.Forms.Button
    Friend WithEvents cmdAddAll As System.Windows.Forms.Button
    Friend WithEvents cmdRemoveAll As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdClearAll As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lbldgvSyndStudentsCount As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lbldgvStudentsCount As System.Windows.Forms.Label
    Friend WithEvents lblSelecteddgvSynd As System.Windows.Forms.Label
    Friend WithEvents lblSelecteddgvTmSynd As System.Windows.Forms.Label
    Friend WithEvents rbKanoniko As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cbSpecialClasses As System.Windows.Forms.ComboBox
    Friend WithEvents rbSpecialClasses As System.Windows.Forms.RadioButton
    Friend WithEvents dgvLessHours As System.Windows.Forms.DataGridView
    Friend WithEvents dgvMoreHours As System.Windows.Forms.DataGridView
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents dgvMoreHours_Details As System.Windows.Forms.DataGridView
    Friend WithEvents dgvLessHours_Details As System.Windows.Forms.DataGridView
End Class
