<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmXronodiagramma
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
        Me.cbTetramino = New System.Windows.Forms.ComboBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpStart = New System.Windows.Forms.DateTimePicker()
        Me.dtpEnd = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbXronodiagrammaType = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.chkNoSchoolForStudents = New System.Windows.Forms.CheckBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.dgvCurrentSchedule = New System.Windows.Forms.DataGridView()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.chkEndDate = New System.Windows.Forms.CheckBox()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnCancelEdit = New System.Windows.Forms.Button()
        CType(Me.dgvCurrentSchedule, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cbTetramino
        '
        Me.cbTetramino.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTetramino.FormattingEnabled = True
        Me.cbTetramino.Location = New System.Drawing.Point(136, 6)
        Me.cbTetramino.Name = "cbTetramino"
        Me.cbTetramino.Size = New System.Drawing.Size(190, 28)
        Me.cbTetramino.TabIndex = 0
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(43, 75)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(1174, 82)
        Me.txtDescription.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(43, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Περιγραφή:"
        '
        'dtpStart
        '
        Me.dtpStart.Location = New System.Drawing.Point(43, 244)
        Me.dtpStart.Name = "dtpStart"
        Me.dtpStart.Size = New System.Drawing.Size(300, 26)
        Me.dtpStart.TabIndex = 3
        '
        'dtpEnd
        '
        Me.dtpEnd.Enabled = False
        Me.dtpEnd.Location = New System.Drawing.Point(418, 244)
        Me.dtpEnd.Name = "dtpEnd"
        Me.dtpEnd.Size = New System.Drawing.Size(300, 26)
        Me.dtpEnd.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(43, 221)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(161, 20)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Ημερομηνία Έναρξης"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(414, 221)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(245, 20)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Ημερομηνία Λήξης (Όπου Ισχύει)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(43, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(91, 20)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Τετράμηνο:"
        '
        'cbXronodiagrammaType
        '
        Me.cbXronodiagrammaType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbXronodiagrammaType.FormattingEnabled = True
        Me.cbXronodiagrammaType.Location = New System.Drawing.Point(107, 180)
        Me.cbXronodiagrammaType.Name = "cbXronodiagrammaType"
        Me.cbXronodiagrammaType.Size = New System.Drawing.Size(236, 28)
        Me.cbXronodiagrammaType.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(43, 183)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 20)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Τύπος:"
        '
        'chkNoSchoolForStudents
        '
        Me.chkNoSchoolForStudents.AutoSize = True
        Me.chkNoSchoolForStudents.Location = New System.Drawing.Point(47, 295)
        Me.chkNoSchoolForStudents.Name = "chkNoSchoolForStudents"
        Me.chkNoSchoolForStudents.Size = New System.Drawing.Size(168, 24)
        Me.chkNoSchoolForStudents.TabIndex = 7
        Me.chkNoSchoolForStudents.Text = "Αργία (για μαθητές)"
        Me.chkNoSchoolForStudents.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(43, 338)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(120, 30)
        Me.btnSave.TabIndex = 8
        Me.btnSave.Text = "Αποθήκευση"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'dgvCurrentSchedule
        '
        Me.dgvCurrentSchedule.AllowUserToAddRows = False
        Me.dgvCurrentSchedule.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvCurrentSchedule.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCurrentSchedule.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvCurrentSchedule.Location = New System.Drawing.Point(43, 397)
        Me.dgvCurrentSchedule.Name = "dgvCurrentSchedule"
        Me.dgvCurrentSchedule.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvCurrentSchedule.Size = New System.Drawing.Size(1174, 150)
        Me.dgvCurrentSchedule.TabIndex = 9
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(47, 553)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(120, 30)
        Me.btnDelete.TabIndex = 8
        Me.btnDelete.Text = "Διαγραφή"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'chkEndDate
        '
        Me.chkEndDate.AutoSize = True
        Me.chkEndDate.Location = New System.Drawing.Point(397, 253)
        Me.chkEndDate.Name = "chkEndDate"
        Me.chkEndDate.Size = New System.Drawing.Size(15, 14)
        Me.chkEndDate.TabIndex = 10
        Me.chkEndDate.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEdit.Location = New System.Drawing.Point(173, 553)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(120, 30)
        Me.btnEdit.TabIndex = 11
        Me.btnEdit.Text = "Επεξεργασία"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnCancelEdit
        '
        Me.btnCancelEdit.Location = New System.Drawing.Point(169, 338)
        Me.btnCancelEdit.Name = "btnCancelEdit"
        Me.btnCancelEdit.Size = New System.Drawing.Size(196, 30)
        Me.btnCancelEdit.TabIndex = 12
        Me.btnCancelEdit.Text = "Ακύρωση Επεξεργασίας"
        Me.btnCancelEdit.UseVisualStyleBackColor = True
        Me.btnCancelEdit.Visible = False
        '
        'frmXronodiagramma
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1229, 595)
        Me.Controls.Add(Me.btnCancelEdit)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.chkEndDate)
        Me.Controls.Add(Me.dgvCurrentSchedule)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.chkNoSchoolForStudents)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dtpEnd)
        Me.Controls.Add(Me.dtpStart)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbXronodiagrammaType)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.cbTetramino)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmXronodiagramma"
        Me.Text = "Χρονοδιάγραμμα"
        CType(Me.dgvCurrentSchedule, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cbTetramino As ComboBox
    Friend WithEvents txtDescription As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents dtpStart As DateTimePicker
    Friend WithEvents dtpEnd As DateTimePicker
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents cbXronodiagrammaType As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents chkNoSchoolForStudents As CheckBox
    Friend WithEvents btnSave As Button
    Friend WithEvents dgvCurrentSchedule As DataGridView
    Friend WithEvents btnDelete As Button
    Friend WithEvents chkEndDate As CheckBox
    Friend WithEvents btnEdit As Button
    Friend WithEvents btnCancelEdit As Button
End Class
