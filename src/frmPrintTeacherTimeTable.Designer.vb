<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintTeacherTimeTable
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
        Me.lblNumberOfSelectedStudents = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.tvTeachers = New System.Windows.Forms.TreeView()
        Me.rbName = New System.Windows.Forms.RadioButton()
        Me.rbSpecialty = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'lblNumberOfSelectedStudents
        '
        Me.lblNumberOfSelectedStudents.Location = New System.Drawing.Point(518, 124)
        Me.lblNumberOfSelectedStudents.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNumberOfSelectedStudents.Name = "lblNumberOfSelectedStudents"
        Me.lblNumberOfSelectedStudents.Size = New System.Drawing.Size(173, 31)
        Me.lblNumberOfSelectedStudents.TabIndex = 15
        Me.lblNumberOfSelectedStudents.Text = "0"
        Me.lblNumberOfSelectedStudents.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(519, 104)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(181, 20)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Επιλεγμένοι Καθηγητές:"
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(518, 65)
        Me.cmdClose.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(173, 34)
        Me.cmdClose.TabIndex = 14
        Me.cmdClose.Text = "Επιστροφή"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Location = New System.Drawing.Point(518, 21)
        Me.cmdPrint.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(173, 34)
        Me.cmdPrint.TabIndex = 13
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'tvTeachers
        '
        Me.tvTeachers.AllowDrop = True
        Me.tvTeachers.CheckBoxes = True
        Me.tvTeachers.Location = New System.Drawing.Point(18, 60)
        Me.tvTeachers.Margin = New System.Windows.Forms.Padding(9, 12, 9, 12)
        Me.tvTeachers.Name = "tvTeachers"
        Me.tvTeachers.Size = New System.Drawing.Size(490, 496)
        Me.tvTeachers.TabIndex = 12
        '
        'rbName
        '
        Me.rbName.AutoSize = True
        Me.rbName.Checked = True
        Me.rbName.Location = New System.Drawing.Point(18, 21)
        Me.rbName.Name = "rbName"
        Me.rbName.Size = New System.Drawing.Size(113, 24)
        Me.rbName.TabIndex = 17
        Me.rbName.TabStop = True
        Me.rbName.Text = "Αλφαβητικά"
        Me.rbName.UseVisualStyleBackColor = True
        '
        'rbSpecialty
        '
        Me.rbSpecialty.AutoSize = True
        Me.rbSpecialty.Location = New System.Drawing.Point(137, 21)
        Me.rbSpecialty.Name = "rbSpecialty"
        Me.rbSpecialty.Size = New System.Drawing.Size(149, 24)
        Me.rbSpecialty.TabIndex = 18
        Me.rbSpecialty.Text = "Κατά Ειδικότητα"
        Me.rbSpecialty.UseVisualStyleBackColor = True
        '
        'frmPrintTeacherTimeTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(704, 584)
        Me.Controls.Add(Me.rbSpecialty)
        Me.Controls.Add(Me.rbName)
        Me.Controls.Add(Me.lblNumberOfSelectedStudents)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.tvTeachers)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmPrintTeacherTimeTable"
        Me.Text = "Εκτύπωση Προγράμματος Καθηγητή"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblNumberOfSelectedStudents As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents tvTeachers As System.Windows.Forms.TreeView
    Friend WithEvents rbName As System.Windows.Forms.RadioButton
    Friend WithEvents rbSpecialty As System.Windows.Forms.RadioButton
End Class
