<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStudentSmallLeave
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
        Me.btnSelectStudents = New System.Windows.Forms.Button()
        Me.dgvStudents = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dgvleaveReason = New System.Windows.Forms.DataGridView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.dtpleaveTime = New System.Windows.Forms.DateTimePicker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.dgvLeaveArchive = New System.Windows.Forms.DataGridView()
        Me.dgvSelectedLeaveStudents = New System.Windows.Forms.DataGridView()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnDeleteStudent = New System.Windows.Forms.Button()
        Me.btnDeleteLeave = New System.Windows.Forms.Button()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.ΔιερεύνησηToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMain_Investigate_Investigate = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvleaveReason, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvLeaveArchive, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvSelectedLeaveStudents, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSelectStudents
        '
        Me.btnSelectStudents.Location = New System.Drawing.Point(12, 318)
        Me.btnSelectStudents.Name = "btnSelectStudents"
        Me.btnSelectStudents.Size = New System.Drawing.Size(216, 33)
        Me.btnSelectStudents.TabIndex = 0
        Me.btnSelectStudents.Text = "Επιλέξτε μαθητές"
        Me.btnSelectStudents.UseVisualStyleBackColor = True
        '
        'dgvStudents
        '
        Me.dgvStudents.AllowUserToAddRows = False
        Me.dgvStudents.AllowUserToDeleteRows = False
        Me.dgvStudents.AllowUserToOrderColumns = True
        Me.dgvStudents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudents.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStudents.Location = New System.Drawing.Point(12, 86)
        Me.dgvStudents.Name = "dgvStudents"
        Me.dgvStudents.ReadOnly = True
        Me.dgvStudents.Size = New System.Drawing.Size(672, 221)
        Me.dgvStudents.TabIndex = 80
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(583, 20)
        Me.Label1.TabIndex = 81
        Me.Label1.Text = "Επιλέξτε τους μαθητές και τον λόγο της ολιγόλεπτης αποχώρηση από την τάξη"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(132, 20)
        Me.Label2.TabIndex = 82
        Me.Label2.Text = "Επιλογή μαθητών"
        '
        'dgvleaveReason
        '
        Me.dgvleaveReason.AllowUserToAddRows = False
        Me.dgvleaveReason.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvleaveReason.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvleaveReason.Location = New System.Drawing.Point(690, 86)
        Me.dgvleaveReason.Name = "dgvleaveReason"
        Me.dgvleaveReason.ReadOnly = True
        Me.dgvleaveReason.RowHeadersVisible = False
        Me.dgvleaveReason.Size = New System.Drawing.Size(296, 189)
        Me.dgvleaveReason.TabIndex = 83
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(686, 63)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(146, 20)
        Me.Label3.TabIndex = 84
        Me.Label3.Text = "Λόγος αποχώρησης"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(752, 286)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 20)
        Me.Label4.TabIndex = 85
        Me.Label4.Text = "Ώρα αποχώρησης:"
        '
        'dtpleaveTime
        '
        Me.dtpleaveTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpleaveTime.CustomFormat = "HH:mm"
        Me.dtpleaveTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpleaveTime.Location = New System.Drawing.Point(890, 281)
        Me.dtpleaveTime.Name = "dtpleaveTime"
        Me.dtpleaveTime.ShowUpDown = True
        Me.dtpleaveTime.Size = New System.Drawing.Size(96, 26)
        Me.dtpleaveTime.TabIndex = 86
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 392)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(155, 20)
        Me.Label5.TabIndex = 87
        Me.Label5.Text = "Αρχείο αποχωρήσεων"
        '
        'dgvLeaveArchive
        '
        Me.dgvLeaveArchive.AllowUserToAddRows = False
        Me.dgvLeaveArchive.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvLeaveArchive.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLeaveArchive.Location = New System.Drawing.Point(12, 415)
        Me.dgvLeaveArchive.Name = "dgvLeaveArchive"
        Me.dgvLeaveArchive.ReadOnly = True
        Me.dgvLeaveArchive.RowHeadersVisible = False
        Me.dgvLeaveArchive.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvLeaveArchive.Size = New System.Drawing.Size(672, 39)
        Me.dgvLeaveArchive.TabIndex = 88
        '
        'dgvSelectedLeaveStudents
        '
        Me.dgvSelectedLeaveStudents.AllowUserToAddRows = False
        Me.dgvSelectedLeaveStudents.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSelectedLeaveStudents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSelectedLeaveStudents.Location = New System.Drawing.Point(690, 415)
        Me.dgvSelectedLeaveStudents.Name = "dgvSelectedLeaveStudents"
        Me.dgvSelectedLeaveStudents.ReadOnly = True
        Me.dgvSelectedLeaveStudents.RowHeadersVisible = False
        Me.dgvSelectedLeaveStudents.Size = New System.Drawing.Size(296, 39)
        Me.dgvSelectedLeaveStudents.TabIndex = 89
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(770, 318)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(216, 33)
        Me.btnSave.TabIndex = 90
        Me.btnSave.Text = "Αποθήκευση"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnDeleteStudent
        '
        Me.btnDeleteStudent.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteStudent.Location = New System.Drawing.Point(690, 460)
        Me.btnDeleteStudent.Name = "btnDeleteStudent"
        Me.btnDeleteStudent.Size = New System.Drawing.Size(216, 57)
        Me.btnDeleteStudent.TabIndex = 91
        Me.btnDeleteStudent.Text = "Διαγραφή επιλεγμένου μαθητή"
        Me.btnDeleteStudent.UseVisualStyleBackColor = True
        '
        'btnDeleteLeave
        '
        Me.btnDeleteLeave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteLeave.Location = New System.Drawing.Point(12, 460)
        Me.btnDeleteLeave.Name = "btnDeleteLeave"
        Me.btnDeleteLeave.Size = New System.Drawing.Size(216, 57)
        Me.btnDeleteLeave.TabIndex = 92
        Me.btnDeleteLeave.Text = "Διαγραφή επιλεγμένης αποχώρησης"
        Me.btnDeleteLeave.UseVisualStyleBackColor = True
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ΔιερεύνησηToolStripMenuItem})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(998, 24)
        Me.mnuMain.TabIndex = 93
        Me.mnuMain.Text = "MenuStrip1"
        '
        'ΔιερεύνησηToolStripMenuItem
        '
        Me.ΔιερεύνησηToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMain_Investigate_Investigate})
        Me.ΔιερεύνησηToolStripMenuItem.Name = "ΔιερεύνησηToolStripMenuItem"
        Me.ΔιερεύνησηToolStripMenuItem.Size = New System.Drawing.Size(81, 20)
        Me.ΔιερεύνησηToolStripMenuItem.Text = "Διερεύνηση"
        '
        'mnuMain_Investigate_Investigate
        '
        Me.mnuMain_Investigate_Investigate.Name = "mnuMain_Investigate_Investigate"
        Me.mnuMain_Investigate_Investigate.Size = New System.Drawing.Size(180, 22)
        Me.mnuMain_Investigate_Investigate.Text = "Διερεύνηση"
        '
        'frmStudentSmallLeave
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(998, 526)
        Me.Controls.Add(Me.btnDeleteLeave)
        Me.Controls.Add(Me.btnDeleteStudent)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.dgvSelectedLeaveStudents)
        Me.Controls.Add(Me.dgvLeaveArchive)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.dtpleaveTime)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.dgvleaveReason)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgvStudents)
        Me.Controls.Add(Me.btnSelectStudents)
        Me.Controls.Add(Me.mnuMain)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.MainMenuStrip = Me.mnuMain
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmStudentSmallLeave"
        Me.Text = "Αποχώρηση Μαθητή"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvleaveReason, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvLeaveArchive, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvSelectedLeaveStudents, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSelectStudents As System.Windows.Forms.Button
    Friend WithEvents dgvStudents As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dgvleaveReason As System.Windows.Forms.DataGridView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents dtpleaveTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents dgvLeaveArchive As System.Windows.Forms.DataGridView
    Friend WithEvents dgvSelectedLeaveStudents As System.Windows.Forms.DataGridView
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnDeleteStudent As System.Windows.Forms.Button
    Friend WithEvents btnDeleteLeave As System.Windows.Forms.Button
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents ΔιερεύνησηToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMain_Investigate_Investigate As System.Windows.Forms.ToolStripMenuItem
End Class
