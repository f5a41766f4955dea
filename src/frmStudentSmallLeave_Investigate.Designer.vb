<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStudentSmallLeave_Investigate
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
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dgvStudentWithLeaves = New System.Windows.Forms.DataGridView()
        Me.dgvSelectedStudentLeave = New System.Windows.Forms.DataGridView()
        Me.lblSelectedStudent_title = New System.Windows.Forms.Label()
        Me.lblSelectedStudent = New System.Windows.Forms.Label()
        Me.chkShowAllStudents = New System.Windows.Forms.CheckBox()
        CType(Me.dgvStudentWithLeaves, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvSelectedStudentLeave, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtpFrom
        '
        Me.dtpFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.dtpFrom.Location = New System.Drawing.Point(61, 9)
        Me.dtpFrom.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(298, 26)
        Me.dtpFrom.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Από:"
        '
        'dtpTo
        '
        Me.dtpTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.dtpTo.Location = New System.Drawing.Point(439, 8)
        Me.dtpTo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(298, 26)
        Me.dtpTo.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(378, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Μέχρι:"
        '
        'dgvStudentWithLeaves
        '
        Me.dgvStudentWithLeaves.AllowUserToAddRows = False
        Me.dgvStudentWithLeaves.AllowUserToDeleteRows = False
        Me.dgvStudentWithLeaves.AllowUserToOrderColumns = True
        Me.dgvStudentWithLeaves.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvStudentWithLeaves.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudentWithLeaves.Location = New System.Drawing.Point(16, 65)
        Me.dgvStudentWithLeaves.Name = "dgvStudentWithLeaves"
        Me.dgvStudentWithLeaves.ReadOnly = True
        Me.dgvStudentWithLeaves.Size = New System.Drawing.Size(628, 399)
        Me.dgvStudentWithLeaves.TabIndex = 2
        '
        'dgvSelectedStudentLeave
        '
        Me.dgvSelectedStudentLeave.AllowUserToAddRows = False
        Me.dgvSelectedStudentLeave.AllowUserToDeleteRows = False
        Me.dgvSelectedStudentLeave.AllowUserToOrderColumns = True
        Me.dgvSelectedStudentLeave.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSelectedStudentLeave.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSelectedStudentLeave.Location = New System.Drawing.Point(650, 111)
        Me.dgvSelectedStudentLeave.Name = "dgvSelectedStudentLeave"
        Me.dgvSelectedStudentLeave.ReadOnly = True
        Me.dgvSelectedStudentLeave.Size = New System.Drawing.Size(673, 353)
        Me.dgvSelectedStudentLeave.TabIndex = 2
        '
        'lblSelectedStudent_title
        '
        Me.lblSelectedStudent_title.AutoSize = True
        Me.lblSelectedStudent_title.Location = New System.Drawing.Point(650, 88)
        Me.lblSelectedStudent_title.Name = "lblSelectedStudent_title"
        Me.lblSelectedStudent_title.Size = New System.Drawing.Size(209, 20)
        Me.lblSelectedStudent_title.TabIndex = 3
        Me.lblSelectedStudent_title.Text = "Επιλεγμένος Μαθητής/τρια:"
        '
        'lblSelectedStudent
        '
        Me.lblSelectedStudent.AutoSize = True
        Me.lblSelectedStudent.Location = New System.Drawing.Point(865, 88)
        Me.lblSelectedStudent.Name = "lblSelectedStudent"
        Me.lblSelectedStudent.Size = New System.Drawing.Size(0, 20)
        Me.lblSelectedStudent.TabIndex = 4
        '
        'chkShowAllStudents
        '
        Me.chkShowAllStudents.AutoSize = True
        Me.chkShowAllStudents.Location = New System.Drawing.Point(654, 65)
        Me.chkShowAllStudents.Name = "chkShowAllStudents"
        Me.chkShowAllStudents.Size = New System.Drawing.Size(146, 24)
        Me.chkShowAllStudents.TabIndex = 5
        Me.chkShowAllStudents.Text = "Όλοι οι μαθητές"
        Me.chkShowAllStudents.UseVisualStyleBackColor = True
        '
        'frmStudentSmallLeave_Investigate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1335, 476)
        Me.Controls.Add(Me.chkShowAllStudents)
        Me.Controls.Add(Me.lblSelectedStudent)
        Me.Controls.Add(Me.lblSelectedStudent_title)
        Me.Controls.Add(Me.dgvSelectedStudentLeave)
        Me.Controls.Add(Me.dgvStudentWithLeaves)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtpTo)
        Me.Controls.Add(Me.dtpFrom)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmStudentSmallLeave_Investigate"
        Me.Text = "Διερεύνηση"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvStudentWithLeaves, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvSelectedStudentLeave, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dgvStudentWithLeaves As System.Windows.Forms.DataGridView
    Friend WithEvents dgvSelectedStudentLeave As System.Windows.Forms.DataGridView
    Friend WithEvents lblSelectedStudent_title As System.Windows.Forms.Label
    Friend WithEvents lblSelectedStudent As System.Windows.Forms.Label
    Friend WithEvents chkShowAllStudents As System.Windows.Forms.CheckBox
End Class
