<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmTeacherVisitHours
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
        Me.dgvTeachers = New System.Windows.Forms.DataGridView()
        Me.dgvMonday = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dgvTuesday = New System.Windows.Forms.DataGridView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dgvWednesday = New System.Windows.Forms.DataGridView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dgvThursday = New System.Windows.Forms.DataGridView()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.dgvFriday = New System.Windows.Forms.DataGridView()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.per21 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per22 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per23 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per24 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per25 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per26 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per27 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per28 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per11 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per12 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per13 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per14 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per15 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per16 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per17 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per18 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per31 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per32 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per33 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per34 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per35 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per36 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per37 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per38 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per41 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per42 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per43 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per44 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per45 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per46 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per47 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per48 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per51 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per52 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per53 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per54 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per55 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per56 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per57 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.per58 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        CType(Me.dgvTeachers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvMonday, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvTuesday, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvWednesday, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvThursday, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvFriday, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvTeachers
        '
        Me.dgvTeachers.AllowUserToAddRows = False
        Me.dgvTeachers.AllowUserToDeleteRows = False
        Me.dgvTeachers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvTeachers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTeachers.Location = New System.Drawing.Point(18, 18)
        Me.dgvTeachers.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvTeachers.Name = "dgvTeachers"
        Me.dgvTeachers.ReadOnly = True
        Me.dgvTeachers.Size = New System.Drawing.Size(268, 435)
        Me.dgvTeachers.TabIndex = 0
        '
        'dgvMonday
        '
        Me.dgvMonday.AllowUserToAddRows = False
        Me.dgvMonday.AllowUserToDeleteRows = False
        Me.dgvMonday.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvMonday.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMonday.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.per11, Me.per12, Me.per13, Me.per14, Me.per15, Me.per16, Me.per17, Me.per18})
        Me.dgvMonday.Location = New System.Drawing.Point(294, 43)
        Me.dgvMonday.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvMonday.Name = "dgvMonday"
        Me.dgvMonday.RowHeadersVisible = False
        Me.dgvMonday.Size = New System.Drawing.Size(244, 58)
        Me.dgvMonday.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(294, 18)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Δευτέρα"
        '
        'dgvTuesday
        '
        Me.dgvTuesday.AllowUserToAddRows = False
        Me.dgvTuesday.AllowUserToDeleteRows = False
        Me.dgvTuesday.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvTuesday.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTuesday.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.per21, Me.per22, Me.per23, Me.per24, Me.per25, Me.per26, Me.per27, Me.per28})
        Me.dgvTuesday.Location = New System.Drawing.Point(294, 131)
        Me.dgvTuesday.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvTuesday.Name = "dgvTuesday"
        Me.dgvTuesday.RowHeadersVisible = False
        Me.dgvTuesday.Size = New System.Drawing.Size(244, 58)
        Me.dgvTuesday.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(294, 106)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Τρίτη"
        '
        'dgvWednesday
        '
        Me.dgvWednesday.AllowUserToAddRows = False
        Me.dgvWednesday.AllowUserToDeleteRows = False
        Me.dgvWednesday.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvWednesday.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvWednesday.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.per31, Me.per32, Me.per33, Me.per34, Me.per35, Me.per36, Me.per37, Me.per38})
        Me.dgvWednesday.Location = New System.Drawing.Point(294, 219)
        Me.dgvWednesday.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvWednesday.Name = "dgvWednesday"
        Me.dgvWednesday.RowHeadersVisible = False
        Me.dgvWednesday.Size = New System.Drawing.Size(244, 58)
        Me.dgvWednesday.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(294, 194)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 20)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Τετάρτη"
        '
        'dgvThursday
        '
        Me.dgvThursday.AllowUserToAddRows = False
        Me.dgvThursday.AllowUserToDeleteRows = False
        Me.dgvThursday.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvThursday.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvThursday.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.per41, Me.per42, Me.per43, Me.per44, Me.per45, Me.per46, Me.per47, Me.per48})
        Me.dgvThursday.Location = New System.Drawing.Point(294, 307)
        Me.dgvThursday.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvThursday.Name = "dgvThursday"
        Me.dgvThursday.RowHeadersVisible = False
        Me.dgvThursday.Size = New System.Drawing.Size(244, 58)
        Me.dgvThursday.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(294, 282)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 20)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Πέμπτη"
        '
        'dgvFriday
        '
        Me.dgvFriday.AllowUserToAddRows = False
        Me.dgvFriday.AllowUserToDeleteRows = False
        Me.dgvFriday.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvFriday.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFriday.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.per51, Me.per52, Me.per53, Me.per54, Me.per55, Me.per56, Me.per57, Me.per58})
        Me.dgvFriday.Location = New System.Drawing.Point(294, 395)
        Me.dgvFriday.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvFriday.Name = "dgvFriday"
        Me.dgvFriday.RowHeadersVisible = False
        Me.dgvFriday.Size = New System.Drawing.Size(244, 58)
        Me.dgvFriday.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(294, 370)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(91, 20)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Παρασκευή"
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(400, 461)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(138, 39)
        Me.cmdSave.TabIndex = 3
        Me.cmdSave.Text = "Αποθήκευση"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'per21
        '
        Me.per21.HeaderText = "1"
        Me.per21.Name = "per21"
        Me.per21.Width = 30
        '
        'per22
        '
        Me.per22.HeaderText = "2"
        Me.per22.Name = "per22"
        Me.per22.Width = 30
        '
        'per23
        '
        Me.per23.HeaderText = "3"
        Me.per23.Name = "per23"
        Me.per23.Width = 30
        '
        'per24
        '
        Me.per24.HeaderText = "4"
        Me.per24.Name = "per24"
        Me.per24.Width = 30
        '
        'per25
        '
        Me.per25.HeaderText = "5"
        Me.per25.Name = "per25"
        Me.per25.Width = 30
        '
        'per26
        '
        Me.per26.HeaderText = "6"
        Me.per26.Name = "per26"
        Me.per26.Width = 30
        '
        'per27
        '
        Me.per27.HeaderText = "7"
        Me.per27.Name = "per27"
        Me.per27.Width = 30
        '
        'per28
        '
        Me.per28.HeaderText = "8"
        Me.per28.Name = "per28"
        Me.per28.Width = 30
        '
        'per11
        '
        Me.per11.HeaderText = "1"
        Me.per11.Name = "per11"
        Me.per11.Width = 30
        '
        'per12
        '
        Me.per12.HeaderText = "2"
        Me.per12.Name = "per12"
        Me.per12.Width = 30
        '
        'per13
        '
        Me.per13.HeaderText = "3"
        Me.per13.Name = "per13"
        Me.per13.Width = 30
        '
        'per14
        '
        Me.per14.HeaderText = "4"
        Me.per14.Name = "per14"
        Me.per14.Width = 30
        '
        'per15
        '
        Me.per15.HeaderText = "5"
        Me.per15.Name = "per15"
        Me.per15.Width = 30
        '
        'per16
        '
        Me.per16.HeaderText = "6"
        Me.per16.Name = "per16"
        Me.per16.Width = 30
        '
        'per17
        '
        Me.per17.HeaderText = "7"
        Me.per17.Name = "per17"
        Me.per17.Width = 30
        '
        'per18
        '
        Me.per18.HeaderText = "8"
        Me.per18.Name = "per18"
        Me.per18.Width = 30
        '
        'per31
        '
        Me.per31.HeaderText = "1"
        Me.per31.Name = "per31"
        Me.per31.Width = 30
        '
        'per32
        '
        Me.per32.HeaderText = "2"
        Me.per32.Name = "per32"
        Me.per32.Width = 30
        '
        'per33
        '
        Me.per33.HeaderText = "3"
        Me.per33.Name = "per33"
        Me.per33.Width = 30
        '
        'per34
        '
        Me.per34.HeaderText = "4"
        Me.per34.Name = "per34"
        Me.per34.Width = 30
        '
        'per35
        '
        Me.per35.HeaderText = "5"
        Me.per35.Name = "per35"
        Me.per35.Width = 30
        '
        'per36
        '
        Me.per36.HeaderText = "6"
        Me.per36.Name = "per36"
        Me.per36.Width = 30
        '
        'per37
        '
        Me.per37.HeaderText = "7"
        Me.per37.Name = "per37"
        Me.per37.Width = 30
        '
        'per38
        '
        Me.per38.HeaderText = "8"
        Me.per38.Name = "per38"
        Me.per38.Width = 30
        '
        'per41
        '
        Me.per41.HeaderText = "1"
        Me.per41.Name = "per41"
        Me.per41.Width = 30
        '
        'per42
        '
        Me.per42.HeaderText = "2"
        Me.per42.Name = "per42"
        Me.per42.Width = 30
        '
        'per43
        '
        Me.per43.HeaderText = "3"
        Me.per43.Name = "per43"
        Me.per43.Width = 30
        '
        'per44
        '
        Me.per44.HeaderText = "4"
        Me.per44.Name = "per44"
        Me.per44.Width = 30
        '
        'per45
        '
        Me.per45.HeaderText = "5"
        Me.per45.Name = "per45"
        Me.per45.Width = 30
        '
        'per46
        '
        Me.per46.HeaderText = "6"
        Me.per46.Name = "per46"
        Me.per46.Width = 30
        '
        'per47
        '
        Me.per47.HeaderText = "7"
        Me.per47.Name = "per47"
        Me.per47.Width = 30
        '
        'per48
        '
        Me.per48.HeaderText = "8"
        Me.per48.Name = "per48"
        Me.per48.Width = 30
        '
        'per51
        '
        Me.per51.HeaderText = "1"
        Me.per51.Name = "per51"
        Me.per51.Width = 30
        '
        'per52
        '
        Me.per52.HeaderText = "2"
        Me.per52.Name = "per52"
        Me.per52.Width = 30
        '
        'per53
        '
        Me.per53.HeaderText = "3"
        Me.per53.Name = "per53"
        Me.per53.Width = 30
        '
        'per54
        '
        Me.per54.HeaderText = "4"
        Me.per54.Name = "per54"
        Me.per54.Width = 30
        '
        'per55
        '
        Me.per55.HeaderText = "5"
        Me.per55.Name = "per55"
        Me.per55.Width = 30
        '
        'per56
        '
        Me.per56.HeaderText = "6"
        Me.per56.Name = "per56"
        Me.per56.Width = 30
        '
        'per57
        '
        Me.per57.HeaderText = "7"
        Me.per57.Name = "per57"
        Me.per57.Width = 30
        '
        'per58
        '
        Me.per58.HeaderText = "8"
        Me.per58.Name = "per58"
        Me.per58.Width = 30
        '
        'FrmTeacherVisitHours
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(551, 517)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.dgvFriday)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.dgvThursday)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.dgvWednesday)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dgvTuesday)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgvMonday)
        Me.Controls.Add(Me.dgvTeachers)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FrmTeacherVisitHours"
        Me.Text = "Ωράριο Επισκέψεων"
        CType(Me.dgvTeachers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvMonday, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvTuesday, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvWednesday, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvThursday, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvFriday, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgvTeachers As DataGridView
    Friend WithEvents dgvMonday As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents dgvTuesday As DataGridView
    Friend WithEvents Label2 As Label
    Friend WithEvents dgvWednesday As DataGridView
    Friend WithEvents Label3 As Label
    Friend WithEvents dgvThursday As DataGridView
    Friend WithEvents Label4 As Label
    Friend WithEvents dgvFriday As DataGridView
    Friend WithEvents Label5 As Label
    Friend WithEvents cmdSave As Button
    Friend WithEvents per11 As DataGridViewCheckBoxColumn
    Friend WithEvents per12 As DataGridViewCheckBoxColumn
    Friend WithEvents per13 As DataGridViewCheckBoxColumn
    Friend WithEvents per14 As DataGridViewCheckBoxColumn
    Friend WithEvents per15 As DataGridViewCheckBoxColumn
    Friend WithEvents per16 As DataGridViewCheckBoxColumn
    Friend WithEvents per17 As DataGridViewCheckBoxColumn
    Friend WithEvents per18 As DataGridViewCheckBoxColumn
    Friend WithEvents per21 As DataGridViewCheckBoxColumn
    Friend WithEvents per22 As DataGridViewCheckBoxColumn
    Friend WithEvents per23 As DataGridViewCheckBoxColumn
    Friend WithEvents per24 As DataGridViewCheckBoxColumn
    Friend WithEvents per25 As DataGridViewCheckBoxColumn
    Friend WithEvents per26 As DataGridViewCheckBoxColumn
    Friend WithEvents per27 As DataGridViewCheckBoxColumn
    Friend WithEvents per28 As DataGridViewCheckBoxColumn
    Friend WithEvents per31 As DataGridViewCheckBoxColumn
    Friend WithEvents per32 As DataGridViewCheckBoxColumn
    Friend WithEvents per33 As DataGridViewCheckBoxColumn
    Friend WithEvents per34 As DataGridViewCheckBoxColumn
    Friend WithEvents per35 As DataGridViewCheckBoxColumn
    Friend WithEvents per36 As DataGridViewCheckBoxColumn
    Friend WithEvents per37 As DataGridViewCheckBoxColumn
    Friend WithEvents per38 As DataGridViewCheckBoxColumn
    Friend WithEvents per41 As DataGridViewCheckBoxColumn
    Friend WithEvents per42 As DataGridViewCheckBoxColumn
    Friend WithEvents per43 As DataGridViewCheckBoxColumn
    Friend WithEvents per44 As DataGridViewCheckBoxColumn
    Friend WithEvents per45 As DataGridViewCheckBoxColumn
    Friend WithEvents per46 As DataGridViewCheckBoxColumn
    Friend WithEvents per47 As DataGridViewCheckBoxColumn
    Friend WithEvents per48 As DataGridViewCheckBoxColumn
    Friend WithEvents per51 As DataGridViewCheckBoxColumn
    Friend WithEvents per52 As DataGridViewCheckBoxColumn
    Friend WithEvents per53 As DataGridViewCheckBoxColumn
    Friend WithEvents per54 As DataGridViewCheckBoxColumn
    Friend WithEvents per55 As DataGridViewCheckBoxColumn
    Friend WithEvents per56 As DataGridViewCheckBoxColumn
    Friend WithEvents per57 As DataGridViewCheckBoxColumn
    Friend WithEvents per58 As DataGridViewCheckBoxColumn
End Class
