<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDeclareTestConfirmationDialog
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
        Me.cmdNo = New System.Windows.Forms.Button()
        Me.cmdYes = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblTmSynd = New System.Windows.Forms.Label()
        Me.lbltstSubject = New System.Windows.Forms.Label()
        Me.lbltstTestDatedt = New System.Windows.Forms.Label()
        Me.lblPeriod = New System.Windows.Forms.Label()
        Me.lblactWarned = New System.Windows.Forms.Label()
        Me.lblWarned = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdNo
        '
        Me.cmdNo.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdNo.Location = New System.Drawing.Point(527, 306)
        Me.cmdNo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdNo.Name = "cmdNo"
        Me.cmdNo.Size = New System.Drawing.Size(112, 35)
        Me.cmdNo.TabIndex = 0
        Me.cmdNo.Text = "Όχι"
        Me.cmdNo.UseVisualStyleBackColor = True
        '
        'cmdYes
        '
        Me.cmdYes.Location = New System.Drawing.Point(407, 306)
        Me.cmdYes.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdYes.Name = "cmdYes"
        Me.cmdYes.Size = New System.Drawing.Size(112, 35)
        Me.cmdYes.TabIndex = 1
        Me.cmdYes.Text = "Ναι"
        Me.cmdYes.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(285, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Διαγώνισμα στο Τμήμα/Συνδιδασκαλία: "
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label2.Location = New System.Drawing.Point(11, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(626, 24)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Επιβεβαίωση Δήλωσης"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(226, 81)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 20)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Μάθημα:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(199, 117)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(98, 20)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Ημερομηνία:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(215, 153)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 20)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Περίοδος:"
        '
        'lblTmSynd
        '
        Me.lblTmSynd.AutoSize = True
        Me.lblTmSynd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblTmSynd.ForeColor = System.Drawing.Color.Blue
        Me.lblTmSynd.Location = New System.Drawing.Point(303, 45)
        Me.lblTmSynd.Name = "lblTmSynd"
        Me.lblTmSynd.Size = New System.Drawing.Size(63, 20)
        Me.lblTmSynd.TabIndex = 7
        Me.lblTmSynd.Text = "Label6"
        '
        'lbltstSubject
        '
        Me.lbltstSubject.AutoSize = True
        Me.lbltstSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lbltstSubject.ForeColor = System.Drawing.Color.Blue
        Me.lbltstSubject.Location = New System.Drawing.Point(303, 81)
        Me.lbltstSubject.Name = "lbltstSubject"
        Me.lbltstSubject.Size = New System.Drawing.Size(63, 20)
        Me.lbltstSubject.TabIndex = 8
        Me.lbltstSubject.Text = "Label7"
        '
        'lbltstTestDatedt
        '
        Me.lbltstTestDatedt.AutoSize = True
        Me.lbltstTestDatedt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lbltstTestDatedt.ForeColor = System.Drawing.Color.Blue
        Me.lbltstTestDatedt.Location = New System.Drawing.Point(303, 117)
        Me.lbltstTestDatedt.Name = "lbltstTestDatedt"
        Me.lbltstTestDatedt.Size = New System.Drawing.Size(63, 20)
        Me.lbltstTestDatedt.TabIndex = 9
        Me.lbltstTestDatedt.Text = "Label8"
        '
        'lblPeriod
        '
        Me.lblPeriod.AutoSize = True
        Me.lblPeriod.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblPeriod.ForeColor = System.Drawing.Color.Blue
        Me.lblPeriod.Location = New System.Drawing.Point(303, 153)
        Me.lblPeriod.Name = "lblPeriod"
        Me.lblPeriod.Size = New System.Drawing.Size(63, 20)
        Me.lblPeriod.TabIndex = 10
        Me.lblPeriod.Text = "Label6"
        '
        'lblactWarned
        '
        Me.lblactWarned.AutoSize = True
        Me.lblactWarned.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblactWarned.ForeColor = System.Drawing.Color.Red
        Me.lblactWarned.Location = New System.Drawing.Point(12, 189)
        Me.lblactWarned.Name = "lblactWarned"
        Me.lblactWarned.Size = New System.Drawing.Size(63, 20)
        Me.lblactWarned.TabIndex = 11
        Me.lblactWarned.Text = "Label6"
        '
        'lblWarned
        '
        Me.lblWarned.AutoSize = True
        Me.lblWarned.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblWarned.ForeColor = System.Drawing.Color.Red
        Me.lblWarned.Location = New System.Drawing.Point(12, 225)
        Me.lblWarned.Name = "lblWarned"
        Me.lblWarned.Size = New System.Drawing.Size(63, 20)
        Me.lblWarned.TabIndex = 12
        Me.lblWarned.Text = "Label7"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 261)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(328, 20)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Θέλετε να προχωρήσετε με την αποθήκευση;"
        '
        'frmDeclareTestConfirmationDialog
        '
        Me.AcceptButton = Me.cmdYes
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.CancelButton = Me.cmdNo
        Me.ClientSize = New System.Drawing.Size(649, 355)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblWarned)
        Me.Controls.Add(Me.lblactWarned)
        Me.Controls.Add(Me.lblPeriod)
        Me.Controls.Add(Me.lbltstTestDatedt)
        Me.Controls.Add(Me.lbltstSubject)
        Me.Controls.Add(Me.lblTmSynd)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdYes)
        Me.Controls.Add(Me.cmdNo)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDeclareTestConfirmationDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Αποθήκευση"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdNo As System.Windows.Forms.Button
    Friend WithEvents cmdYes As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblTmSynd As System.Windows.Forms.Label
    Friend WithEvents lbltstSubject As System.Windows.Forms.Label
    Friend WithEvents lbltstTestDatedt As System.Windows.Forms.Label
    Friend WithEvents lblPeriod As System.Windows.Forms.Label
    Friend WithEvents lblactWarned As System.Windows.Forms.Label
    Friend WithEvents lblWarned As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
