<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDailyAbsenceReport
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
        Me.dtpAbsenceReportDate = New System.Windows.Forms.DateTimePicker()
        Me.dgvAbsenceReport = New System.Windows.Forms.DataGridView()
        Me.dgvNoAbsence = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.rtbAbsentTeachers = New System.Windows.Forms.RichTextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.chkDoNotDisplayKanenas = New System.Windows.Forms.CheckBox()
        Me.dgvPunishments = New System.Windows.Forms.DataGridView()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdSMS = New System.Windows.Forms.Button()
        CType(Me.dgvAbsenceReport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvNoAbsence, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvPunishments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtpAbsenceReportDate
        '
        Me.dtpAbsenceReportDate.Location = New System.Drawing.Point(12, 12)
        Me.dtpAbsenceReportDate.Name = "dtpAbsenceReportDate"
        Me.dtpAbsenceReportDate.Size = New System.Drawing.Size(300, 26)
        Me.dtpAbsenceReportDate.TabIndex = 0
        '
        'dgvAbsenceReport
        '
        Me.dgvAbsenceReport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvAbsenceReport.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAbsenceReport.Location = New System.Drawing.Point(12, 360)
        Me.dgvAbsenceReport.Name = "dgvAbsenceReport"
        Me.dgvAbsenceReport.Size = New System.Drawing.Size(611, 61)
        Me.dgvAbsenceReport.TabIndex = 1
        '
        'dgvNoAbsence
        '
        Me.dgvNoAbsence.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvNoAbsence.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvNoAbsence.Location = New System.Drawing.Point(12, 203)
        Me.dgvNoAbsence.Name = "dgvNoAbsence"
        Me.dgvNoAbsence.Size = New System.Drawing.Size(611, 131)
        Me.dgvNoAbsence.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 176)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(466, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Δεν λήφθηκαν παρουσίες για τις παρακάτω περιόδους - Τμ/Συνδ:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 337)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(411, 20)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Απουσίες όπως έχουν καταχωρηθεί από τους καθηγητές:"
        '
        'rtbAbsentTeachers
        '
        Me.rtbAbsentTeachers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbAbsentTeachers.Location = New System.Drawing.Point(16, 82)
        Me.rtbAbsentTeachers.Name = "rtbAbsentTeachers"
        Me.rtbAbsentTeachers.ReadOnly = True
        Me.rtbAbsentTeachers.Size = New System.Drawing.Size(607, 85)
        Me.rtbAbsentTeachers.TabIndex = 5
        Me.rtbAbsentTeachers.Text = ""
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(419, 20)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Καθηγητές που απουσίαζαν 1 ή περισσότερες περιόδους:"
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(515, 575)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(108, 29)
        Me.btnPrint.TabIndex = 7
        Me.btnPrint.Text = "Εκτύπωση"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'chkDoNotDisplayKanenas
        '
        Me.chkDoNotDisplayKanenas.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkDoNotDisplayKanenas.AutoSize = True
        Me.chkDoNotDisplayKanenas.Location = New System.Drawing.Point(16, 580)
        Me.chkDoNotDisplayKanenas.Name = "chkDoNotDisplayKanenas"
        Me.chkDoNotDisplayKanenas.Size = New System.Drawing.Size(456, 24)
        Me.chkDoNotDisplayKanenas.TabIndex = 8
        Me.chkDoNotDisplayKanenas.Text = "Να ΜΗΝ εμφανίζεται καταχώρηση αν δεν απουσίαζε κανένας"
        Me.chkDoNotDisplayKanenas.UseVisualStyleBackColor = True
        '
        'dgvPunishments
        '
        Me.dgvPunishments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvPunishments.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPunishments.Location = New System.Drawing.Point(12, 447)
        Me.dgvPunishments.Name = "dgvPunishments"
        Me.dgvPunishments.Size = New System.Drawing.Size(611, 122)
        Me.dgvPunishments.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 424)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 20)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Αποβολές"
        '
        'cmdSMS
        '
        Me.cmdSMS.Location = New System.Drawing.Point(548, 173)
        Me.cmdSMS.Name = "cmdSMS"
        Me.cmdSMS.Size = New System.Drawing.Size(75, 27)
        Me.cmdSMS.TabIndex = 11
        Me.cmdSMS.Text = "SMS"
        Me.cmdSMS.UseVisualStyleBackColor = True
        '
        'frmDailyAbsenceReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(635, 616)
        Me.Controls.Add(Me.cmdSMS)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.dgvPunishments)
        Me.Controls.Add(Me.chkDoNotDisplayKanenas)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.rtbAbsentTeachers)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgvNoAbsence)
        Me.Controls.Add(Me.dgvAbsenceReport)
        Me.Controls.Add(Me.dtpAbsenceReportDate)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmDailyAbsenceReport"
        Me.Text = "Ημερήσιο Δελτίο Απουσιών"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvAbsenceReport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvNoAbsence, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvPunishments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dtpAbsenceReportDate As DateTimePicker
    Friend WithEvents dgvAbsenceReport As DataGridView
    Friend WithEvents dgvNoAbsence As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents rtbAbsentTeachers As RichTextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents btnPrint As Button
    Friend WithEvents chkDoNotDisplayKanenas As CheckBox
    Friend WithEvents dgvPunishments As DataGridView
    Friend WithEvents Label4 As Label
    Friend WithEvents cmdSMS As Button
End Class
