<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintRoomTimeTable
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
        Me.lblNumberOfSelectedRooms = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.tvRooms = New System.Windows.Forms.TreeView()
        Me.SuspendLayout()
        '
        'lblNumberOfSelectedRooms
        '
        Me.lblNumberOfSelectedRooms.Location = New System.Drawing.Point(515, 122)
        Me.lblNumberOfSelectedRooms.Name = "lblNumberOfSelectedRooms"
        Me.lblNumberOfSelectedRooms.Size = New System.Drawing.Size(168, 20)
        Me.lblNumberOfSelectedRooms.TabIndex = 16
        Me.lblNumberOfSelectedRooms.Text = "0"
        Me.lblNumberOfSelectedRooms.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(515, 102)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(170, 20)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Επιλεγμένες Αίθουσες"
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(515, 65)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(173, 34)
        Me.cmdClose.TabIndex = 15
        Me.cmdClose.Text = "Επιστροφή"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Location = New System.Drawing.Point(515, 25)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(173, 34)
        Me.cmdPrint.TabIndex = 14
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'tvRooms
        '
        Me.tvRooms.AllowDrop = True
        Me.tvRooms.CheckBoxes = True
        Me.tvRooms.Location = New System.Drawing.Point(16, 60)
        Me.tvRooms.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.tvRooms.Name = "tvRooms"
        Me.tvRooms.Size = New System.Drawing.Size(490, 500)
        Me.tvRooms.TabIndex = 13
        '
        'frmPrintRoomTimeTable
        '
        Me.AcceptButton = Me.cmdPrint
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(704, 584)
        Me.Controls.Add(Me.lblNumberOfSelectedRooms)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.tvRooms)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmPrintRoomTimeTable"
        Me.Text = "Εκτύπωση Προγράμματος Αίθουσας"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblNumberOfSelectedRooms As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents tvRooms As System.Windows.Forms.TreeView
End Class
