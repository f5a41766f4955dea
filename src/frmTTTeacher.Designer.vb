<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTTTeacher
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgvTeachers = New System.Windows.Forms.DataGridView()
        Me.dgvTeacherProgram = New System.Windows.Forms.DataGridView()
        Me.lblTeacher = New System.Windows.Forms.Label()
        Me.lblTeacherName = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.lblRoom = New System.Windows.Forms.Label()
        Me.rbAlphaOrder = New System.Windows.Forms.RadioButton()
        Me.rbSpecOrder = New System.Windows.Forms.RadioButton()
        CType(Me.dgvTeachers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvTeacherProgram, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvTeachers
        '
        Me.dgvTeachers.AllowUserToAddRows = False
        Me.dgvTeachers.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.dgvTeachers.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvTeachers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvTeachers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTeachers.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvTeachers.Location = New System.Drawing.Point(18, 43)
        Me.dgvTeachers.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvTeachers.Name = "dgvTeachers"
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Bisque
        Me.dgvTeachers.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvTeachers.Size = New System.Drawing.Size(299, 527)
        Me.dgvTeachers.TabIndex = 0
        '
        'dgvTeacherProgram
        '
        Me.dgvTeacherProgram.AllowUserToAddRows = False
        Me.dgvTeacherProgram.AllowUserToResizeRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Beige
        Me.dgvTeacherProgram.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvTeacherProgram.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvTeacherProgram.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTeacherProgram.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvTeacherProgram.Location = New System.Drawing.Point(325, 43)
        Me.dgvTeacherProgram.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvTeacherProgram.Name = "dgvTeacherProgram"
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.Bisque
        Me.dgvTeacherProgram.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvTeacherProgram.Size = New System.Drawing.Size(1032, 527)
        Me.dgvTeacherProgram.TabIndex = 1
        '
        'lblTeacher
        '
        Me.lblTeacher.AutoSize = True
        Me.lblTeacher.Location = New System.Drawing.Point(325, 18)
        Me.lblTeacher.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTeacher.Name = "lblTeacher"
        Me.lblTeacher.Size = New System.Drawing.Size(0, 20)
        Me.lblTeacher.TabIndex = 2
        '
        'lblTeacherName
        '
        Me.lblTeacherName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTeacherName.AutoSize = True
        Me.lblTeacherName.Location = New System.Drawing.Point(325, 575)
        Me.lblTeacherName.Name = "lblTeacherName"
        Me.lblTeacherName.Size = New System.Drawing.Size(131, 20)
        Me.lblTeacherName.TabIndex = 3
        Me.lblTeacherName.Text = "Όνομα Καθηγητή"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(462, 575)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(158, 20)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Τελευταία Εμφάνιση:"
        '
        'lblDate
        '
        Me.lblDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDate.AutoSize = True
        Me.lblDate.Location = New System.Drawing.Point(648, 575)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(94, 20)
        Me.lblDate.TabIndex = 5
        Me.lblDate.Text = "Ημερομηνία"
        '
        'lblRoom
        '
        Me.lblRoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblRoom.AutoSize = True
        Me.lblRoom.Location = New System.Drawing.Point(832, 575)
        Me.lblRoom.Name = "lblRoom"
        Me.lblRoom.Size = New System.Drawing.Size(69, 20)
        Me.lblRoom.TabIndex = 7
        Me.lblRoom.Text = "Αίθουσα"
        '
        'rbAlphaOrder
        '
        Me.rbAlphaOrder.AutoSize = True
        Me.rbAlphaOrder.Checked = True
        Me.rbAlphaOrder.Location = New System.Drawing.Point(18, 14)
        Me.rbAlphaOrder.Name = "rbAlphaOrder"
        Me.rbAlphaOrder.Size = New System.Drawing.Size(113, 24)
        Me.rbAlphaOrder.TabIndex = 8
        Me.rbAlphaOrder.TabStop = True
        Me.rbAlphaOrder.Text = "Αλφαβητικά"
        Me.rbAlphaOrder.UseVisualStyleBackColor = True
        '
        'rbSpecOrder
        '
        Me.rbSpecOrder.AutoSize = True
        Me.rbSpecOrder.Location = New System.Drawing.Point(168, 14)
        Me.rbSpecOrder.Name = "rbSpecOrder"
        Me.rbSpecOrder.Size = New System.Drawing.Size(149, 24)
        Me.rbSpecOrder.TabIndex = 9
        Me.rbSpecOrder.TabStop = True
        Me.rbSpecOrder.Text = "Κατά Ειδικότητα"
        Me.rbSpecOrder.UseVisualStyleBackColor = True
        '
        'frmTTTeacher
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1370, 613)
        Me.Controls.Add(Me.rbSpecOrder)
        Me.Controls.Add(Me.rbAlphaOrder)
        Me.Controls.Add(Me.lblRoom)
        Me.Controls.Add(Me.lblDate)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblTeacherName)
        Me.Controls.Add(Me.lblTeacher)
        Me.Controls.Add(Me.dgvTeacherProgram)
        Me.Controls.Add(Me.dgvTeachers)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmTTTeacher"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Καθηγητές"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvTeachers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvTeacherProgram, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvTeachers As System.Windows.Forms.DataGridView
    Friend WithEvents dgvTeacherProgram As System.Windows.Forms.DataGridView
    Friend WithEvents lblTeacher As System.Windows.Forms.Label
    Friend WithEvents lblTeacherName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents lblRoom As System.Windows.Forms.Label
    Friend WithEvents rbAlphaOrder As System.Windows.Forms.RadioButton
    Friend WithEvents rbSpecOrder As System.Windows.Forms.RadioButton
End Class
