<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKrousmaEpafi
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.cmdDeleteSelectedContact = New System.Windows.Forms.Button()
        Me.cmdAddContact = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtSearchTerm = New System.Windows.Forms.TextBox()
        Me.cbStudents = New System.Windows.Forms.ComboBox()
        Me.dgvContacts = New System.Windows.Forms.DataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.txtSearchTerm1 = New System.Windows.Forms.TextBox()
        Me.cbStudents1 = New System.Windows.Forms.ComboBox()
        Me.chkFilterByStudent = New System.Windows.Forms.CheckBox()
        Me.dgvContacts_ViewEditSortBy = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnSaveChanges = New System.Windows.Forms.Button()
        Me.chkFitColumns = New System.Windows.Forms.CheckBox()
        Me.chkViewByDate = New System.Windows.Forms.CheckBox()
        Me.btnDeleteViewEdit = New System.Windows.Forms.Button()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.dgvContacts_ViewEdit = New System.Windows.Forms.DataGridView()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.btnPrintInfo = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbInfoSelection = New System.Windows.Forms.ComboBox()
        Me.lblTotalQuarantine = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnExport2Excel = New System.Windows.Forms.Button()
        Me.DateTimePicker2 = New System.Windows.Forms.DateTimePicker()
        Me.dgvQuarantine = New System.Windows.Forms.DataGridView()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.dgvContacts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.dgvContacts_ViewEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.dgvQuarantine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(995, 415)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnSave)
        Me.TabPage1.Controls.Add(Me.cmdDeleteSelectedContact)
        Me.TabPage1.Controls.Add(Me.cmdAddContact)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.txtSearchTerm)
        Me.TabPage1.Controls.Add(Me.cbStudents)
        Me.TabPage1.Controls.Add(Me.dgvContacts)
        Me.TabPage1.Location = New System.Drawing.Point(4, 29)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(987, 382)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Νεα περιστατικά"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(852, 345)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(129, 31)
        Me.btnSave.TabIndex = 16
        Me.btnSave.Text = "Αποθήκευση"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'cmdDeleteSelectedContact
        '
        Me.cmdDeleteSelectedContact.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteSelectedContact.Location = New System.Drawing.Point(10, 343)
        Me.cmdDeleteSelectedContact.Name = "cmdDeleteSelectedContact"
        Me.cmdDeleteSelectedContact.Size = New System.Drawing.Size(189, 33)
        Me.cmdDeleteSelectedContact.TabIndex = 15
        Me.cmdDeleteSelectedContact.Text = "Διαγραφή Επιλεγμένου"
        Me.cmdDeleteSelectedContact.UseVisualStyleBackColor = True
        '
        'cmdAddContact
        '
        Me.cmdAddContact.Location = New System.Drawing.Point(651, 1)
        Me.cmdAddContact.Name = "cmdAddContact"
        Me.cmdAddContact.Size = New System.Drawing.Size(102, 28)
        Me.cmdAddContact.TabIndex = 14
        Me.cmdAddContact.Text = "Προσθήκη"
        Me.cmdAddContact.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 4)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(94, 20)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Αναζήτηση:"
        '
        'txtSearchTerm
        '
        Me.txtSearchTerm.Location = New System.Drawing.Point(106, 1)
        Me.txtSearchTerm.Name = "txtSearchTerm"
        Me.txtSearchTerm.Size = New System.Drawing.Size(165, 26)
        Me.txtSearchTerm.TabIndex = 11
        '
        'cbStudents
        '
        Me.cbStudents.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbStudents.FormattingEnabled = True
        Me.cbStudents.Location = New System.Drawing.Point(277, 1)
        Me.cbStudents.Name = "cbStudents"
        Me.cbStudents.Size = New System.Drawing.Size(368, 28)
        Me.cbStudents.TabIndex = 12
        '
        'dgvContacts
        '
        Me.dgvContacts.AllowUserToAddRows = False
        Me.dgvContacts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvContacts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvContacts.Location = New System.Drawing.Point(10, 40)
        Me.dgvContacts.Name = "dgvContacts"
        Me.dgvContacts.Size = New System.Drawing.Size(971, 297)
        Me.dgvContacts.TabIndex = 10
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.txtSearchTerm1)
        Me.TabPage2.Controls.Add(Me.cbStudents1)
        Me.TabPage2.Controls.Add(Me.chkFilterByStudent)
        Me.TabPage2.Controls.Add(Me.dgvContacts_ViewEditSortBy)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.btnSaveChanges)
        Me.TabPage2.Controls.Add(Me.chkFitColumns)
        Me.TabPage2.Controls.Add(Me.chkViewByDate)
        Me.TabPage2.Controls.Add(Me.btnDeleteViewEdit)
        Me.TabPage2.Controls.Add(Me.DateTimePicker1)
        Me.TabPage2.Controls.Add(Me.dgvContacts_ViewEdit)
        Me.TabPage2.Location = New System.Drawing.Point(4, 29)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(987, 382)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Προβολή - Επεξεργασία"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'txtSearchTerm1
        '
        Me.txtSearchTerm1.Enabled = False
        Me.txtSearchTerm1.Location = New System.Drawing.Point(272, 36)
        Me.txtSearchTerm1.Name = "txtSearchTerm1"
        Me.txtSearchTerm1.Size = New System.Drawing.Size(165, 26)
        Me.txtSearchTerm1.TabIndex = 13
        '
        'cbStudents1
        '
        Me.cbStudents1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbStudents1.Enabled = False
        Me.cbStudents1.FormattingEnabled = True
        Me.cbStudents1.Location = New System.Drawing.Point(443, 36)
        Me.cbStudents1.Name = "cbStudents1"
        Me.cbStudents1.Size = New System.Drawing.Size(368, 28)
        Me.cbStudents1.TabIndex = 14
        '
        'chkFilterByStudent
        '
        Me.chkFilterByStudent.AutoSize = True
        Me.chkFilterByStudent.Location = New System.Drawing.Point(13, 38)
        Me.chkFilterByStudent.Name = "chkFilterByStudent"
        Me.chkFilterByStudent.Size = New System.Drawing.Size(259, 24)
        Me.chkFilterByStudent.TabIndex = 9
        Me.chkFilterByStudent.Text = "Να εμφανίζεται μόνο ο μαθητής:"
        Me.chkFilterByStudent.UseVisualStyleBackColor = True
        '
        'dgvContacts_ViewEditSortBy
        '
        Me.dgvContacts_ViewEditSortBy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvContacts_ViewEditSortBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.dgvContacts_ViewEditSortBy.FormattingEnabled = True
        Me.dgvContacts_ViewEditSortBy.Items.AddRange(New Object() {"Ημερομηνία γνωστοποίησης στο σχολείο", "Τμήμα- Επώνυμο - Όνομα"})
        Me.dgvContacts_ViewEditSortBy.Location = New System.Drawing.Point(573, 343)
        Me.dgvContacts_ViewEditSortBy.Name = "dgvContacts_ViewEditSortBy"
        Me.dgvContacts_ViewEditSortBy.Size = New System.Drawing.Size(249, 28)
        Me.dgvContacts_ViewEditSortBy.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(471, 346)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 20)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Ταξινόμηση:"
        '
        'btnSaveChanges
        '
        Me.btnSaveChanges.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveChanges.Location = New System.Drawing.Point(861, 335)
        Me.btnSaveChanges.Name = "btnSaveChanges"
        Me.btnSaveChanges.Size = New System.Drawing.Size(123, 37)
        Me.btnSaveChanges.TabIndex = 6
        Me.btnSaveChanges.Text = "Αποθήκευση"
        Me.btnSaveChanges.UseVisualStyleBackColor = True
        '
        'chkFitColumns
        '
        Me.chkFitColumns.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkFitColumns.AutoSize = True
        Me.chkFitColumns.Location = New System.Drawing.Point(128, 342)
        Me.chkFitColumns.Name = "chkFitColumns"
        Me.chkFitColumns.Size = New System.Drawing.Size(309, 24)
        Me.chkFitColumns.TabIndex = 5
        Me.chkFitColumns.Text = "Να χωρούν όλες οι στήλες σε μια οθόνη"
        Me.chkFitColumns.UseVisualStyleBackColor = True
        '
        'chkViewByDate
        '
        Me.chkViewByDate.AutoSize = True
        Me.chkViewByDate.Location = New System.Drawing.Point(13, 8)
        Me.chkViewByDate.Name = "chkViewByDate"
        Me.chkViewByDate.Size = New System.Drawing.Size(393, 24)
        Me.chkViewByDate.TabIndex = 4
        Me.chkViewByDate.Text = "Προβολή περιστατικών που γνωστοποιήθηκαν τη(ν):"
        Me.chkViewByDate.UseVisualStyleBackColor = True
        '
        'btnDeleteViewEdit
        '
        Me.btnDeleteViewEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteViewEdit.Location = New System.Drawing.Point(13, 335)
        Me.btnDeleteViewEdit.Name = "btnDeleteViewEdit"
        Me.btnDeleteViewEdit.Size = New System.Drawing.Size(109, 36)
        Me.btnDeleteViewEdit.TabIndex = 3
        Me.btnDeleteViewEdit.Text = "Διαγραφή"
        Me.btnDeleteViewEdit.UseVisualStyleBackColor = True
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Enabled = False
        Me.DateTimePicker1.Location = New System.Drawing.Point(412, 4)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(298, 26)
        Me.DateTimePicker1.TabIndex = 2
        '
        'dgvContacts_ViewEdit
        '
        Me.dgvContacts_ViewEdit.AllowUserToAddRows = False
        Me.dgvContacts_ViewEdit.AllowUserToDeleteRows = False
        Me.dgvContacts_ViewEdit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvContacts_ViewEdit.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvContacts_ViewEdit.Location = New System.Drawing.Point(13, 80)
        Me.dgvContacts_ViewEdit.Name = "dgvContacts_ViewEdit"
        Me.dgvContacts_ViewEdit.Size = New System.Drawing.Size(971, 249)
        Me.dgvContacts_ViewEdit.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.btnPrintInfo)
        Me.TabPage3.Controls.Add(Me.Label1)
        Me.TabPage3.Controls.Add(Me.cbInfoSelection)
        Me.TabPage3.Controls.Add(Me.lblTotalQuarantine)
        Me.TabPage3.Controls.Add(Me.Label2)
        Me.TabPage3.Controls.Add(Me.btnExport2Excel)
        Me.TabPage3.Controls.Add(Me.DateTimePicker2)
        Me.TabPage3.Controls.Add(Me.dgvQuarantine)
        Me.TabPage3.Location = New System.Drawing.Point(4, 29)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(987, 382)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Πληροφορίες"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'btnPrintInfo
        '
        Me.btnPrintInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrintInfo.Location = New System.Drawing.Point(867, 348)
        Me.btnPrintInfo.Name = "btnPrintInfo"
        Me.btnPrintInfo.Size = New System.Drawing.Size(107, 31)
        Me.btnPrintInfo.TabIndex = 11
        Me.btnPrintInfo.Text = "Εκτύπωση"
        Me.btnPrintInfo.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(35, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 20)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Επιλέξτε:"
        '
        'cbInfoSelection
        '
        Me.cbInfoSelection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbInfoSelection.FormattingEnabled = True
        Me.cbInfoSelection.Items.AddRange(New Object() {"Αυτοπεριορισμό", "Test to Stay"})
        Me.cbInfoSelection.Location = New System.Drawing.Point(121, 6)
        Me.cbInfoSelection.Name = "cbInfoSelection"
        Me.cbInfoSelection.Size = New System.Drawing.Size(271, 28)
        Me.cbInfoSelection.TabIndex = 9
        '
        'lblTotalQuarantine
        '
        Me.lblTotalQuarantine.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTotalQuarantine.AutoSize = True
        Me.lblTotalQuarantine.Location = New System.Drawing.Point(155, 354)
        Me.lblTotalQuarantine.Name = "lblTotalQuarantine"
        Me.lblTotalQuarantine.Size = New System.Drawing.Size(18, 20)
        Me.lblTotalQuarantine.TabIndex = 8
        Me.lblTotalQuarantine.Text = "0"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 354)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(136, 20)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Σύνολο Μαθητών:"
        '
        'btnExport2Excel
        '
        Me.btnExport2Excel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport2Excel.Location = New System.Drawing.Point(691, 348)
        Me.btnExport2Excel.Name = "btnExport2Excel"
        Me.btnExport2Excel.Size = New System.Drawing.Size(170, 31)
        Me.btnExport2Excel.TabIndex = 6
        Me.btnExport2Excel.Text = "Εξαγωγή σε Excel"
        Me.btnExport2Excel.UseVisualStyleBackColor = True
        '
        'DateTimePicker2
        '
        Me.DateTimePicker2.Location = New System.Drawing.Point(398, 4)
        Me.DateTimePicker2.Name = "DateTimePicker2"
        Me.DateTimePicker2.Size = New System.Drawing.Size(298, 26)
        Me.DateTimePicker2.TabIndex = 4
        '
        'dgvQuarantine
        '
        Me.dgvQuarantine.AllowUserToAddRows = False
        Me.dgvQuarantine.AllowUserToDeleteRows = False
        Me.dgvQuarantine.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvQuarantine.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvQuarantine.Location = New System.Drawing.Point(3, 41)
        Me.dgvQuarantine.Name = "dgvQuarantine"
        Me.dgvQuarantine.Size = New System.Drawing.Size(971, 303)
        Me.dgvQuarantine.TabIndex = 3
        '
        'frmKrousmaEpafi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1019, 439)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmKrousmaEpafi"
        Me.Text = "Κρούσματα - Επαφές"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.dgvContacts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.dgvContacts_ViewEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.dgvQuarantine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents cmdDeleteSelectedContact As System.Windows.Forms.Button
    Friend WithEvents cmdAddContact As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtSearchTerm As System.Windows.Forms.TextBox
    Friend WithEvents cbStudents As System.Windows.Forms.ComboBox
    Friend WithEvents dgvContacts As System.Windows.Forms.DataGridView
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dgvContacts_ViewEdit As System.Windows.Forms.DataGridView
    Friend WithEvents btnDeleteViewEdit As System.Windows.Forms.Button
    Friend WithEvents chkViewByDate As System.Windows.Forms.CheckBox
    Friend WithEvents chkFitColumns As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents btnExport2Excel As System.Windows.Forms.Button
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dgvQuarantine As System.Windows.Forms.DataGridView
    Friend WithEvents lblTotalQuarantine As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnSaveChanges As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbInfoSelection As System.Windows.Forms.ComboBox
    Friend WithEvents btnPrintInfo As System.Windows.Forms.Button
    Friend WithEvents dgvContacts_ViewEditSortBy As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkFilterByStudent As System.Windows.Forms.CheckBox
    Friend WithEvents txtSearchTerm1 As System.Windows.Forms.TextBox
    Friend WithEvents cbStudents1 As System.Windows.Forms.ComboBox
End Class
