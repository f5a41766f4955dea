<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIncompleteTimeTable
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
        Me.dgvAvailableTeavhers = New System.Windows.Forms.DataGridView()
        Me.dgvIncompletePeriods = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.chkShowAll = New System.Windows.Forms.CheckBox()
        CType(Me.dgvAvailableTeavhers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvIncompletePeriods, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvAvailableTeavhers
        '
        Me.dgvAvailableTeavhers.AllowUserToAddRows = False
        Me.dgvAvailableTeavhers.AllowUserToDeleteRows = False
        Me.dgvAvailableTeavhers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvAvailableTeavhers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAvailableTeavhers.Location = New System.Drawing.Point(494, 106)
        Me.dgvAvailableTeavhers.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvAvailableTeavhers.Name = "dgvAvailableTeavhers"
        Me.dgvAvailableTeavhers.ReadOnly = True
        Me.dgvAvailableTeavhers.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvAvailableTeavhers.Size = New System.Drawing.Size(387, 246)
        Me.dgvAvailableTeavhers.TabIndex = 0
        '
        'dgvIncompletePeriods
        '
        Me.dgvIncompletePeriods.AllowUserToAddRows = False
        Me.dgvIncompletePeriods.AllowUserToDeleteRows = False
        Me.dgvIncompletePeriods.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvIncompletePeriods.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvIncompletePeriods.Location = New System.Drawing.Point(18, 106)
        Me.dgvIncompletePeriods.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvIncompletePeriods.Name = "dgvIncompletePeriods"
        Me.dgvIncompletePeriods.ReadOnly = True
        Me.dgvIncompletePeriods.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvIncompletePeriods.Size = New System.Drawing.Size(425, 246)
        Me.dgvIncompletePeriods.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(490, 9)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(391, 57)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Πατήστε διπλό κλικ για να ορίσετε τον επιλεγμένο καθηγητή ως Διδάσκων του επιλεγμένο" & _
    "υ μαθήματος."
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(18, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(425, 92)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Μαθήματα (Περίοδοι και Αίθουσες) για τα οποία δεν έχει οριστεί καθηγητής." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Πατήστε διπλό κλικ γι" & _
    "α να αφαιρέσετε την ώρα από τον καθηγητή."
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(18, 397)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(121, 34)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "Έξοδος"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'chkShowAll
        '
        Me.chkShowAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowAll.AutoSize = True
        Me.chkShowAll.Location = New System.Drawing.Point(18, 360)
        Me.chkShowAll.Name = "chkShowAll"
        Me.chkShowAll.Size = New System.Drawing.Size(266, 24)
        Me.chkShowAll.TabIndex = 5
        Me.chkShowAll.Text = "Να εμφανιστούν όλες οι περίοδοι."
        Me.chkShowAll.UseVisualStyleBackColor = True
        '
        'frmIncompleteTimeTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(894, 443)
        Me.Controls.Add(Me.chkShowAll)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgvIncompletePeriods)
        Me.Controls.Add(Me.dgvAvailableTeavhers)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmIncompleteTimeTable"
        Me.Text = "Προβλήματα στο Ωρολόγιο"
        CType(Me.dgvAvailableTeavhers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvIncompletePeriods, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvAvailableTeavhers As System.Windows.Forms.DataGridView
    Friend WithEvents dgvIncompletePeriods As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents chkShowAll As System.Windows.Forms.CheckBox
End Class
