<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmViewStudentPunishments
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
        Me.dgvClasses = New System.Windows.Forms.DataGridView()
        Me.dgvStudents = New System.Windows.Forms.DataGridView()
        Me.dgvPunishments = New System.Windows.Forms.DataGridView()
        Me.lblStudentsName = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmdPrintDSM = New System.Windows.Forms.Button()
        Me.chkAllClasses = New System.Windows.Forms.CheckBox()
        Me.chkAllStudents = New System.Windows.Forms.CheckBox()
        Me.msMainMenu = New System.Windows.Forms.MenuStrip()
        Me.msMainMenu_Print = New System.Windows.Forms.ToolStripMenuItem()
        Me.msMainMenu_Print_PrintClassPunishmentOverview = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.dgvClasses, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvPunishments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.msMainMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvClasses
        '
        Me.dgvClasses.AllowUserToAddRows = False
        Me.dgvClasses.AllowUserToDeleteRows = False
        Me.dgvClasses.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvClasses.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvClasses.Location = New System.Drawing.Point(12, 29)
        Me.dgvClasses.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvClasses.Name = "dgvClasses"
        Me.dgvClasses.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvClasses.Size = New System.Drawing.Size(166, 214)
        Me.dgvClasses.TabIndex = 0
        '
        'dgvStudents
        '
        Me.dgvStudents.AllowUserToAddRows = False
        Me.dgvStudents.AllowUserToDeleteRows = False
        Me.dgvStudents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvStudents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudents.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStudents.Location = New System.Drawing.Point(186, 29)
        Me.dgvStudents.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvStudents.Name = "dgvStudents"
        Me.dgvStudents.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvStudents.Size = New System.Drawing.Size(593, 214)
        Me.dgvStudents.TabIndex = 1
        '
        'dgvPunishments
        '
        Me.dgvPunishments.AllowUserToAddRows = False
        Me.dgvPunishments.AllowUserToDeleteRows = False
        Me.dgvPunishments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvPunishments.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPunishments.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvPunishments.Location = New System.Drawing.Point(12, 273)
        Me.dgvPunishments.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvPunishments.Name = "dgvPunishments"
        Me.dgvPunishments.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvPunishments.Size = New System.Drawing.Size(1178, 272)
        Me.dgvPunishments.TabIndex = 2
        '
        'lblStudentsName
        '
        Me.lblStudentsName.AutoSize = True
        Me.lblStudentsName.Location = New System.Drawing.Point(155, 248)
        Me.lblStudentsName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblStudentsName.Name = "lblStudentsName"
        Me.lblStudentsName.Size = New System.Drawing.Size(131, 20)
        Me.lblStudentsName.TabIndex = 3
        Me.lblStudentsName.Text = "lblStudentsName"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 248)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 20)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Στοιχεία Μαθητή:"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(12, 553)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(166, 39)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Επιστροφή"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(184, 553)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(495, 20)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Πατήστε διπλό κλικ στην καταγγελία για να ανοίξει σε νέο παράθυρο"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BackColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(786, 29)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(113, 51)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Τμήμα"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(905, 29)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(286, 51)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Στο τμήμα υπάρχουν μαθητές που έχουν τιμωρηθεί"
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BackColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(786, 97)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(113, 51)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Μαθητής"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.Location = New System.Drawing.Point(905, 97)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(286, 51)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Ο μαθητής έχει τιμωρηθεί μία ή περισσότερες φορές"
        '
        'cmdPrintDSM
        '
        Me.cmdPrintDSM.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrintDSM.Location = New System.Drawing.Point(790, 186)
        Me.cmdPrintDSM.Name = "cmdPrintDSM"
        Me.cmdPrintDSM.Size = New System.Drawing.Size(195, 57)
        Me.cmdPrintDSM.TabIndex = 9
        Me.cmdPrintDSM.Text = "Εκτύπωση Δελτίου Συμπεριφοράς Μαθητή"
        Me.cmdPrintDSM.UseVisualStyleBackColor = True
        '
        'chkAllClasses
        '
        Me.chkAllClasses.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAllClasses.AutoSize = True
        Me.chkAllClasses.Location = New System.Drawing.Point(991, 186)
        Me.chkAllClasses.Name = "chkAllClasses"
        Me.chkAllClasses.Size = New System.Drawing.Size(148, 24)
        Me.chkAllClasses.TabIndex = 10
        Me.chkAllClasses.Text = "Όλα τα τμήματα"
        Me.chkAllClasses.UseVisualStyleBackColor = True
        '
        'chkAllStudents
        '
        Me.chkAllStudents.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAllStudents.AutoSize = True
        Me.chkAllStudents.Location = New System.Drawing.Point(991, 219)
        Me.chkAllStudents.Name = "chkAllStudents"
        Me.chkAllStudents.Size = New System.Drawing.Size(146, 24)
        Me.chkAllStudents.TabIndex = 11
        Me.chkAllStudents.Text = "Όλοι οι μαθητές"
        Me.chkAllStudents.UseVisualStyleBackColor = True
        '
        'msMainMenu
        '
        Me.msMainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msMainMenu_Print})
        Me.msMainMenu.Location = New System.Drawing.Point(0, 0)
        Me.msMainMenu.Name = "msMainMenu"
        Me.msMainMenu.Size = New System.Drawing.Size(1203, 24)
        Me.msMainMenu.TabIndex = 12
        Me.msMainMenu.Text = "MenuStrip1"
        '
        'msMainMenu_Print
        '
        Me.msMainMenu_Print.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msMainMenu_Print_PrintClassPunishmentOverview})
        Me.msMainMenu_Print.Name = "msMainMenu_Print"
        Me.msMainMenu_Print.Size = New System.Drawing.Size(77, 20)
        Me.msMainMenu_Print.Text = "Εκτύπωση"
        '
        'msMainMenu_Print_PrintClassPunishmentOverview
        '
        Me.msMainMenu_Print_PrintClassPunishmentOverview.Name = "msMainMenu_Print_PrintClassPunishmentOverview"
        Me.msMainMenu_Print_PrintClassPunishmentOverview.Size = New System.Drawing.Size(187, 22)
        Me.msMainMenu_Print_PrintClassPunishmentOverview.Text = "Αναφοράς Τμήματος"
        '
        'FrmViewStudentPunishments
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(1203, 604)
        Me.Controls.Add(Me.chkAllStudents)
        Me.Controls.Add(Me.chkAllClasses)
        Me.Controls.Add(Me.cmdPrintDSM)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblStudentsName)
        Me.Controls.Add(Me.dgvPunishments)
        Me.Controls.Add(Me.dgvStudents)
        Me.Controls.Add(Me.dgvClasses)
        Me.Controls.Add(Me.msMainMenu)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.MainMenuStrip = Me.msMainMenu
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FrmViewStudentPunishments"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Προβολή ιστορικού τιμωρίας μαθητή"
        CType(Me.dgvClasses, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvPunishments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.msMainMenu.ResumeLayout(False)
        Me.msMainMenu.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvClasses As System.Windows.Forms.DataGridView
    Friend WithEvents dgvStudents As System.Windows.Forms.DataGridView
    Friend WithEvents dgvPunishments As System.Windows.Forms.DataGridView
    Friend WithEvents lblStudentsName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmdPrintDSM As System.Windows.Forms.Button
    Friend WithEvents chkAllClasses As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllStudents As System.Windows.Forms.CheckBox
    Friend WithEvents msMainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents msMainMenu_Print As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Print_PrintClassPunishmentOverview As System.Windows.Forms.ToolStripMenuItem
End Class
