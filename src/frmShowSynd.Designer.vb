<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmShowSynd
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
        Me.dgvShowSynd = New System.Windows.Forms.DataGridView()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.cmdExport2excel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkShowSubjects = New System.Windows.Forms.CheckBox()
        CType(Me.dgvShowSynd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvShowSynd
        '
        Me.dgvShowSynd.AllowUserToAddRows = False
        Me.dgvShowSynd.AllowUserToDeleteRows = False
        Me.dgvShowSynd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvShowSynd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvShowSynd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvShowSynd.Location = New System.Drawing.Point(18, 34)
        Me.dgvShowSynd.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvShowSynd.Name = "dgvShowSynd"
        Me.dgvShowSynd.Size = New System.Drawing.Size(842, 310)
        Me.dgvShowSynd.TabIndex = 0
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdExit.Location = New System.Drawing.Point(18, 354)
        Me.cmdExit.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(112, 35)
        Me.cmdExit.TabIndex = 1
        Me.cmdExit.Text = "Έξοδος"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'cmdExport2excel
        '
        Me.cmdExport2excel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExport2excel.Location = New System.Drawing.Point(668, 354)
        Me.cmdExport2excel.Name = "cmdExport2excel"
        Me.cmdExport2excel.Size = New System.Drawing.Size(192, 35)
        Me.cmdExport2excel.TabIndex = 2
        Me.cmdExport2excel.Text = "Εξαγωγή σε Excel"
        Me.cmdExport2excel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(123, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Συνδιδασκαλίες"
        '
        'chkShowSubjects
        '
        Me.chkShowSubjects.AutoSize = True
        Me.chkShowSubjects.Location = New System.Drawing.Point(288, 5)
        Me.chkShowSubjects.Name = "chkShowSubjects"
        Me.chkShowSubjects.Size = New System.Drawing.Size(104, 24)
        Me.chkShowSubjects.TabIndex = 4
        Me.chkShowSubjects.Text = "Μαθήματα"
        Me.chkShowSubjects.UseVisualStyleBackColor = True
        '
        'frmShowSynd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdExit
        Me.ClientSize = New System.Drawing.Size(878, 403)
        Me.Controls.Add(Me.chkShowSubjects)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdExport2excel)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.dgvShowSynd)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmShowSynd"
        Me.Text = "Εμφάνιση Συνδιδασκαλιών"
        CType(Me.dgvShowSynd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgvShowSynd As System.Windows.Forms.DataGridView
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents cmdExport2excel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkShowSubjects As System.Windows.Forms.CheckBox
End Class
