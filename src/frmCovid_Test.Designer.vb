<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmCovid_Test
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
        Me.components = New System.ComponentModel.Container()
        Me.dgvStudents = New System.Windows.Forms.DataGridView()
        Me.cmsSelectDate = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.dgvTmSynd = New System.Windows.Forms.DataGridView()
        Me.rbOnlyMe = New System.Windows.Forms.RadioButton()
        Me.rbAllStudents = New System.Windows.Forms.RadioButton()
        Me.rbAllTmSynd = New System.Windows.Forms.RadioButton()
        Me.btnMore = New System.Windows.Forms.Button()
        Me.chkShowAllColumns = New System.Windows.Forms.CheckBox()
        Me.btnExport2Excel = New System.Windows.Forms.Button()
        Me.mnuCovidTestSettings = New System.Windows.Forms.MenuStrip()
        Me.ΡυθμίσειςToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCovidTestSettings_GeneralSettings = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvTmSynd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuCovidTestSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvStudents
        '
        Me.dgvStudents.AllowUserToAddRows = False
        Me.dgvStudents.AllowUserToDeleteRows = False
        Me.dgvStudents.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvStudents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudents.ContextMenuStrip = Me.cmsSelectDate
        Me.dgvStudents.Location = New System.Drawing.Point(284, 87)
        Me.dgvStudents.Name = "dgvStudents"
        Me.dgvStudents.RowHeadersVisible = False
        Me.dgvStudents.Size = New System.Drawing.Size(488, 405)
        Me.dgvStudents.TabIndex = 5
        '
        'cmsSelectDate
        '
        Me.cmsSelectDate.Name = "cmsSelectDate"
        Me.cmsSelectDate.Size = New System.Drawing.Size(61, 4)
        '
        'dgvTmSynd
        '
        Me.dgvTmSynd.AllowUserToAddRows = False
        Me.dgvTmSynd.AllowUserToDeleteRows = False
        Me.dgvTmSynd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvTmSynd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTmSynd.Location = New System.Drawing.Point(12, 87)
        Me.dgvTmSynd.Name = "dgvTmSynd"
        Me.dgvTmSynd.RowHeadersVisible = False
        Me.dgvTmSynd.Size = New System.Drawing.Size(266, 462)
        Me.dgvTmSynd.TabIndex = 6
        '
        'rbOnlyMe
        '
        Me.rbOnlyMe.AutoSize = True
        Me.rbOnlyMe.Checked = True
        Me.rbOnlyMe.Location = New System.Drawing.Point(12, 27)
        Me.rbOnlyMe.Name = "rbOnlyMe"
        Me.rbOnlyMe.Size = New System.Drawing.Size(195, 24)
        Me.rbOnlyMe.TabIndex = 7
        Me.rbOnlyMe.TabStop = True
        Me.rbOnlyMe.Text = "ΜΟΝΟ τα τμήματα μου"
        Me.rbOnlyMe.UseVisualStyleBackColor = True
        '
        'rbAllStudents
        '
        Me.rbAllStudents.AutoSize = True
        Me.rbAllStudents.Location = New System.Drawing.Point(284, 27)
        Me.rbAllStudents.Name = "rbAllStudents"
        Me.rbAllStudents.Size = New System.Drawing.Size(149, 24)
        Me.rbAllStudents.TabIndex = 8
        Me.rbAllStudents.TabStop = True
        Me.rbAllStudents.Text = "Όλοι οι Μαθητές"
        Me.rbAllStudents.UseVisualStyleBackColor = True
        '
        'rbAllTmSynd
        '
        Me.rbAllTmSynd.AutoSize = True
        Me.rbAllTmSynd.Location = New System.Drawing.Point(12, 57)
        Me.rbAllTmSynd.Name = "rbAllTmSynd"
        Me.rbAllTmSynd.Size = New System.Drawing.Size(265, 24)
        Me.rbAllTmSynd.TabIndex = 9
        Me.rbAllTmSynd.TabStop = True
        Me.rbAllTmSynd.Text = "Όλα τα τμήματα Συνδιδασκαλίες"
        Me.rbAllTmSynd.UseVisualStyleBackColor = True
        '
        'btnMore
        '
        Me.btnMore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMore.Location = New System.Drawing.Point(632, 49)
        Me.btnMore.Name = "btnMore"
        Me.btnMore.Size = New System.Drawing.Size(140, 32)
        Me.btnMore.TabIndex = 10
        Me.btnMore.Text = "Περισσότερα>>"
        Me.btnMore.UseVisualStyleBackColor = True
        '
        'chkShowAllColumns
        '
        Me.chkShowAllColumns.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowAllColumns.AutoSize = True
        Me.chkShowAllColumns.Location = New System.Drawing.Point(284, 525)
        Me.chkShowAllColumns.Name = "chkShowAllColumns"
        Me.chkShowAllColumns.Size = New System.Drawing.Size(270, 24)
        Me.chkShowAllColumns.TabIndex = 11
        Me.chkShowAllColumns.Text = "Να χωρούν οι στήλες σε μια οθόνη"
        Me.chkShowAllColumns.UseVisualStyleBackColor = True
        '
        'btnExport2Excel
        '
        Me.btnExport2Excel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport2Excel.Location = New System.Drawing.Point(660, 498)
        Me.btnExport2Excel.Name = "btnExport2Excel"
        Me.btnExport2Excel.Size = New System.Drawing.Size(112, 51)
        Me.btnExport2Excel.TabIndex = 12
        Me.btnExport2Excel.Text = "Εξαγωγή σε Excel"
        Me.btnExport2Excel.UseVisualStyleBackColor = True
        '
        'mnuCovidTestSettings
        '
        Me.mnuCovidTestSettings.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ΡυθμίσειςToolStripMenuItem})
        Me.mnuCovidTestSettings.Location = New System.Drawing.Point(0, 0)
        Me.mnuCovidTestSettings.Name = "mnuCovidTestSettings"
        Me.mnuCovidTestSettings.Size = New System.Drawing.Size(784, 24)
        Me.mnuCovidTestSettings.TabIndex = 13
        Me.mnuCovidTestSettings.Text = "MenuStrip1"
        '
        'ΡυθμίσειςToolStripMenuItem
        '
        Me.ΡυθμίσειςToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCovidTestSettings_GeneralSettings})
        Me.ΡυθμίσειςToolStripMenuItem.Name = "ΡυθμίσειςToolStripMenuItem"
        Me.ΡυθμίσειςToolStripMenuItem.Size = New System.Drawing.Size(71, 20)
        Me.ΡυθμίσειςToolStripMenuItem.Text = "Ρυθμίσεις"
        '
        'mnuCovidTestSettings_GeneralSettings
        '
        Me.mnuCovidTestSettings_GeneralSettings.Name = "mnuCovidTestSettings_GeneralSettings"
        Me.mnuCovidTestSettings_GeneralSettings.Size = New System.Drawing.Size(180, 22)
        Me.mnuCovidTestSettings_GeneralSettings.Text = "Γενικές Ρυθμίσεις"
        '
        'frmCovid_Test
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.mnuCovidTestSettings)
        Me.Controls.Add(Me.btnExport2Excel)
        Me.Controls.Add(Me.chkShowAllColumns)
        Me.Controls.Add(Me.btnMore)
        Me.Controls.Add(Me.rbAllTmSynd)
        Me.Controls.Add(Me.rbAllStudents)
        Me.Controls.Add(Me.rbOnlyMe)
        Me.Controls.Add(Me.dgvTmSynd)
        Me.Controls.Add(Me.dgvStudents)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmCovid_Test"
        Me.Text = "Διαχείριση Covid Test"
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvTmSynd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuCovidTestSettings.ResumeLayout(False)
        Me.mnuCovidTestSettings.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgvStudents As DataGridView
    Friend WithEvents dgvTmSynd As DataGridView
    Friend WithEvents rbOnlyMe As RadioButton
    Friend WithEvents rbAllStudents As RadioButton
    Friend WithEvents rbAllTmSynd As RadioButton
    Friend WithEvents cmsSelectDate As ContextMenuStrip
    Friend WithEvents btnMore As Button
    Friend WithEvents chkShowAllColumns As CheckBox
    Friend WithEvents btnExport2Excel As Button
    Friend WithEvents mnuCovidTestSettings As MenuStrip
    Friend WithEvents ΡυθμίσειςToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuCovidTestSettings_GeneralSettings As ToolStripMenuItem
End Class
