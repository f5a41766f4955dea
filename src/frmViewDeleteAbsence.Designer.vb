<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewDeleteAbsence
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
        Me.dgvViewDeleteAbsence = New System.Windows.Forms.DataGridView()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblTotalAbs = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblTotDays = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblMO = New System.Windows.Forms.Label()
        Me.lblSelected = New System.Windows.Forms.Label()
        CType(Me.dgvViewDeleteAbsence, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvViewDeleteAbsence
        '
        Me.dgvViewDeleteAbsence.AllowUserToAddRows = False
        Me.dgvViewDeleteAbsence.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvViewDeleteAbsence.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvViewDeleteAbsence.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvViewDeleteAbsence.Location = New System.Drawing.Point(18, 68)
        Me.dgvViewDeleteAbsence.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvViewDeleteAbsence.Name = "dgvViewDeleteAbsence"
        Me.dgvViewDeleteAbsence.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvViewDeleteAbsence.Size = New System.Drawing.Size(1026, 293)
        Me.dgvViewDeleteAbsence.TabIndex = 0
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(18, 14)
        Me.cmdDelete.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(236, 44)
        Me.cmdDelete.TabIndex = 1
        Me.cmdDelete.Text = "Διαγραφή Επιλεγμένων"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(266, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(260, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Συνολικός Αριθμός Καταχωρήσεων:"
        '
        'lblTotalAbs
        '
        Me.lblTotalAbs.AutoSize = True
        Me.lblTotalAbs.Location = New System.Drawing.Point(532, 9)
        Me.lblTotalAbs.Name = "lblTotalAbs"
        Me.lblTotalAbs.Size = New System.Drawing.Size(57, 20)
        Me.lblTotalAbs.TabIndex = 3
        Me.lblTotalAbs.Text = "Label2"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(304, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(222, 20)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Μέρες Λειτουργίας Σχολείου:"
        '
        'lblTotDays
        '
        Me.lblTotDays.AutoSize = True
        Me.lblTotDays.Location = New System.Drawing.Point(532, 38)
        Me.lblTotDays.Name = "lblTotDays"
        Me.lblTotDays.Size = New System.Drawing.Size(57, 20)
        Me.lblTotDays.TabIndex = 5
        Me.lblTotDays.Text = "Label3"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(637, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(157, 20)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Καταχωρήσεις/Μέρα:"
        '
        'lblMO
        '
        Me.lblMO.AutoSize = True
        Me.lblMO.Location = New System.Drawing.Point(800, 9)
        Me.lblMO.Name = "lblMO"
        Me.lblMO.Size = New System.Drawing.Size(57, 20)
        Me.lblMO.TabIndex = 7
        Me.lblMO.Text = "Label4"
        '
        'lblSelected
        '
        Me.lblSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSelected.AutoSize = True
        Me.lblSelected.Location = New System.Drawing.Point(14, 366)
        Me.lblSelected.Name = "lblSelected"
        Me.lblSelected.Size = New System.Drawing.Size(57, 20)
        Me.lblSelected.TabIndex = 8
        Me.lblSelected.Text = "Label4"
        '
        'frmViewDeleteAbsence
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1062, 395)
        Me.Controls.Add(Me.lblSelected)
        Me.Controls.Add(Me.lblMO)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblTotDays)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblTotalAbs)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.dgvViewDeleteAbsence)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmViewDeleteAbsence"
        Me.Text = "Προβολή Διαγραφή Απουσιών"
        CType(Me.dgvViewDeleteAbsence, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgvViewDeleteAbsence As System.Windows.Forms.DataGridView
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblTotalAbs As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblTotDays As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblMO As System.Windows.Forms.Label
    Friend WithEvents lblSelected As System.Windows.Forms.Label
End Class
