<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustomDataImport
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
        Me.components = New System.ComponentModel.Container()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.cmdAutoGenarateUsers = New System.Windows.Forms.Button()
        Me.cmdSaveTeacherNames = New System.Windows.Forms.Button()
        Me.dgvTeacherNames = New System.Windows.Forms.DataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.chkAllowNewEntries = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtTmSynd = New System.Windows.Forms.TextBox()
        Me.txtRoom = New System.Windows.Forms.TextBox()
        Me.txtSubject = New System.Windows.Forms.TextBox()
        Me.txtPeriod = New System.Windows.Forms.TextBox()
        Me.txtDay = New System.Windows.Forms.TextBox()
        Me.txtTeacherName = New System.Windows.Forms.TextBox()
        Me.cmdSavedgvTeachers = New System.Windows.Forms.Button()
        Me.dgvTeachers = New System.Windows.Forms.DataGridView()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.dgvTeacherNames, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.dgvTeachers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1139, 296)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label1)
        Me.TabPage3.Controls.Add(Me.txtPassword)
        Me.TabPage3.Controls.Add(Me.cmdAutoGenarateUsers)
        Me.TabPage3.Controls.Add(Me.cmdSaveTeacherNames)
        Me.TabPage3.Controls.Add(Me.dgvTeacherNames)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(1131, 270)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Ονόματα Καθηγητών"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(194, 231)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Κωδικός:"
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.Location = New System.Drawing.Point(250, 228)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(121, 20)
        Me.txtPassword.TabIndex = 3
        '
        'cmdAutoGenarateUsers
        '
        Me.cmdAutoGenarateUsers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAutoGenarateUsers.Location = New System.Drawing.Point(3, 226)
        Me.cmdAutoGenarateUsers.Name = "cmdAutoGenarateUsers"
        Me.cmdAutoGenarateUsers.Size = New System.Drawing.Size(185, 23)
        Me.cmdAutoGenarateUsers.TabIndex = 2
        Me.cmdAutoGenarateUsers.Text = "Αυτόματη Δημιουργία Χρηστών"
        Me.cmdAutoGenarateUsers.UseVisualStyleBackColor = True
        '
        'cmdSaveTeacherNames
        '
        Me.cmdSaveTeacherNames.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveTeacherNames.Location = New System.Drawing.Point(629, 227)
        Me.cmdSaveTeacherNames.Name = "cmdSaveTeacherNames"
        Me.cmdSaveTeacherNames.Size = New System.Drawing.Size(89, 23)
        Me.cmdSaveTeacherNames.TabIndex = 1
        Me.cmdSaveTeacherNames.Text = "Αποθήκευση"
        Me.cmdSaveTeacherNames.UseVisualStyleBackColor = True
        '
        'dgvTeacherNames
        '
        Me.dgvTeacherNames.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvTeacherNames.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTeacherNames.Location = New System.Drawing.Point(3, 3)
        Me.dgvTeacherNames.Name = "dgvTeacherNames"
        Me.dgvTeacherNames.Size = New System.Drawing.Size(762, 217)
        Me.dgvTeacherNames.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.chkAllowNewEntries)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.txtTmSynd)
        Me.TabPage2.Controls.Add(Me.txtRoom)
        Me.TabPage2.Controls.Add(Me.txtSubject)
        Me.TabPage2.Controls.Add(Me.txtPeriod)
        Me.TabPage2.Controls.Add(Me.txtDay)
        Me.TabPage2.Controls.Add(Me.txtTeacherName)
        Me.TabPage2.Controls.Add(Me.cmdSavedgvTeachers)
        Me.TabPage2.Controls.Add(Me.dgvTeachers)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1131, 270)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Ωρολόγιο Καθηγητών"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'chkAllowNewEntries
        '
        Me.chkAllowNewEntries.AutoSize = True
        Me.chkAllowNewEntries.Location = New System.Drawing.Point(10, 30)
        Me.chkAllowNewEntries.Name = "chkAllowNewEntries"
        Me.chkAllowNewEntries.Size = New System.Drawing.Size(226, 17)
        Me.chkAllowNewEntries.TabIndex = 8
        Me.chkAllowNewEntries.Text = "Να επιτρέπεται η εισαγωγή νέων τιμών"
        Me.chkAllowNewEntries.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(842, 6)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(154, 13)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Τμήμα/Συνδιδασκαλία-Ομάδα"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(683, 7)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(49, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Αίθουσα"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(522, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(47, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Μάθημα"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(356, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Περίοδος"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(210, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Μέρα"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Ονοματεπώνυμο"
        '
        'txtTmSynd
        '
        Me.txtTmSynd.Location = New System.Drawing.Point(1002, 3)
        Me.txtTmSynd.Name = "txtTmSynd"
        Me.txtTmSynd.Size = New System.Drawing.Size(100, 20)
        Me.txtTmSynd.TabIndex = 7
        '
        'txtRoom
        '
        Me.txtRoom.Location = New System.Drawing.Point(736, 4)
        Me.txtRoom.Name = "txtRoom"
        Me.txtRoom.Size = New System.Drawing.Size(100, 20)
        Me.txtRoom.TabIndex = 6
        '
        'txtSubject
        '
        Me.txtSubject.Location = New System.Drawing.Point(575, 4)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(100, 20)
        Me.txtSubject.TabIndex = 5
        '
        'txtPeriod
        '
        Me.txtPeriod.Location = New System.Drawing.Point(415, 3)
        Me.txtPeriod.Name = "txtPeriod"
        Me.txtPeriod.Size = New System.Drawing.Size(100, 20)
        Me.txtPeriod.TabIndex = 4
        '
        'txtDay
        '
        Me.txtDay.Location = New System.Drawing.Point(250, 3)
        Me.txtDay.Name = "txtDay"
        Me.txtDay.Size = New System.Drawing.Size(100, 20)
        Me.txtDay.TabIndex = 3
        '
        'txtTeacherName
        '
        Me.txtTeacherName.Location = New System.Drawing.Point(102, 4)
        Me.txtTeacherName.Name = "txtTeacherName"
        Me.txtTeacherName.Size = New System.Drawing.Size(100, 20)
        Me.txtTeacherName.TabIndex = 2
        '
        'cmdSavedgvTeachers
        '
        Me.cmdSavedgvTeachers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSavedgvTeachers.Location = New System.Drawing.Point(1035, 241)
        Me.cmdSavedgvTeachers.Name = "cmdSavedgvTeachers"
        Me.cmdSavedgvTeachers.Size = New System.Drawing.Size(90, 23)
        Me.cmdSavedgvTeachers.TabIndex = 1
        Me.cmdSavedgvTeachers.Text = "Αποθήκευση"
        Me.cmdSavedgvTeachers.UseVisualStyleBackColor = True
        '
        'dgvTeachers
        '
        Me.dgvTeachers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvTeachers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTeachers.Location = New System.Drawing.Point(6, 53)
        Me.dgvTeachers.Name = "dgvTeachers"
        Me.dgvTeachers.Size = New System.Drawing.Size(1119, 182)
        Me.dgvTeachers.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1131, 270)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Μαθητές"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'frmCustomDataImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1163, 450)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frmCustomDataImport"
        Me.Text = "Προσαρμοσμένη εισαγωγή/τροποποίηση δεδομένων"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.dgvTeacherNames, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.dgvTeachers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents dgvTeachers As System.Windows.Forms.DataGridView
    Friend WithEvents cmdSavedgvTeachers As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents dgvTeacherNames As System.Windows.Forms.DataGridView
    Friend WithEvents cmdSaveTeacherNames As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmdAutoGenarateUsers As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtTeacherName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPeriod As System.Windows.Forms.TextBox
    Friend WithEvents txtDay As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtTmSynd As System.Windows.Forms.TextBox
    Friend WithEvents txtRoom As System.Windows.Forms.TextBox
    Friend WithEvents txtSubject As System.Windows.Forms.TextBox
    Friend WithEvents chkAllowNewEntries As CheckBox
End Class
