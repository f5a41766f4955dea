<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSchoolYear = New System.Windows.Forms.TextBox()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSchoolName = New System.Windows.Forms.TextBox()
        Me.dgvUsers = New System.Windows.Forms.DataGridView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdDeleteUser = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.llblDatabasePath = New System.Windows.Forms.LinkLabel()
        Me.ofdCompletedDatabase = New System.Windows.Forms.OpenFileDialog()
        Me.cmdRefresh = New System.Windows.Forms.Button()
        Me.lblOwnerOrLocation = New System.Windows.Forms.Label()
        Me.lblLocalOrRemote = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.llblSchoolType = New System.Windows.Forms.LinkLabel()
        Me.cmdDisconnect = New System.Windows.Forms.Button()
        Me.pbSchoolLogo = New System.Windows.Forms.PictureBox()
        Me.llblDeleteLogo = New System.Windows.Forms.LinkLabel()
        Me.llblAddLogo = New System.Windows.Forms.LinkLabel()
        Me.cbDistrict = New System.Windows.Forms.ComboBox()
        CType(Me.dgvUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbSchoolLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label1.Location = New System.Drawing.Point(982, 9)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Σχολικό Έτος:"
        '
        'txtSchoolYear
        '
        Me.txtSchoolYear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSchoolYear.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.txtSchoolYear.Location = New System.Drawing.Point(1102, 6)
        Me.txtSchoolYear.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtSchoolYear.Name = "txtSchoolYear"
        Me.txtSchoolYear.Size = New System.Drawing.Size(230, 26)
        Me.txtSchoolYear.TabIndex = 1
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cmdOk.Location = New System.Drawing.Point(1063, 508)
        Me.cmdOk.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(272, 55)
        Me.cmdOk.TabIndex = 3
        Me.cmdOk.Text = "Αποθήκευση Αλλαγών"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(18, 508)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(112, 55)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Έξοδος"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label3.Location = New System.Drawing.Point(13, 9)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(130, 20)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Όνομα Σχολείου:"
        '
        'txtSchoolName
        '
        Me.txtSchoolName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.txtSchoolName.Location = New System.Drawing.Point(151, 6)
        Me.txtSchoolName.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtSchoolName.Name = "txtSchoolName"
        Me.txtSchoolName.Size = New System.Drawing.Size(550, 26)
        Me.txtSchoolName.TabIndex = 0
        '
        'dgvUsers
        '
        Me.dgvUsers.AllowUserToAddRows = False
        Me.dgvUsers.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.dgvUsers.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvUsers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvUsers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUsers.Location = New System.Drawing.Point(21, 147)
        Me.dgvUsers.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvUsers.Name = "dgvUsers"
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Bisque
        Me.dgvUsers.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvUsers.Size = New System.Drawing.Size(1311, 351)
        Me.dgvUsers.TabIndex = 11
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label2.Location = New System.Drawing.Point(15, 122)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(155, 20)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Διαχείρηση Χρηστών"
        '
        'cmdDeleteUser
        '
        Me.cmdDeleteUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cmdDeleteUser.Location = New System.Drawing.Point(477, 508)
        Me.cmdDeleteUser.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdDeleteUser.Name = "cmdDeleteUser"
        Me.cmdDeleteUser.Size = New System.Drawing.Size(328, 55)
        Me.cmdDeleteUser.TabIndex = 13
        Me.cmdDeleteUser.Text = "Διαγραφή χρήστη"
        Me.cmdDeleteUser.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label4.Location = New System.Drawing.Point(13, 37)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(247, 20)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Διαδρομή για τη βάση δεδομένων:"
        '
        'llblDatabasePath
        '
        Me.llblDatabasePath.AutoSize = True
        Me.llblDatabasePath.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.llblDatabasePath.Location = New System.Drawing.Point(268, 37)
        Me.llblDatabasePath.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.llblDatabasePath.Name = "llblDatabasePath"
        Me.llblDatabasePath.Size = New System.Drawing.Size(358, 20)
        Me.llblDatabasePath.TabIndex = 15
        Me.llblDatabasePath.TabStop = True
        Me.llblDatabasePath.Text = "Δεν έχει οριστεί διαδρομή για τη βάση δεδομένων"
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRefresh.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cmdRefresh.Location = New System.Drawing.Point(815, 508)
        Me.cmdRefresh.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(240, 55)
        Me.cmdRefresh.TabIndex = 16
        Me.cmdRefresh.Text = "Ανανέωση"
        Me.cmdRefresh.UseVisualStyleBackColor = True
        '
        'lblOwnerOrLocation
        '
        Me.lblOwnerOrLocation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOwnerOrLocation.AutoSize = True
        Me.lblOwnerOrLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblOwnerOrLocation.Location = New System.Drawing.Point(909, 122)
        Me.lblOwnerOrLocation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOwnerOrLocation.Name = "lblOwnerOrLocation"
        Me.lblOwnerOrLocation.Size = New System.Drawing.Size(423, 20)
        Me.lblOwnerOrLocation.TabIndex = 19
        Me.lblOwnerOrLocation.Text = "Δεν έχει ακόμα γίνει εκτίμηση για το χρήστη ή την αίθουσα"
        '
        'lblLocalOrRemote
        '
        Me.lblLocalOrRemote.AutoSize = True
        Me.lblLocalOrRemote.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblLocalOrRemote.Location = New System.Drawing.Point(634, 37)
        Me.lblLocalOrRemote.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLocalOrRemote.Name = "lblLocalOrRemote"
        Me.lblLocalOrRemote.Size = New System.Drawing.Size(129, 20)
        Me.lblLocalOrRemote.TabIndex = 20
        Me.lblLocalOrRemote.Text = "Local Or Remote"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 91)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(128, 20)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Τύπος Σχολείου:"
        '
        'llblSchoolType
        '
        Me.llblSchoolType.AutoSize = True
        Me.llblSchoolType.Location = New System.Drawing.Point(150, 91)
        Me.llblSchoolType.Name = "llblSchoolType"
        Me.llblSchoolType.Size = New System.Drawing.Size(124, 20)
        Me.llblSchoolType.TabIndex = 22
        Me.llblSchoolType.TabStop = True
        Me.llblSchoolType.Text = "Τύπος Σχολείου"
        '
        'cmdDisconnect
        '
        Me.cmdDisconnect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDisconnect.Location = New System.Drawing.Point(287, 506)
        Me.cmdDisconnect.Name = "cmdDisconnect"
        Me.cmdDisconnect.Size = New System.Drawing.Size(183, 57)
        Me.cmdDisconnect.TabIndex = 23
        Me.cmdDisconnect.Text = "Αποσύνδεση χρήστη από καθηγητή"
        Me.cmdDisconnect.UseVisualStyleBackColor = True
        '
        'pbSchoolLogo
        '
        Me.pbSchoolLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.pbSchoolLogo.Location = New System.Drawing.Point(1102, 37)
        Me.pbSchoolLogo.Name = "pbSchoolLogo"
        Me.pbSchoolLogo.Size = New System.Drawing.Size(80, 80)
        Me.pbSchoolLogo.TabIndex = 24
        Me.pbSchoolLogo.TabStop = False
        '
        'llblDeleteLogo
        '
        Me.llblDeleteLogo.AutoSize = True
        Me.llblDeleteLogo.Location = New System.Drawing.Point(1188, 66)
        Me.llblDeleteLogo.Name = "llblDeleteLogo"
        Me.llblDeleteLogo.Size = New System.Drawing.Size(120, 20)
        Me.llblDeleteLogo.TabIndex = 25
        Me.llblDeleteLogo.TabStop = True
        Me.llblDeleteLogo.Text = "Διαγραφή Λογο."
        '
        'llblAddLogo
        '
        Me.llblAddLogo.AutoSize = True
        Me.llblAddLogo.Location = New System.Drawing.Point(1188, 97)
        Me.llblAddLogo.Name = "llblAddLogo"
        Me.llblAddLogo.Size = New System.Drawing.Size(127, 20)
        Me.llblAddLogo.TabIndex = 26
        Me.llblAddLogo.TabStop = True
        Me.llblAddLogo.Text = "Προσθήκη Λογο."
        '
        'cbDistrict
        '
        Me.cbDistrict.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDistrict.FormattingEnabled = True
        Me.cbDistrict.Location = New System.Drawing.Point(708, 4)
        Me.cbDistrict.Name = "cbDistrict"
        Me.cbDistrict.Size = New System.Drawing.Size(212, 28)
        Me.cbDistrict.TabIndex = 27
        '
        'frmSettings
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(1348, 573)
        Me.Controls.Add(Me.cbDistrict)
        Me.Controls.Add(Me.llblAddLogo)
        Me.Controls.Add(Me.llblDeleteLogo)
        Me.Controls.Add(Me.pbSchoolLogo)
        Me.Controls.Add(Me.cmdDisconnect)
        Me.Controls.Add(Me.llblSchoolType)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblLocalOrRemote)
        Me.Controls.Add(Me.lblOwnerOrLocation)
        Me.Controls.Add(Me.cmdRefresh)
        Me.Controls.Add(Me.llblDatabasePath)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdDeleteUser)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dgvUsers)
        Me.Controls.Add(Me.txtSchoolName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.txtSchoolYear)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimumSize = New System.Drawing.Size(1364, 595)
        Me.Name = "frmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Αρχικές Ρυθμίσεις"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvUsers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbSchoolLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSchoolYear As System.Windows.Forms.TextBox
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSchoolName As System.Windows.Forms.TextBox
    Friend WithEvents dgvUsers As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdDeleteUser As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents llblDatabasePath As System.Windows.Forms.LinkLabel
    Friend WithEvents ofdCompletedDatabase As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmdRefresh As System.Windows.Forms.Button
    Friend WithEvents lblOwnerOrLocation As System.Windows.Forms.Label
    Friend WithEvents lblLocalOrRemote As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents llblSchoolType As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdDisconnect As System.Windows.Forms.Button
    Friend WithEvents pbSchoolLogo As System.Windows.Forms.PictureBox
    Friend WithEvents llblDeleteLogo As System.Windows.Forms.LinkLabel
    Friend WithEvents llblAddLogo As System.Windows.Forms.LinkLabel
    Friend WithEvents cbDistrict As System.Windows.Forms.ComboBox
End Class
