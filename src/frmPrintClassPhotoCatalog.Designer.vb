<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmPrintClassPhotoCatalog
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

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.cbClass = New System.Windows.Forms.ComboBox()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkPrintAllClass = New System.Windows.Forms.CheckBox()
        Me.GroupClass = New System.Windows.Forms.GroupBox()
        Me.rbClass = New System.Windows.Forms.RadioButton()
        Me.GroupSynd = New System.Windows.Forms.GroupBox()
        Me.cbSynd = New System.Windows.Forms.ComboBox()
        Me.chkPrintAllSynd = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.rbSynd = New System.Windows.Forms.RadioButton()
        Me.chkNoStirixi = New System.Windows.Forms.CheckBox()
        Me.GroupClass.SuspendLayout()
        Me.GroupSynd.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbClass
        '
        Me.cbClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbClass.FormattingEnabled = True
        Me.cbClass.Location = New System.Drawing.Point(141, 19)
        Me.cbClass.Name = "cbClass"
        Me.cbClass.Size = New System.Drawing.Size(286, 28)
        Me.cbClass.TabIndex = 0
        '
        'cmdPrint
        '
        Me.cmdPrint.Location = New System.Drawing.Point(598, 192)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(106, 29)
        Me.cmdPrint.TabIndex = 2
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(56, 192)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(95, 29)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Έξοδος"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(129, 20)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Επιλέξτε Τμήμα:"
        '
        'chkPrintAllClass
        '
        Me.chkPrintAllClass.AutoSize = True
        Me.chkPrintAllClass.Location = New System.Drawing.Point(433, 21)
        Me.chkPrintAllClass.Name = "chkPrintAllClass"
        Me.chkPrintAllClass.Size = New System.Drawing.Size(148, 24)
        Me.chkPrintAllClass.TabIndex = 6
        Me.chkPrintAllClass.Text = "Όλα τα τμήματα"
        Me.chkPrintAllClass.UseVisualStyleBackColor = True
        '
        'GroupClass
        '
        Me.GroupClass.Controls.Add(Me.chkNoStirixi)
        Me.GroupClass.Controls.Add(Me.cbClass)
        Me.GroupClass.Controls.Add(Me.chkPrintAllClass)
        Me.GroupClass.Controls.Add(Me.Label1)
        Me.GroupClass.Location = New System.Drawing.Point(56, 22)
        Me.GroupClass.Name = "GroupClass"
        Me.GroupClass.Size = New System.Drawing.Size(648, 80)
        Me.GroupClass.TabIndex = 7
        Me.GroupClass.TabStop = False
        '
        'rbClass
        '
        Me.rbClass.AutoSize = True
        Me.rbClass.Checked = True
        Me.rbClass.Location = New System.Drawing.Point(60, 10)
        Me.rbClass.Name = "rbClass"
        Me.rbClass.Size = New System.Drawing.Size(76, 24)
        Me.rbClass.TabIndex = 9
        Me.rbClass.TabStop = True
        Me.rbClass.Text = "Τμήμα:"
        Me.rbClass.UseVisualStyleBackColor = True
        '
        'GroupSynd
        '
        Me.GroupSynd.Controls.Add(Me.cbSynd)
        Me.GroupSynd.Controls.Add(Me.chkPrintAllSynd)
        Me.GroupSynd.Controls.Add(Me.Label2)
        Me.GroupSynd.Enabled = False
        Me.GroupSynd.Location = New System.Drawing.Point(56, 119)
        Me.GroupSynd.Name = "GroupSynd"
        Me.GroupSynd.Size = New System.Drawing.Size(648, 67)
        Me.GroupSynd.TabIndex = 8
        Me.GroupSynd.TabStop = False
        '
        'cbSynd
        '
        Me.cbSynd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSynd.FormattingEnabled = True
        Me.cbSynd.Location = New System.Drawing.Point(206, 19)
        Me.cbSynd.Name = "cbSynd"
        Me.cbSynd.Size = New System.Drawing.Size(221, 28)
        Me.cbSynd.TabIndex = 7
        '
        'chkPrintAllSynd
        '
        Me.chkPrintAllSynd.AutoSize = True
        Me.chkPrintAllSynd.Location = New System.Drawing.Point(433, 21)
        Me.chkPrintAllSynd.Name = "chkPrintAllSynd"
        Me.chkPrintAllSynd.Size = New System.Drawing.Size(200, 24)
        Me.chkPrintAllSynd.TabIndex = 9
        Me.chkPrintAllSynd.Text = "Όλες οι συνδιδασκαλίες"
        Me.chkPrintAllSynd.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(190, 20)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Επιλέξτε Συνδιδασκαλία:"
        '
        'rbSynd
        '
        Me.rbSynd.AutoSize = True
        Me.rbSynd.Location = New System.Drawing.Point(60, 108)
        Me.rbSynd.Name = "rbSynd"
        Me.rbSynd.Size = New System.Drawing.Size(137, 24)
        Me.rbSynd.TabIndex = 10
        Me.rbSynd.TabStop = True
        Me.rbSynd.Text = "Συνδιδασκαλία:"
        Me.rbSynd.UseVisualStyleBackColor = True
        '
        'chkNoStirixi
        '
        Me.chkNoStirixi.AutoSize = True
        Me.chkNoStirixi.Location = New System.Drawing.Point(288, 53)
        Me.chkNoStirixi.Name = "chkNoStirixi"
        Me.chkNoStirixi.Size = New System.Drawing.Size(345, 24)
        Me.chkNoStirixi.TabIndex = 7
        Me.chkNoStirixi.Text = "Να ΜΗΝ εμφανίζονται τα τμήματα στήριξης"
        Me.chkNoStirixi.UseVisualStyleBackColor = True
        '
        'frmPrintClassPhotoCatalog
        '
        Me.AcceptButton = Me.cmdPrint
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(725, 233)
        Me.Controls.Add(Me.rbSynd)
        Me.Controls.Add(Me.rbClass)
        Me.Controls.Add(Me.GroupSynd)
        Me.Controls.Add(Me.GroupClass)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdPrint)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmPrintClassPhotoCatalog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Εκτύπωση Φωτογραφικού Καταλόγου Τμήματος/Συνδιδασκαλίας"
        Me.GroupClass.ResumeLayout(False)
        Me.GroupClass.PerformLayout()
        Me.GroupSynd.ResumeLayout(False)
        Me.GroupSynd.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbClass As System.Windows.Forms.ComboBox
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkPrintAllClass As CheckBox
    Friend WithEvents GroupClass As GroupBox
    Friend WithEvents GroupSynd As GroupBox
    Friend WithEvents cbSynd As ComboBox
    Friend WithEvents chkPrintAllSynd As CheckBox
    Friend WithEvents Label2 As Label
    Friend WithEvents rbClass As RadioButton
    Friend WithEvents rbSynd As RadioButton
    Friend WithEvents chkNoStirixi As CheckBox
End Class
