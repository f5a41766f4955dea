<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintStudentTimeTable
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
        Me.tvStudents = New System.Windows.Forms.TreeView()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblNumberOfSelectedStudents = New System.Windows.Forms.Label()
        Me.rbByClass = New System.Windows.Forms.RadioButton()
        Me.rbByName = New System.Windows.Forms.RadioButton()
        Me.rbSpNeeds = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'tvStudents
        '
        Me.tvStudents.AllowDrop = True
        Me.tvStudents.CheckBoxes = True
        Me.tvStudents.Location = New System.Drawing.Point(20, 57)
        Me.tvStudents.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.tvStudents.Name = "tvStudents"
        Me.tvStudents.Size = New System.Drawing.Size(490, 500)
        Me.tvStudents.TabIndex = 8
        '
        'cmdPrint
        '
        Me.cmdPrint.Location = New System.Drawing.Point(519, 22)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(173, 34)
        Me.cmdPrint.TabIndex = 9
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(519, 62)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(173, 34)
        Me.cmdClose.TabIndex = 10
        Me.cmdClose.Text = "Επιστροφή"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(519, 99)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 20)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Επιλεγμένοι Μαθητές:"
        '
        'lblNumberOfSelectedStudents
        '
        Me.lblNumberOfSelectedStudents.Location = New System.Drawing.Point(519, 119)
        Me.lblNumberOfSelectedStudents.Name = "lblNumberOfSelectedStudents"
        Me.lblNumberOfSelectedStudents.Size = New System.Drawing.Size(168, 20)
        Me.lblNumberOfSelectedStudents.TabIndex = 11
        Me.lblNumberOfSelectedStudents.Text = "0"
        Me.lblNumberOfSelectedStudents.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rbByClass
        '
        Me.rbByClass.AutoSize = True
        Me.rbByClass.Checked = True
        Me.rbByClass.Location = New System.Drawing.Point(20, 22)
        Me.rbByClass.Name = "rbByClass"
        Me.rbByClass.Size = New System.Drawing.Size(113, 24)
        Me.rbByClass.TabIndex = 12
        Me.rbByClass.TabStop = True
        Me.rbByClass.Text = "Κατά Τμήμα"
        Me.rbByClass.UseVisualStyleBackColor = True
        '
        'rbByName
        '
        Me.rbByName.AutoSize = True
        Me.rbByName.Location = New System.Drawing.Point(152, 22)
        Me.rbByName.Name = "rbByName"
        Me.rbByName.Size = New System.Drawing.Size(113, 24)
        Me.rbByName.TabIndex = 12
        Me.rbByName.TabStop = True
        Me.rbByName.Text = "Αλφαβητικά"
        Me.rbByName.UseVisualStyleBackColor = True
        '
        'rbSpNeeds
        '
        Me.rbSpNeeds.AutoSize = True
        Me.rbSpNeeds.Location = New System.Drawing.Point(271, 22)
        Me.rbSpNeeds.Name = "rbSpNeeds"
        Me.rbSpNeeds.Size = New System.Drawing.Size(119, 24)
        Me.rbSpNeeds.TabIndex = 13
        Me.rbSpNeeds.TabStop = True
        Me.rbSpNeeds.Text = "Ειδική Αγωγή"
        Me.rbSpNeeds.UseVisualStyleBackColor = True
        '
        'frmPrintStudentTimeTable
        '
        Me.AcceptButton = Me.cmdPrint
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(704, 584)
        Me.Controls.Add(Me.rbSpNeeds)
        Me.Controls.Add(Me.rbByName)
        Me.Controls.Add(Me.rbByClass)
        Me.Controls.Add(Me.lblNumberOfSelectedStudents)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.tvStudents)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmPrintStudentTimeTable"
        Me.Text = "Εκτύπωση Προγράμματος μαθητή"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tvStudents As System.Windows.Forms.TreeView
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblNumberOfSelectedStudents As System.Windows.Forms.Label
    Friend WithEvents rbByClass As System.Windows.Forms.RadioButton
    Friend WithEvents rbByName As System.Windows.Forms.RadioButton
    Friend WithEvents rbSpNeeds As System.Windows.Forms.RadioButton
End Class
