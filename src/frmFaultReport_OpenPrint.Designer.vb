<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFaultReport_OpenPrint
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
        Me.dgvFaultReports_My = New System.Windows.Forms.DataGridView()
        Me.dgvFaultReports_Me = New System.Windows.Forms.DataGridView()
        Me.dgvFaultReports_Others = New System.Windows.Forms.DataGridView()
        Me.chkShowOnlyPending = New System.Windows.Forms.CheckBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.dgvAnalysis = New System.Windows.Forms.DataGridView()
        Me.lblTotProblemsSolved = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.lblTotPer = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblTotHours = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dgvManHours = New System.Windows.Forms.DataGridView()
        Me.btnDelete = New System.Windows.Forms.Button()
        CType(Me.dgvFaultReports_My, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvFaultReports_Me, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvFaultReports_Others, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.dgvAnalysis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        CType(Me.dgvManHours, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvFaultReports_My
        '
        Me.dgvFaultReports_My.AllowUserToAddRows = False
        Me.dgvFaultReports_My.AllowUserToDeleteRows = False
        Me.dgvFaultReports_My.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvFaultReports_My.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFaultReports_My.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvFaultReports_My.Location = New System.Drawing.Point(6, 6)
        Me.dgvFaultReports_My.Name = "dgvFaultReports_My"
        Me.dgvFaultReports_My.ReadOnly = True
        Me.dgvFaultReports_My.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvFaultReports_My.Size = New System.Drawing.Size(857, 251)
        Me.dgvFaultReports_My.TabIndex = 3
        '
        'dgvFaultReports_Me
        '
        Me.dgvFaultReports_Me.AllowUserToAddRows = False
        Me.dgvFaultReports_Me.AllowUserToDeleteRows = False
        Me.dgvFaultReports_Me.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvFaultReports_Me.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFaultReports_Me.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvFaultReports_Me.Location = New System.Drawing.Point(6, 6)
        Me.dgvFaultReports_Me.Name = "dgvFaultReports_Me"
        Me.dgvFaultReports_Me.ReadOnly = True
        Me.dgvFaultReports_Me.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvFaultReports_Me.Size = New System.Drawing.Size(857, 251)
        Me.dgvFaultReports_Me.TabIndex = 3
        '
        'dgvFaultReports_Others
        '
        Me.dgvFaultReports_Others.AllowUserToAddRows = False
        Me.dgvFaultReports_Others.AllowUserToDeleteRows = False
        Me.dgvFaultReports_Others.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvFaultReports_Others.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFaultReports_Others.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvFaultReports_Others.Location = New System.Drawing.Point(6, 6)
        Me.dgvFaultReports_Others.Name = "dgvFaultReports_Others"
        Me.dgvFaultReports_Others.ReadOnly = True
        Me.dgvFaultReports_Others.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvFaultReports_Others.Size = New System.Drawing.Size(857, 251)
        Me.dgvFaultReports_Others.TabIndex = 3
        '
        'chkShowOnlyPending
        '
        Me.chkShowOnlyPending.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowOnlyPending.AutoSize = True
        Me.chkShowOnlyPending.Location = New System.Drawing.Point(16, 314)
        Me.chkShowOnlyPending.Name = "chkShowOnlyPending"
        Me.chkShowOnlyPending.Size = New System.Drawing.Size(344, 24)
        Me.chkShowOnlyPending.TabIndex = 4
        Me.chkShowOnlyPending.Text = "Εμφάνιση μόνο των αναφορών που εκκρεμούν"
        Me.chkShowOnlyPending.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(877, 296)
        Me.TabControl1.TabIndex = 5
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.dgvFaultReports_My)
        Me.TabPage1.Location = New System.Drawing.Point(4, 29)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(869, 263)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Οι αναφορές μου"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.dgvFaultReports_Me)
        Me.TabPage2.Location = New System.Drawing.Point(4, 29)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(869, 263)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Αναφορές που απεθύνονται σε εμένα"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.dgvFaultReports_Others)
        Me.TabPage3.Location = New System.Drawing.Point(4, 29)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(869, 263)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Αναφορές προς άλλους"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.dgvAnalysis)
        Me.TabPage4.Controls.Add(Me.lblTotProblemsSolved)
        Me.TabPage4.Controls.Add(Me.Label1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 29)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(869, 263)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Σύνολα"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'dgvAnalysis
        '
        Me.dgvAnalysis.AllowUserToAddRows = False
        Me.dgvAnalysis.AllowUserToDeleteRows = False
        Me.dgvAnalysis.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvAnalysis.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvAnalysis.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAnalysis.Location = New System.Drawing.Point(3, 35)
        Me.dgvAnalysis.Name = "dgvAnalysis"
        Me.dgvAnalysis.Size = New System.Drawing.Size(860, 225)
        Me.dgvAnalysis.TabIndex = 2
        '
        'lblTotProblemsSolved
        '
        Me.lblTotProblemsSolved.AutoSize = True
        Me.lblTotProblemsSolved.Location = New System.Drawing.Point(328, 12)
        Me.lblTotProblemsSolved.Name = "lblTotProblemsSolved"
        Me.lblTotProblemsSolved.Size = New System.Drawing.Size(27, 20)
        Me.lblTotProblemsSolved.TabIndex = 1
        Me.lblTotProblemsSolved.Text = "00"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(310, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Σύνολο Προβληματων που έχουν επιλυθεί:"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.lblTotPer)
        Me.TabPage5.Controls.Add(Me.Label3)
        Me.TabPage5.Controls.Add(Me.lblTotHours)
        Me.TabPage5.Controls.Add(Me.Label2)
        Me.TabPage5.Controls.Add(Me.dgvManHours)
        Me.TabPage5.Location = New System.Drawing.Point(4, 29)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(869, 263)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Ανθρωποώρες"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'lblTotPer
        '
        Me.lblTotPer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotPer.AutoSize = True
        Me.lblTotPer.Location = New System.Drawing.Point(744, 208)
        Me.lblTotPer.Name = "lblTotPer"
        Me.lblTotPer.Size = New System.Drawing.Size(18, 20)
        Me.lblTotPer.TabIndex = 9
        Me.lblTotPer.Text = "0"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(600, 208)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(138, 20)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Σύνολο Περιόδων:"
        '
        'lblTotHours
        '
        Me.lblTotHours.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotHours.AutoSize = True
        Me.lblTotHours.Location = New System.Drawing.Point(744, 240)
        Me.lblTotHours.Name = "lblTotHours"
        Me.lblTotHours.Size = New System.Drawing.Size(18, 20)
        Me.lblTotHours.TabIndex = 7
        Me.lblTotHours.Text = "0"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(630, 240)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(108, 20)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Σύνολο Ωρών:"
        '
        'dgvManHours
        '
        Me.dgvManHours.AllowUserToAddRows = False
        Me.dgvManHours.AllowUserToDeleteRows = False
        Me.dgvManHours.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvManHours.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvManHours.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvManHours.Location = New System.Drawing.Point(3, 3)
        Me.dgvManHours.Name = "dgvManHours"
        Me.dgvManHours.RowHeadersVisible = False
        Me.dgvManHours.Size = New System.Drawing.Size(860, 202)
        Me.dgvManHours.TabIndex = 0
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(748, 310)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(131, 28)
        Me.btnDelete.TabIndex = 6
        Me.btnDelete.Text = "Διαγραφή"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'frmFaultReport_OpenPrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(894, 346)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.chkShowOnlyPending)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmFaultReport_OpenPrint"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Άνοιγμα Εκτύπωση Αναφοράς"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvFaultReports_My, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvFaultReports_Me, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvFaultReports_Others, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        CType(Me.dgvAnalysis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        CType(Me.dgvManHours, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvFaultReports_My As System.Windows.Forms.DataGridView
    Friend WithEvents dgvFaultReports_Me As System.Windows.Forms.DataGridView
    Friend WithEvents dgvFaultReports_Others As System.Windows.Forms.DataGridView
    Friend WithEvents chkShowOnlyPending As CheckBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents btnDelete As Button
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents dgvAnalysis As DataGridView
    Friend WithEvents lblTotProblemsSolved As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents dgvManHours As DataGridView
    Friend WithEvents lblTotHours As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lblTotPer As Label
    Friend WithEvents Label3 As Label
End Class
