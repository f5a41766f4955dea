<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSelectTmhmaSyndidaskalia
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectTmhmaSyndidaskalia))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.rbTmhma = New System.Windows.Forms.RadioButton()
        Me.rbSyndidaskalia = New System.Windows.Forms.RadioButton()
        Me.chkOnlyMe = New System.Windows.Forms.CheckBox()
        Me.cmdUse = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lblSelection = New System.Windows.Forms.Label()
        Me.dgvSubject = New System.Windows.Forms.DataGridView()
        Me.lstOther = New System.Windows.Forms.ListBox()
        Me.lblSubject = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkAutoSelect = New System.Windows.Forms.CheckBox()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvSubject, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView1.Location = New System.Drawing.Point(18, 18)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Bisque
        Me.DataGridView1.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.Size = New System.Drawing.Size(229, 447)
        Me.DataGridView1.TabIndex = 0
        '
        'rbTmhma
        '
        Me.rbTmhma.AutoSize = True
        Me.rbTmhma.Checked = True
        Me.rbTmhma.Location = New System.Drawing.Point(22, 566)
        Me.rbTmhma.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbTmhma.Name = "rbTmhma"
        Me.rbTmhma.Size = New System.Drawing.Size(72, 24)
        Me.rbTmhma.TabIndex = 1
        Me.rbTmhma.TabStop = True
        Me.rbTmhma.Text = "Τμήμα"
        Me.rbTmhma.UseVisualStyleBackColor = True
        '
        'rbSyndidaskalia
        '
        Me.rbSyndidaskalia.AutoSize = True
        Me.rbSyndidaskalia.Location = New System.Drawing.Point(232, 566)
        Me.rbSyndidaskalia.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbSyndidaskalia.Name = "rbSyndidaskalia"
        Me.rbSyndidaskalia.Size = New System.Drawing.Size(133, 24)
        Me.rbSyndidaskalia.TabIndex = 2
        Me.rbSyndidaskalia.TabStop = True
        Me.rbSyndidaskalia.Text = "Συνδιδασκαλία"
        Me.rbSyndidaskalia.UseVisualStyleBackColor = True
        '
        'chkOnlyMe
        '
        Me.chkOnlyMe.AutoSize = True
        Me.chkOnlyMe.Checked = True
        Me.chkOnlyMe.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOnlyMe.Location = New System.Drawing.Point(22, 532)
        Me.chkOnlyMe.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkOnlyMe.Name = "chkOnlyMe"
        Me.chkOnlyMe.Size = New System.Drawing.Size(343, 24)
        Me.chkOnlyMe.TabIndex = 3
        Me.chkOnlyMe.Text = "Μόνο Τμήματα/Συνδιδασκαλίες που διδάσκω"
        Me.chkOnlyMe.UseVisualStyleBackColor = True
        '
        'cmdUse
        '
        Me.cmdUse.Location = New System.Drawing.Point(345, 600)
        Me.cmdUse.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdUse.Name = "cmdUse"
        Me.cmdUse.Size = New System.Drawing.Size(183, 35)
        Me.cmdUse.TabIndex = 4
        Me.cmdUse.Text = "Χρήση και Επιστροφή"
        Me.cmdUse.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(18, 600)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(168, 35)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Επιστροφή"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lblSelection
        '
        Me.lblSelection.AutoSize = True
        Me.lblSelection.Location = New System.Drawing.Point(190, 470)
        Me.lblSelection.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSelection.Name = "lblSelection"
        Me.lblSelection.Size = New System.Drawing.Size(57, 20)
        Me.lblSelection.TabIndex = 6
        Me.lblSelection.Text = "Label1"
        '
        'dgvSubject
        '
        Me.dgvSubject.AllowUserToAddRows = False
        Me.dgvSubject.AllowUserToDeleteRows = False
        Me.dgvSubject.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSubject.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvSubject.Location = New System.Drawing.Point(255, 18)
        Me.dgvSubject.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvSubject.Name = "dgvSubject"
        Me.dgvSubject.Size = New System.Drawing.Size(273, 214)
        Me.dgvSubject.TabIndex = 7
        '
        'lstOther
        '
        Me.lstOther.FormattingEnabled = True
        Me.lstOther.ItemHeight = 20
        Me.lstOther.Items.AddRange(New Object() {"Αναπλήρωση", "Εκδήλωση", "Εκδρομή", "Εκκλησιασμός", "Επιτήρηση", "Υπευθυνότητα Τμήματος", "Άλλη Δραστηριότητα"})
        Me.lstOther.Location = New System.Drawing.Point(255, 240)
        Me.lstOther.Name = "lstOther"
        Me.lstOther.Size = New System.Drawing.Size(273, 224)
        Me.lstOther.TabIndex = 12
        '
        'lblSubject
        '
        Me.lblSubject.AutoSize = True
        Me.lblSubject.Location = New System.Drawing.Point(191, 490)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Size = New System.Drawing.Size(57, 20)
        Me.lblSubject.TabIndex = 13
        Me.lblSubject.Text = "Label1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 470)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 20)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Τμήμα/Συνδιδασκαλία:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(111, 490)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 20)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Μάθημα:"
        '
        'chkAutoSelect
        '
        Me.chkAutoSelect.AutoSize = True
        Me.chkAutoSelect.Location = New System.Drawing.Point(195, 613)
        Me.chkAutoSelect.Name = "chkAutoSelect"
        Me.chkAutoSelect.Size = New System.Drawing.Size(107, 24)
        Me.chkAutoSelect.TabIndex = 16
        Me.chkAutoSelect.Text = "AutoSelect"
        Me.chkAutoSelect.UseVisualStyleBackColor = True
        Me.chkAutoSelect.Visible = False
        '
        'frmSelectTmhmaSyndidaskalia
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(548, 646)
        Me.Controls.Add(Me.chkAutoSelect)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblSubject)
        Me.Controls.Add(Me.lstOther)
        Me.Controls.Add(Me.dgvSubject)
        Me.Controls.Add(Me.lblSelection)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdUse)
        Me.Controls.Add(Me.chkOnlyMe)
        Me.Controls.Add(Me.rbSyndidaskalia)
        Me.Controls.Add(Me.rbTmhma)
        Me.Controls.Add(Me.DataGridView1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmSelectTmhmaSyndidaskalia"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Επιλέξτε τμήμα συνδιδασκαλία"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvSubject, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents rbTmhma As RadioButton
    Friend WithEvents rbSyndidaskalia As RadioButton
    Friend WithEvents chkOnlyMe As CheckBox
    Friend WithEvents cmdUse As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents lblSelection As Label
    Friend WithEvents dgvSubject As DataGridView
    Friend WithEvents lstOther As ListBox
    Friend WithEvents lblSubject As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents chkAutoSelect As CheckBox
End Class
