<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmViewEditSpecialDuties
    Inherits System.Windows.Forms.Form

    'Overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.rbTeachers = New System.Windows.Forms.RadioButton()
        Me.rbClasses = New System.Windows.Forms.RadioButton()
        Me.dgvTeachersClasses = New System.Windows.Forms.DataGridView()
        Me.lblSpecialDutiesTitle = New System.Windows.Forms.Label()
        Me.dgvTeacherClassSpecialDuties = New System.Windows.Forms.DataGridView()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lblDeleteAllDutiesFromTeacher = New System.Windows.Forms.Label()
        Me.lblDeleteExtraDutyFromTeacher = New System.Windows.Forms.Label()
        Me.cbTeacher = New System.Windows.Forms.ComboBox()
        Me.cmdAddSpecialDuties = New System.Windows.Forms.Button()
        Me.llblApproveOrNot = New System.Windows.Forms.LinkLabel()
        CType(Me.dgvTeachersClasses, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvTeacherClassSpecialDuties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rbTeachers
        '
        Me.rbTeachers.AutoSize = True
        Me.rbTeachers.Location = New System.Drawing.Point(20, 20)
        Me.rbTeachers.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbTeachers.Name = "rbTeachers"
        Me.rbTeachers.Size = New System.Drawing.Size(106, 24)
        Me.rbTeachers.TabIndex = 0
        Me.rbTeachers.Text = "Καθηγητές"
        Me.rbTeachers.UseVisualStyleBackColor = True
        '
        'rbClasses
        '
        Me.rbClasses.AutoSize = True
        Me.rbClasses.Location = New System.Drawing.Point(158, 20)
        Me.rbClasses.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbClasses.Name = "rbClasses"
        Me.rbClasses.Size = New System.Drawing.Size(162, 24)
        Me.rbClasses.TabIndex = 1
        Me.rbClasses.Text = "Τμήματα/Αίθουσες"
        Me.rbClasses.UseVisualStyleBackColor = True
        '
        'dgvTeachersClasses
        '
        Me.dgvTeachersClasses.AllowUserToAddRows = False
        Me.dgvTeachersClasses.AllowUserToDeleteRows = False
        Me.dgvTeachersClasses.AllowUserToResizeColumns = False
        Me.dgvTeachersClasses.AllowUserToResizeRows = False
        Me.dgvTeachersClasses.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvTeachersClasses.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTeachersClasses.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvTeachersClasses.Location = New System.Drawing.Point(20, 52)
        Me.dgvTeachersClasses.Name = "dgvTeachersClasses"
        Me.dgvTeachersClasses.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvTeachersClasses.Size = New System.Drawing.Size(300, 369)
        Me.dgvTeachersClasses.TabIndex = 2
        '
        'lblSpecialDutiesTitle
        '
        Me.lblSpecialDutiesTitle.AutoSize = True
        Me.lblSpecialDutiesTitle.Location = New System.Drawing.Point(322, 24)
        Me.lblSpecialDutiesTitle.Name = "lblSpecialDutiesTitle"
        Me.lblSpecialDutiesTitle.Size = New System.Drawing.Size(0, 20)
        Me.lblSpecialDutiesTitle.TabIndex = 3
        '
        'dgvTeacherClassSpecialDuties
        '
        Me.dgvTeacherClassSpecialDuties.AllowUserToAddRows = False
        Me.dgvTeacherClassSpecialDuties.AllowUserToDeleteRows = False
        Me.dgvTeacherClassSpecialDuties.AllowUserToResizeColumns = False
        Me.dgvTeacherClassSpecialDuties.AllowUserToResizeRows = False
        Me.dgvTeacherClassSpecialDuties.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvTeacherClassSpecialDuties.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTeacherClassSpecialDuties.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvTeacherClassSpecialDuties.Location = New System.Drawing.Point(326, 52)
        Me.dgvTeacherClassSpecialDuties.Name = "dgvTeacherClassSpecialDuties"
        Me.dgvTeacherClassSpecialDuties.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvTeacherClassSpecialDuties.Size = New System.Drawing.Size(510, 369)
        Me.dgvTeacherClassSpecialDuties.TabIndex = 4
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.Location = New System.Drawing.Point(728, 504)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(108, 39)
        Me.cmdPrint.TabIndex = 5
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(20, 504)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(106, 38)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Επιστροφή"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lblDeleteAllDutiesFromTeacher
        '
        Me.lblDeleteAllDutiesFromTeacher.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDeleteAllDutiesFromTeacher.AutoSize = True
        Me.lblDeleteAllDutiesFromTeacher.Location = New System.Drawing.Point(16, 424)
        Me.lblDeleteAllDutiesFromTeacher.Name = "lblDeleteAllDutiesFromTeacher"
        Me.lblDeleteAllDutiesFromTeacher.Size = New System.Drawing.Size(727, 20)
        Me.lblDeleteAllDutiesFromTeacher.TabIndex = 7
        Me.lblDeleteAllDutiesFromTeacher.Text = "Πατήστε διπλό κλικ στο όνομα του καθηγητή για να διαγράψετε όλα τα επιπρόσθετα κα" &
    "θήκοντά του."
        '
        'lblDeleteExtraDutyFromTeacher
        '
        Me.lblDeleteExtraDutyFromTeacher.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDeleteExtraDutyFromTeacher.AutoSize = True
        Me.lblDeleteExtraDutyFromTeacher.Location = New System.Drawing.Point(16, 449)
        Me.lblDeleteExtraDutyFromTeacher.Name = "lblDeleteExtraDutyFromTeacher"
        Me.lblDeleteExtraDutyFromTeacher.Size = New System.Drawing.Size(647, 20)
        Me.lblDeleteExtraDutyFromTeacher.TabIndex = 8
        Me.lblDeleteExtraDutyFromTeacher.Text = "Πατήστε διπλό κλικ σε ένα επιπρόσθετο καθήκον για να το διαγράψετε από τον καθηγη" &
    "τή."
        '
        'cbTeacher
        '
        Me.cbTeacher.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cbTeacher.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbTeacher.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTeacher.FormattingEnabled = True
        Me.cbTeacher.Location = New System.Drawing.Point(409, 510)
        Me.cbTeacher.Name = "cbTeacher"
        Me.cbTeacher.Size = New System.Drawing.Size(250, 28)
        Me.cbTeacher.TabIndex = 9
        Me.cbTeacher.Visible = False
        '
        'cmdAddSpecialDuties
        '
        Me.cmdAddSpecialDuties.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdAddSpecialDuties.Location = New System.Drawing.Point(217, 497)
        Me.cmdAddSpecialDuties.Name = "cmdAddSpecialDuties"
        Me.cmdAddSpecialDuties.Size = New System.Drawing.Size(186, 53)
        Me.cmdAddSpecialDuties.TabIndex = 10
        Me.cmdAddSpecialDuties.Text = "Επεξεργασία Καθηκόντων Καθηγητή"
        Me.cmdAddSpecialDuties.UseVisualStyleBackColor = True
        Me.cmdAddSpecialDuties.Visible = False
        '
        'llblApproveOrNot
        '
        Me.llblApproveOrNot.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.llblApproveOrNot.AutoSize = True
        Me.llblApproveOrNot.Location = New System.Drawing.Point(16, 469)
        Me.llblApproveOrNot.Name = "llblApproveOrNot"
        Me.llblApproveOrNot.Size = New System.Drawing.Size(575, 20)
        Me.llblApproveOrNot.TabIndex = 11
        Me.llblApproveOrNot.TabStop = True
        Me.llblApproveOrNot.Text = "Πατήστε εδώ για να εγκρίνετε/αναιρέσετε την έγκριση σε επιπρόσθετο καθήκον."
        '
        'frmViewEditSpecialDuties
        '
        Me.AcceptButton = Me.cmdPrint
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(848, 562)
        Me.Controls.Add(Me.llblApproveOrNot)
        Me.Controls.Add(Me.cmdAddSpecialDuties)
        Me.Controls.Add(Me.cbTeacher)
        Me.Controls.Add(Me.lblDeleteExtraDutyFromTeacher)
        Me.Controls.Add(Me.lblDeleteAllDutiesFromTeacher)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.dgvTeacherClassSpecialDuties)
        Me.Controls.Add(Me.lblSpecialDutiesTitle)
        Me.Controls.Add(Me.dgvTeachersClasses)
        Me.Controls.Add(Me.rbClasses)
        Me.Controls.Add(Me.rbTeachers)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimumSize = New System.Drawing.Size(820, 600)
        Me.Name = "frmViewEditSpecialDuties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Προβολή/Επεξεργασία Πρόσθετων Καθηκόντων"
        CType(Me.dgvTeachersClasses, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvTeacherClassSpecialDuties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rbTeachers As Windows.Forms.RadioButton
    Friend WithEvents rbClasses As Windows.Forms.RadioButton
    Friend WithEvents dgvTeachersClasses As Windows.Forms.DataGridView
    Friend WithEvents lblSpecialDutiesTitle As Windows.Forms.Label
    Friend WithEvents dgvTeacherClassSpecialDuties As Windows.Forms.DataGridView
    Friend WithEvents cmdPrint As Windows.Forms.Button
    Friend WithEvents cmdCancel As Windows.Forms.Button
    Friend WithEvents lblDeleteAllDutiesFromTeacher As Windows.Forms.Label
    Friend WithEvents lblDeleteExtraDutyFromTeacher As Windows.Forms.Label
    Friend WithEvents cbTeacher As Windows.Forms.ComboBox
    Friend WithEvents cmdAddSpecialDuties As Windows.Forms.Button
    Friend WithEvents llblApproveOrNot As Windows.Forms.LinkLabel
End Class
