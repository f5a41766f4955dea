<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmStudentUsers_CreateCodes
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.btnCreateSingle = New System.Windows.Forms.Button()
        Me.btnCreateMultiple = New System.Windows.Forms.Button()
        Me.dgvStudentUserCodes = New System.Windows.Forms.DataGridView()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.tvStudents = New System.Windows.Forms.TreeView()
        Me.lblSelectedStudents = New System.Windows.Forms.Label()
        Me.btnDeleteAllPassPhrase = New System.Windows.Forms.Button()
        Me.btnCreateForTeacher = New System.Windows.Forms.Button()
        Me.cmbTeachers = New System.Windows.Forms.ComboBox()
        Me.btnDeleteAll = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnSMS = New System.Windows.Forms.Button()
        Me.rtbStudentContactDetails = New System.Windows.Forms.RichTextBox()
        Me.cmdRefresh = New System.Windows.Forms.Button()
        Me.chkSameForSiblings = New System.Windows.Forms.CheckBox()
        CType(Me.dgvStudentUserCodes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCreateSingle
        '
        Me.btnCreateSingle.Location = New System.Drawing.Point(359, 12)
        Me.btnCreateSingle.Name = "btnCreateSingle"
        Me.btnCreateSingle.Size = New System.Drawing.Size(214, 90)
        Me.btnCreateSingle.TabIndex = 1
        Me.btnCreateSingle.Text = "Δημιουργία διαφορετικού Κωδικού Επαλήθευσης για κάθε επιλεγμένο μαθητή"
        Me.btnCreateSingle.UseVisualStyleBackColor = True
        '
        'btnCreateMultiple
        '
        Me.btnCreateMultiple.Location = New System.Drawing.Point(359, 160)
        Me.btnCreateMultiple.Name = "btnCreateMultiple"
        Me.btnCreateMultiple.Size = New System.Drawing.Size(214, 90)
        Me.btnCreateMultiple.TabIndex = 2
        Me.btnCreateMultiple.Text = "Δημιουργία ίδιου Κωδικού Επαλήθευσης για κάθε επιλεγμένο μαθητή"
        Me.btnCreateMultiple.UseVisualStyleBackColor = True
        '
        'dgvStudentUserCodes
        '
        Me.dgvStudentUserCodes.AllowUserToAddRows = False
        Me.dgvStudentUserCodes.AllowUserToDeleteRows = False
        Me.dgvStudentUserCodes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvStudentUserCodes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudentUserCodes.Location = New System.Drawing.Point(579, 12)
        Me.dgvStudentUserCodes.Name = "dgvStudentUserCodes"
        Me.dgvStudentUserCodes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvStudentUserCodes.Size = New System.Drawing.Size(258, 142)
        Me.dgvStudentUserCodes.TabIndex = 3
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(844, 12)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(137, 38)
        Me.btnDelete.TabIndex = 4
        Me.btnDelete.Text = "Διαγραφή"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'tvStudents
        '
        Me.tvStudents.AllowDrop = True
        Me.tvStudents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvStudents.CheckBoxes = True
        Me.tvStudents.Location = New System.Drawing.Point(13, 14)
        Me.tvStudents.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tvStudents.Name = "tvStudents"
        Me.tvStudents.Size = New System.Drawing.Size(339, 319)
        Me.tvStudents.TabIndex = 36
        '
        'lblSelectedStudents
        '
        Me.lblSelectedStudents.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSelectedStudents.AutoSize = True
        Me.lblSelectedStudents.Location = New System.Drawing.Point(13, 342)
        Me.lblSelectedStudents.Name = "lblSelectedStudents"
        Me.lblSelectedStudents.Size = New System.Drawing.Size(18, 20)
        Me.lblSelectedStudents.TabIndex = 37
        Me.lblSelectedStudents.Text = "0"
        '
        'btnDeleteAllPassPhrase
        '
        Me.btnDeleteAllPassPhrase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteAllPassPhrase.Location = New System.Drawing.Point(844, 56)
        Me.btnDeleteAllPassPhrase.Name = "btnDeleteAllPassPhrase"
        Me.btnDeleteAllPassPhrase.Size = New System.Drawing.Size(137, 114)
        Me.btnDeleteAllPassPhrase.TabIndex = 38
        Me.btnDeleteAllPassPhrase.Text = "Διαγραφή όσων έχουν τον επιλεγμένο Κωδικό επαλήθευσης"
        Me.btnDeleteAllPassPhrase.UseVisualStyleBackColor = True
        '
        'btnCreateForTeacher
        '
        Me.btnCreateForTeacher.Location = New System.Drawing.Point(359, 267)
        Me.btnCreateForTeacher.Name = "btnCreateForTeacher"
        Me.btnCreateForTeacher.Size = New System.Drawing.Size(213, 32)
        Me.btnCreateForTeacher.TabIndex = 39
        Me.btnCreateForTeacher.Text = "Σύνδεση με καθηγητή"
        Me.btnCreateForTeacher.UseVisualStyleBackColor = True
        '
        'cmbTeachers
        '
        Me.cmbTeachers.FormattingEnabled = True
        Me.cmbTeachers.Location = New System.Drawing.Point(359, 305)
        Me.cmbTeachers.Name = "cmbTeachers"
        Me.cmbTeachers.Size = New System.Drawing.Size(213, 28)
        Me.cmbTeachers.TabIndex = 40
        '
        'btnDeleteAll
        '
        Me.btnDeleteAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteAll.Location = New System.Drawing.Point(844, 176)
        Me.btnDeleteAll.Name = "btnDeleteAll"
        Me.btnDeleteAll.Size = New System.Drawing.Size(138, 35)
        Me.btnDeleteAll.TabIndex = 41
        Me.btnDeleteAll.Text = "Διαγραφή Όλων"
        Me.btnDeleteAll.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(844, 217)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(137, 30)
        Me.btnPrint.TabIndex = 42
        Me.btnPrint.Text = "Εκτύπωση"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnSMS
        '
        Me.btnSMS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSMS.Location = New System.Drawing.Point(844, 254)
        Me.btnSMS.Name = "btnSMS"
        Me.btnSMS.Size = New System.Drawing.Size(137, 27)
        Me.btnSMS.TabIndex = 43
        Me.btnSMS.Text = "SMS"
        Me.btnSMS.UseVisualStyleBackColor = True
        '
        'rtbStudentContactDetails
        '
        Me.rtbStudentContactDetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbStudentContactDetails.Location = New System.Drawing.Point(580, 160)
        Me.rtbStudentContactDetails.Name = "rtbStudentContactDetails"
        Me.rtbStudentContactDetails.ReadOnly = True
        Me.rtbStudentContactDetails.Size = New System.Drawing.Size(258, 173)
        Me.rtbStudentContactDetails.TabIndex = 44
        Me.rtbStudentContactDetails.Text = ""
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRefresh.Location = New System.Drawing.Point(844, 287)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(137, 31)
        Me.cmdRefresh.TabIndex = 45
        Me.cmdRefresh.Text = "Ανανέωση"
        Me.cmdRefresh.UseVisualStyleBackColor = True
        '
        'chkSameForSiblings
        '
        Me.chkSameForSiblings.AutoSize = True
        Me.chkSameForSiblings.Location = New System.Drawing.Point(360, 109)
        Me.chkSameForSiblings.Name = "chkSameForSiblings"
        Me.chkSameForSiblings.Size = New System.Drawing.Size(149, 24)
        Me.chkSameForSiblings.TabIndex = 46
        Me.chkSameForSiblings.Text = "Ίδιος για αδέρφια"
        Me.chkSameForSiblings.UseVisualStyleBackColor = True
        '
        'frmStudentUsers_CreateCodes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(994, 382)
        Me.Controls.Add(Me.chkSameForSiblings)
        Me.Controls.Add(Me.cmdRefresh)
        Me.Controls.Add(Me.rtbStudentContactDetails)
        Me.Controls.Add(Me.btnSMS)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnDeleteAll)
        Me.Controls.Add(Me.cmbTeachers)
        Me.Controls.Add(Me.btnCreateForTeacher)
        Me.Controls.Add(Me.btnDeleteAllPassPhrase)
        Me.Controls.Add(Me.lblSelectedStudents)
        Me.Controls.Add(Me.tvStudents)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.dgvStudentUserCodes)
        Me.Controls.Add(Me.btnCreateMultiple)
        Me.Controls.Add(Me.btnCreateSingle)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmStudentUsers_CreateCodes"
        Me.Text = "Κωδικοί Μαθητών"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvStudentUserCodes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnCreateSingle As Button
    Friend WithEvents btnCreateMultiple As Button
    Friend WithEvents dgvStudentUserCodes As DataGridView
    Friend WithEvents btnDelete As Button
    Friend WithEvents tvStudents As TreeView
    Friend WithEvents lblSelectedStudents As Label
    Friend WithEvents btnDeleteAllPassPhrase As Button
    Friend WithEvents btnCreateForTeacher As Button
    Friend WithEvents cmbTeachers As ComboBox
    Friend WithEvents btnDeleteAll As Button
    Friend WithEvents btnPrint As Button
    Friend WithEvents btnSMS As Button
    Friend WithEvents rtbStudentContactDetails As RichTextBox
    Friend WithEvents cmdRefresh As Button
    Friend WithEvents chkSameForSiblings As CheckBox
End Class
