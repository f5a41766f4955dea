<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFaultReport_Solution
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
        Me.cbDeviceType = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtDeviceNameAsReported = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSerialNumber = New System.Windows.Forms.TextBox()
        Me.cbReportedProblem = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblRespondedTeacherName = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDiagnosedProblem = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtSolution = New System.Windows.Forms.TextBox()
        Me.dtpSolvedDate = New System.Windows.Forms.DateTimePicker()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.dtpTimeSpent = New System.Windows.Forms.DateTimePicker()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cbDeviceType
        '
        Me.cbDeviceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDeviceType.FormattingEnabled = True
        Me.cbDeviceType.Location = New System.Drawing.Point(21, 77)
        Me.cbDeviceType.Name = "cbDeviceType"
        Me.cbDeviceType.Size = New System.Drawing.Size(236, 28)
        Me.cbDeviceType.TabIndex = 11
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(17, 54)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(240, 20)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Τύπος Συσκευής/Προβλήματος:"
        '
        'txtDeviceNameAsReported
        '
        Me.txtDeviceNameAsReported.Location = New System.Drawing.Point(373, 77)
        Me.txtDeviceNameAsReported.Name = "txtDeviceNameAsReported"
        Me.txtDeviceNameAsReported.Size = New System.Drawing.Size(231, 26)
        Me.txtDeviceNameAsReported.TabIndex = 13
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(369, 54)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(235, 20)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Όνομα Συσκευής (Όπου ισχύει):"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(716, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(247, 20)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Σειριακός Αριθμός (Όπου ισχύει):"
        '
        'txtSerialNumber
        '
        Me.txtSerialNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSerialNumber.Location = New System.Drawing.Point(720, 77)
        Me.txtSerialNumber.Name = "txtSerialNumber"
        Me.txtSerialNumber.Size = New System.Drawing.Size(243, 26)
        Me.txtSerialNumber.TabIndex = 13
        '
        'cbReportedProblem
        '
        Me.cbReportedProblem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbReportedProblem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbReportedProblem.FormattingEnabled = True
        Me.cbReportedProblem.Location = New System.Drawing.Point(111, 120)
        Me.cbReportedProblem.Name = "cbReportedProblem"
        Me.cbReportedProblem.Size = New System.Drawing.Size(853, 28)
        Me.cbReportedProblem.TabIndex = 24
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(17, 123)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 20)
        Me.Label9.TabIndex = 23
        Me.Label9.Text = "Πρόβλημα:"
        '
        'lblRespondedTeacherName
        '
        Me.lblRespondedTeacherName.AutoSize = True
        Me.lblRespondedTeacherName.Location = New System.Drawing.Point(158, 23)
        Me.lblRespondedTeacherName.Name = "lblRespondedTeacherName"
        Me.lblRespondedTeacherName.Size = New System.Drawing.Size(131, 20)
        Me.lblRespondedTeacherName.TabIndex = 26
        Me.lblRespondedTeacherName.Text = "Όνομα Καθηγητή"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(135, 20)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "Όνομα Καθηγητή:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 163)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(163, 20)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "Πρόβλημα (Διάγνωση)"
        '
        'txtDiagnosedProblem
        '
        Me.txtDiagnosedProblem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDiagnosedProblem.Location = New System.Drawing.Point(189, 160)
        Me.txtDiagnosedProblem.Multiline = True
        Me.txtDiagnosedProblem.Name = "txtDiagnosedProblem"
        Me.txtDiagnosedProblem.Size = New System.Drawing.Size(775, 84)
        Me.txtDiagnosedProblem.TabIndex = 28
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(136, 253)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 20)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "Λύση"
        '
        'txtSolution
        '
        Me.txtSolution.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSolution.Location = New System.Drawing.Point(189, 250)
        Me.txtSolution.Multiline = True
        Me.txtSolution.Name = "txtSolution"
        Me.txtSolution.Size = New System.Drawing.Size(775, 84)
        Me.txtSolution.TabIndex = 28
        '
        'dtpSolvedDate
        '
        Me.dtpSolvedDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dtpSolvedDate.Location = New System.Drawing.Point(357, 343)
        Me.dtpSolvedDate.Name = "dtpSolvedDate"
        Me.dtpSolvedDate.Size = New System.Drawing.Size(323, 26)
        Me.dtpSolvedDate.TabIndex = 29
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(184, 348)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(167, 20)
        Me.Label7.TabIndex = 30
        Me.Label7.Text = "Ημερομηνία Επίλυσης"
        '
        'dtpTimeSpent
        '
        Me.dtpTimeSpent.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dtpTimeSpent.CustomFormat = "HH:mm"
        Me.dtpTimeSpent.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTimeSpent.Location = New System.Drawing.Point(357, 375)
        Me.dtpTimeSpent.Name = "dtpTimeSpent"
        Me.dtpTimeSpent.ShowUpDown = True
        Me.dtpTimeSpent.Size = New System.Drawing.Size(71, 26)
        Me.dtpTimeSpent.TabIndex = 29
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(166, 380)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(185, 20)
        Me.Label8.TabIndex = 30
        Me.Label8.Text = "Χρόνος Που Χρειάστηκε"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(844, 372)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(119, 37)
        Me.btnSave.TabIndex = 31
        Me.btnSave.Text = "Αποθήκευση"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(12, 372)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(119, 37)
        Me.btnCancel.TabIndex = 32
        Me.btnCancel.Text = "Επιστροφή"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Location = New System.Drawing.Point(844, 372)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(119, 37)
        Me.cmdDelete.TabIndex = 33
        Me.cmdDelete.Text = "Διαγραφή"
        Me.cmdDelete.UseVisualStyleBackColor = True
        Me.cmdDelete.Visible = False
        '
        'btnEdit
        '
        Me.btnEdit.Location = New System.Drawing.Point(720, 372)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(118, 37)
        Me.btnEdit.TabIndex = 34
        Me.btnEdit.Text = "Επεξεργασία"
        Me.btnEdit.UseVisualStyleBackColor = True
        Me.btnEdit.Visible = False
        '
        'frmFaultReport_Solution
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(1023, 419)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.dtpTimeSpent)
        Me.Controls.Add(Me.dtpSolvedDate)
        Me.Controls.Add(Me.txtSolution)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtDiagnosedProblem)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblRespondedTeacherName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbReportedProblem)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtSerialNumber)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtDeviceNameAsReported)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cbDeviceType)
        Me.Controls.Add(Me.Label5)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmFaultReport_Solution"
        Me.Text = "Προσθήκη Ενέργειας για την Επίλυση του προβλήματος"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cbDeviceType As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtDeviceNameAsReported As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents cbReportedProblem As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblRespondedTeacherName As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDiagnosedProblem As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSolution As System.Windows.Forms.TextBox
    Friend WithEvents dtpSolvedDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents dtpTimeSpent As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
End Class
