<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewAlternateChanges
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
        Me.dgvAlternateChanges = New System.Windows.Forms.DataGridView()
        Me.cndCancel = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        CType(Me.dgvAlternateChanges, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvAlternateChanges
        '
        Me.dgvAlternateChanges.AllowUserToAddRows = False
        Me.dgvAlternateChanges.AllowUserToDeleteRows = False
        Me.dgvAlternateChanges.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvAlternateChanges.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAlternateChanges.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvAlternateChanges.Location = New System.Drawing.Point(18, 18)
        Me.dgvAlternateChanges.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvAlternateChanges.Name = "dgvAlternateChanges"
        Me.dgvAlternateChanges.Size = New System.Drawing.Size(643, 231)
        Me.dgvAlternateChanges.TabIndex = 0
        '
        'cndCancel
        '
        Me.cndCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cndCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cndCancel.Location = New System.Drawing.Point(18, 259)
        Me.cndCancel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cndCancel.Name = "cndCancel"
        Me.cndCancel.Size = New System.Drawing.Size(112, 35)
        Me.cndCancel.TabIndex = 1
        Me.cndCancel.Text = "Επιστροφή"
        Me.cndCancel.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Location = New System.Drawing.Point(138, 259)
        Me.cmdDelete.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(112, 35)
        Me.cmdDelete.TabIndex = 2
        Me.cmdDelete.Text = "Διαγραφή"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'frmViewAlternateChanges
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cndCancel
        Me.ClientSize = New System.Drawing.Size(683, 307)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cndCancel)
        Me.Controls.Add(Me.dgvAlternateChanges)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmViewAlternateChanges"
        Me.Text = "Προβολή Επεξεργασία Εναλλαγών Προγράμματος"
        CType(Me.dgvAlternateChanges, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvAlternateChanges As System.Windows.Forms.DataGridView
    Friend WithEvents cndCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
End Class
