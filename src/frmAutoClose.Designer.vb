<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAutoClose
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
        Me.components = New System.ComponentModel.Container()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.lblCountDown = New System.Windows.Forms.Label()
        Me.cmdContinue = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(12, 9)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(474, 48)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "Δεν έχει γίνει καμία ενέργεια στο πρόγραμμα για μεγάλο χρονικό διάστημα."
        '
        'lblCountDown
        '
        Me.lblCountDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblCountDown.Location = New System.Drawing.Point(12, 64)
        Me.lblCountDown.Name = "lblCountDown"
        Me.lblCountDown.Size = New System.Drawing.Size(474, 26)
        Me.lblCountDown.TabIndex = 1
        Me.lblCountDown.Text = "Το πρόγραμμα θα κλείσει σε 30 δευτερόλεπτα."
        '
        'cmdContinue
        '
        Me.cmdContinue.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdContinue.Location = New System.Drawing.Point(286, 104)
        Me.cmdContinue.Name = "cmdContinue"
        Me.cmdContinue.Size = New System.Drawing.Size(200, 34)
        Me.cmdContinue.TabIndex = 2
        Me.cmdContinue.Text = "Συνέχεια Εργασίας"
        Me.cmdContinue.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdClose.Location = New System.Drawing.Point(12, 104)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(200, 34)
        Me.cmdClose.TabIndex = 3
        Me.cmdClose.Text = "Κλείσιμο Προγράμματος"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'frmAutoClose
        '
        Me.AcceptButton = Me.cmdContinue
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdContinue
        Me.ClientSize = New System.Drawing.Size(498, 150)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdContinue)
        Me.Controls.Add(Me.lblCountDown)
        Me.Controls.Add(Me.lblMessage)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAutoClose"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Αυτόματο Κλείσιμο"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblMessage As Label
    Friend WithEvents lblCountDown As Label
    Friend WithEvents cmdContinue As Button
    Friend WithEvents cmdClose As Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
