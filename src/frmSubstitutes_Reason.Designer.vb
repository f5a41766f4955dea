<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSubstitutes_Reason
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
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend2 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.dtpSelectAbsentDate = New System.Windows.Forms.DateTimePicker()
        Me.dgvAbsentsReasonsPerDate = New System.Windows.Forms.DataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.rbWeek = New System.Windows.Forms.RadioButton()
        Me.rbMonth = New System.Windows.Forms.RadioButton()
        Me.rbdDay = New System.Windows.Forms.RadioButton()
        Me.rbDay = New System.Windows.Forms.RadioButton()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.lblSubsAssigned_Projection = New System.Windows.Forms.Label()
        Me.lblTotalPeriods_Projection = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblSubsLeft = New System.Windows.Forms.Label()
        Me.lblSubsAssigned = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblTotalPeriods = New System.Windows.Forms.Label()
        Me.lblTotalAtoma = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.dgvDetails_PerTeacher = New System.Windows.Forms.DataGridView()
        Me.dgvDetails = New System.Windows.Forms.DataGridView()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.dgvAbsentsReasonsPerDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.dgvDetails_PerTeacher, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvDetails, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TabControl1.Size = New System.Drawing.Size(1161, 360)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnPrint)
        Me.TabPage1.Controls.Add(Me.btnSave)
        Me.TabPage1.Controls.Add(Me.dtpSelectAbsentDate)
        Me.TabPage1.Controls.Add(Me.dgvAbsentsReasonsPerDate)
        Me.TabPage1.Location = New System.Drawing.Point(4, 29)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1153, 327)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Αιτιολόγηση Απουσιών"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(6, 292)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(114, 29)
        Me.btnPrint.TabIndex = 3
        Me.btnPrint.Text = "Εκτύπωση"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(1032, 292)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(115, 29)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "Αποθήκευση"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'dtpSelectAbsentDate
        '
        Me.dtpSelectAbsentDate.Location = New System.Drawing.Point(6, 6)
        Me.dtpSelectAbsentDate.Name = "dtpSelectAbsentDate"
        Me.dtpSelectAbsentDate.Size = New System.Drawing.Size(311, 26)
        Me.dtpSelectAbsentDate.TabIndex = 1
        '
        'dgvAbsentsReasonsPerDate
        '
        Me.dgvAbsentsReasonsPerDate.AllowUserToAddRows = False
        Me.dgvAbsentsReasonsPerDate.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvAbsentsReasonsPerDate.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAbsentsReasonsPerDate.Location = New System.Drawing.Point(6, 38)
        Me.dgvAbsentsReasonsPerDate.Name = "dgvAbsentsReasonsPerDate"
        Me.dgvAbsentsReasonsPerDate.Size = New System.Drawing.Size(1141, 248)
        Me.dgvAbsentsReasonsPerDate.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.rbWeek)
        Me.TabPage2.Controls.Add(Me.rbMonth)
        Me.TabPage2.Controls.Add(Me.rbdDay)
        Me.TabPage2.Controls.Add(Me.rbDay)
        Me.TabPage2.Controls.Add(Me.Chart1)
        Me.TabPage2.Controls.Add(Me.lblSubsAssigned_Projection)
        Me.TabPage2.Controls.Add(Me.lblTotalPeriods_Projection)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.lblSubsLeft)
        Me.TabPage2.Controls.Add(Me.lblSubsAssigned)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.lblTotalPeriods)
        Me.TabPage2.Controls.Add(Me.lblTotalAtoma)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 29)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1153, 327)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Σύνολα"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'rbWeek
        '
        Me.rbWeek.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbWeek.AutoSize = True
        Me.rbWeek.Location = New System.Drawing.Point(260, 297)
        Me.rbWeek.Name = "rbWeek"
        Me.rbWeek.Size = New System.Drawing.Size(101, 24)
        Me.rbWeek.TabIndex = 11
        Me.rbWeek.Text = "Εβδομάδα"
        Me.rbWeek.UseVisualStyleBackColor = True
        '
        'rbMonth
        '
        Me.rbMonth.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbMonth.AutoSize = True
        Me.rbMonth.Location = New System.Drawing.Point(180, 297)
        Me.rbMonth.Name = "rbMonth"
        Me.rbMonth.Size = New System.Drawing.Size(74, 24)
        Me.rbMonth.TabIndex = 10
        Me.rbMonth.Text = "Μήνας"
        Me.rbMonth.UseVisualStyleBackColor = True
        '
        'rbdDay
        '
        Me.rbdDay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbdDay.AutoSize = True
        Me.rbdDay.Location = New System.Drawing.Point(96, 297)
        Me.rbdDay.Name = "rbdDay"
        Me.rbdDay.Size = New System.Drawing.Size(74, 24)
        Me.rbdDay.TabIndex = 9
        Me.rbdDay.Text = "Ημέρα"
        Me.rbdDay.UseVisualStyleBackColor = True
        '
        'rbDay
        '
        Me.rbDay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbDay.AutoSize = True
        Me.rbDay.Location = New System.Drawing.Point(24, 297)
        Me.rbDay.Name = "rbDay"
        Me.rbDay.Size = New System.Drawing.Size(66, 24)
        Me.rbDay.TabIndex = 9
        Me.rbDay.Text = "Μέρα"
        Me.rbDay.UseVisualStyleBackColor = True
        '
        'Chart1
        '
        Me.Chart1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ChartArea2.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea2)
        Legend2.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend2)
        Me.Chart1.Location = New System.Drawing.Point(24, 157)
        Me.Chart1.Name = "Chart1"
        Me.Chart1.Size = New System.Drawing.Size(691, 134)
        Me.Chart1.TabIndex = 8
        Me.Chart1.Text = "Chart1"
        '
        'lblSubsAssigned_Projection
        '
        Me.lblSubsAssigned_Projection.AutoSize = True
        Me.lblSubsAssigned_Projection.Location = New System.Drawing.Point(416, 89)
        Me.lblSubsAssigned_Projection.Name = "lblSubsAssigned_Projection"
        Me.lblSubsAssigned_Projection.Size = New System.Drawing.Size(57, 20)
        Me.lblSubsAssigned_Projection.TabIndex = 7
        Me.lblSubsAssigned_Projection.Text = "Label7"
        '
        'lblTotalPeriods_Projection
        '
        Me.lblTotalPeriods_Projection.AutoSize = True
        Me.lblTotalPeriods_Projection.Location = New System.Drawing.Point(389, 58)
        Me.lblTotalPeriods_Projection.Name = "lblTotalPeriods_Projection"
        Me.lblTotalPeriods_Projection.Size = New System.Drawing.Size(57, 20)
        Me.lblTotalPeriods_Projection.TabIndex = 7
        Me.lblTotalPeriods_Projection.Text = "Label7"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(296, 58)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(87, 20)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Πρόβλεψη:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(323, 89)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(87, 20)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Πρόβλεψη:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 121)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(226, 20)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Αναπληρώσεις που απομένουν:"
        '
        'lblSubsLeft
        '
        Me.lblSubsLeft.AutoSize = True
        Me.lblSubsLeft.Location = New System.Drawing.Point(252, 121)
        Me.lblSubsLeft.Name = "lblSubsLeft"
        Me.lblSubsLeft.Size = New System.Drawing.Size(57, 20)
        Me.lblSubsLeft.TabIndex = 4
        Me.lblSubsLeft.Text = "Label4"
        '
        'lblSubsAssigned
        '
        Me.lblSubsAssigned.AutoSize = True
        Me.lblSubsAssigned.Location = New System.Drawing.Point(260, 89)
        Me.lblSubsAssigned.Name = "lblSubsAssigned"
        Me.lblSubsAssigned.Size = New System.Drawing.Size(57, 20)
        Me.lblSubsAssigned.TabIndex = 4
        Me.lblSubsAssigned.Text = "Label4"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 89)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(234, 20)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Αναπληρώσεις που ανατέθηκαν:"
        '
        'lblTotalPeriods
        '
        Me.lblTotalPeriods.AutoSize = True
        Me.lblTotalPeriods.Location = New System.Drawing.Point(233, 58)
        Me.lblTotalPeriods.Name = "lblTotalPeriods"
        Me.lblTotalPeriods.Size = New System.Drawing.Size(57, 20)
        Me.lblTotalPeriods.TabIndex = 2
        Me.lblTotalPeriods.Text = "Label3"
        '
        'lblTotalAtoma
        '
        Me.lblTotalAtoma.AutoSize = True
        Me.lblTotalAtoma.Location = New System.Drawing.Point(217, 29)
        Me.lblTotalAtoma.Name = "lblTotalAtoma"
        Me.lblTotalAtoma.Size = New System.Drawing.Size(57, 20)
        Me.lblTotalAtoma.TabIndex = 2
        Me.lblTotalAtoma.Text = "Label3"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(207, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Σύνολο Απόντων (περίοδοι):"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(191, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Σύνολο Απόντων (άτομα):"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.dgvDetails_PerTeacher)
        Me.TabPage3.Controls.Add(Me.dgvDetails)
        Me.TabPage3.Location = New System.Drawing.Point(4, 29)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(1153, 327)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Αναλυτικά"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'dgvDetails_PerTeacher
        '
        Me.dgvDetails_PerTeacher.AllowUserToAddRows = False
        Me.dgvDetails_PerTeacher.AllowUserToDeleteRows = False
        Me.dgvDetails_PerTeacher.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvDetails_PerTeacher.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDetails_PerTeacher.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvDetails_PerTeacher.Location = New System.Drawing.Point(459, 3)
        Me.dgvDetails_PerTeacher.Name = "dgvDetails_PerTeacher"
        Me.dgvDetails_PerTeacher.Size = New System.Drawing.Size(691, 321)
        Me.dgvDetails_PerTeacher.TabIndex = 1
        '
        'dgvDetails
        '
        Me.dgvDetails.AllowUserToAddRows = False
        Me.dgvDetails.AllowUserToDeleteRows = False
        Me.dgvDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDetails.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvDetails.Location = New System.Drawing.Point(3, 3)
        Me.dgvDetails.Name = "dgvDetails"
        Me.dgvDetails.Size = New System.Drawing.Size(450, 321)
        Me.dgvDetails.TabIndex = 0
        '
        'frmSubstitutes_Reason
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1185, 384)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmSubstitutes_Reason"
        Me.Text = "Αιτιολόγηση Απουσιών"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.dgvAbsentsReasonsPerDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        CType(Me.dgvDetails_PerTeacher, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents dtpSelectAbsentDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dgvAbsentsReasonsPerDate As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lblTotalPeriods As System.Windows.Forms.Label
    Friend WithEvents lblTotalAtoma As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblSubsAssigned As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblSubsLeft As System.Windows.Forms.Label
    Friend WithEvents lblSubsAssigned_Projection As System.Windows.Forms.Label
    Friend WithEvents lblTotalPeriods_Projection As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents dgvDetails As System.Windows.Forms.DataGridView
    Friend WithEvents dgvDetails_PerTeacher As System.Windows.Forms.DataGridView
    Friend WithEvents rbMonth As System.Windows.Forms.RadioButton
    Friend WithEvents rbDay As System.Windows.Forms.RadioButton
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents rbWeek As System.Windows.Forms.RadioButton
    Friend WithEvents rbdDay As System.Windows.Forms.RadioButton
    Friend WithEvents btnPrint As System.Windows.Forms.Button
End Class
