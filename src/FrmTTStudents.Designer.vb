<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTTStudents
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
        Me.rbClass = New System.Windows.Forms.RadioButton
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker
        Me.cmbClass = New System.Windows.Forms.ComboBox
        Me.rbStudent = New System.Windows.Forms.RadioButton
        Me.cmbStudent = New System.Windows.Forms.ComboBox
        Me.rbamstnm = New System.Windows.Forms.RadioButton
        Me.cmbClassB = New System.Windows.Forms.ComboBox
        Me.cmbPeriod = New System.Windows.Forms.ComboBox
        Me.txtAM = New System.Windows.Forms.TextBox
        Me.cmbStudentname = New System.Windows.Forms.ComboBox
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rbClass
        '
        Me.rbClass.AutoSize = True
        Me.rbClass.BackColor = System.Drawing.Color.Turquoise
        Me.rbClass.Location = New System.Drawing.Point(20, 57)
        Me.rbClass.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbClass.Name = "rbClass"
        Me.rbClass.Size = New System.Drawing.Size(184, 24)
        Me.rbClass.TabIndex = 0
        Me.rbClass.TabStop = True
        Me.rbClass.Text = "Αναζήτηση τμήματος"
        Me.rbClass.UseVisualStyleBackColor = False
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(20, 14)
        Me.DateTimePicker1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(298, 26)
        Me.DateTimePicker1.TabIndex = 1
        '
        'cmbClass
        '
        Me.cmbClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClass.FormattingEnabled = True
        Me.cmbClass.Location = New System.Drawing.Point(228, 55)
        Me.cmbClass.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbClass.Name = "cmbClass"
        Me.cmbClass.Size = New System.Drawing.Size(91, 28)
        Me.cmbClass.TabIndex = 2
        '
        'rbStudent
        '
        Me.rbStudent.AutoSize = True
        Me.rbStudent.Location = New System.Drawing.Point(426, 21)
        Me.rbStudent.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbStudent.Name = "rbStudent"
        Me.rbStudent.Size = New System.Drawing.Size(296, 24)
        Me.rbStudent.TabIndex = 3
        Me.rbStudent.TabStop = True
        Me.rbStudent.Text = "Αναζήτηση μαθητή με βάση το όνομα"
        Me.rbStudent.UseVisualStyleBackColor = True
        '
        'cmbStudent
        '
        Me.cmbStudent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStudent.Enabled = False
        Me.cmbStudent.FormattingEnabled = True
        Me.cmbStudent.Location = New System.Drawing.Point(520, 56)
        Me.cmbStudent.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbStudent.Name = "cmbStudent"
        Me.cmbStudent.Size = New System.Drawing.Size(298, 28)
        Me.cmbStudent.TabIndex = 4
        '
        'rbamstnm
        '
        Me.rbamstnm.AutoSize = True
        Me.rbamstnm.Location = New System.Drawing.Point(842, 21)
        Me.rbamstnm.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbamstnm.Name = "rbamstnm"
        Me.rbamstnm.Size = New System.Drawing.Size(400, 24)
        Me.rbamstnm.TabIndex = 7
        Me.rbamstnm.TabStop = True
        Me.rbamstnm.Text = "Αναζήτηση με βάση τον αριθμό μητρώου ή το όνομα"
        Me.rbamstnm.UseVisualStyleBackColor = True
        '
        'cmbClassB
        '
        Me.cmbClassB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClassB.FormattingEnabled = True
        Me.cmbClassB.Location = New System.Drawing.Point(426, 56)
        Me.cmbClassB.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbClassB.Name = "cmbClassB"
        Me.cmbClassB.Size = New System.Drawing.Size(84, 28)
        Me.cmbClassB.TabIndex = 8
        '
        'cmbPeriod
        '
        Me.cmbPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPeriod.FormattingEnabled = True
        Me.cmbPeriod.Location = New System.Drawing.Point(327, 55)
        Me.cmbPeriod.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbPeriod.Name = "cmbPeriod"
        Me.cmbPeriod.Size = New System.Drawing.Size(91, 28)
        Me.cmbPeriod.TabIndex = 10
        '
        'txtAM
        '
        Me.txtAM.Location = New System.Drawing.Point(842, 56)
        Me.txtAM.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtAM.Name = "txtAM"
        Me.txtAM.Size = New System.Drawing.Size(148, 26)
        Me.txtAM.TabIndex = 12
        '
        'cmbStudentname
        '
        Me.cmbStudentname.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStudentname.FormattingEnabled = True
        Me.cmbStudentname.Location = New System.Drawing.Point(1008, 56)
        Me.cmbStudentname.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbStudentname.Name = "cmbStudentname"
        Me.cmbStudentname.Size = New System.Drawing.Size(337, 28)
        Me.cmbStudentname.TabIndex = 13
        '
        'cmdPrint
        '
        Me.cmdPrint.Location = New System.Drawing.Point(327, 10)
        Me.cmdPrint.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(91, 35)
        Me.cmdPrint.TabIndex = 14
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView1.Location = New System.Drawing.Point(20, 108)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(1333, 580)
        Me.DataGridView1.TabIndex = 15
        Me.DataGridView1.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Turquoise
        Me.Label1.Location = New System.Drawing.Point(12, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(407, 45)
        Me.Label1.TabIndex = 16
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.LightSeaGreen
        Me.Label2.Location = New System.Drawing.Point(422, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(407, 45)
        Me.Label2.TabIndex = 17
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.MediumTurquoise
        Me.Label3.Location = New System.Drawing.Point(838, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(515, 45)
        Me.Label3.TabIndex = 18
        '
        'FrmTTStudents
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1370, 705)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmbStudentname)
        Me.Controls.Add(Me.txtAM)
        Me.Controls.Add(Me.cmbPeriod)
        Me.Controls.Add(Me.cmbClassB)
        Me.Controls.Add(Me.rbamstnm)
        Me.Controls.Add(Me.cmbStudent)
        Me.Controls.Add(Me.rbStudent)
        Me.Controls.Add(Me.cmbClass)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Controls.Add(Me.rbClass)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FrmTTStudents"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Μαθητές"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rbClass As System.Windows.Forms.RadioButton
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmbClass As System.Windows.Forms.ComboBox
    Friend WithEvents rbStudent As System.Windows.Forms.RadioButton
    Friend WithEvents cmbStudent As System.Windows.Forms.ComboBox
    Friend WithEvents rbamstnm As System.Windows.Forms.RadioButton
    Friend WithEvents cmbClassB As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPeriod As System.Windows.Forms.ComboBox
    Friend WithEvents txtAM As System.Windows.Forms.TextBox
    Friend WithEvents cmbStudentname As System.Windows.Forms.ComboBox
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
