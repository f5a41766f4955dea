<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearchTeacherContacts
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
        Me.cmdSMSPreview = New System.Windows.Forms.Button()
        Me.lblSubjectCount = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdExportToExcel = New System.Windows.Forms.Button()
        Me.dgvResults = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbTeachers = New System.Windows.Forms.ComboBox()
        Me.chklbDays = New System.Windows.Forms.CheckedListBox()
        Me.rbRooms = New System.Windows.Forms.RadioButton()
        Me.rbStudents = New System.Windows.Forms.RadioButton()
        CType(Me.dgvResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdSMSPreview
        '
        Me.cmdSMSPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSMSPreview.Location = New System.Drawing.Point(369, 245)
        Me.cmdSMSPreview.Name = "cmdSMSPreview"
        Me.cmdSMSPreview.Size = New System.Drawing.Size(175, 37)
        Me.cmdSMSPreview.TabIndex = 33
        Me.cmdSMSPreview.Text = "Προεπισκόπηση SMS"
        Me.cmdSMSPreview.UseVisualStyleBackColor = True
        Me.cmdSMSPreview.Visible = False
        '
        'lblSubjectCount
        '
        Me.lblSubjectCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSubjectCount.AutoSize = True
        Me.lblSubjectCount.Location = New System.Drawing.Point(180, 262)
        Me.lblSubjectCount.Name = "lblSubjectCount"
        Me.lblSubjectCount.Size = New System.Drawing.Size(18, 20)
        Me.lblSubjectCount.TabIndex = 32
        Me.lblSubjectCount.Text = "0"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 262)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 20)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Σύνολο Μαθητών:"
        '
        'cmdExportToExcel
        '
        Me.cmdExportToExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExportToExcel.Location = New System.Drawing.Point(550, 245)
        Me.cmdExportToExcel.Name = "cmdExportToExcel"
        Me.cmdExportToExcel.Size = New System.Drawing.Size(155, 37)
        Me.cmdExportToExcel.TabIndex = 30
        Me.cmdExportToExcel.Text = "Εξαγωγή σε Excel"
        Me.cmdExportToExcel.UseVisualStyleBackColor = True
        '
        'dgvResults
        '
        Me.dgvResults.AllowUserToAddRows = False
        Me.dgvResults.AllowUserToDeleteRows = False
        Me.dgvResults.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvResults.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvResults.Location = New System.Drawing.Point(12, 127)
        Me.dgvResults.Name = "dgvResults"
        Me.dgvResults.Size = New System.Drawing.Size(693, 112)
        Me.dgvResults.TabIndex = 29
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(151, 20)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Επιλέξτε Καθηγητή"
        '
        'cmbTeachers
        '
        Me.cmbTeachers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTeachers.FormattingEnabled = True
        Me.cmbTeachers.Location = New System.Drawing.Point(12, 32)
        Me.cmbTeachers.Name = "cmbTeachers"
        Me.cmbTeachers.Size = New System.Drawing.Size(310, 28)
        Me.cmbTeachers.TabIndex = 27
        '
        'chklbDays
        '
        Me.chklbDays.CheckOnClick = True
        Me.chklbDays.FormattingEnabled = True
        Me.chklbDays.Items.AddRange(New Object() {"Δευτέρα", "Τρίτη", "Τετάρτη", "Πέμπτη", "Παρασκευή"})
        Me.chklbDays.Location = New System.Drawing.Point(12, 96)
        Me.chklbDays.MultiColumn = True
        Me.chklbDays.Name = "chklbDays"
        Me.chklbDays.Size = New System.Drawing.Size(693, 25)
        Me.chklbDays.TabIndex = 34
        '
        'rbRooms
        '
        Me.rbRooms.AutoSize = True
        Me.rbRooms.Location = New System.Drawing.Point(115, 66)
        Me.rbRooms.Name = "rbRooms"
        Me.rbRooms.Size = New System.Drawing.Size(95, 24)
        Me.rbRooms.TabIndex = 36
        Me.rbRooms.TabStop = True
        Me.rbRooms.Text = "Αίθουσες"
        Me.rbRooms.UseVisualStyleBackColor = True
        '
        'rbStudents
        '
        Me.rbStudents.AutoSize = True
        Me.rbStudents.Checked = True
        Me.rbStudents.Location = New System.Drawing.Point(16, 66)
        Me.rbStudents.Name = "rbStudents"
        Me.rbStudents.Size = New System.Drawing.Size(93, 24)
        Me.rbStudents.TabIndex = 35
        Me.rbStudents.TabStop = True
        Me.rbStudents.Text = "Μαθητές"
        Me.rbStudents.UseVisualStyleBackColor = True
        '
        'frmSearchTeacherContacts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(717, 291)
        Me.Controls.Add(Me.rbRooms)
        Me.Controls.Add(Me.rbStudents)
        Me.Controls.Add(Me.chklbDays)
        Me.Controls.Add(Me.cmdSMSPreview)
        Me.Controls.Add(Me.lblSubjectCount)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdExportToExcel)
        Me.Controls.Add(Me.dgvResults)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbTeachers)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmSearchTeacherContacts"
        Me.Text = "Επαφές Καθηγητή"
        CType(Me.dgvResults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdSMSPreview As System.Windows.Forms.Button
    Friend WithEvents lblSubjectCount As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdExportToExcel As System.Windows.Forms.Button
    Friend WithEvents dgvResults As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbTeachers As System.Windows.Forms.ComboBox
    Friend WithEvents chklbDays As System.Windows.Forms.CheckedListBox
    Friend WithEvents rbRooms As System.Windows.Forms.RadioButton
    Friend WithEvents rbStudents As System.Windows.Forms.RadioButton
End Class
