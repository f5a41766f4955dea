<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOrphanTests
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dgvEntryTeacher = New System.Windows.Forms.DataGridView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dgvNotRegisteredTeachers = New System.Windows.Forms.DataGridView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lbllftTeacher = New System.Windows.Forms.Label()
        Me.lblrghtTeacher = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmdReplace = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.chkAllTeachers = New System.Windows.Forms.CheckBox()
        CType(Me.dgvEntryTeacher, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvNotRegisteredTeachers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(13, 9)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(427, 44)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Τμήμα/Συνδιδασκαλία το οποίο φαίνεται να έχει αλλάξει όνομα"
        '
        'dgvEntryTeacher
        '
        Me.dgvEntryTeacher.AllowUserToAddRows = False
        Me.dgvEntryTeacher.AllowUserToDeleteRows = False
        Me.dgvEntryTeacher.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEntryTeacher.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvEntryTeacher.Location = New System.Drawing.Point(17, 56)
        Me.dgvEntryTeacher.Name = "dgvEntryTeacher"
        Me.dgvEntryTeacher.Size = New System.Drawing.Size(423, 295)
        Me.dgvEntryTeacher.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(493, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(457, 44)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Νέο όνομα Τμήματος/Συνδιδασκαλίας"
        '
        'dgvNotRegisteredTeachers
        '
        Me.dgvNotRegisteredTeachers.AllowUserToAddRows = False
        Me.dgvNotRegisteredTeachers.AllowUserToDeleteRows = False
        Me.dgvNotRegisteredTeachers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvNotRegisteredTeachers.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvNotRegisteredTeachers.Location = New System.Drawing.Point(497, 56)
        Me.dgvNotRegisteredTeachers.Name = "dgvNotRegisteredTeachers"
        Me.dgvNotRegisteredTeachers.Size = New System.Drawing.Size(453, 295)
        Me.dgvNotRegisteredTeachers.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(13, 363)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(216, 26)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Όπου εμφανίζεται το όνομα:"
        '
        'lbllftTeacher
        '
        Me.lbllftTeacher.AutoSize = True
        Me.lbllftTeacher.Location = New System.Drawing.Point(235, 363)
        Me.lbllftTeacher.Name = "lbllftTeacher"
        Me.lbllftTeacher.Size = New System.Drawing.Size(0, 20)
        Me.lbllftTeacher.TabIndex = 5
        '
        'lblrghtTeacher
        '
        Me.lblrghtTeacher.AutoSize = True
        Me.lblrghtTeacher.Location = New System.Drawing.Point(235, 389)
        Me.lblrghtTeacher.Name = "lblrghtTeacher"
        Me.lblrghtTeacher.Size = New System.Drawing.Size(0, 20)
        Me.lblrghtTeacher.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(13, 389)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(216, 26)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "να αλλάξει και να γίνει:"
        '
        'cmdReplace
        '
        Me.cmdReplace.Location = New System.Drawing.Point(17, 418)
        Me.cmdReplace.Name = "cmdReplace"
        Me.cmdReplace.Size = New System.Drawing.Size(159, 29)
        Me.cmdReplace.TabIndex = 8
        Me.cmdReplace.Text = "Αλλαγή"
        Me.cmdReplace.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(17, 453)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(159, 37)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Άκυρο"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'chkAllTeachers
        '
        Me.chkAllTeachers.AutoSize = True
        Me.chkAllTeachers.Location = New System.Drawing.Point(497, 363)
        Me.chkAllTeachers.Name = "chkAllTeachers"
        Me.chkAllTeachers.Size = New System.Drawing.Size(353, 24)
        Me.chkAllTeachers.TabIndex = 10
        Me.chkAllTeachers.Text = "Εμφάνιση όλων των Τμημάτων/Συνδιδασκαλιών"
        Me.chkAllTeachers.UseVisualStyleBackColor = True
        '
        'frmOrphanTests
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(962, 502)
        Me.Controls.Add(Me.chkAllTeachers)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdReplace)
        Me.Controls.Add(Me.lblrghtTeacher)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lbllftTeacher)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.dgvNotRegisteredTeachers)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dgvEntryTeacher)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmOrphanTests"
        Me.Text = "Ορφανές Καταχωρήσεις Τμημάτων/Συνδιδασκαλιών"
        CType(Me.dgvEntryTeacher, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvNotRegisteredTeachers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents dgvEntryTeacher As DataGridView
    Friend WithEvents Label2 As Label
    Friend WithEvents dgvNotRegisteredTeachers As DataGridView
    Friend WithEvents Label3 As Label
    Friend WithEvents lbllftTeacher As Label
    Friend WithEvents lblrghtTeacher As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents cmdReplace As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents chkAllTeachers As CheckBox
End Class
