<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSubEditTeachers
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
        Me.dgvEditTeachers = New System.Windows.Forms.DataGridView()
        CType(Me.dgvEditTeachers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvEditTeachers
        '
        Me.dgvEditTeachers.AllowUserToAddRows = False
        Me.dgvEditTeachers.AllowUserToDeleteRows = False
        Me.dgvEditTeachers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEditTeachers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvEditTeachers.Location = New System.Drawing.Point(0, 0)
        Me.dgvEditTeachers.Name = "dgvEditTeachers"
        Me.dgvEditTeachers.Size = New System.Drawing.Size(684, 537)
        Me.dgvEditTeachers.TabIndex = 0
        '
        'frmSubEditTeachers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(684, 537)
        Me.Controls.Add(Me.dgvEditTeachers)
        Me.Name = "frmSubEditTeachers"
        Me.Text = "Επεξεργασία Καθηγητών"
        CType(Me.dgvEditTeachers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvEditTeachers As System.Windows.Forms.DataGridView
End Class
