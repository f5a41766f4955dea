<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegistration_Exclude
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
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.dgvOpen = New System.Windows.Forms.DataGridView()
        Me.dgvExcluded = New System.Windows.Forms.DataGridView()
        CType(Me.dgvOpen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvExcluded, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(94, 20)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Αναζήτηση:"
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(118, 10)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(237, 26)
        Me.txtSearch.TabIndex = 22
        '
        'dgvOpen
        '
        Me.dgvOpen.AllowUserToAddRows = False
        Me.dgvOpen.AllowUserToDeleteRows = False
        Me.dgvOpen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvOpen.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvOpen.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvOpen.Location = New System.Drawing.Point(12, 48)
        Me.dgvOpen.Name = "dgvOpen"
        Me.dgvOpen.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvOpen.Size = New System.Drawing.Size(497, 326)
        Me.dgvOpen.TabIndex = 21
        '
        'dgvExcluded
        '
        Me.dgvExcluded.AllowUserToAddRows = False
        Me.dgvExcluded.AllowUserToDeleteRows = False
        Me.dgvExcluded.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvExcluded.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvExcluded.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvExcluded.Location = New System.Drawing.Point(515, 47)
        Me.dgvExcluded.Name = "dgvExcluded"
        Me.dgvExcluded.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvExcluded.Size = New System.Drawing.Size(460, 326)
        Me.dgvExcluded.TabIndex = 24
        '
        'frmRegistration_Exclude
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(987, 385)
        Me.Controls.Add(Me.dgvExcluded)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.dgvOpen)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmRegistration_Exclude"
        Me.Text = "Εξαίρεση από κανονική διαδικασία"
        CType(Me.dgvOpen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvExcluded, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents txtSearch As TextBox
    Friend WithEvents dgvOpen As DataGridView
    Friend WithEvents dgvExcluded As DataGridView
End Class
