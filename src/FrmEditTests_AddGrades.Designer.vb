<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEditTests_AddGrades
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblSubject = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lbltstDate = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblTmSynd = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtTstComment = New System.Windows.Forms.TextBox()
        Me.dgvGrades = New System.Windows.Forms.DataGridView()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblTotStudents = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblMO = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.DtretDate = New System.Windows.Forms.DateTimePicker()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblSTD = New System.Windows.Forms.Label()
        Me.cmdtstAddGradesOverview = New System.Windows.Forms.Button()
        Me.chkTestIncludeInReports = New System.Windows.Forms.CheckBox()
        CType(Me.dgvGrades, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 20)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Μάθημα:"
        '
        'lblSubject
        '
        Me.lblSubject.AutoSize = True
        Me.lblSubject.Location = New System.Drawing.Point(98, 20)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Size = New System.Drawing.Size(0, 20)
        Me.lblSubject.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Ημερομηνία:"
        '
        'lbltstDate
        '
        Me.lbltstDate.AutoSize = True
        Me.lbltstDate.Location = New System.Drawing.Point(124, 44)
        Me.lbltstDate.Name = "lbltstDate"
        Me.lbltstDate.Size = New System.Drawing.Size(0, 20)
        Me.lbltstDate.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 20)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Τμήμα/Συνδιδασκαλία:"
        '
        'lblTmSynd
        '
        Me.lblTmSynd.AutoSize = True
        Me.lblTmSynd.Location = New System.Drawing.Point(194, 70)
        Me.lblTmSynd.Name = "lblTmSynd"
        Me.lblTmSynd.Size = New System.Drawing.Size(0, 20)
        Me.lblTmSynd.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(24, 94)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 20)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Σχόλια:"
        '
        'txtTstComment
        '
        Me.txtTstComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTstComment.Location = New System.Drawing.Point(88, 91)
        Me.txtTstComment.Name = "txtTstComment"
        Me.txtTstComment.Size = New System.Drawing.Size(350, 26)
        Me.txtTstComment.TabIndex = 7
        '
        'dgvGrades
        '
        Me.dgvGrades.AllowUserToAddRows = False
        Me.dgvGrades.AllowUserToDeleteRows = False
        Me.dgvGrades.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvGrades.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvGrades.Location = New System.Drawing.Point(28, 123)
        Me.dgvGrades.Name = "dgvGrades"
        Me.dgvGrades.Size = New System.Drawing.Size(688, 105)
        Me.dgvGrades.TabIndex = 8
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(595, 279)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(121, 50)
        Me.cmdSave.TabIndex = 9
        Me.cmdSave.Text = "Αποθήκευση"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(29, 244)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 20)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Σύνολο Μαθητών:"
        '
        'lblTotStudents
        '
        Me.lblTotStudents.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTotStudents.AutoSize = True
        Me.lblTotStudents.Location = New System.Drawing.Point(171, 244)
        Me.lblTotStudents.Name = "lblTotStudents"
        Me.lblTotStudents.Size = New System.Drawing.Size(0, 20)
        Me.lblTotStudents.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(60, 266)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(105, 20)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Μέσος Όρος:"
        '
        'lblMO
        '
        Me.lblMO.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblMO.AutoSize = True
        Me.lblMO.Location = New System.Drawing.Point(171, 266)
        Me.lblMO.Name = "lblMO"
        Me.lblMO.Size = New System.Drawing.Size(0, 20)
        Me.lblMO.TabIndex = 13
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label7.Location = New System.Drawing.Point(30, 308)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(364, 17)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Μαθητές με βαθμολογία 0 δεν μετρούν στον Μέσο Όρο."
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(415, 9)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(185, 20)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Ημερομηνία Επιστροφής"
        '
        'DtretDate
        '
        Me.DtretDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DtretDate.Location = New System.Drawing.Point(419, 38)
        Me.DtretDate.Name = "DtretDate"
        Me.DtretDate.Size = New System.Drawing.Size(297, 26)
        Me.DtretDate.TabIndex = 16
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(32, 286)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(133, 20)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "Τυπική Απόκλιση:"
        '
        'lblSTD
        '
        Me.lblSTD.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSTD.AutoSize = True
        Me.lblSTD.Location = New System.Drawing.Point(171, 286)
        Me.lblSTD.Name = "lblSTD"
        Me.lblSTD.Size = New System.Drawing.Size(0, 20)
        Me.lblSTD.TabIndex = 13
        '
        'cmdtstAddGradesOverview
        '
        Me.cmdtstAddGradesOverview.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdtstAddGradesOverview.Location = New System.Drawing.Point(457, 279)
        Me.cmdtstAddGradesOverview.Name = "cmdtstAddGradesOverview"
        Me.cmdtstAddGradesOverview.Size = New System.Drawing.Size(132, 50)
        Me.cmdtstAddGradesOverview.TabIndex = 17
        Me.cmdtstAddGradesOverview.Text = "Συγκεντρωτική Κατάσταση"
        Me.cmdtstAddGradesOverview.UseVisualStyleBackColor = True
        '
        'chkTestIncludeInReports
        '
        Me.chkTestIncludeInReports.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkTestIncludeInReports.AutoSize = True
        Me.chkTestIncludeInReports.Location = New System.Drawing.Point(444, 90)
        Me.chkTestIncludeInReports.Name = "chkTestIncludeInReports"
        Me.chkTestIncludeInReports.Size = New System.Drawing.Size(272, 24)
        Me.chkTestIncludeInReports.TabIndex = 18
        Me.chkTestIncludeInReports.Text = "Να περιλαμβάνεται στις αναφορές"
        Me.chkTestIncludeInReports.UseVisualStyleBackColor = True
        '
        'FrmEditTests_AddGrades
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(728, 339)
        Me.Controls.Add(Me.chkTestIncludeInReports)
        Me.Controls.Add(Me.cmdtstAddGradesOverview)
        Me.Controls.Add(Me.DtretDate)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblSTD)
        Me.Controls.Add(Me.lblMO)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblTotStudents)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.dgvGrades)
        Me.Controls.Add(Me.txtTstComment)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblTmSynd)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lbltstDate)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblSubject)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FrmEditTests_AddGrades"
        Me.Text = "Βαθμολογία Διαγωνίσματος"
        CType(Me.dgvGrades, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents lblSubject As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lbltstDate As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents lblTmSynd As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents txtTstComment As TextBox
    Friend WithEvents dgvGrades As DataGridView
    Friend WithEvents cmdSave As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents lblTotStudents As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents lblMO As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents DtretDate As DateTimePicker
    Friend WithEvents Label9 As Label
    Friend WithEvents lblSTD As Label
    Friend WithEvents cmdtstAddGradesOverview As Button
    Friend WithEvents chkTestIncludeInReports As CheckBox
End Class
