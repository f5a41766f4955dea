<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPersonalSettings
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtUserFirstName = New System.Windows.Forms.TextBox()
        Me.txtUserLastName = New System.Windows.Forms.TextBox()
        Me.txtUserPMP = New System.Windows.Forms.TextBox()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtRePassword = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtYPPANemail = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtuserEmail = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmbUserSpecialty = New System.Windows.Forms.ComboBox()
        Me.txtSpecialDuties = New System.Windows.Forms.TextBox()
        Me.llblSpecialDuties = New System.Windows.Forms.LinkLabel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmbPosition = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtTeMobile = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label1.Location = New System.Drawing.Point(19, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Όνομα Χρήστη:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label2.Location = New System.Drawing.Point(85, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Όνομα"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label3.Location = New System.Drawing.Point(218, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 20)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Επίθετο"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label4.Location = New System.Drawing.Point(6, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 20)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "ΠΜΠ"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label5.Location = New System.Drawing.Point(590, 31)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(155, 20)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Κωδικός Πρόσβασης"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label6.Location = New System.Drawing.Point(501, 66)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(244, 20)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Επιβεβαίωση κωδικού πρόσβασης"
        '
        'txtUserFirstName
        '
        Me.txtUserFirstName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.txtUserFirstName.Location = New System.Drawing.Point(82, 45)
        Me.txtUserFirstName.Name = "txtUserFirstName"
        Me.txtUserFirstName.Size = New System.Drawing.Size(134, 26)
        Me.txtUserFirstName.TabIndex = 1
        '
        'txtUserLastName
        '
        Me.txtUserLastName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.txtUserLastName.Location = New System.Drawing.Point(222, 45)
        Me.txtUserLastName.Name = "txtUserLastName"
        Me.txtUserLastName.Size = New System.Drawing.Size(145, 26)
        Me.txtUserLastName.TabIndex = 2
        '
        'txtUserPMP
        '
        Me.txtUserPMP.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.txtUserPMP.Location = New System.Drawing.Point(10, 45)
        Me.txtUserPMP.Name = "txtUserPMP"
        Me.txtUserPMP.Size = New System.Drawing.Size(66, 26)
        Me.txtUserPMP.TabIndex = 0
        '
        'txtUserName
        '
        Me.txtUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.txtUserName.Location = New System.Drawing.Point(145, 31)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(163, 26)
        Me.txtUserName.TabIndex = 0
        '
        'txtPassword
        '
        Me.txtPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(751, 31)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(100, 26)
        Me.txtPassword.TabIndex = 2
        '
        'txtRePassword
        '
        Me.txtRePassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.txtRePassword.Location = New System.Drawing.Point(751, 63)
        Me.txtRePassword.Name = "txtRePassword"
        Me.txtRePassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtRePassword.Size = New System.Drawing.Size(100, 26)
        Me.txtRePassword.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtYPPANemail)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.txtuserEmail)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.cmbUserSpecialty)
        Me.GroupBox1.Controls.Add(Me.txtSpecialDuties)
        Me.GroupBox1.Controls.Add(Me.llblSpecialDuties)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.cmbPosition)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txtUserPMP)
        Me.GroupBox1.Controls.Add(Me.txtUserLastName)
        Me.GroupBox1.Controls.Add(Me.txtUserFirstName)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(11, 15)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(861, 185)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Προσωπικά Στοιχεία"
        '
        'txtYPPANemail
        '
        Me.txtYPPANemail.Location = New System.Drawing.Point(586, 90)
        Me.txtYPPANemail.Name = "txtYPPANemail"
        Me.txtYPPANemail.Size = New System.Drawing.Size(265, 26)
        Me.txtYPPANemail.TabIndex = 6
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(369, 90)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(199, 20)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "Λογαριασμός Ο365 ΥΠΑΝ:"
        '
        'txtuserEmail
        '
        Me.txtuserEmail.Location = New System.Drawing.Point(69, 90)
        Me.txtuserEmail.Name = "txtuserEmail"
        Me.txtuserEmail.Size = New System.Drawing.Size(298, 26)
        Me.txtuserEmail.TabIndex = 5
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(10, 91)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(52, 20)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "Email:"
        '
        'cmbUserSpecialty
        '
        Me.cmbUserSpecialty.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbUserSpecialty.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbUserSpecialty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUserSpecialty.FormattingEnabled = True
        Me.cmbUserSpecialty.Items.AddRange(New Object() {"Αγγλικών", "Βιολογίας", "Γαλλικών", "Γερμανικών", "Γεωγραφίας", "Γεωλογίας", "Διαχειριστής", "Εμπορικών/Οικονομικών", "Θεατρολογίας", "Θρησκευτικών", "Ισπανικών", "Ιταλικών", "Μαθηματικών", "Μουσικής", "Οικιακής Οικονομίας", "Πληροφορικής/Επιστήμης Η.Υ.", "Ρωσσικών", "Συμβουλευτικής και Επαγγελματικής Αγωγής", "Σχεδιασμού και Τεχνολογίας", "Τέχνης", "Τεχνολογίας", "Τουρκικών", "Φιλολογικών", "Φυσικής", "Φυσικής Αγωγής", "Φυσιογνωστικών", "Φωτογραφικής Τέχνης", "Χημείας", "Αργυροχοΐας Χρυσοχοΐας", "Γεωπονίας (Ανθοκομία-Κηποτεχνία)", "Γεωπονίας (Φυτική Παραγωγή)", "Γραφικών Τεχνών", "Διακοσμητικής", "Δομικών (Αρχιτεκτονική)", "Δομικών (Πολιτική Μηχανική Κατασκευές)", "Ηλεκτρολογία Εγκαταστάσεων", "Ηλεκτρολογίας", "Ηλεκτρολογίας (Γενική)", "Ηλεκτρολογίας (Ηλεκτρονική)", "Ηλεκτρολογίας (Ρεύμα Ψηλής Έντασης)", "Κοπτικής - Ραπτικής", "Μηχανικής Αυτοκινήτων", "Μηχανικής Ηλεκτρονικών Υπολογιστών", "Μηχανολογίας (Γενική)", "Μηχανολογίας (Θερμοδυναμικής Ενέργειας)", "Μηχανολογίας (Μηχανική Παραγωγής)", "Μηχανολογίας-Μεταλλοτεχνίας", "Ξενοδοχειακών", "Ξενοδοχειακών (Γενικά)", "Ξενοδοχειακών (Μαγειρική)", "Ξενοδοχειακών (Τραπεζοκομία)", "Ξυλουργικής - Επιπλοποιίας", "Σχεδίασης - Κατασκευής Ενδυμάτων", "Σχεδίασης Επίπλων", "Υποδηματοποιίας", "Ψύξης - Κλιματισμού", "Κομμωτικής", "Καθηγητής Αγοράς Υπηρεσιών"})
        Me.cmbUserSpecialty.Location = New System.Drawing.Point(373, 45)
        Me.cmbUserSpecialty.Name = "cmbUserSpecialty"
        Me.cmbUserSpecialty.Size = New System.Drawing.Size(287, 28)
        Me.cmbUserSpecialty.TabIndex = 3
        '
        'txtSpecialDuties
        '
        Me.txtSpecialDuties.Location = New System.Drawing.Point(207, 124)
        Me.txtSpecialDuties.Multiline = True
        Me.txtSpecialDuties.Name = "txtSpecialDuties"
        Me.txtSpecialDuties.ReadOnly = True
        Me.txtSpecialDuties.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSpecialDuties.Size = New System.Drawing.Size(644, 55)
        Me.txtSpecialDuties.TabIndex = 16
        Me.txtSpecialDuties.Text = "Δεν έχετε ορίσει επιπρόσθετα καθήκοντα"
        '
        'llblSpecialDuties
        '
        Me.llblSpecialDuties.AutoSize = True
        Me.llblSpecialDuties.Enabled = False
        Me.llblSpecialDuties.Location = New System.Drawing.Point(6, 124)
        Me.llblSpecialDuties.Name = "llblSpecialDuties"
        Me.llblSpecialDuties.Size = New System.Drawing.Size(191, 20)
        Me.llblSpecialDuties.TabIndex = 14
        Me.llblSpecialDuties.TabStop = True
        Me.llblSpecialDuties.Text = "Επιπρόσθετα Καθήκοντα:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(666, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(47, 20)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Θέση"
        '
        'cmbPosition
        '
        Me.cmbPosition.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbPosition.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbPosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPosition.FormattingEnabled = True
        Me.cmbPosition.Location = New System.Drawing.Point(666, 45)
        Me.cmbPosition.Name = "cmbPosition"
        Me.cmbPosition.Size = New System.Drawing.Size(185, 28)
        Me.cmbPosition.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(369, 22)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(90, 20)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Ειδικότητα"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.txtTeMobile)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.txtRePassword)
        Me.GroupBox2.Controls.Add(Me.txtPassword)
        Me.GroupBox2.Controls.Add(Me.txtUserName)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(11, 206)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(861, 135)
        Me.GroupBox2.TabIndex = 14
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Στοιχεία Ταυτοποίησης"
        '
        'txtTeMobile
        '
        Me.txtTeMobile.Location = New System.Drawing.Point(145, 60)
        Me.txtTeMobile.Name = "txtTeMobile"
        Me.txtTeMobile.Size = New System.Drawing.Size(163, 26)
        Me.txtTeMobile.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 63)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(133, 20)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Αρ. Κινητού Τηλ.:"
        '
        'lblInfo
        '
        Me.lblInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(12, 344)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(860, 81)
        Me.lblInfo.TabIndex = 15
        '
        'cmdOk
        '
        Me.cmdOk.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cmdOk.Location = New System.Drawing.Point(762, 428)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(110, 29)
        Me.cmdOk.TabIndex = 16
        Me.cmdOk.Text = "ΟΚ"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(11, 428)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(110, 29)
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Text = "Επιστροφή"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(670, 102)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(181, 19)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = " Δύναμη Κωδικού"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmPersonalSettings
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(884, 469)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmPersonalSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ρυθμίσεις"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtUserFirstName As System.Windows.Forms.TextBox
    Friend WithEvents txtUserLastName As System.Windows.Forms.TextBox
    Friend WithEvents txtUserPMP As System.Windows.Forms.TextBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtRePassword As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbPosition As System.Windows.Forms.ComboBox
    Friend WithEvents llblSpecialDuties As System.Windows.Forms.LinkLabel
    Friend WithEvents txtSpecialDuties As System.Windows.Forms.TextBox
    Friend WithEvents cmbUserSpecialty As System.Windows.Forms.ComboBox
    Friend WithEvents txtTeMobile As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtuserEmail As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtYPPANemail As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
End Class
