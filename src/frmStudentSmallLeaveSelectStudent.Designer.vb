<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStudentSmallLeaveSelectStudent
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
        Me.chklbStudents = New System.Windows.Forms.CheckedListBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.chkOnlyMe = New System.Windows.Forms.CheckBox()
        Me.rbSynd = New System.Windows.Forms.RadioButton()
        Me.rbClasses = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dgvClassesSynd = New System.Windows.Forms.DataGridView()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtOffenders = New System.Windows.Forms.TextBox()
        CType(Me.dgvClassesSynd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chklbStudents
        '
        Me.chklbStudents.FormattingEnabled = True
        Me.chklbStudents.Location = New System.Drawing.Point(391, 71)
        Me.chklbStudents.Name = "chklbStudents"
        Me.chklbStudents.Size = New System.Drawing.Size(486, 235)
        Me.chklbStudents.TabIndex = 22
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(12, 443)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(118, 42)
        Me.cmdCancel.TabIndex = 21
        Me.cmdCancel.Text = "Ακύρωση"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(765, 443)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(112, 42)
        Me.cmdOK.TabIndex = 20
        Me.cmdOK.Text = "ΟΚ"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'chkOnlyMe
        '
        Me.chkOnlyMe.AutoSize = True
        Me.chkOnlyMe.Checked = True
        Me.chkOnlyMe.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOnlyMe.Location = New System.Drawing.Point(12, 39)
        Me.chkOnlyMe.Name = "chkOnlyMe"
        Me.chkOnlyMe.Size = New System.Drawing.Size(341, 24)
        Me.chkOnlyMe.TabIndex = 19
        Me.chkOnlyMe.Text = "Μόνο τμήματα/συνδιδασκαλίες που διδάσκω"
        Me.chkOnlyMe.UseVisualStyleBackColor = True
        '
        'rbSynd
        '
        Me.rbSynd.AutoSize = True
        Me.rbSynd.Location = New System.Drawing.Point(108, 12)
        Me.rbSynd.Name = "rbSynd"
        Me.rbSynd.Size = New System.Drawing.Size(141, 24)
        Me.rbSynd.TabIndex = 18
        Me.rbSynd.TabStop = True
        Me.rbSynd.Text = "Συνδιδασκαλίες"
        Me.rbSynd.UseVisualStyleBackColor = True
        '
        'rbClasses
        '
        Me.rbClasses.AutoSize = True
        Me.rbClasses.Location = New System.Drawing.Point(12, 12)
        Me.rbClasses.Name = "rbClasses"
        Me.rbClasses.Size = New System.Drawing.Size(90, 24)
        Me.rbClasses.TabIndex = 17
        Me.rbClasses.TabStop = True
        Me.rbClasses.Text = "Τμήματα"
        Me.rbClasses.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(387, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(165, 20)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Επιλέξτε Μαθητή(ές)"
        '
        'dgvClassesSynd
        '
        Me.dgvClassesSynd.AllowUserToAddRows = False
        Me.dgvClassesSynd.AllowUserToDeleteRows = False
        Me.dgvClassesSynd.AllowUserToOrderColumns = True
        Me.dgvClassesSynd.AllowUserToResizeColumns = False
        Me.dgvClassesSynd.AllowUserToResizeRows = False
        Me.dgvClassesSynd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvClassesSynd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvClassesSynd.Location = New System.Drawing.Point(12, 71)
        Me.dgvClassesSynd.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvClassesSynd.Name = "dgvClassesSynd"
        Me.dgvClassesSynd.Size = New System.Drawing.Size(341, 231)
        Me.dgvClassesSynd.TabIndex = 15
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(154, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(143, 20)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Στοιχεία Μαθητών:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(106, 20)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Αρ. Μαθητών:"
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Location = New System.Drawing.Point(120, 22)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(18, 20)
        Me.lblCount.TabIndex = 12
        Me.lblCount.Text = "0"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtOffenders)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.lblCount)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 312)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(865, 125)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Μαθητές για τους οποίους θα γίνει καταγγελία:"
        '
        'txtOffenders
        '
        Me.txtOffenders.Location = New System.Drawing.Point(304, 26)
        Me.txtOffenders.Multiline = True
        Me.txtOffenders.Name = "txtOffenders"
        Me.txtOffenders.ReadOnly = True
        Me.txtOffenders.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOffenders.Size = New System.Drawing.Size(555, 93)
        Me.txtOffenders.TabIndex = 14
        '
        'frmStudentSmallLeaveSelectStudent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(889, 498)
        Me.Controls.Add(Me.chklbStudents)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkOnlyMe)
        Me.Controls.Add(Me.rbSynd)
        Me.Controls.Add(Me.rbClasses)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dgvClassesSynd)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmStudentSmallLeaveSelectStudent"
        Me.Text = "Επιλογή Μαθητών"
        CType(Me.dgvClassesSynd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chklbStudents As System.Windows.Forms.CheckedListBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkOnlyMe As System.Windows.Forms.CheckBox
    Friend WithEvents rbSynd As System.Windows.Forms.RadioButton
    Friend WithEvents rbClasses As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dgvClassesSynd As System.Windows.Forms.DataGridView
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtOffenders As System.Windows.Forms.TextBox
End Class
