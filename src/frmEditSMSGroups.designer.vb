<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditSMSGroups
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
        Me.tvContacts = New System.Windows.Forms.TreeView()
        Me.cmdAutoCreateGroups = New System.Windows.Forms.Button()
        Me.cmdSaveChanges = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdNew = New System.Windows.Forms.Button()
        Me.cmdEdit = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdCopySelected = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'tvContacts
        '
        Me.tvContacts.AllowDrop = True
        Me.tvContacts.CheckBoxes = True
        Me.tvContacts.Location = New System.Drawing.Point(13, 14)
        Me.tvContacts.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tvContacts.Name = "tvContacts"
        Me.tvContacts.Size = New System.Drawing.Size(328, 542)
        Me.tvContacts.TabIndex = 7
        '
        'cmdAutoCreateGroups
        '
        Me.cmdAutoCreateGroups.Location = New System.Drawing.Point(348, 14)
        Me.cmdAutoCreateGroups.Name = "cmdAutoCreateGroups"
        Me.cmdAutoCreateGroups.Size = New System.Drawing.Size(331, 40)
        Me.cmdAutoCreateGroups.TabIndex = 8
        Me.cmdAutoCreateGroups.Text = "Αυτόματη Δημιουργία Ομάδων"
        Me.cmdAutoCreateGroups.UseVisualStyleBackColor = True
        '
        'cmdSaveChanges
        '
        Me.cmdSaveChanges.Location = New System.Drawing.Point(348, 143)
        Me.cmdSaveChanges.Name = "cmdSaveChanges"
        Me.cmdSaveChanges.Size = New System.Drawing.Size(331, 40)
        Me.cmdSaveChanges.TabIndex = 9
        Me.cmdSaveChanges.Text = "Αποθήκευση Αλλαγών"
        Me.cmdSaveChanges.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(348, 350)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(298, 35)
        Me.cmdDelete.TabIndex = 10
        Me.cmdDelete.Text = "Διαγραφή Επιλεγμένης Καταχώρησης"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdNew
        '
        Me.cmdNew.Location = New System.Drawing.Point(348, 391)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Size = New System.Drawing.Size(298, 35)
        Me.cmdNew.TabIndex = 11
        Me.cmdNew.Text = "Δημιουργία Νέας Καταχώρησης"
        Me.cmdNew.UseVisualStyleBackColor = True
        '
        'cmdEdit
        '
        Me.cmdEdit.Location = New System.Drawing.Point(348, 432)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(298, 35)
        Me.cmdEdit.TabIndex = 12
        Me.cmdEdit.Text = "Επεξεργασία Καταχώρησης"
        Me.cmdEdit.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(348, 57)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(331, 54)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Μπορείτε να επιλέξετε τις καταχωρήσεις του επιπέδου 0 που θέλετε να κρατήσετε"
        '
        'cmdCopySelected
        '
        Me.cmdCopySelected.Location = New System.Drawing.Point(348, 504)
        Me.cmdCopySelected.Name = "cmdCopySelected"
        Me.cmdCopySelected.Size = New System.Drawing.Size(298, 52)
        Me.cmdCopySelected.TabIndex = 14
        Me.cmdCopySelected.Text = "Αντιγραφή σημειωμένων στην επιλεγμένη καταχώρηση"
        Me.cmdCopySelected.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(352, 222)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(327, 23)
        Me.ProgressBar1.TabIndex = 15
        '
        'frmEditSMSGroups
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(872, 607)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.cmdCopySelected)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.cmdNew)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdSaveChanges)
        Me.Controls.Add(Me.cmdAutoCreateGroups)
        Me.Controls.Add(Me.tvContacts)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmEditSMSGroups"
        Me.Text = "Επεξεργασία Ομάδων"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvContacts As System.Windows.Forms.TreeView
    Friend WithEvents cmdAutoCreateGroups As System.Windows.Forms.Button
    Friend WithEvents cmdSaveChanges As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdNew As System.Windows.Forms.Button
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdCopySelected As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
End Class
