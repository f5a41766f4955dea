<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditPhoneNumbers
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
        Me.cmdLoadFromExcel = New System.Windows.Forms.Button()
        Me.dgvPhones = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.MainMenu = New System.Windows.Forms.MenuStrip()
        Me.MnuPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrint_To = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrint_To_All = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrint_To_Father = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrint_To_Mother = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrint_To_Student = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrint_To_Teacher = New System.Windows.Forms.ToolStripMenuItem()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        CType(Me.dgvPhones, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdLoadFromExcel
        '
        Me.cmdLoadFromExcel.Location = New System.Drawing.Point(16, 70)
        Me.cmdLoadFromExcel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdLoadFromExcel.Name = "cmdLoadFromExcel"
        Me.cmdLoadFromExcel.Size = New System.Drawing.Size(229, 35)
        Me.cmdLoadFromExcel.TabIndex = 0
        Me.cmdLoadFromExcel.Text = "Εισαγωγή από Αρχείο Excel"
        Me.cmdLoadFromExcel.UseVisualStyleBackColor = True
        '
        'dgvPhones
        '
        Me.dgvPhones.AllowUserToAddRows = False
        Me.dgvPhones.AllowUserToDeleteRows = False
        Me.dgvPhones.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvPhones.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPhones.Location = New System.Drawing.Point(13, 113)
        Me.dgvPhones.Name = "dgvPhones"
        Me.dgvPhones.Size = New System.Drawing.Size(936, 209)
        Me.dgvPhones.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(252, 77)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(94, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Αναζήτηση:"
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(352, 74)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(345, 26)
        Me.txtSearch.TabIndex = 3
        '
        'cmdDelete
        '
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.Location = New System.Drawing.Point(815, 70)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(137, 35)
        Me.cmdDelete.TabIndex = 4
        Me.cmdDelete.Text = "Διαγραφή"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'MainMenu
        '
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrint})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Size = New System.Drawing.Size(961, 24)
        Me.MainMenu.TabIndex = 5
        Me.MainMenu.Text = "Κυρίως Μενού"
        '
        'MnuPrint
        '
        Me.MnuPrint.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrint_To})
        Me.MnuPrint.Name = "MnuPrint"
        Me.MnuPrint.Size = New System.Drawing.Size(77, 20)
        Me.MnuPrint.Text = "Εκτύπωση"
        '
        'MnuPrint_To
        '
        Me.MnuPrint_To.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrint_To_All, Me.MnuPrint_To_Student, Me.MnuPrint_To_Father, Me.MnuPrint_To_Mother, Me.MnuPrint_To_Teacher})
        Me.MnuPrint_To.Name = "MnuPrint_To"
        Me.MnuPrint_To.Size = New System.Drawing.Size(208, 22)
        Me.MnuPrint_To.Text = "SMS που στάληκαν προς"
        '
        'MnuPrint_To_All
        '
        Me.MnuPrint_To_All.Name = "MnuPrint_To_All"
        Me.MnuPrint_To_All.Size = New System.Drawing.Size(180, 22)
        Me.MnuPrint_To_All.Text = "Όλους"
        '
        'MnuPrint_To_Father
        '
        Me.MnuPrint_To_Father.Name = "MnuPrint_To_Father"
        Me.MnuPrint_To_Father.Size = New System.Drawing.Size(180, 22)
        Me.MnuPrint_To_Father.Text = "Πατέρα"
        '
        'MnuPrint_To_Mother
        '
        Me.MnuPrint_To_Mother.Name = "MnuPrint_To_Mother"
        Me.MnuPrint_To_Mother.Size = New System.Drawing.Size(180, 22)
        Me.MnuPrint_To_Mother.Text = "Μητέρα"
        '
        'MnuPrint_To_Student
        '
        Me.MnuPrint_To_Student.Name = "MnuPrint_To_Student"
        Me.MnuPrint_To_Student.Size = New System.Drawing.Size(180, 22)
        Me.MnuPrint_To_Student.Text = "Μαθητή"
        '
        'MnuPrint_To_Teacher
        '
        Me.MnuPrint_To_Teacher.Name = "MnuPrint_To_Teacher"
        Me.MnuPrint_To_Teacher.Size = New System.Drawing.Size(180, 22)
        Me.MnuPrint_To_Teacher.Text = "Καθηγητή"
        '
        'dtpFrom
        '
        Me.dtpFrom.Location = New System.Drawing.Point(212, 27)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(302, 26)
        Me.dtpFrom.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(194, 20)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Εκτύπωση: Περίοδος από:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(520, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 20)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Μέχρι:"
        '
        'dtpTo
        '
        Me.dtpTo.Location = New System.Drawing.Point(580, 27)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(302, 26)
        Me.dtpTo.TabIndex = 9
        '
        'frmEditPhoneNumbers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(961, 334)
        Me.Controls.Add(Me.dtpTo)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dtpFrom)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgvPhones)
        Me.Controls.Add(Me.cmdLoadFromExcel)
        Me.Controls.Add(Me.MainMenu)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.MainMenuStrip = Me.MainMenu
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmEditPhoneNumbers"
        Me.Text = "Επεξεργασία Τηλεφώνων"
        CType(Me.dgvPhones, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdLoadFromExcel As Button
    Friend WithEvents dgvPhones As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents txtSearch As TextBox
    Friend WithEvents cmdDelete As Button
    Friend WithEvents MainMenu As MenuStrip
    Friend WithEvents MnuPrint As ToolStripMenuItem
    Friend WithEvents MnuPrint_To As ToolStripMenuItem
    Friend WithEvents MnuPrint_To_All As ToolStripMenuItem
    Friend WithEvents MnuPrint_To_Father As ToolStripMenuItem
    Friend WithEvents MnuPrint_To_Mother As ToolStripMenuItem
    Friend WithEvents MnuPrint_To_Student As ToolStripMenuItem
    Friend WithEvents MnuPrint_To_Teacher As ToolStripMenuItem
    Friend WithEvents dtpFrom As DateTimePicker
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents dtpTo As DateTimePicker
End Class
